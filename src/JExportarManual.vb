' A dialog for choosing an active-status filter. PopulateForm fills the combo while dirty warnings
' are switched off. On confirm, the dialog sets Gravou, stores the chosen ID in Opcao and closes
' itself.
Imports Gizmox.WebGUI.Forms

Public Class JExportarManual
    ''' <summary>
    ''' This stays False unless the confirm button is clicked, so closing the form any other way
    ''' leaves Opcao at 0.
    ''' </summary>
    Public Gravou As Boolean = False
    Public Opcao As Integer = 0

    'DIRTY WARNING
    Private dirtyWarning As New WarningOnDirty

    Public Sub PopulateForm()
        Me.Cursor = Cursors.WaitCursor

        dirtyWarning.SetWarningsToEnableTo(False)

        dirtyWarning.SetOriginalWarningControlTemplate()

        PreencheCmb()

        dirtyWarning.SetWarningsToEnableTo(True)

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub PreencheCmb()
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Valor", GetType(String))
        ' These IDs, 0 to 2, are the values that can end up in Opcao.
        dt.Rows.Add(0, "Todos")
        dt.Rows.Add(1, "Ativos")
        dt.Rows.Add(2, "Não Ativos")
        dt.AcceptChanges()

        Me.cmbAtivos.DataSource = dt
        Me.cmbAtivos.ValueMember = "ID"
        Me.cmbAtivos.DisplayMember = "Valor"
    End Sub

    Private Sub btGravar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btGravar.Click
        Gravou = True
        ' SelectedValue comes from the ID column, so picking "Ativos" gives 1.
        Opcao = CInt(Me.cmbAtivos.SelectedValue)

        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub JExportarManual_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dirtyWarning.SetWarningControl(Me.btGravar)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
    End Sub
End Class
