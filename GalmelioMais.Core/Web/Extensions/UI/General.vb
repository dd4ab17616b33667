' Parte do GalmelioMais.Core.Web: General, extensões de interface.
Imports SWF = System.Windows.Forms

Namespace GalmelioMais.Core.Web.Extensions.UI

    Public Module General

        ''' <summary>Liberta (Dispose) todos os controlos filhos do controlo dado.</summary>
        Public Sub DisposeChildren(ctrl As SWF.Control)
            If ctrl Is Nothing Then Return
            Dim filhos As New List(Of SWF.Control)
            For Each filho As SWF.Control In ctrl.Controls
                filhos.Add(filho)
            Next
            For Each filho As SWF.Control In filhos
                filho.Dispose()
            Next
        End Sub

    End Module

End Namespace
