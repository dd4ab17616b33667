Imports Gizmox.WebGUI.Forms

Public Module UiExtensions

	''' <summary>
	''' Clears a datagridview and then updates it
	''' </summary>
	''' <param name="grid">The datagrid</param>
	<System.Runtime.CompilerServices.Extension> _
	Public Sub Clear(grid As DataGridView)
		grid.Rows.Clear()
		grid.Update()
	End Sub


	''' <summary>
	''' Clones a list into another one, effectively creating a copy of a list
	''' </summary>
	<System.Runtime.CompilerServices.Extension> _
	Public Function Clone(Of T)(list As List(Of T)) As List(Of T)
		' Shallow copy: both lists hold the same element references.
		Return New List(Of T)(list.ToArray())
	End Function

	''' <summary>
	''' Moves a Row together with his Tag
	''' </summary>
	''' <param name="DGV">The Datagrid</param>
	''' <param name="Origem">The row to be moved</param>
	''' <param name="Destino">The new position of the row</param>
	<System.Runtime.CompilerServices.Extension> _
	Public Sub MoveRow(DGV As DataGridView, Origem As Integer, Destino As Integer)
		' Clears the current cell so it does not point at the row while that row is removed
		' and reinserted.
		DGV.CurrentCell = Nothing
		Dim Aux As DataGridViewRow = DGV.Rows.Item(Origem)
		DGV.Rows.RemoveAt(Origem)
		' Destino is an index into the rows left after the removal. With rows A,B,C,D, moving
		' 0 to 2 gives B,C,A,D.
		DGV.Rows.Insert(Destino, Aux)
	End Sub

	<System.Runtime.CompilerServices.Extension> _
	Public Sub MoveRowAndSelect(DGV As DataGridView, Origem As Integer, Destino As Integer)
		DGV.MoveRow(Origem, Destino)
		' Rows(Destino) is the moved row, so it becomes current and selected.
		DGV.CurrentCell = DGV.Rows(Destino).Cells(0)
		DGV.CurrentRow.Selected = True
	End Sub

	<System.Runtime.CompilerServices.Extension> _
	Public Sub MoveRowAndSelect(LV As ListView, Origem As Integer, Destino As Integer)

		' Deselects the current item first so the moved item is not selected alongside it.
		If LV.SelectedIndex >= 0 Then LV.Items(LV.SelectedIndex).Selected = False
		Dim Aux As ListViewItem = LV.Items(Origem)
		LV.Items.RemoveAt(Origem)
		LV.Items.Insert(Destino, Aux)
		LV.Items(Destino).Selected = True
	End Sub

	<System.Runtime.CompilerServices.Extension> _
	Public Sub MoveRowAndSelectWithPagging(DGV As DataGridView, Origem As Integer, Destino As Integer)
		DGV.MoveRowAndSelect(Origem, Destino)
		' The grid goes back to page 1 after the move, whatever page the moved row is on.
		DGV.CurrentPage = 1
	End Sub


	<System.Runtime.CompilerServices.Extension> _
	Public Function ToDataTable(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue)) As DataTable
		Dim DataTable As New DataTable
		DataTable.Columns.Add("Key", GetType(TKey))
		DataTable.Columns.Add("Value", GetType(TValue))
		DataTable.AcceptChanges()
		Dim item As KeyValuePair(Of TKey, TValue)
		For Each item In dict
			DataTable.Rows.Add(item.Key, item.Value)
		Next
		' Marks the added rows as Unchanged, so the table reports no pending additions.
		DataTable.AcceptChanges()
		Return DataTable
	End Function

	<System.Runtime.CompilerServices.Extension> _
	Public Function ToDataTable(dict As Dictionary(Of Integer, String)) As DataTable
		Return ToDataTable(Of Integer, String)(dict)
	End Function

	''' <summary>
	''' Gets the Last Row Of the Grid
	''' </summary>
	''' <param name="grid"></param>
	''' <remarks>Frequently Used</remarks>
	<System.Runtime.CompilerServices.Extension> _
	Public Function LastRow(grid As DataGridView) As DataGridViewRow
		' Needs at least one row. With none, the index is -1.
		Return grid.Rows(grid.Rows.Count - 1)
	End Function

	<System.Runtime.CompilerServices.Extension> _
	  Public Sub BindToSimNao(combo As ComboBox)
		Dim dt As New DataTable
		dt.Columns.Add("Value", GetType(String))
		' Value holds the display text and Key the Boolean, so SelectedValue is True or False.
		dt.Columns.Add("Key", GetType(Boolean))
		dt.Rows.Add("Sim", True)
		dt.Rows.Add("Não", False)
		combo.ValueMember = "Key"
		combo.DisplayMember = "Value"
		combo.DataSource = dt
	End Sub

	''' <summary>
	''' Check if a number is inside the interval
	''' </summary>
	''' <param name="int">The number to check</param>
	''' <param name="min">the minimum of the interval</param>
	''' <param name="max">the maximum of the interval</param>
	<System.Runtime.CompilerServices.Extension> _
	   Public Function IsBetween(int As Integer, min As Integer, max As Integer) As Boolean
		' Both ends are inclusive: IsBetween(5, 5, 5) is True.
		If int < min OrElse int > max Then
			Return False
		End If
		Return True
	End Function

	''' <param name="dg">The Datagrid to check for Error Handling </param>
	''' <param name="rowIndex">The Index of the  Row Number of the Datagrid</param>
	''' <returns>True if the Should Ignore the Cell Click. Used when making a Datagrid CellClick Event.</returns>
	''' <remarks>Error Handling Only</remarks>
	<System.Runtime.CompilerServices.Extension> _
	Public Function SkipCellClick(dg As DataGridView, rowIndex As Integer) As Boolean
		' Any index outside 0..Count-1, such as -1, causes the click to be skipped.
		Dim rowNotExists = Not rowIndex.IsBetween(0, dg.Rows.Count - 1)
		Dim noCurrentRow = dg.CurrentRow Is Nothing
		Dim gridEmpty = dg.Rows.Count = 0
		Return rowNotExists OrElse noCurrentRow OrElse gridEmpty
	End Function

	''' <summary>
	''' Checks if a SelectedValueChanged Should Continue
	''' Caters For: Autodata Rebind, Empty Data Source, Wrong Type of DataSource
	''' </summary>
	''' <typeparam name="T">The Data Type of the SelectedValue so the casting is type-safe</typeparam>
	''' <param name="combo">The combo box to be used for event handling</param>
	''' <returns>True if it is a Processable Event; False if it Should be Skiped </returns>
	''' <remarks>Does implement a Soft-Lock System here, and also guarantees auto-rebinding; handles Generic Types in all cases</remarks>
	<System.Runtime.CompilerServices.Extension> _
	Public Function SkipSelectedValueChanged(Of T)(combo As ComboBox) As Boolean
		If combo.SelectedItem Is Nothing Then Return True
		If Not TypeOf combo.SelectedValue Is T Then Return True
		' Skips when the value, compared as text, matches the one stored in Tag, so a rebind
		' that restores the same value is not handled twice. Tag is then overwritten, so this
		' combo's Tag must be left to this method.
		Dim Result As Boolean = CStr(combo.SelectedValue) = CStr(combo.Tag)
		combo.Tag = combo.SelectedValue
		Return Result
	End Function


	<System.Runtime.CompilerServices.Extension> _
	Public Function GetTags(Of T)(rows As DataGridViewRowCollection) As List(Of T)
		Dim l = New List(Of T)()
		For Each row As DataGridViewRow In rows
			' Each Tag is converted to T. A Tag that cannot convert throws.
			l.Add(row.Tag)
		Next
		Return l
	End Function

	''' <summary>
	''' Moves selection and focus onto a cell
	''' </summary>
	''' <param name="dg"></param>
	''' <param name="column"></param>
	''' <param name="row"></param>
	''' <remarks>Fail-Safe</remarks>
	<System.Runtime.CompilerServices.Extension> _
	Public Sub CellSelect(ByRef dg As DataGridView, column As Integer, row As Integer)
		Dim RowCount = dg.Rows.Count - 1
		Dim ColumnCount = dg.Columns.Count - 1

		' Does nothing on an empty grid, a grid with no columns, or an index past the last
		' column or row.
		If RowCount < 0 Then Exit Sub
		If ColumnCount < 0 Then Exit Sub
		If column > ColumnCount Then Exit Sub
		If row > RowCount Then Exit Sub

		dg.CurrentCell = dg.Item(column, row)
	End Sub


	<System.Runtime.CompilerServices.Extension>
	Public Function ToText(values As IEnumerable, splitter As String) As String
		Dim l = New List(Of String)()
		For Each v As Object In values
			l.Add(v)
		Next
		Return String.Join(splitter, l.ToArray())
	End Function


	<System.Runtime.CompilerServices.Extension>
	Public Sub InsertInNewRowAtPosition(ByRef DT As DataTable, Destino As Integer, ParamArray values() As Object)
		Dim DR As DataRow = DT.NewRow
		For i As Integer = 0 To values.Length - 1
			' Values fill columns by position from column 0. More values than columns throws.
			DR.Item(i) = values(i)
		Next
		DT.Rows.InsertAt(DR, Destino)
		' Accepts every pending change in the table, not only the new row.
		DT.AcceptChanges()
	End Sub

	<System.Runtime.CompilerServices.Extension>
	Public Sub SetDataSource(cmb As ComboBox, source As Object, value As String, display As String)
		cmb.DataSource = source
		cmb.DisplayMember = display
		cmb.ValueMember = value

	End Sub

	''' <summary>
	''' Converts this stream to a byte array
	''' </summary>
	''' <param name="stream">the stream to convert</param>
	<System.Runtime.CompilerServices.Extension> _
	Public Function AsByteArray(ByRef stream As IO.Stream) As Byte()
		'Buil the file data
		Dim length As Integer = Convert.ToInt32(stream.Length)
		' Convert.ToInt32 throws OverflowException for streams longer than Integer.MaxValue
		' bytes.
		Dim storedFileContents As Byte() = New [Byte](length - 1) {}
		stream.Position = 0
		Dim lidos As Integer = 0
		' A read may return fewer bytes than asked, so it repeats until the stream is read.
		Do While lidos < length
			Dim n As Integer = stream.Read(storedFileContents, lidos, length - lidos)
			If n = 0 Then Exit Do
			lidos += n
		Loop
		Return storedFileContents
	End Function

	''' <summary>
	''' Attempts to Cast a ListView Item Panel into a Custom Control
	''' </summary>
	<System.Runtime.CompilerServices.Extension> _
	Public Function TryCastObjectPanelTo(Of T As Control)(item As ListViewItem) As T
		' Returns Nothing when the item is not a panel item or its panel is not a T.
		Dim dataItem = TryCast(item, ListViewPanelItem)

		If dataItem Is Nothing Then Return Nothing

		Return TryCast(dataItem.Panel, T)
	End Function
	''' <summary>
	''' Selects the first page that is visible
	''' </summary>
	''' <param name="tab"></param>
	<System.Runtime.CompilerServices.Extension> _
	Public Sub SelectedFirstVisibleItem(ByRef tab As Gizmox.WebGUI.Forms.TabControl)
		' Hidden pages are skipped. If none is visible, the selection is left as it is.
		For Each item As Gizmox.WebGUI.Forms.TabPage In tab.TabPages
			If Not item.Visible Then Continue For
			tab.SelectedItem = item
			Exit For
		Next
	End Sub

End Module
