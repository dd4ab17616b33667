Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports ManuaisEscolares.Models
Imports ManuaisEscolares.Services
Imports Xunit
Imports SWF = System.Windows.Forms

''' <summary>
''' As ajudas de interface que o resto do programa escolar chama, nos controlos do substituto, com os dados dos serviços.
''' </summary>
Public Class UiExtensionsTests

    ''' <summary>
    ''' Returns the first cell of each row as text, in grid order; the grid has one column, so the
    ''' asserts below compare the row order by title.
    ''' </summary>
    Private Function Titulos(Grelha As DataGridView) As String()
        Return Grelha.Rows.Cast(Of SWF.DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray
    End Function

    <Fact>
    Public Sub AGrelhaMoveSelecionaEDevolveAsLinhasComAsEtiquetas()
        ' The table is emptied first so that GetManuaisAnoLetivo(2024) gives back just these four
        ' manuals, which the later asserts expect in the order A, B, C, D.
        BaseDados.Limpa()
        For Each T In {"A", "B", "C", "D"}
            BaseDados.NovoManual(T, "978-" & T, "Disc", 1, 7)
        Next
        Dim Janela As New Form
        ' With no blank new row, the row counts, LastRow and SkipCellClick see only the four
        ' manuals.
        Dim Grelha As New DataGridView With {.AllowUserToAddRows = False}
        Grelha.Columns.Add("Titulo", "Título")
        Janela.Controls.Add(Grelha)
        Janela.Show()
        For Each M In New ManuaisGeral().GetManuaisAnoLetivo(2024)
            ' Rows.Add returns the new row's index, and the Manual in its Tag is what GetTags
            ' reads back at the end, in the grid's current order.
            Grelha.Rows(Grelha.Rows.Add(M.Titulo)).Tag = M
        Next

        ' Row 0 (A) is taken out and put back at index 2, so B and C shift up: B, C, A, D.
        Grelha.MoveRow(0, 2)
        Assert.Equal({"B", "C", "A", "D"}, Titulos(Grelha))
        ' D moves from index 3 to the front, and that row becomes the current, selected row.
        Grelha.MoveRowAndSelect(3, 0)
        Assert.Equal({"D", "B", "C", "A"}, Titulos(Grelha))
        Assert.Equal(0, Grelha.CurrentRow.Index)
        Assert.True(Grelha.CurrentRow.Selected)
        Grelha.CurrentPage = 3
        ' From page 3, moving D from index 0 to index 1 gives B, D, C, A; the page goes back to 1
        ' and the current row follows D.
        Grelha.MoveRowAndSelectWithPagging(0, 1)
        Assert.Equal(1, Grelha.CurrentPage)
        Assert.Equal(1, Grelha.CurrentRow.Index)
        Assert.Equal("A", Grelha.LastRow().Cells(0).Value)
        Assert.Equal({"B", "D", "C", "A"}, Grelha.Rows.GetTags(Of Manual)().Select(Function(m) m.Titulo))

        ' With four rows, index 3 is a real row; -1 and 4 lie outside the rows, so those clicks
        ' are skipped.
        Assert.False(Grelha.SkipCellClick(3))
        Assert.True(Grelha.SkipCellClick(-1))
        Assert.True(Grelha.SkipCellClick(4))
        ' The arguments are column and then row: (0, 2) reaches row 2, while column 1 (this grid
        ' has no second column) and row 4 (past the last row) leave the current cell on row 2.
        Grelha.CellSelect(0, 2)
        Assert.Equal(2, Grelha.CurrentCell.RowIndex)
        Grelha.CellSelect(1, 3)
        Grelha.CellSelect(0, 4)
        Assert.Equal(2, Grelha.CurrentCell.RowIndex)

        Grelha.Clear()
        Assert.Equal(0, Grelha.Rows.Count)
        Assert.Null(Grelha.CurrentRow)
        Janela.Dispose()
    End Sub

    <Fact>
    Public Sub AListaMoveESelecionaDevolveOPainelEOSeparadorVisivel()
        Dim Lista As New ListView
        For Each T In {"A", "B", "C"}
            Dim Linha As New ListViewItem
            Linha.SubItems.Add(T)
            Lista.Items.Add(Linha)
        Next
        Lista.Items(0).Selected = True
        ' The selection moves with the item: A goes from index 0 to index 2, and index 2 is the
        ' selected one.
        Lista.MoveRowAndSelect(0, 2)
        Assert.Equal({"B", "C", "A"}, Lista.Items.Cast(Of ListViewItem).Select(Function(x) x.SubItems(0).Text))
        Assert.Equal({2}, Lista.SelectedIndices.ToArray)

        Dim Painel As New UserControl
        ' The item holds the panel, so a cast to its own type gives the same instance back, while
        ' another type, or an item with no panel, gives Nothing.
        Dim ComPainel = Lista.Items.Add(Painel, "painel")
        Assert.Same(Painel, ComPainel.TryCastObjectPanelTo(Of UserControl)())
        Assert.Null(ComPainel.TryCastObjectPanelTo(Of Button)())
        Assert.Null(Lista.Items(0).TryCastObjectPanelTo(Of UserControl)())

        Dim Separadores As New TabControl
        Dim Um As New TabPage With {.Visible = False}, Dois As New TabPage
        Separadores.TabPages.AddRange({Um, Dois})
        ' The hidden first tab is passed over, so the second tab is selected.
        Separadores.SelectedFirstVisibleItem()
        Assert.Same(Dois, Separadores.SelectedItem)
    End Sub

    <Fact>
    Public Sub AsCaixasDeEscolhaLigamAosDadosEIgnoramOValorRepetido()
        Dim Janela As New Form
        Dim SimNao As New ComboBox, Anos As New ComboBox
        Janela.Controls.AddRange({SimNao, Anos})
        Janela.Show()

        ' Binding picks index 0, which is True shown as "Sim"; index 1 is False shown as "Não".
        SimNao.BindToSimNao()
        Assert.Equal({True, "Sim"}, {SimNao.SelectedValue, SimNao.Text})
        SimNao.SelectedIndex = 1
        Assert.Equal({False, "Não"}, {SimNao.SelectedValue, SimNao.Text})

        Dim Dic = New AnosEscolares().DaDicionarioAnosEscolares()
        ' "Key" is the value member and "Value" the display member, and the first row ends up
        ' selected, as the asserts check.
        Anos.SetDataSource(Dic.ToDataTable(), "Key", "Value")
        Assert.Equal(Dic.Count, Anos.Items.Count)
        Assert.Equal(Dic.First.Value, Anos.Text)
        Assert.Equal(Dic.First.Key, CInt(Anos.SelectedValue))

        Dim Ids = New AnosEscolares().DaDicionarioAnosEscolaresIds().ToDataTable()
        ' The Key column is typed String, and no rows are left pending as changes.
        Assert.Equal(GetType(String), Ids.Columns("Key").DataType)
        Assert.Null(Ids.GetChanges())

        ' The first call with a value gives False and a repeat of the same value gives True; a new
        ' index gives False again, while the String request right after it and a new combo with
        ' nothing selected give True.
        Assert.False(Anos.SkipSelectedValueChanged(Of Integer)())
        Assert.True(Anos.SkipSelectedValueChanged(Of Integer)())
        Anos.SelectedIndex = 1
        Assert.False(Anos.SkipSelectedValueChanged(Of Integer)())
        Assert.True(Anos.SkipSelectedValueChanged(Of String)())
        Assert.True(New ComboBox().SkipSelectedValueChanged(Of Integer)())
        Janela.Dispose()
    End Sub

    <Fact>
    Public Sub AsAjudasDeDadosCopiamComparamJuntamInseremELeem()
        Dim Lista As New List(Of Integer)({1, 2})
        ' The copy is a separate list, so adding 3 to it leaves the original at 1, 2.
        Dim Copia = Lista.Clone()
        Copia.Add(3)
        Assert.Equal({1, 2}, Lista)

        ' Both ends of the range count as inside: 5 and 7 pass, 4 and 8 do not.
        Assert.True(5.IsBetween(5, 7) AndAlso 7.IsBetween(5, 7))
        Assert.False(4.IsBetween(5, 7) OrElse 8.IsBetween(5, 7))
        Assert.Equal("1, 2, 3", Copia.ToText(", "))

        Dim Tabela As New DataTable
        Tabela.Columns.Add("ID", GetType(Integer))
        Tabela.Columns.Add("Nome")
        Tabela.Rows.Add(1, "a")
        ' The new row goes in at position 0, before "a". Afterwards the table has no pending
        ' changes, which includes the row added earlier.
        Tabela.InsertInNewRowAtPosition(0, -1, "(todos)")
        Assert.Equal({"(todos)", "a"}, Tabela.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Nome"))))
        Assert.Null(Tabela.GetChanges())

        Dim Fluxo As IO.Stream = New IO.MemoryStream(New Byte() {1, 2, 3})
        Assert.Equal(New Byte() {1, 2, 3}, Fluxo.AsByteArray())
        Dim Escrito As IO.Stream = New IO.MemoryStream
        ' After Write the stream's position is at its end, yet AsByteArray still returns both
        ' bytes.
        Escrito.Write(New Byte() {4, 5}, 0, 2)
        Assert.Equal(New Byte() {4, 5}, Escrito.AsByteArray())
    End Sub

End Class
