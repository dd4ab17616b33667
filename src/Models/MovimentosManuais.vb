' Loads the student-manual list and the manual entry/exit register from the ManuaisGeral service
' once, at construction, into two private lists.
Imports GalmelioDal
Namespace Models
Public Class MovimentosManuais


    Private ManuaisAl As List(Of ManuaisAlunos)

    Private ListaRegMan As List(Of RegEntradaSaidaMan)

    Public Sub New()

        Dim svc As New ManuaisEscolares.Services.ManuaisGeral

        Me.ManuaisAl = svc.GetManuaisAlunos()
        Me.ListaRegMan = svc.ListarRegEntradasSaidasMan()

    End Sub


End Class
End Namespace
