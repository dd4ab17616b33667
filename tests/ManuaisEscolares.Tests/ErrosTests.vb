Imports System.IO
Imports ManuaisEscolares
Imports Xunit

''' <summary>
''' A lista de erros (JErrosProgressBar) e o seu PDF.
''' </summary>
Public Class ErrosTests

    <Fact>
    Public Sub ComTituloOPdfLevaOTituloNoNomeENoRelatorio()
        ' Closes every open form first, so the `Aberta` lookup below can only find the popup
        ' opened by this test.
        Ecra.FechaTudo()
        Dim Pdf = Path.Combine(Environment.CurrentDirectory, Configuration.ConfigurationManager.AppSettings("PastaDownloads"), "Importar_Manuais.pdf")
        ' Deleting the PDF first means the read at the end can only succeed on a file written by
        ' this run's print.
        File.Delete(Pdf)

        ' The title "Importar Manuais" is expected to name the file as Importar_Manuais.pdf, with
        ' the space replaced by an underscore.
        Utils.OpenPopupErrosProgressBar("Linha 3: ISBN em falta", "Importar Manuais")
        Dim Erros = Ecra.Aberta(Of JErrosProgressBar)()
        Assert.Equal("Importar Manuais", Erros.lbltitulo.Text)
        Ecra.Clica(Erros.btImprimir)

        ' ISO-8859-1 maps each byte to one character, so the raw PDF bytes can be searched for
        ' literal strings, which PDF wraps in parentheses.
        Dim Texto = Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(Pdf))
        Assert.Contains("(Importar Manuais)", Texto)
        Assert.Contains("(Linha 3: ISBN em falta)", Texto)
        Ecra.FechaTudo()
    End Sub

End Class
