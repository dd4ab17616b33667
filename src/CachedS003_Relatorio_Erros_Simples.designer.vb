Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedS003_Relatorio_Erros_Simples
	Inherits Component
	Implements ICachedReport

	''' <summary>
	''' This constructor is used to create a new instance of the base class.
	''' </summary>
	Public Sub New()
		MyBase.New
	End Sub

	''' <summary>
	''' Indicates if the report object should be disposed after the report is cached.
	''' </summary>
	Public Overridable Property IsCacheable As Boolean Implements ICachedReport.IsCacheable
		Get
			Return true
		End Get
		Set (value As Boolean)
		End Set
	End Property

	''' <summary>
	''' Indicates if the report is to be shared or cloned when being retrieved from the cache.
	''' </summary>
	Public Overridable Property ShareDBLogonInfo As Boolean Implements ICachedReport.ShareDBLogonInfo
		Get
			Return false
		End Get
		Set (value As Boolean)
		End Set
	End Property

	''' <summary>
	''' Specifies after how much time this report should expire and not be used by the caching system.
	''' </summary>
	Public Overridable Property CacheTimeOut As TimeSpan Implements ICachedReport.CacheTimeOut
		Get
			Return CachedReportConstants.DEFAULT_TIMEOUT
		End Get
		Set (value As TimeSpan)
		End Set
	End Property

	''' <summary>
	''' Creates the report object to cache.
	''' </summary>
	Public Overridable Function CreateReport() As ReportDocument Implements ICachedReport.CreateReport
		Dim report As New S003_Relatorio_Erros_Simples
		report.Site = Me.Site
		Return report
	End Function

	''' <summary>
	''' Allows to return a custom key to cache the report.
	''' </summary>
	Public Overridable Function GetCustomizedCacheKey(request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
		Dim key As String = Nothing
		Return key
	End Function
End Class
