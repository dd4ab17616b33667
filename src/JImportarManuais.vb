' Loads textbook records from a CSV or Excel file the user picks, lists them with a checkbox per
' row, and saves the checked ones for the schools checked in a second list. A button click stores
' its Tag ("CSV" or "Excel") on the file dialog. FileOk checks the file extension and starts an
' async task that runs Iniciar in the background, then PreencheLV when it finishes. Iniciar hands
' the file to ImportarManuaisCSV or ImportarDeExcel; both parse rows with the same two validators
' and leave the result in lst and the messages in ErrosImportar. The save button asks for
' confirmation, and ConfirmaImportar sends the checked manuals and schools to the service, logs
' the uploaded file and sets Guardado and Sucesso. PopulateForm has to run first, as it sets the
' school year, the user data and the two form heights.
Imports ManuaisEscolares.Services
Imports System.IO
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Resources
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports ManuaisEscolares.Models



Public Class JImportarManuais
    Inherits GalmelioMais.Core.Web.FormBase

    ''' <summary>
    ''' Service used only by ConfirmaImportar to save the selected manuals.
    ''' </summary>
    Dim sManuais As New ManuaisGeral
    ''' <summary>
    ''' Replaced as a whole at the end of each import. PreencheLV builds the rows from it, so its
    ''' order is the row order on screen.
    ''' </summary>
    Public lst As New List(Of Models.Manual)
    Public DTTipos As New DataTable
    ''' <summary>
    ''' Guardado and Sucesso are set only in ConfirmaImportar: both are True after a save with no
    ''' errors, and Guardado is True with Sucesso False when the service returned errors.
    ''' </summary>
    Public Guardado As Boolean = False
    Public Sucesso As Boolean = False
    ''' <summary>
    ''' Iniciar clears this at each start and fills it with the message and stack trace of any
    ''' exception from the import. PreencheLV shows it together with ErrosImportar.
    ''' </summary>
    Public _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' Counts rows read, including malformed CSV lines and the rows the Excel importer skips at the
    ''' start. Header rows skipped through Continue While are not counted, because the jump bypasses
    ''' the increment at the end of the loop.
    ''' </summary>
    Dim totalLidas As Integer = 0
    Dim totalProcessadas As Integer = 0
    Public ErrosImportar As String = ""
    Dim DTEscolas As DataTable
    ''' <summary>
    ''' Maps school id to display name as returned by the service. Entries with an empty name are
    ''' not copied into DTEscolas.
    ''' </summary>
    Dim DicEscolas As Dictionary(Of Integer, String)
    Dim AnoLetivo As Integer
    ''' <summary>
    ''' AlturaOriginal is the designed height. AlturaAlterada is that height minus the school list,
    ''' used whenever the list is hidden.
    ''' </summary>
    Dim AlturaOriginal As Integer
    Dim AlturaAlterada As Integer
    Dim dirtyWarning As New WarningOnDirty
    Dim AnoLetivoTexto As String = ""
    ''' <summary>
    ''' Built in PopulateForm as "ip » username" and passed to the save service.
    ''' </summary>
    Dim NomeUtilizadorParaLOGS As String = ""

    Dim AnoEconomico As Integer
    Dim Prog As TipoPrograma

    Dim Ip As String = ""
    Dim Username As String = ""


    Public Sub PopulateForm(ByVal Programa As TipoPrograma, ByVal anoLetivo As Integer, ByVal AnoEconomico As Integer, ByVal AnoLetivoTexto As String, ByVal Ip As String, ByVal Username As String)
        ' Warnings stay off while the fields below are set and are turned back on as the last
        ' step.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()
        Me.AnoLetivo = anoLetivo
        Me.AnoLetivoTexto = AnoLetivoTexto
        Me.Ip = Ip
        Me.Username = Username
        Me.NomeUtilizadorParaLOGS = Ip & " » " & Username
        Me.AnoEconomico = AnoEconomico
        Me.Prog = Programa
        ' The form opens shrunk by the school list's height. For example, a 600 px form with a 150
        ' px list opens at 450, and PreencheLV restores 600 only when an import yields rows.
        AlturaOriginal = Me.Height
        AlturaAlterada = AlturaOriginal - Me.chkLstEscolas.Height
        Me.Height = AlturaAlterada

        dirtyWarning.SetWarningsToEnableTo(True)
    End Sub

    ''' <summary>
    ''' Rebuilds DTEscolas from scratch at each call as a two-column table (ID, Valor), the shape
    ''' FillChkLstEscolas binds to.
    ''' </summary>
    Private Sub CreateDataSourceEscolas()
        Me.Cursor = Cursors.WaitCursor
        Dim sEscolas As New Escolas
        Me.DTEscolas = New DataTable

        Me.DTEscolas.Columns.Add("ID", GetType(System.Int32))
        Me.DTEscolas.Columns.Add("Valor", GetType(String))

        Me.DicEscolas = sEscolas.DaDicIdNomeEscolaAgrupamento(True)

        For Each P As KeyValuePair(Of Integer, String) In DicEscolas
            If P.Value = "" Then
                Continue For
            End If
            Me.DTEscolas.Rows.Add(P.Key, P.Value)
        Next

        ' Marks the freshly added rows as unchanged.
        Me.DTEscolas.AcceptChanges()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Completion callback of the async task, so it runs after Iniciar has set lst and the error
    ''' strings. It rebinds the school list, reports errors, and then rebuilds every row.
    ''' </summary>
    Private Sub PreencheLV()
        Me.FillChkLstEscolas()

        '.### 1-» Quando existem Erros
        If _ErroBarraProgresso <> "" Or ErrosImportar <> "" Then
            Utils.OpenPopupErrosProgressBar(_ErroBarraProgresso & ErrosImportar, "")
        End If

        Me.Cursor = Cursors.WaitCursor
        Me.LV_Manuais.Items.Clear()

        '.### 2-» Criar Items na Listview.

        Dim foreItemColor As Color = Color.DimGray
        ' Lst and lst are the same field, because Visual Basic names are not case-sensitive.
        For Each manual As Models.Manual In Lst

            Dim itemBackColor As Color
            ' The colour comes from the count before this item is added, so rows 0, 2, 4… are
            ' white and rows 1, 3… are light gray.
            If LV_Manuais.Items.Count Mod 2 = 0 Then
                itemBackColor = Color.White
            Else
                itemBackColor = Color.FromArgb(240, 240, 240)
            End If

            'Adicionar Check Box
            Dim chkItem As New CheckBox
            chkItem.BorderColor = Color.Transparent
            chkItem.CheckAlign = ContentAlignment.MiddleCenter
            chkItem.Checked = False

            Dim item As New ListViewItem
            foreItemColor = Color.DimGray

            ' An invalid row is red with white text and a disabled, unchecked box, so a click
            ' cannot select it. AtivarVistos also forces it to unchecked.
            If manual.TemCamposInvalidos Then
                itemBackColor = Color.Red
                chkItem.Checked = False
                chkItem.Enabled = False
                chkItem.BackColor = itemBackColor
                foreItemColor = Color.White
            End If

            ' The checkbox must be the subitem at cImp.Index. VerificarVistos and AtivarVistos
            ' read it back by that index and cast it to CheckBox, so the subitem order here has to
            ' match the columns.
            item.SubItems.Add(chkItem)

            item.SubItems.AddRange(New String() {manual.Disciplina, manual.DescAno, manual.ISBN, _
                                              manual.Titulo, manual.Editora, manual.Autores, manual.PrecoStr})

            ' The Tag carries the manual itself. This is how a checked row is mapped back to its
            ' data on save.
            item.Tag = manual
            item.BackColor = itemBackColor

            item.Font = New System.Drawing.Font(Font, FontStyle.Regular)
            item.ForeColor = foreItemColor

            Me.LV_Manuais.Items.Add(item)
            item.Update()
        Next

        ' With no rows, saving is disabled and the select-all box and the school list are hidden.
        ' The form is shrunk so the hidden list leaves no gap.
        If Lst.Count = 0 Then
            Me.btGravar.Enabled = False
            Me.chkSeleccionar.Visible = False
            Me.chkLstEscolas.Visible = False
            Me.Height = AlturaAlterada
        Else
            Me.btGravar.Enabled = True
            Me.chkSeleccionar.Visible = True
            Me.chkLstEscolas.Visible = True
            Me.Height = AlturaOriginal
        End If

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Binds the rebuilt table with the name shown and the ID as the value. GetEscolasSelecionadas
    ''' relies on ID being the first column.
    ''' </summary>
    Private Sub FillChkLstEscolas()
        Me.CreateDataSourceEscolas()
        Me.chkLstEscolas.DataSource = DTEscolas
        Me.chkLstEscolas.DisplayMember = "Valor"
        Me.chkLstEscolas.ValueMember = "ID"

    End Sub

    Private Sub btGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btGravar.Click
        ' ConfirmaImportar is handed to the yes/no prompt as its callback.
        MyMsg.YN("Deseja Guardar Manuais para o Ano Letivo " & Me.AnoLetivoTexto & "  ?", AddressOf ConfirmaImportar)
    End Sub

    ''' <summary>
    ''' Returns the manuals of checked rows in list-view order. Every row is expected to hold a
    ''' CheckBox at cImp.Index, since the casts' results are used without a check.
    ''' </summary>
    Public Function VerificarVistos() As List(Of Models.Manual)
        Dim lstManuais As New List(Of Models.Manual)

        'Percorrer Todos os Items da Listview dos manuais
        For Each Item As ListViewItem In LV_Manuais.Items
            Dim manualCurrent As Models.Manual = Item.Tag
            Dim cont As Control = TryCast(Item.SubItems(cImp.Index), ListViewItem.ListViewSubControlItem).Control
            Dim chk As CheckBox = TryCast(cont, CheckBox)
            If chk.Checked Then lstManuais.Add(manualCurrent)
        Next

        Return lstManuais
    End Function

    ''' <summary>
    ''' Sets every row holding a manual to activar, except invalid rows, which are always left
    ''' unchecked.
    ''' </summary>
    Public Sub AtivarVistos(ByVal activar As Boolean)
        'Percorrer Todos os Items da Listview dos manuais
        For Each Item As ListViewItem In LV_Manuais.Items
            Dim manualCurrent As Models.Manual = Item.Tag
            If Not manualCurrent Is Nothing Then
                Dim cont As Control = TryCast(Item.SubItems(cImp.Index), ListViewItem.ListViewSubControlItem).Control
                Dim chk As CheckBox = TryCast(cont, CheckBox)
                If manualCurrent.TemCamposInvalidos Then
                    chk.Checked = False
                Else
                    chk.Checked = activar
                End If
            End If
        Next
        ' Clearing the select-all box also unchecks every school. Checking it does not check any
        ' school.
        If Not activar Then AtivarTodasChkBoxDaLista(False)
    End Sub

    ''' <summary>
    ''' Steps in order: require at least one checked manual and one checked school, read the
    ''' uploaded file's bytes, save, write the log, and close the form only when the save reported
    ''' no errors.
    ''' </summary>
    Public Sub ConfirmaImportar()
        Dim manuaisSelecionados As List(Of Models.Manual) = VerificarVistos()

        If manuaisSelecionados.Count = 0 Then
            MyMsg.W("Não há nada a importar")
            Return
        End If

        Dim escolasSelecionadas As List(Of Integer) = GetEscolasSelecionadas()
        If escolasSelecionadas.Count = 0 Then
            MyMsg.W("Indique no minimo uma escola para os manuais selecionados")
            Return
        End If

        '### Variaveis para o Log . 
        Dim sManualLog As ManuaisLog

        ' The profissional flag comes from the radio button. ReverterDS is always False from this
        ' form.
        Dim isProfissional As Boolean = Me.rdProfissional.Checked
        Dim ReverterDS As Boolean = False

        '### variaveis para o tratamento do log
        Dim caminho As String = Me.OpenFileDialog1.FileName
        Dim nome As String = Me.OpenFileDialog1.File.OriginalFileName
        '############# PREPARAR O FICHEIRO PARA SER GUARDADO

        Dim arquivo() As Byte = File.ReadAllBytes(caminho)

        Dim dadLog As Models.DadosLog
        dadLog = New Models.DadosLog("", "Importacoes de Manuais", _
                                     nome, arquivo)

        Dim ErrosGravar As String = ""

        ' The service returns an empty string on success and error text otherwise.
        ErrosGravar = sManuais.SaveManuaisImportados(manuaisSelecionados, escolasSelecionadas, isProfissional, ReverterDS, _
                                                          NomeUtilizadorParaLOGS)


        ' The log is written whether or not the save returned errors.
        sManualLog = New ManuaisLog(Prog, dadLog, Me.AnoEconomico, Me.AnoLetivo, Me.Ip, Me.Username)
        sManualLog.SaveLog("Registo de Importação/Alteração de Manuais")


        ' On errors the form stays open with the selection intact.
        If ErrosGravar <> "" Then
            Utils.OpenPopupErrosProgressBar(ErrosGravar, "")
            Me.Guardado = True
            Me.Sucesso = False
            Return
        End If

        Me.Sucesso = True
        Me.Guardado = True
        Me.Close()
        Me.Dispose()

    End Sub
    ''' <summary>
    ''' Both import buttons share this handler. The button's Tag is copied to the dialog, where
    ''' FileOk and the dialog title read it.
    ''' </summary>
    Private Sub btImportar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btImportarExcel.Click, btImportar.Click
        Dim btn As Gizmox.WebGUI.Forms.Button = TryCast(sender, Gizmox.WebGUI.Forms.Button)
        If btn Is Nothing Then Return
        totalLidas = 0
        totalProcessadas = 0

        OpenFileDialog1.Tag = btn.Tag

        Dim TipoExt As String = btn.Tag
        OpenFileDialog1.Title = "Manuais para o Ano Letivo - " & Me.AnoLetivoTexto & " (" & TipoExt & ")"
        OpenFileDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' The extension is the text after the last dot, upper-cased. For example, "lista.final.csv"
    ''' splits into three parts and gives "CSV". A name with no dot gives one part and is rejected.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Dim ficheiro As String = OpenFileDialog1.File.OriginalFileName
        Dim arrFile() As String = ficheiro.Split(".")

        Dim tipoImportacao As String = OpenFileDialog1.Tag

        If arrFile.Length < 2 Then
            MyMsg.W("São permitidos apenas Ficheiros do tipo " & tipoImportacao)
            Return
        End If

        Dim fExt As String = arrFile(arrFile.Length - 1).ToUpper

        ' Tag "CSV" accepts only CSV, and Tag "Excel" accepts XLS or XLSX. Any other Tag value
        ' passes both checks.
        If fExt <> "CSV" And tipoImportacao = "CSV" Then
            MyMsg.W("São permitidos apenas Ficheiros do tipo CSV")
            Return
        End If
        If tipoImportacao = "Excel" Then
            If fExt <> "XLS" And fExt <> "XLSX" Then
                MyMsg.W("São permitidos apenas Ficheiros do tipo Excel")
                Return
            End If
        End If

        ' Iniciar runs as the task, and PreencheLV is the callback run when the task finishes.
        Me.StartAsyncTask(AddressOf Iniciar, AddressOf PreencheLV, 300, "", Nothing)
    End Sub
    ''' <summary>
    ''' A CSV extension goes to the CSV importer; any other extension goes to the Excel importer.
    ''' </summary>
    Private Sub Iniciar()
        _ErroBarraProgresso = ""
        Try
            Dim arrFile() As String = OpenFileDialog1.File.OriginalFileName.Split(".")
            Dim fExt As String = arrFile(arrFile.Length - 1).ToUpper

            If fExt = "CSV" Then
                ImportarManuaisCSV()
            Else
                ImportarDeExcel()
            End If
        Catch ex As Exception
            ' Exceptions are kept for PreencheLV to show rather than thrown. The Finally still
            ' marks the task finished, so the callback runs even after a failure.
            _ErroBarraProgresso = ex.Message & vbNewLine & vbNewLine & ex.StackTrace
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Reads a binary .xls workbook with NPOI into an all-string table. If the file cannot be
    ''' opened, it returns an empty table rather than Nothing, so ImportarDeExcel processes zero
    ''' rows and does not report the file as unreadable.
    ''' </summary>
    Public Function LerExcelV2(ByVal ficheiro As String) As DataTable
        Dim tEx As New DataTable

        Dim hssfwb As NPOI.HSSF.UserModel.HSSFWorkbook
        Try
            Using stream As FileStream = File.OpenRead(ficheiro)
                hssfwb = New NPOI.HSSF.UserModel.HSSFWorkbook(stream)
            End Using

        Catch ex As Exception
            Return New DataTable
        End Try

        ' Only the first sheet is read. A row wider than the ones before adds the missing columns,
        ' and the first row is kept as a data row rather than used as column names.
        Dim sheet As NPOI.SS.UserModel.ISheet = hssfwb.GetSheet(hssfwb.GetSheetName(0))
        If sheet Is Nothing Then Return New DataTable

        ' LastCellNum is one past the last cell index. If row 0 has three cells, Col 1 to Col 3
        ' are created. A later row with LastCellNum 5 adds Col 4 and Col 5, and earlier rows hold
        ' DBNull there.
        For i = 0 To sheet.LastRowNum
            Dim row As NPOI.SS.UserModel.IRow = sheet.GetRow(i)
            ' An empty row is not stored in the sheet; it is read as a row with no cells.
            If row Is Nothing Then row = sheet.CreateRow(i)
            If row.LastCellNum > tEx.Columns.Count Then
                For k As Integer = tEx.Columns.Count To row.LastCellNum - 1
                    tEx.Columns.Add("Col " & k + 1, GetType(String))
                Next

                tEx.AcceptChanges()
            End If

            ' Each cell goes to its own column: a blank cell is not stored, and stays empty.
            Dim valores(tEx.Columns.Count - 1) As Object
            For Each c As NPOI.SS.UserModel.ICell In row.Cells
                valores(c.ColumnIndex) = c
            Next
            tEx.Rows.Add(valores)
        Next
        tEx.AcceptChanges()

        Return tEx
    End Function

    ''' <summary>
    ''' Reads the Regular layout: column 0 "N.º Ano - Disciplina", then title, ISBN, authors,
    ''' publisher and price in columns 1 to 5. The ByRef outputs are set only on the paths that
    ''' reach them, so the callers reset them to "" first.
    ''' </summary>
    Private Function LinhaCSV_ValidaRegular(ByVal Colunas() As String, ByRef Disciplina As String, ByRef Ano As String, ByRef ISBN As String, _
                                     ByRef Titulo As String, ByRef Editora As String, ByRef Autores As String, ByRef RPreco As Double, ByRef StrPreco As String) As Boolean

        ' With fewer than 6 columns it returns before setting any output.
        If Colunas.Length < 6 Then Return False

        ' For example, "7.º Ano - Português" splits into "7" and "Português". If that split does
        ' not give exactly two parts, "7º Ano - Português" is tried with the shorter separator.
        Dim Separador() As String = {".º Ano - "}
        Dim Partes() As String = Colunas(0).Split(Separador, StringSplitOptions.None)
        If Partes.Length <> 2 Then
            Separador = {"º Ano - "}
            Partes = Colunas(0).Split(Separador, StringSplitOptions.None)
        End If

        If Partes.Length <> 2 Then
            Ano = "Desconhecido"
            Disciplina = "Desconhecido"
            Return False
        End If

        ' Ano is the first run of digits before the separator. This text is the key later looked
        ' up in dicAnosIds.
        Ano = Regex.Match(Partes(0), "\d+").Value
        Disciplina = Partes(1).Trim()

        ISBN = Colunas(2)
        Titulo = Colunas(1)
        Editora = Colunas(4)
        Autores = Colunas(3)

        ' The euro sign is removed and dots become commas, so "12.50 €" becomes "12,50". IsNumeric
        ' and CDbl then parse it with the current culture.
        Dim Preco As String = Colunas(5).Replace("€", "").Trim
        Preco = Preco.Replace(".", ",")
        StrPreco = Preco

        ' A non-numeric price here becomes 0 and the row stays valid, while StrPreco keeps the
        ' original text.
        If Not IsNumeric(Preco) Then Preco = "0"
        RPreco = CDbl(Preco)
        Return True
    End Function

    ''' <summary>
    ''' Reads the Profissional/Recorrente layout: subject in column 0, ISBN, title, publisher and
    ''' authors in columns 2 to 5, and price in column 6. Column 1 is not read, and Ano is never
    ''' set, so it keeps the caller's "".
    ''' </summary>
    Private Function LinhaCSV_ValidaProfissionalRecorrente(ByVal Colunas() As String, ByRef Disciplina As String, ByRef Ano As String, ByRef ISBN As String, _
                                    ByRef Titulo As String, ByRef Editora As String, ByRef Autores As String, ByRef RPreco As Double, ByRef StrPreco As String) As Boolean
        If Colunas.Length < 7 Then Return False

        Disciplina = Colunas(0).Trim
        ISBN = Colunas(2)
        Titulo = Colunas(3)
        Editora = Colunas(4)
        Autores = Colunas(5)

        Dim Preco As String = Colunas(6).Replace("€", "").Trim
        Preco = Preco.Replace(".", ",")
        StrPreco = Preco
        ' Unlike the Regular layout, a non-numeric price makes the row invalid. The other outputs
        ' are already filled, so the invalid row still shows its data.
        If Not IsNumeric(Preco) Then Return False
        RPreco = CDbl(Preco)
        Return True
    End Function

    ''' <summary>
    ''' Expands one manual into three copies with fixed year ids 14, 15 and 16, labelled "10", "11"
    ''' and "12". For example, i = 1 gives id 15 and DescAno "11". Prof and Rec are passed through
    ''' to each copy, and both importers pass Rec as False.
    ''' </summary>
    Public Function CriarLinhasPorAnoProfissionalRecorrente(ByVal Manual As Models.Manual, ByVal Prof As Boolean, ByVal Rec As Boolean) As List(Of Models.Manual)
        Dim newList As New List(Of Models.Manual)
        Dim AnoEscolar, DescAno As Integer
        For i As Integer = 0 To 2
            AnoEscolar = 14 + i
            DescAno = 10 + i
            Dim m As Models.Manual = New Models.Manual(0, Manual.Titulo, Manual.Editora, Manual.ISBN, Manual.Autores, "", Manual.PrecoReferencia, Manual.Disciplina, _
                                          AnoEscolar, Manual.IDEscola, Manual.AnoLetivo, 0, True, 0, Prof, Rec, AnoEscolar, Manual.Preco, True)
            m.DescAno = DescAno.ToString
            m.PrecoStr = Manual.PrecoStr
            m.Disponivel = True
            m.TemCamposInvalidos = False
            newList.Add(m)
        Next
        Return newList
    End Function

    ''' <summary>
    ''' Parses a semicolon-delimited file with quoted fields in the system default encoding. Each
    ''' row becomes a valid manual, three expanded manuals, or an invalid manual plus an error line.
    ''' </summary>
    Public Sub ImportarManuaisCSV()
        Dim campos As String()
        Dim Parser As FileIO.TextFieldParser
        Dim caminho As String
        Dim sAnosEscolares As New AnosEscolares
        caminho = Me.OpenFileDialog1.FileName
        Dim separador As String = ";"

        '### Obter Lista de Anos Escolares para Poder Inserir Manuais
        Dim dicAnosIds As Dictionary(Of String, Integer) = sAnosEscolares.DaDicionarioAnosEscolaresIds
        Parser = New FileIO.TextFieldParser(caminho, System.Text.Encoding.Default)
        Parser.TextFieldType = FileIO.FieldType.Delimited
        Parser.Delimiters = New String() {separador}
        Parser.HasFieldsEnclosedInQuotes = True
        totalLidas = 0
        totalProcessadas = 0
        Dim IDEscola As Integer = 0

        Dim RegularEscolher As Boolean = Me.rdRegular.Checked
        Dim listaManuais As New List(Of Models.Manual)
        ErrosImportar = ""

        Dim Sing_titulo, Sing_editora, Sing_aut, Sing_ano, Sing_Disc, StrPreco, Sing_ISBN As String
        While Not Parser.EndOfData
            Try
                Sing_titulo = ""
                Sing_ano = ""
                Sing_aut = ""
                Sing_ISBN = ""
                Sing_editora = ""
                Sing_Disc = ""
                StrPreco = ""


                campos = Parser.ReadFields
                ' The header row is recognised only by the exact text of its first field.
                If campos(0) = "Ano / Disciplina" Then
                    Continue While
                End If

                Dim LinhaValida As Boolean = False
                Dim Preco As Double = 0
                'Regular
                If RegularEscolher Then
                    LinhaValida = LinhaCSV_ValidaRegular(campos, Sing_Disc, Sing_ano, Sing_ISBN, _
                    Sing_titulo, Sing_editora, Sing_aut, Preco, StrPreco)
                Else
                    'Profissional / Recorrente
                    LinhaValida = LinhaCSV_ValidaProfissionalRecorrente(campos, Sing_Disc, Sing_ano, Sing_ISBN, _
                    Sing_titulo, Sing_editora, Sing_aut, Preco, StrPreco)
                End If

                ' Because skipped header lines are not counted, this test runs on the second
                ' counted row. When it fails, the whole import is dropped and replaced by the
                ' single structure error.
                If Not LinhaValida And totalLidas = 1 Then
                    ErrosImportar = "A Estrutura do Ficheiro Não é Válida para a Importação."
                    listaManuais.Clear()
                    Exit While
                End If

                Dim IdAnoEscolar As Integer = 0
                ' When the key is missing, TryGetValue leaves IdAnoEscolar at 0. Outside Regular
                ' mode the test below ignores the id.
                dicAnosIds.TryGetValue(Sing_ano, IdAnoEscolar)

                Dim Manual_NOVO As Models.Manual
                ' A Regular row whose year is not in dicAnosIds is listed as invalid.
                If LinhaValida And (IdAnoEscolar > 0 Or Not RegularEscolher) Then
                    Manual_NOVO = New Models.Manual(0, Sing_titulo, Sing_editora, Sing_ISBN, Sing_aut, "", Preco, Sing_Disc, _
                                                IdAnoEscolar, IDEscola, AnoLetivo, 0, True, 0, False, False, IdAnoEscolar, Preco, True)
                    Manual_NOVO.DescAno = Sing_ano
                    ' An empty price text is shown as 0 formatted with two decimals.
                    Manual_NOVO.PrecoStr = If(StrPreco = "", 0.0.ToString("0.00"), StrPreco)
                    Manual_NOVO.Disponivel = True
                    Manual_NOVO.TemCamposInvalidos = False

                    ' This counts accepted source rows, so a row expanded into three manuals adds
                    ' only 1.
                    totalProcessadas += 1
                    ' In Regular mode a valid row always has an id above 0 and is added once.
                    ' Every other valid row is expanded into the three years, with the
                    ' profissional flag taken from the radio button.
                    If RegularEscolher And IdAnoEscolar > 0 Then
                        listaManuais.Add(Manual_NOVO)
                    Else
                        listaManuais.AddRange(CriarLinhasPorAnoProfissionalRecorrente(Manual_NOVO, Me.rdProfissional.Checked, False))
                    End If
                Else
                    Dim Manual_NOVO_ERRADO As Models.Manual
                    ' An invalid row is stored with price 0 and year id 0. A row the parser rejects
                    ' is named for its layout (Regular, or too few columns), otherwise for its price.
                    Manual_NOVO_ERRADO = New Models.Manual(0, Sing_titulo, Sing_editora, Sing_ISBN, Sing_aut, "", 0, Sing_Disc, _
                                        0, IDEscola, AnoLetivo, 0, True, 0, False, False, IdAnoEscolar, Preco, True)
                    Manual_NOVO_ERRADO.DescAno = Sing_ano
                    Manual_NOVO_ERRADO.PrecoStr = StrPreco
                    Manual_NOVO_ERRADO.TemCamposInvalidos = True

                    listaManuais.Add(Manual_NOVO_ERRADO)

                    ' One invalid row can add both a format or price message and a year message.
                    If Not LinhaValida Then
                        ErrosImportar &= "O Manual '" & Sing_titulo & "', " & If(RegularEscolher Or campos.Length < 7, "a linha não tem o formato esperado", "tem preço " & StrPreco & " inválido") & vbNewLine
                    End If

                    If IdAnoEscolar = 0 Then
                        ErrosImportar &= "O Manual '" & Sing_titulo & "', o ano escolar " & Sing_ano & " não é válido" & vbNewLine
                    End If

                End If

            Catch ex As FileIO.MalformedLineException
                ' A malformed CSV line is skipped and listed in the errors, but it still counts in
                ' totalLidas.
                ErrosImportar &= "A linha " & ex.LineNumber & " do ficheiro não é válida e não foi importada" & vbNewLine
                Debugger.Break()
            End Try
            ' Valid, invalid and malformed lines are all counted here. Header lines never reach
            ' this increment.
            totalLidas += 1
        End While
        Parser.Close()

        ' After a structure error the list is empty, so PreencheLV shows only the error and
        ' disables saving.
        Me.lst = listaManuais
    End Sub

    Private Sub chkSeleccionar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSeleccionar.Click
        ' Uses the box's new state to check or uncheck every valid row.
        AtivarVistos(Me.chkSeleccionar.Checked)
    End Sub

    Private Sub chkLstEscolas_ItemCheck(ByVal objSender As System.Object, ByVal objArgs As ItemCheckEventArgs) _
 Handles chkLstEscolas.ItemCheck
    End Sub

    Private Sub AtivarTodasChkBoxDaLista(ByVal Estado As Boolean)
        ' Checks or unchecks every school in the bound list.
        For Cnt As Integer = 0 To Me.chkLstEscolas.Items.Count - 1
            Me.chkLstEscolas.SetItemChecked(Cnt, Estado)
        Next
    End Sub

    Private Sub LV_Manuais_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV_Manuais.Click
    End Sub
    ''' <summary>
    ''' Returns the ID (first column) of each checked school row, in the order of CheckedItems.
    ''' </summary>
    Private Function GetEscolasSelecionadas() As List(Of Integer)
        Dim lstEscolas As New List(Of Integer)
        Dim IdEscola As Integer
        For Each e As DataRowView In Me.chkLstEscolas.CheckedItems
            IdEscola = e.Row.ItemArray(0)
            lstEscolas.Add(IdEscola)
        Next
        Return lstEscolas
    End Function

    Private Function ListaComAnosProfRecorrente() As List(Of Models.Manual)
        ' Keeps the manuals labelled "10", "11" or "12", the labels that
        ' CriarLinhasPorAnoProfissionalRecorrente assigns.
        Return Lst.FindAll(Function(x) x.DescAno = "10" Or x.DescAno = "11" Or x.DescAno = "12")
    End Function

    ''' <summary>
    ''' "XLS" goes to the NPOI reader. Other extensions go to ExcelDataReader: the OpenXml reader
    ''' for XLSX, the binary reader otherwise. Only the first sheet of the result is used.
    ''' </summary>
    Private Function LerExcel(ByVal filePath As String, ByVal Ext As String) As DataTable
        If Ext = "XLS" Then
            Return LerExcelV2(filePath)
        Else
            Dim stream As System.IO.FileStream = System.IO.File.Open(filePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)
            Dim excelReader As Excel.IExcelDataReader
            If Ext.ToUpper = "XLSX" Then
                excelReader = Excel.ExcelReaderFactory.CreateOpenXmlReader(stream)

            Else
                excelReader = Excel.ExcelReaderFactory.CreateBinaryReader(stream)
            End If
            Dim result As DataTable
            Try
                ' As in the XLS path, the header row arrives as data and is skipped by its
                ' "Ano / Disciplina" text.
                excelReader.IsFirstRowAsColumnNames = False
                Dim dsR As DataSet = excelReader.AsDataSet()
                excelReader.Close()
                result = dsR.Tables(0)
            Catch ex As Exception
                ' Nothing makes ImportarDeExcel clear lst and report the file as unreadable.
                excelReader.Close()
                result = Nothing
            End Try

            Return result
        End If
    End Function

    ''' <summary>
    ''' Mirrors the CSV importer over the rows of the first sheet. Each row is flattened into a
    ''' string array, so the same validators and error messages apply.
    ''' </summary>
    Sub ImportarDeExcel()
        Dim sAnosEscolares As New AnosEscolares
        Dim caminho As String = Me.OpenFileDialog1.FileName
        Dim nome As String = Me.OpenFileDialog1.File.OriginalFileName
        Dim arrF() As String = nome.Split(".")
        If arrF.Length < 2 Then Return
        Dim Extensao As String = arrF(arrF.Length - 1).ToUpper

        Dim dadosExcel As DataTable = LerExcel(caminho, Extensao)
        ' Only the ExcelDataReader path returns Nothing. In that case the list is emptied and a
        ' single read error is reported.
        If dadosExcel Is Nothing Then
            ErrosImportar = "Não foi possível ler o ficheiro " & nome & "." & vbNewLine
            Me.lst = New List(Of Models.Manual)
            Return
        End If


        Dim dicAnosIds As Dictionary(Of String, Integer) = sAnosEscolares.DaDicionarioAnosEscolaresIds
        ' Columns.Count is the upper bound here, so the array has one more slot than the sheet has
        ' columns. For example, a 6-column sheet gives 7 slots, and the validators' length checks
        ' see 7. The array is reused, and each row overwrites the slots up to its column count.
        Dim arrTemp(dadosExcel.Columns.Count) As String ' Array com as Colunas do Excel de Modo a evitar usar indexofColumn
        totalLidas = 0
        totalProcessadas = 0
        Dim IDEscola As Integer = 0

        Dim RegularEscolher As Boolean = Me.rdRegular.Checked
        Dim listaManuais As New List(Of Models.Manual)
        ErrosImportar = ""


        Dim Sing_titulo, Sing_editora, Sing_aut, Sing_ano, Sing_Disc, StrPreco, Sing_ISBN As String
        For Each Row As DataRow In dadosExcel.Rows
            Try
                ' Outside Regular mode the first three rows are skipped unread, and each one is
                ' counted.
                If totalLidas < 3 And Not RegularEscolher Then
                    totalLidas += 1
                    Continue For
                End If

                Sing_titulo = ""
                Sing_aut = ""
                Sing_ano = ""
                Sing_ISBN = ""
                Sing_editora = ""
                Sing_Disc = ""
                StrPreco = ""

                For Indx As Integer = 0 To Row.ItemArray.Length - 1
                    ' DBNull cells become "", so a blank cell reaches the validators as empty
                    ' text.
                    If Row(Indx) Is System.DBNull.Value Then
                        arrTemp(Indx) = ""
                    Else
                        arrTemp(Indx) = Row(Indx)
                    End If
                Next

                If arrTemp(0) = "Ano / Disciplina" Then
                    Continue For
                End If

                Dim LinhaValida As Boolean = False
                Dim Preco As Double = 0
                'Regular
                If RegularEscolher Then
                    LinhaValida = LinhaCSV_ValidaRegular(arrTemp, Sing_Disc, Sing_ano, Sing_ISBN, _
                    Sing_titulo, Sing_editora, Sing_aut, Preco, StrPreco)
                Else
                    'Profissional / Recorrente
                    LinhaValida = LinhaCSV_ValidaProfissionalRecorrente(arrTemp, Sing_Disc, Sing_ano, Sing_ISBN, _
                    Sing_titulo, Sing_editora, Sing_aut, Preco, StrPreco)
                End If

                ' If the first manual kept was invalid, the whole import is dropped when the next
                ' row is read, before that row is added. For example, if the first data row is
                ' invalid, it is stored at index 0, and the next iteration clears the list and
                ' stops. A file with a single invalid data row keeps it listed.
                If listaManuais.Count > 0 AndAlso listaManuais.FirstOrDefault.TemCamposInvalidos Then
                    ErrosImportar = "A Estrutura do Ficheiro Não é Válida para a Importação."
                    listaManuais.Clear()
                    Exit For
                End If

                Dim IdAnoEscolar As Integer = 0
                dicAnosIds.TryGetValue(Sing_ano, IdAnoEscolar)
                ' A Regular row whose year is not in dicAnosIds is listed as invalid.
                If LinhaValida And (IdAnoEscolar > 0 Or Not RegularEscolher) Then

                    Dim Manual_NOVO As Models.Manual
                    Manual_NOVO = New Models.Manual(0, Sing_titulo, Sing_editora, Sing_ISBN, Sing_aut, "", Preco, Sing_Disc, _
                                                IdAnoEscolar, IDEscola, AnoLetivo, 0, True, 0, False, False, IdAnoEscolar, Preco, True)
                    Manual_NOVO.DescAno = Sing_ano
                    Manual_NOVO.PrecoStr = If(StrPreco <> "", StrPreco, 0.0.ToString("0.00"))
                    Manual_NOVO.Disponivel = True
                    Manual_NOVO.TemCamposInvalidos = False

                    totalProcessadas += 1
                    If RegularEscolher And IdAnoEscolar > 0 Then
                        listaManuais.Add(Manual_NOVO)
                    Else
                        listaManuais.AddRange(CriarLinhasPorAnoProfissionalRecorrente(Manual_NOVO, Me.rdProfissional.Checked, False))
                    End If
                Else
                    Dim Manual_NOVO_ERRADO As Models.Manual
                    Manual_NOVO_ERRADO = New Models.Manual(0, Sing_titulo, Sing_editora, Sing_ISBN, Sing_aut, "", 0, Sing_Disc, _
                                        0, IDEscola, AnoLetivo, 0, True, 0, False, False, IdAnoEscolar, Preco, True)
                    Manual_NOVO_ERRADO.DescAno = Sing_ano
                    Manual_NOVO_ERRADO.PrecoStr = StrPreco
                    Manual_NOVO_ERRADO.TemCamposInvalidos = True

                    listaManuais.Add(Manual_NOVO_ERRADO)

                    If Not LinhaValida Then
                        ErrosImportar &= "O Manual '" & Sing_titulo & "', " & If(RegularEscolher Or arrTemp.Length < 7, "a linha não tem o formato esperado", "tem preço " & StrPreco & " inválido") & vbNewLine
                    End If

                    If IdAnoEscolar = 0 Then
                        ErrosImportar &= "O Manual '" & Sing_titulo & "', o ano escolar " & Sing_ano & " não é válido" & vbNewLine
                    End If

                End If

            Catch ex As Exception
                Debugger.Break()
            End Try
            totalLidas += 1
        Next
        ' The list is replaced even when the loop ended early, so an emptied list means nothing is
        ' shown.
        Me.lst = listaManuais
    End Sub

    Private Sub btAjuda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAjuda.Click
        ' Opens the help form for the same program type that PopulateForm received.
        Dim f As New JAjudaImportarManuais
        f.PopulateForm(Me.Prog)
        f.ShowDialog()
    End Sub

    Private Sub JImportarManuais_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        '     #### MANTER ESTE CÓDIGO NO FINAL DO EVENTO LOAD DO FORMULÁRIO  ####
        '#### Definir Botão Gravar para Alerta de Registos por gravar   #### 
        dirtyWarning.SetWarningControl(Me.btGravar)
        '#### Definir Qual o Controlo a ser verificado em busca de Alterações.######
        dirtyWarning.SetControlsToHandlerWhenDirty(Me.LV_Manuais, Me.chkLstEscolas)
        '######### FIM DE Código a Manter #####------ ###---- ##---- #----   #
    End Sub
End Class
