''' <summary>
''' Yes/no dialog form whose title, message and close-button flag are pushed into its labels and
''' button visibility as soon as they are set. Each button closes and disposes the form; only the
''' yes and no buttons then raise an event.
''' </summary>
Public Class MyYesOrNoMessageBox

    Private _TituloMensagem As String


    Private _ConteudoMensagem As String

    Private _MostraBotaoFechar As Boolean

    <ComponentModel.Browsable(False)> _
    Public Property TituloMensagem As String
        Get
            Return _TituloMensagem
        End Get
        Set(ByVal value As String)
            _TituloMensagem = value
            ' The label shows the title in upper case while the field keeps the original casing;
            ' assigning Nothing throws when ToUpper is called.
            Me.LblMessageBoxTitle.Text = Me.TituloMensagem.ToUpper

        End Set
    End Property
    <ComponentModel.Browsable(False)> _
    Public Property ConteudoMensagem As String
        Get
            Return _ConteudoMensagem
        End Get
        Set(ByVal value As String)
            _ConteudoMensagem = value
            Me.LblMessageText.Text = Me.ConteudoMensagem

        End Set
    End Property
    Public Property MostraBotaoFechar As Boolean
        Get
            Return _MostraBotaoFechar
        End Get
        Set(ByVal value As Boolean)
            _MostraBotaoFechar = value
            Me.btFechar.Visible = value
        End Set
    End Property

    Public Event BotaoNaoClicked()


    Private Sub BtNao_Click(sender As System.Object, e As System.EventArgs) Handles BtNao.Click
        Me.Close()
        Me.Dispose()
        ' Raised after Close and Dispose, so handlers run once the dialog is already gone.
        RaiseEvent BotaoNaoClicked()

    End Sub
    Public Event BotaoSimClicked()


    Private Sub BtSim_Click(sender As System.Object, e As System.EventArgs) Handles BtSim.Click
        Me.Close()
        Me.Dispose()
        RaiseEvent BotaoSimClicked()
    End Sub

    ''' <summary>
    ''' Closes without raising either event, so listeners get no answer.
    ''' </summary>
    Private Sub BtFechar_Click(sender As System.Object, e As System.EventArgs) Handles btFechar.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
