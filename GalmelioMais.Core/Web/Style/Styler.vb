' Parte do GalmelioMais.Core.Web: Styler, que aplicava os skins (CustomTemplate) dos controlos. Sem os desenhos
' dos skins o aspeto é o simples; só o aviso "AlertGravar" (WarningOnDirty) se mostra, pintando o botão.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports Gizmox.WebGUI.Common.Interfaces
Imports SWF = System.Windows.Forms

Namespace GalmelioMais.Core.Web.Style

    Public NotInheritable Class Styler

        ''' <summary>A cor de fundo de um controlo antes de ser marcado com AlertGravar.</summary>
        Private Class CorOriginal
            Public Cor As Color
        End Class

        Private Shared ReadOnly Marcados As New ConditionalWeakTable(Of SWF.Control, CorOriginal)
        Private Shared ReadOnly CorAlerta As Color = Color.Orange

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Volta a aplicar o skin do controlo. Com "AlertGravar" no CustomTemplate o fundo fica cor de laranja;
        ''' sem ele volta a cor que tinha. Botões de grelha sem texto (skins só com ícone) recebem uma letra.
        ''' </summary>
        Public Shared Sub ForceApply(ctrl As SWF.Control)
            Dim skin = TryCast(ctrl, ITemplatedControl)
            If skin Is Nothing Then Return
            Dim template As String = If(skin.CustomTemplate, "")

            Dim original As CorOriginal = Nothing
            Dim marcado As Boolean = Marcados.TryGetValue(ctrl, original)
            If Regex.IsMatch(template, "(^|\s)AlertGravar(\s|$)") Then
                If Not marcado Then
                    Marcados.Add(ctrl, New CorOriginal With {.Cor = ctrl.BackColor})
                    ctrl.BackColor = CorAlerta
                End If
            ElseIf marcado Then
                Marcados.Remove(ctrl)
                ctrl.BackColor = original.Cor
            End If

            If TypeOf ctrl Is SWF.ButtonBase AndAlso ctrl.Text = "" Then
                If template.Contains("EditOnGrid") Then
                    ctrl.Text = "..."
                ElseIf template.Contains("BtApagar") Then
                    ctrl.Text = "X"
                End If
            End If
        End Sub

    End Class

End Namespace
