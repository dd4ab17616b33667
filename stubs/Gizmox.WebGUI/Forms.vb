' Stand-in for Visual WebGUI (Gizmox.WebGUI): the host framework of the module, over System.Windows.Forms.
' This file: Gizmox.WebGUI.Forms.Form and UserControl, the roots of the program's windows and panels.
Imports Gizmox.WebGUI.Common
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' A pop-up window. As on the web, ShowDialog does not wait: the window opens beside the program and its
    ''' results reach the caller through events (FormClosed and the window's own).
    ''' </summary>
    Public Class Form
        Inherits SWF.Form

        Public Sub New()
            WebHost.EnsureContext()
            StartPosition = SWF.FormStartPosition.CenterScreen
        End Sub

        Public Property BorderColor As BorderColor
        Public Property BorderStyle As BorderStyle
        Public Property BorderWidth As BorderWidth
        Public Property CustomTemplate As String

        ''' <summary>The size of the window's content (a web pop-up has no frame around it).</summary>
        Public Shadows Property Size As Drawing.Size
            Get
                Return ClientSize
            End Get
            Set(value As Drawing.Size)
                ClientSize = value
            End Set
        End Property

        ''' <summary>Opens the window without waiting and returns DialogResult.None.</summary>
        Public Shadows Function ShowDialog() As DialogResult
            ShowModeless(Me)
            Return DialogResult.None
        End Function

        ''' <summary>Shows a window above the program's main window, without a modal loop.</summary>
        Friend Shared Sub ShowModeless(window As SWF.Form)
            Dim owner As SWF.Form = Nothing
            For Each open As SWF.Form In SWF.Application.OpenForms
                If open IsNot window AndAlso Not open.IsDisposed AndAlso open.Visible AndAlso open.Owner Is Nothing Then
                    owner = open
                    Exit For
                End If
            Next
            If owner IsNot Nothing Then
                window.Show(owner)
            Else
                window.Show()
            End If
        End Sub
    End Class

    ''' <summary>A panel made of controls (base of the program's user controls).</summary>
    Public Class UserControl
        Inherits SWF.UserControl

        Public Sub New()
            WebHost.EnsureContext()
        End Sub
    End Class

End Namespace
