Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit

''' <summary>
''' Os registos de entrada e saída de um exemplar (JLstRegistoManEntradaSaida), abertos de um grupo do separador Movimentos.
''' </summary>
Public Class RegistosEntradaSaidaTests

    <Fact>
    Public Sub OsRegistosGravamApagamEOStockSeRecalculaAoFechar()
        BaseDados.Limpa()
        ' O exemplar de 2023 é igual ao de 2024 e já tem uma entrada de 5: partilham o stock.
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7, AnoLetivo:=2023)
        BaseDados.Executa("INSERT INTO sase.RegistoManualEntradaSaida (Fk_ManualEscolarAnoLetivo, DataMovimento, TipoMovimento, Quantidade) VALUES (2, '2023-09-01', 'Entrada', 5)")

        Dim G = AbreGrupo()
        Dim F = AbreRegistos(G, 1)
        Assert.Equal("Matemática 7", F.txtManual.Text)
        Assert.Equal("Escola Básica da Vila", F.txtEscola.Text)
        Assert.Empty(F.LV_Movimentos.Items.Cast(Of ListViewItem))

        ' "+" dá uma linha com a data de hoje, Entrada e 0.
        Ecra.Clica(F.btNovo)
        Assert.Equal({Date.Today.ToString("dd-MM-yyyy") & "|Entrada|0"}, Linhas(F.LV_Movimentos, 0, 1, 2))
        Novo(F, "01-09-2024", "Entrada", "10")
        Assert.Equal("Gravação Completa", Ecra.Mensagem())
        Ecra.Clica(F.btNovo)
        Novo(F, "05-09-2024", "Saida", "3")
        Assert.Equal("Gravação Completa", Ecra.Mensagem())
        Assert.Equal({"05/09/2024|Saída|3", "01/09/2024|Entrada|10"}, Linhas(F.LV_Movimentos, 0, 1, 2))

        ' "X" pergunta e apaga a saída.
        Ecra.Clica(CType(F.LV_Movimentos.Items(0).SubItems(3), ListViewItem.ListViewSubControlItem).Control)
        Assert.Equal("Deseja Remover?", Ecra.Mensagem())
        Ecra.Responde(True)
        Assert.Equal({"01/09/2024|Entrada|10"}, Linhas(F.LV_Movimentos, 0, 1, 2))
        Assert.Equal("Entrada:10", BaseDados.Valor("SELECT string_agg(TipoMovimento || ':' || Quantidade, ',') FROM sase.RegistoManualEntradaSaida WHERE Fk_ManualEscolarAnoLetivo = 1"))

        ' Ao fechar: o stock dos exemplares iguais e o do grupo, contado uma vez.
        F.Close()
        Ecra.Processa()
        Assert.Equal({"2023/24|15", "2024/25|15"}, Linhas(G.LV_ManuaisEsc, 1, 5).OrderBy(Function(x) x))
        Assert.Equal("15", G.Item.SubItems(4).Text)

        ' O duplo clique numa linha abre os registos desse exemplar.
        G.LV_ManuaisEsc.SelectedItem = G.LV_ManuaisEsc.Items.Cast(Of ListViewItem).First(Function(i) CType(i.Tag, Models.Manual).ID_ManualEscolarAnoLetivo = 2)
        Ecra.ClicaDuasVezes(G.LV_ManuaisEsc)
        Assert.Equal({"01/09/2023|Entrada|5"}, Linhas(Ecra.Aberta(Of JLstRegistoManEntradaSaida)().LV_Movimentos, 0, 1, 2))
        Ecra.FechaTudo()
    End Sub

    <Fact>
    Public Sub AsVerificacoesNaoGravamNemDizemQueGravou()
        BaseDados.Limpa()
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7)
        BaseDados.Executa("INSERT INTO sase.RegistoManualEntradaSaida (Fk_ManualEscolarAnoLetivo, DataMovimento, TipoMovimento, Quantidade) VALUES (1, '2024-09-01', 'Entrada', 10)")
        Dim F = AbreRegistos(AbreGrupo(), 1)

        Ecra.Clica(F.btNovo)
        Novo(F, "02-09-2024", "Entrada", "0")
        Assert.Equal("Entrada: Quantidade Deve Ser Superior a Zero" & vbCrLf, Ecra.Mensagem())
        Novo(F, "01-09-2024", "Entrada", "4")
        Assert.Equal("Entrada: Não pode registar porque já existe um registo de entrada nesta data, 01/09/2024" & vbCrLf, Ecra.Mensagem())
        ' Uma data impossível: só "Data inválida", e a linha fica por gravar.
        Novo(F, "31-02-2024", "Entrada", "4")
        Assert.Equal("Data inválida", Ecra.Mensagem())
        Assert.Null(Ecra.Mensagem())
        Assert.Equal({"01/09/2024|Entrada|10", "31-02-2024|Entrada|4"}, Linhas(F.LV_Movimentos, 0, 1, 2))
        Assert.True(F.btGravar.Enabled)
        Assert.Equal(1L, BaseDados.Valor("SELECT count(*) FROM sase.RegistoManualEntradaSaida"))
        Ecra.FechaTudo()
    End Sub

    <Fact>
    Public Sub ADataEscritaNaLinhaNovaGravaSeTambemDepoisDaPrimeira()
        BaseDados.Limpa()
        BaseDados.NovoManual("Português 8", "978-8", "Português", 1, 8)
        Dim F = AbreRegistos(AbreGrupo(), 1)
        ' Cliques (botão esquerdo premido e largado à esquerda, a meia altura) e teclas pela fila de mensagens, como o rato e o teclado.
        Dim Clique = Sub(c As System.Windows.Forms.Control)
                         Envia(c, &H201, 1, c.Height \ 2 << 16 Or 2)
                         Envia(c, &H202, 0, c.Height \ 2 << 16 Or 2)
                     End Sub
        For Each Linha In {({"20092024", "5"}), ({"25092024", "3"})}
            Clique(F.btNovo)
            Dim Nova = F.LV_Movimentos.Items.Cast(Of ListViewItem).Single(Function(i) i.Tag IsNot Nothing)
            Dim Caixas = {0, 2}.Select(Function(i) CType(Nova.SubItems(i), ListViewItem.ListViewSubControlItem).Control).ToArray
            For c = 0 To 1
                Clique(Caixas(c))
                Dim Foco = Caixas.FirstOrDefault(Function(x) x.Focused)
                For Each Letra In If(Foco Is Nothing, "", Linha(c))
                    Envia(Foco, &H102, AscW(Letra))
                Next
            Next
            Clique(F.btGravar)
            Clique(Ecra.Aberta(Of MyOwnMessageBox)().BtFechar)
        Next
        Assert.Equal("2024-09-20:50,2024-09-25:30", BaseDados.Valor("SELECT string_agg(to_char(DataMovimento, 'YYYY-MM-DD') || ':' || Quantidade, ',' ORDER BY DataMovimento) FROM sase.RegistoManualEntradaSaida"))
        Ecra.FechaTudo()
    End Sub

    ''' <summary>Entrega uma mensagem do Windows (do rato ou do teclado) ao controlo.</summary>
    Private Shared Sub Envia(Controlo As System.Windows.Forms.Control, Msg As Integer, WParam As Integer, Optional LParam As Integer = 0)
        GetType(System.Windows.Forms.Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Controlo, {System.Windows.Forms.Message.Create(Controlo.Handle, Msg, New IntPtr(WParam), New IntPtr(LParam))})
        Ecra.Processa()
    End Sub

    ''' <summary>Abre o separador Movimentos e o primeiro grupo.</summary>
    Private Shared Function AbreGrupo() As GrupoManuaisControlMovimentos
        Dim Mov = AbreMovimentos(Ecra.Abre())
        ClicaLinha(Mov.LV_Manuais, 0)
        Return Mov.LV_Manuais.Items(0).TryCastObjectPanelTo(Of GrupoManuaisControlMovimentos)()
    End Function

    ''' <summary>O botão "Registos de Entrada e Saida" da linha do exemplar.</summary>
    Private Shared Function AbreRegistos(G As GrupoManuaisControlMovimentos, IdExemplar As Integer) As JLstRegistoManEntradaSaida
        Dim Linha = G.LV_ManuaisEsc.Items.Cast(Of ListViewItem).First(Function(i) CType(i.Tag, Models.Manual).ID_ManualEscolarAnoLetivo = IdExemplar)
        Ecra.Clica(CType(Linha.SubItems(6), ListViewItem.ListViewSubControlItem).Control)
        Return Ecra.Aberta(Of JLstRegistoManEntradaSaida)()
    End Function

    ''' <summary>Preenche a linha nova (a que tem Tag) e carrega em "G".</summary>
    Private Shared Sub Novo(F As JLstRegistoManEntradaSaida, Data As String, Tipo As String, Quantidade As String)
        Dim Linha = F.LV_Movimentos.Items.Cast(Of ListViewItem).Single(Function(i) i.Tag IsNot Nothing)
        Dim Controlo = Function(c As Integer) CType(Linha.SubItems(c), ListViewItem.ListViewSubControlItem).Control
        Controlo(0).Text = Data
        CType(Controlo(1), ComboBox).SelectedValue = Tipo
        Controlo(2).Text = Quantidade
        Ecra.Clica(F.btGravar)
    End Sub

End Class
