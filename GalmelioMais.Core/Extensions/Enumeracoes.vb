Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace GalmelioMais.Core.Extensions

    Public Module Enumeracoes

        ''' <summary>
        ''' O texto do atributo Description do valor, ou o nome do valor quando não o tem.
        ''' </summary>
        <Extension>
        Public Function GetDescription(valor As [Enum]) As String
            Dim nome As String = valor.ToString()
            Dim campo = valor.GetType().GetField(nome)
            If campo IsNot Nothing Then
                Dim atr = TryCast(Attribute.GetCustomAttribute(campo, GetType(DescriptionAttribute)), DescriptionAttribute)
                If atr IsNot Nothing Then Return atr.Description
            End If
            Return nome
        End Function

    End Module

End Namespace
