Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit

''' <summary>
''' Editar o exemplar de uma escola (JEditarManual, pelo botão de edição ou duplo clique numa linha do grupo aberto).
''' </summary>
Public Class EditarManualTests

    Private Function GrupoAberto(Tab As TabManuaisEscolares) As GrupoManuaisControl
        ' The open group is the one whose panel is visible. SingleOrDefault gives Nothing when no
        ' group is open and throws if two are open.
        Return Tab.LV_ManuaisEsc.Items.OfType(Of ListViewPanelItem).Select(Function(x) CType(x.Panel, GrupoManuaisControl)).SingleOrDefault(Function(g) g.Visible)
    End Function

    ''' <summary>A linha do exemplar da escola dada no grupo aberto da lista (Nothing sem grupo aberto).</summary>
    Private Function Exemplar(Tab As TabManuaisEscolares, Escola As Integer) As ListViewItem
        ' Rows of the group carry a Models.Manual in Tag and are matched by IDEscola. The "?."
        ' returns Nothing when no group is open, and Edita uses that to decide whether to open
        ' one.
        Return GrupoAberto(Tab)?.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Single(Function(x) CType(x.Tag, Models.Manual).IDEscola = Escola)
    End Function

    Private Function Celula(Linha As ListViewItem, Coluna As Integer) As System.Windows.Forms.Control
        ' The sub item hosts a real control. Column 6 holds the edit button and column 0 the
        ' active CheckBox.
        Return CType(Linha.SubItems(Coluna), ListViewItem.ListViewSubControlItem).Control
    End Function

    ''' <summary>Abre o grupo do primeiro manual da lista e carrega no botão de edição do exemplar da escola.</summary>
    Private Function Edita(Tab As TabManuaisEscolares, Escola As Integer) As JEditarManual
        ' The first group is opened only when no group is already open.
        If Exemplar(Tab, Escola) Is Nothing Then
            Tab.LV_ManuaisEsc.Items(0).Selected = True
            Ecra.Clica(Tab.LV_ManuaisEsc)
        End If
        Ecra.Clica(Celula(Exemplar(Tab, Escola), 6))
        Return Ecra.Aberta(Of JEditarManual)()
    End Function

    Private Function Copia(Escola As Integer) As Object
        ' Reads year, price and active flag of the one copy for the school. @p0 is bound to the
        ' school id.
        Return BaseDados.Valor("SELECT Fk_AnoEscolar||'|'||Preco||'|'||Ativo FROM ident.ManualEscolarAnoLetivo WHERE Fk_EscolaAgrupamento = @p0", Escola)
    End Function

    <Fact>
    Public Sub OEditarDeUmExemplarGravaPrecoEAtivoComLogERecarregaOGrupo()
        BaseDados.Limpa()
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9, 10)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 2, 9, 11)
        ' Kept to show that editing copies leaves the catalogue row's ModifiedOn untouched.
        Dim Catalogo = BaseDados.Valor("SELECT ModifiedOn FROM ident.ManualEscolar")
        Dim Tab = Ecra.Manuais(Ecra.Abre())

        Dim J = Edita(Tab, 1)
        Assert.Equal({"Português 8", "978-2", "10"}, {J.txtTitulo.Text, J.txtISBN.Text, J.txtPreco.Text})
        J.txtPreco.Text = "abc"
        Ecra.Clica(J.btGravar)
        Assert.Equal("Não introduziu um valor válido", Ecra.Mensagem())
        ' The comma price is stored as 9.5, while the list shows it back as "9,5".
        J.txtPreco.Text = "9,5"
        Ecra.Clica(J.btGravar)
        Assert.Null(Ecra.Aberta(Of JEditarManual)())

        ' O outro exemplar, por duplo clique na sua linha do grupo reaberto.
        GrupoAberto(Tab).LV_ManuaisEsc.SelectedItem = Exemplar(Tab, 2)
        ' The group reopened after the first save still allows a double click on the second copy.
        Ecra.ClicaDuasVezes(GrupoAberto(Tab).LV_ManuaisEsc)
        J = Ecra.Aberta(Of JEditarManual)()
        J.chkAtivo.Checked = False
        Ecra.Clica(J.btGravar)

        ' The first copy changed only its price and the second only its active flag; both stay in
        ' year 9.
        Assert.Equal({"9|9.5|true", "9|11|false"}, {Copia(1), Copia(2)})
        Assert.Equal(Catalogo, BaseDados.Valor("SELECT ModifiedOn FROM ident.ManualEscolar"))
        ' Each copy edit writes one sase.Log entry with the user's name in the description.
        Assert.Equal(2L, BaseDados.Valor("SELECT count(*) FROM sase.Log WHERE DescricaoLog = 'EDITAR MANUAL ESCOLAR POR UTILIZADOR GALMELIO' AND Alteracoes = 'Manual escolar modificado'"))
        Assert.Equal("9,5", Exemplar(Tab, 1).SubItems(4).Text)
        Assert.False(CType(Celula(Exemplar(Tab, 2), 0), CheckBox).Checked)
    End Sub

    <Fact>
    Public Sub ManuaisAtivosEscondeOGrupoQuandoOUltimoExemplarAtivoFicaInativo()
        BaseDados.Limpa()
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 2, 9)
        ' School 2's copy starts inactive, so school 1 holds the only active copy.
        BaseDados.Executa("UPDATE ident.ManualEscolarAnoLetivo SET Ativo = false WHERE Fk_EscolaAgrupamento = 2")
        Dim Tab = Ecra.Manuais(Ecra.Abre())

        Dim J = Edita(Tab, 1)
        J.chkAtivo.Checked = False
        Ecra.Clica(J.btGravar)

        ' Once no copy is active, the list, which shows only active manuals, is empty. Clicking
        ' chkAtivos brings the manual back.
        Assert.Equal(0, Tab.LV_ManuaisEsc.Items.Count)
        Ecra.Clica(Tab.chkAtivos)
        Assert.Equal("Português 8", Tab.LV_ManuaisEsc.Items.Cast(Of ListViewItem).Single.SubItems(0).Text)
    End Sub

    <Fact>
    Public Sub MudarOAnoEscolarMudaOProprioExemplarSemCriarOutro()
        BaseDados.Limpa()
        BaseDados.NovoManual("Ciências 7", "978-3", "Ciências", 1, 8, 9)
        Dim Tab = Ecra.Manuais(Ecra.Abre())

        Dim J = Edita(Tab, 1)
        ' The year moves from 8 to 9.
        J.cmbAno.SelectedValue = 9
        Ecra.Clica(J.btGravar)

        Assert.Equal("9|9|true", Copia(1))
        ' The copy is updated in place: there is still one row and no new copy.
        Assert.Equal(1L, BaseDados.Valor("SELECT count(*) FROM ident.ManualEscolarAnoLetivo"))
    End Sub

End Class
