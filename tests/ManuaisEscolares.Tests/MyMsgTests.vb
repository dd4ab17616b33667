Imports ManuaisEscolares
Imports Xunit

Public Class MyMsgTests

    <Fact>
    Public Sub WMostraOAvisoNaSuaFormaEChamaOFecho()
        ' Starts with no forms open, so `Aberta` sees only the boxes these calls open.
        FechaTudo()
        Dim Fechou = False
        MyMsg.W("Gravado", "Manuais", Sub(s, e) Fechou = True)
        ' The given title is shown in upper case.
        Assert.Equal("MANUAIS", Aberta(Of MyOwnMessageBox).LblMessageBoxTitle.Text)
        ' The close handler has not run yet while the box is still open.
        Assert.False(Fechou)
        Assert.Equal("Gravado", Mensagem())
        ' `Mensagem` reads the text and dismisses the box, and only then does the close handler
        ' run.
        Assert.True(Fechou)

        MyMsg.W("Sem título")
        ' Without a title the box uses "AVISO".
        Assert.Equal("AVISO", Aberta(Of MyOwnMessageBox).LblMessageBoxTitle.Text)
        Assert.Equal("Sem título", Mensagem())
        MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Assert.Equal("Não selecionou a turma.", Mensagem())
        MyMsg.W(MyMsg.MyWarnings.ForamImportadosXRegistosComSucesso, "7")
        ' The extra argument is placed into the warning text, turning it into "7 registo(s)".
        Assert.Equal("Foram importados 7 registo(s) com sucesso.", Mensagem())
        ' Each `Mensagem` call closed its box, so none remain open.
        Assert.Null(Aberta(Of MyOwnMessageBox))
    End Sub

    <Fact>
    Public Sub YNChamaARespostaEscolhidaComOSeuParametro()
        FechaTudo()
        Dim Respostas As New List(Of String)
        ' Each answer has its own action and parameter; answering no runs only the no action, with
        ' 2.
        MyMsg.YN("Apagar?", New Action(Of Object)(Sub(o) Respostas.Add("sim " & o)), 1, New Action(Of Object)(Sub(o) Respostas.Add("não " & o)), 2)
        Assert.Equal("Apagar?", Aberta(Of MyYesOrNoMessageBox).LblMessageText.Text)
        ' The close button stays hidden unless the call asks for it.
        Assert.False(Aberta(Of MyYesOrNoMessageBox).btFechar.Visible)
        Responde(False)
        Assert.Equal({"não 2"}, Respostas)

        ' The overload without parameters calls plain actions.
        MyMsg.YN("Gravar?", New Action(Sub() Respostas.Add("sim")), New Action(Sub() Respostas.Add("não")))
        Responde(True)
        Assert.Equal({"não 2", "sim"}, Respostas)
    End Sub

    <Fact>
    Public Sub CadaPerguntaAbertaMostraOFechoPedidoEChamaAsSuasRespostas()
        FechaTudo()
        Dim Respostas As New List(Of String)
        ' Passing True makes the close button visible.
        MyMsg.YN("Fechar?", True, New Action(Sub() Respostas.Add("sim")))
        Assert.True(Aberta(Of MyYesOrNoMessageBox).btFechar.Visible)
        Responde(True)

        MyMsg.YN("Primeira?", New Action(Of Object)(Sub(o) Respostas.Add("sim " & o)), 1, New Action(Of Object)(Sub(o) Respostas.Add("não " & o)), 2)
        Dim Primeira = Aberta(Of MyYesOrNoMessageBox)()
        MyMsg.YN("Segunda?", True, New Action(Of Object)(Sub(o) Respostas.Add("sim " & o)), 3)
        Assert.True(Aberta(Of MyYesOrNoMessageBox).btFechar.Visible)
        ' With two questions open, `Responde` answers the newest one, so "sim 3" is recorded and
        ' the first question stays open.
        Responde(True)
        Clica(Primeira.BtNao)
        ' Answers are recorded in the order they were given: the first question's no comes last
        ' because it was clicked directly after the second was answered.
        Assert.Equal({"sim", "sim 3", "não 2"}, Respostas)
    End Sub

End Class
