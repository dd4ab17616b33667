Imports System.Configuration
Imports ManuaisEscolares.Models
Imports ManuaisEscolares.Services
Imports Xunit

''' <summary>
''' As consultas públicas do catálogo, das escolas, dos anos, do stock e do registo, e as
''' verificações de ligação, que o resto do programa escolar chama.
''' </summary>
Public Class ConsultasTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own service.
    ''' </summary>
    Private ReadOnly S As New ManuaisGeral

    ''' <summary>
    ''' Dois manuais em duas escolas e dois anos letivos: a (A, escola 1, 2024), a2 (A, escola 2,
    ''' 2023, inativo), b e b2 (B, 10.º profissional, escola 3, 2024 e 2023, iguais entre si).
    ''' </summary>
    Private Function Catalogo() As Manual()
        BaseDados.Limpa()
        BaseDados.NovoManual("Matemática 5", "978-A", "Matemática", 1, 6, 12.5)
        BaseDados.NovoManual("Matemática 5", "978-A", "Matemática", 2, 6, 12.5, 2023)
        For Each Ano In {2024, 2023}
            ' Looks up the catalogue id of 978-B before each save. It is zero the first time, so
            ' the second exemplar joins the catalogue manual that the first save created.
            S.SaveManual(New Manual(CInt(If(BaseDados.Valor("SELECT Pk_ManualEscolar FROM ident.ManualEscolar WHERE Isbn = '978-B'"), 0)), "Português 10", "E", "978-B", "R", "P", 9.9, "Português", 14, 3, Ano, 0, True, 0, True, False, 14, 9.9, True), "u")
        Next
        ' Makes every school 2 exemplar inactive; here that is only a2.
        BaseDados.Executa("UPDATE ident.ManualEscolarAnoLetivo SET Ativo = false WHERE Fk_EscolaAgrupamento = 2")
        ' An empty id list returns every exemplar. Ordering by ISBN and then by newest school year
        ' fixes the order a, a2, b, b2 that the tests index into.
        Return S.GetManuaisEscolares(New List(Of Integer)).OrderBy(Function(x) x.ISBN).ThenByDescending(Function(x) x.AnoLetivo).ToArray
    End Function

    Private Shared Function Ids(Lista As IEnumerable(Of Manual)) As Integer()
        Return Lista.Select(Function(x) x.ID_ManualEscolarAnoLetivo).OrderBy(Function(x) x).ToArray
    End Function

    <Fact>
    Public Sub AsConsultasDoCatalogoFiltramPorAnoEscolaAtivoEAnoLetivo()
        Dim M = Catalogo()
        Dim a = M(0), a2 = M(1), b = M(2), b2 = M(3)
        Assert.Equal({"978-A", "978-A", "978-B", "978-B"}, M.Select(Function(x) x.ISBN))
        ' Year id 14 with the professional flag is shown as 10.º ano with the PROF suffix.
        Assert.Equal("10.º ano-PROF", b.DescAno)
        Assert.Equal(Ids({a, b2}), Ids(S.GetManuaisEscolares(New List(Of Integer) From {a.ID_ManualEscolarAnoLetivo, b2.ID_ManualEscolarAnoLetivo})))
        ' In the year, school and active overload, year 6 at school 1 active gives a, inactive at
        ' school 2 gives a2, and active at school 2 gives nothing.
        Assert.Equal(Ids({a}), Ids(S.GetManuaisEscolares(6, 1, True)))
        Assert.Equal(Ids({a2}), Ids(S.GetManuaisEscolares(6, 2, False)))
        Assert.Empty(S.GetManuaisEscolares(6, 2, True))
        Assert.Equal(Ids({b}), Ids(S.GetManuaisEscolares(14, True, 2024)))
        ' Year 0 does not restrict by year here; among the previous-year exemplars only a2 is
        ' inactive.
        Assert.Equal(Ids({a2}), Ids(S.GetManuaisEscolares(0, False, 2023)))
        ' Without the active flag, both previous-year exemplars match.
        Assert.Equal(Ids({a2, b2}), Ids(S.GetManuaisEscolares(0, 2023)))
        Assert.Equal(Ids({a}), Ids(S.GetManuaisEscolares(6, 2024)))
        Assert.Equal(Ids({a2, b2}), Ids(S.GetManuaisAnoLetivo(2023)))
        Assert.Equal({"Português 10"}, S.GetManuaisIdManuais(New List(Of Integer) From {b.IDManual}).Select(Function(x) x.Titulo))
        ' An empty id list gives both catalogue manuals.
        Assert.Equal(2, S.GetManuaisIdManuais(New List(Of Integer)).Count)
        Dim Hash = S.HashManuaisAnosLetivos({a.IDManual, b.IDManual})
        ' The keys are the catalogue ids passed in, and an empty array yields an empty map.
        Assert.Equal({a.IDManual, b.IDManual}, Hash.Keys.OrderBy(Function(x) x))
        Assert.Empty(S.HashManuaisAnosLetivos(New Integer() {}))
    End Sub

    <Fact>
    Public Sub ProcurarUmManualPeloIsbnAnoEscolaEFlags()
        Dim M = Catalogo()
        Dim a = M(0), b = M(2), b2 = M(3)
        Assert.Equal(a.IDManual, S.GetIDManual("978-A", 6))
        ' Returns zero when the ISBN is not catalogued for that year.
        Assert.Equal(0, S.GetIDManual("978-A", 7))
        Assert.True(S.VerificaLivroExiste("978-B", 14))
        Assert.False(S.VerificaLivroExiste("978-Z", 14))
        ' O exemplar do mesmo manual, ou só o de outro manual (IncluirIdManual False); as flags contam.
        Assert.Equal(b2.ID_ManualEscolarAnoLetivo, S.GetIdManualRelacaoEscolaAnoLetivo(b.IDManual, "978-B", 3, 14, 2023, True, False, True))
        ' Excluding the given catalogue manual finds nothing, since b2 belongs to that same
        ' manual.
        Assert.Equal(0, S.GetIdManualRelacaoEscolaAnoLetivo(b.IDManual, "978-B", 3, 14, 2023, False, False, True))
        ' With the last flag changed, b2's stored flags no longer match, so nothing is found.
        Assert.Equal(0, S.GetIdManualRelacaoEscolaAnoLetivo(b.IDManual, "978-B", 3, 14, 2023, True, False, False))
        Assert.True(S.VerificaLivroExisteRelacao(0, "978-B", 3, 14, 2023, True, False, 0, False))
        ' An ISBN that contains a single quote simply yields False.
        Assert.False(S.VerificaLivroExisteRelacao(a.IDManual, "O'Neil", 1, 6, 2024, False, False, 0, True))
        ' b and b2 differ only in school year, so each finds both. a finds only itself and not a2,
        ' which also differs in school and state. An unknown id finds none.
        Assert.Equal(Ids({b, b2}), Ids(S.ProcuraManuaisIguais(b.ID_ManualEscolarAnoLetivo)))
        Assert.Equal(Ids({a}), Ids(S.ProcuraManuaisIguais(a.ID_ManualEscolarAnoLetivo)))
        Assert.Empty(S.ProcuraManuaisIguais(999))
    End Sub

    <Fact>
    Public Sub OsCodigosDeAnoProfissionalERecorrenteConvertemNosDoisSentidos()
        ' Codes 99014 and 99016 carry the professional marker and 99915 the recurrent one, while
        ' plain codes pass through; each gives back its year id.
        Assert.Equal({14, 15, 16, 7}, {99014, 99915, 99016, 7}.Select(Function(c) S.DevIdAnoPeloCodigo(c)))
        Dim Man As New Manual With {.Profissional = True}
        For Each Caso In {New Integer() {99015, 15, 1, 0}, New Integer() {99914, 14, 0, 1}, New Integer() {8, 8, 0, 0}}
            Man.AtualizaAnoTipoEnsinoPeloCodigoAno(Caso(0))
            ' Each case is the code, the code read back, the year id, Profissional and Recorrente.
            ' Negating CInt turns VB's True (-1) into 1, and the last case shows that a plain code
            ' clears the Profissional flag set at the start.
            Assert.Equal(Caso, {Man.DevCodigoIdAno(), Man.Fk_AnoEscolar, -CInt(Man.Profissional), -CInt(Man.Recorrente)})
        Next
    End Sub

    <Fact>
    Public Sub ApagarUmExemplarSoApagaOManualComOUltimo()
        Dim M = Catalogo()
        ' Deleting a2 leaves the catalogue manual, because a still uses it.
        Assert.True(S.DeleteManual(M(0).IDManual, M(1).ID_ManualEscolarAnoLetivo))
        Assert.Equal(Ids({M(0)}), Ids(S.GetManuaisEscolares(New List(Of Integer)).Where(Function(x) x.ISBN = "978-A")))
        Assert.Single(S.GetManuaisIdManuais(New List(Of Integer) From {M(0).IDManual}))
        ' a is the last exemplar of 978-A, so deleting it also removes the catalogue manual.
        Assert.True(S.DeleteManual(M(0).IDManual, M(0).ID_ManualEscolarAnoLetivo))
        Assert.Empty(S.GetManuaisIdManuais(New List(Of Integer) From {M(0).IDManual}))
    End Sub

    <Fact>
    Public Sub OsFiltrosDosManuaisAgrupados()
        Dim M = Catalogo()
        Dim Ag As New ManuaisAgrupados(M.ToList)
        ' Groups by ISBN with the passed school year as reference; each check prints the ISBN and
        ' the group size.
        Ag.AgrupaManuaisISBN_Ano(2024)
        Dim Grupos = Function(L As List(Of ManuaisAgrupados.InfoGrupo)) String.Join(",", L.Select(Function(g) g.LinhaPrincipal.ISBN & ":" & g.ListaManuais.Count))
        ' The title part "mat" matches regardless of case, and the group also holds the inactive
        ' a2.
        Assert.Equal("978-A:2", Grupos(Ag.Filtrar("mat", "", True)))
        ' The inactive-only listing is empty while each group still has an active exemplar.
        Assert.Equal("", Grupos(Ag.Filtrar("", "", False)))
        BaseDados.Executa("UPDATE ident.ManualEscolarAnoLetivo SET Ativo = false")
        ' Once all exemplars are inactive, a fresh query and grouping show both groups as
        ' inactive-only.
        Dim Inativos As New ManuaisAgrupados(S.GetManuaisEscolares(New List(Of Integer)))
        Inativos.AgrupaManuaisISBN_Ano(2024)
        Assert.Equal("978-A:2,978-B:2", Grupos(Inativos.Filtrar("", "", False)))
        Assert.Equal("978-B:2", Grupos(Ag.Filtrar("PORTUGUÊS", 0, -1, "")))
        ' Year 6 and school 2 leave only a2 in the 978-A group.
        Assert.Equal("978-A:1", Grupos(Ag.Filtrar("<DISCIPLINA>", 6, 2, "")))
        Assert.Equal("978-B:2", Grupos(Ag.FiltarAnoEscolar(14)))
        ' Excluding a's id shrinks its group to one exemplar and leaves 978-B whole.
        Assert.Equal("978-A:1,978-B:2", Grupos(Ag.ExcluirIds(New List(Of Integer) From {M(0).ID_ManualEscolarAnoLetivo})))
    End Sub

    <Fact>
    Public Sub OStockJuntaRegistosEEmprestimosDosExemplaresIguais()
        Dim M = Catalogo()
        Dim a = M(0), b = M(2), b2 = M(3)
        S.GravaRegistoEntradaSaidaManual(New Date(2024, 9, 1), "Entrada", 10, a.ID_ManualEscolarAnoLetivo)
        S.GravaRegistoEntradaSaidaManual(New Date(2024, 9, 5), "Saída", 2, a.ID_ManualEscolarAnoLetivo)
        S.GravaRegistoEntradaSaidaManual(New Date(2024, 9, 2), "Entrada", 4, b2.ID_ManualEscolarAnoLetivo)
        S.SaveManuaisAlunos(New List(Of ManuaisAlunos) From {New ManuaisAlunos(0, 0, New Date(2024, 9, 10), Nothing, "T", 0, 0, False, New Date(2025, 6, 20), 1, a.ID_ManualEscolarAnoLetivo, False)}, "u")
        S.SaveManuaisAlunos(New List(Of ManuaisAlunos) From {New ManuaisAlunos(0, 0, New Date(2024, 9, 11), Nothing, "T", 0, 0, False, New Date(1900, 1, 1), 3, b.ID_ManualEscolarAnoLetivo, False)}, "u")

        Dim Stock = S.GetManuaisStock(a)
        ' a's stock by day is +10 in, -2 out, -1 for the loan and +1 when it is returned.
        Assert.Equal({"01/09/2024:10", "05/09/2024:-2", "10/09/2024:-1", "20/06/2025:1"}, Stock.Select(Function(k) k.Key.ToString("dd/MM/yyyy") & ":" & k.Value.Sum(Function(i) i.Stock)))
        ' The loan entry carries the student's name from candidatura 1.
        Assert.Equal("Ana Martins", Stock(New Date(2024, 9, 10)).Single.NomeAlunoOuDescricao)
        Dim Qt = S.GetQtStockManuais()
        ' For a, 10 - 2 - 1 + 1 = 8, and a2 has no entries. b and b2 are equal, so both share b2's
        ' 4 in less b's loan, giving 3 each.
        Assert.Equal({8, 0, 3, 3}, M.Select(Function(x) Qt(x.ID_ManualEscolarAnoLetivo)))
        ' The six movements are a's four plus b's loan and b2's entry, which b includes as its
        ' equal.
        Assert.Equal(6, S.DevMovimentosGlobal(New List(Of Manual) From {a, b}).Count)
        Dim Iguais = S.DevDicRegistoManuaisIguais()
        ' Counts the in/out entries per exemplar, with equal exemplars pooled: a has 2, a2 none,
        ' and b and b2 each see b2's single entry.
        Assert.Equal({2, 0, 1, 1}, M.Select(Function(x) Iguais(x.ID_ManualEscolarAnoLetivo).Count))
    End Sub

    <Fact>
    Public Sub OsRegistosDeEntradaESaidaListamSeEApagam()
        Dim M = Catalogo()
        Dim a = M(0).ID_ManualEscolarAnoLetivo, b = M(2).ID_ManualEscolarAnoLetivo
        S.GravaRegistoEntradaSaidaManual(New Date(2024, 9, 1, 10, 30, 0), "Entrada", 10, a)
        S.GravaRegistoEntradaSaidaManual(New Date(2024, 9, 5), "Saída", 2, a)
        S.GravaRegistoEntradaSaidaManual(New Date(2024, 9, 2), "Entrada", 4, b)
        Assert.Equal({"05/09/2024 Saída 2", "02/09/2024 Entrada 4", "01/09/2024 Entrada 10"}, S.ListarRegEntradasSaidasMan().Select(Function(r) r.Data.ToString("dd/MM/yyyy") & " " & r.TipoMov & " " & r.Quant))
        Assert.Equal(2, S.ListarRegEntradasSaidasMan(M(0)).Count)
        Assert.Single(S.ListarRegEntradasSaidasMan(New List(Of Integer) From {b}))
        Assert.Empty(S.ListarRegEntradasSaidasMan(New List(Of Integer)))
        Dim Movs = S.DevListaMovimentosEntradasSaidasMan(New List(Of Integer) From {a})
        ' Each entry becomes a movement with its quantity in the in or out column, listed newest
        ' first.
        Assert.Equal({"Saída Manual 0 2", "Entrada Manual 10 0"}, Movs.Select(Function(i) i.NomeAlunoOuDescricao & " " & i.QtEntrada & " " & i.QtSaida))
        Assert.Empty(S.DevListaMovimentosEntradasSaidasMan(New List(Of Integer)))
        ' The entry was saved with a time of day, yet the bare day still finds it; the movement
        ' type must also match.
        Assert.True(S.ExisteRegistoManualDataN(New Date(2024, 9, 1), "Entrada", a))
        Assert.False(S.ExisteRegistoManualDataN(New Date(2024, 9, 1), "Saída", a))

        ' Removes the first listed entry of a, the newest one, leaving one entry.
        Assert.True(S.RemoveRegEntradaSaidasMan(S.ListarRegEntradasSaidasMan(M(0))(0).PK_RegistoManual))
        Assert.Single(S.ListarRegEntradasSaidasMan(M(0)))
        ' Removing a's links drops all of its remaining entries, leaving only b's.
        Assert.True(S.RemomeLigacaoRegEntradaSaidaManual(M(0)))
        Assert.Equal({b}, S.ListarRegEntradasSaidasMan().Select(Function(r) r.FK_ManualEscolarAnoLetivo))
    End Sub

    <Fact>
    Public Sub AsEscolasDoAgrupamentoENiveisDeEnsino()
        Dim E As New Escolas
        ' School 99 has no entry in the result, and school 3 has levels 5 and 8.
        Dim Niveis = E.DaListaNiveisEnsinoEscolasAgrupamento(New List(Of Integer) From {1, 3, 99})
        Assert.Equal({1, 3}, Niveis.Keys.OrderBy(Function(x) x))
        Assert.Equal({5, 8}, Niveis(3).OrderBy(Function(x) x))
        Assert.Equal({1, 2}, E.DaListaIdsEscolaAgrupamento(101, True).OrderBy(Function(x) x))
        Assert.Empty(E.DaListaIdsEscolaAgrupamento(104, True))
        ' Group 104 has only the closed school 4, which is returned only when inactive schools are
        ' allowed.
        Assert.Equal({4}, E.DaListaIdsEscolaAgrupamento(104, False))
        Assert.Equal({1, 2, 3}, E.DaDicIdNomeEscolaAgrupamento(True).Keys.OrderBy(Function(x) x))
        Assert.Equal("Escola Básica do Outeiro (encerrada)", E.DaDicIdNomeEscolaAgrupamento(False)(4))
    End Sub

    <Fact>
    Public Sub OsAnosEscolaresDasListasEDicionarios()
        Dim A As New AnosEscolares
        Assert.Equal({18, 19, 20, 21, 22, 23, 42, 43, 44, 45}, A.DaListaAnosEscolares(True).Select(Function(x) x.Pk_NomeAnoEscolar).OrderBy(Function(x) x))
        ' True gives ids 18–23 and 42–45. False gives 17 and 24–38, since Range(24, 15) yields
        ' fifteen ids starting at 24.
        Assert.Equal({17}.Concat(Enumerable.Range(24, 15)), A.DaListaAnosEscolares(False).Select(Function(x) x.Pk_NomeAnoEscolar).OrderBy(Function(x) x))
        Dim Dic = A.DaDicionarioAnosEscolares()
        Assert.Equal({"5.º ano", "10.º ano", "PR1", "PR9"}, {Dic(6), Dic(14), Dic(18), Dic(44)})
        ' Id 17 has no name in the map even though the False list returns it.
        Assert.False(Dic.ContainsKey(17))
        Dim Ids = A.DaDicionarioAnosEscolaresIds()
        ' The reverse map goes from year text to id, such as "7" to 8 and "10" to 14.
        Assert.Equal({8, 14}, {Ids("7"), Ids("10")})
        Assert.False(Ids.ContainsKey("EFA"))
    End Sub

    <Fact>
    Public Sub ORegistoVaiParaOLogDoSaseOuDosAlunos()
        BaseDados.Limpa()
        Dim Dados As New DadosLog("antes", "depois", "f.csv", New Byte() {1, 2, 3})
        ' Call New runs SaveLog on an object that is not kept. SASE logs go to sase.Log with the
        ' record id 7.
        Call New ManuaisLog(TipoPrograma.SASE, 7, Dados, 2025, "2024", "10.0.0.1", "maria").SaveLog("LOG SASE")
        Call New ManuaisLog(TipoPrograma.ALUNOS, Dados, 2025, "2024", "10.0.0.2", "joao").SaveLog("LOG ALUNOS")
        ' CreatedBy joins the machine address and the user with "»", and length(Ficheiro) of 3 is
        ' the byte count of the saved file.
        Assert.Equal("LOG SASE|7|antes|depois|2025|2024|f.csv|3|10.0.0.1 » maria", BaseDados.Valor("SELECT concat_ws('|', DescricaoLog, Fk_TabelaRegisto, ValorInicial, Alteracoes, AnoEconomcio, AnoLetivo, NomeFicheiro, length(Ficheiro), CreatedBy) FROM sase.Log"))
        Assert.Equal("10.0.0.2|LOG ALUNOS|f.csv|3|joao", BaseDados.Valor("SELECT concat_ws('|', Ip, Tipo, NomeFicheiro, length(Ficheiro), CreatedBy) FROM ensinobasico.Log"))
        ' ALUNOS logs store the before and after values, the file bytes in base64 and the file
        ' name as JSON in Descricao.
        Assert.Equal("{""ValorInicial"":""antes"",""Alteracoes"":""depois"",""Ficheiro"":""AQID"",""NomeFicheiro"":""f.csv""}", BaseDados.Valor("SELECT Descricao FROM ensinobasico.Log"))
    End Sub

    <Fact>
    Public Sub AsVerificacoesDeLigacaoABaseDeDados()
        Dim Ligacao As New Npgsql.NpgsqlConnectionStringBuilder(ConfigurationManager.ConnectionStrings("DALIDENT").ConnectionString)
        ' Host and database come from the DALIDENT string; a database name that does not exist
        ' gives False.
        Assert.True(ManuaisEscolares.Utils.ExisteLigacaoBD(Ligacao.Host, Ligacao.Database))
        Assert.False(ManuaisEscolares.Utils.ExisteLigacaoBD(Ligacao.Host, "nao_existe_" & Ligacao.Database))
        Assert.True(ManuaisEscolares.Utils.ExisteLigacaoBD_SASE())
        Dim Lista = ConfigurationManager.ConnectionStrings
        Dim Sase = Lista("TruncaSaseCnnStr")
        ' The loaded connection strings are read-only, so PodeAlterar clears that flag before one
        ' is removed.
        PodeAlterar(Lista)
        Lista.Remove(Sase)
        Try
            Assert.False(ManuaisEscolares.Utils.ExisteLigacaoBD_SASE())
        Finally
            ' Put back in Finally so that later tests still find TruncaSaseCnnStr.
            Lista.Add(Sase)
        End Try
    End Sub

    ''' <summary>Tira à configuração carregada a marca de só de leitura (Mono: readOnly; .NET: _bReadOnly).</summary>
    Private Shared Sub PodeAlterar(Elemento As ConfigurationElement)
        ' Searches the non-public Boolean fields declared on ConfigurationElement and clears each
        ' one whose name contains "readonly", which covers both runtimes' field names.
        Dim T As Type = GetType(ConfigurationElement)
        For Each Campo In T.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If Campo.FieldType Is GetType(Boolean) AndAlso Campo.Name.ToLowerInvariant.Contains("readonly") Then Campo.SetValue(Elemento, False)
        Next
    End Sub

End Class
