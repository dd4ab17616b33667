' A form for editing one school-textbook record and saving the changes. PopulateForm must be
' called first. It fills a year combo box, copies the record's fields into the controls, and keeps
' the caller's program, user, IP and year context in fields. On save, btGravar_Click checks the
' inputs, writes the price, active flag and chosen year back to the record, saves it through the
' textbooks service, may write an audit log, closes the form and raises GravouDados. A dirty-state
' helper, wired in Load, tracks unsaved edits.
Imports Gizmox.WebGUI.Forms
Imports GalmelioMais.Core.Extensions.Collections

Public Class JEditarManual

    Inherits GalmelioMais.Core.Web.FormBase

    Dim sManuais As New Services.ManuaisGeral
    Public dto As New Models.Manual
    Dim dirtyWarning As New WarningOnDirty
    Public Novo As Boolean = False

    Dim NomeUtilizadorParaLOGS As String = ""
    Dim IP As String = "", Username As String = ""
    Dim Prog As Services.TipoPrograma
    Dim TipoUtilizadorProgramaGalmelio As Boolean
    Dim AnoEconomico As Integer
    Dim AnoLetivo As Integer

    Public Event GravouDados()

    Sub PopulateForm(Programa As Services.TipoPrograma, dto As Models.Manual, DcEscolas As Dictionary(Of Integer, String), DcAnos As Dictionary(Of Integer, String), AnoLetivo As Integer, AnoEconomico As Integer, IP As String, UserName As String, TipoUtilizadorProgramaGalmelio As Boolean)

        If dto Is Nothing Then Exit Sub

        Me.Cursor = Cursors.WaitCursor

        ' Warnings stay off while the controls are filled, so these programmatic changes don't
        ' count as user edits. They are turned back on at the end.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        ' The combo needs its data source before its SelectedValue is set further down.
        PreencheCmbAnos()

        Me.dto = dto

        Prog = Programa
        Me.TipoUtilizadorProgramaGalmelio = TipoUtilizadorProgramaGalmelio

        Me.IP = IP
        Me.Username = UserName

        Me.AnoLetivo = AnoLetivo
        Me.AnoEconomico = AnoEconomico

        Me.txtTitulo.Text = dto.Titulo
        Me.txtEditora.Text = dto.Editora
        Me.txtDisciplina.Text = dto.Disciplina
        Me.txtISBN.Text = dto.ISBN
        Me.txtPreco.Text = dto.Preco
        Me.txtAutores.Text = dto.Autores
        Me.txtCodigo.Text = dto.Codigo
        Me.chkAtivo.Checked = dto.Ativo

        ' Try gives "" when the key is missing, so an unknown reference year or school shows as
        ' empty text.
        Me.txtAnoRef.Text = DcAnos.[Try](dto.Fk_AnoEscolarRef, "")

        Me.txtEscola.Text = DcEscolas.[Try](dto.IDEscola, "")

        NomeUtilizadorParaLOGS = IP + " » " + UserName

        Me.cmbAno.SelectedValue = dto.DevCodigoIdAno()

        dirtyWarning.SetWarningsToEnableTo(True)

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub PreencheCmbAnos()

        Dim sAnos As New Services.AnosEscolares
        Dim DtAnos As New DataTable
        DtAnos.Columns.Add("ID", GetType(Integer))
        DtAnos.Columns.Add("Valor", GetType(String))

        Dim anos = sAnos.DaDicionarioAnosEscolares()
        For Each id In anos.Keys
            DtAnos.Rows.Add(id, anos(id))
        Next

        ' These fixed codes are added after the years returned by the service.
        DtAnos.Rows.Add(99014, "PROF-10")
        DtAnos.Rows.Add(99015, "PROF-11")
        DtAnos.Rows.Add(99016, "PROF-12")

        DtAnos.Rows.Add(99914, "REC-10")
        DtAnos.Rows.Add(99915, "REC-11")
        DtAnos.Rows.Add(99916, "REC-12")

        ' Inserted at position 0, so the list opens with the placeholder that has value 0.
        DtAnos.InsertInNewRowAtPosition(0, {0, "Escolher ano"})
        DtAnos.AcceptChanges()

        Me.cmbAno.DataSource = DtAnos
        Me.cmbAno.ValueMember = "ID"
        Me.cmbAno.DisplayMember = "Valor"

    End Sub

    Private Sub btGravar_Click(sender As Object, e As EventArgs) Handles btGravar.Click

        ' A blank title, a blank ISBN or an IDEscola of 0 ends the save with no message. Only a
        ' non-numeric price shows a warning.
        If String.IsNullOrWhiteSpace(Me.txtTitulo.Text) Then
            Exit Sub
        End If

        If Not IsNumeric(Me.txtPreco.Text) Then
            MyMsg.W("Não introduziu um valor válido")
            Exit Sub
        End If

        If String.IsNullOrWhiteSpace(Me.txtISBN.Text) Then
            Exit Sub
        End If

        If dto.IDEscola = 0 Then
            Exit Sub
        End If

        dto.Preco = Me.txtPreco.Text
        dto.Ativo = Me.chkAtivo.Checked

        'gravar ano letivo
        Dim novoAno As Integer = Me.cmbAno.SelectedValue

        If Not Novo Then

            ' The year code picked in the combo updates the record's year fields. If this leaves
            ' the reference year at 0, the current year is copied into it.
            dto.AtualizaAnoTipoEnsinoPeloCodigoAno(novoAno)

            If dto.Fk_AnoEscolarRef = 0 Then dto.Fk_AnoEscolarRef = dto.Fk_AnoEscolar

            sManuais.SaveManual(dto, NomeUtilizadorParaLOGS)

            Dim EntidadeLog As String = "Manual escolar modificado"

            ' The audit log entry is written only for this user type.
            If TipoUtilizadorProgramaGalmelio Then
                Dim Dados As New Models.DadosLog("", EntidadeLog, "", Nothing)
                Dim GestorLogEA As New Services.ManuaisLog(Prog, dto.ID_ManualEscolarAnoLetivo, Dados, AnoEconomico, AnoLetivo, IP, Username)
                GestorLogEA.SaveLog("EDITAR MANUAL ESCOLAR POR UTILIZADOR GALMELIO")
            End If

            ' The form is closed and disposed before the event is raised, so GravouDados handlers
            ' run after the form is gone.
            Me.Close()
            Me.Dispose()

            RaiseEvent GravouDados()

        Else

            Me.Close()
            Me.Dispose()

        End If

    End Sub

    Private Sub DisposeHandlers()

        If GravouDadosEvent Is Nothing Then Exit Sub

        Dim Subscritor As [Delegate]
        For Each Subscritor In GravouDadosEvent.GetInvocationList()
            RemoveHandler GravouDados, CType(Subscritor, GravouDadosEventHandler)
        Next

    End Sub

    Private Sub JEditarManual_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' btGravar becomes the warning control, and the change handlers are hooked on the form's
        ' controls.
        Me.dirtyWarning.SetWarningControl(btGravar)
        Me.dirtyWarning.SetControlsToHandlerWhenDirty(Me)

    End Sub

End Class
