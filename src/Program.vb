Imports System.Windows.Forms
Imports ManuaisEscolares.Services

''' <summary>
''' Arranque do módulo: lê do App.config os dados da janela e mostra o módulo numa janela principal,
''' como o programa que o aloja: SubTabManuais para SASE, TabManuaisEscolares para ALUNOS.
''' </summary>
Public Module Program

    <STAThread()>
    Public Sub Main()
        ' A cultura do programa que aloja o módulo (datas dd-mm-aaaa, vírgula decimal).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-PT")
        Application.EnableVisualStyles()
        Application.Run(CriaJanela(DadosDaJanela()))
    End Sub

    ''' <summary>
    ''' Os dados da janela, do App.config.
    ''' </summary>
    Public Function DadosDaJanela() As Models.DadosInformativosJanela
        Dim C = ConfigurationManager.AppSettings
        Dim Prog As TipoPrograma = [Enum].Parse(GetType(TipoPrograma), C("Programa"), True)
        Dim ListaIdsAnos = C("ListaIdsAnos").Split(","c).Where(Function(x) x.Trim <> "").Select(Function(x) CInt(x)).ToList
        Dim ListaDisciplinas = C("ListaDisciplinas").Split(","c).Where(Function(x) x.Trim <> "").Select(Function(x) x.Trim).ToList
        Return New Models.DadosInformativosJanela(Prog, C("IP"), C("Username"), CBool(C("TipoUtilizadorProgramaGalmelio")), CInt(C("AnoLetivo")), C("AnoLetivoTexto"), CInt(C("AnoEconomico")), ListaIdsAnos, ListaDisciplinas)
    End Function

    ''' <summary>
    ''' A janela principal com o módulo já carregado.
    ''' </summary>
    Public Function CriaJanela(DadosInfoJan As Models.DadosInformativosJanela) As System.Windows.Forms.Form
        Dim Janela As New System.Windows.Forms.Form()
        Janela.Text = "Manuais Escolares - " & DadosInfoJan.Prog.ToString & " " & DadosInfoJan.AnoLetivoTexto
        Janela.Size = New Size(1100, 750)
        If DadosInfoJan.Prog = TipoPrograma.SASE Then
            Dim SubTab As New SubTabManuais()
            SubTab.Dock = DockStyle.Fill
            Janela.Controls.Add(SubTab)
            SubTab.PopulateForm(DadosInfoJan)
            ' A primeira seleção do anfitrião: só SelectedIndexChanged carrega um separador.
            GetType(System.Windows.Forms.TabControl).GetMethod("OnSelectedIndexChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(SubTab.MenuManuaisStock, {EventArgs.Empty})
        Else
            Dim Tab As New TabManuaisEscolares()
            Tab.Dock = DockStyle.Fill
            Janela.Controls.Add(Tab)
            Tab.PopulateForm(DadosInfoJan)
        End If
        Return Janela
    End Function

End Module
