' Init stores the stock records and clears the loaded flag; PopulateForm then fills the list view
' once per Init call, with one row per record.
Imports Gizmox.WebGUI.Forms

Public Class ManualStockInfoControl
  Inherits GalmelioMais.Core.Web.UserControlBase

#Region " Instancias "
  
#End Region

#Region " Constructores "

#End Region

#Region " Propiedades "
  Public Property Dto As List(Of Models.InfoManuaisStock)

  Public Property carregado As Boolean

#End Region

#Region " Metodos "

  Public Sub PopulateForm()

    If Dto Is Nothing Then Return
    If carregado Then Return

    ' A hidden control returns before carregado is set, so a later call made once the control is
    ' visible still fills the rows.
    If Not Me.Visible Then Return

    LV_Movimentos.Items.Clear()
    For i As Integer = 0 To Dto.Count - 1
      Dim vItem As New ListViewItem(New String() {Dto.Item(i).NomeAlunoOuDescricao, CStr(Dto.Item(i).QtEntrada), CStr(Dto.Item(i).QtSaida)})
      vItem.ForeColor = Drawing.Color.DimGray
      vItem.Font = New Drawing.Font(Font, FontStyle.Regular)
      Me.LV_Movimentos.Items.Add(vItem)
      vItem.Update()
    Next

    Me.carregado = True
  End Sub

  Public Sub Init(ByVal Dto As List(Of Models.InfoManuaisStock))
    Me.Dto = Dto
    ' Clearing the flag lets the next PopulateForm call rebuild the rows for the new list.
    carregado = False
  End Sub
#End Region
End Class
