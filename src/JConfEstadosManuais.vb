Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares.Models
Imports ManuaisEscolares.Services

''' <summary>
''' Pop-up that edits the list of states. Each row's Tag holds its EstadoManuais, and each
''' description TextBox's Tag holds its row.
''' </summary>
Public Class JConfEstadosManuais

#Region " Propriedades do Form "
    Private sManuais As New ManuaisGeral
    Private dirtyWarning As New WarningOnDirty
    Private IP As String = ""
    Private Username As String = ""
    Private AnoLetivo As Integer
    Private AnoEconomico As Integer
#End Region

    Public Sub PopulateForm(ByVal AnoLetivo As Integer, ByVal AnoEconomico As Integer, ByVal IP As String, ByVal Username As String)

        Me.Cursor = Cursors.WaitCursor

        ' Dirty warnings stay off while the list is filled, so loading rows does not mark the form
        ' as changed. They are switched back on at the end.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        Call PreencheLV()
        Me.Username = Username
        Me.IP = IP

        Me.AnoLetivo = AnoLetivo
        Me.AnoEconomico = AnoEconomico

        dirtyWarning.SetWarningsToEnableTo(True)
        Me.Cursor = Cursors.Default
    End Sub

#Region " Preenche LV and ajusta visualização "
    'Preenche LVEstados com os Estados Manuais existentes
    Private Sub PreencheLV()

        Me.Cursor = Cursors.WaitCursor

        ' Clearing first stops a repeated PopulateForm from showing every state twice.
        LVEstados.Items.Clear()

        For Each tempEstadoManuais As EstadoManuais In sManuais.GetEstados
            AddRow(tempEstadoManuais)
        Next

        Me.Cursor = Cursors.Default
    End Sub


    ' Adiciona uma linha à LVEstados
    Private Sub AddRow(ByVal r As EstadoManuais)
        ' The count is read before the row is added, so even positions are white and odd ones
        ' grey. For example, the third row (Count = 2) is white.
        Dim icolor As Color = If((LVEstados.Items.Count Mod 2) = 0, Color.White, Color.FromArgb(240, 240, 240))

        Dim it As New ListViewItem
        Dim txt As TextBox = FormatTextBox(icolor)
        txt.Name = "txtDescricao"
        Dim che As New CheckBox
        che.CheckAlign = ContentAlignment.MiddleCenter
        With it.SubItems
            .Add(txt)
            .Add(che)
        End With

        it.Tag = r
        it.BackColor = icolor
        it.ForeColor = Color.DimGray
        it.Font = New Font(Me.Font, FontStyle.Regular)
        LVEstados.Items.Add(it)
        it.Update()
        txt.Text = r.Descricao
        ' EditaTextBox reads this Tag to select the row whose description was clicked.
        txt.Tag = it
        che.Checked = r.Activo

    End Sub


    Private Function FormatTextBox(ByVal icolor As Color) As TextBox
        Dim txtDescricao As New TextBox
        txtDescricao.BorderColor = Color.Transparent
        txtDescricao.ForeColor = Color.DimGray
        ' Descriptions are read-only until clicked. Enter makes them read-only again.
        txtDescricao.ReadOnly = True

        txtDescricao.BackColor = icolor
        AddHandler txtDescricao.Click, AddressOf EditaTextBox
        AddHandler txtDescricao.EnterKeyDown, AddressOf ConcluiEdicaoTextBox

        Return txtDescricao
    End Function

    Private Sub EditaTextBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim txt As TextBox = TryCast(sender, TextBox)
        If txt Is Nothing Then Exit Sub

        txt.BorderColor = Color.Firebrick
        txt.ReadOnly = False
        txt.SelectAll()

        'Seleciona o LVItem respectivo ao textbox clicado
        Dim itemSeleccionado As ListViewItem = txt.Tag
        LVEstados.SelectedItem = itemSeleccionado

    End Sub

    Private Sub ConcluiEdicaoTextBox(ByVal sender As Object, ByVal e As EventArgs)
        Dim txt As TextBox = TryCast(sender, TextBox)

        If txt Is Nothing Then Exit Sub

        RepoeFormatTextBox(txt)
    End Sub

    Private Sub RepoeFormatTextBox(ByVal txt As TextBox)
        txt.BorderColor = Color.Transparent
        txt.ReadOnly = True
    End Sub

#End Region

#Region " Adicionar e Apagar Estados "

    Private Sub btNovoEstado_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btNovoEstado.Click

        'Utilizamos um objeto EstadoManuais temporário para guardar a informação para criar o LVItem novo
        Dim tempEstadoManuais As New EstadoManuais(0, "", True)

        ' The new state has Id 0, an empty description and is active. It reaches the database only
        ' when Gravar is clicked.
        AddRow(tempEstadoManuais)

        ' Habilita a edição do campo Descrição do item acabado de ser criado
        Dim novoItem = LVEstados.Items(LVEstados.Items.Count - 1)

        ' This assumes subitem positions match column positions, as AddRow adds the TextBox and
        ' then the CheckBox.
        Dim ctrl As Control = TryCast(novoItem.SubItems(cDescricao.Index), ListViewItem.ListViewSubControlItem).Control

        Dim txtDescricao As TextBox = TryCast(ctrl, TextBox)
        txtDescricao.BorderColor = Color.Firebrick
        txtDescricao.ReadOnly = False
        txtDescricao.SelectAll()

        LVEstados.SelectedItem = novoItem

    End Sub

    'Tenta apagar o estado selecionado do LVEstados, de contrário, apresenta aviso de ação errada.
    Private Sub btnApagaEstado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApagaEstado.Click

        Dim selItem = LVEstados.SelectedItem

        If selItem Is Nothing Then
            Utils.MostraMessageBox("Selecione o estado a apagar!", "AVISO")
            Exit Sub
        End If

        'mensagem de confirmação de apagar dados
        Dim msgConfirmacao As New MyYesOrNoMessageBox
        msgConfirmacao.TituloMensagem = "Apagar"
        msgConfirmacao.ConteudoMensagem = "Apagar Registo seleccionado ?"
        ' ApagaEstado runs only when the user answers Yes. It uses whatever row is selected at
        ' that moment.
        AddHandler msgConfirmacao.BotaoSimClicked, AddressOf ApagaEstado
        msgConfirmacao.ShowDialog()

    End Sub

    Private Sub ApagaEstado()

        'Mostra o cursor de progresso do sistema.
        Me.Cursor = Cursors.WaitCursor

        Dim Msg As String = ApagadaEstadoLog(LVEstados.SelectedItem)

        If Not Msg = "" Then
            Utils.MostraMessageBox(Msg, "AVISO")
        End If

        Me.Cursor = Cursors.Default

    End Sub

    Private Function ApagadaEstadoLog(ByVal item As ListViewItem) As String

        'Se não existir estado manuais para apagar, sai
        Dim EstadoManuaisApagar As EstadoManuais = TryCast(item.Tag, EstadoManuais)
        ' A row with no EstadoManuais in its Tag cannot be deleted.
        If EstadoManuaisApagar Is Nothing Then Return "Selecione o estado a anular!"
        'Verifica se o estado já está a ser utilizado.
        If Not sManuais.CheckPodeApagarEstadoManual(EstadoManuaisApagar.IdEstado) = True Then Return ""

        'Apaga Estado de manuais
        sManuais.ApagaEstado(EstadoManuaisApagar.IdEstado)
        LVEstados.Items.Remove(item)

        'Elabora log do apagar estado
        Dim msgLog As String = "Estado com ID " & EstadoManuaisApagar.IdEstado & ", descricao " & EstadoManuaisApagar.Descricao & "," & If(EstadoManuaisApagar.Activo = True, "", " não") & " ativo."
        Dim msgObs As String = "Estado dManual Escolar Apagado"
        ' For an inactive state 5 named Novo, the log text reads "Estado com ID 5, descricao Novo,
        ' não ativo.".
        Dim tempLog As New DadosLog(msgLog, msgObs, "", Nothing)
        ' The years, IP and Username come from PopulateForm, so it must have run before a deletion
        ' is logged.
        Dim ManuaisLog As New ManuaisLog(TipoPrograma.SASE, EstadoManuaisApagar.IdEstado, tempLog, AnoEconomico, AnoLetivo, Me.IP, Me.Username)
        ManuaisLog.SaveLog("GESTÃO STOCKS APAGAR ESTADO MANUAL ESCOLAR")

        Return ""

    End Function

#End Region

#Region " Gravar e fechar "
    ' Grava toda a informação do LVEstados qd o botão Gravar é selecionado
    Private Sub btGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btGravar.Click

        'colecção de items a gravar na base dados
        Dim lstEstados As New List(Of EstadoManuais)
        Dim tempEstados As EstadoManuais

        Dim itm As ListViewItem
        Dim chk As CheckBox
        Dim ctrl As Control
        Dim txt As TextBox

        ' Every row is sent, including unchanged rows and new rows with Id 0.
        For Each itm In LVEstados.Items

            ' The object in the Tag is changed in place, so the list holds the same instances that
            ' were shown.
            tempEstados = itm.Tag
            ctrl = TryCast(itm.SubItems(cDescricao.Index), ListViewItem.ListViewSubControlItem).Control
            txt = TryCast(ctrl, TextBox)
            ctrl = TryCast(itm.SubItems(cActivo.Index), ListViewItem.ListViewSubControlItem).Control
            chk = TryCast(ctrl, CheckBox)

            With tempEstados
                .Descricao = txt.Text
                .Activo = chk.Checked
            End With

            lstEstados.Add(tempEstados)
        Next

        Me.Cursor = Cursors.WaitCursor

        'Grava alterações à base dados
        sManuais.SaveEstados(lstEstados)
        MyMsg.W("Gravação Completa")
        Me.Cursor = Cursors.Default

        'Fecha o form
        BtFechar.PerformClick()

    End Sub

    'Quando o Botao Fechar é selecionado, destroi-se o form
    Private Sub BtFechar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtFechar.Click
        ' Dispose after Close releases the form, so it cannot be shown again.
        Me.Close()
        Me.Dispose()
    End Sub

#End Region

    Private Sub JConfEstadosManuais_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'para gerir e sinalizar possíveis alterações à informação do form
        ' define o botão que vai permitir gravar
        dirtyWarning.SetWarningControl(btGravar)

        ' define os controles que serão tocados ao fazer dirty (outros desabilitam dirty, como gravar, fechar, , imprimir)
        ' e controla de o botão de Gravar fica visível ou invisível ao fazer dirty
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
    End Sub
End Class
