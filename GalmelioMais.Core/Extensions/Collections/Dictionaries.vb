Imports System.Collections.Generic
Imports System.Runtime.CompilerServices

Namespace GalmelioMais.Core.Extensions.Collections

    Public Module Dictionaries

        ''' <summary>
        ''' O valor da chave, ou o valor por omissão quando a chave (ou o dicionário) falta.
        ''' </summary>
        <Extension>
        Public Function [Try](Of TKey, TValue)(dic As Dictionary(Of TKey, TValue), chave As TKey, omissao As TValue) As TValue
            Dim valor As TValue
            If dic IsNot Nothing AndAlso chave IsNot Nothing AndAlso dic.TryGetValue(chave, valor) Then Return valor
            Return omissao
        End Function

    End Module

End Namespace
