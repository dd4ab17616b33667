' Stand-in for Visual WebGUI's controls (Gizmox.WebGUI.Forms.Button, Label, Panel, TextBox, MaskedTextBox, ComboBox,
' CheckBox, RadioButton, CheckedListBox, ListBox, DateTimePicker, LinkLabel, HtmlBox, ToolTip, TableLayoutPanel,
' ColumnStyle, RowStyle, TabControl, TabPage and the DataGridView family): the System.Windows.Forms controls with
' the web framework's extra properties. Skins (CustomTemplate) are names only: plain looks.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Interfaces
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' A button. Its text is drawn by the stand-in, centred on the whole button: the web buttons are small
    ''' (23 pixels, some with padding) and Windows Forms on Mono leaves out text that does not fit its margins.
    ''' </summary>
    Public Class Button
        Inherits SWF.Button
        Implements ITemplatedControl

        Private _imageLayout As ImageLayout
        Private _paintingFrame As Boolean

        Public Overrides Property Text As String
            Get
                If _paintingFrame Then Return ""
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
            End Set
        End Property

        Protected Overrides Sub OnPaint(pevent As SWF.PaintEventArgs)
            _paintingFrame = True
            Try
                MyBase.OnPaint(pevent)
            Finally
                _paintingFrame = False
            End Try
            Dim color As Color = If(Enabled, ForeColor, SystemColors.GrayText)
            SWF.TextRenderer.DrawText(pevent.Graphics, Text, Font, ClientRectangle, color,
                                      SWF.TextFormatFlags.HorizontalCenter Or SWF.TextFormatFlags.VerticalCenter Or
                                      SWF.TextFormatFlags.SingleLine Or SWF.TextFormatFlags.NoPadding)
        End Sub

        Public Property CustomTemplate As String Implements ITemplatedControl.CustomTemplate

        Public Shadows Property BackgroundImageLayout As ImageLayout
            Get
                Return _imageLayout
            End Get
            Set(value As ImageLayout)
                _imageLayout = value
                MyBase.BackgroundImageLayout = ToSwf(value)
            End Set
        End Property

        ''' <summary>Clicks the button even when it is hidden, as the web one does (Windows Forms ignores hidden buttons).</summary>
        Public Shadows Sub PerformClick()
            OnClick(EventArgs.Empty)
        End Sub
    End Class

    Public Class Label
        Inherits SWF.Label

        Public Property CustomTemplate As String
    End Class

    ''' <summary>A panel; its web border (style, colour, width) is drawn as plain lines.</summary>
    Public Class Panel
        Inherits SWF.Panel

        Private _borderStyle As BorderStyle = BorderStyle.None
        Private _borderColor As BorderColor
        Private _borderWidth As BorderWidth
        Private _imageLayout As ImageLayout

        Public Sub New()
            SetStyle(SWF.ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property CustomTemplate As String

        Public Property BorderColor As BorderColor
            Get
                Return _borderColor
            End Get
            Set(value As BorderColor)
                _borderColor = value
                Invalidate()
            End Set
        End Property

        Public Property BorderWidth As BorderWidth
            Get
                Return _borderWidth
            End Get
            Set(value As BorderWidth)
                _borderWidth = value
                Invalidate()
            End Set
        End Property

        Public Shadows Property BorderStyle As BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyle)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Public Shadows Property BackgroundImageLayout As ImageLayout
            Get
                Return _imageLayout
            End Get
            Set(value As ImageLayout)
                _imageLayout = value
                MyBase.BackgroundImageLayout = ToSwf(value)
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As SWF.PaintEventArgs)
            MyBase.OnPaint(e)
            If _borderStyle = BorderStyle.None OrElse _borderStyle = BorderStyle.Clear Then Return
            Dim width As Integer = If(_borderWidth Is Nothing, 1, Math.Max(0, _borderWidth.Width))
            If width = 0 Then Return
            Dim color As Color = If(_borderColor Is Nothing OrElse _borderColor.Color.IsEmpty, SystemColors.ControlDark, _borderColor.Color)
            Using pen As New Pen(color, width)
                pen.Alignment = Drawing2D.PenAlignment.Inset
                If _borderStyle = BorderStyle.Dotted Then pen.DashStyle = Drawing2D.DashStyle.Dot
                e.Graphics.DrawRectangle(pen, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' A text box: EnterKeyDown is raised on Enter; with a Validator, only its characters can be typed and a value
    ''' that fails its check is refused (the previous value comes back) with its message.
    ''' </summary>
    Public Class TextBox
        Inherits SWF.TextBox

        Private _borderStyle As BorderStyle = BorderStyle.FixedSingle
        Private _borderColor As BorderColor
        Private _validator As TextBoxValidation
        Private _lastAccepted As String = ""

        Public Event EnterKeyDown(sender As Object, e As KeyEventArgs)

        Public Property AllowDrag As Boolean
        Public Property CustomTemplate As String

        ''' <summary>A transparent border colour leaves the box without a border line (as the web page showed it).</summary>
        Public Property BorderColor As BorderColor
            Get
                Return _borderColor
            End Get
            Set(value As BorderColor)
                _borderColor = value
                ApplyBorder()
            End Set
        End Property

        Public Shadows Property BorderStyle As BorderStyle
            Get
                Return _borderStyle
            End Get
            Set(value As BorderStyle)
                _borderStyle = value
                ApplyBorder()
            End Set
        End Property

        ''' <summary>Mono keeps a single-line box's height when its border changes; it is made to fit again.</summary>
        Private Sub ApplyBorder()
            MyBase.BorderStyle = ToSwf(_borderStyle, _borderColor)
            If Not Multiline AndAlso AutoSize Then Height = PreferredHeight
        End Sub

        Public Property Validator As TextBoxValidation
            Get
                Return _validator
            End Get
            Set(value As TextBoxValidation)
                _validator = value
                _lastAccepted = If(value Is Nothing OrElse Not value.Accepts(Text), "", Text)
            End Set
        End Property

        Protected Overrides Sub OnKeyDown(e As SWF.KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = SWF.Keys.Enter AndAlso Not e.Handled Then
                If Not Multiline Then e.SuppressKeyPress = True
                RaiseEvent EnterKeyDown(Me, New KeyEventArgs(e.KeyData))
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As SWF.KeyPressEventArgs)
            If _validator IsNot Nothing AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not _validator.AllowsChar(e.KeyChar) Then
                e.Handled = True
                Return
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            If _validator IsNot Nothing AndAlso _validator.Accepts(Text) Then _lastAccepted = Text
        End Sub

        Protected Overrides Sub OnValidating(e As CancelEventArgs)
            MyBase.OnValidating(e)
            If _validator Is Nothing OrElse _validator.Accepts(Text) Then
                If _validator IsNot Nothing Then _lastAccepted = Text
                Return
            End If
            Text = _lastAccepted
            MessageBox.Show(_validator.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

    Public Class MaskedTextBox
        Inherits SWF.MaskedTextBox

        Private _borderColor As BorderColor

        ''' <summary>
        ''' The web box writes each typed character over the mask position at the caret, so a full box (a date put
        ''' in by the code) takes a new value typed over it; in insert mode Windows Forms refuses every key there.
        ''' </summary>
        Public Sub New()
            InsertKeyMode = SWF.InsertKeyMode.Overwrite
        End Sub

        ''' <summary>
        ''' A click into the box takes the keyboard, as in the browser. Mono gives no focus on a click to a box that
        ''' its form already holds as ActiveControl without focus (a new row's box, after the focused button was
        ''' disabled while another window had the keyboard), and the typed keys went nowhere.
        ''' </summary>
        Protected Overrides Sub OnMouseDown(e As SWF.MouseEventArgs)
            If Not Focused Then Focus()
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>A transparent border colour leaves the box without a border line.</summary>
        Public Property BorderColor As BorderColor
            Get
                Return _borderColor
            End Get
            Set(value As BorderColor)
                _borderColor = value
                MyBase.BorderStyle = ToSwf(Global.Gizmox.WebGUI.Forms.BorderStyle.FixedSingle, value)
            End Set
        End Property
    End Class

    Public Class ComboBox
        Inherits SWF.ComboBox

        Public Property BorderColor As BorderColor
        Public Property CustomTemplate As String
    End Class

    Public Class CheckBox
        Inherits SWF.CheckBox

        Public Property BorderColor As BorderColor
        Public Property CustomTemplate As String
    End Class

    Public Class RadioButton
        Inherits SWF.RadioButton

        Public Property CustomTemplate As String
    End Class

    ''' <summary>
    ''' A list of check boxes: a click checks (as on the web), any selection mode is accepted (Windows Forms refuses
    ''' the multiple ones), and ItemCheck hands this namespace's ItemCheckEventArgs.
    ''' </summary>
    Public Class CheckedListBox
        Inherits SWF.CheckedListBox

        Public Shadows Event ItemCheck(sender As Object, e As ItemCheckEventArgs)

        Public Sub New()
            CheckOnClick = True
        End Sub

        Public Shadows Property SelectionMode As SelectionMode

        Protected Overrides Sub OnItemCheck(ice As SWF.ItemCheckEventArgs)
            MyBase.OnItemCheck(ice)
            Dim e As New ItemCheckEventArgs(ice.Index, ice.NewValue, ice.CurrentValue)
            RaiseEvent ItemCheck(Me, e)
            ice.NewValue = e.NewValue
        End Sub
    End Class

    Public Class ListBox
        Inherits SWF.ListBox
    End Class

    Public Class DateTimePicker
        Inherits SWF.DateTimePicker
    End Class

    ''' <summary>A link to a document address; clicking it opens the document in the desktop's viewer.</summary>
    Public Class LinkLabel
        Inherits SWF.LinkLabel

        Public Property ClientMode As Boolean
        Public Property Url As String

        Protected Overrides Sub OnLinkClicked(e As SWF.LinkLabelLinkClickedEventArgs)
            MyBase.OnLinkClicked(e)
            If Not String.IsNullOrEmpty(Url) Then WebHost.OpenDocument(Url)
        End Sub
    End Class

    ''' <summary>
    ''' A box showing an HTML text or a document. Without a browser it shows the HTML's text, or the document's
    ''' address as a link; setting Url or calling Print hands the document to the desktop's viewer.
    ''' </summary>
    Public Class HtmlBox
        Inherits SWF.Panel

        Private ReadOnly _label As SWF.LinkLabel
        Private _html As String
        Private _url As String

        Public Sub New()
            _label = New SWF.LinkLabel()
            _label.Dock = SWF.DockStyle.Fill
            _label.TextAlign = ContentAlignment.TopLeft
            Padding = New SWF.Padding(8)
            _label.LinkArea = New SWF.LinkArea(0, 0)
            AddHandler _label.LinkClicked, Sub() Print()
            Controls.Add(_label)
        End Sub

        Public Property ContentType As String
        Public Property Expires As Integer

        Public Property Html As String
            Get
                Return _html
            End Get
            Set(value As String)
                _html = value
                _url = Nothing
                _label.Text = Regex.Replace(If(value, ""), "<[^>]*>", "").Trim()
                _label.LinkArea = New SWF.LinkArea(0, 0)
            End Set
        End Property

        Public Property Url As String
            Get
                Return _url
            End Get
            Set(value As String)
                _url = value
                Dim shown As String = If(Common.Resources.ApplicationResource.MapUrl(value), "")
                _label.Text = shown
                _label.LinkArea = New SWF.LinkArea(0, shown.Length)
                WebHost.OpenDocument(value)
            End Set
        End Property

        ''' <summary>Opens the document (the desktop viewer prints it).</summary>
        Public Sub Print()
            If Not String.IsNullOrEmpty(_url) Then WebHost.OpenDocument(_url)
        End Sub
    End Class

    Public Class ToolTip
        Inherits SWF.ToolTip
    End Class

    Public Class TableLayoutPanel
        Inherits SWF.TableLayoutPanel
    End Class

    Public Class ColumnStyle
        Inherits SWF.ColumnStyle

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(sizeType As SizeType, width As Single)
            MyBase.New(CType(sizeType, SWF.SizeType), width)
        End Sub
    End Class

    Public Class RowStyle
        Inherits SWF.RowStyle

        Public Sub New(sizeType As SizeType, height As Single)
            MyBase.New(CType(sizeType, SWF.SizeType), height)
        End Sub
    End Class

    ''' <summary>Tabs; the designer's BeginInit/EndInit are accepted, SelectedItem is the selected page.</summary>
    Public Class TabControl
        Inherits SWF.TabControl
        Implements ISupportInitialize

        Public Property SelectedItem As TabPage
            Get
                Return TryCast(SelectedTab, TabPage)
            End Get
            Set(value As TabPage)
                SelectedTab = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A tab; Visible says whether the tab is offered (Windows Forms' reads False on every page not selected).</summary>
    Public Class TabPage
        Inherits SWF.TabPage

        Public Shadows Property Visible As Boolean = True
    End Class

    Public Class DataGridView
        Inherits SWF.DataGridView

        ''' <summary>The web grid's page (the stand-in shows every row on one page).</summary>
        Public Property CurrentPage As Integer = 1

        ''' <summary>The rows are this namespace's rows, in this namespace's collection.</summary>
        Public Sub New()
            RowTemplate = New DataGridViewRow()
        End Sub

        Public Shadows ReadOnly Property Rows As DataGridViewRowCollection
            Get
                Return CType(MyBase.Rows, DataGridViewRowCollection)
            End Get
        End Property

        Protected Overrides Function CreateRowsInstance() As SWF.DataGridViewRowCollection
            Return New DataGridViewRowCollection(Me)
        End Function
    End Class

    Public Class DataGridViewRow
        Inherits SWF.DataGridViewRow
    End Class

    Public Class DataGridViewRowCollection
        Inherits SWF.DataGridViewRowCollection

        Friend Sub New(dataGridView As SWF.DataGridView)
            MyBase.New(dataGridView)
        End Sub
    End Class

    Public Class DataGridViewTextBoxColumn
        Inherits SWF.DataGridViewTextBoxColumn
    End Class

End Namespace
