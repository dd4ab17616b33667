Imports System.Configuration
Imports Xunit

Public Class ArranqueTests

    <Fact>
    Public Sub AsLigacoesDoAppConfigAbrem()
        For Each Nome In {"DALIDENT", "DALSASE", "DALENSINOBASICO", "CydaNiaDAL", "TruncaSaseCnnStr"}
            Using Ligacao As New Npgsql.NpgsqlConnection(ConfigurationManager.ConnectionStrings(Nome).ConnectionString)
                Ligacao.Open()
            End Using
        Next
    End Sub

End Class
