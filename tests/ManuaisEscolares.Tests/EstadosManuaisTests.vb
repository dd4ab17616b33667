Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares
Imports Xunit

Public Class EstadosManuaisTests

    ' "C" no separador Manuais, com os estados Bom e Danificado na base.
    Private Function AbreEstados() As JConfEstadosManuais
        ' The `Bom` row is expected to get ID 1 after the reset; the log text and the `Fk_Estado =
        ' 1` loan in the other test both rely on that.
        BaseDados.Limpa()
        BaseDados.Executa("INSERT INTO sase.EstadoManual (Descricao, Activo) VALUES ('Bom', true), ('Danificado', true)")
        Ecra.Clica(Ecra.Manuais(Ecra.Abre()).btEstados)
        Return Ecra.Aberta(Of JConfEstadosManuais)()
    End Function

    Private Function Caixa(Jan As JConfEstadosManuais, Descricao As String) As TextBox
        ' Finds the TextBox embedded in each row's description column by its text. `Single` throws
        ' when no row or more than one row matches, so two rows with the same description break
        ' the lookup.
        Return Jan.LVEstados.Items.Cast(Of ListViewItem).Select(Function(i) CType(CType(i.SubItems(Jan.cDescricao.Index), ListViewItem.ListViewSubControlItem).Control, TextBox)).Single(Function(t) t.Text = Descricao)
    End Function

    Private Function Estados() As String
        ' Ordering inside `string_agg` makes the comma list deterministic, for example
        ' "Estragado,Novo", whatever order the rows were inserted in.
        Return CStr(BaseDados.Valor("SELECT string_agg(Descricao, ',' ORDER BY Descricao) FROM sase.EstadoManual"))
    End Function

    <Fact>
    Public Sub AcrescentarRenomearApagarEGravarGuardaOsEstadosDoEcra()
        Dim Jan = AbreEstados()

        Ecra.Clica(Jan.btNovoEstado)
        ' A new row starts with empty text, which is how `Caixa(Jan, "")` finds it; Enter commits
        ' the typed description.
        Ecra.EscreveEnter(Caixa(Jan, ""), "Novo")
        Ecra.Clica(Caixa(Jan, "Danificado"))
        Ecra.EscreveEnter(Caixa(Jan, "Danificado"), "Estragado")

        Ecra.Clica(Caixa(Jan, "Bom"))
        Ecra.Clica(Jan.btnApagaEstado)
        Assert.Equal("Apagar Registo seleccionado ?", Ecra.Mensagem())
        Ecra.Responde(True)
        ' Deleting writes to the database at once, while the rename and the new row are still only
        ' on screen; so only `Danificado` is stored at this point.
        Assert.Equal("Danificado", Estados())
        ' The log keeps the deleted row's former values as its initial value.
        Assert.Equal("Estado com ID 1, descricao Bom, ativo.", BaseDados.Valor("SELECT ValorInicial FROM sase.Log WHERE DescricaoLog = 'GESTÃO STOCKS APAGAR ESTADO MANUAL ESCOLAR'"))

        ' O estado apagado não volta com o "G".
        Ecra.Clica(Jan.btGravar)
        ' Saving closes the window and stores the rows shown on screen; `Bom` is gone from the
        ' screen, so it is not written back.
        Assert.Equal("Gravação Completa", Ecra.Mensagem())
        Assert.Null(Ecra.Aberta(Of JConfEstadosManuais)())
        Assert.Equal("Estragado,Novo", Estados())
        Ecra.FechaTudo()
    End Sub

    <Fact>
    Public Sub ApagarPedeSelecaoERecusaEstadoUsadoNumEmprestimo()
        Dim Jan = AbreEstados()
        ' A loan row that points at state 1 makes `Bom` a state in use.
        BaseDados.Executa("INSERT INTO sase.ManualEscolarAluno (Fk_Estado) VALUES (1)")

        Ecra.Clica(Jan.btnApagaEstado)
        ' Pressing delete with no row selected only shows a warning.
        Assert.Equal("Selecione o estado a apagar!", Ecra.Mensagem())

        Ecra.Clica(Caixa(Jan, "Bom"))
        Ecra.Clica(Jan.btnApagaEstado)
        Ecra.Responde(True)
        ' The deletion is refused even after answering yes: both states stay, nothing is logged
        ' and the list still shows two rows.
        Assert.Equal("Bom,Danificado", Estados())
        Assert.Equal(0L, BaseDados.Valor("SELECT count(*) FROM sase.Log"))
        Assert.Equal(2, Jan.LVEstados.Items.Count)
        Ecra.FechaTudo()
    End Sub

End Class
