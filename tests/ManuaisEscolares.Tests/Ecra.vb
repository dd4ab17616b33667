Imports System.Reflection
Imports System.Windows.Forms
Imports ManuaisEscolares

''' <summary>
''' Conduz o ecrã como o utilizador: abre a janela do arranque, clica, escreve, lê as mensagens.
''' </summary>
Public Module Ecra

    ''' <summary>
    ''' A janela do arranque, mostrada, com os dados do App.config (Programa trocado se indicado).
    ''' </summary>
    Public Function Abre(Optional Prog As ManuaisEscolares.Services.TipoPrograma = ManuaisEscolares.Services.TipoPrograma.SASE, Optional ListaIdsAnos As List(Of Integer) = Nothing, Optional ListaDisciplinas As List(Of String) = Nothing) As Form
        FechaTudo()
        Dim Dados = Program.DadosDaJanela()
        Dados.Prog = Prog
        If ListaIdsAnos IsNot Nothing Then Dados.ListaIdsAnos = ListaIdsAnos
        If ListaDisciplinas IsNot Nothing Then Dados.ListaDisciplinas = ListaDisciplinas
        Dim Janela = Program.CriaJanela(Dados)
        Janela.Show()
        Processa()
        Return Janela
    End Function

    ''' <summary>O separador Manuais da janela SASE.</summary>
    Public Function Manuais(Janela As Form) As TabManuaisEscolares
        Dim SubTab = Janela.Controls.OfType(Of SubTabManuais).FirstOrDefault
        If SubTab Is Nothing Then Return Janela.Controls.OfType(Of TabManuaisEscolares).Single
        Return SubTab.TabManuaisEscolares1
    End Function

    ''' <summary>Um clique no controlo, como o do rato.</summary>
    Public Sub Clica(Controlo As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Controlo, {EventArgs.Empty})
        Processa()
    End Sub

    ''' <summary>Um duplo clique no controlo.</summary>
    Public Sub ClicaDuasVezes(Controlo As Control)
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Controlo, {EventArgs.Empty})
        Processa()
    End Sub

    ''' <summary>Escreve o texto na caixa e carrega em Enter.</summary>
    Public Sub EscreveEnter(Caixa As Control, Texto As String)
        Caixa.Text = Texto
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Caixa, {New KeyEventArgs(Keys.Enter)})
        Processa()
    End Sub

    ''' <summary>A última janela aberta do tipo dado, ou Nothing.</summary>
    Public Function Aberta(Of T As Form)() As T
        Processa()
        Return Application.OpenForms.OfType(Of T).LastOrDefault
    End Function

    ''' <summary>O texto da última mensagem (MyMsg.W ou YN) aberta, e fecha-a.</summary>
    Public Function Mensagem() As String
        Dim W = Aberta(Of MyOwnMessageBox)()
        If W IsNot Nothing Then
            Dim Texto = W.LblMessageText.Text
            Clica(W.BtFechar)
            Return Texto
        End If
        Dim YN = Aberta(Of MyYesOrNoMessageBox)()
        Return If(YN Is Nothing, Nothing, YN.LblMessageText.Text)
    End Function

    ''' <summary>Responde à pergunta aberta (Sim ou Não).</summary>
    Public Sub Responde(Sim As Boolean)
        Dim YN = Aberta(Of MyYesOrNoMessageBox)()
        Clica(If(Sim, YN.BtSim, YN.BtNao))
    End Sub

    ''' <summary>Seleciona o separador Movimentos, como o utilizador.</summary>
    Public Function AbreMovimentos(Janela As Form) As MovimentosStockManuais
        Dim SubTab = Janela.Controls.OfType(Of SubTabManuais).Single
        SubTab.MenuManuaisStock.SelectedIndex = 1
        Processa()
        Return SubTab.MovimentosStockManuais1
    End Function

    ''' <summary>Um clique numa linha da lista.</summary>
    Public Sub ClicaLinha(LV As Gizmox.WebGUI.Forms.ListView, Indice As Integer)
        LV.SelectedItem = LV.Items(Indice)
        Clica(LV)
    End Sub

    ''' <summary>As colunas pedidas de cada linha, separadas por "|".</summary>
    Public Function Linhas(LV As Gizmox.WebGUI.Forms.ListView, ParamArray Colunas() As Integer) As String()
        Return LV.Items.Cast(Of Gizmox.WebGUI.Forms.ListViewItem).Select(Function(i) String.Join("|", Colunas.Select(Function(c) i.SubItems(c).Text))).ToArray
    End Function

    Public Sub Processa()
        For i = 1 To 3
            Application.DoEvents()
        Next
    End Sub

    Public Sub FechaTudo()
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            F.Close()
            F.Dispose()
        Next
        Processa()
    End Sub

End Module
