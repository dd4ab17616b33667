Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports System.Runtime.CompilerServices

Namespace GalmelioMais.Core.Extensions.Data

    Public Module DataTables

        ''' <summary>
        ''' Troca as células DBNull por valores neutros do tipo da coluna: "" no texto, 0 nos números,
        ''' False nos Boolean. As datas ficam DBNull, e DataRows.Try dá-lhes a data por omissão (1900-01-01).
        ''' </summary>
        Public Sub UnNullify(dt As DataTable)
            For Each col As DataColumn In dt.Columns
                Dim neutro As Object = ValorNeutro(col.DataType)
                If neutro Is Nothing Then Continue For
                For Each r As DataRow In dt.Rows
                    If r.IsNull(col) Then r(col) = neutro
                Next
            Next
        End Sub

        ''' <summary>
        ''' Os valores distintos (não nulos) da coluna, como inteiros.
        ''' </summary>
        Public Function Distinct(linhas As DataRow(), coluna As String) As IEnumerable(Of Integer)
            Return Distintos(Of Integer)(linhas, coluna)
        End Function

        ''' <summary>
        ''' Os valores distintos (não nulos) da coluna da tabela, como inteiros.
        ''' </summary>
        Public Function Distinct(dt As DataTable, coluna As String) As IEnumerable(Of Integer)
            Return Distintos(Of Integer)(dt.Rows.Cast(Of DataRow)(), coluna)
        End Function

        ''' <summary>
        ''' Os valores distintos (não nulos) da coluna da tabela, convertidos para T.
        ''' </summary>
        Public Function Distinct(Of T)(dt As DataTable, coluna As String) As IEnumerable(Of T)
            Return Distintos(Of T)(dt.Rows.Cast(Of DataRow)(), coluna)
        End Function

        ''' <summary>
        ''' Um dicionário chave → valor com duas colunas da tabela. Linhas de chave nula ficam de fora;
        ''' numa chave repetida fica o primeiro valor.
        ''' </summary>
        <Extension>
        Public Function ToDictionary(Of TKey, TValue)(dt As DataTable, colunaChave As String, colunaValor As String) As Dictionary(Of TKey, TValue)
            Dim rval As New Dictionary(Of TKey, TValue)
            For Each r As DataRow In dt.Rows
                If r.IsNull(colunaChave) Then Continue For
                Dim chave As TKey = ConverteChave(Of TKey)(r(colunaChave))
                If Not rval.ContainsKey(chave) Then rval.Add(chave, Converte(Of TValue)(r(colunaValor), Nothing))
            Next
            Return rval
        End Function

        Private Function Distintos(Of T)(linhas As IEnumerable(Of DataRow), coluna As String) As IEnumerable(Of T)
            Return linhas.Where(Function(r) Not r.IsNull(coluna)).Select(Function(r) ConverteChave(Of T)(r(coluna))).Distinct().ToList()
        End Function

        ''' <summary>
        ''' Converte um valor que tem de existir (chave): uma falha é um erro, não um valor por omissão.
        ''' </summary>
        Private Function ConverteChave(Of T)(valor As Object) As T
            If TypeOf valor Is T Then Return DirectCast(valor, T)
            Return DirectCast(Convert.ChangeType(valor, If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))), T)
        End Function

        Private Function ValorNeutro(tipo As Type) As Object
            Select Case Type.GetTypeCode(tipo)
                Case TypeCode.String
                    Return ""
                Case TypeCode.Boolean
                    Return False
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return Convert.ChangeType(0, tipo)
                Case Else
                    Return Nothing
            End Select
        End Function

    End Module

End Namespace
