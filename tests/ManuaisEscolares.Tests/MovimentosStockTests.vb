Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit

''' <summary>
''' O separador Movimentos: os grupos com o seu stock, os movimentos do grupo e de cada exemplar, o detalhe de uma data.
''' </summary>
Public Class MovimentosStockTests

    <Fact>
    Public Sub OSeparadorMovimentosMostraOsMovimentosDoGrupoEDoExemplar()
        BaseDados.Limpa()
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 2, 7)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 8)
        ' O exemplar 1: entrada de 10, dois empréstimos (um devolvido) e saída de 2.
        BaseDados.Executa("INSERT INTO sase.RegistoManualEntradaSaida (Fk_ManualEscolarAnoLetivo, DataMovimento, TipoMovimento, Quantidade) VALUES (1, '2024-09-01', 'Entrada', 10), (1, '2024-11-15', 'Saida', 2);
            INSERT INTO sase.ManualEscolarAluno (Fk_ManualEscolarAnoLetivo, Fk_Candidatura, Data, Devolucao, NRegisto) VALUES (1, 1, '2024-09-10', '2025-06-20', 1), (1, 2, '2024-09-12', NULL, 1)")

        Dim Janela = Ecra.Abre()
        Dim Mov = AbreMovimentos(Janela)
        Assert.Equal({"Matemática|978-1|Matemática 7|7", "Português|978-2|Português 8|0"}, Linhas(Mov.LV_Manuais, 0, 1, 3, 4))
        ' O stock do exemplar no separador Manuais (GetQtStockManuais) é o mesmo.
        Assert.Equal("7", Ecra.Manuais(Janela).LV_ManuaisEsc.Items(0).SubItems(4).Text)

        ' O grupo: os seus exemplares e os movimentos, com o stock acumulado e os totais.
        ClicaLinha(Mov.LV_Manuais, 0)
        Dim G = Mov.LV_Manuais.Items(0).TryCastObjectPanelTo(Of GrupoManuaisControlMovimentos)()
        Assert.True(G.Visible)
        Assert.Equal({"Escola Básica da Vila|7", "Escola Básica e Secundária do Monte|0"}, Linhas(G.LV_ManuaisEsc, 3, 5).OrderBy(Function(x) x))
        Dim Movimentos = {"01/09/2024|10|0|10", "10/09/2024|0|1|9", "12/09/2024|0|1|8", "15/11/2024|0|2|6", "20/06/2025|1|0|7"}
        Assert.Equal(Movimentos, Linhas(Mov.LV_Stock, 0, 1, 2, 3))
        Assert.Equal({"11", "4", "7"}, {Mov.txtTotalEntrada.Text, Mov.txtTotalSaida.Text, Mov.txtTotalStock.Text})

        ' O detalhe de uma data: o aluno de um empréstimo, a descrição de um registo.
        ClicaLinha(Mov.LV_Stock, 1)
        Assert.Equal({"Ana Martins|0|1"}, Detalhe(Mov, 1))
        ClicaLinha(Mov.LV_Stock, 0)
        Assert.Equal({"Entrada Manual|10|0"}, Detalhe(Mov, 0))
        ClicaLinha(Mov.LV_Stock, 3)
        Assert.Equal({"Saída Manual|0|2"}, Detalhe(Mov, 3))

        ' Um exemplar: só os seus movimentos.
        ClicaLinha(G.LV_ManuaisEsc, Linha(G, 2))
        Assert.Empty(Linhas(Mov.LV_Stock, 0))
        ClicaLinha(G.LV_ManuaisEsc, Linha(G, 1))
        Assert.Equal(Movimentos, Linhas(Mov.LV_Stock, 0, 1, 2, 3))

        ' Filtros: o nome com Enter, a disciplina; "A" repõe.
        Ecra.EscreveEnter(Mov.txtManual, "portu")
        Assert.Equal({"Português 8"}, Linhas(Mov.LV_Manuais, 3))
        Ecra.Clica(Mov.btReload)
        Assert.Equal({"Matemática 7", "Português 8"}, Linhas(Mov.LV_Manuais, 3))
        Mov.CmbDisciplina.Focus()
        Mov.CmbDisciplina.SelectedIndex = 1
        Ecra.Processa()
        Assert.Equal({"Matemática 7"}, Linhas(Mov.LV_Manuais, 3))
        Janela.Dispose()
    End Sub

    <Fact>
    Public Sub OsExemplaresIguaisContamUmaVezNoGrupo()
        BaseDados.Limpa()
        ' O exemplar de 2023 é igual ao de 2024 (escola, ano, preço): partilham os movimentos.
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7, AnoLetivo:=2023)
        ' Um empréstimo devolvido no mesmo dia sai e entra nessa data.
        BaseDados.Executa("INSERT INTO sase.RegistoManualEntradaSaida (Fk_ManualEscolarAnoLetivo, DataMovimento, TipoMovimento, Quantidade) VALUES (1, '2024-09-01', 'Entrada', 10);
            INSERT INTO sase.ManualEscolarAluno (Fk_ManualEscolarAnoLetivo, Fk_Candidatura, Data, Devolucao, NRegisto) VALUES (2, 1, '2024-09-10', '2024-09-10', 1)")

        Dim Mov = AbreMovimentos(Ecra.Abre())
        Assert.Equal({"Matemática 7|10"}, Linhas(Mov.LV_Manuais, 3, 4))
        ClicaLinha(Mov.LV_Manuais, 0)
        Dim G = Mov.LV_Manuais.Items(0).TryCastObjectPanelTo(Of GrupoManuaisControlMovimentos)()
        Assert.Equal({"2023/24|10", "2024/25|10"}, Linhas(G.LV_ManuaisEsc, 1, 5).OrderBy(Function(x) x))
        Assert.Equal({"01/09/2024|10|0|10", "10/09/2024|1|1|10"}, Linhas(Mov.LV_Stock, 0, 1, 2, 3))
        Assert.Equal({"11", "1", "10"}, {Mov.txtTotalEntrada.Text, Mov.txtTotalSaida.Text, Mov.txtTotalStock.Text})
        Ecra.FechaTudo()
    End Sub

    <Fact>
    Public Sub OStockDeCadaExemplarEASomaDosSeusMovimentos()
        BaseDados.Limpa()
        ' 1 e 2 são iguais (2024 e 2023); 3 é de outra escola, 4 tem outro preço, 5 é outro manual.
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7, AnoLetivo:=2023)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 2, 7)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7, Preco:=12, AnoLetivo:=2022)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 8)
        ' Empréstimos devolvidos depois, no mesmo dia, antes do empréstimo, e por devolver.
        BaseDados.Executa("INSERT INTO sase.RegistoManualEntradaSaida (Fk_ManualEscolarAnoLetivo, DataMovimento, TipoMovimento, Quantidade) VALUES (1, '2024-09-01', 'Entrada', 10), (2, '2023-09-01', 'Entrada', 5), (2, '2024-01-15', 'Saída', 1), (1, '2024-11-15', 'Saida', 2), (3, '2024-09-02', 'Entrada', 4), (4, '2022-09-01', 'Entrada', 3), (4, '2023-06-30', 'Saida', 3);
            INSERT INTO sase.ManualEscolarAluno (Fk_ManualEscolarAnoLetivo, Fk_Candidatura, Data, Devolucao, NRegisto) VALUES (1, 1, '2024-09-10', '2025-06-20', 1), (1, 2, '2024-09-12', NULL, 1), (2, 3, '2023-09-10', '2024-06-20', 1), (2, 4, '2023-09-11', '2023-09-11', 1), (2, 1, '2024-01-20', '2023-09-10', 1), (3, 2, '2024-09-15', NULL, 1), (5, 3, '2024-09-20', '2024-12-01', 1)")

        Dim S As New Services.ManuaisGeral()
        Dim Esperado As New Dictionary(Of Integer, Integer)
        For Each Man In S.GetManuaisEscolares(New List(Of Integer))
            Dim Movs = S.GetManuaisStock(Man).SelectMany(Function(x) x.Value)
            Esperado(Man.ID_ManualEscolarAnoLetivo) = CInt(Movs.Sum(Function(x) x.QtEntrada) - Movs.Sum(Function(x) x.QtSaida))
        Next
        Dim Stock = S.GetQtStockManuais()
        Assert.Equal(Esperado, Stock)
        Assert.Equal({11, 11, 3, 0, 0}, Enumerable.Range(1, 5).Select(Function(i) Stock(i)))
    End Sub

    Private Shared Function Linha(G As GrupoManuaisControlMovimentos, IdExemplar As Integer) As Integer
        Return G.LV_ManuaisEsc.Items.Cast(Of ListViewItem).ToList.FindIndex(Function(i) CType(i.Tag, Models.Manual).ID_ManualEscolarAnoLetivo = IdExemplar)
    End Function

    Private Shared Function Detalhe(Mov As MovimentosStockManuais, Indice As Integer) As String()
        Dim Info = Mov.LV_Stock.Items(Indice).TryCastObjectPanelTo(Of ManualStockInfoControl)()
        Assert.True(Info.Visible)
        Return Linhas(Info.LV_Movimentos, 0, 1, 2)
    End Function

End Class
