' Shows modal message boxes: W for plain notices and YN for yes/no questions with callbacks. The
' many overloads only fill in defaults (title "AVISO", no close button, missing callbacks as
' Nothing) and pass them on, so each kind of box is built in one full overload: W at the
' four-argument form, YN at the five-argument form for plain actions and the seven-argument form
' for actions taking an argument. The MyWarnings members carry their user text in Description
' attributes, which the enum overloads of W read through GetDescription.
Imports GalmelioMais.Core.Extensions

Public Class MyMsg
    ''' <summary>
    ''' Each member's Description attribute holds the Portuguese text shown to the user;
    ''' ForamImportadosXRegistosComSucesso has a {0} slot that is meant to be filled through the
    ''' ParamArray overload of W.
    ''' </summary>
    Friend Enum MyWarnings
        <System.ComponentModel.Description("Não selecionou a turma.")> NaoSelecionouATurma

        <System.ComponentModel.Description("Não selecionou o(a) aluno(a).")> NaoSelecionouOAluno

        <System.ComponentModel.Description("Não existem registos para imprimir.")> NaoExistemRegistosParaImprimir

        <System.ComponentModel.Description("Dados gravados com sucesso.")> DadosGravadosComSucesso

        <System.ComponentModel.Description("Foram importados {0} registo(s) com sucesso.")> ForamImportadosXRegistosComSucesso

    End Enum

#Region "Mensagens de Aviso"
#Region "Sem callback"
    Friend Shared Sub W(body As String, subject As String)
        W(body, subject, Nothing)
    End Sub

    Friend Shared Sub W(body As String, closed As Action(Of Object, EventArgs))
        W(body, "AVISO", closed)
    End Sub

    Friend Shared Sub W(body As String)
        W(body, "AVISO", Nothing)
    End Sub

    ''' <summary>
    ''' The description is not passed through String.Format here, so a member whose text has a {0}
    ''' slot shows it as written; use the ParamArray overload for those.
    ''' </summary>
    Friend Shared Sub W(body As MyWarnings)
        W(body.GetDescription(), "AVISO", Nothing)
    End Sub

    Friend Shared Sub W(body As MyWarnings, ParamArray args() As String)
        ' String.Format puts args into the {0}, {1}... slots in order, so
        ' ForamImportadosXRegistosComSucesso with "12" gives "Foram importados 12 registo(s) com
        ' sucesso."; fewer args than the text's slots makes String.Format throw a FormatException.
        W(String.Format(body.GetDescription(), args), "AVISO", Nothing)
    End Sub

    ''' <summary>
    ''' Every W overload ends here; the box gets its texts, is populated and is then shown modally.
    ''' </summary>
    Friend Shared Sub W(body As String, subject As String, closed As Action(Of Object, EventArgs))
        Dim msg As New MyOwnMessageBox

        msg.ConteudoMensagem = body
        msg.TituloMensagem = subject
        ' Called after both texts are assigned and before ShowDialog; keep new settings ahead of
        ' this call.
        msg.PopulateForm()
        ' The lambda adapts FormClosed's sender and event arguments to the Action, so the callback
        ' receives the closed box as sender; with no callback nothing is attached and closing
        ' simply ends the box.
        If closed IsNot Nothing Then AddHandler msg.FormClosed, Sub(s, ee) closed(s, ee)

        msg.ShowDialog()
    End Sub
#End Region


#Region "Com callback sem parametros"
    ''' <summary>
    ''' This overload and the five after it fill in "AVISO" as title, False for the close button and
    ''' Nothing for a missing no callback, then call the five-argument version.
    ''' </summary>
    Friend Shared Sub YN(body As String, showCloseButton As Boolean, yes As Action, no As Action)
        YN(body, "AVISO", showCloseButton, yes, no)
    End Sub

    Friend Shared Sub YN(body As String, subject As String, showCloseButton As Boolean, yes As Action)
        YN(body, subject, showCloseButton, yes, Nothing)
    End Sub

    Friend Shared Sub YN(body As String, showCloseButton As Boolean, yes As Action)
        YN(body, "AVISO", showCloseButton, yes, Nothing)
    End Sub

    Friend Shared Sub YN(body As String, subject As String, yes As Action)
        YN(body, subject, False, yes, Nothing)
    End Sub

    Friend Shared Sub YN(body As String, yes As Action, no As Action)
        YN(body, "AVISO", False, yes, no)
    End Sub

    Friend Shared Sub YN(body As String, yes As Action)
        YN(body, "AVISO", False, yes, Nothing)
    End Sub

    ''' <summary>
    ''' AddressOf yes.Invoke turns each Action into the button's event handler; a callback given as
    ''' Nothing leaves its button without a handler from here, so clicking it just answers nothing
    ''' to the caller.
    ''' </summary>
    Friend Shared Sub YN(body As String, subject As String, showCloseButton As Boolean, yes As Action, no As Action)
        Dim MsgBox As New MyYesOrNoMessageBox

        MsgBox.ConteudoMensagem = body
        MsgBox.TituloMensagem = subject
        MsgBox.MostraBotaoFechar = showCloseButton
        If yes IsNot Nothing Then AddHandler MsgBox.BotaoSimClicked, AddressOf yes.Invoke
        If no IsNot Nothing Then AddHandler MsgBox.BotaoNaoClicked, AddressOf no.Invoke

        MsgBox.ShowDialog()
    End Sub
#End Region

#Region "Com Callback com parametros"
    ''' <summary>
    ''' This family uses the same defaults as the plain-action overloads, but each callback has its
    ''' own argument, handed back unchanged when its button is clicked; no_param matters only when
    ''' no is given.
    ''' </summary>
    Friend Shared Sub YN(body As String, showCloseButton As Boolean, yes As Action(Of Object), yes_param As Object, no As Action(Of Object), no_param As Object)
        YN(body, "AVISO", showCloseButton, yes, yes_param, no, no_param)
    End Sub

    Friend Shared Sub YN(body As String, subject As String, showCloseButton As Boolean, yes As Action(Of Object), yes_param As Object)
        YN(body, subject, showCloseButton, yes, yes_param, Nothing, Nothing)
    End Sub

    Friend Shared Sub YN(body As String, showCloseButton As Boolean, yes As Action(Of Object), yes_param As Object)
        YN(body, "AVISO", showCloseButton, yes, yes_param, Nothing, Nothing)
    End Sub

    Friend Shared Sub YN(body As String, subject As String, yes As Action(Of Object), yes_param As Object)
        YN(body, subject, False, yes, yes_param, Nothing, Nothing)
    End Sub

    Friend Shared Sub YN(body As String, yes As Action(Of Object), yes_param As Object, no As Action(Of Object), no_param As Object)
        YN(body, "AVISO", False, yes, yes_param, no, no_param)
    End Sub

    Friend Shared Sub YN(body As String, yes As Action(Of Object), yes_param As Object)
        YN(body, "AVISO", False, yes, yes_param, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The lambdas capture this method's parameters, so reassigning a variable in the caller
    ''' afterwards does not change the argument passed, while changes made inside an object argument
    ''' are seen by the callback.
    ''' </summary>
    Friend Shared Sub YN(body As String, subject As String, showCloseButton As Boolean, yes As Action(Of Object), yes_param As Object, no As Action(Of Object), no_param As Object)
        Dim MsgBox As New MyYesOrNoMessageBox

        MsgBox.ConteudoMensagem = body
        MsgBox.TituloMensagem = subject
        MsgBox.MostraBotaoFechar = showCloseButton
        ' Each box's handlers hold its own callbacks and arguments, so a box opened while another
        ' is open leaves the other's answers as they were. Handlers are attached only for
        ' callbacks that are not Nothing.
        If yes IsNot Nothing Then AddHandler MsgBox.BotaoSimClicked, Sub() yes.Invoke(yes_param)
        If no IsNot Nothing Then AddHandler MsgBox.BotaoNaoClicked, Sub() no.Invoke(no_param)

        MsgBox.ShowDialog()
    End Sub

#End Region

#End Region
End Class
