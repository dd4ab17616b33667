Imports System.ComponentModel
Imports System.Reflection
Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit
Imports SWF = System.Windows.Forms

''' <summary>
''' Tests for the Utils helpers: text box validators, SQL IN lists, counters, text builders, date
''' limits and message boxes. Several tests judge the result by whether a form opened, so each one
''' starts and ends with no form open.
''' </summary>
Public Class UtilsTests

    ''' <summary>Os textos que a caixa aceita ao sair dela (uma recusa abre a mensagem do validador).</summary>
    Private Function Aceites(V As TextBoxValidation, ParamArray Textos() As String) As String()
        Dim Caixa As New TextBox With {.Validator = V}
        ' OnValidating is protected, so it is called by reflection, as if the user had left the
        ' box.
        Dim Valida = GetType(SWF.Control).GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return Textos.Where(Function(T)
                                Caixa.Text = T
                                Valida.Invoke(Caixa, {New CancelEventArgs})
                                ' A refusal opens the validator's message form, so "accepted"
                                ' means no form is open. FechaTudo closes that form so the next
                                ' text starts clean; this is also why the test first calls
                                ' FechaTudo at 316.
                                Dim Aceite = SWF.Application.OpenForms.Count = 0
                                FechaTudo()
                                Return Aceite
                            End Function).ToArray
    End Function

    ''' <summary>As teclas que a caixa deixa escrever.</summary>
    Private Function Teclas(V As TextBoxValidation, Letras As String) As String
        Dim Caixa As New TextBox With {.Validator = V}
        Dim Prime = GetType(SWF.Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return New String(Letras.Where(Function(C)
                                           Dim E As New SWF.KeyPressEventArgs(C)
                                           ' A key the validator refuses comes back with Handled
                                           ' set, so only allowed characters remain in the result.
                                           Prime.Invoke(Caixa, {E})
                                           Return Not E.Handled
                                       End Function).ToArray)
    End Function

    <Fact>
    Public Sub OsValidadoresAceitamSoOQueAMensagemDiz()
        FechaTudo()
        ' An empty box is refused here. "1,5" is refused as a non-integer, and "-1" as negative.
        Assert.Equal({"0", "12"}, Aceites(Utils.PositiveInteger, "", "0", "12", "-1", "1,5"))
        Assert.Equal("12", Teclas(Utils.PositiveInteger, "1a,-2"))
        ' The decimal separator is the comma: "12,5" passes but "12.5" does not.
        Assert.Equal({"0", "12,5"}, Aceites(Utils.PositiveDecimal, "", "0", "12,5", "12.5", "-1"))
        Assert.Equal({"-3", "-3,5", "4"}, Aceites(Utils.PositiveNegativeDecimal, "-3", "-3,5", "4", "3-", "1.5"))
        Assert.Equal({"", "0", "123"}, Aceites(Utils.PositiveIntegerComVazios, "", "0", "123", "-1"))
        ' The ComVazios validators accept an empty box, and the range versions refuse 0 and any
        ' value above their limit (6 and 12 for 1–5).
        Assert.Equal({"", "1", "5"}, Aceites(Utils.PositiveIntegerComVazios1A5, "", "0", "1", "5", "6", "12"))
        Assert.Equal({"", "1", "9", "10", "20"}, Aceites(Utils.PositiveIntegerComVazios1A20, "", "0", "1", "9", "10", "20", "21"))
        Assert.Equal("59", Teclas(Utils.PositiveIntegerComVazios1A20, "5a9"))
        ' Only 7 or 8 digits are accepted; 6 and 9 are refused.
        Assert.Equal({"1234567", "12345678"}, Aceites(Utils.NumeroBI, "123456", "1234567", "12345678", "123456789"))

        Dim Caixa As New TextBox With {.Text = "7", .Validator = Utils.PositiveIntegerComVazios1A20}
        Caixa.Text = "25"
        GetType(SWF.Control).GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Caixa, {New CancelEventArgs})
        ' The refused "25" is replaced by the text the box had before, "7".
        Assert.Equal("7", Caixa.Text)
        Assert.Equal("Este campo espera um número inteiro entre 1 e 20.", SWF.Application.OpenForms(0).Controls.OfType(Of SWF.Label).Single.Text)
        FechaTudo()
    End Sub

    <Fact>
    Public Sub BuildINFazListasINQueABaseAceitaEForXtoYContaNosDoisSentidos()
        BaseDados.Limpa()
        BaseDados.NovoManual("A", "978-1", "Disc", 1, 7)
        BaseDados.NovoManual("B", "978-2", "Disc", 1, 7)
        Dim Ids = {CInt(BaseDados.Valor("SELECT Pk_ManualEscolar FROM ident.ManualEscolar WHERE Isbn = '978-1'"))}
        Dim Conta = Function(Lista As String) CLng(BaseDados.Valor("SELECT count(*) FROM ident.ManualEscolar WHERE " & Lista))

        ' An empty list gives "(-1)", so the query stays valid and matches nothing, as the count
        ' at 346 shows. An extra value goes on the end, after the listed ones.
        Assert.Equal("(-1)", Utils.BuildIN(New Integer() {}))
        Assert.Equal("(1, 2, 5)", Utils.BuildIN({1, 2}, "5"))
        Assert.Equal(1, Conta("Pk_ManualEscolar IN " & Utils.BuildIN(Ids)))
        Assert.Equal(0, Conta("Pk_ManualEscolar IN " & Utils.BuildIN(New Integer() {})))
        Assert.Equal(1, Conta("Pk_ManualEscolar IN " & Utils.BuildIN(New Integer() {}, CStr(Ids(0)))))
        ' Strings are quoted, with an apostrophe doubled, so "o'x" at 349 neither breaks the query
        ' nor matches.
        Assert.Equal("('it''s', 'b')", Utils.BuildIN({"it's", "b"}))
        Assert.Equal(2, Conta("Isbn IN " & Utils.BuildIN({"978-1", "o'x", "978-2"})))
        Assert.Equal(0, Conta("Isbn IN " & Utils.BuildIN(New String() {})))

        ' The count goes down when the start is above the end, and gives one value when the two
        ' are equal.
        Assert.Equal({3, 2, 1}, Utils.ForXtoY(3, 1))
        Assert.Equal({2}, Utils.ForXtoY(2, 2))
        Assert.Equal({"1", "2", "3"}, Utils.ForXtoY_String(1, 3))
    End Sub

    <Fact>
    Public Sub OsTextosDoAnoDaVersaoEDoScript()
        ' The next year is cut to two digits, so 1999 gives "1999/00".
        Assert.Equal("2024/25", Utils.DaAnoLectivoTexto(2024))
        Assert.Equal("1999/00", Utils.DaAnoLectivoTexto(1999))
        ' With True, the minor number follows a dot and is padded to three digits (5 gives "005");
        ' with False, the two numbers are joined with no dot (2 and 45 give "2045").
        Assert.Equal("2.005", Utils.ConstroiVersaoDoPrograma(2, 5, True))
        Assert.Equal("2045", Utils.ConstroiVersaoDoPrograma(2, 45, False))
        Assert.Equal("3.123", Utils.ConstroiVersaoDoPrograma(3, 123, True))
        ' Apostrophes, double quotes and line-break characters become chr() pieces between quoted
        ' parts, so the text can sit inside a single-quoted script string.
        Assert.Equal("it' + chr(39) + 's ' + chr(34) + 'x' + chr(34) + '' + chr(10) + chr(13) + 'y", Utils.FazTexto("it's ""x""" & vbCrLf & "y"))
    End Sub

    <Fact>
    Public Sub AsDatasNosLimitesEAsCaixasDeMensagem()
        FechaTudo()
        Assert.True(Utils.VerificaDataEntreLimites(#1/1/2024#, #1/1/2024#, #1/5/2024#, True))
        Assert.True(Utils.VerificaDataEntreLimites(#1/5/2024#, #1/1/2024#, #1/5/2024#, True))
        ' With the last argument False, a date out of range returns False without any message.
        ' Nothing as the limits accepts any date, so no form opens (374).
        Assert.False(Utils.VerificaDataEntreLimites(#1/6/2024#, #1/1/2024#, #1/5/2024#, False))
        Assert.True(Utils.VerificaDataEntreLimites(#1/6/2024#, Nothing, Nothing, False))
        Assert.Equal(0, SWF.Application.OpenForms.Count)
        ' With True, the refusal also opens the "Data inválida." message.
        Assert.False(Utils.VerificaDataEntreLimites(#12/31/2023#, #1/1/2024#, #1/5/2024#, True))
        Assert.Equal("Data inválida.", SWF.Application.OpenForms(0).Controls.OfType(Of SWF.Label).Single.Text)
        FechaTudo()

        Utils.MostraMessageBox("Gravado", "Manuais")
        ' The title is shown in upper case.
        Assert.Equal("MANUAIS", Aberta(Of MyOwnMessageBox).LblMessageBoxTitle.Text)
        Assert.Equal("Gravado", Mensagem())

        ' The box is returned without being shown, so the handler can be attached before
        ' ShowDialog; answering yes raises BotaoSimClicked and closes the box.
        Dim Pergunta = Utils.MostraSimNaoMessageBox("Apagar?", "Confirmar", True)
        Assert.Null(Aberta(Of MyYesOrNoMessageBox))
        Dim Sim = False
        AddHandler Pergunta.BotaoSimClicked, Sub() Sim = True
        Pergunta.ShowDialog()
        Assert.Equal({"CONFIRMAR", "Apagar?"}, {Pergunta.LblMessageBoxTitle.Text, Mensagem()})
        Assert.True(Pergunta.btFechar.Visible)
        Responde(True)
        Assert.True(Sim)
        Assert.Null(Aberta(Of MyYesOrNoMessageBox))
    End Sub

End Class
