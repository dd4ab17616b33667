' Shows a group of school textbook records as rows of a list view, each with an active checkbox,
' school year, school, price, stock and optional edit and delete buttons. PopulateForm must run
' first: it stores the list, lookup dictionaries, window data and the owning tab control, then
' builds the rows. Each row keeps its Manual in Tag, and each button keeps its row in Tag, so the
' click handlers can get back to the record. Deleting checks for students who have the book,
' deletes it, writes a log entry and tells the owning tab. Editing opens the editor dialog and
' passes its save event on to the owning tab.
Imports GalmelioMais.Core.Extensions.Collections
Imports System.Collections.Generic
Imports GalmelioMais.Core.Web.Style
Imports System.Text
Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares.Models

Public Class GrupoManuaisControl
  Inherits GalmelioMais.Core.Web.UserControlBase

#Region "Properties"
  ''' <summary>
  ''' Rows are built from this list, and a successful delete removes the manual from it as well.
  ''' </summary>
  Private _Lista As List(Of Manual)
  Public Property Lista() As List(Of Manual)
    Get
      Return _Lista
    End Get
    Set(ByVal value As List(Of Manual))
      _Lista = value
    End Set
  End Property

  Private _IdManual As Integer
  Public Property IdManual() As Integer
    Get
      Return _IdManual
    End Get
    Set(ByVal value As Integer)
      _IdManual = value
    End Set
  End Property

  ''' <summary>
  ''' Supplies the program, school years, IP and username that the delete log and the editor dialog
  ''' need.
  ''' </summary>
  Private _DadosInfoJan As DadosInformativosJanela
  Private Property DadosInfoJan() As DadosInformativosJanela
    Get
      Return _DadosInfoJan
    End Get
    Set(ByVal value As DadosInformativosJanela)
      _DadosInfoJan = value
    End Set
  End Property

  Private DicEscolas As Dictionary(Of Int32, String)
  Private DicAnosEscolares As Dictionary(Of Int32, String)
  ''' <summary>
  ''' Shows or hides the per-row buttons, and also decides whether their click handlers are attached
  ''' at all.
  ''' </summary>
  Private MostrarControlosEdicao As Boolean
  ''' <summary>
  ''' Owning tab, which is told after a delete or a save so it can react.
  ''' </summary>
  Private ControloPrincipal As TabManuaisEscolares
#End Region

  ''' <summary>
  ''' MostrarStock only toggles the visibility of the cUni column.
  ''' </summary>
  Public Sub PopulateForm(ByVal ControloPrincipal As TabManuaisEscolares, ByVal DadosInfoJan As DadosInformativosJanela, ByVal IdManual As Integer, ByVal Lista As List(Of Manual), _
                          ByVal DicEscolas As Dictionary(Of Int32, String), ByVal DicAnosEscolares As Dictionary(Of Int32, String), ByVal MostrarStock As Boolean, ByVal MostrarControlosEdicao As Boolean)
    Me.Lista = Lista
    Me.IdManual = IdManual
    Me.DadosInfoJan = DadosInfoJan
    Me.DicEscolas = DicEscolas
    Me.DicAnosEscolares = DicAnosEscolares
    Me.MostrarControlosEdicao = MostrarControlosEdicao
    Me.ControloPrincipal = ControloPrincipal
    Me.cUni.Visible = MostrarStock

    CarregaInfoLV()
  End Sub

  ''' <summary>
  ''' Clears the list view and rebuilds one row per manual. The subitems are added in a fixed order
  ''' (checkbox, school year, school year level, school, price, stock, edit, delete), which must
  ''' match the list view's columns.
  ''' </summary>
  Private Sub CarregaInfoLV()
    Me.LV_ManuaisEsc.Items.Clear()

    For Each U As Manual In Lista
      Dim AnoCompletoProximo As Int32
      Dim AnoLetivoAbreviado As String
      Dim columns(-1) As String
      Dim IT As New ListViewItem(columns)
      Dim Chk As New CheckBox
      Chk.BorderColor = Drawing.Color.Transparent
      Chk.CheckAlign = Drawing.ContentAlignment.MiddleCenter
      Chk.Enabled = False

      Dim Escola As String = Dictionaries.Try(DicEscolas, U.IDEscola, "")

      Dim AnoEscolar As String = Dictionaries.Try(DicAnosEscolares, U.Fk_AnoEscolar, "")

      ' The suffixes add up, so a manual that is both professional and recurrent shows as, for
      ' example, "10-PROF-REC". An empty school year label gets no suffix.
      If (AnoEscolar <> "") Then
        If (U.Profissional = True) Then
          AnoEscolar = AnoEscolar & "-PROF"
        End If
        If (U.Recorrente = True) Then
          AnoEscolar = AnoEscolar & "-REC"
        End If
      End If


      'TRATAR INFORMAÇÃO
      Dim Bt_Remover As New Button()
      With Bt_Remover
        .Text = ""
        .Width = 25
        .CustomTemplate = "BtApagarGridFlat_Style"
        .Visible = MostrarControlosEdicao
      End With

      Dim Bt_Editar As New Button()
      With Bt_Editar
        .Text = ""
        .Width = 25
        .CustomTemplate = "EditOnGrid"
        .Visible = MostrarControlosEdicao
      End With

      ' Abbreviates the following year: AnoLetivo 2023 gives 2024, whose last two digits make
      ' "2023/24". A following year without four digits is shown in full.
      AnoCompletoProximo = U.AnoLetivo + 1
      AnoLetivoAbreviado = AnoCompletoProximo

      If AnoLetivoAbreviado.Length = 4 Then
        AnoLetivoAbreviado = AnoLetivoAbreviado.Substring(2, 2)
      End If

      IT.SubItems.Add(Chk)
      IT.SubItems.Add(CStr(U.AnoLetivo) + "/" + AnoLetivoAbreviado)
      IT.SubItems.Add(AnoEscolar)
      IT.SubItems.Add(Escola)
      IT.SubItems.Add(CStr(U.Preco))
      IT.SubItems.Add(CStr(U.Stock))
      IT.SubItems.Add(Bt_Editar)
      IT.SubItems.Add(Bt_Remover)
      IT.ToolTipText = U.Titulo + vbNewLine + U.Disciplina + vbNewLine + Escola
      IT.Tag = U
      IT.ForeColor = Drawing.Color.DimGray
      IT.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Regular)
      Me.LV_ManuaisEsc.Items.Add(IT)

      ' Styles are forced onto the buttons after the row has been added to the list view.
      Styler.ForceApply(Bt_Editar)
      Styler.ForceApply(Bt_Remover)

      ' The checkbox is disabled, so it only shows the Ativo flag and can't change it.
      Chk.Checked = U.Ativo

      ' Edit and delete only work when edit controls are shown, because the handlers are attached
      ' only then.
      If (MostrarControlosEdicao = True) Then
        Bt_Remover.Tag = IT
        AddHandler Bt_Remover.Click, AddressOf ConfirmarRemover
        Bt_Editar.Tag = IT
        AddHandler Bt_Editar.Click, AddressOf EditarManual
      End If

      IT.Update()

    Next
    ' Sizes the control to 21 pixels per row plus two extra rows, so 3 manuals give (3 + 2) * 21 =
    ' 105.
    Me.Height = (Lista.Count + 2) * 21

  End Sub

  ''' <summary>
  ''' Asks for a yes/no confirmation and hands the clicked button to ApagaManualUnico.
  ''' </summary>
  Public Sub ConfirmarRemover(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim Bt As Button = TryCast(sender, Button)
    If (Bt Is Nothing) Then Exit Sub
    MyMsg.YN("Deseja Eliminar?", AddressOf ApagaManualUnico, Bt)
  End Sub

  ''' <summary>
  ''' Follows the chain from button to row to Manual. If ApagaManual returns an error, it shows the
  ''' error and leaves the row in place. On success it removes the row and the manual from Lista,
  ''' then notifies the owning tab.
  ''' </summary>
  Private Sub ApagaManualUnico(ByVal Bt As Button)
    If (Bt Is Nothing) Then Exit Sub

    Dim LVI As ListViewItem = TryCast(Bt.Tag, ListViewItem)
    If (LVI Is Nothing) Then Exit Sub

    Dim U As Manual = TryCast(LVI.Tag, Manual)
    If (U Is Nothing) Then
      Utils.MostraMessageBox("Selecione o manual a apagar!", "AVISO")
      Exit Sub
    End If

    Dim Err As String = ApagaManual(U)

    If (Err <> "") Then
      Utils.OpenPopupErrosProgressBar(Err, "")
      Exit Sub
    End If

    Me.LV_ManuaisEsc.Items.Remove(LVI)
    Me.Lista.Remove(U)
    ControloPrincipal.ApagouManual()
    If (Me.LV_ManuaisEsc.Items.Count = 0) And (Not LVI Is Nothing) Then Me.LV_ManuaisEsc.Items.Remove(LVI)

  End Sub

  ''' <summary>
  ''' Returns an empty string on success, otherwise a message for the user. When a SASE database
  ''' connection exists, it refuses to delete a manual that any student has, and lists each such
  ''' student's process number and name.
  ''' </summary>
  Private Function ApagaManual(ByVal Man As Manual) As String
    Dim ManServices As New ManuaisEscolares.Services.ManuaisGeral
    Dim UsaBD_SASE As Boolean = Utils.ExisteLigacaoBD_SASE()

    If (UsaBD_SASE = True) Then
      Dim DicAlunos As Dictionary(Of Int32, DadosAluno) = ManServices.DevDadosAlunosComEsteManual(Man.ID_ManualEscolarAnoLetivo)

      If (DicAlunos.Count > 0) Then
        Dim SB As New StringBuilder
        SB.AppendLine("Não é possível apagar o manual " & Man.Titulo & ", porque existem alunos com o mesmo!")
        SB.AppendLine()
        SB.AppendLine("Lista de Alunos:")

        For Each Aluno As DadosAluno In DicAlunos.Values
          SB.AppendLine("Nº Processo: " & CStr(Aluno.NumeroProcessoInt) & ", Nome: " & Aluno.Nome)
        Next

        Return SB.ToString
      End If

    End If

    ' A failed delete returns right away, so no link removal and no log entry happen.
    Dim Sucesso As Boolean = ManServices.DeleteManual(Man.IDManual, Man.ID_ManualEscolarAnoLetivo)

    If Sucesso = False Then
      Return "Ocorreu um Erro ao Remover o Manual " & Man.Titulo & vbNewLine
    End If

    ' A failure while removing the entry/exit record links is ignored, so the delete still counts
    ' as successful.
    Try
      ManServices.RemomeLigacaoRegEntradaSaidaManual(Man)
    Catch ex As Exception

    End Try

    ' The log records the manual's main fields, so the deleted data can still be read afterwards.
    Dim DadosExtra As String = "Manual com ID " & CStr(Man.IDManual) &
    ", título " & Man.Titulo &
    ", da editora " & Man.Editora &
    ", ISBN " & Man.ISBN &
    ", autores " & Man.Autores &
    ", código " & Man.Codigo &
    ", preço " & CStr(Man.Preco) &
    ", disciplina " & Man.Disciplina &
    ", ano de escolaridade " & CStr(Man.Fk_AnoEscolar) & "."

    Dim AcaoManual As String = "Manual Escolar Apagado"
    Dim DadosLog As New ManuaisEscolares.Models.DadosLog(DadosExtra, AcaoManual, "", Nothing)
    Dim ClassLog As New ManuaisEscolares.Services.ManuaisLog(DadosInfoJan.Prog, Man.ID_ManualEscolarAnoLetivo, DadosLog, DadosInfoJan.AnoEconomico, CStr(DadosInfoJan.AnoLetivo), DadosInfoJan.IP, DadosInfoJan.Username)
    ClassLog.SaveLog("APAGAR MANUAL ESCOLAR")

    Return ""
  End Function

  ''' <summary>
  ''' Opens the editor for the row's manual in edit mode (Novo = False). Saving raises GravouDados,
  ''' which is passed on to the owning tab.
  ''' </summary>
  Private Sub EditarManual(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim Bt As Button = TryCast(sender, Button)
    If (Bt Is Nothing) Then Exit Sub
    Dim LVI As ListViewItem = TryCast(Bt.Tag, ListViewItem)
    If (LVI Is Nothing) Then Exit Sub
    Dim U As Manual = TryCast(LVI.Tag, Manual)
    If (U Is Nothing) Then Utils.MostraMessageBox("Selecione o manual a editar!", "AVISO") : Exit Sub

    Dim jan As New JEditarManual()
    jan.dto = U
    jan.Novo = False
    jan.PopulateForm(DadosInfoJan.Prog, U, DicEscolas, DicAnosEscolares, DadosInfoJan.AnoLetivo, DadosInfoJan.AnoEconomico, DadosInfoJan.IP, DadosInfoJan.Username, DadosInfoJan.TipoUtilizadorProgramaGalmelio)

    AddHandler jan.GravouDados, AddressOf EditarManClosed
    jan.ShowDialog()

  End Sub

  Private Sub EditarManClosed()
    ControloPrincipal.EditarManClosed()
  End Sub

  ''' <summary>
  ''' Stores the selected manual's year-specific ID in a shared ReportingHelper property so stock
  ''' reports can use it. Tag is cast directly, unlike the TryCast used elsewhere.
  ''' </summary>
  Private Sub LV_ManuaisEsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_ManuaisEsc.Click
    If (Me.LV_ManuaisEsc.SelectedItem Is Nothing) Then Return
    Dim Man As ManuaisEscolares.Models.Manual
    Dim ITEM As ListViewItem = Me.LV_ManuaisEsc.SelectedItem
    Man = ITEM.Tag
    ReportingHelper.Reporting_GestaoStock_IdManualEscolarAnoLetivo = Man.ID_ManualEscolarAnoLetivo
  End Sub

  ''' <summary>
  ''' Opens the same editor as the edit button, even when the edit buttons are hidden.
  ''' </summary>
  Private Sub LV_ManuaisEsc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_ManuaisEsc.DoubleClick
    Dim LVI As ListViewItem = Me.LV_ManuaisEsc.SelectedItem

    If (LVI Is Nothing) Then Exit Sub
    Dim U As Manual = TryCast(LVI.Tag, Manual)
    If (U Is Nothing) Then Utils.MostraMessageBox("Selecione o manual a editar!", "AVISO") : Exit Sub

    Dim jan As New JEditarManual()
    jan.dto = U
    jan.Novo = False
    jan.PopulateForm(DadosInfoJan.Prog, U, DicEscolas, DicAnosEscolares, DadosInfoJan.AnoLetivo, DadosInfoJan.AnoEconomico, DadosInfoJan.IP, DadosInfoJan.Username, DadosInfoJan.TipoUtilizadorProgramaGalmelio)
    AddHandler jan.GravouDados, AddressOf EditarManClosed
    jan.ShowDialog()

  End Sub

End Class
