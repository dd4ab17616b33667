' Lists the school manuals of one academic year, grouped by ISBN and year, and shows their stock
' movements by date. PopulateForm loads the manuals and lookup dictionaries and fills the filter
' combos, then calls Mostrar. Mostrar refreshes stock quantities, regroups the manuals, reads the
' filters and rebuilds LV_Manuais through FiltrarManuais, FillLV and AddRow. Each group row
' carries a hidden GrupoManuaisControlMovimentos panel. Clicking a row toggles that panel and
' loads the group's combined movements, and clicking a manual inside the panel loads that manual's
' movements. FillLVStock writes the movements as dated rows with a running balance.
Imports System.Drawing
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports GalmelioMais.Core
Imports ManuaisEscolares.Services
Imports ManuaisEscolares.Models
Imports GalmelioMais.Core.Web
Imports GalmelioMais.Core.Extensions.Collections

Public Class MovimentosStockManuais
    Inherits GalmelioMais.Core.Web.UserControlBase

    ''' <summary>
    ''' Set to True while FillLV and FillLVStock rebuild a list, and back to False when they finish.
    ''' </summary>
    Dim inicio As Boolean
    Dim dic As Dictionary(Of Integer, List(Of ManuaisAlunos))
    Dim DTManuais As DataTable
    Dim LTManuais As New List(Of Manual)

    Dim sManuais As New ManuaisEscolares.Services.ManuaisGeral
    Dim TotalStock As Double = 0
    Dim TotalEntrada As Double = 0
    Dim TotalSaida As Double = 0
    ''' <summary>
    ''' School id to name, rebuilt and sorted by name in FillComboEscolas; AddRow and the group
    ''' panels read it, so it must be filled before Mostrar runs.
    ''' </summary>
    Dim DicEscolas As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' School-year id to description, sorted by description in PopulateForm; FillComboAnosEscolares
    ''' and AddRow read it.
    ''' </summary>
    Dim DicAnosEscolares As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Rebuilt from LTManuais on every Mostrar, so each refresh regroups using current stock
    ''' values.
    ''' </summary>
    Dim GrupoManuais As ManuaisEscolares.Models.ManuaisAgrupados
    Dim AnoLetivo As Integer
    ''' <summary>
    ''' Stock quantity keyed by ID_ManualEscolarAnoLetivo, reloaded by Mostrar and copied onto the
    ''' manuals by AtribuiStock.
    ''' </summary>
    Dim DcStockManuais As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' The group panel currently expanded; Expande uses it to close the previous panel so that at
    ''' most one stays open.
    ''' </summary>
    Dim GrupoAberto As ManuaisEscolares.GrupoManuaisControlMovimentos = Nothing

    ''' <summary>
    ''' Order matters: the year dictionary must exist before FillComboAnosEscolares writes DescAno,
    ''' and all combos must be filled before Mostrar reads their selections.
    ''' </summary>
    Public Sub PopulateForm(ByVal AnoLetivo As Integer)
        GrupoAberto = Nothing
        Me.AnoLetivo = AnoLetivo
        LTManuais = sManuais.GetManuaisEscolares(New List(Of Integer))

        Dim srv As New AnosEscolares
        DicAnosEscolares = srv.DaDicionarioAnosEscolares
        ' Rebuilds the dictionary in description order, so later code that walks it sees the years
        ' sorted by name.
        DicAnosEscolares = (From x In DicAnosEscolares Order By x.Value).ToDictionary(Function(x) x.Key, Function(y) y.Value)

        FillComboDisciplinas()
        FillComboAnosEscolares()
        FillComboEscolas()

        Mostrar()

        ' The totals are zeroed because FillLV has just cleared the movements list they describe.
        txtTotalEntrada.Text = "0"
        txtTotalSaida.Text = "0"
        txtTotalStock.Text = "0"

        PosicionaFiltros()
    End Sub

    ''' <summary>
    ''' Lines the filter controls up above the list columns; for example, Discipline 120 wide and
    ''' ISBN 100 wide put CmbAnoEscolar at 120 + 100 + 6 = 226.
    ''' </summary>
    Private Sub PosicionaFiltros()
        Me.CmbDisciplina.Width = cDisciplina.Width + 3
        Me.CmbDisciplina.Left = Me.LV_Manuais.Left

        Me.CmbAnoEscolar.Width = cAno.Width + 3
        Me.CmbAnoEscolar.Left = cDisciplina.Width + cISBN.Width + 6

        Me.txtManual.Width = cNome1.Width + 3
        Me.txtManual.Left = Me.CmbAnoEscolar.Right + 1

        Me.CmbEscola.Left = txtManual.Right + 1

    End Sub

    Public Sub Mostrar()

        ' Stock is reloaded on every refresh, so the group totals reflect the latest quantities.
        DcStockManuais = sManuais.GetQtStockManuais
        AtribuiStock()

        GrupoManuais = New Models.ManuaisAgrupados(LTManuais)
        GrupoManuais.AgrupaManuaisISBN_Ano(Me.AnoLetivo)

        ' IdAnoEscolar holds the school-year id from CmbAnoEscolar, while the AnoLetivo field
        ' holds the academic year used for grouping.
        Dim IdAnoEscolar As Integer
        Dim IdEscola As Integer = 0
        ' An empty combo gives 0; with items present the school placeholder gives -1, because its
        ' ID is "-1".
        If Me.CmbEscola.Items.Count > 0 Then
            IdEscola = Me.CmbEscola.SelectedValue
        End If
        If Me.CmbAnoEscolar.Items.Count > 0 Then
            IdAnoEscolar = Me.CmbAnoEscolar.SelectedValue
        Else
            IdAnoEscolar = 0
        End If

        Dim Disciplina As String = ""
        If Me.CmbDisciplina.Items.Count > 0 Then
            ' The discipline is passed as display text, so the "<Disciplina>" placeholder reaches
            ' Filtrar as that literal text.
            Disciplina = Me.CmbDisciplina.Text
        End If

        Me.FiltrarManuais(Disciplina, IdAnoEscolar, IdEscola, txtManual.Text)

    End Sub

    Private Sub AtribuiStock()
        For Each M As ManuaisEscolares.Models.Manual In LTManuais
            ' A manual with no entry in the stock dictionary gets 0.
            M.Stock = Dictionaries.Try(DcStockManuais, M.ID_ManualEscolarAnoLetivo, 0)
        Next
    End Sub

    Private Sub FiltrarManuais(ByVal Disciplina As String, ByVal Ano As Integer, ByVal Escola As Integer, ByVal Titulo As String)
        Me.FillLV(GrupoManuais.Filtrar(Disciplina, Ano, Escola, Titulo))
    End Sub

    ''' <summary>
    ''' Clears both lists, because movements shown for an earlier selection no longer match the new
    ''' rows.
    ''' </summary>
    Private Sub FillLV(ByVal GrupoManuais As List(Of Models.ManuaisAgrupados.InfoGrupo))
        inicio = True
        Me.Cursor = Cursors.WaitCursor

        Dim PodeProsseguir As Boolean = False
        '----
        Me.LV_Stock.Items.Clear()
        Me.LV_Manuais.Items.Clear()
        Dim LinhasDesconsiderar As New Dictionary(Of String, String)

        For Each R In GrupoManuais
            AddRow(R)
        Next

        ' The earlier group panels went away with the cleared rows, so no panel is open any more.
        GrupoAberto = Nothing

        inicio = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub AddRow(ByVal r As Models.ManuaisAgrupados.InfoGrupo)
        ' Parity is taken before the row is added: the first row (count 0) is white and the second
        ' is light grey.
        Dim LinhaPar As Boolean = (Me.LV_Manuais.Items.Count Mod 2 = 0)
        Dim NewColor As Color = If(LinhaPar, Color.White, Color.FromArgb(240, 240, 240))

        Dim LinhaGrupo As Gizmox.WebGUI.Forms.ListViewItem = New Gizmox.WebGUI.Forms.ListViewItem(New String() {})

        Dim descEscola As String = Dictionaries.Try(Me.DicEscolas, r.LinhaPrincipal.IDEscola, "")
        Dim DescAno As String = Dictionaries.Try(Me.DicAnosEscolares, r.LinhaPrincipal.Fk_AnoEscolar, "")

        Dim GroupControl As New GrupoManuaisControlMovimentos
        ' Clicks on the inner manual list go to MostrarMovimentos, which shows the movements of
        ' the manual clicked.
        AddHandler GroupControl.LV_ManuaisEsc.Click, AddressOf Me.MostrarMovimentos

        Dim TooltipAnos As String = ""
        ' When the grouped manuals span several years, the year column gets "..." and the tooltip
        ' lists the years.
        If r.TemAnosDiferentes Then
            TooltipAnos = vbNewLine & "Anos: " & r.ConvertInfoAnosParaInfoTooltip
            DescAno = DescAno & "..."
        End If

        GroupControl.Visible = False
        ' The panel is attached to the row itself; Expande later gets it back with
        ' TryCastObjectPanelTo.
        LinhaGrupo = Me.LV_Manuais.Items.Add(GroupControl, r.LinhaPrincipal.Disciplina)
        LinhaGrupo.SubItems.AddRange({r.LinhaPrincipal.ISBN, DescAno, r.LinhaPrincipal.Titulo, CStr(r.GetTotalStock)})
        LinhaGrupo.ToolTipText = r.LinhaPrincipal.Titulo & vbNewLine & r.LinhaPrincipal.Disciplina & TooltipAnos

        'Preenche SubGrupo
        GroupControl.PopulateForm(r.LinhaPrincipal.IDManual, r.ListaManuais, Me.DicEscolas, Me.DicAnosEscolares, True)
        ' Gives the panel its owning row and the index of the stock column.
        GroupControl.Item = LinhaGrupo
        GroupControl.ColunaItem = Me.cQtStock.Index

        ' LV_Manuais_Click and MostralMovimentosGlobal read the InfoGrupo back from the tag.
        LinhaGrupo.Tag = r

        LinhaGrupo.BackColor = NewColor
        LinhaGrupo.ForeColor = Color.DimGray
        LinhaGrupo.Font = New Drawing.Font(Font, FontStyle.Regular)
        LinhaGrupo.Update()
    End Sub

    ''' <summary>
    ''' Exits quietly unless the sender is a list whose selected item has a Manual in its tag.
    ''' </summary>
    Public Sub MostrarMovimentos(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim LV As Gizmox.WebGUI.Forms.ListView = TryCast(sender, Gizmox.WebGUI.Forms.ListView)
        If LV Is Nothing Then
            Exit Sub
        End If

        Dim Item As Gizmox.WebGUI.Forms.ListViewItem = LV.SelectedItem
        If Item Is Nothing Then
            Exit Sub
        End If

        Dim M As Models.Manual = TryCast(Item.Tag, Models.Manual)
        If M Is Nothing Then
            Exit Sub
        End If

        MostraMovimentosManual(M)

    End Sub

    Public Sub MostraMovimentosManual(ByVal Man As Models.Manual)
        If Man Is Nothing Then
            Exit Sub
        End If

        ' Stores the manual id in the shared ReportingHelper property before the movements load.
        ReportingHelper.Reporting_GestaoStock_IdManualEscolarAnoLetivo = Man.ID_ManualEscolarAnoLetivo

        Dim dic As Dictionary(Of Date, List(Of ManuaisEscolares.Models.InfoManuaisStock)) = sManuais.GetManuaisStock(Man)
        FillLVStock(dic)
    End Sub

    ''' <summary>
    ''' Shows the combined movements of the group selected in LV_Manuais through
    ''' DevMovimentosGlobal.
    ''' </summary>
    Public Sub MostralMovimentosGlobal()
        Dim Item As Gizmox.WebGUI.Forms.ListViewItem = Me.LV_Manuais.SelectedItem
        If Item Is Nothing Then
            Exit Sub
        End If

        Dim M As Models.ManuaisAgrupados.InfoGrupo = TryCast(Item.Tag, Models.ManuaisAgrupados.InfoGrupo)
        If M Is Nothing Then
            Exit Sub
        End If

        ' Equivalent rows share their movements, so each is taken once (ListaManuaisAgrupada).
        Dim L As List(Of Models.Manual) = M.ListaManuais.Intersect(M.ListaManuaisAgrupada).ToList
        If L Is Nothing Then
            Exit Sub
        End If

        Dim dic As Dictionary(Of Date, List(Of ManuaisEscolares.Models.InfoManuaisStock)) = sManuais.DevMovimentosGlobal(L)
        FillLVStock(dic)
    End Sub

    ''' <summary>
    ''' Lists only the years of manuals in the selected discipline, compared case-insensitively;
    ''' with no discipline chosen, every manual counts.
    ''' </summary>
    Private Sub FillComboAnosEscolares()

        Dim SelectedDisciplina As String = "<Disciplina>"
        If CmbDisciplina.SelectedIndex >= 0 Then
            SelectedDisciplina = CmbDisciplina.Text
        End If

        Dim DT As New DataTable
        DT.Columns.Add("ID", GetType(Integer))
        DT.Columns.Add("Valor", GetType(String))

        With DT.Rows
            .Add("0", "<Ano>")
            For Each M As Models.Manual In LTManuais
                Dim DescAno As String = Dictionaries.Try(Me.DicAnosEscolares, M.Fk_AnoEscolar, "")
                ' Also writes the year description onto each manual as a side effect.
                M.DescAno = DescAno

                If M.Disciplina.Equals(SelectedDisciplina, StringComparison.CurrentCultureIgnoreCase) Or SelectedDisciplina = "<Disciplina>" Then
                    .Add(M.Fk_AnoEscolar, M.DescAno)
                End If
            Next
        End With

        DT.AcceptChanges()

        CmbAnoEscolar.DisplayMember = "Valor"
        CmbAnoEscolar.ValueMember = "ID"
        ' ToTable(True) drops repeated (ID, Valor) pairs: three manuals of year 5 give one row.
        ' Rows keep the manual order and are not sorted.
        CmbAnoEscolar.DataSource = DT.DefaultView.ToTable(True)

        ' Resets to the "<Ano>" placeholder, whose ID 0 Mostrar treats as no year; the combo is
        ' not focused, so its handler does not refresh.
        CmbAnoEscolar.SelectedIndex = 0
    End Sub

    Private Sub FillComboDisciplinas()
        Dim DT As New DataTable
        DT.Columns.Add("ID", GetType(String))
        DT.Columns.Add("Valor", GetType(String))

        With DT.Rows
            .Add("0", "<Disciplina>")
        End With

        ' Distinct disciplines, sorted, listed after the placeholder.
        Dim LIT As List(Of String) = (From x In LTManuais Select x.Disciplina).Distinct.ToList
        LIT = (From x In LIT Order By x).ToList

        For Each L As String In LIT
            With DT.Rows
                .Add(L, L)
            End With
        Next

        DT.AcceptChanges()

        CmbDisciplina.DisplayMember = "Valor"
        CmbDisciplina.ValueMember = "ID"
        CmbDisciplina.DataSource = DT.DefaultView.ToTable(True, New String() {"Valor"})

        CmbDisciplina.SelectedIndex = 0
    End Sub

    Private Sub FillComboEscolas()
        Dim srv As New Escolas
        Dim DT As New DataTable
        DT.Columns.Add("ID", GetType(String))
        DT.Columns.Add("Valor", GetType(String))

        With DT.Rows
            .Add("-1", "<Escola>")
        End With


        ' Replaces DicEscolas with a fresh id-to-name map, sorted by name.
        DicEscolas = srv.DaDicIdNomeEscolaAgrupamento(False)

        DicEscolas = (From x In DicEscolas Order By x.Value).ToDictionary(Function(x) x.Key, Function(x) x.Value)

        ' One row per manual, so duplicate schools collapse in ToTable(True); rows follow the
        ' manual order, and a school missing from the map gets an empty name.
        For Each man As ManuaisEscolares.Models.Manual In Me.LTManuais
            Dim NomeEscola As String = ""
            If DicEscolas.ContainsKey(man.IDEscola) = True Then
                NomeEscola = DicEscolas.Item(man.IDEscola)
            End If
            With DT.Rows
                .Add(man.IDEscola, NomeEscola)
            End With
        Next


        DT.AcceptChanges()

        CmbEscola.DisplayMember = "Valor"
        CmbEscola.ValueMember = "ID"

        CmbEscola.DataSource = DT.DefaultView.ToTable(True)

        CmbEscola.SelectedIndex = 0
    End Sub


    ''' <summary>
    ''' Dates come in the order the dictionary gives. ST is a running balance: day 1 with 10 in and
    ''' 3 out shows 7, and then day 2 with 0 in and 2 out shows 5.
    ''' </summary>
    Private Sub FillLVStock(ByVal dic As Dictionary(Of Date, List(Of InfoManuaisStock)))
        inicio = True
        Me.Cursor = Cursors.WaitCursor
        Dim PodeProsseguir As Boolean = False
        '---
        Me.LV_Stock.Items.Clear()

        Dim TE As Double = 0
        Dim TS As Double = 0
        Dim ST As Double = 0

        Dim lv As New Gizmox.WebGUI.Forms.ListViewItem

        For Each KV_Registo As KeyValuePair(Of Date, List(Of InfoManuaisStock)) In dic
            Dim LinhaPar As Boolean = (Me.LV_Stock.Items.Count Mod 2 = 0)
            Dim NewColor As Color = If(LinhaPar, Color.White, Color.FromArgb(240, 240, 240))

            lv = New Gizmox.WebGUI.Forms.ListViewItem

            ' Each date row carries a hidden detail panel holding that date's records;
            ' LV_Stock_Click toggles it.
            Dim MSI As New ManualStockInfoControl
            MSI.Visible = False
            MSI.Init(KV_Registo.Value)

            Dim Ent As Double = 0
            Dim Sai As Double = 0
            Dim StkLinha As Double = 0

            GetTotaisLinha(KV_Registo.Value, Ent, Sai, StkLinha)
            ST += Ent - Sai

            lv = Me.LV_Stock.Items.Add(MSI, CStr(KV_Registo.Key))
            lv.SubItems.AddRange({CStr(Ent), CStr(Sai), CStr(ST)})
            lv.Tag = KV_Registo
            lv.BackColor = NewColor
            lv.ForeColor = Color.DimGray
            lv.Font = New Drawing.Font(Font, FontStyle.Regular)
            lv.Update()

            TE += Ent
            TS += Sai
        Next

        ' The text boxes show the summed entries and exits and the final balance.
        txtTotalEntrada.Text = TE.ToString
        txtTotalSaida.Text = TS.ToString
        txtTotalStock.Text = ST.ToString

        inicio = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sums the entries and exits of one date's records and returns the difference in st; an empty
    ''' list gives zeros.
    ''' </summary>
    Public Sub GetTotaisLinha(ByVal l As List(Of Models.InfoManuaisStock), ByRef te As Double, ByRef ts As Double, ByRef st As Double)
        te = 0
        ts = 0
        st = 0
        For i As Integer = 0 To l.Count - 1
            te += l(i).QtEntrada
            ts += l(i).QtSaida
        Next
        st = te - ts
    End Sub

    ''' <summary>
    ''' The movements list is cleared first, so a click that selects no group leaves it empty rather
    ''' than showing old data.
    ''' </summary>
    Private Sub LV_Manuais_Click(sender As Object, e As EventArgs) Handles LV_Manuais.Click
        Me.LV_Stock.Items.Clear()

        If LV_Manuais.SelectedItem Is Nothing Then
            Exit Sub
        End If

        Dim selectedlvItem As Gizmox.WebGUI.Forms.ListViewItem = LV_Manuais.SelectedItem
        Dim Ig As ManuaisEscolares.Models.ManuaisAgrupados.InfoGrupo = TryCast(selectedlvItem.Tag, ManuaisEscolares.Models.ManuaisAgrupados.InfoGrupo)

        If Ig Is Nothing Then
            Exit Sub
        End If

        Dim Man As Manual = Ig.LinhaPrincipal
        Expande(selectedlvItem, Man)
        MostralMovimentosGlobal()
    End Sub

    ''' <summary>
    ''' Toggles the row's panel. Hiding it clears its inner selection, and any other open panel is
    ''' hidden, compared by ID. The panel becomes GrupoAberto even when it was just closed.
    ''' </summary>
    Public Sub Expande(ByVal selectedlvItem As Gizmox.WebGUI.Forms.ListViewItem, Man As Manual)
        Dim GrupoManualI As ManuaisEscolares.GrupoManuaisControlMovimentos = Nothing
        GrupoManualI = selectedlvItem.TryCastObjectPanelTo(Of GrupoManuaisControlMovimentos)()

        If GrupoManualI Is Nothing Then
            Exit Sub
        End If

        GrupoManualI.Visible = Not GrupoManualI.Visible
        If GrupoManualI.Visible = False Then
            GrupoManualI.LV_ManuaisEsc.SelectedItem = Nothing
        End If

        If Not GrupoAberto Is Nothing Then
            If GrupoAberto.ID <> GrupoManualI.ID Then
                GrupoAberto.Visible = False
            End If
        End If
        GrupoAberto = GrupoManualI

    End Sub

    ''' <summary>
    ''' The focus check ignores selection changes made in code, such as the resets in
    ''' FillComboAnosEscolares and btReload_Click, so only user choices refresh the list.
    ''' </summary>
    Private Sub CmbAnoEscolar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbAnoEscolar.SelectedIndexChanged
        If CmbAnoEscolar.Focused = False Then
            Exit Sub
        End If
        Mostrar()
    End Sub

    Private Sub CmbEscola_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbEscola.SelectedIndexChanged
        If CmbEscola.Focused = False Then
            Exit Sub
        End If
        Mostrar()
    End Sub

    ''' <summary>
    ''' The title filter applies only when Enter is pressed, in txtManual_EnterKeyDown.
    ''' </summary>
    Private Sub txtManual_TextChanged(sender As Object, e As EventArgs) Handles txtManual.TextChanged

    End Sub

    Private Sub CmbDisciplina_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbDisciplina.SelectedIndexChanged
        If CmbDisciplina.Focused = False Then
            Exit Sub
        End If

        ' Refills the years to match the new discipline, which resets the year to its placeholder,
        ' then refreshes.
        FillComboAnosEscolares()
        Mostrar()
    End Sub

    Private Sub txtManual_EnterKeyDown(objSender As Object, objArgs As Gizmox.WebGUI.Forms.KeyEventArgs) Handles txtManual.EnterKeyDown
        Mostrar()
    End Sub

    ''' <summary>
    ''' The combos are not focused, so resetting them fires no refresh; PopulateForm then reloads
    ''' everything once.
    ''' </summary>
    Private Sub btReload_Click(sender As Object, e As EventArgs) Handles btReload.Click

        Me.txtManual.Text = ""
        If CmbDisciplina.Items.Count > 0 Then
            CmbDisciplina.SelectedIndex = 0
        End If
        If CmbAnoEscolar.Items.Count > 0 Then
            CmbAnoEscolar.SelectedIndex = 0
        End If
        If CmbEscola.Items.Count > 0 Then
            CmbEscola.SelectedIndex = 0
        End If

        PopulateForm(AnoLetivo)

        txtTotalEntrada.Text = "0"
        txtTotalSaida.Text = "0"
        txtTotalStock.Text = "0"

    End Sub

    Private Sub LV_Stock_Click(sender As Object, e As EventArgs) Handles LV_Stock.Click
        Dim selectedlvItem As Gizmox.WebGUI.Forms.ListViewItem = LV_Stock.SelectedItem
        If selectedlvItem Is Nothing Then Exit Sub

        Dim StockInfo As ManualStockInfoControl = Nothing
        StockInfo = selectedlvItem.TryCastObjectPanelTo(Of ManualStockInfoControl)()
        If StockInfo Is Nothing Then
            Exit Sub
        End If
        ' Each click flips the panel's visibility and calls PopulateForm again, whether the panel
        ' is opening or closing.
        StockInfo.Visible = Not StockInfo.Visible

        StockInfo.PopulateForm()

    End Sub

End Class
