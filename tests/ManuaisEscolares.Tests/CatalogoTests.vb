Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports ManuaisEscolares.Services
Imports Xunit

''' <summary>
''' O separador Manuais: a lista de grupos (ISBN + ano de referência), os filtros e os grupos abertos.
''' </summary>
Public Class CatalogoTests

    <Fact>
    Public Sub OSeparadorManuaisListaFiltraEAbreOsGrupos()
        BaseDados.Limpa()
        ' Os exemplares têm os ids 1, 2, ... pela ordem em que se gravam.
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 8, 12.5)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 2, 8, 13)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 3, 8, 14, AnoLetivo:=2023)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 2, 9)
        BaseDados.NovoManual("História 9", "978-3", "História", 2, 10)
        ' Exemplar 3 becomes a professional year 9 exemplar, and exemplars 5 and 6 become
        ' inactive. Exemplar 1 gets 10 in and 3 out, giving a stock of 7.
        BaseDados.Executa("UPDATE ident.ManualEscolarAnoLetivo SET Fk_AnoEscolar = 9, Profissional = 1 WHERE Pk_ManualEscolarAnoLetivo = 3; UPDATE ident.ManualEscolarAnoLetivo SET Ativo = false WHERE Pk_ManualEscolarAnoLetivo IN (5, 6); INSERT INTO sase.RegistoManualEntradaSaida (Fk_ManualEscolarAnoLetivo, DataMovimento, TipoMovimento, Quantidade) VALUES (1, '2024-09-01', 'Entrada', 10), (1, '2024-09-02', 'Saida', 3)")

        Dim Tab = Ecra.Manuais(Ecra.Abre())
        Dim LV = Tab.LV_ManuaisEsc
        ' Each row is title, discipline, ISBN, year and stock. The Matemática group spans two
        ' years, so its first year is shown followed by "...", and its stock of 7 comes only from
        ' exemplar 1.
        Assert.Equal({"Matemática 7|Matemática|978-1|7.º ano...|7", "Português 8|Português|978-2|8.º ano|0"}, Linhas(LV))
        ' Rows alternate between white and light grey backgrounds.
        Assert.Equal({Color.White, Color.FromArgb(240, 240, 240)}, LV.Items.Cast(Of ListViewItem).Select(Function(x) x.BackColor))
        Assert.Contains("Anos: ", LV.Items(0).ToolTipText)
        ' The tooltip lists the group's years, including the professional marker that exemplar 3
        ' received.
        Assert.Contains("8.º ano-PROF", LV.Items(0).ToolTipText)

        ' Um clique abre o grupo por baixo da linha, outro grupo fecha-o, um segundo clique fecha.
        ClicaLinha(LV, 0)
        Dim G = Grupo(LV, 0)
        Assert.True(G.Visible)
        ' Cells are active, school year, year, school, price and stock. The price prints as 12,5
        ' because Limpa sets the pt-PT culture, and the rows are sorted because their order is not
        ' checked.
        Assert.Equal({"True|2023/24|8.º ano-PROF|Escola Secundária do Porto Novo|14|0",
                      "True|2024/25|7.º ano|Escola Básica da Vila|12,5|7",
                      "True|2024/25|7.º ano|Escola Básica e Secundária do Monte|13|0"}, Linhas(G.LV_ManuaisEsc, 6).OrderBy(Function(x) x))
        ClicaLinha(LV, 1)
        ' Opening another group hides the one that was open.
        Assert.False(G.Visible)
        Assert.True(Grupo(LV, 1).Visible)
        ClicaLinha(LV, 1)
        Assert.False(Grupo(LV, 1).Visible)

        ' Filtros: partes do título e da disciplina, sem distinguir maiúsculas.
        Ecra.EscreveEnter(Tab.txtProcTitulo, "mat")
        Assert.Equal({"Matemática 7"}, Titulos(LV))
        Ecra.EscreveEnter(Tab.txtProcTitulo, "Nenhum")
        Assert.Empty(Titulos(LV))
        ' A filter with no match empties the list without raising a message.
        Assert.Null(Ecra.Mensagem())
        Ecra.EscreveEnter(Tab.txtProcTitulo, "")
        Ecra.EscreveEnter(Tab.txtProcDisciplina, "PORTU")
        Assert.Equal({"Português 8"}, Titulos(LV))

        ' Sem "Manuais Ativos": só os grupos com todos os exemplares inativos.
        Ecra.EscreveEnter(Tab.txtProcDisciplina, "")
        Ecra.Clica(Tab.chkAtivos)
        ' Only História has every exemplar inactive; Português still has exemplar 4 active, so it
        ' is left out.
        Assert.Equal({"História 9"}, Titulos(LV))

        ' "R" repõe os filtros e recarrega.
        Tab.txtProcTitulo.Text = "mat"
        ' Reload clears the typed title and ticks Ativos again, so both active groups come back.
        Ecra.Clica(Tab.btReload)
        Assert.True(Tab.chkAtivos.Checked)
        Assert.Equal({"Matemática 7", "Português 8"}, Titulos(LV))
        Ecra.FechaTudo()
    End Sub

    <Fact>
    Public Sub ParaAlunosSoOsManuaisDosAnosDoAnoLetivoEDasDisciplinasSemStock()
        BaseDados.Limpa()
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 8)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 2, 8, AnoLetivo:=2023)
        BaseDados.NovoManual("Matemática A 10", "978-4", "Matemática A", 3, 14)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9)
        BaseDados.NovoManual("Ciências 7", "978-5", "Ciências Naturais", 1, 8)

        ' In ALUNOS mode with years 8 and 9 and the discipline parts Mat and Port, Matemática A 10
        ' fails the year list and Ciências 7 fails the discipline list.
        Dim Tab = Ecra.Manuais(Ecra.Abre(TipoPrograma.ALUNOS, New List(Of Integer) From {8, 9}, New List(Of String) From {"Mat", "Port"}))
        Assert.Equal({"Matemática 7", "Português 8"}, Titulos(Tab.LV_ManuaisEsc))
        Assert.False(Tab.btEstados.Visible)
        Assert.False(Tab.btExportar.Visible)
        ' The state, export and stock controls are hidden in this mode.
        Assert.False(Tab.cStock.Visible)

        ClicaLinha(Tab.LV_ManuaisEsc, 0)
        Dim G = Grupo(Tab.LV_ManuaisEsc, 0)
        ' Only the current-year exemplar appears; the previous-year one from school 2 is left out
        ' of the group.
        Assert.Equal({"True|2024/25|7.º ano|Escola Básica da Vila"}, Linhas(G.LV_ManuaisEsc, 4))
        Assert.False(G.cUni.Visible)
        Ecra.FechaTudo()
    End Sub

    Private Shared Function Grupo(LV As ListView, Indice As Integer) As GrupoManuaisControl
        Return CType(CType(LV.Items(Indice), ListViewPanelItem).Panel, GrupoManuaisControl)
    End Function

    Private Shared Function Titulos(LV As ListView) As List(Of String)
        Return LV.Items.Cast(Of ListViewItem).Select(Function(x) x.SubItems(0).Text).ToList
    End Function

    ''' <summary>As primeiras N células de cada linha, separadas por "|" (uma caixa de verificação dá True/False).</summary>
    Private Shared Function Linhas(LV As ListView, Optional N As Integer = 5) As List(Of String)
        ' Builds "a|b|c" strings from the first N cells so that whole rows can be compared in one
        ' assertion.
        Return LV.Items.Cast(Of ListViewItem).Select(Function(x) String.Join("|", Enumerable.Range(0, N).Select(Function(i) Celula(x.SubItems(i))))).ToList
    End Function

    Private Shared Function Celula(C As ListViewItem.ListViewSubItem) As String
        Dim Controlo = TryCast(C, ListViewItem.ListViewSubControlItem)
        ' A checkbox cell yields True or False from its Checked state; every other cell gives its
        ' text.
        If Controlo IsNot Nothing AndAlso TypeOf Controlo.Control Is CheckBox Then Return CStr(CType(Controlo.Control, CheckBox).Checked)
        Return C.Text
    End Function

End Class
