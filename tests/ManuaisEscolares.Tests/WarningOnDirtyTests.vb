Imports System.Reflection
Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit
Imports SWF = System.Windows.Forms

Public Class WarningOnDirtyTests

    <Fact>
    Public Sub EditarMarcaOBotaoGravarClicarRepoeEPreencherFicaCalado()
        Dim Janela As New Form
        Dim Painel As New Panel
        Dim Titulo As New TextBox, Ativo As New CheckBox, Ano As New ComboBox
        Painel.Controls.AddRange({Titulo, Ativo, Ano})
        ' The button's base template is "Gravar"; while the form is dirty, " AlertGravar" is added
        ' to it.
        Dim Gravar As New Button With {.CustomTemplate = "Gravar"}
        Janela.Controls.AddRange({Painel, Gravar})
        Janela.Show()
        Dim Cor = Gravar.BackColor
        Dim Aviso As New WarningOnDirty
        Dim Estados As New List(Of Boolean)
        AddHandler Aviso.IsInEditModeChanged, Sub(v) Estados.Add(v)
        Aviso.SetWarningControl(Gravar)
        ' The handlers also reach the controls inside Painel, because Titulo, Ativo and Ano are
        ' not direct children of the window.
        Aviso.SetControlsToHandlerWhenDirty(Janela)

        ' Como JEditarManualGeral.PopulateForm: os campos enchem-se com os avisos desligados.
        Aviso.SetWarningsToEnableTo(False)
        ' While warnings are off, filling all three fields changes neither the colour nor the
        ' template.
        Aviso.SetOriginalWarningControlTemplate()
        Titulo.Text = "Matemática"
        Ativo.Checked = True
        Ano.Items.Add("7.º ano")
        Ano.SelectedIndex = 0
        Aviso.SetWarningsToEnableTo(True)
        Assert.Equal({Cor.ToArgb, "Gravar"}, {Gravar.BackColor.ToArgb, Gravar.CustomTemplate})

        ' Duas teclas: o aviso entra uma só vez no template.
        For Each Letra In "xy"
            ' After two keys, " AlertGravar" appears only once in the template.
            GetType(SWF.Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Titulo, {New SWF.KeyPressEventArgs(Letra)})
        Next
        Assert.NotEqual(Cor, Gravar.BackColor)
        Assert.Equal("Gravar AlertGravar", Gravar.CustomTemplate)
        Assert.True(Aviso.IsInEditMode AndAlso Estados.Last)

        ' Clicking the warning button restores the colour and the template and ends edit mode.
        Ecra.Clica(Gravar)
        Assert.Equal({Cor.ToArgb, "Gravar"}, {Gravar.BackColor.ToArgb, Gravar.CustomTemplate})
        Assert.False(Aviso.IsInEditMode OrElse Estados.Last)

        ' A CheckBox change marks the form dirty again, just as typing did.
        Ativo.Checked = False
        Assert.NotEqual(Cor, Gravar.BackColor)
        Assert.True(Estados.Last)
        Aviso.Dispose()
        Janela.Dispose()
    End Sub

End Class
