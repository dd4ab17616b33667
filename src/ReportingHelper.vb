' Keeps report-related values in the ASP.NET session of the current request and renders a short
' error message as a PDF through Crystal Reports. Both session properties go through one private
' accessor keyed by the property's own name. Option Strict Off lets their getters return the
' stored Object as Integer or List(Of Integer) without an explicit cast.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Web
Imports Microsoft.VisualBasic
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Public Class ReportingHelper

#Region "Session vars"

    ''' <summary>
    ''' Reads and writes HttpContext.Current.Session, so it needs a current HTTP request that has
    ''' session state.
    ''' </summary>
    Private Shared Property SessionVar(ByVal key As String) As Object
        Get
            Return HttpContext.Current.Session(key)
        End Get
        Set(ByVal value As Object)
            HttpContext.Current.Session(key) = value
        End Set
    End Property

    Public Shared Property Reporting_GestaoStock_IdManualEscolarAnoLetivo As Integer
        Get
            ' When the key is unset, Nothing converts to 0 for the Integer result, so 0 also
            ' stands for "not set".
            If SessionVar("Reporting_GestaoStock_IdManualEscolarAnoLetivo") Is Nothing Then
                Return Nothing
            Else
                Return SessionVar("Reporting_GestaoStock_IdManualEscolarAnoLetivo")
            End If
        End Get
        Set(ByVal value As Integer)
            SessionVar("Reporting_GestaoStock_IdManualEscolarAnoLetivo") = value
        End Set
    End Property

    Public Shared Property Reporting_TabManuaisEscolares_ListaAnosManuais As List(Of Integer)
        Get
            If SessionVar("Reporting_TabManuaisEscolares_ListaAnosManuais") Is Nothing Then
                ' This empty list is not stored in the session; items added to it are lost unless
                ' the list is assigned back through the setter.
                Return New List(Of Integer)
            Else
                Return SessionVar("Reporting_TabManuaisEscolares_ListaAnosManuais")
            End If
        End Get
        Set(ByVal value As List(Of Integer))
            SessionVar("Reporting_TabManuaisEscolares_ListaAnosManuais") = value
        End Set
    End Property

#End Region

#Region "Relatorio de erro simples"

    ''' <summary>
    ''' Builds a one-row table whose only meaningful column is Observacoes (the others get "", 0 and
    ''' ""), binds it to the report's first table and exports it as a PDF stream.
    ''' </summary>
    Public Shared Function GeraRelatorioErrosSimples(Texto As String, Optional Titulo As String = "") As System.IO.Stream
        Dim dt As New DataTable
        dt.Columns.Add("Tipo", GetType(String))
        dt.Columns.Add("Processo", GetType(Int32))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Observacoes", GetType(String))
        dt.Rows.Add("", 0, "", Texto)
        dt.AcceptChanges()

        Using relatorio As New S003_Relatorio_Erros_Simples()
            relatorio.Database.Tables(0).SetDataSource(dt)
            If Trim(Titulo) <> "" Then
                ' A Crystal formula needs a string literal, so the title is wrapped in single
                ' quotes; a blank or whitespace-only title leaves the report's own formula as it
                ' is.
                relatorio.DataDefinition.FormulaFields("Titulo").Text = "'" & Titulo & "'"
            End If
            ' The export stream is taken before Using disposes the report.
            Return relatorio.ExportToStream(ExportFormatType.PortableDocFormat)
        End Using
    End Function

#End Region

End Class
