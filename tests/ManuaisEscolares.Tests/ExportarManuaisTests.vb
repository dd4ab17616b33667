Imports System.IO
Imports ManuaisEscolares
Imports NPOI.HSSF.UserModel
Imports Xunit

Public Class ExportarManuaisTests

    ' Três exemplares em duas escolas; o da segunda escola fica não ativo (como o ecrã o mostra).
    Private Function Prepara() As TabManuaisEscolares
        ' Two copies share title and ISBN but belong to schools 1 and 2; the third is a different
        ' manual at school 1.
        BaseDados.Limpa()
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 1, 8, 12.5)
        BaseDados.NovoManual("Matemática 7", "978-1", "Matemática", 2, 8, 13)
        BaseDados.NovoManual("Português 8", "978-2", "Português", 1, 9, 15)
        ' Only the school-2 copy becomes inactive, which lets options 1 and 2 return different
        ' subsets.
        BaseDados.Executa("UPDATE ident.ManualEscolarAnoLetivo SET Ativo = false WHERE Fk_EscolaAgrupamento = 2")
        ' Removing an old export makes the `File.Exists` check after a close without saving
        ' meaningful.
        If File.Exists(Ficheiro) Then File.Delete(Ficheiro)
        Return Ecra.Manuais(Ecra.Abre())
    End Function

    Private ReadOnly Property Ficheiro As String
        Get
            ' Uses the same configured downloads folder the application writes to, under the fixed
            ' name Manuais.xls.
            Return Path.Combine(Environment.CurrentDirectory, Configuration.ConfigurationManager.AppSettings("PastaDownloads"), "Manuais.xls")
        End Get
    End Property

    ' "E", escolhe a opção, "G"; devolve as linhas da folha "Manuais" lidas com NPOI.
    Private Function Exporta(Tab As TabManuaisEscolares, Opcao As Integer) As List(Of String())
        Ecra.Clica(Tab.btExportar)
        Dim Jan = Ecra.Aberta(Of JExportarManual)()
        ' Index 0 is expected to export everything, 1 only active copies and 2 only inactive ones,
        ' as the two tests below check.
        Jan.cmbAtivos.SelectedIndex = Opcao
        Ecra.Clica(Jan.btGravar)
        ' Saving closes the export window, so the file is expected to be complete once the window
        ' is gone.
        Assert.Null(Ecra.Aberta(Of JExportarManual)())
        Using F = File.OpenRead(Ficheiro)
            Dim Folha = New HSSFWorkbook(F).GetSheet("Manuais")
            ' `LastRowNum` is zero-based, so the range takes it plus one rows; each cell is read
            ' back as its text, for example the price as "12,5".
            Return Enumerable.Range(0, Folha.LastRowNum + 1).Select(Function(i) Folha.GetRow(i).Cells.Select(Function(c) c.ToString()).ToArray()).ToList()
        End Using
    End Function

    <Fact>
    Public Sub ExportarTodosGuardaManuaisXlsComUmaLinhaPorExemplar()
        Dim Tab = Prepara()

        ' Fechar sem "G" não guarda nada.
        Ecra.Clica(Tab.btExportar)
        Ecra.Aberta(Of JExportarManual)().Close()
        ' Processes pending events so that the close has fully run before the file check.
        Ecra.Processa()
        Assert.False(File.Exists(Ficheiro))

        Dim Linhas = Exporta(Tab, 0)
        Assert.Equal({"Titulo", "Editora", "ISBN", "Disciplina", "Preço", "Autores", "Código", "Ano", "Escola", "Ativo", "Profissional", "Recorrente", "Stock"}, Linhas(0))
        ' Header plus three copies: the two `Matemática 7` copies give separate rows, so rows
        ' follow copies, not titles.
        Assert.Equal(4, Linhas.Count)
        Assert.Equal({"Matemática 7", "Editora", "978-1", "Matemática", "12,5", "Autores", "C1", "7.º ano", "Escola Básica da Vila", "Sim", "Não", "Não", "0"}, Linhas(1))
        ' Columns 8 and 9 are school and active; the second copy shows its school and "Não".
        Assert.Equal({"Escola Básica e Secundária do Monte", "Não"}, Linhas(2).Skip(8).Take(2))
        Assert.Equal({"Português 8", "8.º ano", "Sim"}, {Linhas(3)(0), Linhas(3)(7), Linhas(3)(9)})
        Ecra.FechaTudo()
    End Sub

    <Fact>
    Public Sub AtivosENaoAtivosSeguemOAtivoDoExemplar()
        Dim Tab = Prepara()

        Dim Ativos = Exporta(Tab, 1)
        ' Option 1 keeps the two active copies, both at school 1, and drops the inactive school-2
        ' copy.
        Assert.Equal({"Escola Básica da Vila", "Escola Básica da Vila"}, Ativos.Skip(1).Select(Function(l) l(8)))

        Dim NaoAtivos = Exporta(Tab, 2)
        Assert.Equal({"Escola Básica e Secundária do Monte"}, NaoAtivos.Skip(1).Select(Function(l) l(8)))
        ' Column 9 confirms that the inactive subset is built from each copy's own active flag.
        Assert.Equal("Não", NaoAtivos(1)(9))
        Ecra.FechaTudo()
    End Sub

End Class
