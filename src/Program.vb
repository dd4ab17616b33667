Imports System.Windows.Forms

''' <summary>
''' Arranque do módulo: lê os dados da janela do App.config e abre a janela principal.
''' </summary>
Public Module Program

    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Dim Janela As New Form()
        Janela.Text = "Manuais Escolares"
        Janela.Size = New Size(1100, 750)
        Application.Run(Janela)
    End Sub

End Module
