' A window that fills a form from a manual record, checks the user's input, and either updates
' that manual or creates a new one for the chosen school. PopulateForm must run first: it stores
' the record, the context values and the starting layout, and it sets Novo. btGravar_Click then
' validates the input, copies it into dto and saves it through sManuais. ConfirmarGravar finishes
' a save that needed the user's confirmation. Both save paths can write a log entry, close the
' form, raise GravouDados and then remove its handlers. btAssociarEscola_Click switches an edit
' into creating a copy for another school.
Imports Gizmox.WebGUI.Forms
Imports GalmelioMais.Core.Web
Imports ManuaisEscolares.Services

Public Class JEditarManualGeral
    Inherits FormBase

    ''' <summary>
    ''' Service object used to check for existing books and to save manuals; it is shared by both
    ''' save paths.
    ''' </summary>
    Private sManuais As New ManuaisGeral
    Public dto As New Models.Manual

    Public Novo As Boolean = False '   = true quando estou à espera de criar Um Novo Manual
    '      = false quando estamos em modo de edição
    'True = ADD
    'False = EDIT
    Private PosInicialPnlCentro As Integer
    Private PosInicialPnlInferior As Integer
    Private PosInicialPnlSuperior As Integer
    ''' <summary>
    ''' Set when the form is built, then taken again in PopulateForm before the edit layout shrinks
    ''' the form, so btAssociarEscola_Click can restore the full height.
    ''' </summary>
    Private AlturaInicial As Integer = Me.Height

    ''' <summary>
    ''' Tracks edits to the controls; it is disabled while PopulateForm fills them and enabled again
    ''' at the end.
    ''' </summary>
    Private dirtyWarning As New WarningOnDirty

    Private IP As String = ""
    Private Username As String = ""
    Private AnoLetivo As Integer
    Private AnoLetivoTexto As String = ""
    Private AnoEconomico As Integer

    Private Prog As TipoPrograma
    'true = Utilizador Programa Inovar
    Private TipoUtilizadorProgramaInovar As Boolean


    ''' <summary>
    ''' Raised after a successful save, once the form is already closed; DisposeHandlers then
    ''' detaches every subscriber.
    ''' </summary>
    Event GravouDados()

    Public Sub PopulateForm(ByVal Programa As TipoPrograma, _
                            ByVal dto As Models.Manual, _
                            ByVal DTAnos As DataTable, ByVal DTEscolas As DataTable, _
                            ByVal AnoLetivo As Integer, _
                            ByVal AnoEconomico As Integer, _
                            ByVal AnoLetivoTexto As String, _
                            ByVal IP As String, ByVal Username As String, ByVal TipoUtilizadorProgramaInovar As Boolean)

        ' With no record, the form is left unfilled and Novo stays False.
        If dto Is Nothing Then Exit Sub

        PosInicialPnlCentro = Me.PnlCentro.Top
        PosInicialPnlInferior = Me.PnlInferior.Top
        PosInicialPnlSuperior = Me.PnlSuperior.Top

        Me.AlturaInicial = Me.Height

        Me.Cursor = Cursors.WaitCursor
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        Me.dto = dto
        Prog = Programa

        Me.IP = IP
        Me.Username = Username
        Me.AnoLetivo = AnoLetivo
        Me.AnoLetivoTexto = AnoLetivoTexto
        Me.AnoEconomico = AnoEconomico
        Me.TipoUtilizadorProgramaInovar = TipoUtilizadorProgramaInovar

        ' A record without an ID is treated as a new manual. Novo is only ever set to True here,
        ' so in every other case it keeps its default of False.
        If dto.IDManual = 0 Then
            Novo = True
        End If

        PreencheCmbAno(DTAnos)
        PreencheCmbEscola(DTEscolas)

        Me.txtTitulo.Text = dto.Titulo
        Me.txtEditora.Text = dto.Editora
        Me.txtDisciplina.Text = dto.Disciplina
        Me.txtISBN.Text = dto.ISBN
        Me.txtPreco.Text = dto.Preco
        Me.txtAutores.Text = dto.Autores
        Me.txtCodigo.Text = dto.Codigo

        Me.chkAtivo.Checked = dto.Ativo

        ' These selections work only if the tables bound just above have "ID" and "Valor" columns.
        Me.cmbAno.SelectedValue = dto.DevCodigoIdAno
        Me.cmbEscola.SelectedValue = dto.IDEscola

        If Novo Then
            Me.PnlSuperior.Visible = True
            Me.PnlInferior.Visible = True
            Me.btAssociarEscola.Visible = False
        Else
            Me.PnlSuperior.Visible = False
            Me.PnlInferior.Visible = False
            Me.btAssociarEscola.Visible = True
            ' Edit layout: the centre panel moves up to the top panel's position, and the form
            ' shrinks by the two hidden panels. For example, a height of 600 with panels of 100
            ' and 80 becomes 420.
            Me.PnlCentro.Top = Me.PnlSuperior.Top
            Me.Height = Me.Height - (Me.PnlInferior.Height + Me.PnlSuperior.Height)

        End If


        dirtyWarning.SetWarningsToEnableTo(True)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub PreencheCmbAno(ByVal DTAnos As DataTable)

        Me.cmbAno.DataSource = DTAnos
        Me.cmbAno.ValueMember = "ID"
        Me.cmbAno.DisplayMember = "Valor"

    End Sub
    Private Sub PreencheCmbEscola(ByVal DTEscolas As DataTable)

        Me.cmbEscola.DataSource = DTEscolas
        Me.cmbEscola.ValueMember = "ID"
        Me.cmbEscola.DisplayMember = "Valor"

    End Sub


    Private Sub btGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btGravar.Click


        If String.IsNullOrWhiteSpace(Me.txtTitulo.Text) Then
            MyMsg.W("Não pode gravar manuais sem título.")
            Exit Sub
        End If
        If Not IsNumeric(Me.txtPreco.Text) Then
            MyMsg.W("Não introduziu um valor válido")
            Exit Sub
        End If

        If String.IsNullOrWhiteSpace(Me.txtISBN.Text) Then
            MyMsg.W("Indique o ISBN")
            Exit Sub
        End If

        ' An empty or zero selection is rejected. The same rule applies to the school combo below.
        If Me.cmbAno.SelectedValue Is Nothing Or CInt(Me.cmbAno.SelectedValue) = 0 Then
            MyMsg.W("Indique o Ano Escolar")
            Exit Sub
        End If

        If Me.cmbEscola.SelectedValue Is Nothing Or CInt(Me.cmbEscola.SelectedValue) = 0 Then
            MyMsg.W("Indique A Escola")
            Exit Sub
        End If

        Dim NovoCodigoAno As Integer = Me.cmbAno.SelectedValue

        Dim ISBNEscolhido As String = Me.txtISBN.Text

        dto.Titulo = Me.txtTitulo.Text
        dto.Editora = Me.txtEditora.Text
        dto.Autores = Me.txtAutores.Text
        dto.Codigo = Me.txtCodigo.Text
        ' The CDbl call relies on the IsNumeric check above. In edit mode the price panel is hidden
        ' and holds the copy's Preco, so the catalogue's reference price is kept.
        If Novo Then dto.PrecoReferencia = CDbl(Me.txtPreco.Text)
        dto.Disciplina = Me.txtDisciplina.Text
        ' The caller identity passed to the service: the IP, then " » ", then the username.
        Dim IPUsername As String = Me.IP & " » " & Me.Username

        If Not Novo Then
            ' POR AQUI SE VEM AO ABRIR A EDIÇÃO
            If dto.Fk_AnoEscolar = 0 Then
                '--- Quando é a primeira vez que se abre o manual para editar
                dto.AtualizaAnoTipoEnsinoPeloCodigoAno(NovoCodigoAno)
                If dto.Fk_AnoEscolarRef = 0 Then dto.Fk_AnoEscolarRef = dto.Fk_AnoEscolar
                sManuais.SaveManual(dto, IPUsername)

            Else

                ' A changed ISBN is looked up together with the manual's current Fk_AnoEscolar,
                ' before the newly chosen year is applied.
                If ISBNEscolhido <> dto.ISBN Then
                    Dim LivroExiste As Boolean

                    LivroExiste = sManuais.VerificaLivroExiste(ISBNEscolhido, dto.Fk_AnoEscolar)

                    Dim Texto As String

                    Texto = "Já existe um manual com o mesmo ISBN e ano. " & vbCrLf & _
                    " Se continuar irá substituir a informação existente nesse manual. " & vbCrLf & _
                    " Deseja Continuar?"

                    If LivroExiste Then
                        ' The save continues in ConfirmarGravar, which receives dto. Exiting here
                        ' skips the log entry and the close below, because the callback does both
                        ' itself.
                        MyMsg.YN(Texto, AddressOf ConfirmarGravar, dto)
                        Exit Sub
                    Else
                        dto.ISBN = ISBNEscolhido
                        dto.AtualizaAnoTipoEnsinoPeloCodigoAno(NovoCodigoAno)
                        sManuais.SaveManual(dto, IPUsername)
                    End If


                Else
                    '----  Quando o ISBN não foi alterado
                    dto.AtualizaAnoTipoEnsinoPeloCodigoAno(NovoCodigoAno)
                    sManuais.SaveManual(dto, IPUsername)
                End If
            End If

        Else

            ' POR AQUI SE VEM AO ABRIR NOVO MANUAL -- Modo de Criação

            dto.Ativo = Me.chkAtivo.Checked
            ' New copy: the price is set from the reference price taken from the price box, and
            ' the school comes from the combo.
            dto.IDEscola = Me.cmbEscola.SelectedValue
            dto.Preco = dto.PrecoReferencia
            dto.ISBN = Me.txtISBN.Text
            dto.AtualizaAnoTipoEnsinoPeloCodigoAno(NovoCodigoAno)
            If dto.Fk_AnoEscolarRef = 0 Then dto.Fk_AnoEscolarRef = dto.Fk_AnoEscolar

            Dim TextoSaida As String
            ' The service returns an empty string on success. Any other text is shown as a
            ' warning, and the form stays open for correction.
            TextoSaida = sManuais.VerificaGravaManual(dto, IPUsername)

            If TextoSaida <> "" Then
                Utils.MostraMessageBox(TextoSaida, "AVISO")
                Exit Sub
            End If

        End If

        If TipoUtilizadorProgramaInovar Then
            Dim Descricao As String = "Inserido um Novo Manual"

            ' É um manual que já tinha sido editado - Se for 0 é novo
            If dto.ID_ManualEscolarAnoLetivo > 0 Then
                Descricao = "Manual escolar modificado"
            End If

            Dim mlog As New Models.DadosLog("", Descricao, "", Nothing)

            Dim log As New ManuaisEscolares.Services.ManuaisLog _
               (Prog, _
                dto.ID_ManualEscolarAnoLetivo, mlog, AnoEconomico, AnoLetivo, IP, Username)

            log.SaveLog("EDITAR MANUAL ESCOLAR POR UTILIZADOR INOVAR")

        End If

        ' The form is closed and disposed before subscribers are told, so handlers of GravouDados
        ' must not rely on this form's controls.
        Me.Close()
        Me.Dispose()
        RaiseEvent GravouDados()
        DisposeHandlers()
    End Sub


    ''' <summary>
    ''' Runs when the user accepts replacing the manual that already has the chosen ISBN and year.
    ''' It applies the new ISBN and year, saves, and logs the old ISBN next to the new one.
    ''' </summary>
    Private Sub ConfirmarGravar(ByVal ObjManual As Object)
        Dim manual As Models.Manual = ObjManual
        Dim Codigoanoescolar As Integer
        Dim Isbn_anterior As String
        ' The old ISBN is read before it is overwritten, so the log text can name both values.
        Isbn_anterior = manual.ISBN
        Codigoanoescolar = Me.cmbAno.SelectedValue
        manual.ISBN = Me.txtISBN.Text
        manual.AtualizaAnoTipoEnsinoPeloCodigoAno(Codigoanoescolar)
        Dim IPUsername As String = Me.IP & " » " & Me.Username
        sManuais.SaveManual(manual, IPUsername)
        If TipoUtilizadorProgramaInovar Then
            Dim Descricao As String


            Descricao = "Manual escolar modificado - ISBN " & manual.ISBN & " com os dados do manual com ISBN " & Isbn_anterior
            Dim mlog As New Models.DadosLog("", Descricao, "", Nothing)
            Dim log As New ManuaisEscolares.Services.ManuaisLog _
            (Prog, dto.ID_ManualEscolarAnoLetivo, mlog, AnoEconomico, AnoLetivo, IP, Username)
            log.SaveLog("EDITAR MANUAL ESCOLAR POR UTILIZADOR INOVAR")

        End If

        Me.Close()
        Me.Dispose()
        RaiseEvent GravouDados()
        DisposeHandlers()
    End Sub

    ''' <summary>
    ''' GravouDadosEvent is the delegate field that VB creates behind the event. When there are no
    ''' subscribers it is Nothing. Otherwise each delegate in its invocation list is removed, so the
    ''' closed form keeps no references to its listeners.
    ''' </summary>
    Private Sub DisposeHandlers()
        If GravouDadosEvent Is Nothing Then
            Exit Sub
        End If

        For Each d As System.Delegate In GravouDadosEvent.GetInvocationList
            RemoveHandler GravouDados, d
        Next
    End Sub


    ''' <summary>
    ''' Turns the record being edited into a new entry of the same manual for another school. Novo
    ''' becomes True, so the next save takes the creation branch and VerificaGravaManual.
    ''' </summary>
    Private Sub btAssociarEscola_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btAssociarEscola.Click
        Me.btAssociarEscola.Visible = False
        Novo = True
        Me.Height = AlturaInicial
        Me.PnlCentro.Top = PosInicialPnlCentro
        Me.PnlSuperior.Visible = True
        Me.PnlInferior.Visible = True
        ' Clearing the school selection to 0 forces the user to pick a school, because the save
        ' rejects 0.
        Me.cmbEscola.SelectedValue = 0

        ' The descriptive fields and the ISBN are locked because the copy must keep the original
        ' manual's data.
        Me.txtTitulo.ReadOnly = True
        Me.txtDisciplina.ReadOnly = True
        Me.txtAutores.ReadOnly = True
        Me.txtEditora.ReadOnly = True

        Me.txtISBN.ReadOnly = True
        Me.txtCodigo.ReadOnly = True

        ' The copy gets 0 as its first constructor argument, the same value PopulateForm treats as
        ' a new record. It keeps the title, publisher, ISBN, prices and year references of the
        ' current dto.
        dto = New Models.Manual(0, dto.Titulo, dto.Editora, dto.ISBN, dto.Autores, dto.Codigo, dto.PrecoReferencia, dto.Disciplina, _
                                   dto.Fk_AnoEscolarRef, 0, dto.AnoLetivo, 0, True, 0, False, False, dto.Fk_AnoEscolar, dto.Preco, True)


        ' Called again after the switch, so the dirty tracking starts from the changed form.
        dirtyWarning.SetOriginalWarningControlTemplate()

    End Sub

    Private Sub JEditarManualGeral_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The save button is tied to the dirty warning, and every control on the form is watched
        ' for changes.
        dirtyWarning.SetWarningControl(Me.btGravar)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
    End Sub

End Class
