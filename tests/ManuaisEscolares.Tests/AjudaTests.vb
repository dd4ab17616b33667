Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Gizmox.WebGUI.Common
Imports ManuaisEscolares
Imports ManuaisEscolares.Services
Imports Xunit

''' <summary>
''' xUnit creates a fresh instance for each test, so the constructor and Dispose wrap every test.
''' The shared document viewer is swapped for a recorder and then put back, which works only because
''' the tests do not run in parallel.
''' </summary>
Public Class AjudaTests
    Implements IDisposable

    Private ReadOnly VisorAntes As Interfaces.IDocumentViewer = WebHost.DocumentViewer
    Private ReadOnly Visor As New Registo

    Public Sub New()
        WebHost.DocumentViewer = Visor
    End Sub

    <Fact>
    Public Sub AjudaDoSeparadorEDaImportacaoAbreOPdfDistribuido()
        Dim Janela = Abre()
        Dim Link = Janela.Controls.OfType(Of SubTabManuais).Single.LinkLabel1
        ' LinkClicked is raised by calling the protected OnLinkClicked through reflection with the
        ' label's first link, as a user click would.
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Link, {New LinkLabelLinkClickedEventArgs(Link.Links(0))})

        Dim Ajuda = AjudaDaImportacao(Janela)
        Clica(Ajuda.btImprimir)

        Dim Pdf = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Manuais", "ASE_manuais_escolares.pdf")
        ' Three openings are recorded, all of the same PDF in the Manuais folder beside the test
        ' binaries.
        Assert.Equal({Pdf, Pdf, Pdf}, Visor.Abertos)
        ExplicaOsFormatos(Pdf)
    End Sub

    <Fact>
    Public Sub AjudaDaImportacaoNosAlunosEOutroPdf()
        AjudaDaImportacao(Abre(TipoPrograma.ALUNOS))

        ' In ALUNOS mode, opening the import help alone records one path, and it is a different
        ' PDF from the SASE one.
        Dim Pdf = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Manuais", "Importar_Manuais_Escolares_Alunos.pdf")
        Assert.Equal({Pdf}, Visor.Abertos)
        ExplicaOsFormatos(Pdf)
    End Sub

    ''' <summary>"I" e depois "?" na janela de importação.</summary>
    Private Function AjudaDaImportacao(Janela As Form) As JAjudaImportarManuais
        Clica(Manuais(Janela).btImportarMan)
        Clica(Aberta(Of JImportarManuais)().btAjuda)
        Return Aberta(Of JAjudaImportarManuais)()
    End Function

    ''' <summary>Um PDF que diz as colunas que a importação lê.</summary>
    Private Sub ExplicaOsFormatos(Pdf As String)
        ' The bytes are decoded as Windows-1252 so that accented column names such as Título and
        ' Preço can be matched in the raw PDF.
        Dim Texto = Text.Encoding.GetEncoding(1252).GetString(File.ReadAllBytes(Pdf))
        Assert.StartsWith("%PDF-", Texto)
        Assert.Contains("Ano / Disciplina;Título;ISBN;Autores;Editora;Preço", Texto)
        ' PDF string literals escape parentheses with a backslash, so "(ignorada)" appears in the
        ' bytes as \(ignorada\).
        Assert.Contains("Disciplina;\(ignorada\);ISBN;Título;Editora;Autores;Preço", Texto)
    End Sub

    Private Class Registo
        Implements Interfaces.IDocumentViewer
        Public ReadOnly Abertos As New List(Of String)
        ''' <summary>
        ''' Records the path instead of showing the document, so the tests can assert which files
        ''' were opened.
        ''' </summary>
        Public Sub Open(location As String) Implements Interfaces.IDocumentViewer.Open
            Abertos.Add(location)
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        WebHost.DocumentViewer = VisorAntes
        FechaTudo()
    End Sub

End Class
