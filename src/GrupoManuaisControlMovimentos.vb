' Shows the manuals of one group in a list view, one row per manual with active flag, school year,
' school, price, stock and a button that opens the entry/exit records dialog. PopulateForm stores
' the list and lookup dictionaries and builds the rows; the row button and a double-click both
' open the dialog for the manual kept in the row's Tag. When that dialog reports changed data,
' stock is recomputed from the movements, copied to equivalent manuals in Lista, the rows are
' rebuilt and the owner's row gets the new total. The owner must set Item and ColunaItem before
' any stock refresh.
Imports GalmelioMais
Imports GalmelioMais.Core
Imports GalmelioMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms

Public Class GrupoManuaisControlMovimentos
    Inherits Core.Web.UserControlBase

    Property Lista() As List(Of Models.Manual)
    Property IdManual As Integer
    Private DicEscolas As Dictionary(Of Integer, String)
    Private DicAnosEscolares As Dictionary(Of Integer, String)
    Private MostrarControlosEdicao As Boolean

    ''' <summary>
    ''' Must be called before the control is used, since the other methods read Lista and DicEscolas
    ''' stored here; MostrarStock only toggles the visibility of the cUni column.
    ''' </summary>
    Sub PopulateForm(ByVal IdManual As Integer, ByVal Lista As List(Of Models.Manual), ByVal DicEscolas As Dictionary(Of Integer, String), ByVal DicAnosEscolares As Dictionary(Of Integer, String), ByVal MostrarStock As Boolean)
        Me.Lista = Lista
        Me.IdManual = IdManual
        Me.DicEscolas = DicEscolas
        Me.DicAnosEscolares = DicAnosEscolares
        Me.MostrarControlosEdicao = MostrarControlosEdicao ' se false então nao pode-se editar nenhum manual
        cUni.Visible = MostrarStock
        CarregaInfoLV()
    End Sub

    ''' <summary>
    ''' Clears and rebuilds every row from Lista, so it can be called again after stock values
    ''' change.
    ''' </summary>
    Private Sub CarregaInfoLV()

        LV_ManuaisEsc.Items.Clear()

        For Each dto As Models.Manual In Lista
            Dim li As New ListViewItem(New String() {})
            Dim ChkAtivo As New CheckBox
            With ChkAtivo
                .BorderColor = Color.Transparent
                .CheckAlign = ContentAlignment.MiddleCenter
                .Enabled = False
            End With
            ' * Escola
            Dim NomeEscola As String = GalmelioMais.Core.Extensions.Collections.Dictionaries.Try(DicEscolas, dto.IDEscola, "")
            Dim NomeAnoEscolar As String = GalmelioMais.Core.Extensions.Collections.Dictionaries.Try(DicAnosEscolares, dto.Fk_AnoEscolar, "")
            ' Unknown school or school year ids fall back to an empty string; the -PROF and -REC
            ' suffixes are appended only when a year name was found, e.g. "X" for a professional,
            ' recurring manual becomes "X-PROF-REC".
            If NomeAnoEscolar <> "" Then
                If dto.Profissional Then
                    NomeAnoEscolar = String.Concat(NomeAnoEscolar, "-PROF")
                End If
                If dto.Recorrente Then
                    NomeAnoEscolar = String.Concat(NomeAnoEscolar, "-REC")
                End If
            End If

            Dim btnRegistos As New Button
            btnRegistos.Text = ""
            btnRegistos.Width = 25
            btnRegistos.CustomTemplate = "EditOnGrid"
            ToolTip1.SetToolTip(btnRegistos, "Registos de Entrada e Saida")
            ' cRegistosManuais
            Dim AnoCompletoProximo As Integer = dto.AnoLetivo + 1
            ' The label pairs AnoLetivo with the last two digits of the next year: 2023 gives
            ' 2024, so "2023/24"; a next year without four digits is kept whole.
            Dim AnoLetivoAbreviado As String = CStr(AnoCompletoProximo)
            If AnoLetivoAbreviado.Length = 4 Then
                AnoLetivoAbreviado = AnoLetivoAbreviado.Substring(2, 2)
            End If


            ' The subitem order must match the list view's column order; the check box and the
            ' button are hosted as controls in their cells.
            li.SubItems.Add(ChkAtivo)
            li.SubItems.Add(dto.AnoLetivo & "/" & AnoLetivoAbreviado)
            li.SubItems.Add(NomeAnoEscolar)
            li.SubItems.Add(NomeEscola)
            li.SubItems.Add(dto.Preco)
            li.SubItems.Add(dto.Stock)
            li.SubItems.Add(btnRegistos)
            li.ToolTipText = String.Concat(dto.Titulo, vbCrLf, dto.Disciplina, vbCrLf, NomeEscola)
            ' Apply
            Styler.ForceApply(btnRegistos)
            ' The row's Tag holds the manual and the button's Tag holds the row, which is how
            ' EditarRegistoManual reaches the manual from the clicked button.
            li.Tag = dto
            li.ForeColor = Drawing.Color.DimGray
            li.Font = New Drawing.Font(Me.Font, FontStyle.Regular)
            LV_ManuaisEsc.Items.Add(li)
            ChkAtivo.Checked = dto.Ativo
            li.Update()
            ' associação
            btnRegistos.Tag = li
            AddHandler btnRegistos.Click, AddressOf EditarRegistoManual
        Next

        ' Sizes the control to the rows plus two extra rows of 21 pixels, e.g. 5 manuals give 147.
        Me.Height = (Lista.Count + 2) * 21
    End Sub

    ''' <summary>
    ''' Follows sender button to row to manual, returning silently on unexpected senders but warning
    ''' when the row carries no manual; the dialog is modal and its closing is handled by
    ''' RegManClosed.
    ''' </summary>
    Private Sub EditarRegistoManual(ByVal sender As System.Object, ByVal e As EventArgs)
        Dim btn As Button = TryCast(sender, Button)
        If btn Is Nothing Then
            Return
        End If
        Dim lvi As ListViewItem = TryCast(btn.Tag, ListViewItem)
        If lvi Is Nothing Then
            Return
        End If
        Dim man As Models.Manual = TryCast(lvi.Tag, Models.Manual)
        If man Is Nothing Then
            Utils.MostraMessageBox("Selecione um manual", "AVISO")
            Return
        End If
        ' ABRIR FORM!
        Dim f As New JLstRegistoManEntradaSaida
        AddHandler f.FormClosed, AddressOf RegManClosed
        ' obter EscolaNome
        Dim EscolaNome As String = GalmelioMais.Core.Extensions.Collections.Dictionaries.Try(DicEscolas, man.IDEscola, "")
        f.PopulateForm(man, EscolaNome)
        f.ShowDialog()
    End Sub

    Private Sub RegManClosed(ByVal sender As System.Object, ByVal e As EventArgs)
        Dim f As JLstRegistoManEntradaSaida = TryCast(sender, JLstRegistoManEntradaSaida)
        If f Is Nothing Then
            Return
        End If
        ' Refreshes only when the dialog reports changes, taking the manual back from f.dto.
        If f.AlterouDados Then
            MostraMovimentosManual(f.dto)
        End If
    End Sub

    ''' <summary>
    ''' Requires Item to be set with an InfoGrupo in its Tag, or the final total update fails.
    ''' </summary>
    Public Sub MostraMovimentosManual(ByVal Man As Models.Manual)
        If Man Is Nothing Then Exit Sub
        ' carregar db
        Dim ManBL As New Services.ManuaisGeral
        ' Stores the manual's id in the shared ReportingHelper value before the stock query.
        ReportingHelper.Reporting_GestaoStock_IdManualEscolarAnoLetivo = Man.ID_ManualEscolarAnoLetivo
        Dim DicMovs As Dictionary(Of Date, List(Of Models.InfoManuaisStock)) = ManBL.GetManuaisStock(Man)
        Dim SomaAteHoje As Double
        ' Stock is all entries minus all exits over every date, e.g. 30 in and 12 out gives 18.
        Dim Saidas = Aggregate x In DicMovs Into Sum(Aggregate y In x.Value Into Sum(y.QtSaida))
        Dim Enstradas = Aggregate x In DicMovs Into Sum(Aggregate y In x.Value Into Sum(y.QtEntrada))
        SomaAteHoje = (Enstradas) - Saidas
        ' The equivalent rows of Lista (Man among them) share this stock.
        Dim Iguais = ManBL.ProcuraManuaisIguais(Man.ID_ManualEscolarAnoLetivo).Select(Function(x) x.ID_ManualEscolarAnoLetivo).ToList
        Lista.FindAll(Function(x) Iguais.Contains(x.ID_ManualEscolarAnoLetivo)).ForEach(Sub(x) x.Stock = SomaAteHoje)
        ' temporário
        CarregaInfoLV()
        ' The parent total counts equivalent rows once, as at load (InfoGrupo.GetTotalStock).
        Dim Total As Double = CType(Item.Tag, Models.ManuaisAgrupados.InfoGrupo).GetTotalStock
        AtualizaColunaStockItem(Total)
    End Sub

    ' Atualiza a lista de object ao qual este form depende (olhando a estrutura de dados, aparentam que indicam o mesmo conjunto de informação)
    'da info do manual correpondente a esta linha de detalhe, obtemos o stock total
    Public Item As ListViewItem
    Public ColunaItem As Integer
    ''' <summary>
    ''' Writes into the owner's list view row at column ColunaItem, converting the Double to text
    ''' implicitly.
    ''' </summary>
    Sub AtualizaColunaStockItem(ByVal Stock As Double)
        ' remove-se o .ToString para nao se fazer toString 2
        Item.SubItems.Item(ColunaItem).Text = Stock
    End Sub

    ''' <summary>
    ''' Same flow as the row button, applied to the selected row.
    ''' </summary>
    Private Sub LV_ManuaisEsc_DoubleClick(sender As Object, e As EventArgs) Handles LV_ManuaisEsc.DoubleClick
        Dim li As ListViewItem = LV_ManuaisEsc.SelectedItem
        If li Is Nothing Then
            Return
        End If
        Dim man As Models.Manual = TryCast(li.Tag, Models.Manual)

        If man Is Nothing Then
            Utils.MostraMessageBox("Selecione um manual", "AVISO")
            Return
        End If

        ' ABRIR FORM!
        Dim f As New JLstRegistoManEntradaSaida
        AddHandler f.FormClosed, AddressOf RegManClosed
        ' obter EscolaNome
        Dim EscolaNome As String = GalmelioMais.Core.Extensions.Collections.Dictionaries.Try(DicEscolas, man.IDEscola, "")
        f.PopulateForm(man, EscolaNome)
        f.ShowDialog()
    End Sub

End Class
