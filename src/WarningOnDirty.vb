Imports System
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Interfaces
Imports GalmelioMais.Core.Web.Extensions.UI
Imports GalmelioMais.Core.Web.Style

''' <summary>
''' Marks a button, normally save, with an extra style when any watched control is edited. Clicking
''' that button restores the button's original template.
''' </summary>
Public Class WarningOnDirty
    Implements IDisposable

    ' Evento para informar de mudança de estado (indica alterações)
    Public Event IsInEditModeChanged(ByVal isInEditMode As Boolean)

    ' Controlo a ser modificado
    Private gCtrl As Button
    Private gWStyle As String = "AlertGravar"
    ''' <summary>
    ''' Filled from the button in SetWarningControl. The reset writes this value back whole, undoing
    ''' every style appended while dirty.
    ''' </summary>
    Private gWOriginalStyle As String = ""

    ' Lista de controlos a serem observados
    Private gWatchedCtrls As List(Of Control)

    ' Define se o objeto corrente é para ser activado
    Private gEnabled As Boolean

    ' Define se os controlos foram alterados
    Private _IsInEditMode As Boolean

    ' Acção para executar quando o estado se altera
    Private _dirtyChangedExternalAction As Action


    ' *********************************************************************************
    ' Métodos Públicos
    ' *********************************************************************************


    ''' <summary>
    ''' Define o controlo que muda de cor para aceder à funcionalidade Alterado/Não Alterado
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <remarks></remarks>
    Public Sub SetWarningControl(ByVal ctrl As Button)
        ' Detaches the click from a button set before, so only one handler stays attached.
        CleanWarningControl()
        gCtrl = ctrl
        ' Captures the template before any warning style is appended. Calling this after painting
        ' would store the painted template as the original.
        gWOriginalStyle = ctrl.CustomTemplate
        ' Clicking the button itself clears the dirty state and restores the look.
        AddHandler ctrl.Click, AddressOf PaintWarningControlToOriginalColor
    End Sub

    ''' <summary>
    ''' Define o estilo/cor a ser aplicado
    ''' </summary>
    ''' <param name="style"></param>
    ''' <remarks></remarks>
    Public Sub SetWarningCostumeTemplate(ByVal style As String)
        gWStyle = style
    End Sub

    ''' <summary>
    ''' Define a lista de controlos a ser observada
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <remarks></remarks>
    Public Sub SetControlsToHandlerWhenDirty(ByVal ParamArray ctrl() As Control)
        ' Detaches the earlier controls before starting a fresh list, so none keeps a handler
        ' that Disable and Dispose could no longer reach.
        Disable()
        gWatchedCtrls = New List(Of Control)
        AddControlsToHandlerWhenDirty(ctrl)
    End Sub

    ''' <summary>
    ''' Adiciona uma lista de controlos a ser modificada
    ''' </summary>
    ''' <param name="ctrl">Array</param>
    ''' <remarks></remarks>
    Public Sub AddControlsToHandlerWhenDirty(ByVal ParamArray ctrl() As Control)
        If gWatchedCtrls Is Nothing Then gWatchedCtrls = New List(Of Control)

        For Each lCtrl As Control In ctrl
            ' A control with children is not hooked itself; only its descendants are searched.
            If lCtrl.Controls.Count = 0 Then
                SearchHandlersToSetIfDirty(lCtrl)
            Else
                SearchHandlersToSetIfDirty(lCtrl.Controls)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Remove todos os controlos da lista
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearControlsToHandlerWhenDirty()
        If gWatchedCtrls Is Nothing Then Exit Sub

        ' Handlers are detached while the list still holds the controls, because Disable walks
        ' gWatchedCtrls.
        Disable()

        For Each lCtrl As Control In gWatchedCtrls
            General.DisposeChildren(lCtrl)
        Next

        gWatchedCtrls = New List(Of Control)
    End Sub

    ''' <summary>
    ''' Define se os objectos que monitorizam controlos são para ser activados
    ''' </summary>
    ''' <param name="enabledValue"></param>
    ''' <remarks></remarks>
    Public Sub SetWarningsToEnableTo(ByVal enabledValue As Boolean)
        ' gEnabled starts False. Until it is set True, edits still change IsInEditMode and raise
        ' the event, but the button is not repainted.
        gEnabled = enabledValue
    End Sub

    ''' <summary>
    ''' Coloca o controlo original
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetOriginalWarningControlTemplate()
        PaintWarningControlToOriginalColor(Nothing, Nothing)
    End Sub


    ' *********************************************************************************
    ' Propriedades Públicas
    ' *********************************************************************************


    ''' <summary>
    ''' Se o valor é 'True' activa o template do aviso de alteração
    ''' Se o valor é 'False' repõe o template de origem
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsInEditMode() As Boolean
        Set(ByVal value As Boolean)
            ' Goes through the same paint routines as user edits, so setting this property raises
            ' IsInEditModeChanged and may run the external action.
            If value = True Then
                PaintWarningControl(Nothing, Nothing)
            Else
                PaintWarningControlToOriginalColor(Nothing, Nothing)
            End If
        End Set
        Get
            Return _IsInEditMode
        End Get
    End Property

    ''' <summary>
    ''' Define a acção a executer quando o estado das dirties se altera
    ''' </summary>
    ''' <param name="action"></param>
    ''' <remarks></remarks>
    Public Sub SetExternalActionToDirtyChanged(ByVal action As Action)
        _dirtyChangedExternalAction = action
    End Sub


    ' *********************************************************************************
    ' Métodos Privados
    ' *********************************************************************************


    ''' <summary>
    ''' Coloca o botão com o template de aviso de alteração
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PaintWarningControl(ByVal sender As Object, ByVal e As EventArgs)
        ' State and event are updated before the gCtrl and gEnabled checks, so listeners are told
        ' even when nothing is repainted.
        _IsInEditMode = True

        RaiseEvent IsInEditModeChanged(True)

        If gCtrl Is Nothing Then Exit Sub
        If gEnabled = False Then Exit Sub

        ' alterar template
        ' Built from the original template, so repeated edits add the warning style only once.
        gCtrl.CustomTemplate = String.Join(" ", gWOriginalStyle, gWStyle)
        Styler.ForceApply(gCtrl)

        ' acção adicional externa
        If _dirtyChangedExternalAction IsNot Nothing Then
            _dirtyChangedExternalAction.Invoke()
        End If
    End Sub

    ''' <summary>
    ''' Quando ao salvar os dados a informação é coloca os botões com a cor original
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PaintWarningControlToOriginalColor(ByVal sender As Object, ByVal e As EventArgs)
        _IsInEditMode = False

        RaiseEvent IsInEditModeChanged(False)

        ' Unlike painting, the reset ignores gEnabled, so the original template is always restored
        ' when a button is set.
        If gCtrl Is Nothing Then Exit Sub

        ' repor template original
        gCtrl.CustomTemplate = gWOriginalStyle
        Styler.ForceApply(gCtrl)

        ' acção adicional externa
        If _dirtyChangedExternalAction IsNot Nothing Then
            _dirtyChangedExternalAction.Invoke()
        End If
    End Sub

    ''' <summary>
    ''' Percorre a colecção de controlos e aplica os triggers a cada um
    ''' </summary>
    ''' <param name="ctrl"></param>
    ''' <remarks></remarks>
    Private Sub SearchHandlersToSetIfDirty(ByVal ctrl As Control.ControlCollection)
        ' Each child is hooked, then its own children are searched, so nested containers are
        ' covered at any depth.
        For Each lCtrl As Control In ctrl
            SearchHandlersToSetIfDirty(lCtrl)
            If lCtrl.HasChildren = True Then SearchHandlersToSetIfDirty(lCtrl.Controls)
        Next
    End Sub

    ''' <summary>
    ''' Aplica um trigger ao controlo actual
    ''' </summary>
    ''' <param name="ct"></param>
    ''' <remarks></remarks>
    Private Sub SearchHandlersToSetIfDirty(ByVal ct As Control)
        ' The type tests are separate Ifs, so a control that passes more than one of them gets
        ' every matching handler.
        If TypeOf ct Is TextBox Then
            AddHandler CType(ct, TextBox).KeyPress, AddressOf PaintWarningControl
            ' The Contains check keeps the list free of duplicates, but AddHandler runs on every
            ' call.
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is MaskedTextBox Then
            AddHandler CType(ct, MaskedTextBox).KeyPress, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is ComboBox Then
            AddHandler CType(ct, ComboBox).SelectedValueChanged, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is DateTimePicker Then
            AddHandler CType(ct, DateTimePicker).ValueChanged, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is CheckBox Then
            AddHandler CType(ct, CheckBox).CheckedChanged, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is RadioButton Then
            AddHandler CType(ct, RadioButton).CheckedChanged, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is DataGridView Then
            ' Fires when a cell edit ends, whether or not the value changed.
            AddHandler CType(ct, DataGridView).CellEndEdit, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is CheckedListBox Then
            AddHandler CType(ct, CheckedListBox).ItemCheck, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If

        If TypeOf ct Is ListBox Then
            AddHandler CType(ct, ListBox).Click, AddressOf PaintWarningControl
            If gWatchedCtrls.Contains(ct) = False Then gWatchedCtrls.Add(ct)
        End If
    End Sub

    ''' <summary>
    ''' Remove o state aware
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Disable()
        If gWatchedCtrls Is Nothing Then Exit Sub

        ' Must list the same control types and events as SearchHandlersToSetIfDirty. Any pair
        ' missing here stays attached.
        For Each ct As Control In gWatchedCtrls
            If TypeOf ct Is TextBox Then
                RemoveHandler CType(ct, TextBox).KeyPress, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is MaskedTextBox Then
                RemoveHandler CType(ct, MaskedTextBox).KeyPress, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is ComboBox Then
                RemoveHandler CType(ct, ComboBox).SelectedValueChanged, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is DateTimePicker Then
                RemoveHandler CType(ct, DateTimePicker).ValueChanged, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is CheckBox Then
                RemoveHandler CType(ct, CheckBox).CheckedChanged, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is RadioButton Then
                RemoveHandler CType(ct, RadioButton).CheckedChanged, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is DataGridView Then
                RemoveHandler CType(ct, DataGridView).CellEndEdit, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is CheckedListBox Then
                RemoveHandler CType(ct, CheckedListBox).ItemCheck, AddressOf PaintWarningControl
            End If

            If TypeOf ct Is ListBox Then
                RemoveHandler CType(ct, ListBox).Click, AddressOf PaintWarningControl
            End If
        Next
    End Sub

    ''' <summary>
    ''' Relança o state aware
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Enable()
        ' Reattaches handlers using the controls remembered in gWatchedCtrls, mirroring Disable.
        For Each ct As Control In gWatchedCtrls
            If ct.Controls.Count = 0 Then
                SearchHandlersToSetIfDirty(ct)
            Else
                SearchHandlersToSetIfDirty(ct.Controls)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Liberta o control 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CleanWarningControl()
        If gCtrl Is Nothing Then Exit Sub

        ' Detaches before dropping the reference, so later clicks no longer reach this object.
        RemoveHandler gCtrl.Click, AddressOf PaintWarningControlToOriginalColor
        gCtrl = Nothing
    End Sub

    ''' <summary>
    ''' Remove todos os handlers restantes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisposeHandlers()
        ' IsInEditModeChangedEvent is the event's backing delegate. It is Nothing when there are
        ' no subscribers.
        If IsInEditModeChangedEvent Is Nothing Then Exit Sub

        ' GetInvocationList returns a separate array, so removing handlers inside the loop is
        ' allowed.
        For Each ctHandler As [Delegate] In IsInEditModeChangedEvent.GetInvocationList
            RemoveHandler IsInEditModeChanged, CType(ctHandler, IsInEditModeChangedEventHandler)
        Next
    End Sub


    ' *********************************************************************************
    ' Dispose
    ' *********************************************************************************


    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Disable must run before gWatchedCtrls is set to Nothing, because it walks that
                ' list.
                Me.Disable()
                Me.CleanWarningControl()
                Me.DisposeHandlers()
                Me.gWatchedCtrls = Nothing
            End If
        End If
        ' Set even when disposing is False, so any later call does nothing.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
