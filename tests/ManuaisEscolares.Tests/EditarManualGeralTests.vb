Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit

''' <summary>
''' Criar, alterar e associar um manual (JEditarManualGeral, pelo "+", "A" ou duplo clique no separador Manuais).
''' </summary>
Public Class EditarManualGeralTests

    ''' <summary>O "+" com o diálogo preenchido (ano e escola escolhidos nas listas pelo valor).</summary>
    Private Function Novo(Tab As TabManuaisEscolares, Titulo As String, ISBN As String, Preco As String, Ano As Integer, Escola As Integer) As JEditarManualGeral
        ' The dialog is fetched as the last open JEditarManualGeral, so a dialog left open by an
        ' earlier step would be the one filled. The fields are set directly rather than typed. The
        ' price stays text so that the dialog's own parsing runs: "12,5" is stored as 12.5. The
        ' dialog is returned unsaved, so callers can change fields or press btGravar themselves.
        Ecra.Clica(Tab.btNovoManual)
        Dim J = Ecra.Aberta(Of JEditarManualGeral)()
        J.txtTitulo.Text = Titulo
        J.txtEditora.Text = "Editora"
        J.txtISBN.Text = ISBN
        J.txtDisciplina.Text = "Disciplina"
        J.txtPreco.Text = Preco
        ' The combos are chosen by value, not by the text shown. Passing 0 for the year or school
        ' leaves the dialog with no valid choice, which the validation test relies on to reach
        ' "Indique o Ano Escolar" and "Indique A Escola".
        J.cmbAno.SelectedValue = Ano
        J.cmbEscola.SelectedValue = Escola
        Return J
    End Function

    ''' <summary>Escolhe a linha do manual e carrega em "A".</summary>
    Private Function Altera(Tab As TabManuaisEscolares, Titulo As String) As JEditarManualGeral
        ' Single throws unless exactly one row shows this title in column 0, so each title must
        ' appear once in the list. The row must be selected before btAlterar is pressed; without a
        ' selection the app answers "Seleccione um Manual".
        Tab.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Single(Function(x) x.SubItems(0).Text = Titulo).Selected = True
        Ecra.Clica(Tab.btAlterar)
        Return Ecra.Aberta(Of JEditarManualGeral)()
    End Function

    ''' <summary>
    ''' For sase.Log this returns the description and the changes joined by ": ". For any other
    ''' table it returns only the Tipo column. The row with the highest Pk_Log counts as the latest
    ''' entry.
    ''' </summary>
    Private Function UltimoLog(Tabela As String) As Object
        Return BaseDados.Valor("SELECT " & If(Tabela = "sase.Log", "DescricaoLog || ': ' || Alteracoes", "Tipo") & " FROM " & Tabela & " ORDER BY Pk_Log DESC LIMIT 1")
    End Function

    <Fact>
    Public Sub OMaisGravaOManualEOExemplarFechaEReabreOGrupoNaListaComLog()
        BaseDados.Limpa()
        Dim Tab = Ecra.Manuais(Ecra.Abre())

        Ecra.Clica(Novo(Tab, "Matemática 7", "978-1", "12,5", 8, 1).btGravar)

        ' Nothing here means the dialog closed itself after a successful save.
        Assert.Null(Ecra.Aberta(Of JEditarManualGeral)())
        ' The catalogue row takes the title, ISBN, reference year and entered price. The
        ' per-school copy below takes the same price, school 1, year 8, and is stored as active.
        Assert.Equal("Matemática 7|978-1|8|12.5", BaseDados.Valor("SELECT Titulo||'|'||Isbn||'|'||Fk_AnoEscolarRefer||'|'||PrecoReferencia FROM ident.ManualEscolar"))
        Assert.Equal("1|8|2024|12.5|true", BaseDados.Valor("SELECT Fk_EscolaAgrupamento||'|'||Fk_AnoEscolar||'|'||AnoLectivo||'|'||Preco||'|'||Ativo FROM ident.ManualEscolarAnoLetivo"))
        Assert.Matches("^EDITAR MANUAL ESCOLAR POR UTILIZADOR \w+: Inserido um Novo Manual$", UltimoLog("sase.Log"))
        ' Each list row is a ListViewPanelItem whose Panel holds the group of copies. A visible
        ' panel shows that saving reopened the group of the new manual.
        Dim Linha = CType(Tab.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Single, ListViewPanelItem)
        Assert.Equal("Matemática 7", Linha.SubItems(0).Text)
        Assert.True(Linha.Panel.Visible)
    End Sub

    <Fact>
    Public Sub NoProgramaALUNOSOLogVaiParaOLogDosAlunos()
        BaseDados.Limpa()
        ' The window runs in ALUNOS mode with a year list holding 8, the year given to the new
        ' manual.
        Dim Tab = Ecra.Manuais(Ecra.Abre(ManuaisEscolares.Services.TipoPrograma.ALUNOS, New List(Of Integer) From {8}))

        Ecra.Clica(Novo(Tab, "Matemática 7", "978-1", "12,5", 8, 1).btGravar)

        ' In this mode the entry goes to ensinobasico.Log, and UltimoLog reads only its Tipo
        ' column. The text therefore ends after the user name, with no change description.
        Assert.Matches("^EDITAR MANUAL ESCOLAR POR UTILIZADOR \w+$", UltimoLog("ensinobasico.Log"))
        Assert.Equal(0L, BaseDados.Valor("SELECT count(*) FROM sase.Log"))
    End Sub

    <Fact>
    Public Sub AsVerificacoesDoGravarDeixamODialogoAbertoSemGravar()
        BaseDados.Limpa()
        ' A manual with ISBN 978-2, school 1 and year 9 already exists, so the final attempt
        ' collides with it.
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9)
        Dim Tab = Ecra.Manuais(Ecra.Abre())
        ' Every field starts invalid: empty title, price "abc", year 0 and school 0. Each save
        ' stops at the first failing check and shows one message, so the fields are corrected one
        ' at a time to reach the next check.
        Dim J = Novo(Tab, "", "978-2", "abc", 0, 0)
        ' Each call presses save and returns the message text, closing the message box, or Nothing
        ' when no message appeared.
        Dim Grava = Function() As String
                        Ecra.Clica(J.btGravar)
                        Return Ecra.Mensagem()
                    End Function

        Assert.Equal("Não pode gravar manuais sem título.", Grava())
        J.txtTitulo.Text = "Outro"
        Assert.Equal("Não introduziu um valor válido", Grava())
        J.txtPreco.Text = "10"
        ' A blank ISBN fails just like an empty one.
        J.txtISBN.Text = " "
        Assert.Equal("Indique o ISBN", Grava())
        J.txtISBN.Text = "978-2"
        Assert.Equal("Indique o Ano Escolar", Grava())
        J.cmbAno.SelectedValue = 9
        Assert.Equal("Indique A Escola", Grava())
        ' O mesmo ISBN, ano, escola e ano letivo já estão noutro manual do catálogo.
        J.cmbEscola.SelectedValue = 1
        ' The duplicate message names the new title and the ISBN, and ends with a line break.
        Assert.Equal("Problema ao gravar o manual Outro. Já existe um registo com o ISBN 978-2 com o mesmo ano Escolar, Escola, Ano Lectivo" & vbNewLine, Grava())

        ' The same dialog instance is still open after all six failures.
        Assert.Same(J, Ecra.Aberta(Of JEditarManualGeral)())
        ' "1|1" shows that only the pre-existing manual and its single copy exist.
        Assert.Equal("1|1", BaseDados.Valor("SELECT (SELECT count(*) FROM ident.ManualEscolar)||'|'||count(*) FROM ident.ManualEscolarAnoLetivo"))
    End Sub

    <Fact>
    Public Sub OAAlteraOManualEUmISBNQueJaExisteNoAnoPedeConfirmacao()
        BaseDados.Limpa()
        BaseDados.NovoManual("Ciências 7", "978-3", "Ciências", 1, 8)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 8)
        Dim Tab = Ecra.Manuais(Ecra.Abre())
        ' No row is selected yet.
        Ecra.Clica(Tab.btAlterar)
        Assert.Equal("Seleccione um Manual", Ecra.Mensagem())

        Dim J = Altera(Tab, "Matemática 7")
        J.txtEditora.Text = "Nova"
        Ecra.Clica(J.btGravar)
        Assert.Null(Ecra.Aberta(Of JEditarManualGeral)())
        Assert.Equal("Nova", BaseDados.Valor("SELECT Editora FROM ident.ManualEscolar WHERE Isbn = '978-1'"))
        Assert.Matches("^EDITAR MANUAL ESCOLAR POR UTILIZADOR \w+: Manual escolar modificado$", UltimoLog("sase.Log"))

        ' Duplo clique no outro manual e o ISBN do primeiro, no mesmo ano: "Sim" grava e fecha.
        Tab.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Single(Function(x) x.SubItems(0).Text = "Ciências 7").Selected = True
        ' A double click on the list opens the same edit dialog as "A", for the selected row.
        Ecra.ClicaDuasVezes(Tab.LV_ManuaisEsc)
        J = Ecra.Aberta(Of JEditarManualGeral)()
        ' Giving this manual the other manual's ISBN, in the same year, triggers a yes/no question
        ' instead of the duplicate error.
        J.txtISBN.Text = "978-1"
        Ecra.Clica(J.btGravar)
        ' Mensagem reads a yes/no box without closing it, so Responde can still find it and
        ' answer.
        Assert.Equal("Já existe um manual com o mesmo ISBN e ano. " & vbCrLf & " Se continuar irá substituir a informação existente nesse manual. " & vbCrLf & " Deseja Continuar?", Ecra.Mensagem())
        Ecra.Responde(True)

        Assert.Null(Ecra.Aberta(Of JEditarManualGeral)())
        ' After "Sim", no manual keeps ISBN 978-3, and the log names both ISBNs.
        Assert.Equal(0L, BaseDados.Valor("SELECT count(*) FROM ident.ManualEscolar WHERE Isbn = '978-3'"))
        Assert.Matches("^EDITAR MANUAL ESCOLAR POR UTILIZADOR \w+: Manual escolar modificado - ISBN 978-1 com os dados do manual com ISBN 978-3$", UltimoLog("sase.Log"))
    End Sub

    <Fact>
    Public Sub OAAlteraOManualSemMexerNoOutroExemplarDaMesmaEscolaEAno()
        BaseDados.Limpa()
        BaseDados.NovoManual("Geografia Sete", "978-4", "Geografia", 1, 8, 9, 2023)
        BaseDados.NovoManual("Geografia Sete", "978-4", "Geografia", 1, 8, 10)
        ' The two copies differ only in school year and price. After this update only the copy of
        ' 2024 is active.
        BaseDados.Executa("UPDATE ident.ManualEscolarAnoLetivo SET Ativo = (AnoLectivo = 2024)")
        Dim J = Altera(Ecra.Manuais(Ecra.Abre()), "Geografia Sete")
        J.txtEditora.Text = "Nova"
        Ecra.Clica(J.btGravar)

        Assert.Equal("Nova", BaseDados.Valor("SELECT Editora FROM ident.ManualEscolar"))
        ' Editing the catalogue must leave both copies' prices and active flags as they were.
        Assert.Equal("2023|9|false 2024|10|true", BaseDados.Valor("SELECT string_agg(AnoLectivo||'|'||Preco||'|'||Ativo, ' ' ORDER BY AnoLectivo) FROM ident.ManualEscolarAnoLetivo"))
    End Sub

    <Fact>
    Public Sub OAAlteraOManualSemTrocarOPrecoDeReferenciaPeloDoExemplar()
        BaseDados.Limpa()
        BaseDados.NovoManual("História 7", "978-5", "História", 1, 8, 12)
        ' The reference price is set apart from the copy's price of 12, so the assert can tell the
        ' two apart.
        BaseDados.Executa("UPDATE ident.ManualEscolar SET PrecoReferencia = 10")
        Dim J = Altera(Ecra.Manuais(Ecra.Abre()), "História 7")
        J.txtISBN.Text = "978-6"
        Ecra.Clica(J.btGravar)

        ' The ISBN changes, while the reference price stays 10 and is not overwritten by the
        ' copy's 12.
        Assert.Equal("978-6|10|12", BaseDados.Valor("SELECT Isbn||'|'||PrecoReferencia||'|'||Preco FROM ident.ManualEscolar JOIN ident.ManualEscolarAnoLetivo ON Fk_ManualEscolar = Pk_ManualEscolar"))
    End Sub

    <Fact>
    Public Sub OMaisDaEdicaoAssociaOManualAOutraEscola()
        BaseDados.Limpa()
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9, 10)
        Dim Tab = Ecra.Manuais(Ecra.Abre())
        Dim J = Altera(Tab, "Português 8")

        ' After btAssociarEscola, saving with no school chosen fails with "Indique A Escola";
        ' choosing school 2 and price 11 then succeeds.
        Ecra.Clica(J.btAssociarEscola)
        Ecra.Clica(J.btGravar)
        Assert.Equal("Indique A Escola", Ecra.Mensagem())
        J.cmbEscola.SelectedValue = 2
        J.txtPreco.Text = "11"
        Ecra.Clica(J.btGravar)

        Assert.Null(Ecra.Aberta(Of JEditarManualGeral)())
        ' "1: 1|10 2|11" means one catalogue manual with copies for schools 1 and 2 at their own
        ' prices.
        Assert.Equal("1: 1|10 2|11", BaseDados.Valor("SELECT count(DISTINCT Fk_ManualEscolar)||': '||string_agg(Fk_EscolaAgrupamento||'|'||Preco, ' ' ORDER BY Fk_EscolaAgrupamento) FROM ident.ManualEscolarAnoLetivo WHERE AnoLectivo = 2024 AND Fk_AnoEscolar = 9"))
        ' The reopened group lists both copies.
        Assert.Equal(2, CType(CType(Tab.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Single, ListViewPanelItem).Panel, GrupoManuaisControl).LV_ManuaisEsc.Items.Count)
    End Sub

End Class
