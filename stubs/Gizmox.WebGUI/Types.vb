' Stand-in for Visual WebGUI's small types (Gizmox.WebGUI.Forms.BorderColor, BorderWidth, Padding, Cursors,
' KeyEventArgs, ItemCheckEventArgs, MessageBox, TextBoxValidation).
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ''' <summary>A border colour; a plain Color converts to it.</summary>
    Public Class BorderColor
        Friend ReadOnly Color As Color

        Public Sub New(color As Color)
            Me.Color = color
        End Sub

        Public Shared Widening Operator CType(color As Color) As BorderColor
            Return New BorderColor(color)
        End Operator
    End Class

    ''' <summary>A border width in pixels.</summary>
    Public Class BorderWidth
        Friend ReadOnly Width As Integer

        Public Sub New(width As Integer)
            Me.Width = width
        End Sub
    End Class

    ''' <summary>Inner spacing (Windows Forms' Padding is a structure, so this converts to it).</summary>
    Public Structure Padding
        Private ReadOnly _value As SWF.Padding

        Public Sub New(all As Integer)
            _value = New SWF.Padding(all)
        End Sub

        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)
            _value = New SWF.Padding(left, top, right, bottom)
        End Sub

        Public Shared Widening Operator CType(value As Padding) As SWF.Padding
            Return value._value
        End Operator
    End Structure

    Public NotInheritable Class Cursors
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property WaitCursor As SWF.Cursor
            Get
                Return SWF.Cursors.WaitCursor
            End Get
        End Property

        Public Shared ReadOnly Property [Default] As SWF.Cursor
            Get
                Return SWF.Cursors.Default
            End Get
        End Property
    End Class

    Public Class KeyEventArgs
        Inherits SWF.KeyEventArgs

        Public Sub New(keyData As SWF.Keys)
            MyBase.New(keyData)
        End Sub
    End Class

    Public Class ItemCheckEventArgs
        Inherits SWF.ItemCheckEventArgs

        Public Sub New(index As Integer, newCheckValue As SWF.CheckState, currentValue As SWF.CheckState)
            MyBase.New(index, newCheckValue, currentValue)
        End Sub
    End Class

    ''' <summary>As in the web framework, Show does not wait: the box stays open beside the program.</summary>
    Public NotInheritable Class MessageBox
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The buttons argument is ignored and only an OK button is offered, and the icon only
        ''' turns Error text red; Visual WebGUI's MessageBox shows the buttons and icon that were
        ''' asked for.
        ''' </summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Dim box As New SWF.Form()
            box.Text = If(caption, "")
            box.FormBorderStyle = SWF.FormBorderStyle.FixedDialog
            box.MaximizeBox = False
            box.MinimizeBox = False
            box.ShowInTaskbar = False
            box.StartPosition = SWF.FormStartPosition.CenterScreen
            box.ClientSize = New Size(360, 120)
            Dim label As New SWF.Label()
            label.Text = If(text, "")
            label.SetBounds(12, 12, 336, 66)
            label.TextAlign = ContentAlignment.MiddleLeft
            If icon = MessageBoxIcon.Error Then label.ForeColor = Color.Firebrick
            Dim ok As New SWF.Button()
            ok.Text = "OK"
            ok.SetBounds(274, 86, 75, 25)
            AddHandler ok.Click, Sub() box.Close()
            box.Controls.Add(label)
            box.Controls.Add(ok)
            box.AcceptButton = ok
            Form.ShowModeless(box)
            Return DialogResult.None
        End Function
    End Class

    ''' <summary>
    ''' A text box check written for the browser: the value must satisfy the expression, a JavaScript
    ''' "String(value).match(/pattern/)", and only the allowed characters (a character-class body such as "0-9")
    ''' can be typed.
    ''' </summary>
    Public Class TextBoxValidation
        Private ReadOnly _pattern As Regex
        Private ReadOnly _allowed As Regex
        Friend ReadOnly Message As String

        Public Sub New(valueExpression As String, invalidMessage As String, allowedCharacters As String)
            Message = invalidMessage
            Dim m As Match = Regex.Match(If(valueExpression, ""), "\.match\(\s*/(?<p>.*)/(?<f>[a-z]*)\s*\)")
            If m.Success Then
                Dim options As RegexOptions = RegexOptions.None
                If m.Groups("f").Value.Contains("i") Then options = options Or RegexOptions.IgnoreCase
                _pattern = New Regex(m.Groups("p").Value, options)
            End If
            If Not String.IsNullOrEmpty(allowedCharacters) Then _allowed = New Regex("^[" & allowedCharacters & "]$")
        End Sub

        Friend Function Accepts(value As String) As Boolean
            Return _pattern Is Nothing OrElse _pattern.IsMatch(If(value, ""))
        End Function

        Friend Function AllowsChar(c As Char) As Boolean
            Return _allowed Is Nothing OrElse _allowed.IsMatch(c.ToString())
        End Function
    End Class

End Namespace
