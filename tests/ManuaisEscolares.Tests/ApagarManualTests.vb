Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit

''' <summary>
''' Apagar o exemplar de uma escola no seu grupo do separador Manuais.
''' </summary>
Public Class ApagarManualTests

    <Fact>
    Public Sub ApagarUmExemplarDoGrupoEDepoisOUltimo()
        BaseDados.Limpa()
        ' Os exemplares têm os ids 1, 2 pela ordem em que se gravam.
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 8)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 2, 8, 13)
        ' Each exemplar gets one stock entry, so the test can check that deleting exemplar 1 takes
        ' only its own movement with it.
        BaseDados.Executa("INSERT INTO sase.RegistoManualEntradaSaida (Fk_ManualEscolarAnoLetivo, DataMovimento, TipoMovimento, Quantidade) VALUES (1, '2024-09-01', 'Entrada', 10), (2, '2024-09-01', 'Entrada', 5)")
        Dim Tab = Ecra.Manuais(Ecra.Abre())

        Ecra.Clica(BotaoApagar(Tab, 1))
        Assert.Equal("Deseja Eliminar?", Ecra.Mensagem())
        ' Answering no to the confirmation leaves both exemplars in place.
        Ecra.Responde(False)
        Assert.Equal(2L, BaseDados.Valor("SELECT count(*) FROM ident.ManualEscolarAnoLetivo"))

        Ecra.Clica(BotaoApagar(Tab, 1))
        Ecra.Responde(True)
        ' After confirming, only exemplar 2 and its movement remain. The catalogue manual is kept
        ' because exemplar 2 still uses it, and one log row points at the deleted id 1.
        Assert.Equal("2", BaseDados.Valor("SELECT string_agg(Pk_ManualEscolarAnoLetivo::text, ',') FROM ident.ManualEscolarAnoLetivo"))
        Assert.Equal("2", BaseDados.Valor("SELECT string_agg(Fk_ManualEscolarAnoLetivo::text, ',') FROM sase.RegistoManualEntradaSaida"))
        Assert.Equal(1L, BaseDados.Valor("SELECT count(*) FROM ident.ManualEscolar"))
        Assert.Equal(1L, BaseDados.Valor("SELECT count(*) FROM sase.Log WHERE DescricaoLog = 'APAGAR MANUAL ESCOLAR' AND Fk_TabelaRegisto = 1"))
        ' The group row stays in the list while any exemplar of the ISBN is left.
        Assert.Equal({"Matemática 7"}, Tab.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Select(Function(x) x.SubItems(0).Text))

        ' O último exemplar leva consigo o manual do catálogo.
        Ecra.Clica(BotaoApagar(Tab, 2))
        Ecra.Responde(True)
        Assert.Equal(0L, BaseDados.Valor("SELECT count(*) FROM ident.ManualEscolar"))
        ' With no exemplar left, the group row also disappears from the list.
        Assert.Equal(0, Tab.LV_ManuaisEsc.Items.Count)
        Ecra.FechaTudo()
    End Sub

    <Fact>
    Public Sub ApagarRecusadoQuandoAlunosTemOExemplarOuUmIgualEOsErrosImprimemSe()
        BaseDados.Limpa()
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9, 14)
        ' Igual ao primeiro em tudo menos no ano letivo: conta como o mesmo exemplar.
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9, 14, AnoLetivo:=2023)
        ' Exemplar 1 is lent to candidatura 1 and exemplar 2 to candidatura 2. Candidaturas
        ' survive Limpa, so the student numbers and names checked below come from that kept data.
        BaseDados.Executa("INSERT INTO sase.ManualEscolarAluno (Fk_ManualEscolarAnoLetivo, Fk_Candidatura) VALUES (1, 1), (2, 2)")
        Dim Pdf = Path.Combine(Environment.CurrentDirectory, Configuration.ConfigurationManager.AppSettings("PastaDownloads"), "Erros.pdf")
        ' The file is deleted first so that an older Erros.pdf cannot satisfy the checks after
        ' printing.
        File.Delete(Pdf)
        Dim Tab = Ecra.Manuais(Ecra.Abre())

        Ecra.Clica(BotaoApagar(Tab, 1))
        Ecra.Responde(True)
        Dim Erros = Ecra.Aberta(Of JErrosProgressBar)()
        Assert.Equal("ERROS", Erros.lbltitulo.Text)
        ' The refusal lists the students of both exemplars, because exemplar 2 counts as equal to
        ' exemplar 1.
        Assert.StartsWith("Não é possível apagar o manual Português 8, porque existem alunos com o mesmo!", Erros.txtErros.Text)
        Assert.Contains("Nº Processo: 1001, Nome: Ana Martins", Erros.txtErros.Text)
        Assert.Contains("Nº Processo: 1002, Nome: Bruno Silva", Erros.txtErros.Text)
        Assert.Equal(2L, BaseDados.Valor("SELECT count(*) FROM ident.ManualEscolarAnoLetivo"))
        ' A refused delete changes nothing: both exemplars stay and no log row is written.
        Assert.Equal(0L, BaseDados.Valor("SELECT count(*) FROM sase.Log"))

        ' "I" guarda a lista de erros em Erros.pdf, na pasta das transferências.
        Ecra.Clica(Erros.btImprimir)
        ' The bytes are read as ISO-8859-1 so that the "º" in "Nº" matches its single byte in the
        ' PDF.
        Dim Texto = Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(Pdf))
        Assert.StartsWith("%PDF", Texto)
        Assert.Contains("porque existem alunos com o mesmo!", Texto)
        Assert.Contains("Nº Processo: 1001, Nome: Ana Martins", Texto)
        Assert.Contains("Nº Processo: 1002, Nome: Bruno Silva", Texto)
        Ecra.FechaTudo()
    End Sub

    ''' <summary>Abre o primeiro grupo e devolve o botão de apagar do exemplar com o id dado.</summary>
    Private Shared Function BotaoApagar(Tab As TabManuaisEscolares, IdExemplar As Integer) As Button
        Dim LV = Tab.LV_ManuaisEsc
        ' Selecting the first row beforehand makes the list click below act on that group.
        LV.SelectedItem = LV.Items(0)
        Dim G = CType(CType(LV.Items(0), ListViewPanelItem).Panel, GrupoManuaisControl)
        ' A click on the list toggles the group, so it is clicked only while the group is hidden;
        ' on later calls the group is already open.
        If Not G.Visible Then Ecra.Clica(LV)
        Dim Linha = G.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Single(Function(x) CType(x.Tag, Models.Manual).ID_ManualEscolarAnoLetivo = IdExemplar)
        ' Cell 7 of each exemplar row is a control cell that holds the delete button.
        Return CType(CType(Linha.SubItems(7), ListViewItem.ListViewSubControlItem).Control, Button)
    End Function

End Class
