' Shows the entry and exit movements recorded for one manual's school-year entry, and lets the
' user add one new movement, save it, or delete an existing one. PopulateForm stores the manual
' and school name, rebuilds the type table and refills the list from the service. btNovo adds an
' editable row tagged with a new record. btGravar copies the edited controls into that record,
' validates and saves it through Grava, and reloads on success. Each delete button asks for a
' yes/no answer, and ConfirmaApagar removes the record and reloads.
Imports System.Drawing
Imports Gizmox.WebGUI.Forms

Public Class JLstRegistoManEntradaSaida
    ''' <summary>
    ''' Service instance shared by the listing, duplicate check, save and removal calls.
    ''' </summary>
    Dim sManuais As ManuaisEscolares.Services.ManuaisGeral = New ManuaisEscolares.Services.ManuaisGeral

    Public dto As ManuaisEscolares.Models.Manual = New ManuaisEscolares.Models.Manual

    ''' <summary>
    ''' Two-row table of movement types, rebuilt on every PopulateForm; each new row's combo is
    ''' bound to its own copy.
    ''' </summary>
    Public DTTipos As DataTable = New DataTable

    Public NomeEscola As String

    Private dirtyWarning As New WarningOnDirty

    ''' <summary>
    ''' Set to True after any save attempt, whether it succeeded or not, and after a confirmed
    ''' deletion.
    ''' </summary>
    Public AlterouDados As Boolean = False

    ''' <summary>
    ''' Also called after a save or a deletion to reload; a Nothing manual leaves the form as it is.
    ''' </summary>
    Public Sub PopulateForm(ByVal dto As ManuaisEscolares.Models.Manual, NomeEscola As String)

        If dto Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        ' The dirty warning is off while values are set by code, and only comes back on at the end
        ' of the load.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        Me.dto = dto
        Me.NomeEscola = NomeEscola

        CriarCmbTipos()
        PreencheLV()
        txtManual.Text = dto.Titulo
        txtEscola.Text = NomeEscola

        dirtyWarning.SetWarningsToEnableTo(True)

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub CriarCmbTipos()
        ' Clearing the columns first lets this run on every reload, since adding an existing
        ' column name again would throw a DataTable exception.
        DTTipos.Columns.Clear()
        DTTipos.Rows.Clear()

        DTTipos.Columns.Add("ID", GetType(String))
        DTTipos.Columns.Add("Valor", GetType(String))
        ' ID is the stored value that Grava compares with "Entrada"/"Saida"; Valor is the accented
        ' text shown in the combo.
        DTTipos.Rows.Add("Entrada", "Entrada")
        DTTipos.Rows.Add("Saida", "Saída")
        DTTipos.AcceptChanges()
    End Sub
    Private Sub PreencheLV()

        Me.Cursor = Cursors.WaitCursor
        ' The service takes a list of IDs; here it gets a one-element list holding the current
        ' manual-year ID.
        Dim ListMovimentos As List(Of Models.RegEntradaSaidaMan) = sManuais.ListarRegEntradasSaidasMan(New List(Of Integer)(New Integer() {dto.ID_ManualEscolarAnoLetivo}))

        ' If the service returns Nothing, the rows already shown are kept.
        If ListMovimentos Is Nothing Then Exit Sub
        LV_Movimentos.Items.Clear()

        For Each registo As Models.RegEntradaSaidaMan In ListMovimentos

            ' The count is taken before the row is added, so row 0 is white, row 1 grey, row 2
            ' white, and so on.
            Dim bkcolor As Color = If(LV_Movimentos.Items.Count Mod 2 = 0, Color.White, Color.FromArgb(240, 240, 240))

            Dim rowLV As New ListViewItem()
            ' Loaded rows get read-only text boxes and no Tag, so btGravar skips them and only new
            ' rows are saved.
            Dim d As TextBox = FormatTextBox(bkcolor)
            Dim t As TextBox = FormatTextBox(bkcolor)
            Dim q As TextBox = FormatTextBox(bkcolor)

            d.Text = registo.Data.ToShortDateString
            t.Text = registo.TipoMov
            q.Text = registo.Quant

            Dim btdel As New Button()
            btdel.Text = "X"
            ' The Tag carries the record's primary key, which RemoverClick reads back.
            btdel.Tag = registo.PK_RegistoManual
            AddHandler btdel.Click, AddressOf Me.RemoverClick
            btdel.BackColor = Color.White
            btdel.Font = New Font("Tahoma", 6.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
            btdel.ForeColor = Color.CornflowerBlue
            btdel.Dock = DockStyle.None
            btdel.Size = New Drawing.Size(23, 25)

            ToolTip1.SetToolTip(btdel, "Apagar")

            rowLV.SubItems.Add(d)
            rowLV.SubItems.Add(t)
            rowLV.SubItems.Add(q)
            rowLV.SubItems.Add(btdel)

            rowLV.BackColor = bkcolor
            rowLV.ForeColor = Color.DimGray
            rowLV.Font = New Font(Font, FontStyle.Regular)

            LV_Movimentos.Items.Add(rowLV)
            rowLV.Update()
        Next
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' btGravar overwrites Data, TipoMov and Quant from the controls before saving, so of the
    ''' record built here only the manual-year foreign key is kept as is.
    ''' </summary>
    Public Sub AddRowLV()

        Dim bkcolor As Color = If(LV_Movimentos.Items.Count Mod 2 = 0, Color.White, Color.FromArgb(240, 240, 240))

        Dim rowLV As New ListViewItem()

        Dim d As MaskedTextBox = FormatMaskedTextBox(bkcolor, False)
        d.Name = "txtData"
        ' Today's date is written in the same day-month-year layout as the mask; if the text does
        ' not parse, the record starts at 1 January 1900.
        d.Text = DateTime.Now.ToString("dd-MM-yyyy")
        Dim datax As Date = New Date(1900, 1, 1)
        If IsDate(d.Text) Then datax = d.Text

        ' A copy is used so that each combo has its own data source.
        Dim t As ComboBox = FormatCombo(bkcolor, DTTipos.Copy)
        Dim q As TextBox = FormatTextBox(bkcolor, False)
        q.Text = "0"
        AddHandler q.TextChanged, AddressOf Me.QtChanged
        Dim registo As ManuaisEscolares.Models.RegEntradaSaidaMan = New ManuaisEscolares.Models.RegEntradaSaidaMan(datax, CDbl(q.Text), t.SelectedValue, dto.ID_ManualEscolarAnoLetivo)

        rowLV.SubItems.Add(d)
        rowLV.SubItems.Add(t)
        rowLV.SubItems.Add(q)

        ' The validator limits what can be typed as a quantity.
        q.Validator = Utils.PositiveInteger()

        rowLV.Tag = registo
        rowLV.BackColor = bkcolor
        rowLV.ForeColor = Color.DimGray
        rowLV.Font = New Font(Font, FontStyle.Regular)

        LV_Movimentos.Items.Add(rowLV)
        rowLV.Update()

    End Sub
    Private Function FormatMaskedTextBox(icolor As Color, right As Boolean) As MaskedTextBox

        'Data
        Dim txt As New MaskedTextBox()
        With txt
            .BorderColor = Color.Transparent
            .ForeColor = Color.DimGray
            .ReadOnly = False
            .BackColor = icolor
            .TextAlign = HorizontalAlignment.Left
            .Mask = "##-##-####"
        End With
        Return txt

    End Function
    Private Function FormatCombo(icolor As Color, DT As DataTable) As ComboBox

        Dim ct As New ComboBox()

        With ct
            ' A GUID gives each combo in the list a unique name.
            .Name = System.Guid.NewGuid.ToString
            .BorderColor = Color.Transparent
            .ForeColor = Color.DimGray
            .DropDownStyle = ComboBoxStyle.DropDownList
            .BackColor = icolor
            .SetDataSource(DT, "ID", "Valor")
        End With

        Return ct

    End Function

    ''' <summary>
    ''' Read-only by default for loaded rows; AddRowLV passes False for the editable quantity.
    ''' </summary>
    Private Function FormatTextBox(icolor As Color, Optional rdonly As Boolean = True) As TextBox
        Dim txt As New TextBox()
        With txt
            .BorderColor = Color.Transparent
            .ForeColor = Color.DimGray
            .ReadOnly = rdonly
            .BackColor = icolor
        End With
        Return txt
    End Function
    Private Sub EditaTextBox(sender As Object, e As EventArgs)
        Dim txt As TextBox = TryCast(sender, TextBox)
        If txt Is Nothing Then Exit Sub

        txt.BorderColor = Color.Firebrick
        txt.ReadOnly = False
        txt.SelectAll()
        Dim Lstitem As ListViewItem = txt.Tag
        LV_Movimentos.SelectedItem = Lstitem
        LV_Movimentos.Update()

    End Sub

    Private Sub QtChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btNovo_Click(sender As Object, e As EventArgs) Handles btNovo.Click
        If dto Is Nothing Then
            MyMsg.W("Seleccione um Manual", "")
            Exit Sub
        End If
        AddRowLV()
        ' Only one new row can exist until a successful save or a deletion enables this button
        ' again.
        btNovo.Enabled = False
        btGravar.Enabled = True
    End Sub

    ''' <summary>
    ''' A row whose Tag is not a record is skipped. An invalid date stops the loop at that row,
    ''' while save errors are collected per row and the loop goes on. The form reloads and the
    ''' buttons reset only when no error was collected.
    ''' </summary>
    Private Sub btGravar_Click(sender As Object, e As EventArgs) Handles btGravar.Click

        Me.Cursor = Cursors.WaitCursor

        Dim Erros As String = ""
        For Each lst As ListViewItem In LV_Movimentos.Items
            Dim r As Models.RegEntradaSaidaMan = TryCast(lst.Tag, Models.RegEntradaSaidaMan)
            If r Is Nothing Then Continue For
            ' Column 1 holds the type combo, reached through the control sub-item.
            Dim cmb As ComboBox = TryCast(TryCast(lst.SubItems(1), ListViewItem.ListViewSubControlItem).Control, ComboBox)

            If Not IsDate(lst.SubItems(0).Text) Then
                Erros &= "Data inválida"
                Exit For
            Else
                r.Data = lst.SubItems(0).Text
            End If

            r.TipoMov = cmb.SelectedValue

            Dim qt As Integer = 0
            ' Non-numeric text leaves the quantity at 0, which Grava then rejects; for example
            ' "12" is saved as 12.
            If IsNumeric(lst.SubItems(2).Text) Then qt = Convert.ToDouble(lst.SubItems(2).Text)
            r.Quant = qt

            Dim msg As String = Grava(r)
            If msg <> "" Then Erros &= r.TipoMov & ": " & msg & vbCrLf
        Next

        If Erros = "" Then

            btGravar.Enabled = False
            btNovo.Enabled = True

            MyMsg.W("Gravação Completa")

            PopulateForm(dto, NomeEscola)

        Else
            MyMsg.W(Erros)
        End If
        ' Set even when errors were reported.
        AlterouDados = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Checks run in order: an existing record of the same type on the same date for the same
    ''' manual-year, then a zero quantity, then the save itself. The method returns an empty string
    ''' on success, otherwise the message. For example, a second "Entrada" on the same date is
    ''' refused even with a valid quantity.
    ''' </summary>
    Public Function Grava(registo As Models.RegEntradaSaidaMan) As String

        If sManuais.ExisteRegistoManualDataN(registo.Data, registo.TipoMov, registo.FK_ManualEscolarAnoLetivo) Then
            If registo.TipoMov = "Entrada" Then Return "Não pode registar porque já existe um registo de entrada nesta data, " & registo.Data
            If registo.TipoMov = "Saida" Then Return "Não pode registar porque já existe um registo de saida nesta data, " & registo.Data
        End If

        If registo.Quant = 0 Then
            Return "Quantidade Deve Ser Superior a Zero"
        End If

        ' A Nothing result from the service is treated as a failed save.
        If sManuais.GravaRegistoEntradaSaidaManual(registo.Data, registo.TipoMov, registo.Quant, registo.FK_ManualEscolarAnoLetivo) Is Nothing Then
            Return "Erro ao Processar Registo"
        End If

        Return ""

    End Function

    Private Sub RemoverClick(sender As Object, e As EventArgs)

        Dim bt As Button = TryCast(sender, Button)

        If bt Is Nothing Then Exit Sub

        Dim idToEl As Integer = 0
        ' A non-numeric Tag leaves the id at 0, which ConfirmaApagar reports as an error instead
        ' of removing anything.
        If IsNumeric(CStr(bt.Tag)) Then idToEl = Convert.ToInt32(bt.Tag)

        ' The id is passed through the prompt to ConfirmaApagar, which runs only when the user
        ' confirms.
        MyMsg.YN("Deseja Remover?", AddressOf ConfirmaApagar, idToEl)

    End Sub

    Public Sub ConfirmaApagar(id As Object)

        Dim idToEl As Integer = id

        ' Only positive ids are removed.
        If idToEl > 0 Then
            AlterouDados = True
            sManuais.RemoveRegEntradaSaidasMan(idToEl)
            PopulateForm(dto, NomeEscola)
            ' The reload drops an unsaved new row, so a new one can be added again.
            btNovo.Enabled = True
        Else
            MyMsg.W("Erro a processar Registo", "")
        End If


    End Sub

    Private Sub JLstRegistoManEntradaSaida_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Ties the dirty warning to the save button and to the form's controls.
        dirtyWarning.SetWarningControl(btGravar)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)

    End Sub
End Class
