Imports System.IO
Imports System.Windows.Forms
Imports Gizmox.WebGUI.Common
Imports ManuaisEscolares
Imports Xunit
Imports LVItem = Gizmox.WebGUI.Forms.ListViewItem

Public Class ImportarManuaisTests
    Implements IDisposable

    ''' <summary>
    ''' `WebHost.FileChooser` is shared and replaced in `Carrega`, so the original is kept here and
    ''' put back in `Dispose`.
    ''' </summary>
    Private ReadOnly EscolhaAntes As Interfaces.IFileChooser = WebHost.FileChooser
    ''' <summary>
    ''' Each test instance gets its own uniquely named temp folder for the files it writes;
    ''' `Dispose` deletes it recursively.
    ''' </summary>
    Private ReadOnly Pasta As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))).FullName

    ''' <summary>
    ''' Header plus two "N.º Ano - Disciplina" lines; the prices "€ 12,50" and "10.90" cover a
    ''' currency sign, a comma and a dot as decimal separator.
    ''' </summary>
    Private Const Regular As String = "Ano / Disciplina;Título;ISBN;Autores;Editora;Preço" & vbLf &
        "7.º Ano - Matemática;Matemática 7;978-71;Ana Silva;Exemplo;€ 12,50" & vbLf &
        "7.º Ano - Português;Português 7;978-72;Rui Costa;Exemplo;10.90"

    ' Profissional: a 2.ª linha tem um preço inválido; a 3.ª está malformada (aspas) e é saltada.
    Private Const Profissional As String = "Física;;978-91;Física 10-12;Exemplo;Ana Silva;15,00" & vbLf &
        "História;;978-92;História 10-12;Exemplo;Eva Lopes;9.95" & vbLf &
        "Biologia;;978-93;Biologia 10-12;Exemplo;Rui Costa;abc" & vbLf &
        "Inglês;;978-94;""Inglês"" 10;Exemplo;Rui Costa;8,00"

    <Fact>
    Public Sub ImportaCsvParaAsEscolasMarcadasEReimportarAtualiza()
        BaseDados.Limpa()
        Dim Janela = Abre()
        ' Imports into schools 2 and 3 only.
        Importa(Janela, Ficheiro("lista.csv", Regular), 2, 3)
        Assert.Equal({"Matemática 7|7.º ano", "Português 7|7.º ano"},
                     Manuais(Janela).LV_ManuaisEsc.Items.Cast(Of LVItem).Select(Function(x) x.SubItems(0).Text & "|" & x.SubItems(3).Text))
        ' Two manuals times two schools gives 4 year rows; 2024 is the school year the save prompt
        ' calls 2024/2025.
        Assert.Equal(4L, Valor("SELECT count(*) FROM ident.ManualEscolarAnoLetivo WHERE Fk_AnoEscolar = 8 AND AnoLectivo = 2024 AND Fk_EscolaAgrupamento IN (2, 3)"))
        ' The log stores the whole uploaded file, so its stored length equals the file size on
        ' disk, BOM included.
        Assert.Equal(New FileInfo(Ficheiro("lista.csv", Regular)).Length, CLng(Valor("SELECT length(Ficheiro) FROM sase.Log WHERE NomeFicheiro = 'lista.csv'")))

        ' Re-importing the same ISBNs with a new first price must update the existing rows, not
        ' add to them.
        Importa(Janela, Ficheiro("lista.csv", Regular.Replace("€ 12,50", "13,00")), 2, 3)
        Assert.Equal(2L, Valor("SELECT count(*) FROM ident.ManualEscolar"))
        Assert.Equal(4L, Valor("SELECT count(*) FROM ident.ManualEscolarAnoLetivo"))
        ' Two rows at price 13: one manual at each of the two schools.
        Assert.Equal(2L, Valor("SELECT count(*) FROM ident.ManualEscolarAnoLetivo WHERE Preco = 13"))
    End Sub

    <Fact>
    Public Sub ProfissionalDaTresAnosPorLinhaEMostraAsLinhasInvalidas()
        BaseDados.Limpa()
        Dim Imp = AbreImportar()
        Clica(Imp.rdProfissional)
        ' The Profissional option is chosen before loading, so the file is read with that layout.
        Carrega(Imp, Imp.btImportar, Ficheiro("prof.csv", Profissional))

        ' Each valid line expands into years 10, 11 and 12, so two lines give six rows. `978-93`
        ' appears once with no year because its price is invalid, and `978-94` is missing because
        ' its quotes make the line malformed.
        Assert.Equal({"978-91|10", "978-91|11", "978-91|12", "978-92|10", "978-92|11", "978-92|12", "978-93|"}, Linhas(Imp))
        Dim Errada = Imp.LV_Manuais.Items.Cast(Of LVItem).Last
        ' The invalid row is painted red and its selection control is disabled, so it cannot be
        ' picked for saving.
        Assert.Equal(Drawing.Color.Red, Errada.BackColor)
        Assert.False(CType(Errada.SubItems(0), LVItem.ListViewSubControlItem).Control.Enabled)
        Assert.Contains("O Manual 'Biologia 10-12', tem preço abc inválido", Aberta(Of JErrosProgressBar)().txtErros.Text)
        Assert.Contains("A linha 4 do ficheiro não é válida e não foi importada", Aberta(Of JErrosProgressBar)().txtErros.Text)

        Clica(Imp.chkSeleccionar)
        ' Checks only the first school in the list.
        Imp.chkLstEscolas.SetItemChecked(0, True)
        Clica(Imp.btGravar)
        Responde(True)
        ' Only the six valid rows are saved, as Profissional and under year IDs 14 to 16; the
        ' invalid `978-93` row is not saved.
        Assert.Equal(6L, Valor("SELECT count(*) FROM ident.ManualEscolarAnoLetivo WHERE Profissional = 1 AND Fk_AnoEscolar IN (14, 15, 16)"))
    End Sub

    <Fact>
    Public Sub RegularComAnoDesconhecidoEGravadoComoProfissional()
        BaseDados.Limpa()
        Dim Imp = AbreImportar()
        ' O 13.º ano não existe: a linha fica inválida, não passa a 10.º, 11.º e 12.º.
        Carrega(Imp, Imp.btImportar, Ficheiro("lista.csv", Regular & vbLf & "10.º Ano - Física;Física 10;978-10;Rui Costa;Exemplo;15,00" & vbLf &
                                                   "13.º Ano - Química;Química 13;978-13;Eva Lopes;Exemplo;9,00"))
        ' Regular lines take their year from the "N.º Ano" prefix, and year 13 is still listed
        ' even though it is invalid.
        Assert.Equal({"978-71|7", "978-72|7", "978-10|10", "978-13|13"}, Linhas(Imp))
        Assert.Contains("O Manual 'Química 13', o ano escolar 13 não é válido", Aberta(Of JErrosProgressBar)().txtErros.Text)

        ' Gravado como Profissional: o 10.º ano fica Profissional, mesmo depois de manuais do 7.º ano.
        Clica(Imp.rdProfissional)
        Clica(Imp.chkSeleccionar)
        Imp.chkLstEscolas.SetItemChecked(0, True)
        Clica(Imp.btGravar)
        Responde(True)
        ' Saving as Profissional stores the 10.º-year manual as 14 with flag 1, while the 7.º-year
        ' manuals stay 8 with flag 0; results come back in the order of the ISBN list.
        Assert.Equal("14:1|8:0|8:0", String.Join("|", From x In {"978-10", "978-71", "978-72"} Select Valor("SELECT Fk_AnoEscolar || ':' || Profissional FROM ident.ManualEscolarAnoLetivo a JOIN ident.ManualEscolar m ON m.Pk_ManualEscolar = a.Fk_ManualEscolar WHERE m.Isbn = @p0", x)))
    End Sub

    <Fact>
    Public Sub ExcelComAsMesmasLinhasDaAMesmaLista()
        BaseDados.Limpa()
        Dim Imp = AbreImportar()
        Clica(Imp.rdProfissional)
        ' Três linhas de títulos (saltadas no Profissional), a 1.ª só com uma célula e a 2.ª vazia (não fica
        ' gravada na folha); a coluna 1 vazia também não.
        Dim Folha = ("Manuais" & vbLf & vbLf & "Disciplina;Código;ISBN;Título;Editora;Autores;Preço" & vbLf & Profissional).Split(CChar(vbLf)).Take(6)
        ' Builds the same sheet in both the legacy (.xls) and the OOXML (.xlsx) format.
        For Each Ext In {"xls", "xlsx"}
            ' The cast gives both branches of `If` the common `IWorkbook` type.
            Dim Livro As NPOI.SS.UserModel.IWorkbook = If(Ext = "xls", CType(New NPOI.HSSF.UserModel.HSSFWorkbook, NPOI.SS.UserModel.IWorkbook), New NPOI.XSSF.UserModel.XSSFWorkbook)
            Dim Sh = Livro.CreateSheet("Manuais")
            For r = 0 To Folha.Count - 1
                ' Skipping the empty string leaves a gap in the row numbers, because rows are
                ' created at index r.
                If Folha(r) = "" Then Continue For
                Dim Campos = Folha(r).Split(";"c)
                Dim Linha = Sh.CreateRow(r)
                For c = 0 To Campos.Length - 1
                    ' Empty fields get no cell at all, so column 1 (the empty Código field) does
                    ' not exist in any data row.
                    If Campos(c) <> "" Then Linha.CreateCell(c).SetCellValue(Campos(c))
                Next
            Next
            Dim Caminho = Path.Combine(Pasta, "prof." & Ext)
            Using F = File.Create(Caminho) : Livro.Write(F) : End Using
            Carrega(Imp, Imp.btImportarExcel, Caminho)
            ' Both workbooks must yield exactly the list produced from the CSV in the other test.
            Assert.Equal({"978-91|10", "978-91|11", "978-91|12", "978-92|10", "978-92|11", "978-92|12", "978-93|"}, Linhas(Imp))
        Next
    End Sub

    <Fact>
    Public Sub RecusaOutrosFicheirosEGravarSemManuaisOuEscolas()
        BaseDados.Limpa()
        Dim Imp = AbreImportar()
        Carrega(Imp, Imp.btImportar, Ficheiro("lista.txt", Regular))
        ' The CSV button refuses a .txt file.
        Assert.Equal("São permitidos apenas Ficheiros do tipo CSV", Mensagem())
        Carrega(Imp, Imp.btImportarExcel, Ficheiro("lista.csv", Regular))
        Assert.Equal("São permitidos apenas Ficheiros do tipo Excel", Mensagem())
        ' The Excel button refuses a .csv file, and neither refusal loads any rows.
        Assert.Empty(Imp.LV_Manuais.Items)

        Carrega(Imp, Imp.btImportar, Ficheiro("lista.csv", Regular))
        Clica(Imp.btGravar)
        Responde(True)
        ' With rows loaded but none selected, saving reports that there is nothing to import.
        Assert.Equal("Não há nada a importar", Mensagem())
        Clica(Imp.chkSeleccionar)
        Clica(Imp.btGravar)
        Responde(True)
        ' With rows selected but no school checked, saving asks for a school, and nothing reaches
        ' the database.
        Assert.Equal("Indique no minimo uma escola para os manuais selecionados", Mensagem())
        Assert.Equal(0L, Valor("SELECT count(*) FROM ident.ManualEscolar"))
    End Sub

    ''' <summary>"I", escolhe o ficheiro com "Csv", marca tudo e as escolas, "G" e "Sim"; o aviso final.</summary>
    Private Sub Importa(Janela As Form, Caminho As String, ParamArray Escolas() As Integer)
        Clica(Manuais(Janela).btImportarMan)
        Dim Imp = Aberta(Of JImportarManuais)()
        Carrega(Imp, Imp.btImportar, Caminho)
        Clica(Imp.chkSeleccionar)
        For i = 0 To Imp.chkLstEscolas.Items.Count - 1
            ' Every school box is set, checked only when its "ID" is in `Escolas`, so checks left
            ' over from an earlier run are cleared.
            Imp.chkLstEscolas.SetItemChecked(i, Escolas.Contains(CInt(CType(Imp.chkLstEscolas.Items(i), DataRowView)("ID"))))
        Next
        Clica(Imp.btGravar)
        ' The prompt text is compared exactly, including the double space before "?".
        Assert.Equal("Deseja Guardar Manuais para o Ano Letivo 2024/2025  ?", Mensagem())
        Responde(True)
        ' The import window is closed before the final "Importação Concluida." notice is read.
        Assert.Null(Aberta(Of JImportarManuais)())
        Assert.Equal("Importação Concluida.", Mensagem())
    End Sub

    Private Function AbreImportar() As JImportarManuais
        Clica(Manuais(Abre()).btImportarMan)
        Return Aberta(Of JImportarManuais)()
    End Function

    ''' <summary>Escolhe o ficheiro no botão e espera que a leitura em segundo plano acabe.</summary>
    Private Sub Carrega(Imp As JImportarManuais, Botao As Control, Caminho As String)
        ' The button then gets this path from the stub instead of a real file dialog.
        WebHost.FileChooser = New Escolha With {.Caminho = Caminho}
        Clica(Botao)
        Dim Fim = Now.AddSeconds(30)
        ' Reading runs in the background with a non-default cursor; this polls until the cursor is
        ' back or 30 seconds pass, pumping events on each loop. After a timeout it returns anyway,
        ' and the assertions that follow fail.
        While Imp.Cursor <> Cursors.Default AndAlso Now < Fim
            Threading.Thread.Sleep(20)
            Processa()
        End While
    End Sub

    Private Function Linhas(Imp As JImportarManuais) As String()
        ' Gives "ISBN|year" for each row, from columns 3 and 2.
        Return Imp.LV_Manuais.Items.Cast(Of LVItem).Select(Function(x) x.SubItems(3).Text & "|" & x.SubItems(2).Text).ToArray
    End Function

    Private Function Ficheiro(Nome As String, Texto As String) As String
        Dim Caminho = Path.Combine(Pasta, Nome)
        ' Written as UTF-8 with a BOM, so the accented text and "€" are stored as UTF-8 bytes.
        File.WriteAllText(Caminho, Texto, New Text.UTF8Encoding(True))
        Return Caminho
    End Function

    Private Class Escolha
        Implements Interfaces.IFileChooser
        Public Caminho As String
        ''' <summary>
        ''' Ignores the title and always returns the preset path.
        ''' </summary>
        Public Function ChooseFile(title As String) As String Implements Interfaces.IFileChooser.ChooseFile
            Return Caminho
        End Function
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Puts the original chooser back before closing forms and deleting the temp folder.
        WebHost.FileChooser = EscolhaAntes
        FechaTudo()
        Directory.Delete(Pasta, True)
    End Sub

End Class
