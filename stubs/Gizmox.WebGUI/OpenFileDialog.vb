' Stand-in for Visual WebGUI's upload dialog (Gizmox.WebGUI.Forms.OpenFileDialog). Windows Forms' OpenFileDialog is
' sealed, so this is a component of its own that asks the desktop's file chooser (WebHost.FileChooser).
Imports System.ComponentModel
Imports Gizmox.WebGUI.Common

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' ShowDialog lets the user pick a file and then raises FileOk. FileName is a readable path to it,
    ''' File.OriginalFileName its own name (on the web, the name on the user's machine).
    ''' </summary>
    Public Class OpenFileDialog
        Inherits Component

        Private _fileName As String = ""
        Private _file As New UploadedFile()

        Public Event FileOk As CancelEventHandler

        Public Property Title As String = ""
        Public Property Tag As Object

        Public ReadOnly Property FileName As String
            Get
                Return _fileName
            End Get
        End Property

        Public ReadOnly Property File As UploadedFile
            Get
                Return _file
            End Get
        End Property

        ''' <summary>OK and FileOk when a file was chosen; Cancel (no event) otherwise.</summary>
        Public Function ShowDialog() As DialogResult
            Dim chosen As String = WebHost.FileChooser.ChooseFile(Title)
            If String.IsNullOrEmpty(chosen) Then Return DialogResult.Cancel
            _fileName = chosen
            _file = New UploadedFile(IO.Path.GetFileName(chosen))
            RaiseEvent FileOk(Me, New CancelEventArgs())
            Return DialogResult.OK
        End Function

        ''' <summary>The uploaded file's details.</summary>
        Public Class UploadedFile
            Friend Sub New(Optional originalFileName As String = "")
                Me.OriginalFileName = originalFileName
            End Sub

            Public ReadOnly Property OriginalFileName As String
        End Class
    End Class

End Namespace
