' Parte do GalmelioMais.Core.Web: o envio de ficheiros ao utilizador (SendFile de FormBase e UserControlBase).
' Na web o ficheiro ia para o browser, que o guardava na pasta de transferências; aqui guarda-se na pasta
' "PastaDownloads" do App.config.
Imports System.Configuration
Imports System.IO

Namespace GalmelioMais.Core.Web

    Friend Module Downloads

        ''' <summary>
        ''' A pasta das transferências: appSettings "PastaDownloads" (relativa à pasta corrente), criada se faltar.
        ''' </summary>
        Private Function Pasta() As String
            Dim valor As String = ConfigurationManager.AppSettings("PastaDownloads")
            If String.IsNullOrWhiteSpace(valor) Then valor = "downloads"
            Dim caminho As String = Path.GetFullPath(Path.Combine(Environment.CurrentDirectory, valor))
            Directory.CreateDirectory(caminho)
            Return caminho
        End Function

        ''' <summary>
        ''' Guarda os bytes com o nome dado (só o nome, sem pastas, e com a extensão que já traz), substituindo um
        ''' ficheiro com o mesmo nome.
        ''' </summary>
        Friend Sub Guarda(bytes As Byte(), fileName As String)
            Dim nome As String = Path.GetFileName(fileName)
            For Each c As Char In Path.GetInvalidFileNameChars()
                nome = nome.Replace(c, "_"c)
            Next
            File.WriteAllBytes(Path.Combine(Pasta(), nome), bytes)
        End Sub

    End Module

End Namespace
