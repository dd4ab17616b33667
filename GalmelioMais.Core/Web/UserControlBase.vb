' Parte do GalmelioMais.Core.Web: UserControlBase, a base dos painéis do programa, sobre o UserControl do
' Visual WebGUI: identificador e envio de ficheiros.
Imports System.Threading
Imports GalmelioMais.Core.Shared

Namespace GalmelioMais.Core.Web

    Public Class UserControlBase
        Inherits Gizmox.WebGUI.Forms.UserControl

        Private Shared _ultimoId As Long
        Private ReadOnly _id As Long = Interlocked.Increment(_ultimoId)

        ''' <summary>Identifica esta instância (único no programa).</summary>
        Public ReadOnly Property ID As Long
            Get
                Return _id
            End Get
        End Property

        ''' <summary>
        ''' Entrega o ficheiro ao utilizador, como uma transferência do browser (ver Downloads). O nome traz a extensão;
        ''' o tipo não é usado.
        ''' </summary>
        Public Sub SendFile(bytes As Byte(), fileName As String, type As DownloadContentType)
            Downloads.Guarda(bytes, fileName)
        End Sub

    End Class

End Namespace
