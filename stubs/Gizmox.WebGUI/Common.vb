' Stand-in for Visual WebGUI's host side (namespaces Gizmox.WebGUI.Common, .Common.Interfaces, .Common.Resources):
' the web request's context, the program's base address, and handing documents and uploads to the desktop.
Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.SessionState
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Common

    ''' <summary>
    ''' What the web server gave every form: one request context with a session, whose referrer is the
    ''' program's base address; plus the desktop's document viewer and file chooser.
    ''' </summary>
    Public NotInheritable Class WebHost

        Private Shared ReadOnly _lock As New Object
        Private Shared _context As HttpContext

        Private Sub New()
        End Sub

        ''' <summary>The program's base address: its folder as a file: URI, ending in "/".</summary>
        Private Shared ReadOnly Property BaseAddress As Uri
            Get
                Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
                If Not dir.EndsWith(Path.DirectorySeparatorChar) Then dir &= Path.DirectorySeparatorChar
                Return New Uri(dir)
            End Get
        End Property

        ''' <summary>
        ''' Gives the calling thread HttpContext.Current (one context and session for the whole program),
        ''' as the web server did for every request. Called by every form and user control.
        ''' </summary>
        Public Shared Sub EnsureContext()
            If HttpContext.Current IsNot Nothing Then Return
            SyncLock _lock
                If _context Is Nothing Then _context = CreateContext()
            End SyncLock
            HttpContext.Current = _context
        End Sub

        ''' <summary>
        ''' Mono's System.Web, once started, puts its web.config reader behind ConfigurationManager, which then fails
        ''' whenever HttpContext.Current is set. The program reads its App.config, so the reader it had is put back.
        ''' </summary>
        Private Shared Function CreateContext() As HttpContext
            Dim field As FieldInfo = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.Static Or BindingFlags.NonPublic)
            Dim before As Object = If(field Is Nothing, Nothing, field.GetValue(Nothing))
            Dim ctx As New HttpContext(New DesktopWorkerRequest(BaseAddress.AbsoluteUri))
            If field IsNot Nothing Then
                Dim now As Object = field.GetValue(Nothing)
                If now IsNot Nothing AndAlso now.GetType().Namespace = "System.Web.Configuration" Then
                    If before Is Nothing OrElse before.GetType().Namespace = "System.Web.Configuration" Then
                        Dim client As Type = GetType(ConfigurationManager).Assembly.GetType("System.Configuration.ClientConfigurationSystem")
                        before = If(client Is Nothing, Nothing, Activator.CreateInstance(client, True))
                    End If
                    If before IsNot Nothing Then field.SetValue(Nothing, before)
                End If
            End If
            Dim session As New HttpSessionStateContainer(Guid.NewGuid().ToString("N"), New SessionStateItemCollection(),
                                                         New HttpStaticObjectsCollection(), 20, True, HttpCookieMode.UseCookies,
                                                         SessionStateMode.InProc, False)
            SessionStateUtility.AddHttpSessionStateToContext(ctx, session)
            Return ctx
        End Function

        ''' <summary>Opens documents (links, help pages, printouts). Replaceable, e.g. by tests.</summary>
        Public Shared Property DocumentViewer As Interfaces.IDocumentViewer = New DesktopDocumentViewer()

        ''' <summary>Chooses the file to upload. Replaceable, e.g. by tests.</summary>
        Public Shared Property FileChooser As Interfaces.IFileChooser = New DesktopFileChooser()

        ''' <summary>Hands a document address to the viewer; failures are ignored, as a browser would.</summary>
        Friend Shared Sub OpenDocument(url As String)
            Dim location As String = Resources.ApplicationResource.MapUrl(url)
            If String.IsNullOrEmpty(location) Then Return
            Try
                DocumentViewer.Open(location)
            Catch
            End Try
        End Sub

        ''' <summary>A request whose only header is the referrer.</summary>
        Private NotInheritable Class DesktopWorkerRequest
            Inherits SimpleWorkerRequest

            Private ReadOnly _referrer As String

            Public Sub New(referrer As String)
                MyBase.New("/", AppDomain.CurrentDomain.BaseDirectory, "", "", New StringWriter())
                _referrer = referrer
            End Sub

            Public Overrides Function GetKnownRequestHeader(index As Integer) As String
                If index = HeaderReferer Then Return _referrer
                Return MyBase.GetKnownRequestHeader(index)
            End Function
        End Class

        ''' <summary>xdg-open; nothing happens when there is none.</summary>
        Private NotInheritable Class DesktopDocumentViewer
            Implements Interfaces.IDocumentViewer

            Public Sub Open(location As String) Implements Interfaces.IDocumentViewer.Open
                Dim info As New Diagnostics.ProcessStartInfo("xdg-open", """" & location.Replace("""", "\""") & """")
                info.UseShellExecute = False
                info.CreateNoWindow = True
                Using Diagnostics.Process.Start(info)
                End Using
            End Sub
        End Class

        ''' <summary>The Windows Forms file dialog.</summary>
        Private NotInheritable Class DesktopFileChooser
            Implements Interfaces.IFileChooser

            Public Function ChooseFile(title As String) As String Implements Interfaces.IFileChooser.ChooseFile
                Using dlg As New SWF.OpenFileDialog()
                    dlg.Title = If(title, "")
                    dlg.CheckFileExists = True
                    If dlg.ShowDialog() = SWF.DialogResult.OK Then Return dlg.FileName
                End Using
                Return Nothing
            End Function
        End Class

    End Class

End Namespace

Namespace Gizmox.WebGUI.Common.Interfaces

    ''' <summary>Shows a document: a local path or an absolute address.</summary>
    Public Interface IDocumentViewer
        Sub Open(location As String)
    End Interface

    ''' <summary>Lets the user pick a file to upload; Nothing when cancelled.</summary>
    Public Interface IFileChooser
        Function ChooseFile(title As String) As String
    End Interface

    ''' <summary>A control with a skin name (VWG's CustomTemplate).</summary>
    Public Interface ITemplatedControl
        Property CustomTemplate As String
    End Interface

End Namespace

Namespace Gizmox.WebGUI.Common.Resources

    ''' <summary>
    ''' Maps the web application's addresses to the files shipped with the program (for WebHost and HtmlBox). The
    ''' module names only this namespace (an Imports of JImportarManuais), which needs a public type to exist.
    ''' </summary>
    Public NotInheritable Class ApplicationResource

        Private Sub New()
        End Sub

        ''' <summary>
        ''' "/Manuais/x.pdf" (site-relative) and file: addresses become local paths under the program's folder
        ''' (query and fragment dropped); other absolute addresses are returned unchanged.
        ''' </summary>
        Friend Shared Function MapUrl(url As String) As String
            If String.IsNullOrWhiteSpace(url) Then Return Nothing
            url = url.Trim()
            Dim absolute As Uri = Nothing
            If Not url.StartsWith("/") AndAlso Uri.TryCreate(url, UriKind.Absolute, absolute) Then
                If absolute.IsFile Then Return absolute.LocalPath
                Return absolute.AbsoluteUri
            End If
            Dim relative As String = url
            Dim cut As Integer = relative.IndexOfAny(New Char() {"?"c, "#"c})
            If cut >= 0 Then relative = relative.Substring(0, cut)
            relative = Uri.UnescapeDataString(relative.TrimStart("/"c, "~"c)).Replace("/"c, Path.DirectorySeparatorChar)
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, relative)
        End Function

    End Class

End Namespace
