''' <summary>
''' Loads the two sub-tabs of a stock menu lazily, each only the first time its menu item is
''' selected. PopulateForm stores the window data and wires the menu and refresh events, so it must
''' run before any selection. The load flags stop a sub-tab from being populated twice. A refresh
''' event from the manuals tab clears the stock flag so the movements tab reloads on its next
''' selection.
''' </summary>
Public Class SubTabManuais
    Inherits GalmelioMais.Core.Web.UserControlBase

    Public loadedMan As Boolean = False
    Public loadedStock As Boolean = False
    Public loadedEvent As Boolean = False
    Public Inicio As Boolean = True

    ''' <summary>
    ''' Kept by PopulateForm and read on every selection to build each sub-tab's input.
    ''' </summary>
    Private DadosInfoJan As Models.DadosInformativosJanela

#Region "Métodos públicos"
    ''' <summary>
    ''' Inicia o form a partir dos dados necessários
    ''' </summary>
    ''' <param name="DadosInfoJan">Os dados informativos da janela</param>
    Public Sub PopulateForm(ByVal DadosInfoJan As Models.DadosInformativosJanela)

        Me.DadosInfoJan = DadosInfoJan

        AddHandler MenuManuaisStock.SelectedIndexChanged, AddressOf MenuManuaisStock_SelectedIndexChanged

        ' This guard attaches the refresh handler once, however often PopulateForm is called.
        If loadedEvent = False Then
            AddHandler TabManuaisEscolares1.RefrescarMovimentosStock, AddressOf RefrescarMovimentos
            loadedEvent = True
        End If

    End Sub


#End Region

    Private Sub MenuManuaisStock_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If MenuManuaisStock.SelectedItem.Text = "" Then
            Exit Sub
        End If

        Select Case MenuManuaisStock.SelectedItem.Text
            Case TabManuais.Text
                If Me.loadedMan = True Then
                    Exit Sub
                End If
                ' Builds a fresh instance from the stored fields, passing Nothing for the last two
                ' arguments.
                Dim DadosInfoJan1 As New Models.DadosInformativosJanela(DadosInfoJan.Prog, DadosInfoJan.IP, DadosInfoJan.Username, DadosInfoJan.TipoUtilizadorProgramaGalmelio, DadosInfoJan.AnoLetivo, DadosInfoJan.AnoLetivoTexto, DadosInfoJan.AnoEconomico, Nothing, Nothing)
                TabManuaisEscolares1.PopulateForm(DadosInfoJan1)
                Me.loadedMan = True
            Case TabMovimentos.Text
                If Me.loadedStock = True Then
                    Exit Sub
                End If
                MovimentosStockManuais1.PopulateForm(DadosInfoJan.AnoLetivo)
                Me.loadedStock = True
        End Select

        ' Early exits skip this line, so Inicio stays True until a tab actually loads or the text
        ' matches neither tab.
        Inicio = False

    End Sub

    ''' <summary>
    ''' Called when the manuals tab raises RefrescarMovimentosStock, so the next selection of the
    ''' movements tab repopulates it.
    ''' </summary>
    Private Sub RefrescarMovimentos()
        Me.loadedStock = False
    End Sub
End Class
