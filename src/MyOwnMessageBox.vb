''' <summary>
''' A WebGUI message form: callers set the title and body properties, call PopulateForm to copy them
''' into the labels, and the close button closes and disposes the form.
''' </summary>
Public Class MyOwnMessageBox
#Region "Declaração de Variáveis"
    Private _TituloMensagem As String
    Private _ConteudoMensagem As String
#End Region

#Region "Métodos"
    Public Sub PopulateForm()
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' TituloMensagem must be set first, because ToUpper on Nothing throws; the title always
        ' shows upper-cased, so "Aviso" appears as "AVISO".
        Me.LblMessageBoxTitle.Text = Me.TituloMensagem.ToUpper
        Me.LblMessageText.Text = Me.ConteudoMensagem
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub
#End Region

#Region "Eventos"

    Private Sub BtFechar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtFechar.Click
        Me.Close()
        Me.Dispose()
    End Sub

#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Hidden from the designer's property grid, so these texts are set from code.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property TituloMensagem() As String
        Get
            Return _TituloMensagem
        End Get
        Set(ByVal Value As String)
            _TituloMensagem = Value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property ConteudoMensagem() As String
        Get
            Return _ConteudoMensagem
        End Get
        Set(ByVal Value As String)
            _ConteudoMensagem = Value
        End Set
    End Property

#End Region
End Class
