Imports System.Runtime.CompilerServices

Namespace GalmelioMais.Core.Extensions.Collections

    Public Module Listas

        ''' <summary>
        ''' True quando o valor está entre os dados.
        ''' </summary>
        <Extension>
        Public Function IsIn(Of T)(valor As T, ParamArray valores As T()) As Boolean
            Return valores IsNot Nothing AndAlso Array.IndexOf(valores, valor) >= 0
        End Function

    End Module

End Namespace
