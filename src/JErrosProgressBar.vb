' Shows an error text with an optional title and lets the user send it as a PDF download named
' after that title.
Imports GalmelioMais.Core.Shared
Imports GalmelioMais.Core.Web

Public Class JErrosProgressBar

  Private _TituloOpcional As String = ""

  Public Sub PopulateForm(Erro As String, Optional Titulo As String = "")
    Me.Cursor = Cursors.WaitCursor
    Me.txtErros.Text = Erro
    ' A blank title keeps the label and stored title as they were, so printing falls back to
    ' Erros.pdf.
    If Trim(Titulo) <> "" Then
      Me.lbltitulo.Text = Titulo
      _TituloOpcional = Titulo
    End If
    Me.Cursor = Cursors.Default
  End Sub

  Private Sub BtFechar_Click(sender As System.Object, e As System.EventArgs) Handles BtFechar.Click
    Me.Dispose()
    Me.Close()
  End Sub

  Private Sub btImprimir_Click(sender As System.Object, e As System.EventArgs) Handles btImprimir.Click
    Me.Cursor = Cursors.WaitCursor
    Dim output As System.IO.Stream = ReportingHelper.GeraRelatorioErrosSimples(Me.txtErros.Text, _TituloOpcional)
    If (_TituloOpcional <> "") Then
      ' Spaces become underscores: "Erros de Carga" gives "Erros_de_Carga.pdf".
      SendFile(output, Replace(_TituloOpcional, " ", "_") + ".pdf", DownloadContentType.Pdf)
    Else
      SendFile(output, "Erros.pdf", DownloadContentType.Pdf)
    End If
    Me.Cursor = Cursors.Default


  End Sub
End Class
