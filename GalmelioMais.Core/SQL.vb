Imports System.Configuration
Imports System.Data
Imports GalmelioMais.Core.Extensions
Imports GalmelioMais.Core.Shared
Imports Npgsql

Namespace GalmelioMais.Core

    ''' <summary>
    ''' SQL direto sobre as bases de dados do App.config (PostgreSQL, por Npgsql).
    ''' </summary>
    Public NotInheritable Class SQL

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Corre um SELECT na base de dados dada e devolve as linhas.
        ''' </summary>
        Public Shared Function Q(db As BdItem, strsql As String) As DataTable
            Dim dt As New DataTable()
            Using cnn As New NpgsqlConnection(StringLigacao(db))
                Using da As New NpgsqlDataAdapter(strsql, cnn)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Executa um comando sem resultado (UPDATE, INSERT, DELETE) na base de dados dada.
        ''' </summary>
        Public Shared Sub X(db As BdItem, strsql As String)
            Using cnn As New NpgsqlConnection(StringLigacao(db))
                cnn.Open()
                Using cmd As New NpgsqlCommand(strsql, cnn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' True quando a string de ligação abre uma ligação; False em qualquer falha.
        ''' Aceita também a forma SQL Server de Utils.ExisteLigacaoBD (Data Source, Integrated Security).
        ''' </summary>
        Public Shared Function CanConnectTo(connectionString As String) As Boolean
            Try
                Using cnn As New NpgsqlConnection(ParaNpgsql(connectionString))
                    cnn.Open()
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A string de ligação do App.config com o nome da descrição do BdItem (DALIDENT, DALSASE).
        ''' </summary>
        Private Shared Function StringLigacao(db As BdItem) As String
            Dim nome As String = db.GetDescription()
            Dim cs As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(nome)
            If cs Is Nothing OrElse String.IsNullOrEmpty(cs.ConnectionString) Then
                Throw New ConfigurationErrorsException("Falta a string de ligação '" & nome & "' no App.config.")
            End If
            Return cs.ConnectionString
        End Function

        ''' <summary>
        ''' Passa as chaves SQL Server para as do Npgsql: Data Source é o Host, e Integrated Security
        ''' dá lugar ao utilizador e palavra-passe da ligação DALIDENT (aqui não há identidade Windows).
        ''' </summary>
        Private Shared Function ParaNpgsql(connectionString As String) As String
            Dim origem As New Common.DbConnectionStringBuilder()
            origem.ConnectionString = connectionString
            Dim destino As New NpgsqlConnectionStringBuilder()
            Dim integrada As Boolean = False
            For Each chave As String In origem.Keys
                Dim valor As String = CStr(origem(chave))
                Select Case chave.ToLowerInvariant()
                    Case "data source"
                        destino.Host = valor
                    Case "integrated security"
                        integrada = (valor.ToLowerInvariant() = "true" OrElse valor.ToLowerInvariant() = "sspi" OrElse valor.ToLowerInvariant() = "yes")
                    Case Else
                        destino(chave) = valor
                End Select
            Next
            If integrada Then
                Dim ident As New NpgsqlConnectionStringBuilder(StringLigacao(BdItem.IsConnection))
                destino.Username = ident.Username
                destino.Password = ident.Password
            End If
            Return destino.ConnectionString
        End Function

    End Class

End Namespace
