' Parte do GalmelioMais.Core.Web: o envio de ficheiros ao utilizador (SendFile de FormBase e UserControlBase).
' Na web o ficheiro ia para o browser, que o guardava na pasta de transferências; aqui guarda-se na pasta
' "PastaDownloads" do App.config.
Imports System.Configuration
Imports System.IO
Imports GalmelioMais.Core.Shared

Namespace GalmelioMais.Core.Web

    Friend Module Downloads

        ''' <summary>
        ''' A pasta das transferências: appSettings "PastaDownloads" (relativa à pasta corrente), criada se faltar.
        ''' </summary>
        Friend Function Pasta() As String
            Dim valor As String = ConfigurationManager.AppSettings("PastaDownloads")
            If String.IsNullOrWhiteSpace(valor) Then valor = "downloads"
            Dim caminho As String = Path.GetFullPath(Path.Combine(Environment.CurrentDirectory, valor))
            Directory.CreateDirectory(caminho)
            Return caminho
        End Function

        ''' <summary>
        ''' Guarda os bytes com o nome dado (só o nome, sem pastas), substituindo um ficheiro com o mesmo nome.
        ''' Sem extensão no nome, junta a do tipo. Devolve o caminho do ficheiro guardado.
        ''' </summary>
        Friend Function Guarda(bytes As Byte(), fileName As String, type As DownloadContentType) As String
            Dim nome As String = Path.GetFileName(If(fileName, ""))
            For Each c As Char In Path.GetInvalidFileNameChars()
                nome = nome.Replace(c, "_"c)
            Next
            If nome = "" Then nome = "download"
            If Path.GetExtension(nome) = "" Then nome &= Extensao(type)
            Dim destino As String = Path.Combine(Pasta(), nome)
            File.WriteAllBytes(destino, If(bytes, New Byte() {}))
            Return destino
        End Function

        Friend Function Guarda(stream As Stream, fileName As String, type As DownloadContentType) As String
            Using copia As New MemoryStream()
                If stream IsNot Nothing Then
                    If stream.CanSeek Then stream.Position = 0
                    stream.CopyTo(copia)
                End If
                Return Guarda(copia.ToArray(), fileName, type)
            End Using
        End Function

        Private Function Extensao(type As DownloadContentType) As String
            Select Case type
                Case DownloadContentType.Pdf : Return ".pdf"
                Case DownloadContentType.Excel : Return ".xls"
                Case Else : Return ""
            End Select
        End Function

    End Module

End Namespace
