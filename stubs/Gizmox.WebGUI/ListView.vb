' Stand-in for Visual WebGUI's list (Gizmox.WebGUI.Forms.ListView, ColumnHeader, ListViewItem with
' ListViewItem.ListViewSubControlItem, ListViewPanelItem): a details list drawn by the stand-in itself. A new item has
' no sub-items, so its first sub-item is column 0; a control given as a sub-item sits in its cell and takes its own
' clicks; Items.Add(control, text) gives a row whose control (the panel) opens under the row while it is Visible,
' pushing the rows below down.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports SWF = System.Windows.Forms

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' The list. The Windows Forms list underneath keeps no items (it draws nothing); the rows, their controls and
    ''' panels live in a surface drawn over it.
    ''' </summary>
    Public Class ListView
        Inherits SWF.ListView

        Private ReadOnly _rows As ListViewItemCollection
        Friend ReadOnly Surface As ListViewSurface

        Public Sub New()
            _rows = New ListViewItemCollection(Me)
            Surface = New ListViewSurface(Me)
            Controls.Add(Surface)
            Surface.BringToFront()
            Surface.Bounds = ClientRectangle
        End Sub

        ''' <summary>
        ''' AutoGenerateColumns and DataMember are only stored. Nothing in this stub reads them, so
        ''' no columns or rows are made from a data source, as Visual WebGUI's data-bound list does.
        ''' </summary>
        Public Property AutoGenerateColumns As Boolean
        Public Property DataMember As String
        ''' <summary>The web list's page size (the stand-in scrolls instead of paging).</summary>
        Public Property ItemsPerPage As Integer
        Public Property BorderColor As BorderColor

        Public Shadows ReadOnly Property Items As ListViewItemCollection
            Get
                Return _rows
            End Get
        End Property

        Public Shadows ReadOnly Property SelectedIndices As ReadOnlyCollection(Of Integer)
            Get
                Dim found As New List(Of Integer)
                For i As Integer = 0 To _rows.Rows.Count - 1
                    If _rows.Rows(i).Selected Then found.Add(i)
                Next
                Return found.AsReadOnly()
            End Get
        End Property

        ''' <summary>The first selected row, or Nothing; setting it selects that row alone (Nothing clears).</summary>
        Public Property SelectedItem As ListViewItem
            Get
                For Each row As ListViewItem In _rows.Rows
                    If row.Selected Then Return row
                Next
                Return Nothing
            End Get
            Set(value As ListViewItem)
                For Each row As ListViewItem In _rows.Rows
                    row.SetSelected(False)
                Next
                If value IsNot Nothing AndAlso value.Owner Is Me Then
                    value.SetSelected(True)
                    Surface.EnsureVisible(value)
                End If
                Surface.Repaint()
            End Set
        End Property

        Public ReadOnly Property SelectedIndex As Integer
            Get
                For i As Integer = 0 To _rows.Rows.Count - 1
                    If _rows.Rows(i).Selected Then Return i
                Next
                Return -1
            End Get
        End Property

        ''' <summary>
        ''' Selection changes, whether made through SelectedItem, Selected or the mouse, raise no
        ''' SelectedIndexChanged or ItemSelectionChanged event here, unlike a Windows Forms list.
        ''' The program learns of a row click only through Click and DoubleClick.
        ''' </summary>
        Friend Sub OnItemSelected(item As ListViewItem)
            If Not MultiSelect Then
                For Each row As ListViewItem In _rows.Rows
                    If row IsNot item Then row.SetSelected(False)
                Next
            End If
            Surface.Repaint()
        End Sub

        Friend Sub RaiseRowClick()
            OnClick(EventArgs.Empty)
        End Sub

        Friend Sub RaiseRowDoubleClick()
            OnDoubleClick(EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnClientSizeChanged(e As EventArgs)
            MyBase.OnClientSizeChanged(e)
            Surface.Bounds = ClientRectangle
        End Sub

        Protected Overrides Sub OnFontChanged(e As EventArgs)
            MyBase.OnFontChanged(e)
            Surface.RequestLayout()
        End Sub

        ''' <summary>The rows of the list.</summary>
        Public Shadows Class ListViewItemCollection
            Inherits SWF.ListView.ListViewItemCollection
            Implements IEnumerable

            Private ReadOnly _owner As ListView
            Friend ReadOnly Rows As New List(Of ListViewItem)

            Friend Sub New(owner As ListView)
                MyBase.New(owner)
                _owner = owner
            End Sub

            Public Shadows ReadOnly Property Count As Integer
                Get
                    Return Rows.Count
                End Get
            End Property

            Default Public Shadows ReadOnly Property Item(index As Integer) As ListViewItem
                Get
                    Return Rows(index)
                End Get
            End Property

            ''' <summary>
            ''' Rows keep the order they were added in, because the base list's Sorting and
            ''' ListViewItemSorter are never applied here. A Windows Forms list sorts its items when
            ''' Sorting is set.
            ''' </summary>
            Public Shadows Function Add(item As ListViewItem) As ListViewItem
                Return Insert(Rows.Count, item)
            End Function

            ''' <summary>Adds a row with the given text whose panel is the control (shown under the row while Visible).</summary>
            Public Shadows Function Add(control As SWF.Control, text As String) As ListViewItem
                Return Add(New ListViewPanelItem(control, text))
            End Function

            Public Shadows Function Insert(index As Integer, item As ListViewItem) As ListViewItem
                ' A row that already belongs to a list is moved here from its old list. Windows
                ' Forms instead throws an ArgumentException when an item that belongs to a list is
                ' added again.
                If item.Owner IsNot Nothing Then item.Owner.Items.Remove(item)
                Rows.Insert(index, item)
                item.Owner = _owner
                _owner.Surface.Attach(item)
                Return item
            End Function

            Public Shadows Sub Remove(item As ListViewItem)
                If item Is Nothing OrElse Not Rows.Remove(item) Then Return
                _owner.Surface.Detach(item, False)
                item.Owner = Nothing
                item.SetSelected(False)
            End Sub

            Public Shadows Sub RemoveAt(index As Integer)
                Remove(Rows(index))
            End Sub

            ''' <summary>Empties the list; the rows' controls and panels are disposed.</summary>
            Public Shadows Sub Clear()
                Dim old As ListViewItem() = Rows.ToArray()
                Rows.Clear()
                For Each item As ListViewItem In old
                    _owner.Surface.Detach(item, True)
                    item.Owner = Nothing
                Next
            End Sub

            Public Shadows Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
                Return Rows.GetEnumerator()
            End Function
        End Class

    End Class

    ''' <summary>A list column; Visible hides it, Type/Image/ContentAlign are web settings kept as given.</summary>
    Public Class ColumnHeader
        Inherits SWF.ColumnHeader

        Private _visible As Boolean = True

        Public Property Image As Image
        Public Property Type As ListViewColumnType
        Public Property ContentAlign As ExtendedHorizontalAlignment

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Changed()
            End Set
        End Property

        Public Shadows Property Width As Integer
            Get
                Return MyBase.Width
            End Get
            Set(value As Integer)
                MyBase.Width = value
                Changed()
            End Set
        End Property

        Private Sub Changed()
            Dim list As ListView = TryCast(MyBase.ListView, ListView)
            If list IsNot Nothing Then list.Surface.RequestLayout()
        End Sub
    End Class

    ''' <summary>A row. A new row has no sub-items: the first one added is column 0.</summary>
    Public Class ListViewItem
        Inherits SWF.ListViewItem

        Private ReadOnly _subItems As ListViewSubItemCollection
        Private _selected As Boolean
        Friend Owner As ListView
        Friend RowTop As Integer
        Friend PanelTop As Integer

        ''' <summary>
        ''' A new row here has no sub-items, and SubItems.Count stays 0 until a cell is added. A
        ''' Windows Forms ListViewItem starts with one empty sub-item for column 0.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            _subItems = New ListViewSubItemCollection(Me)
        End Sub

        Public Sub New(items As String())
            Me.New()
            If items IsNot Nothing Then _subItems.AddRange(items)
        End Sub

        Public Shadows ReadOnly Property SubItems As ListViewSubItemCollection
            Get
                Return _subItems
            End Get
        End Property

        Public Shadows Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                If _selected = value Then Return
                _selected = value
                If Owner IsNot Nothing Then Owner.OnItemSelected(Me)
            End Set
        End Property

        ''' <summary>Redraws the row with its current values.</summary>
        Public Sub Update()
            If Owner IsNot Nothing Then Owner.Surface.RequestLayout()
        End Sub

        Friend Sub SetSelected(value As Boolean)
            _selected = value
        End Sub

        Friend ReadOnly Property BaseSubItems As SWF.ListViewItem.ListViewSubItemCollection
            Get
                Return MyBase.SubItems
            End Get
        End Property

        ''' <summary>A cell's text.</summary>
        Public Shadows Class ListViewSubItem
            Inherits SWF.ListViewItem.ListViewSubItem

            Friend ReadOnly Row As ListViewItem

            Friend Sub New(row As ListViewItem, text As String)
                MyBase.New(row, text)
                Me.Row = row
            End Sub

            Public Overridable Shadows Property Text As String
                Get
                    Return MyBase.Text
                End Get
                Set(value As String)
                    MyBase.Text = value
                    If Row.Owner IsNot Nothing Then Row.Owner.Surface.Repaint()
                End Set
            End Property
        End Class

        ''' <summary>A cell holding a control; its text is the control's.</summary>
        Public Class ListViewSubControlItem
            Inherits ListViewSubItem

            Private ReadOnly _control As SWF.Control

            Friend Sub New(row As ListViewItem, control As SWF.Control)
                MyBase.New(row, "")
                _control = control
            End Sub

            Public ReadOnly Property Control As SWF.Control
                Get
                    Return _control
                End Get
            End Property

            Public Overrides Property Text As String
                Get
                    Return _control.Text
                End Get
                Set(value As String)
                    _control.Text = value
                End Set
            End Property
        End Class

        ''' <summary>The row's cells, column 0 first.</summary>
        Public Shadows Class ListViewSubItemCollection
            Inherits SWF.ListViewItem.ListViewSubItemCollection

            Private ReadOnly _row As ListViewItem
            Private _count As Integer

            Friend Sub New(row As ListViewItem)
                MyBase.New(row)
                _row = row
            End Sub

            Public Shadows ReadOnly Property Count As Integer
                Get
                    Return _count
                End Get
            End Property

            Default Public Shadows ReadOnly Property Item(index As Integer) As ListViewSubItem
                Get
                    If index < 0 OrElse index >= _count Then Throw New ArgumentOutOfRangeException(NameOf(index))
                    Return CType(_row.BaseSubItems(index), ListViewSubItem)
                End Get
            End Property

            Public Shadows Function Add(text As String) As ListViewSubItem
                Return Append(New ListViewSubItem(_row, text))
            End Function

            Public Shadows Function Add(control As SWF.Control) As ListViewSubItem
                Dim cell As ListViewSubItem = Append(New ListViewSubControlItem(_row, control))
                If _row.Owner IsNot Nothing Then _row.Owner.Surface.AttachControl(control)
                Return cell
            End Function

            Public Shadows Sub AddRange(items As String())
                For Each text As String In items
                    Add(text)
                Next
            End Sub

            Private Function Append(cell As ListViewSubItem) As ListViewSubItem
                ' The Windows Forms row always holds its column 0 cell; the first cell added takes its place.
                If _count = 0 Then
                    _row.BaseSubItems(0) = cell
                Else
                    _row.BaseSubItems.Add(cell)
                End If
                _count += 1
                If _row.Owner IsNot Nothing Then _row.Owner.Surface.RequestLayout()
                Return cell
            End Function
        End Class

    End Class

    ''' <summary>A row made by Items.Add(control, text): Panel opens under the row while it is Visible.</summary>
    Public Class ListViewPanelItem
        Inherits ListViewItem

        Private ReadOnly _panel As SWF.Control

        Friend Sub New(panel As SWF.Control, text As String)
            MyBase.New()
            _panel = panel
            SubItems.Add(text)
        End Sub

        Public ReadOnly Property Panel As SWF.Control
            Get
                Return _panel
            End Get
        End Property
    End Class

    ''' <summary>
    ''' What the list shows: a header, the rows (drawn), the rows' controls and open panels (child controls of the
    ''' body, placed at their cells and under their rows), and scroll bars.
    ''' </summary>
    Friend NotInheritable Class ListViewSurface
        Inherits SWF.Control

        Private ReadOnly _list As ListView
        Private ReadOnly _header As HeaderStrip
        Private ReadOnly _body As RowArea
        Private ReadOnly _vScroll As SWF.VScrollBar
        Private ReadOnly _hScroll As SWF.HScrollBar
        Private _tip As SWF.ToolTip
        Private _scrollX, _scrollY As Integer
        Private _contentWidth, _contentHeight As Integer
        Private _colLeft As Integer() = New Integer() {}
        Private _colWidth As Integer() = New Integer() {}
        Private _dirty As Boolean = True
        Private _posted As Boolean
        Private _inLayout As Boolean

        Friend Sub New(list As ListView)
            _list = list
            SetStyle(SWF.ControlStyles.Selectable, False)
            _header = New HeaderStrip(Me)
            _body = New RowArea(Me)
            _vScroll = New SWF.VScrollBar() With {.Visible = False}
            _hScroll = New SWF.HScrollBar() With {.Visible = False}
            AddHandler _vScroll.ValueChanged, Sub() ScrollTo(_scrollX, _vScroll.Value)
            AddHandler _hScroll.ValueChanged, Sub() ScrollTo(_hScroll.Value, _scrollY)
            Controls.Add(_body)
            Controls.Add(_header)
            Controls.Add(_vScroll)
            Controls.Add(_hScroll)
        End Sub

        Friend ReadOnly Property RowHeight As Integer
            Get
                Return Math.Max(21, _list.Font.Height + 6)
            End Get
        End Property

#Region "Rows' controls and panels"

        Friend Sub Attach(item As ListViewItem)
            For i As Integer = 0 To item.SubItems.Count - 1
                Dim cell = TryCast(item.SubItems(i), ListViewItem.ListViewSubControlItem)
                If cell IsNot Nothing Then AttachControl(cell.Control)
            Next
            Dim panelRow = TryCast(item, ListViewPanelItem)
            If panelRow IsNot Nothing AndAlso panelRow.Panel IsNot Nothing Then
                Dim panel As SWF.Control = panelRow.Panel
                panel.Dock = SWF.DockStyle.None
                AttachControl(panel)
                AddHandler panel.VisibleChanged, AddressOf PanelChanged
            End If
            RequestLayout()
        End Sub

        Friend Sub AttachControl(control As SWF.Control)
            If control Is Nothing OrElse control.Parent Is _body Then Return
            control.Location = New Point(0, -control.Height - 10)
            _body.Controls.Add(control)
            AddHandler control.SizeChanged, AddressOf PanelChanged
            RequestLayout()
        End Sub

        Friend Sub Detach(item As ListViewItem, dispose As Boolean)
            Dim gone As New List(Of SWF.Control)
            For i As Integer = 0 To item.SubItems.Count - 1
                Dim cell = TryCast(item.SubItems(i), ListViewItem.ListViewSubControlItem)
                If cell IsNot Nothing Then gone.Add(cell.Control)
            Next
            Dim panelRow = TryCast(item, ListViewPanelItem)
            If panelRow IsNot Nothing AndAlso panelRow.Panel IsNot Nothing Then
                RemoveHandler panelRow.Panel.VisibleChanged, AddressOf PanelChanged
                gone.Add(panelRow.Panel)
            End If
            For Each control As SWF.Control In gone
                RemoveHandler control.SizeChanged, AddressOf PanelChanged
                If control.Parent Is _body Then _body.Controls.Remove(control)
            Next
            If dispose AndAlso gone.Count > 0 Then
                ' Later, so that a control being clicked is not disposed under its own handler.
                Dim work As SWF.MethodInvoker = Sub()
                                                    For Each control As SWF.Control In gone
                                                        If control.Parent Is Nothing Then control.Dispose()
                                                    Next
                                                End Sub
                If IsHandleCreated Then BeginInvoke(work) Else work()
            End If
            RequestLayout()
        End Sub

        ''' <summary>A panel shown, hidden or resized, or a cell control resized: lay out again.</summary>
        Private Sub PanelChanged(sender As Object, e As EventArgs)
            If Not _inLayout Then RequestLayout()
        End Sub

#End Region

#Region "Layout"

        Friend Sub Repaint()
            _body.Invalidate()
        End Sub

        ''' <summary>Marks the layout stale; it is redone once, when the program is idle or the list is drawn.</summary>
        Friend Sub RequestLayout()
            _dirty = True
            If _inLayout Then Return
            If Not _posted AndAlso IsHandleCreated Then
                _posted = True
                BeginInvoke(New SWF.MethodInvoker(AddressOf PostedLayout))
            End If
            _body.Invalidate()
            _header.Invalidate()
        End Sub

        Private Sub PostedLayout()
            _posted = False
            If _dirty Then LayoutNow()
        End Sub

        Friend Sub LayoutIfNeeded()
            If _dirty Then LayoutNow()
        End Sub

        ''' <summary>
        ''' Places columns, rows, panels and controls. Panels are measured by Visible, which reads the panel's own
        ''' setting only while the list itself is shown; otherwise the layout waits until it is.
        ''' </summary>
        Friend Sub LayoutNow()
            If _inLayout Then Return
            If Not Visible Then
                _dirty = True
                Return
            End If
            _inLayout = True
            Try
                _dirty = False
                MeasureColumns()
                MeasureRows()
                ArrangeParts()
                PlaceChildren()
            Finally
                _inLayout = False
            End Try
            _body.Invalidate()
            _header.Invalidate()
        End Sub

        Private Sub MeasureColumns()
            Dim count As Integer = _list.Columns.Count
            ReDim _colLeft(count - 1)
            ReDim _colWidth(count - 1)
            Dim x As Integer = 0
            For i As Integer = 0 To count - 1
                Dim column As SWF.ColumnHeader = _list.Columns(i)
                Dim own = TryCast(column, ColumnHeader)
                Dim w As Integer = If(own IsNot Nothing AndAlso Not own.Visible, 0, Math.Max(0, column.Width))
                _colLeft(i) = x
                _colWidth(i) = w
                x += w
            Next
            _contentWidth = x
        End Sub

        Private Sub MeasureRows()
            Dim y As Integer = 0
            Dim rh As Integer = RowHeight
            For Each item As ListViewItem In _list.Items.Rows
                item.RowTop = y
                y += rh
                Dim panelRow = TryCast(item, ListViewPanelItem)
                If panelRow IsNot Nothing AndAlso panelRow.Panel IsNot Nothing AndAlso panelRow.Panel.Visible Then
                    item.PanelTop = y
                    y += panelRow.Panel.Height
                End If
            Next
            _contentHeight = y
        End Sub

        Private Sub ArrangeParts()
            Dim hh As Integer = RowHeight
            Dim vw As Integer = SWF.SystemInformation.VerticalScrollBarWidth
            Dim hh2 As Integer = SWF.SystemInformation.HorizontalScrollBarHeight
            Dim cw As Integer = ClientSize.Width, ch As Integer = ClientSize.Height
            Dim needV As Boolean = _contentHeight > ch - hh
            Dim needH As Boolean = _contentWidth > cw - If(needV, vw, 0)
            If needH AndAlso Not needV Then needV = _contentHeight > ch - hh - hh2
            Dim bodyW As Integer = Math.Max(0, cw - If(needV, vw, 0))
            Dim bodyH As Integer = Math.Max(0, ch - hh - If(needH, hh2, 0))
            _header.SetBounds(0, 0, bodyW, hh)
            _body.SetBounds(0, hh, bodyW, bodyH)

            _scrollY = Math.Max(0, Math.Min(_scrollY, _contentHeight - bodyH))
            _scrollX = Math.Max(0, Math.Min(_scrollX, _contentWidth - bodyW))
            _vScroll.Visible = needV
            If needV Then
                _vScroll.SetBounds(bodyW, 0, vw, ch - If(needH, hh2, 0))
                _vScroll.Minimum = 0
                _vScroll.Maximum = Math.Max(0, _contentHeight - 1)
                _vScroll.LargeChange = Math.Max(1, bodyH)
                _vScroll.SmallChange = RowHeight
                _vScroll.Value = _scrollY
            End If
            _hScroll.Visible = needH
            If needH Then
                _hScroll.SetBounds(0, ch - hh2, bodyW, hh2)
                _hScroll.Minimum = 0
                _hScroll.Maximum = Math.Max(0, _contentWidth - 1)
                _hScroll.LargeChange = Math.Max(1, bodyW)
                _hScroll.SmallChange = 20
                _hScroll.Value = _scrollX
            End If
        End Sub

        ''' <summary>Controls of rows out of sight are parked above the body, so positions stay small.</summary>
        Private Sub PlaceChildren()
            Dim rh As Integer = RowHeight
            Dim viewH As Integer = _body.ClientSize.Height
            For Each item As ListViewItem In _list.Items.Rows
                Dim top As Integer = item.RowTop - _scrollY
                Dim rowShown As Boolean = top + rh > 0 AndAlso top < viewH
                For i As Integer = 0 To item.SubItems.Count - 1
                    Dim cell = TryCast(item.SubItems(i), ListViewItem.ListViewSubControlItem)
                    If cell Is Nothing Then Continue For
                    Dim control As SWF.Control = cell.Control
                    If rowShown AndAlso i < _colWidth.Length AndAlso _colWidth(i) > 2 Then
                        ' Text boxes and combo boxes keep the height their font and border give them.
                        Dim h As Integer = If(TypeOf control Is SWF.TextBoxBase OrElse TypeOf control Is SWF.ComboBox, Math.Min(control.Height, rh), rh - 2)
                        control.SetBounds(_colLeft(i) - _scrollX + 1, top + (rh - h) \ 2, _colWidth(i) - 2, h)
                        If control.Height <> h Then control.Top = top + (rh - control.Height) \ 2
                    Else
                        Park(control)
                    End If
                Next
                Dim panelRow = TryCast(item, ListViewPanelItem)
                If panelRow IsNot Nothing AndAlso panelRow.Panel IsNot Nothing AndAlso panelRow.Panel.Visible Then
                    Dim panel As SWF.Control = panelRow.Panel
                    Dim ptop As Integer = item.PanelTop - _scrollY
                    If ptop + panel.Height > 0 AndAlso ptop < viewH Then
                        panel.SetBounds(0, ptop, _body.ClientSize.Width, panel.Height)
                    Else
                        panel.Width = _body.ClientSize.Width
                        Park(panel)
                    End If
                End If
            Next
        End Sub

        Private Shared Sub Park(control As SWF.Control)
            Dim y As Integer = -control.Height - 10
            If control.Top <> y Then control.Top = y
        End Sub

        Private Sub ScrollTo(x As Integer, y As Integer)
            If _inLayout Then Return
            If x = _scrollX AndAlso y = _scrollY Then Return
            _scrollX = x
            _scrollY = y
            LayoutNow()
        End Sub

        Friend Sub ScrollBy(dy As Integer)
            Dim maxY As Integer = Math.Max(0, _contentHeight - _body.ClientSize.Height)
            ScrollTo(_scrollX, Math.Max(0, Math.Min(maxY, _scrollY + dy)))
        End Sub

        Friend Sub EnsureVisible(item As ListViewItem)
            LayoutIfNeeded()
            If _dirty Then Return
            Dim viewH As Integer = _body.ClientSize.Height
            If item.RowTop < _scrollY Then
                ScrollTo(_scrollX, item.RowTop)
            ElseIf item.RowTop + RowHeight > _scrollY + viewH Then
                ScrollTo(_scrollX, item.RowTop + RowHeight - viewH)
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            RequestLayout()
        End Sub

        Protected Overrides Sub OnVisibleChanged(e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then LayoutNow()
        End Sub

        Protected Overrides Sub OnParentVisibleChanged(e As EventArgs)
            MyBase.OnParentVisibleChanged(e)
            If Visible Then LayoutNow()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            LayoutNow()
        End Sub

#End Region

#Region "Rows: drawing, mouse"

        Private Function RowAt(y As Integer) As ListViewItem
            Dim rows As List(Of ListViewItem) = _list.Items.Rows
            Dim target As Integer = y + _scrollY
            Dim lo As Integer = 0, hi As Integer = rows.Count - 1
            While lo <= hi
                Dim mid As Integer = (lo + hi) \ 2
                If rows(mid).RowTop > target Then
                    hi = mid - 1
                ElseIf rows(mid).RowTop + RowHeight <= target Then
                    lo = mid + 1
                Else
                    Return rows(mid)
                End If
            End While
            Return Nothing
        End Function

        Private Shared Function TextFlags(align As SWF.HorizontalAlignment) As SWF.TextFormatFlags
            Dim flags As SWF.TextFormatFlags = SWF.TextFormatFlags.VerticalCenter Or SWF.TextFormatFlags.SingleLine Or
                                               SWF.TextFormatFlags.EndEllipsis Or SWF.TextFormatFlags.NoPrefix
            Select Case align
                Case SWF.HorizontalAlignment.Center : flags = flags Or SWF.TextFormatFlags.HorizontalCenter
                Case SWF.HorizontalAlignment.Right : flags = flags Or SWF.TextFormatFlags.Right
            End Select
            Return flags
        End Function

        Private Sub PaintHeader(g As Graphics)
            LayoutIfNeeded()
            Dim h As Integer = _header.ClientSize.Height
            g.Clear(Color.FromArgb(236, 233, 216))
            Using line As New Pen(Color.FromArgb(199, 197, 178))
                For i As Integer = 0 To _colWidth.Length - 1
                    If _colWidth(i) = 0 Then Continue For
                    Dim column As SWF.ColumnHeader = _list.Columns(i)
                    Dim r As New Rectangle(_colLeft(i) - _scrollX, 0, _colWidth(i), h)
                    SWF.TextRenderer.DrawText(g, column.Text, _list.Font, Rectangle.Inflate(r, -4, 0), _list.ForeColor, TextFlags(column.TextAlign))
                    g.DrawLine(line, r.Right - 1, 2, r.Right - 1, h - 3)
                Next
                g.DrawLine(line, 0, h - 1, _header.ClientSize.Width, h - 1)
            End Using
        End Sub

        Private Sub PaintRows(g As Graphics, clip As Rectangle)
            LayoutIfNeeded()
            g.Clear(_list.BackColor)
            Dim rh As Integer = RowHeight
            Dim width As Integer = _body.ClientSize.Width
            Dim selectedBack As Color = Color.FromArgb(203, 225, 252)
            Using line As New Pen(Color.FromArgb(230, 230, 230))
                For Each item As ListViewItem In _list.Items.Rows
                    Dim top As Integer = item.RowTop - _scrollY
                    If top + rh <= clip.Top Then Continue For
                    If top >= clip.Bottom Then Exit For
                    Dim rowRect As New Rectangle(0, top, width, rh)
                    Using back As New SolidBrush(If(item.Selected, selectedBack, item.BackColor))
                        g.FillRectangle(back, rowRect)
                    End Using
                    For i As Integer = 0 To Math.Min(item.SubItems.Count, _colWidth.Length) - 1
                        If _colWidth(i) = 0 Then Continue For
                        Dim cell As ListViewItem.ListViewSubItem = item.SubItems(i)
                        If TypeOf cell Is ListViewItem.ListViewSubControlItem Then Continue For
                        Dim r As New Rectangle(_colLeft(i) - _scrollX + 3, top, _colWidth(i) - 6, rh)
                        SWF.TextRenderer.DrawText(g, cell.Text, item.Font, r, item.ForeColor, TextFlags(_list.Columns(i).TextAlign))
                    Next
                    g.DrawLine(line, 0, top + rh - 1, width, top + rh - 1)
                Next
            End Using
        End Sub

        Private _pressed As ListViewItem
        Private _tipRow As ListViewItem

        Private Sub RowsMouseDown(e As SWF.MouseEventArgs)
            _pressed = RowAt(e.Y)
            If _pressed Is Nothing Then
                For Each row As ListViewItem In _list.Items.Rows
                    row.SetSelected(False)
                Next
            ElseIf _list.MultiSelect AndAlso (SWF.Control.ModifierKeys And SWF.Keys.Control) = SWF.Keys.Control Then
                _pressed.Selected = Not _pressed.Selected
            Else
                For Each row As ListViewItem In _list.Items.Rows
                    row.SetSelected(row Is _pressed)
                Next
            End If
            _body.Invalidate()
        End Sub

        Private Sub RowsMouseMove(e As SWF.MouseEventArgs)
            If Not _list.ShowItemToolTips Then Return
            Dim row As ListViewItem = RowAt(e.Y)
            If row Is _tipRow Then Return
            _tipRow = row
            If _tip Is Nothing Then _tip = New SWF.ToolTip()
            _tip.SetToolTip(_body, If(row Is Nothing, "", row.ToolTipText))
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso _tip IsNot Nothing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>The column titles.</summary>
        Private NotInheritable Class HeaderStrip
            Inherits SWF.Control

            Private ReadOnly _surface As ListViewSurface

            Public Sub New(surface As ListViewSurface)
                _surface = surface
                SetStyle(SWF.ControlStyles.AllPaintingInWmPaint Or SWF.ControlStyles.OptimizedDoubleBuffer Or
                         SWF.ControlStyles.UserPaint Or SWF.ControlStyles.ResizeRedraw, True)
                SetStyle(SWF.ControlStyles.Selectable, False)
            End Sub

            Protected Overrides Sub OnPaint(e As SWF.PaintEventArgs)
                _surface.PaintHeader(e.Graphics)
            End Sub
        End Class

        ''' <summary>The rows; hosts the rows' controls and panels, placed by the surface (no docking here).</summary>
        Private NotInheritable Class RowArea
            Inherits SWF.Control

            Private Shared ReadOnly NoLayout As New ManualLayout()
            Private ReadOnly _surface As ListViewSurface

            Public Sub New(surface As ListViewSurface)
                _surface = surface
                SetStyle(SWF.ControlStyles.AllPaintingInWmPaint Or SWF.ControlStyles.OptimizedDoubleBuffer Or
                         SWF.ControlStyles.UserPaint Or SWF.ControlStyles.ResizeRedraw Or SWF.ControlStyles.Selectable Or
                         SWF.ControlStyles.StandardClick Or SWF.ControlStyles.StandardDoubleClick, True)
            End Sub

            Public Overrides ReadOnly Property LayoutEngine As SWF.Layout.LayoutEngine
                Get
                    Return NoLayout
                End Get
            End Property

            Protected Overrides Sub OnPaint(e As SWF.PaintEventArgs)
                _surface.PaintRows(e.Graphics, e.ClipRectangle)
            End Sub

            ''' <summary>
            ''' Selection follows the mouse only. The body handles no keys, so the arrow keys do not
            ''' move the selected row as they do in a Windows Forms list.
            ''' </summary>
            Protected Overrides Sub OnMouseDown(e As SWF.MouseEventArgs)
                If Not Focused Then Focus()
                _surface.RowsMouseDown(e)
                MyBase.OnMouseDown(e)
            End Sub

            Protected Overrides Sub OnMouseMove(e As SWF.MouseEventArgs)
                MyBase.OnMouseMove(e)
                _surface.RowsMouseMove(e)
            End Sub

            Protected Overrides Sub OnClick(e As EventArgs)
                MyBase.OnClick(e)
                _surface._list.RaiseRowClick()
            End Sub

            Protected Overrides Sub OnDoubleClick(e As EventArgs)
                MyBase.OnDoubleClick(e)
                If _surface._pressed IsNot Nothing Then _surface._list.RaiseRowDoubleClick()
            End Sub

            Protected Overrides Sub OnMouseWheel(e As SWF.MouseEventArgs)
                MyBase.OnMouseWheel(e)
                _surface.ScrollBy(-(e.Delta \ 120) * 3 * _surface.RowHeight)
            End Sub
        End Class

        Private NotInheritable Class ManualLayout
            Inherits SWF.Layout.LayoutEngine

            Public Overrides Function Layout(container As Object, layoutEventArgs As SWF.LayoutEventArgs) As Boolean
                Return False
            End Function
        End Class

#End Region

    End Class

End Namespace
