Imports ManuaisEscolares.Models
Imports ManuaisEscolares.Services
Imports Xunit

''' <summary>
''' As chamadas públicas dos empréstimos de manuais aos alunos e da distribuição por escalão, que o
''' resto do programa escolar faz (nenhum ecrã deste módulo as chama).
''' </summary>
Public Class EmprestimosTests

    ''' <summary>
    ''' xUnit creates a new instance of the class for each test, so S is never shared between tests.
    ''' </summary>
    Private ReadOnly S As New ManuaisGeral
    ''' <summary>
    ''' Emprestimo stores this fixed date as Devolucao when no return date is given.
    ''' </summary>
    Private Shared ReadOnly SemData As New Date(1900, 1, 1)

    ''' <summary>Exemplares A (escola 1, 2024), A2 (o mesmo em 2023, igual a A) e B (escola 2, 2024).</summary>
    Private Function Exemplares() As Integer()
        ' The ids are sorted by ISBN and then by year, newest first. Index 0 is therefore A, index
        ' 1 is A2 and index 2 is B.
        BaseDados.Limpa()
        BaseDados.NovoManual("Matemática 5", "978-A", "Matemática", 1, 6, 12.5)
        BaseDados.NovoManual("Matemática 5", "978-A", "Matemática", 1, 6, 12.5, 2023)
        BaseDados.NovoManual("Português 7", "978-B", "Português", 2, 8, 9.9)
        Return S.GetManuaisEscolares(New List(Of Integer)).OrderBy(Function(x) x.ISBN).ThenByDescending(Function(x) x.AnoLetivo).Select(Function(x) x.ID_ManualEscolarAnoLetivo).ToArray
    End Function

    Private Function Emprestimo(Candidatura As Integer, Exemplar As Integer, Optional Valor As Double = 0, Optional Devolucao As Date = Nothing) As ManuaisAlunos
        ' Only the candidatura, copy, value and return date vary; every other constructor argument
        ' is fixed. The first argument is 0, and a loan saved with it gets a new row and id.
        Return New ManuaisAlunos(0, 0, New Date(2024, 9, 10), Nothing, "T", 0, Valor, False, If(Devolucao = Nothing, SemData, Devolucao), Candidatura, Exemplar, False)
    End Function

    ''' <summary>Duas candidaturas, três empréstimos (um devolvido), dois exemplares iguais de um manual.</summary>
    Private Function Cenario() As Integer()
        Dim Ids = Exemplares()
        ' Candidatura 1 borrows A, returned with value 5, and B. Candidatura 2 borrows A2.
        S.SaveManuaisAlunos(New List(Of ManuaisAlunos) From {Emprestimo(1, Ids(0), 5, New Date(2025, 6, 20)), Emprestimo(1, Ids(2))}, "u")
        S.SaveManuaisAlunos(New List(Of ManuaisAlunos) From {Emprestimo(2, Ids(1))}, "u")
        Return Ids
    End Function

    Private Function Emprestou(Candidatura As Integer) As Boolean
        Return CBool(BaseDados.Valor("SELECT EmprestimoLivros FROM sase.Candidatura WHERE Pk_Candidatura = @p0", Candidatura))
    End Function

    <Fact>
    Public Sub GravarNumeraEMarcaACandidaturaERetirarDesmarcaQuandoNaoSobraNenhum()
        Dim Ids = Exemplares()
        Dim L As New List(Of ManuaisAlunos) From {Emprestimo(1, Ids(0)), Emprestimo(1, Ids(2))}
        ' A candidatura with no loans has a top record number of 0.
        Assert.Equal(0, S.DevMaxNRegistoManualAluno(1))
        S.SaveManuaisAlunos(L, "10.0.0.1 » ana")
        L(1).Turma = "5.º B"
        L(1).Bolsa = True
        ' The second save updates the rows already created: the count stays 2 and only Turma and
        ' Bolsa change.
        S.SaveManuaisAlunos(L, "10.0.0.1 » ana")

        ' New loans are numbered in list order, following the candidatura's highest existing
        ' number.
        Assert.Equal({1, 2}, L.Select(Function(x) x.NRegisto))
        Assert.Equal(2L, BaseDados.Valor("SELECT count(*) FROM sase.ManualEscolarAluno"))
        Assert.Equal("5.º B", BaseDados.Valor("SELECT Turma FROM sase.ManualEscolarAluno WHERE Pk_ManualEscolarAluno = @p0", L(1).IdManualAluno))
        Assert.Equal({False, True}, L.Select(Function(x) CBool(BaseDados.Valor("SELECT Bolsa FROM sase.ManualEscolarAluno WHERE Pk_ManualEscolarAluno = @p0", x.IdManualAluno))))

        Assert.True(Emprestou(1))
        Assert.Equal(2, S.DevMaxNRegistoManualAluno(1))
        Assert.True(S.AlunoTemManual(1, Ids(0)))
        Assert.False(S.AlunoTemManual(2, Ids(0)))

        ' With True, the candidatura's EmprestimoLivros mark is cleared only when its last loan is
        ' removed. Removing the first of two keeps the mark.
        S.RetiraLigacaoAlunoManual(L(0).IdManualAluno, True, 1)
        Assert.True(Emprestou(1))
        S.RetiraLigacaoAlunoManual(L(1).IdManualAluno, True, 1)
        Assert.False(Emprestou(1))
        Assert.False(S.AlunoTemManual(1, Ids(2)))
    End Sub

    <Fact>
    Public Sub RegrasDeGravarERetirarEmprestimos()
        Dim Ids = Exemplares()
        ' Uma lista vazia falha; um número já dado fica e não conta para os novos.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() S.SaveManuaisAlunos(New List(Of ManuaisAlunos), "u"))
        Dim L As New List(Of ManuaisAlunos) From {Emprestimo(2, Ids(0)), Emprestimo(2, Ids(2))}
        ' A preset number is kept as it is. The other loan still gets 1, because only numbers
        ' already saved count, but afterwards the top number is 5.
        L(0).NRegisto = 5
        S.SaveManuaisAlunos(L, "u")
        Assert.Equal({5, 1}, L.Select(Function(x) x.NRegisto))
        Assert.Equal(5, S.DevMaxNRegistoManualAluno(2))
        ' Sem a marca, retirar o último empréstimo deixa EmprestimoLivros.
        S.RetiraLigacaoAlunoManual(L(0).IdManualAluno, False, 2)
        S.RetiraLigacaoAlunoManual(L(1).IdManualAluno, False, 2)
        Assert.True(Emprestou(2))
        ' Uma candidatura que não existe grava o empréstimo e não marca nada.
        S.SaveManuaisAlunos(New List(Of ManuaisAlunos) From {Emprestimo(99, Ids(0))}, "u")
        Assert.True(S.AlunoTemManual(99, Ids(0)))
    End Sub

    <Fact>
    Public Sub AsConsultasDeEmprestimosLeemOsEmprestimosComOManualEOAluno()
        Dim Ids = Cenario()
        Dim Todos = S.GetManuaisAlunos()
        Assert.Equal(3, Todos.Count)
        ' The loan with a return date is the returned one of candidatura 1; its joined manual,
        ' pupil, class and year come back with it.
        Dim Devolvido = Todos.Single(Function(x) x.Devolucao = New Date(2025, 6, 20))
        Assert.Equal({"Matemática 5", "1", "1", "6", "5"}, {Devolvido.Manual.Titulo, CStr(Devolvido.FK_Aluno), CStr(Devolvido.FK_Turma), CStr(Devolvido.FK_Ano), CStr(Devolvido.Valor)})
        Assert.Equal(3, S.GetManuaisAlunos(2024).Count)
        ' Filtering by school year 2023 finds none, since every loan is counted under 2024.
        Assert.Empty(S.GetManuaisAlunos(2023))
        Assert.Equal(1, S.GetManuaisAlunosIdManual(Ids(0)).Single.IdCandidatura)
        Assert.Equal({"978-A", "978-B"}, S.GetManuaisAlunoPelaCandidatura(1).Select(Function(x) x.Manual.ISBN).OrderBy(Function(x) x))
        Assert.Equal(Ids(1), S.GetManuaisAlunoPeloAluno(2).Single.FK_ManualEscolarAnoLetivo)
        Assert.Equal(3, S.GetManuaisTotaisEmAnoLectivo(2024, 0).Count)
        Assert.Equal(Ids(1), S.GetManuaisTotaisEmAnoLectivo(2024, 8).Single.FK_ManualEscolarAnoLetivo)
        Assert.Equal({1, 2}, S.GetCandidaturasAseComManuais(2024).OrderBy(Function(x) x))
        Assert.Equal({1}, S.GetListaIdsCandidaturasRequisitantesManual(Ids(0), 2024))
        Assert.Empty(S.GetListaIdsCandidaturasRequisitantesManual(Ids(0), 2023))
        Assert.Equal("Bruno Silva", S.GetNomeAlunoCandidatura(2))
        ' Só este exemplar, ou também o exemplar igual de 2023.
        Assert.Equal({"Ana Martins"}, S.GetAlunosComEsteManual(Ids(0)).Values)
        Assert.Equal({"Ana Martins", "Bruno Silva"}, S.DevAlunosComEsteManual(Ids(0)).Values.OrderBy(Function(x) x))
        Assert.Equal(1002, S.DevDadosAlunosComEsteManual(Ids(0))(2).NumeroProcessoInt)
        Assert.Equal({Ids(0), Ids(1)}, S.DevListaManuaisAlunoIguais(Ids(0)).Select(Function(x) x.FK_ManualEscolarAnoLetivo).OrderBy(Function(x) x))
        ' The name dictionary includes candidatura 3, which has no loan.
        Assert.Equal("Carla Sousa", S.GetDicNomeAlunosPorCandidaturas(New List(Of Integer) From {1, 3})(3))
        Assert.Equal(1001, S.GetDicDadosAlunosPorCandidaturas(New List(Of Integer) From {1})(1).NumeroProcessoInt)
        ' MovimentosManuais fills its private ManuaisAl list with every loan when it is
        ' constructed; the test reads that list by reflection.
        Dim Movimentos = GetType(MovimentosManuais).GetField("ManuaisAl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.Equal(3, DirectCast(Movimentos.GetValue(New MovimentosManuais()), List(Of ManuaisAlunos)).Count)
    End Sub

    <Fact>
    Public Sub UmEmprestimoSemExemplarEAsListasVaziasNaoFalham()
        Dim Ids = Cenario()
        ' Deleting copy B leaves candidatura 1 with a loan whose copy is gone.
        BaseDados.Executa("DELETE FROM ident.ManualEscolarAnoLetivo WHERE Pk_ManualEscolarAnoLetivo = @p0", Ids(2))
        ' Os leitores dão um manual vazio (id 0); os totais do ano deixam-no de fora.
        Dim Orfao = S.GetManuaisAlunoPelaCandidatura(1).Single(Function(x) x.Manual.Titulo = "")
        ' The readers return such a loan with an empty manual of id 0, while the year totals drop
        ' it: 3 loans become 2.
        Assert.Equal(0, Orfao.FK_ManualEscolarAnoLetivo)
        Assert.Equal(2, S.GetManuaisTotaisEmAnoLectivo(2024, 0).Count)
        ' Empty or unknown inputs give empty results instead of throwing.
        Assert.Empty(S.GetDicNomeAlunosPorCandidaturas(New List(Of Integer)))
        Assert.Empty(S.GetDicDadosAlunosPorCandidaturas(New List(Of Integer)))
        Assert.Empty(S.DevAlunosComEsteManual(999))
        Assert.Empty(S.GetAlunosComEsteManual(999))
        Assert.Empty(S.GetManuaisAlunoPeloAluno(99))
    End Sub

    <Fact>
    Public Sub AEscolaDaTurmaVemDaFonteProfissionalOuDoEnsinoBasico()
        ' Class 901 gets school 7 in ensinobasico.Turma and school 8 in cydania.Turma. The upserts
        ' make the test repeatable. True reads the cydania table, and an unknown class gives 0.
        BaseDados.Executa("INSERT INTO ensinobasico.Turma (Pk_Turma, Fk_Escola) VALUES (901, 7) ON CONFLICT (Pk_Turma) DO UPDATE SET Fk_Escola = 7; INSERT INTO cydania.Turma (Pk_Turma, Fk_EscolaAgrupamento) VALUES (901, 8) ON CONFLICT (Pk_Turma) DO UPDATE SET Fk_EscolaAgrupamento = 8")
        Assert.Equal(7, S.DevIdEscolaPelaTurma(901, False))
        Assert.Equal(8, S.DevIdEscolaPelaTurma(901, True))
        Assert.Equal(0, S.DevIdEscolaPelaTurma(9999, False))
        Assert.Equal(0, S.DevIdEscolaPelaTurma(9999, True))
    End Sub

    <Fact>
    Public Sub ADistribuicaoPorEscalaoGravaELeOsManuaisDoAno()
        BaseDados.Limpa()
        Dim A = BaseDados.NovoManual("Matemática 5", "978-A", "Matemática", 1, 6)
        Dim B = BaseDados.NovoManual("Português 7", "978-B", "Português", 2, 8)
        ' With no "Novo" state the lookup gives 0. The expected 2 relies on the key the table
        ' gives "Novo", the second row inserted.
        Assert.Equal(0, S.TentaEncontrarEstadoNovo())
        BaseDados.Executa("INSERT INTO sase.EstadoManual (Descricao, Activo) VALUES ('Usado', true), ('Novo', true)")
        Assert.Equal(2, S.TentaEncontrarEstadoNovo())

        ' Rows with id 0 are inserted. The four flags read back in the order EscalaoA, EscalaoB,
        ' EscalaoPOPHA, EscalaoPOPHB.
        S.GravaRegistosDistribuicaoManuaisPorEscalao(New List(Of DistribuicaoManualEscaloes) From {
            New DistribuicaoManualEscaloes(0, Nothing, A.IDManual, True, False, True, False),
            New DistribuicaoManualEscaloes(0, Nothing, B.IDManual, False, True, False, True)}, 2024)
        Dim Lidos = S.GetDistribuicaoManuaisEscolaresPorAnoLectivo(2024).OrderBy(Function(x) x.IdManual).ToList
        Assert.Equal({"Matemática 5", "Português 7"}, Lidos.Select(Function(x) x.Manual.Titulo))
        Assert.Equal({True, False, True, False}, {Lidos(0).EscalaoA, Lidos(0).EscalaoB, Lidos(0).EscalaoPOPHA, Lidos(0).EscalaoPOPHB})
        Assert.Equal({False, True, False, True}, {Lidos(1).EscalaoA, Lidos(1).EscalaoB, Lidos(1).EscalaoPOPHA, Lidos(1).EscalaoPOPHB})
        Assert.Empty(S.GetDistribuicaoManuaisEscolaresPorAnoLectivo(2023))
        ' Gravar de novo uma linha lida altera-a.
        Lidos(0).EscalaoB = True
        ' Saving rows that were read back updates them: the count stays 2 and A's EscalaoB becomes
        ' true.
        S.GravaRegistosDistribuicaoManuaisPorEscalao(Lidos, 2024)
        Assert.Equal(2L, BaseDados.Valor("SELECT count(*) FROM sase.DistribuicaoManuaisPorEscaloes"))
        Assert.True(S.GetDistribuicaoManuaisEscolaresPorAnoLectivo(2024).Single(Function(x) x.IdManual = A.IDManual).EscalaoB)

        Dim Candidaturas = S.DaCandidaturasParaDistribuicaoManuais(2024, 6)
        ' For 2024 and year 6, only candidatura 1 is returned; 2022 returns no rows.
        Assert.Equal({1}, Candidaturas.Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))))
        Assert.Equal(0, S.DaCandidaturasParaDistribuicaoManuais(2022, 6).Rows.Count)
    End Sub

    <Fact>
    Public Sub CorrigirPrecosPoeOPrecoDoExemplarSoNosEmprestimosAZeroDoAno()
        Dim Ids = Cenario()
        ' A second loan of B, for candidatura 4, also starts at value 0.
        S.SaveManuaisAlunos(New List(Of ManuaisAlunos) From {Emprestimo(4, Ids(2))}, "u")
        ' After the fix, 1/A keeps its non-zero 5, while 1/B and 2/A2 take their copies' prices of
        ' 9.9 and 12.5. Candidatura 4's loan, though also at 0, is left at 0, so the value alone
        ' does not decide which loans are changed.
        S.CorrigePrecoManuaisDistribuidos(2024)
        Dim Valores = S.GetManuaisAlunos().ToDictionary(Function(x) x.IdCandidatura & "/" & x.FK_ManualEscolarAnoLetivo, Function(x) x.Valor)
        Assert.Equal(5, Valores("1/" & Ids(0)))
        Assert.Equal(9.9, Valores("1/" & Ids(2)))
        Assert.Equal(12.5, Valores("2/" & Ids(1)))
        Assert.Equal(0, Valores("4/" & Ids(2)))
    End Sub

End Class
