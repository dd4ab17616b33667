' Shows a school-manuals tab in which the manuals of the current context are grouped into one list
' row per group. Each row hosts a hidden GrupoManuaisControl that expands under it to show the
' group's individual manuals. PopulateForm must run first: it stores the window data and builds
' the year and school tables and lookups that rows, editors and the export all read. CarregaInfoLV
' then loads the manuals, adds stock or narrows them by program, groups them, and fills the list
' through FiltrarManuais. The new-manual and edit dialogs, the import and the delete callback all
' end by reloading through CarregaInfoLV, so the list is rebuilt after each change.
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports GalmelioMais.Core.Extensions.Collections

Public Class TabManuaisEscolares
    Inherits GalmelioMais.Core.Web.UserControlBase
    Dim inicio As Boolean
    Dim dic As Dictionary(Of Integer, Integer)
    Dim dcDatas As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Dim dcValores As Dictionary(Of Double, String) = New Dictionary(Of Double, String)
    Dim dcDatasPag As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Dim dcSectores As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Dim dcFornecedores As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Dim dicAbreviaturasSetores As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Dim DTEscolas As DataTable
    Dim DTEscolasAtivas As DataTable
    ''' <summary>
    ''' Year choices passed to the editor dialogs. It has the sorted service years, then six fixed
    ''' extra rows, and a placeholder row at the top.
    ''' </summary>
    Dim DTTAnosEscolares As DataTable         'Tabela Virtual
    Dim DTProcAtivos As DataTable
    ''' <summary>
    ''' Every manual loaded by the last CarregaInfoLV, after the ALUNOS narrowing. The export reads
    ''' this list, so it ignores the on-screen filters, and EditarLinhaPrincipal checks a row
    ''' against it.
    ''' </summary>
    Dim LManuais As List(Of Models.Manual) = New List(Of Models.Manual)
    Dim sManuais As New Services.ManuaisGeral
    ''' <summary>
    ''' Stock quantity keyed by ID_ManualEscolarAnoLetivo. It is only reloaded for SASE; otherwise
    ''' it stays the empty dictionary created here, so every stock lookup falls back to 0.
    ''' </summary>
    Dim DcStockManuais As New Dictionary(Of Integer, Integer)
    Dim DicAnosEscolares As Dictionary(Of Integer, String)
    Dim DicEscolas As Dictionary(Of Integer, String)
    ''' <summary>
    ''' The group control toggled most recently, so that opening another row can collapse it. It is
    ''' reset whenever the rows are rebuilt, because the old controls are discarded.
    ''' </summary>
    Dim GrupoAberto As GrupoManuaisControl = Nothing
    ''' <summary>
    ''' The manual whose row EditarManClosed searches for and re-expands after the list is reloaded.
    ''' </summary>
    Private ManualEscolhido As Models.Manual = Nothing
    ''' <summary>
    ''' Groups built from LManuais by ISBN and school year. FiltrarManuais filters these groups, not
    ''' the raw list.
    ''' </summary>
    Private GrupoManuais As Models.ManuaisAgrupados
    Private DadosInfoJan As Models.DadosInformativosJanela

    Public Event RefrescarMovimentosStock()

    ''' <summary>
    ''' Entry point, and it must run before anything else. The year and school sources are built
    ''' before CarregaInfoLV because AddRow reads DicEscolas and DicAnosEscolares for each row. The
    ''' status and export buttons are hidden for the ALUNOS program.
    ''' </summary>
    Public Sub PopulateForm(ByVal DadosInfoJan As Models.DadosInformativosJanela)
        Cursor = Cursors.WaitCursor

        Me.DadosInfoJan = DadosInfoJan
        CreateDataSourceAnosEscolares()
        CreateDataSourceEscolas()
        CarregaInfoLV()
        DefineAcesso()
        PosicionaFiltros()
        GrupoAberto = Nothing

        If Me.DadosInfoJan.Prog = Services.TipoPrograma.ALUNOS Then
            btEstados.Visible = False
            btExportar.Visible = False
        End If

        Cursor = Cursors.Default
    End Sub

    Private Function GetDicTamanhos() As Dictionary(Of Integer, Integer)
        GetDicTamanhos = New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To LV_ManuaisEsc.Columns.Count - 1
            GetDicTamanhos(i) = LV_ManuaisEsc.Columns(i).Width
        Next
    End Function

#Region " Fill DataSources"
    ''' <summary>
    ''' Fills DTTAnosEscolares and DicAnosEscolares from the year service, ordered by ID, so lookups
    ''' by Fk_AnoEscolar in rows and in the export resolve to the year label.
    ''' </summary>
    Private Sub CreateDataSourceAnosEscolares()
        Cursor = Cursors.WaitCursor
        Dim dic As Dictionary(Of Integer, String)
        Dim escolas As New Services.Escolas
        Dim anos As New Services.AnosEscolares
        DTTAnosEscolares = New DataTable
        DTTAnosEscolares.Columns.Add("ID", GetType(Integer))
        DTTAnosEscolares.Columns.Add("Valor", GetType(String))
        dic = anos.DaDicionarioAnosEscolares
        dic = (From linha In dic
                 Order By linha.Key).ToDictionary(Function(x) x.Key, Function(y) y.Value)
        DicAnosEscolares = dic

        For Each k As Integer In dic.Keys
            DTTAnosEscolares.Rows.Add(k, dic(k))
        Next

        ' These six rows exist only in the table offered to the editor and are added after the
        ' sorted years. DicAnosEscolares does not contain their IDs, so such a year shows as blank
        ' in the list and in the export.
        DTTAnosEscolares.Rows.Add(99014, "PROF-10")
        DTTAnosEscolares.Rows.Add(99015, "PROF-11")
        DTTAnosEscolares.Rows.Add(99016, "PROF-12")

        DTTAnosEscolares.Rows.Add(99914, "REC-10")
        DTTAnosEscolares.Rows.Add(99915, "REC-11")
        DTTAnosEscolares.Rows.Add(99916, "REC-12")

        ' The placeholder goes in last so that it ends up above the sorted years.
        DTTAnosEscolares.InsertInNewRowAtPosition(0, 0, "Escolher ano")
        DTTAnosEscolares.AcceptChanges()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds two school tables with the same columns: DTEscolas from the lookup called with False,
    ''' and DTEscolasAtivas from the call with True. Both are sorted by name, skip blank names and
    ''' get an "Escolher Escola" placeholder row.
    ''' </summary>
    Private Sub CreateDataSourceEscolas()
        Cursor = Cursors.WaitCursor

        Dim dic As Dictionary(Of Integer, String)
        Dim Escolas As New Services.Escolas

        DTEscolas = New DataTable
        DTEscolas.Columns.Add("ID", GetType(Integer))
        DTEscolas.Columns.Add("Valor", GetType(String))
        DTEscolasAtivas = New DataTable
        ' Clone copies only the columns, so DTEscolasAtivas starts empty with the same ID/Valor
        ' schema as DTEscolas.
        DTEscolasAtivas = DTEscolas.Clone
        ' DicEscolas keeps every entry, blank names included, because rows and the export use it
        ' for lookups by IDEscola. Only the tables drop blank names.
        DicEscolas = Escolas.DaDicIdNomeEscolaAgrupamento(False)

        DicEscolas = (From linha In DicEscolas
                      Order By linha.Value).ToDictionary(Function(x) x.Key, Function(y) y.Value)

        For Each r In DicEscolas
            If r.Value = "" Then Continue For
            DTEscolas.Rows.Add(r.Key, r.Value)
        Next

        DTEscolas.InsertInNewRowAtPosition(0, 0, "Escolher Escola")
        DTEscolas.AcceptChanges()

        dic = Escolas.DaDicIdNomeEscolaAgrupamento(True)
        For Each r In (From linha In dic
                       Order By linha.Value).ToDictionary(Function(x) x.Key, Function(y) y.Value)
            If r.Value = "" Then Continue For
            DTEscolasAtivas.Rows.Add(r.Key, r.Value)
        Next

        DTEscolasAtivas.InsertInNewRowAtPosition(0, 0, "Escolher Escola")
        DTEscolasAtivas.AcceptChanges()

        Cursor = Cursors.Default
    End Sub


#End Region

    ''' <summary>
    ''' The manuals are always fetched from the service and then narrowed locally. The empty list
    ''' passed in is the service's own argument. After grouping, the rows are rebuilt with the
    ''' current filter text, so the filters survive a reload.
    ''' </summary>
    Private Sub CarregaInfoLV()

        LManuais = sManuais.GetManuaisEscolares(New List(Of Integer))

        ' Only SASE loads stock and writes it onto each manual before grouping, so the group
        ' totals shown in the Stock column can use it. The column is hidden for the other
        ' programs.
        If DadosInfoJan.Prog = Services.TipoPrograma.SASE Then
            DcStockManuais = sManuais.GetQtStockManuais()
            AtribuiStock()
            cStock.Visible = True
        Else
            cStock.Visible = False
        End If

        ' For ALUNOS, a manual stays if either its reference year or its own year is among the
        ' requested year IDs and it belongs to the current school year. For example, with years
        ' {5,6}, a manual with reference year 7 and year 6 is kept. A null year list becomes
        ' empty, so nothing passes.
        If DadosInfoJan.Prog = Services.TipoPrograma.ALUNOS Then
            If DadosInfoJan.ListaIdsAnos Is Nothing Then DadosInfoJan.ListaIdsAnos = New List(Of Integer)
            Dim tmpListaIDsAnos As Integer() = DadosInfoJan.ListaIdsAnos.ToArray
            Dim tmpLDisciplinas = DadosInfoJan.ListaDisciplinas

            LManuais = LManuais.FindAll(Function(x) (x.Fk_AnoEscolarRef.IsIn(tmpListaIDsAnos) Or x.Fk_AnoEscolar.IsIn(tmpListaIDsAnos)) And x.AnoLetivo = DadosInfoJan.AnoLetivo)
            ' The discipline filter keeps names that start with any given prefix. For example,
            ' "MAT" keeps "MATEMÁTICA A". An empty or null list skips this step entirely.
            If tmpLDisciplinas IsNot Nothing AndAlso tmpLDisciplinas.Any Then
                LManuais = LManuais.FindAll(Function(x) tmpLDisciplinas.Any(Function(z) x.Disciplina.StartsWith(z)))

            End If
            LManuais = LManuais.OrderBy(Function(x) x.Fk_AnoEscolarRef).ThenBy(Function(y) y.Disciplina).ToList()

        End If

        GrupoManuais = New Models.ManuaisAgrupados(LManuais)
        GrupoManuais.AgrupaManuaisISBN_Ano(DadosInfoJan.AnoLetivo)
        FillLV(FiltrarManuais)
        ' Publishes the distinct school-year IDs of the loaded manuals for the reporting helper.
        ' This runs on every reload.
        ReportingHelper.Reporting_TabManuaisEscolares_ListaAnosManuais = (From x In LManuais Select x.Fk_AnoEscolar Distinct).ToList
    End Sub
    ''' <summary>
    ''' Copies stock onto each manual by its school-year manual ID. Manuals with no stock entry get
    ''' 0.
    ''' </summary>
    Private Sub AtribuiStock()
        For Each Man In LManuais
            Man.Stock = DcStockManuais.Try(Man.ID_ManualEscolarAnoLetivo, 0)
        Next
    End Sub

    ''' <summary>
    ''' Clears and rebuilds every row from the given groups. The stock flag is passed down to each
    ''' group control so that only SASE shows stock inside the expanded lists.
    ''' </summary>
    Private Sub FillLV(ByVal GrupoManuais As List(Of Models.ManuaisAgrupados.InfoGrupo))
        inicio = True
        Cursor = Cursors.WaitCursor
        Dim MostrarStock As Boolean = True

        If DadosInfoJan.Prog <> Services.TipoPrograma.SASE Then
            MostrarStock = False
        End If

        Dim OrdenarPorclick As Boolean = False

        LV_ManuaisEsc.Items.Clear()
        Dim dictCriteria As New Dictionary(Of String, String)

        For Each r In GrupoManuais
            AddRow(r, MostrarStock)
        Next

        GrupoAberto = Nothing
        inicio = False
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds one list row for a group. The row's text and subitems come from the group's main
    ''' manual. The Stock subitem is the group total from GetTotalStock.
    ''' </summary>
    Private Sub AddRow(ByVal r As Models.ManuaisAgrupados.InfoGrupo, ByVal MostrarStock As Boolean)

        Dim Corlinha As Color
        ' Zebra striping is decided before the item is added: the first row (count 0) is white,
        ' the second is light grey, and so on. This holds after any refilter, since FillLV clears
        ' the list first.
        If LV_ManuaisEsc.Items.Count Mod 2 = 0 Then
            Corlinha = Color.White
        Else
            Corlinha = Color.FromArgb(240, 240, 240)
        End If

        Dim item As New ListViewItem(New String() {})
        Dim Escola = DicEscolas.Try(r.LinhaPrincipal.IDEscola, "")
        Dim Ano As String = DicAnosEscolares.Try(r.LinhaPrincipal.Fk_AnoEscolar, "")

        Dim UcGrupo As New GrupoManuaisControl
        Dim Tooltip_AnosDiferentes As String = ""

        ' When the group's manuals span several years, only the main manual's year is shown with
        ' "..." appended, and the tooltip gets an extra line listing the years.
        If r.TemAnosDiferentes Then
            Tooltip_AnosDiferentes = vbCrLf & "Anos: " & r.ConvertInfoAnosParaInfoTooltip
            Ano = Ano & "..."
        End If

        UcGrupo.Visible = False
        ' The hidden group control becomes the item's object panel. Expande and
        ' EditarLinhaPrincipal get it back through TryCastObjectPanelTo, so rows must be added
        ' this way for expansion to work.
        item = LV_ManuaisEsc.Items.Add(UcGrupo, r.LinhaPrincipal.Titulo)
        item.SubItems.AddRange(New String() {r.LinhaPrincipal.Disciplina, r.LinhaPrincipal.ISBN, Ano, r.GetTotalStock})
        item.ToolTipText = r.LinhaPrincipal.Titulo & vbCrLf & r.LinhaPrincipal.Disciplina & Tooltip_AnosDiferentes
        UcGrupo.PopulateForm(Me,
                             DadosInfoJan,
                             r.LinhaPrincipal.IDManual,
                             r.ListaManuais,
                             DicEscolas,
                             DicAnosEscolares,
                             MostrarStock,
                             True
                             )
        ' The Tag holds the main manual. The click, edit and re-expand code all read the row's
        ' manual from here.
        item.Tag = r.LinhaPrincipal
        item.BackColor = Corlinha
        item.ForeColor = Color.DimGray
        item.Font = New Font(Font, FontStyle.Regular)
        item.Update()

    End Sub

    Private Function FormatCombo(ByVal icolor As System.Drawing.Color, ByVal DT As DataTable) As Gizmox.WebGUI.Forms.ComboBox
        Dim DDlRET As New Gizmox.WebGUI.Forms.ComboBox
        DDlRET.Name = System.Guid.NewGuid().ToString
        DDlRET.BorderColor = Drawing.Color.Transparent
        DDlRET.ForeColor = Drawing.Color.DimGray
        DDlRET.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        DDlRET.BackColor = icolor
        DDlRET.MaxDropDownItems = 20
        DDlRET.SetDataSource(DT, "ID", "Valor")

        Return DDlRET
    End Function

    Private Sub DesativarLinhasSelecionadas()
        For i As Integer = 0 To LV_ManuaisEsc.SelectedIndices.Count - 1
            LV_ManuaisEsc.Items(LV_ManuaisEsc.SelectedIndices(i)).Selected = False
        Next
    End Sub

    ''' <summary>
    ''' A click stores the row's manual as the chosen one and toggles its group panel.
    ''' </summary>
    Private Sub LVManuais_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_ManuaisEsc.Click
        If LV_ManuaisEsc.SelectedItem Is Nothing Then Exit Sub
        Dim selectedlvItem As ListViewItem = Me.LV_ManuaisEsc.SelectedItem
        Dim Man As Models.Manual = selectedlvItem.Tag
        ManualEscolhido = Man
        Dim litem As ListViewItem = LV_ManuaisEsc.SelectedItem
        If litem Is Nothing Then Exit Sub
        Expande(litem, Man)
    End Sub

    ''' <summary>
    ''' Toggles the row's group panel. When the panel is hidden, the inner selection is cleared. A
    ''' previously opened group with a different ID is collapsed, so opening B after A hides A. The
    ''' toggled group is recorded as GrupoAberto even when it has just been closed.
    ''' </summary>
    Public Sub Expande(ByVal selectedlvItem As Gizmox.WebGUI.Forms.ListViewItem, ByVal Man As Models.Manual)
        Dim selected As GrupoManuaisControl
        selected = selectedlvItem.TryCastObjectPanelTo(Of GrupoManuaisControl)
        If selected Is Nothing Then Exit Sub

        selected.Visible = Not selected.Visible
        If selected.Visible = False Then selected.LV_ManuaisEsc.SelectedItem = Nothing

        If GrupoAberto IsNot Nothing Then
            If GrupoAberto.ID <> selected.ID Then GrupoAberto.Visible = False
        End If
        GrupoAberto = selected
    End Sub
    ''' <summary>
    ''' Opens the editor on a blank manual for the current school year, marked as new. Unlike
    ''' editing, it is offered only the DTEscolasAtivas schools. ManualEscolhido is set to the
    ''' object handed to the dialog, so that after saving EditarManClosed looks for a row with its
    ''' ISBN and reference year.
    ''' </summary>
    Private Sub btNovoManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNovoManual.Click

        Dim manual As New Models.Manual(0,
                                        "",
                                        "",
                                        "",
                                        "",
                                        "",
                                        0,
                                        "",
                                        0,
                                        0,
                                        DadosInfoJan.AnoLetivo,
                                        0,
                                        True,
                                        0,
                                        False,
                                        False,
                                        0,
                                        0,
                                        True
                                        )

        Dim JDadosEscola As New JEditarManualGeral
        JDadosEscola.dto = manual
        JDadosEscola.Novo = True
        ManualEscolhido = JDadosEscola.dto
        JDadosEscola.PopulateForm(DadosInfoJan.Prog, manual, DTTAnosEscolares, DTEscolasAtivas, DadosInfoJan.AnoLetivo, DadosInfoJan.AnoEconomico, DadosInfoJan.AnoLetivoTexto, DadosInfoJan.IP, DadosInfoJan.Username, DadosInfoJan.TipoUtilizadorProgramaGalmelio)
        AddHandler JDadosEscola.GravouDados, AddressOf EditarManClosed
        JDadosEscola.ShowDialog()

    End Sub

    ''' <summary>
    ''' Runs after the editor saves. The list is reloaded, and then the row matching the chosen
    ''' manual is re-expanded. If no manual was chosen, it returns before re-expanding and before
    ''' raising RefrescarMovimentosStock.
    ''' </summary>
    Public Sub EditarManClosed()
        CarregaInfoLV()
        If ManualEscolhido Is Nothing Then Exit Sub

        ProcuraExpandeLinha(ManualEscolhido)

        RaiseEvent RefrescarMovimentosStock()
    End Sub

    ''' <summary>
    ''' Public reload after a deletion. It always raises RefrescarMovimentosStock so that stock
    ''' movements shown elsewhere are refreshed.
    ''' </summary>
    Public Sub ApagouManual()
        CarregaInfoLV()
        RaiseEvent RefrescarMovimentosStock()
    End Sub

    Private Sub btEstados_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btEstados.Click
        Dim JConfEstadosManuais As New JConfEstadosManuais
        JConfEstadosManuais.PopulateForm(DadosInfoJan.AnoLetivo, DadosInfoJan.AnoEconomico, DadosInfoJan.IP, DadosInfoJan.Username)
        JConfEstadosManuais.ShowDialog()
    End Sub

    Private Sub DefineAcesso()

    End Sub

    ''' <summary>
    ''' Upper-cases the title and discipline text before passing them to the group filter, together
    ''' with the active-only checkbox.
    ''' </summary>
    Private Function FiltrarManuais() As List(Of Models.ManuaisAgrupados.InfoGrupo)
        Dim ProcuraTitulo As String = txtProcTitulo.Text.ToUpper()
        Dim Disciplina As String = txtProcDisciplina.Text.ToUpper()
        Dim soAtivos As Boolean = chkAtivos.Checked()

        Return GrupoManuais.Filtrar(ProcuraTitulo, Disciplina, soAtivos)

    End Function

    Private Sub txtProcTitulo_EnterKeyDown(ByVal objSender As Object, ByVal objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtProcTitulo.EnterKeyDown
        FillLV(FiltrarManuais)
    End Sub

    Private Sub txtProcEscola_EnterKeyDown(ByVal objSender As Object, ByVal objArgs As Gizmox.WebGUI.Forms.KeyEventArgs)
        FillLV(FiltrarManuais)
    End Sub

    Private Sub txtProcDisciplina_EnterKeyDown(ByVal objSender As Object, ByVal objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtProcDisciplina.EnterKeyDown
        FillLV(FiltrarManuais)
    End Sub

    ''' <summary>
    ''' Acts only when the import window reports it saved. The success message depends on Sucesso,
    ''' but the full reload through PopulateForm happens either way, followed by another fill with
    ''' the current filters.
    ''' </summary>
    Private Sub ImportacaoFechada(ByVal sender As Object, ByVal e As EventArgs)
        Dim jan = TryCast(sender, JImportarManuais)
        If jan Is Nothing Then Exit Sub

        If jan.Guardado Then
            If jan.Sucesso Then MyMsg.W("Importação Concluida.")
            PopulateForm(DadosInfoJan)
            FillLV(FiltrarManuais)
        End If
    End Sub

    Private Sub btImportarMan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btImportarMan.Click
        Dim importar As New JImportarManuais()

        importar.PopulateForm(DadosInfoJan.Prog, DadosInfoJan.AnoLetivo, DadosInfoJan.AnoEconomico, DadosInfoJan.AnoLetivoTexto, DadosInfoJan.IP, DadosInfoJan.Username)

        AddHandler importar.FormClosed, AddressOf ImportacaoFechada
        importar.ShowDialog()

    End Sub

    Private Sub btAlterar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAlterar.Click

        If EditarLinhaPrincipal() = False Then
            MyMsg.W("Seleccione um Manual")
            Exit Sub
        End If

    End Sub

    Private Sub btExportar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btExportar.Click
        Dim exportar As New JExportarManual()
        exportar.PopulateForm()

        AddHandler exportar.FormClosed, AddressOf ExportarClosed
        exportar.ShowDialog()
    End Sub

    ''' <summary>
    ''' When the export dialog confirms, the workbook is built for the chosen option and sent to the
    ''' browser as "Manuais.xls".
    ''' </summary>
    Public Sub ExportarClosed(ByVal sender As Object, ByVal e As EventArgs)

        Dim jan = TryCast(sender, JExportarManual)
        If jan Is Nothing Then Exit Sub

        If jan.Gravou Then
            Me.SendFile(CriarExcel(jan.Opcao), "Manuais" & ".xls", GalmelioMais.Core.Shared.DownloadContentType.excel)
        End If

    End Sub

    ''' <summary>
    ''' Exports from every loaded manual, ignoring the on-screen filters. Opcao 1 keeps active
    ''' manuals, 2 keeps inactive ones, and any other value keeps all.
    ''' </summary>
    Private Function CriarExcel(ByVal Opcao As Integer) As Byte()

        ' With Opcao 1, only manuals with Ativo = True are kept; with Opcao 2, only those with
        ' Ativo = False. For example, Opcao 3 exports all of LManuais.
        Dim listaManuais = LManuais

        If Opcao = 1 Then
            listaManuais = LManuais.FindAll(Function(x) x.Ativo = True)
        End If
        If Opcao = 2 Then
            listaManuais = LManuais.FindAll(Function(x) x.Ativo = False)
        End If

        Dim sClass As New ManageExcel.PretyXLS
        sClass.CreatSingleShet("Manuais")

        Dim row_Tex_Cores As List(Of ManageExcel.PretyXLS.Cell)
        row_Tex_Cores = New List(Of ManageExcel.PretyXLS.Cell)
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Titulo", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Editora", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("ISBN", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Disciplina", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Preço", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Autores", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Código", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Ano", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Escola", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Ativo", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Profissional", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Recorrente", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell("Stock", 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
        ' The header row has 13 cells, and each data row below adds 13 cells in the same order, so
        ' each value lines up under its heading.
        sClass.AddRow(row_Tex_Cores.ToArray(), 10, 0)


        For Each r In listaManuais
            row_Tex_Cores = New List(Of ManageExcel.PretyXLS.Cell)
            Dim rec, prof, ativo As String
            rec = "Não"
            prof = "Não"
            ativo = "Não"
            If r.Recorrente Then rec = "Sim"
            If r.Profissional Then prof = "Sim"
            If r.Ativo Then ativo = "Sim"

            ' Stock comes from DcStockManuais, so outside SASE every exported stock value is 0.
            Dim Stock As Integer = DcStockManuais.Try(r.ID_ManualEscolarAnoLetivo, 0)
            ' Writes the year label onto the shared manual object as well as using it in the
            ' export. Unknown years give an empty string.
            r.DescAno = DicAnosEscolares.Try(r.Fk_AnoEscolar, "")
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.Titulo, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.Editora, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.ISBN, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.Disciplina, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.Preco, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.Autores, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.Codigo, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(r.DescAno, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(DicEscolas.Try(r.IDEscola, ""), 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(ativo, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(prof, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            ' rec holds Recorrente, matching the "Recorrente" header.
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(rec, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            row_Tex_Cores.Add(New ManageExcel.PretyXLS.Cell(Stock, 1, 64, NPOI.SS.UserModel.HorizontalAlignment.General))
            sClass.AddRow(row_Tex_Cores.ToArray(), 10, 0)
        Next

        ' Widens Titulo, Editora, ISBN, Disciplina, Autores and Escola. The other columns keep the
        ' sheet's default width.
        sClass.SetColumnSize(0, 9000)
        sClass.SetColumnSize(1, 9000)
        sClass.SetColumnSize(2, 5000)
        sClass.SetColumnSize(3, 9000)
        sClass.SetColumnSize(5, 9000)
        sClass.SetColumnSize(8, 9000)

        Return sClass.AsByteArray()
    End Function

    ''' <summary>
    ''' The filters are reset before PopulateForm, because the reload fills the list with whatever
    ''' the filter boxes hold at that moment.
    ''' </summary>
    Private Sub btReload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btReload.Click
        Me.txtProcTitulo.Text = ""
        Me.txtProcDisciplina.Text = ""
        Me.chkAtivos.Checked = True
        PopulateForm(DadosInfoJan)
    End Sub


    ''' <summary>
    ''' Places the filter boxes over the Titulo and Disciplina columns with matching widths. cVazio
    ''' takes the remaining width; for example, a 1000-wide display with columns of 300, 200, 150,
    ''' 80 and 70 gives cVazio a width of 200.
    ''' </summary>
    Private Sub PosicionaFiltros()
        txtProcTitulo.Left = LV_ManuaisEsc.Left
        txtProcTitulo.Width = Me.cTitulo.Width
        txtProcDisciplina.Left = txtProcTitulo.Right + 3
        txtProcDisciplina.Width = Me.cDisciplina.Width
        chkAtivos.Left = txtProcDisciplina.Right + 10
        cVazio.Width = LV_ManuaisEsc.DisplayRectangle.Width - (cTitulo.Width + cDisciplina.Width + cISBN.Width + cAno.Width + cStock.Width)
    End Sub


    ''' <summary>
    ''' Finds the first row whose main manual has the same ISBN and reference year, which is the key
    ''' the groups are built on. It expands and selects that row and stops there. If no row matches,
    ''' nothing changes.
    ''' </summary>
    Public Sub ProcuraExpandeLinha(ByVal Man As Models.Manual)
        For Each litem As ListViewItem In LV_ManuaisEsc.Items
            Dim MLinha As Models.Manual = TryCast(litem.Tag, Models.Manual)
            If MLinha Is Nothing Then Continue For
            If MLinha.ISBN = Man.ISBN And MLinha.Fk_AnoEscolarRef = Man.Fk_AnoEscolarRef Then
                Expande(litem, MLinha)
                litem.Selected = True
                Exit For
            End If
        Next
    End Sub

    Private Sub chkAtivos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAtivos.Click
        FillLV(FiltrarManuais)
    End Sub

    ''' <summary>
    ''' Double-click edits the row without the warning that btAlterar shows when nothing can be
    ''' edited.
    ''' </summary>
    Private Sub LV_ManuaisEsc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_ManuaisEsc.DoubleClick
        EditarLinhaPrincipal()
    End Sub

    ''' <summary>
    ''' Returns False when there is no selected row, when the row has no group panel, or when its
    ''' manual's IDManual is no longer in LManuais. Otherwise it opens the editor on the row's Tag
    ''' manual with the full school list and returns True. The result reports only whether the
    ''' dialog was opened, not whether anything was saved.
    ''' </summary>
    Private Function EditarLinhaPrincipal() As Boolean

        Dim litem As ListViewItem = Me.LV_ManuaisEsc.SelectedItem
        If litem Is Nothing Then Return False
        Dim GrupoManuais = litem.TryCastObjectPanelTo(Of GrupoManuaisControl)()
        If GrupoManuais Is Nothing Then Return False
        GrupoAberto = GrupoManuais
        Dim MLinha As Models.Manual = litem.Tag
        ManualEscolhido = MLinha
        Dim ManLetivo = LManuais.Find(Function(x) x.IDManual = MLinha.IDManual)

        If ManLetivo Is Nothing Then Return False


        Dim JDadosEscola As New JEditarManualGeral
        JDadosEscola.PopulateForm(DadosInfoJan.Prog, MLinha, DTTAnosEscolares, DTEscolas, DadosInfoJan.AnoLetivo, DadosInfoJan.AnoEconomico, DadosInfoJan.AnoLetivoTexto, DadosInfoJan.IP, DadosInfoJan.Username, DadosInfoJan.TipoUtilizadorProgramaGalmelio)
        AddHandler JDadosEscola.GravouDados, AddressOf EditarManClosed
        JDadosEscola.ShowDialog()
        Return True
    End Function
End Class
