Imports ManuaisEscolares.Models

Namespace Services
Partial Public Class ManuaisGeral

    ''' <summary>
    ''' O stock de cada exemplar (ID_ManualEscolarAnoLetivo): as entradas menos as saídas de
    ''' GetManuaisStock, o mesmo valor que GrupoManuaisControlMovimentos.MostraMovimentosManual mostra.
    ''' </summary>
    Public Function GetQtStockManuais() As Dictionary(Of Integer, Integer)
        Dim rval As New Dictionary(Of Integer, Integer)
        For Each Man As Manual In GetManuaisEscolares(New List(Of Integer))
            Dim DicMovs As Dictionary(Of Date, List(Of InfoManuaisStock)) = GetManuaisStock(Man)
            Dim Saidas = Aggregate x In DicMovs Into Sum(Aggregate y In x.Value Into Sum(y.QtSaida))
            Dim Entradas = Aggregate x In DicMovs Into Sum(Aggregate y In x.Value Into Sum(y.QtEntrada))
            rval(Man.ID_ManualEscolarAnoLetivo) = CInt(Entradas - Saidas)
        Next
        Return rval
    End Function

End Class
End Namespace
