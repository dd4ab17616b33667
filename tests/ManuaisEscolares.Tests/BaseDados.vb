Imports System.Configuration
Imports ManuaisEscolares.Models
Imports Xunit

' Os testes partilham a base de dados local: correm um de cada vez.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Dados de teste: esvazia as tabelas do módulo e cria manuais pelo próprio serviço.
''' </summary>
Public Module BaseDados

    ''' <summary>
    ''' Esvazia as tabelas do módulo (não as de referência) e repõe as candidaturas.
    ''' </summary>
    Public Sub Limpa()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-PT")
        Executa("TRUNCATE ident.ManualEscolar, ident.ManualEscolarAnoLetivo, sase.ManualEscolarAluno, sase.RegistoManualEntradaSaida, sase.EstadoManual, sase.DistribuicaoManuaisPorEscaloes, sase.Log, ensinobasico.Log RESTART IDENTITY; UPDATE sase.Candidatura SET EmprestimoLivros = false")
    End Sub

    Public Sub Executa(Sql As String, ParamArray Valores() As Object)
        Valor(Sql, Valores)
    End Sub

    Public Function Valor(Sql As String, ParamArray Valores() As Object) As Object
        Using Ligacao As New Npgsql.NpgsqlConnection(ConfigurationManager.ConnectionStrings("DALIDENT").ConnectionString)
            Ligacao.Open()
            Using Comando As New Npgsql.NpgsqlCommand(Sql, Ligacao)
                For i = 0 To Valores.Length - 1
                    Comando.Parameters.AddWithValue("p" & i, Valores(i))
                Next
                Return Comando.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Grava um exemplar (e o manual do catálogo, se for novo) por ManuaisGeral.SaveManual.
    ''' </summary>
    Public Function NovoManual(Titulo As String, ISBN As String, Disciplina As String, Escola As Integer, AnoEscolar As Integer, Optional Preco As Double = 10, Optional AnoLetivo As Integer = 2024, Optional Ativo As Boolean = True) As Manual
        Dim Man As New Manual(0, Titulo, "Editora", ISBN, "Autores", "C1", Preco, Disciplina, AnoEscolar, Escola, AnoLetivo, 0, True, 0, False, False, AnoEscolar, Preco, Ativo)
        Man.IDManual = CInt(If(Valor("SELECT Pk_ManualEscolar FROM ident.ManualEscolar WHERE Isbn = @p0", ISBN), 0))
        Return New ManuaisEscolares.Services.ManuaisGeral().SaveManual(Man, "teste")
    End Function

End Module
