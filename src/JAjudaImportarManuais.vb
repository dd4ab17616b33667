Public Class JAjudaImportarManuais
    Public Sub PopulateForm(ByVal Programa As Services.TipoPrograma)

        ' Without a referrer the request's own address gives the folder.
        Dim url As String = If(Web.HttpContext.Current.Request.UrlReferrer, Web.HttpContext.Current.Request.Url).GetLeftPart(UriPartial.Path)

        Dim posUltimaBarra As Integer = url.LastIndexOf("/")

        If posUltimaBarra < 0 Then
            Exit Sub
        End If

        Dim novoUrl = url.Substring(0, posUltimaBarra)

        Dim pdf As String = ""
        If Programa = Services.TipoPrograma.SASE Then
            ' The time in ticks changes the URL so a cached copy is not reused.
            pdf = novoUrl + "/Manuais/ASE_manuais_escolares.pdf?v=" & DateTime.Now.Ticks
        Else
            pdf = novoUrl + "/Manuais/Importar_Manuais_Escolares_Alunos.pdf?v=" & DateTime.Now.Ticks
        End If

        HtmlBox1.Url = pdf
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        HtmlBox1.Print()
    End Sub
End Class
