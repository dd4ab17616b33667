Imports System.Data
Imports System.Runtime.CompilerServices

Namespace GalmelioMais.Core.Extensions.Data

    Public Module DataRows

        ''' <summary>
        ''' O valor da coluna convertido para T; o valor por omissão quando a coluna falta, é DBNull
        ''' ou não se converte (ex.: smallint ou numeric lidos como Boolean ou Integer).
        ''' </summary>
        <Extension>
        Public Function [Try](Of T)(linha As DataRow, coluna As String, omissao As T) As T
            Try
                If linha Is Nothing OrElse coluna Is Nothing OrElse Not linha.Table.Columns.Contains(coluna) Then Return omissao
                Return Converte(linha(coluna), omissao)
            Catch ex As Exception
                Return omissao
            End Try
        End Function

        ''' <summary>
        ''' O valor da coluna como texto; "" quando falta ou é DBNull.
        ''' </summary>
        <Extension>
        Public Function [Try](linha As DataRow, coluna As String) As String
            Return [Try](Of String)(linha, coluna, "")
        End Function

        ''' <summary>
        ''' Converte o valor para T (Convert.ChangeType; texto "0"/"1" também para Boolean);
        ''' devolve a omissão para DBNull ou quando a conversão falha.
        ''' </summary>
        Friend Function Converte(Of T)(valor As Object, omissao As T) As T
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then Return omissao
            If TypeOf valor Is T Then Return DirectCast(valor, T)
            Try
                Dim tipo As Type = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
                Dim numero As Double
                If tipo Is GetType(Boolean) AndAlso TypeOf valor Is String AndAlso Double.TryParse(CStr(valor), numero) Then
                    valor = (numero <> 0)
                End If
                Return DirectCast(Convert.ChangeType(valor, tipo), T)
            Catch ex As Exception
                Return omissao
            End Try
        End Function

    End Module

End Namespace
