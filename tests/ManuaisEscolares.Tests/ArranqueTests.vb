Imports ManuaisEscolares
Imports Xunit

Public Class ArranqueTests

    <Fact>
    Public Sub OArranqueAbreOSeparadorManuaisComOsManuaisDaBase()
        BaseDados.Limpa()
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 7)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 8)

        ' Builds the window the way the program starts, from its startup data, so the manuals must
        ' already be listed when it returns.
        Dim Janela = Program.CriaJanela(Program.DadosDaJanela())
        Dim SubTab = Janela.Controls.OfType(Of SubTabManuais).Single

        Dim Titulos = SubTab.TabManuaisEscolares1.LV_ManuaisEsc.Items.Cast(Of Gizmox.WebGUI.Forms.ListViewItem).Select(Function(x) x.SubItems(0).Text).ToList
        Assert.Equal({"Matemática 7", "Português 8"}, Titulos)
        ' The loadedMan flag shows that the subtab did its loading during creation.
        Assert.True(SubTab.loadedMan)
        Janela.Dispose()
    End Sub

End Class
