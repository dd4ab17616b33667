' Manages school textbooks: ManualEscolar holds the book, ManualEscolarAnoLetivo ties it to a
' school, school year and academic year with a price, ManualEscolarAluno records a loan to a
' candidature, and RegistoManualEntradaSaida records stock entries and exits. Writes go through
' SaveManual, which upserts the book and then its link; imports first copy each book once per
' school. Loan readers attach Manual objects by link key in memory, because loans are read through
' DALSASE and books through DALIDENT. GetManuaisStock merges the loans and stock records of equal
' links into per-date movements. The methods here keep no state and query again on every call.
Imports ManuaisEscolares.Models
Imports GalmelioDal
Imports GalmelioDal.DALIDENT
Imports GalmelioDal.DALSASE
Imports GalmelioMais.Core.[Shared]
Imports GalmelioMais.Core
Imports GalmelioMais.Core.Extensions.Data
Imports GalmelioMais.Core.Extensions.Collections
Imports SubSonic

Namespace Services
Partial Public Class ManuaisGeral

    ''' <summary>
    ''' Plain data holder with one property per textbook field plus Disponivel; it carries no link,
    ''' loan or school data and has no behaviour of its own.
    ''' </summary>
    Public Class Helper
        Public Property Pk_ManualEscolar As Integer
        Public Property Titulo As String
        Public Property Fk_AnoEscolar As Integer
        Public Property Editora As String
        Public Property Isbn As String
        Public Property Autores As String
        Public Property Codigo As String
        Public Property PrecoReferencia As String
        Public Property Disciplina As String
        Public Property Disponivel As Boolean
    End Class

    ''' <summary>
    ''' Maps each textbook id to one of its ManualEscolarAnoLetivo links, loaded in a single IN
    ''' query through the SubSonic builder. A textbook with several links keeps only the last row
    ''' the query returns, because the indexer assignment overwrites. For example, links 10 and 12
    ''' for textbook 7 leave 7 mapped to whichever row came second. Ids with no link get no key.
    ''' </summary>
    Public Function HashManuaisAnosLetivos(IDsManuais As IEnumerable(Of Integer)) As Dictionary(Of Integer, ManualEscolarAnoLetivo)
        Dim rval As Dictionary(Of Integer, ManualEscolarAnoLetivo) = New Dictionary(Of Integer, ManualEscolarAnoLetivo)
        Dim Manuais = DALIDENT.DB.Select().From(ManualEscolarAnoLetivo.Schema).Where(ManualEscolarAnoLetivo.Columns.Fk_ManualEscolar).In(IDsManuais).ExecuteAsCollection(Of ManualEscolarAnoLetivoCollection)()
        For Each Man As ManualEscolarAnoLetivo In Manuais
            rval(Man.Fk_ManualEscolar) = Man
        Next
        Return rval
    End Function

    ''' <summary>
    ''' Inserts or updates the textbook row and then its year link, and returns the same Manual it
    ''' was given with IDManual filled in. New ManualEscolar(id) loads the existing row, or starts a
    ''' new record when no row has that id, such as id 0; IsNew tells the two cases apart below.
    ''' </summary>
    Public Function SaveManual(Manual As Manual, Utilizador As String) As Manual
        Dim ManualEscolar As ManualEscolar
        ManualEscolar = New ManualEscolar(Manual.IDManual)
        ManualEscolar.Fk_AnoEscolarRefer = Manual.Fk_AnoEscolarRef
        ManualEscolar.Autores = Manual.Autores
        ManualEscolar.Codigo = Manual.Codigo
        ManualEscolar.Disciplina = Manual.Disciplina
        ManualEscolar.Editora = Manual.Editora
        ManualEscolar.Isbn = Manual.ISBN
        ManualEscolar.PrecoReferencia = Manual.PrecoReferencia
        ManualEscolar.Titulo = Manual.Titulo
        ' On a new textbook a per-year price of 0 falls back to the reference price, so a book
        ' arriving with Preco 0 and PrecoReferencia 12.5 gets a link price of 12.5. Existing
        ' textbooks keep a zero price as given.
        If ManualEscolar.IsNew And Manual.Preco = 0 Then
            Manual.Preco = ManualEscolar.PrecoReferencia
        End If

        ' New textbooks start available on both the record and the Manual; existing ones keep
        ' their stored EstaDisponivel, which is not copied from the Manual here.
        If ManualEscolar.IsNew Then
            Manual.Disponivel = True
            ManualEscolar.EstaDisponivel = True
        End If
        ' Save runs only when a field changed, so resaving an unchanged textbook writes nothing;
        ' the user name is handed to the record's Save.
        If ManualEscolar.IsDirty Then
            ManualEscolar.Save(Utilizador)
        End If
        ' Must come after the save: a new record only has its key once saved, and
        ' SaveRelacaoAnoManual writes this id into the link's Fk_ManualEscolar.
        Manual.IDManual = ManualEscolar.Pk_ManualEscolar
        SaveRelacaoAnoManual(Manual)

        Return Manual
    End Function

    ''' <summary>
    ''' Upserts the ManualEscolarAnoLetivo link for the Manual's school, academic year, school year
    ''' and flags. The lookup runs with IncluirIdManual True, so it only finds links of this same
    ''' textbook, and a found link is updated in place rather than duplicated.
    ''' </summary>
    Private Sub SaveRelacaoAnoManual(Manual As Manual)
        Dim ManualEscolarAnoLetivo As ManualEscolarAnoLetivo
        ' Returns 0 when nothing matches; the copy's own id is then used (its year was changed),
        ' and for a copy with no id yet the constructor below starts a new record.
        Dim pk As Integer = GetIdManualRelacaoEscolaAnoLetivo(Manual.IDManual, Manual.ISBN, Manual.IDEscola, Manual.Fk_AnoEscolar, Manual.AnoLetivo, Manual.Profissional, Manual.Recorrente, True)
        If pk = 0 Then pk = Manual.ID_ManualEscolarAnoLetivo
        ' Loads the link by key, or starts a new record when no row has that key.
        ManualEscolarAnoLetivo = New ManualEscolarAnoLetivo(pk)
        ManualEscolarAnoLetivo.Fk_ManualEscolar = Manual.IDManual
        ManualEscolarAnoLetivo.AnoLectivo = Manual.AnoLetivo
        ManualEscolarAnoLetivo.Fk_EscolaAgrupamento = Manual.IDEscola
        ManualEscolarAnoLetivo.Fk_AnoEscolar = Manual.Fk_AnoEscolar
        ManualEscolarAnoLetivo.Recorrente = Manual.Recorrente
        ManualEscolarAnoLetivo.Profissional = Manual.Profissional
        ManualEscolarAnoLetivo.Preco = Manual.Preco
        ' CInt converts the Manual's value; a fractional value rounds to the nearest integer with
        ' ties to even, so 2.5 gives 2 and 3.5 gives 4.
        ManualEscolarAnoLetivo.UnidadesIniciais = CInt(Manual.UnidadesIniciais)
        ManualEscolarAnoLetivo.Ativo = Manual.Ativo
        ' A newly created link is active whatever Manual.Ativo says; only existing links take the
        ' Manual's Ativo value.
        If ManualEscolarAnoLetivo.IsNew Then
            ManualEscolarAnoLetivo.Ativo = True
        End If
        ' Skips the write when nothing changed on an existing link.
        If ManualEscolarAnoLetivo.IsDirty Then
            ManualEscolarAnoLetivo.Save()
        End If
    End Sub

    ''' <summary>
    ''' Removes one link and, when that leaves the textbook with no links, the textbook itself. The
    ''' link goes first so the count query below no longer sees it. Any exception returns False, and
    ''' work already done by then, such as the link deletion, is not undone here.
    ''' </summary>
    Public Function DeleteManual(IDManual As Integer, IDManualEscolarAnoLetivo As Integer) As Boolean
        Try
            DeleteManualAnoLetivo(IDManualEscolarAnoLetivo)
            Dim dt As DataTable = DALIDENT.DB.Select(ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo).From(ManualEscolarAnoLetivo.Schema).Where(ManualEscolarAnoLetivo.Columns.Fk_ManualEscolar).IsEqualTo(IDManual).ExecuteDataSet().Tables(0)
            ' Zero remaining links means no school or year uses the textbook any more, so its row
            ' is deleted; with one or more links left it stays.
            If dt.Rows.Count = 0 Then
                ActiveRecord(Of ManualEscolar).Delete(IDManual)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the link with this key if it exists; the lookup is by primary key, so it finds one
    ''' row or none, and an unknown id deletes nothing.
    ''' </summary>
    Private Sub DeleteManualAnoLetivo(IDManualEscolarAnoLetivo As Integer)
        Dim dt As DataTable = DALIDENT.DB.Select(ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo).From(ManualEscolarAnoLetivo.Schema).Where(ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo).IsEqualTo(IDManualEscolarAnoLetivo).ExecuteDataSet().Tables(0)
        'As pessoas de declaração juraram que nunca haveria mais de 1 row
        For Each rw As DataRow In dt.Rows
            ActiveRecord(Of ManualEscolarAnoLetivo).Delete(DataRows.Try(rw, "Pk_ManualEscolarAnoLetivo", 0))
        Next
    End Sub

#Region "IsImportar"

    ''' <summary>
    ''' Expands every imported textbook into one copy per school, book by book: two books and
    ''' schools [3, 8] give book1 at 3, book1 at 8, book2 at 3, book2 at 8. A Nothing school list
    ''' makes each expansion return Nothing, so the result is an empty list rather than an error.
    ''' </summary>
    Private Function ImportarGerarListaFinalManuais(l As List(Of Manual), lstIdsEscolas As List(Of Integer)) As List(Of Manual)
        Dim rval = New List(Of Manual)
        Dim lman As List(Of Manual)

        For n As Integer = 0 To l.Count - 1
            lman = ImportarGerarManualPorEscola(l(n), lstIdsEscolas)
            If Not lman Is Nothing AndAlso lman.Count > 0 Then
                rval.AddRange(lman)
            End If
        Next
        Return rval
    End Function

    ''' <summary>
    ''' Builds one copy of Man per school id with IDManual 0, so SaveManuaisImportados decides
    ''' later, by ISBN and reference year, whether it maps to an existing textbook.
    ''' ID_ManualEscolarAnoLetivo and UnidadesIniciais are not set on the copies. Returns Nothing
    ''' for a Nothing list and an empty list for an empty one.
    ''' </summary>
    Private Function ImportarGerarManualPorEscola(Man As Manual, lstIdsEscolas As List(Of Integer)) As List(Of Manual)
        Dim rval = New List(Of Manual)
        Dim IdEscola As Integer
        If lstIdsEscolas Is Nothing Then Return Nothing
        For n As Integer = 0 To lstIdsEscolas.Count - 1
            IdEscola = lstIdsEscolas(n)
            rval.Add(New Manual() With {
                     .IDManual = 0,
                     .Titulo = Man.Titulo,
                     .Editora = Man.Editora,
                     .ISBN = Man.ISBN,
                     .Autores = Man.Autores,
                     .Codigo = Man.Codigo,
                     .Preco = Man.Preco,
                     .Disciplina = Man.Disciplina,
                     .Fk_AnoEscolarRef = Man.Fk_AnoEscolarRef,
                     .IDEscola = IdEscola,
                     .AnoLetivo = Man.AnoLetivo,
                     .Disponivel = Man.Disponivel,
                    .Profissional = Man.Profissional,
                    .Recorrente = Man.Recorrente,
                    .Ativo = Man.Ativo,
                    .PrecoReferencia = Man.PrecoReferencia,
                .Fk_AnoEscolar = Man.Fk_AnoEscolar
        })

        Next

        Return rval
    End Function

    ''' <summary>
    ''' Finds a textbook id by ISBN and reference school year, or 0. The inner join with
    ''' ManualEscolarAnoLetivo means a textbook with no link row is not found, and one with several
    ''' links comes back once per link; the first row's id is used.
    ''' </summary>
    Public Function GetIDManual(isbn As String, IdAnoEscolar As Integer) As Integer
        Dim dt As DataTable = DALIDENT.DB.Select(ManualEscolar.Columns.Pk_ManualEscolar).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).Where(ManualEscolar.Columns.Isbn).IsEqualTo(
                                                                                                                        isbn).And(ManualEscolar.Columns.Fk_AnoEscolarRefer).IsEqualTo(IdAnoEscolar).ExecuteDataSet().Tables(0)
        If dt.Rows.Count = 0 Then
            Return 0
        End If
        Return DataRows.Try(dt.Rows(0), ManualEscolar.Columns.Pk_ManualEscolar, 0)
    End Function

    ''' <summary>
    ''' True when GetIDManual finds a linked textbook with this ISBN and reference year.
    ''' </summary>
    Public Function VerificaLivroExiste(isbn As String, IdAnoEscolar As Integer) As Boolean
        Return GetIDManual(isbn, IdAnoEscolar) > 0
    End Function

    ''' <summary>
    ''' Returns the key of a link for this ISBN, academic year and school whose school year and
    ''' flags match, or 0. IncluirIdManual True restricts the search to links of idManual, which is
    ''' how SaveRelacaoAnoManual finds its own link; False restricts it to links of any other
    ''' textbook, which is how VerificaGravaManual looks for a clash.
    ''' </summary>
    Public Function GetIdManualRelacaoEscolaAnoLetivo(idManual As Integer, isbn As String, idescolaagr As Integer, IdAnoEscolar As Integer, anoLetivo As Integer, prof As Boolean, rec As Boolean, IncluirIdManual As Boolean) As Integer
        Dim strquery As String = DALIDENT.DB.Select(ManualEscolar.Columns.Pk_ManualEscolar, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).BuildSqlStatement()
        ' The ISBN is embedded as a quoted literal, so each single quote is doubled: an input 12'3
        ' becomes '12''3'.
        strquery &= " Where " & ManualEscolar.Columns.Isbn & "='" & Replace(isbn, "'", "''") & "'"
        If IncluirIdManual Then
            strquery &= " And " & ManualEscolarAnoLetivo.Columns.Fk_ManualEscolar & "=" & idManual
        Else
            strquery &= " And " & ManualEscolarAnoLetivo.Columns.Fk_ManualEscolar & "<>" & idManual
        End If
        strquery &= " And " & ManualEscolarAnoLetivo.Columns.AnoLectivo & "=" & anoLetivo
        strquery &= " And " & ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento & "=" & idescolaagr
        ' A NULL flag or school year on the link counts as a match. With prof True, rec False and
        ' IdAnoEscolar 7 the tail reads (Profissional=1 or Profissional is null) And (Recorrente=0
        ' or Recorrente is null) And (Fk_AnoEscolar=7 or Fk_AnoEscolar is null).
        strquery &= " And (" & ManualEscolarAnoLetivo.Columns.Profissional & "=" & If(prof, 1, 0) & " or " & ManualEscolarAnoLetivo.Columns.Profissional & " is null)"
        strquery &= " And (" & ManualEscolarAnoLetivo.Columns.Recorrente & "=" & If(rec, 1, 0) & " or " & ManualEscolarAnoLetivo.Columns.Recorrente & " is null)"
        strquery &= " And (" & ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar & "=" & IdAnoEscolar & " or " & ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar & " is null)"

        ' Raw SQL built from a DALIDENT statement runs on the BdItem.IsConnection connection; when
        ' several rows match, the first one wins.
        Dim dt As DataTable = SQL.Q(BdItem.IsConnection, strquery)
        If dt.Rows.Count = 0 Then
            Return 0
        End If
        Return DataRows.Try(dt.Rows(0), ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0)
    End Function

    ''' <summary>
    ''' True when GetIdManualRelacaoEscolaAnoLetivo finds a matching link.
    ''' </summary>
    Public Function VerificaLivroExisteRelacao(idManual As Integer, isbn As String, idescolaagr As Integer, IdAnoEscolar As Integer, anoLetivo As Integer, prof As Boolean, rec As Boolean, Preco As Double, IncluirIdManual As Boolean) As Boolean
        Return GetIdManualRelacaoEscolaAnoLetivo(idManual, isbn, idescolaagr, IdAnoEscolar, anoLetivo, prof, rec, IncluirIdManual) > 0
    End Function

    ''' <summary>
    ''' Saves an import batch: each book is expanded per school, its flags are set, it is matched to
    ''' an existing textbook by ISBN and reference year, and it is passed to SaveManual. There is no
    ''' clash check as in VerificaGravaManual; a copy whose school, academic year, school year and
    ''' flags already have a link of the same textbook updates that link. Exceptions from the saves
    ''' propagate, and a normal run returns an empty string.
    ''' </summary>
    Public Function SaveManuaisImportados(lmanuais As List(Of Manual), ListaEscolas As List(Of Integer), prof As Boolean, rec As Boolean, Utilizador As String) As String
        Dim l As List(Of Manual) = ImportarGerarListaFinalManuais(lmanuais, ListaEscolas)
        Dim IdManual As Integer = 0
        Dim jaExiste As Boolean
        For Each m In l
            ' Only reference years 14, 15 and 16 keep the caller's prof and rec; any other year
            ' gets both False. So reference year 5 with prof True stores Profissional False, while
            ' year 15 stores True.
            If Not m.Fk_AnoEscolarRef = 14 And Not m.Fk_AnoEscolarRef = 15 And Not m.Fk_AnoEscolarRef = 16 Then
                m.Profissional = False
                m.Recorrente = False
            Else
                m.Profissional = prof
                m.Recorrente = rec
            End If

            ' A match reuses that textbook id, so SaveManual updates its shared fields; no match
            ' leaves IDManual 0 and a new textbook is created.
            IdManual = GetIDManual(m.ISBN, m.Fk_AnoEscolarRef)
            jaExiste = IdManual <> 0
            If jaExiste Then
                m.IDManual = IdManual
            End If
            ' Copies are saved one at a time. For a new book sent to several schools, the first
            ' copy creates the textbook and its link, and later copies then find that textbook
            ' through GetIDManual and only add their own links.
            SaveManual(m, Utilizador)
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Saves one Manual unless another textbook with the same ISBN already has a link for the same
    ''' school, academic year, school year and flags. In that case it returns an error line ending
    ''' in a newline; otherwise it returns an empty string.
    ''' </summary>
    Public Function VerificaGravaManual(Manual As Manual, Utilizador As String) As String

        Dim rval As String
        rval = ""
        Dim IdManual As Integer
        IdManual = GetIDManual(Manual.ISBN, Manual.Fk_AnoEscolarRef)

        Dim jaExiste As Boolean
        jaExiste = IdManual <> 0

        ' The clash query excludes links of Manual.IDManual, not of the IdManual found here. Input
        ' with IDManual 0 for an ISBN whose textbook 12 already has that link is rejected; the
        ' same input carrying IDManual 12 passes, and SaveRelacaoAnoManual then updates that link
        ' of textbook 12.
        If jaExiste Then
            If VerificaLivroExisteRelacao(Manual.IDManual, Manual.ISBN, Manual.IDEscola, Manual.Fk_AnoEscolar, Manual.AnoLetivo, Manual.Profissional, Manual.Recorrente, Manual.Preco, False) Then
                rval &= "Problema ao gravar o manual " & Manual.Titulo & ". Já existe um registo com o ISBN " & Manual.ISBN & " com o mesmo ano Escolar, Escola, Ano Lectivo" & vbNewLine
            Else
                ' Reusing the existing id makes SaveManual overwrite the textbook's shared fields,
                ' which every other link of that textbook also shows.
                Manual.IDManual = IdManual
                SaveManual(Manual, Utilizador)
            End If
        Else
            ' No linked textbook has this ISBN and reference year, so any incoming id is cleared
            ' and a new textbook is created.
            Manual.IDManual = 0
            SaveManual(Manual, Utilizador)
        End If
        Return rval

    End Function
#End Region

#Region "Manuais Escolares"

    ''' <summary>
    ''' Loads one Manual per book/link row, so a textbook with three links yields three Manuals with
    ''' the same IDManual and different ID_ManualEscolarAnoLetivo. An empty lids loads every link,
    ''' which is why the loan readers below skip this call when they found no loans.
    ''' </summary>
    Public Function GetManuaisEscolares(lids As List(Of Integer)) As List(Of Manual)
        Dim rval As New List(Of Manual)
        Dim anos As New AnosEscolares
        Dim dicanos As Dictionary(Of Integer, String) = anos.DaDicionarioAnosEscolares()
        Dim strquery As String = DALIDENT.DB.Select(ManualEscolar.Columns.Pk_ManualEscolar, ManualEscolar.Columns.Titulo, ManualEscolar.Columns.Editora, ManualEscolar.Columns.Isbn, ManualEscolar.Columns.Autores, ManualEscolar.Columns.Codigo, ManualEscolar.Columns.PrecoReferencia, ManualEscolar.Columns.Disciplina, ManualEscolar.Columns.Fk_AnoEscolarRefer, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, ManualEscolarAnoLetivo.Columns.AnoLectivo, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, ManualEscolar.Columns.EstaDisponivel, ManualEscolarAnoLetivo.Columns.Profissional, ManualEscolarAnoLetivo.Columns.Recorrente, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, ManualEscolarAnoLetivo.Columns.Preco, ManualEscolarAnoLetivo.Columns.Ativo).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).BuildSqlStatement()
        If lids.Count > 0 Then
            ' The filter is on the link key, not on the textbook key.
            strquery &= "WHERE " & ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo & " IN " & Utils.BuildIN(lids, "")
        End If
        strquery &= " ORDER BY " & ManualEscolar.Columns.Titulo & " asc, " & ManualEscolar.Columns.Disciplina & " asc"
        Dim dt As DataTable = SQL.Q(BdItem.IsConnection, strquery)
        DataTables.UnNullify(dt)
        Dim IdManualAnoLetivo As Integer
        For Each rw As DataRow In dt.Rows
            IdManualAnoLetivo = DataRows.Try(rw, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0)
            ' Rows whose link key is not in lids are skipped; with an empty lids every row is
            ' kept.
            If lids.Count > 0 Then
                If Not lids.Contains(IdManualAnoLetivo) Then
                    Continue For
                End If
            End If
            Dim man As New Manual(DataRows.Try(rw, ManualEscolar.Columns.Pk_ManualEscolar, 0), DataRows.Try(Of String)(rw, ManualEscolar.Columns.Titulo, ""), DataRows.Try(Of String)(rw, ManualEscolar.Columns.Editora, ""), DataRows.Try(Of String)(rw, ManualEscolar.Columns.Isbn, ""), DataRows.Try(Of String)(rw, ManualEscolar.Columns.Autores, ""), DataRows.Try(Of String)(rw, ManualEscolar.Columns.Codigo, ""), DataRows.Try(Of Double)(rw, ManualEscolar.Columns.PrecoReferencia, 0), DataRows.Try(Of String)(rw, ManualEscolar.Columns.Disciplina, ""), DataRows.Try(rw, ManualEscolar.Columns.Fk_AnoEscolarRefer, 0), DataRows.Try(rw, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, 0), DataRows.Try(rw, ManualEscolarAnoLetivo.Columns.AnoLectivo, 0), DataRows.Try(rw, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, 0), DataRows.Try(Of Boolean)(rw, ManualEscolar.Columns.EstaDisponivel, False), DataRows.Try(rw, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0), DataRows.Try(Of Boolean)(rw, ManualEscolarAnoLetivo.Columns.Profissional, False), DataRows.Try(Of Boolean)(rw, ManualEscolarAnoLetivo.Columns.Recorrente, False), DataRows.Try(rw, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, 0), DataRows.Try(Of Double)(rw, ManualEscolarAnoLetivo.Columns.Preco, 0), DataRows.Try(Of Boolean)(rw, ManualEscolarAnoLetivo.Columns.Ativo, False))
            ' DescAno comes from the AnosEscolares dictionary keyed by the link's school year, or
            ' an empty string when that year is not in it.
            man.DescAno = Dictionaries.Try(dicanos, man.Fk_AnoEscolar, "")
            man.DefineNomeAno(man.Profissional, man.Recorrente)
            rval.Add(man)
        Next

        Return rval

    End Function
#End Region

#Region "Manuais Alunos"
    ''' <summary>
    ''' Loads every loan with its candidature, then attaches the Manual of each loan's link. Loans
    ''' come through DALSASE and Manuals through GetManuaisEscolares on the other connection, so the
    ''' two are joined here in memory by link key.
    ''' </summary>
    Public Function GetManuaisAlunos() As List(Of ManuaisAlunos)
        Dim rval As New List(Of ManuaisAlunos)

        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, ManualEscolarAluno.Columns.Data, ManualEscolarAluno.Columns.Turma, ManualEscolarAluno.Columns.Fk_Estado, ManualEscolarAluno.Columns.Valor, ManualEscolarAluno.Columns.Subsidio, ManualEscolarAluno.Columns.Devolucao, ManualEscolarAluno.Columns.NRegisto, Candidatura.Columns.Fk_Turma, Candidatura.Columns.Fk_Ano, Candidatura.Columns.Fk_Aluno, ManualEscolarAluno.Columns.Fk_Candidatura, ManualEscolarAluno.Columns.Bolsa).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)

        ' Needed guard: with no loans the id list would be empty, and GetManuaisEscolares would
        ' then load every link.
        If dt.Rows.Count > 0 Then
            Dim ListaIdManuais As List(Of Integer) = DataTables.Distinct(dt.Select(), ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).ToList

            Dim manuais As List(Of Manual) = GetManuaisEscolares(ListaIdManuais)
            For Each r As DataRow In dt.Rows
                Dim idmanualanoletivo As Integer = DataRows.Try(r, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, 0)
                ' Linear search per loan. A loan whose link is not found gets a placeholder Manual
                ' with zero ids and empty texts, so the loan still appears in the result.
                Dim manuale As Manual = manuais.Find(Function(x) x.ID_ManualEscolarAnoLetivo = idmanualanoletivo)
                If manuale Is Nothing Then
                    manuale = New Manual(0, "", "", "", "", "", 0, "", 0, 0, 0, 0, True, 0, False, False, 0, 0, True)
                End If
                ' FK_Turma, FK_Ano and FK_Aluno are not constructor arguments, so they are set
                ' from the candidature columns afterwards.
                Dim man As New ManuaisAlunos(DataRows.Try(r, ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, 0), DataRows.Try(r, ManualEscolarAluno.Columns.NRegisto, 0), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Data, New Date(1900, 1, 1)), manuale, DataRows.Try(Of String)(r, ManualEscolarAluno.Columns.Turma, ""), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Estado, 0), DataRows.Try(Of Double)(r, ManualEscolarAluno.Columns.Valor, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Subsidio, False), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Devolucao, New Date(1900, 1, 1)), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Candidatura, 0), manuale.ID_ManualEscolarAnoLetivo, DataRows.Try(r, ManualEscolarAluno.Columns.Bolsa, False))
                man.FK_Turma = DataRows.Try(r, Candidatura.Columns.Fk_Turma, 0)
                man.FK_Ano = DataRows.Try(r, Candidatura.Columns.Fk_Ano, 0)
                man.FK_Aluno = DataRows.Try(r, Candidatura.Columns.Fk_Aluno, 0)
                rval.Add(man)
            Next
        End If

        Return rval
    End Function

    ''' <summary>
    ''' Same as GetManuaisAlunos, limited to the loans of one link. All rows share that link, so the
    ''' Find below gives the same Manual for every row and each result holds the same Manual
    ''' instance.
    ''' </summary>
    Public Function GetManuaisAlunosIdManual(IdManualEscolarAnoLetivo As Integer) As List(Of ManuaisAlunos)
        Dim rval As New List(Of ManuaisAlunos)

        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, ManualEscolarAluno.Columns.Data, ManualEscolarAluno.Columns.Turma, ManualEscolarAluno.Columns.Fk_Estado, ManualEscolarAluno.Columns.Valor, ManualEscolarAluno.Columns.Subsidio, ManualEscolarAluno.Columns.Devolucao, ManualEscolarAluno.Columns.NRegisto, Candidatura.Columns.Fk_Turma, Candidatura.Columns.Fk_Ano, Candidatura.Columns.Fk_Aluno, ManualEscolarAluno.Columns.Fk_Candidatura, ManualEscolarAluno.Columns.Bolsa).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).Where(ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).IsEqualTo(IdManualEscolarAnoLetivo).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)

        If dt.Rows.Count > 0 Then
            Dim ListaIdManuais As List(Of Integer) = DataTables.Distinct(dt.Select(), ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).ToList

            Dim manuais As List(Of Manual) = GetManuaisEscolares(ListaIdManuais)

            For Each r As DataRow In dt.Rows
                Dim manuale As Manual = manuais.Find(Function(y) y.ID_ManualEscolarAnoLetivo = IdManualEscolarAnoLetivo)
                If manuale Is Nothing Then
                    manuale = New Manual(0, "", "", "", "", "", 0, "", 0, 0, 0, 0, True, 0, False, False, 0, 0, True)
                End If
                Dim man As New ManuaisAlunos(DataRows.Try(r, ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, 0), DataRows.Try(r, ManualEscolarAluno.Columns.NRegisto, 0), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Data, New Date(1900, 1, 1)), manuale, DataRows.Try(Of String)(r, ManualEscolarAluno.Columns.Turma, ""), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Estado, 0), DataRows.Try(Of Double)(r, ManualEscolarAluno.Columns.Valor, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Subsidio, False), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Devolucao, New Date(1900, 1, 1)), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Candidatura, 0), manuale.ID_ManualEscolarAnoLetivo, DataRows.Try(r, ManualEscolarAluno.Columns.Bolsa, False))
                man.FK_Turma = DataRows.Try(r, Candidatura.Columns.Fk_Turma, 0)
                man.FK_Ano = DataRows.Try(r, Candidatura.Columns.Fk_Ano, 0)
                man.FK_Aluno = DataRows.Try(r, Candidatura.Columns.Fk_Aluno, 0)
                rval.Add(man)
            Next
        End If

        Return rval
    End Function

    ''' <summary>
    ''' Merges the per-date movements of several Manuals into one date-keyed dictionary. Each
    ''' GetManuaisStock call reloads all links, loans and stock records, so the cost grows with
    ''' every Manual in LstMan. Manuals from the same equal group each contribute the movements of
    ''' the whole group.
    ''' </summary>
    Public Function DevMovimentosGlobal(LstMan As List(Of Manual)) As Dictionary(Of DateTime, List(Of InfoManuaisStock))
        Dim rval As New Dictionary(Of DateTime, List(Of InfoManuaisStock))
        Dim rgman As Dictionary(Of DateTime, List(Of InfoManuaisStock))

        For Each Man As Manual In LstMan
            rgman = GetManuaisStock(Man)
            For Each kvp As KeyValuePair(Of DateTime, List(Of InfoManuaisStock)) In rgman
                Dim dt As DateTime = kvp.Key
                Dim lst As List(Of InfoManuaisStock) = kvp.Value
                If Not rval.ContainsKey(dt) Then
                    ' The first list seen for a date is stored as it is, so later AddRange calls
                    ' extend that same list object returned by GetManuaisStock.
                    rval.Add(dt, lst)
                Else
                    rval(dt).AddRange(lst)
                End If
            Next
        Next

        'ordenar por key
        rval = rval.OrderBy(Function(x) x.Key).ToDictionary(Function(x) x.Key, Function(y) y.Value)
        Return rval
    End Function

    ''' <summary>
    ''' Loans of every link equal to the given one, gathered link by link. All loans of all years
    ''' are loaded first and filtered in memory; since ProcuraManuaisIguais ignores the academic
    ''' year, loans of an equal link from another year are included. An unknown link key gives an
    ''' empty list.
    ''' </summary>
    Public Function DevListaManuaisAlunoIguais(PK_ManualEscolarAnoLetivo As Integer) As List(Of ManuaisAlunos)
        Dim lmanuaisalunos As List(Of ManuaisAlunos) = GetManuaisAlunos()
        Dim lalunos As New List(Of ManuaisAlunos)
        Dim lst As List(Of ManuaisAlunos)
        Dim rgmanuais As List(Of Manual) = ProcuraManuaisIguais(PK_ManualEscolarAnoLetivo)
        For n As Integer = 0 To rgmanuais.Count - 1
            Dim man As Manual = rgmanuais(n)
            lst = lmanuaisalunos.FindAll(Function(x) x.Manual.ID_ManualEscolarAnoLetivo = man.ID_ManualEscolarAnoLetivo)
            lalunos.AddRange(lst)
        Next

        Return lalunos
    End Function

    ''' <summary>
    ''' Maps every link key to the stock records of all links equal to it, the link itself included.
    ''' With links 4 and 9 equal, key 4 and key 9 both hold the records of 4 and 9. Each pass scans
    ''' the whole link list, so the work grows with the square of the number of links.
    ''' </summary>
    Public Function DevDicRegistoManuaisIguais() As Dictionary(Of Integer, List(Of RegEntradaSaidaMan))
        Dim manuais As List(Of Manual) = GetManuaisEscolares(New List(Of Integer))
        Dim lregs As List(Of RegEntradaSaidaMan) = ListarRegEntradasSaidasMan()

        Dim rval As New Dictionary(Of Integer, List(Of RegEntradaSaidaMan))
        For Each man As Manual In manuais
            Dim iguais As List(Of Manual) = manuais.FindAll(Function(x) x.ISBN = man.ISBN And x.Fk_AnoEscolarRef = man.Fk_AnoEscolarRef And x.Fk_AnoEscolar = man.Fk_AnoEscolar And x.IDEscola = man.IDEscola And x.Profissional = man.Profissional And x.Recorrente = man.Recorrente And x.Preco = man.Preco)
            'add regentsaida da lista global
            For n As Integer = 0 To iguais.Count - 1
                Dim ma As Manual = iguais(n)
                ' FindAll returns a new list, so the AddRange below never changes lregs itself.
                Dim lst As List(Of RegEntradaSaidaMan) = lregs.FindAll(Function(x) x.FK_ManualEscolarAnoLetivo = ma.ID_ManualEscolarAnoLetivo)
                ' The key is created even when the first equal link has no records, so every link
                ' processed maps to a list, possibly empty.
                If Not rval.ContainsKey(man.ID_ManualEscolarAnoLetivo) Then
                    rval.Add(man.ID_ManualEscolarAnoLetivo, lst)
                Else
                    rval(man.ID_ManualEscolarAnoLetivo).AddRange(lst)
                End If

            Next
        Next
        Return rval
    End Function

    ''' <summary>
    ''' Turns the stock records of the given links into InfoManuaisStock movements, newest first. An
    ''' empty list returns at once without querying.
    ''' </summary>
    Public Function DevListaMovimentosEntradasSaidasMan(LidsManualEscolarAnoLetivo As List(Of Integer)) As List(Of InfoManuaisStock)
        Dim lmov As New List(Of InfoManuaisStock)
        If LidsManualEscolarAnoLetivo.Count = 0 Then Return lmov
        Dim strsql As String = DALSASE.DB.Select().From(RegistoManualEntradaSaida.Schema).BuildSqlStatement()
        strsql &= " Where " & RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo & " in " & Utils.BuildIN(LidsManualEscolarAnoLetivo, "")
        strsql &= " Order by " & RegistoManualEntradaSaida.Columns.DataMovimento & " desc"
        ' Raw SQL built from a DALSASE statement runs on BdItem.IsCandidatura.
        Dim dt As DataTable = SQL.Q(BdItem.IsCandidatura, strsql)
        Dim data As Date
        Dim idmanualanoletivo As Integer
        Dim DataDefault As Date = New Date(1900, 1, 1)

        Dim tipomov As String
        Dim Qt As Integer
        Dim info As InfoManuaisStock
        For Each r As DataRow In dt.Rows
            idmanualanoletivo = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo, 0)
            data = DataRows.Try(Of Date)(r, RegistoManualEntradaSaida.Columns.DataMovimento, New Date(1900, 1, 1))
            tipomov = DataRows.Try(Of String)(r, RegistoManualEntradaSaida.Columns.TipoMovimento, "")
            Qt = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Quantidade, 0)
            info = New InfoManuaisStock
            info.QtEntrada = 0
            info.QtSaida = 0

            ' An entry is booked on the Devolucao side with Data left at the default date, so
            ' GetManuaisStock files it under the movement date as stock coming in. An Entrada of 5
            ' on day D gives QtEntrada 5, Devolucao D and a +5 under D.
            If tipomov = "Entrada" Then
                info.QtEntrada = Qt
                info.Devolucao = data
                info.Data = DataDefault
                info.NomeAlunoOuDescricao = "Entrada Manual"
            End If
            ' Both spellings count as exits, booked on the Data side, so a Saida of 3 on day D
            ' gives Data D and a -3 under D. Any other type leaves both quantities 0, no
            ' description, and the dates as the new InfoManuaisStock holds them.
            If tipomov = "Saida" Or tipomov = "Saída" Then
                info.QtSaida = Qt
                info.Data = data
                info.Devolucao = DataDefault
                info.NomeAlunoOuDescricao = "Saída Manual"
            End If
            lmov.Add(info)
        Next

        Return lmov

    End Function

    ''' <summary>
    ''' Tells stock-record movements from loans by description text alone. The two strings must stay
    ''' identical to those set in DevListaMovimentosEntradasSaidasMan, or stock records are handled
    ''' as one-book loans.
    ''' </summary>
    Private Function IsRegManual(info As InfoManuaisStock) As Boolean
        Return info.NomeAlunoOuDescricao = "Entrada Manual" Or info.NomeAlunoOuDescricao = "Saída Manual"
    End Function

    ''' <summary>
    ''' Builds the dated movements of one link and every link equal to it. Each loan becomes an exit
    ''' on its loan date and a return on its return date, and each stock record becomes an entry or
    ''' exit with its own quantity. Entries are grouped under their date and the dictionary comes
    ''' back sorted by date; each entry's Stock is its own entry minus exit, not a running total.
    ''' </summary>
    Public Function GetManuaisStock(Manual As Manual) As Dictionary(Of DateTime, List(Of InfoManuaisStock))
        Dim rmov As New List(Of InfoManuaisStock)
        Dim manuaisIguais As List(Of ManuaisAlunos) = DevListaManuaisAlunoIguais(Manual.ID_ManualEscolarAnoLetivo)
        ' IdsManuaisEmprestados holds ManualEscolarAnoLetivo ids, which is what GetAlunosComEstesManuais
        ' takes; the names come back keyed by student id.
        Dim IdsManuaisEmprestados = manuaisIguais.Select(Function(x) x.Manual.ID_ManualEscolarAnoLetivo).Distinct.ToList
        Dim dicnomealuno As Dictionary(Of Integer, String) = GetAlunosComEstesManuais(IdsManuaisEmprestados)

        If manuaisIguais.Count > 0 Then
            Dim data, DataDevolucao As Date
            Dim idmanual, idcandidatura, idaluno As Integer
            Dim nome As String
            Dim info As InfoManuaisStock
            Dim prof As Boolean
            For Each ManAluno As ManuaisAlunos In manuaisIguais
                idcandidatura = ManAluno.IdCandidatura
                data = ManAluno.Data
                DataDevolucao = ManAluno.Devolucao
                idmanual = ManAluno.Manual.ID_ManualEscolarAnoLetivo
                idaluno = ManAluno.FK_Aluno
                nome = Dictionaries.Try(dicnomealuno, idaluno, "")
                prof = ManAluno.Manual.Profissional
                ' Quantities start at 0 here; the grouping below sets them for loans.
                info = New InfoManuaisStock(idmanual, idcandidatura, idaluno, nome, data, 0, 0, 0, DataDevolucao)
                rmov.Add(info)
            Next
        End If

        'adicionar registos manuais
        Dim dicreg As Dictionary(Of Integer, List(Of RegEntradaSaidaMan)) = DevDicRegistoManuaisIguais()
        ' Uses the precomputed equal-group records of this link, then re-reads them as movements
        ' by their distinct link keys; the result is Nothing when the link is not among all links.
        Dim lregs As List(Of RegEntradaSaidaMan) = Dictionaries.Try(dicreg, Manual.ID_ManualEscolarAnoLetivo, Nothing)
        If Not lregs Is Nothing Then
            'adiciona info
            Dim lidsmanuais = lregs.Select(Function(x) x.FK_ManualEscolarAnoLetivo).Distinct.ToList
            Dim regpormanual As List(Of InfoManuaisStock) = DevListaMovimentosEntradasSaidasMan(lidsmanuais)
            rmov.AddRange(regpormanual)
        End If

        'ordena por data de entrega
        rmov = rmov.OrderBy(Function(x) x.Data).ToList
        'achatamento das datas
        Dim dicRval As New Dictionary(Of DateTime, List(Of InfoManuaisStock))
        Dim DataDefault As New Date(1900, 1, 1)
        For Each info As InfoManuaisStock In rmov
            ' Keys are created for real loan and exit dates, and for return dates later than the
            ' loan date; the default date never becomes a key through Data.
            If Not dicRval.ContainsKey(info.Data) And Not info.Data = DataDefault Then
                Dim lst As New List(Of InfoManuaisStock)
                dicRval.Add(info.Data, lst)
            End If
            If Not dicRval.ContainsKey(info.Devolucao) And info.Devolucao > info.Data Then
                Dim lst As New List(Of InfoManuaisStock)
                dicRval.Add(info.Devolucao, lst)
            End If

            ' A loan made on day 3 and returned on day 10 gives a copy with QtSaida 1 and Stock -1
            ' under day 3, and another copy with QtEntrada 1 and Stock +1 under day 10. Copies are
            ' needed because the two entries carry different quantities; stock records keep their
            ' own.
            If dicRval.ContainsKey(info.Data) And Not info.Devolucao = info.Data Then
                Dim ninfo As New InfoManuaisStock(info)
                If Not IsRegManual(info) Then
                    ninfo.QtEntrada = 0
                    ninfo.QtSaida = 1
                End If
                ninfo.Stock = ninfo.QtEntrada - ninfo.QtSaida
                dicRval(info.Data).Add(ninfo)
            End If
            ' A loan with no later return date normally has no key for its Devolucao, so only the
            ' -1 on the loan date is recorded.
            If dicRval.ContainsKey(info.Devolucao) And Not info.Devolucao = info.Data Then
                Dim ninfo As New InfoManuaisStock(info)
                If Not IsRegManual(info) Then
                    ninfo.QtEntrada = 1
                    ninfo.QtSaida = 0
                End If
                ninfo.Stock = ninfo.QtEntrada - ninfo.QtSaida
                dicRval(info.Devolucao).Add(ninfo)
            End If

            ' Lent and returned on the same date: the original object is reused with 1 out and 1
            ' in, giving Stock 0 on that date. If that date is the default date no key exists, and
            ' the loan is left out.
            If dicRval.ContainsKey(info.Data) And info.Devolucao = info.Data Then
                If Not IsRegManual(info) Then
                    info.QtSaida = 1
                    info.QtEntrada = 1
                End If
                info.Stock = info.QtEntrada - info.QtSaida
                dicRval(info.Data).Add(info)
            End If
        Next

        ' Final sort by date: with day 10 (+1), day 3 (-1) and day 5 (a stock exit of 2) the keys
        ' come out 3, 5, 10, whatever order they were added in.
        dicRval = dicRval.OrderBy(Function(x) x.Key).ToDictionary(Function(x) x.Key, Function(y) y.Value)
        Return dicRval

    End Function

    ''' <summary>
    ''' All stock records of every link, newest first, with missing values replaced by 0, an empty
    ''' string or the default date.
    ''' </summary>
    Public Function ListarRegEntradasSaidasMan() As List(Of RegEntradaSaidaMan)
        Dim sqlcriteria = DALSASE.DB.Select().From(RegistoManualEntradaSaida.Schema)

        Dim dt As DataTable = sqlcriteria.OrderDesc(RegistoManualEntradaSaida.Columns.DataMovimento).ExecuteDataSet().Tables(0)
        Dim rval As New List(Of RegEntradaSaidaMan)
        Dim RegMan As RegEntradaSaidaMan
        Dim data As DateTime
        Dim qt As Integer
        Dim tipomov As String
        Dim idmanualanoletivo As Integer
        Dim IdRegistoManual As Integer
        For Each r As DataRow In dt.Rows
            IdRegistoManual = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Pk_RegistoManualEntradaSaida, 0)
            idmanualanoletivo = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo, 0)
            data = DataRows.Try(Of Date)(r, RegistoManualEntradaSaida.Columns.DataMovimento, New Date(1900, 1, 1))
            tipomov = DataRows.Try(Of String)(r, RegistoManualEntradaSaida.Columns.TipoMovimento, "")
            qt = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Quantidade, 0)
            RegMan = New RegEntradaSaidaMan(IdRegistoManual, data, qt, tipomov, idmanualanoletivo)
            rval.Add(RegMan)
        Next

        Return rval

    End Function

    ''' <summary>
    ''' Stock records of one link, newest first, read the same way as the overload above.
    ''' </summary>
    Public Function ListarRegEntradasSaidasMan(Manual As Manual) As List(Of RegEntradaSaidaMan)
        Dim sqlcriteria = DALSASE.DB.Select().From(RegistoManualEntradaSaida.Schema).Where(RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo).IsEqualTo(Manual.ID_ManualEscolarAnoLetivo)

        Dim dt As DataTable = sqlcriteria.OrderDesc(RegistoManualEntradaSaida.Columns.DataMovimento).ExecuteDataSet().Tables(0)
        Dim rval As New List(Of RegEntradaSaidaMan)
        Dim RegMan As RegEntradaSaidaMan
        Dim data As DateTime
        Dim qt As Integer
        Dim tipomov As String
        Dim idmanualanoletivo As Integer
        Dim IdRegistoManual As Integer
        For Each r As DataRow In dt.Rows
            IdRegistoManual = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Pk_RegistoManualEntradaSaida, 0)
            idmanualanoletivo = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo, 0)
            data = DataRows.Try(Of Date)(r, RegistoManualEntradaSaida.Columns.DataMovimento, New Date(1900, 1, 1))
            tipomov = DataRows.Try(Of String)(r, RegistoManualEntradaSaida.Columns.TipoMovimento, "")
            qt = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Quantidade, 0)
            RegMan = New RegEntradaSaidaMan(IdRegistoManual, data, qt, tipomov, idmanualanoletivo)
            rval.Add(RegMan)
        Next

        Return rval

    End Function

    ''' <summary>
    ''' Stock records of several links, newest first. An empty id list returns an empty list without
    ''' a query; the raw SQL runs on BdItem.IsCandidatura.
    ''' </summary>
    Public Function ListarRegEntradasSaidasMan(LidsManuaisEcolarAnoLetivo As List(Of Integer)) As List(Of RegEntradaSaidaMan)

        Dim rval As New List(Of RegEntradaSaidaMan)
        If LidsManuaisEcolarAnoLetivo.Count = 0 Then Return rval
        Dim strsql As String = DALSASE.DB.Select().From(RegistoManualEntradaSaida.Schema).BuildSqlStatement
        strsql &= " Where " & RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo & " in " & Utils.BuildIN(LidsManuaisEcolarAnoLetivo, "")
        strsql &= " Order by " & RegistoManualEntradaSaida.Columns.DataMovimento & " desc"
        Dim dt As DataTable = SQL.Q(BdItem.IsCandidatura, strsql)

        Dim RegMan As RegEntradaSaidaMan
        Dim data As DateTime
        Dim qt As Integer
        Dim tipomov As String
        Dim idmanualanoletivo As Integer
        Dim IdRegistoManual As Integer
        For Each r As DataRow In dt.Rows
            IdRegistoManual = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Pk_RegistoManualEntradaSaida, 0)
            idmanualanoletivo = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo, 0)
            data = DataRows.Try(Of Date)(r, RegistoManualEntradaSaida.Columns.DataMovimento, New Date(1900, 1, 1))
            tipomov = DataRows.Try(Of String)(r, RegistoManualEntradaSaida.Columns.TipoMovimento, "")
            qt = DataRows.Try(r, RegistoManualEntradaSaida.Columns.Quantidade, 0)
            RegMan = New RegEntradaSaidaMan(IdRegistoManual, data, qt, tipomov, idmanualanoletivo)
            rval.Add(RegMan)
        Next

        Return rval

    End Function

    ''' <summary>
    ''' Every loan state with key, description and active flag; a missing active flag counts as
    ''' True.
    ''' </summary>
    Public Function GetEstados() As List(Of EstadoManuais)
        Dim rval As New List(Of EstadoManuais)

        Dim dt As DataTable = DALSASE.DB.Select(EstadoManual.Columns.Pk_EstadoManual, EstadoManual.Columns.Descricao, EstadoManual.Columns.Activo).From(EstadoManual.Schema).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)

        For Each r As DataRow In dt.Rows
            rval.Add(New EstadoManuais(DataRows.Try(r, EstadoManual.Columns.Pk_EstadoManual, 0), DataRows.Try(Of String)(r, EstadoManual.Columns.Descricao, ""), DataRows.Try(Of Boolean)(r, EstadoManual.Columns.Activo, True)))
        Next

        Return rval
    End Function
    ''' <summary>
    ''' True when no loan references the state. ApagaEstado deletes without this check, so it
    ''' belongs before that call.
    ''' </summary>
    Public Function CheckPodeApagarEstadoManual(idestado As Integer) As Boolean
        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno).From(ManualEscolarAluno.Schema).Where(ManualEscolarAluno.Columns.Fk_Estado).IsEqualTo(idestado).ExecuteDataSet().Tables(0)
        Return dt.Rows.Count = 0
    End Function

    Public Sub ApagaEstado(idestado As Integer)
        ActiveRecord(Of EstadoManual).Delete(idestado)
    End Sub

    ''' <summary>
    ''' Upserts each state by IdEstado: an id with no row starts a new record, and an existing one
    ''' is overwritten. All records go out in one BatchSave; states absent from the list are neither
    ''' changed nor deleted.
    ''' </summary>
    Public Sub SaveEstados(lestados As List(Of EstadoManuais))
        Dim TabEstados As New EstadoManualCollection()

        For Each Estado As EstadoManuais In lestados
            Dim reg As New EstadoManual(Estado.IdEstado)
            reg.Descricao = Estado.Descricao
            reg.Activo = Estado.Activo
            TabEstados.Add(reg)
        Next

        TabEstados.BatchSave()
    End Sub

    ''' <summary>
    ''' Deletes every stock record of the Manual's link one by one. Any exception returns False, and
    ''' the records deleted before it stay deleted.
    ''' </summary>
    Public Function RemomeLigacaoRegEntradaSaidaManual(Man As Manual) As Boolean
        Try
            Dim dt As DataTable = DALSASE.DB.Select(RegistoManualEntradaSaida.Columns.Pk_RegistoManualEntradaSaida).From(RegistoManualEntradaSaida.Schema).Where(RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo).IsEqualTo(Man.ID_ManualEscolarAnoLetivo).ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ActiveRecord(Of RegistoManualEntradaSaida).Delete(DataRows.Try(r, RegistoManualEntradaSaida.Columns.Pk_RegistoManualEntradaSaida, 0))
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Links counted as equal to the given one: same ISBN, reference year, school year, school,
    ''' flags and price. Academic year and Ativo are not compared, and price uses exact Double
    ''' equality, so 12.5 and 12.50 match while 12.5 and 12.49 do not. An unknown key gives an empty
    ''' list.
    ''' </summary>
    Public Function ProcuraManuaisIguais(PK_ManualEscolarAnoLetivo As Integer) As List(Of Manual)
        Dim rval As New List(Of Manual)
        Dim lmanuais As List(Of Manual) = GetManuaisEscolares(New List(Of Integer))
        Dim man As Manual = lmanuais.Find(Function(x) x.ID_ManualEscolarAnoLetivo = PK_ManualEscolarAnoLetivo)
        If man Is Nothing Then
            Return rval
        End If
        rval = lmanuais.FindAll(Function(x) x.ISBN = man.ISBN And x.Fk_AnoEscolarRef = man.Fk_AnoEscolarRef And x.Fk_AnoEscolar = man.Fk_AnoEscolar And x.IDEscola = man.IDEscola And x.Profissional = man.Profissional And x.Recorrente = man.Recorrente And x.Preco = man.Preco)
        Return rval
    End Function

    ''' <summary>
    ''' Names keyed by the IdentAluno primary key; the callers here pass student ids. An empty list
    ''' returns an empty dictionary without a query. Duplicate ids in lids cause no duplicate keys,
    ''' since each key comes from a distinct row.
    ''' </summary>
    Public Function GetDicNomeAlunosPorCandidaturas(lids As List(Of Integer)) As Dictionary(Of Integer, String)
        Dim dic As New Dictionary(Of Integer, String)
        If lids.Count = 0 Then Return dic

        Dim dt As DataTable
        Dim strquery As String = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.Nome).From(IdentAluno.Schema).BuildSqlStatement()
        If lids.Count > 0 Then
            strquery &= "WHERE " & IdentAluno.Columns.Pk_IdentAluno & " IN " & Utils.BuildIN(lids, "")
        End If
        dt = SQL.Q(BdItem.IsConnection, strquery)

        For Each r As DataRow In dt.Rows
            Dim aluno As New DadosAluno
            aluno.Nome = DataRows.Try(Of String)(r, IdentAluno.Columns.Nome, "")
            aluno.Pk_Aluno = DataRows.Try(r, IdentAluno.Columns.Pk_IdentAluno, 0)
            dic.Add(aluno.Pk_Aluno, aluno.Nome)
        Next

        Return dic
    End Function

    ''' <summary>
    ''' Same lookup as GetDicNomeAlunosPorCandidaturas, returning DadosAluno with name, key and
    ''' NumeroProcesso as an integer (0 when missing).
    ''' </summary>
    Public Function GetDicDadosAlunosPorCandidaturas(lids As List(Of Integer)) As Dictionary(Of Integer, DadosAluno)
        Dim dic As New Dictionary(Of Integer, DadosAluno)
        If lids.Count = 0 Then Return dic

        Dim dt As DataTable
        Dim strquery As String = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.Nome, IdentAluno.Columns.NumeroProcesso).From(IdentAluno.Schema).BuildSqlStatement()
        If lids.Count > 0 Then
            strquery &= "WHERE " & IdentAluno.Columns.Pk_IdentAluno & " IN " & Utils.BuildIN(lids, "")
        End If
        dt = SQL.Q(BdItem.IsConnection, strquery)

        For Each r As DataRow In dt.Rows
            Dim aluno As New DadosAluno
            aluno.Nome = DataRows.Try(Of String)(r, IdentAluno.Columns.Nome, "")
            aluno.Pk_Aluno = DataRows.Try(r, IdentAluno.Columns.Pk_IdentAluno, 0)
            aluno.NumeroProcessoInt = DataRows.Try(r, IdentAluno.Columns.NumeroProcesso, 0)
            dic.Add(aluno.Pk_Aluno, aluno)
        Next

        Return dic
    End Function

#End Region

    ''' <summary>
    ''' Names of the students holding loans of any of the given links, keyed by student id. Loans
    ''' reach students through their candidature, and a student with several loans is listed once.
    ''' An empty id list returns an empty dictionary before querying.
    ''' </summary>
    Public Function GetAlunosComEstesManuais(LidsManualEscolarAnoLetivo As List(Of Integer)) As Dictionary(Of Integer, String)
        Dim dic As New Dictionary(Of Integer, String)

        Dim strsql As String = DALSASE.DB.Select(Candidatura.Columns.Fk_Aluno, Candidatura.Columns.Fk_Turma, Candidatura.Columns.MatriculaLandaRia, Candidatura.Columns.MatriculaCydaNia).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).BuildSqlStatement()
        If LidsManualEscolarAnoLetivo.Count = 0 Then Return dic
        strsql &= " Where " & ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo & " in " & Utils.BuildIN(LidsManualEscolarAnoLetivo, "")
        Dim dt As DataTable = SQL.Q(BdItem.IsCandidatura, strsql)
        Dim lidsalunos As New List(Of Integer)
        Dim idaluno As Integer
        If dt.Rows.Count > 0 Then
            For Each r As DataRow In dt.Rows
                idaluno = DataRows.Try(r, Candidatura.Columns.Fk_Aluno, 0)

                ' lidsalunos holds student ids, which GetDicNomeAlunosPorCandidaturas looks
                ' up against IdentAluno.
                If Not lidsalunos.Contains(idaluno) Then lidsalunos.Add(idaluno)
            Next
        End If

        Return GetDicNomeAlunosPorCandidaturas(lidsalunos)

    End Function

    ''' <summary>
    ''' Same as GetAlunosComEstesManuais, returning DadosAluno entries from
    ''' GetDicDadosAlunosPorCandidaturas.
    ''' </summary>
    Public Function GetDadosAlunosComEstesManuais(LidsManualEscolarAnoLetivo As List(Of Integer)) As Dictionary(Of Integer, DadosAluno)
        Dim dic As New Dictionary(Of Integer, DadosAluno)

        Dim strsql As String = DALSASE.DB.Select(Candidatura.Columns.Fk_Aluno, Candidatura.Columns.Fk_Turma, Candidatura.Columns.MatriculaLandaRia, Candidatura.Columns.MatriculaCydaNia).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).BuildSqlStatement()
        If LidsManualEscolarAnoLetivo.Count = 0 Then Return dic
        strsql &= " Where " & ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo & " in " & Utils.BuildIN(LidsManualEscolarAnoLetivo, "")
        Dim dt As DataTable = SQL.Q(BdItem.IsCandidatura, strsql)
        Dim lidsalunos As New List(Of Integer)
        Dim idaluno As Integer
        If dt.Rows.Count > 0 Then
            For Each r As DataRow In dt.Rows
                idaluno = DataRows.Try(r, Candidatura.Columns.Fk_Aluno, 0)

                If Not lidsalunos.Contains(idaluno) Then lidsalunos.Add(idaluno)
            Next
        End If

        Return GetDicDadosAlunosPorCandidaturas(lidsalunos)

    End Function

    ''' <summary>
    ''' Students holding loans of the given link or any equal link, so loans made under an equal
    ''' link of another academic year are included; GetAlunosComEsteManual looks at the one link
    ''' only.
    ''' </summary>
    Public Function DevAlunosComEsteManual(IdManualEscolarAnoLetivo As Integer) As Dictionary(Of Integer, String)

        Dim manfiltrado As List(Of Manual) = ProcuraManuaisIguais(IdManualEscolarAnoLetivo)
        Dim lids As List(Of Integer) = manfiltrado.Select(Function(x) x.ID_ManualEscolarAnoLetivo).Distinct().ToList

        Return GetAlunosComEstesManuais(lids)
    End Function

    ''' <summary>
    ''' Same group widening as DevAlunosComEsteManual, returning DadosAluno entries.
    ''' </summary>
    Public Function DevDadosAlunosComEsteManual(IdManualEscolarAnoLetivo As Integer) As Dictionary(Of Integer, DadosAluno)
        Dim manfiltrado As List(Of Manual) = ProcuraManuaisIguais(IdManualEscolarAnoLetivo)
        Dim lids As List(Of Integer) = manfiltrado.Select(Function(x) x.ID_ManualEscolarAnoLetivo).Distinct().ToList

        Return GetDadosAlunosComEstesManuais(lids)
    End Function

    ''' <summary>
    ''' Codes 99014 and 99914 give 14, 99015 and 99915 give 15, 99016 and 99916 give 16; any other
    ''' code comes back unchanged, so 7 gives 7.
    ''' </summary>
    Public Function DevIdAnoPeloCodigo(CodigoId As Integer) As Integer
        'Vai tratar da questão de o 99914 ser o 14, o 99915 ser o 15, e o 99916 ser o 16 
        'devolve bom fk ano
        Dim rval As Integer = CodigoId
        If CodigoId = 99014 Or CodigoId = 99914 Then Return 14
        If CodigoId = 99015 Or CodigoId = 99915 Then Return 15
        If CodigoId = 99016 Or CodigoId = 99916 Then Return 16

        Return rval

    End Function

    ''' <summary>
    ''' True when a stock record of this link has exactly this date and type.
    ''' GravaRegistoEntradaSaidaManual stores dates without time, so a Data carrying a time part,
    ''' such as 14:30 on the same day, does not match.
    ''' </summary>
    Public Function ExisteRegistoManualDataN(Data As Date, tipoMov As String, ID_ManualEscolarAnoLetivo As Integer) As Boolean
        Dim dt As DataTable = DALSASE.DB.Select(RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo).From(RegistoManualEntradaSaida.Schema).Where(RegistoManualEntradaSaida.Columns.Fk_ManualEscolarAnoLetivo).IsEqualTo(ID_ManualEscolarAnoLetivo).And(RegistoManualEntradaSaida.Columns.DataMovimento).IsEqualTo(Data).And(RegistoManualEntradaSaida.Columns.TipoMovimento).IsEqualTo(tipoMov).ExecuteDataSet().Tables(0)
        Return (dt.Rows.Count > 0)
    End Function

    ''' <summary>
    ''' Stores one stock record with the time cut from Data and returns it, or Nothing on any
    ''' exception. The type text is stored as given; the readers here recognise only Entrada, Saida
    ''' and Saída.
    ''' </summary>
    Public Function GravaRegistoEntradaSaidaManual(Data As Date, tipo As String, qt As Double, ID_ManualEscolarAnoLetivo As Integer) As RegistoManualEntradaSaida
        Try
            Dim reg As New RegistoManualEntradaSaida
            reg.Fk_ManualEscolarAnoLetivo = ID_ManualEscolarAnoLetivo
            reg.TipoMovimento = tipo
            reg.Quantidade = qt
            reg.DataMovimento = Data.Date
            reg.Save()
            Return reg
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Deletes one stock record by key; True unless the delete throws.
    ''' </summary>
    Public Function RemoveRegEntradaSaidasMan(PK_RegistoManual As Integer) As Boolean
        Try
            ActiveRecord(Of RegistoManualEntradaSaida).Delete(PK_RegistoManual)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Every link of one academic year as a Manual, ordered by title then subject; DescAno is not
    ''' filled here.
    ''' </summary>
    Public Function GetManuaisAnoLetivo(AnoLetivo As Integer) As List(Of Manual)

        Dim rval As New List(Of Manual)
        Dim strquery As String = DALIDENT.DB.Select(ManualEscolar.Columns.Pk_ManualEscolar, ManualEscolar.Columns.Titulo, ManualEscolar.Columns.Editora, ManualEscolar.Columns.Isbn, ManualEscolar.Columns.Autores, ManualEscolar.Columns.Codigo, ManualEscolar.Columns.PrecoReferencia, ManualEscolar.Columns.Disciplina, ManualEscolar.Columns.Fk_AnoEscolarRefer, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, ManualEscolarAnoLetivo.Columns.AnoLectivo, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, ManualEscolar.Columns.EstaDisponivel, ManualEscolarAnoLetivo.Columns.Profissional, ManualEscolarAnoLetivo.Columns.Recorrente, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, ManualEscolarAnoLetivo.Columns.Preco, ManualEscolarAnoLetivo.Columns.Ativo).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).BuildSqlStatement()
        strquery &= " WHERE " & ManualEscolarAnoLetivo.Columns.AnoLectivo & " = " & AnoLetivo
        strquery &= " ORDER BY " & ManualEscolar.Columns.Titulo & " asc, " & ManualEscolar.Columns.Disciplina & " asc"
        Dim dt As DataTable = SQL.Q(BdItem.IsConnection, strquery)

        DataTables.UnNullify(dt)
        Dim IdManualAnoLetivo As Integer
        For Each r As DataRow In dt.Rows
            IdManualAnoLetivo = DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0)
            Dim man As New Manual(DataRows.Try(r, ManualEscolar.Columns.Pk_ManualEscolar, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Titulo, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Editora, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Isbn, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Autores, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Codigo, ""), DataRows.Try(Of Double)(r, ManualEscolar.Columns.PrecoReferencia, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Disciplina, ""), DataRows.Try(r, ManualEscolar.Columns.Fk_AnoEscolarRefer, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.AnoLectivo, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, 0), DataRows.Try(Of Boolean)(r, ManualEscolar.Columns.EstaDisponivel, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Profissional, False), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Recorrente, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, 0), DataRows.Try(Of Double)(r, ManualEscolarAnoLetivo.Columns.Preco, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Ativo, False))
            rval.Add(man)

        Next

        Return rval

    End Function

    ''' <summary>
    ''' Links of one school year and school, either only active or only inactive ones, ordered by
    ''' title then subject; DescAno is not filled.
    ''' </summary>
    Public Function GetManuaisEscolares(FKAno As Integer, FKEscolaAgrupamento As Integer, Ativos As Boolean) As List(Of Manual)

        Dim rval As New List(Of Manual)
        ' The active filter is a text comparison with 'true' or 'false'.
        Dim strAtivos As String = "AND " & ManualEscolarAnoLetivo.Columns.Ativo & "='true' "
        If Not Ativos Then
            strAtivos = "and " & ManualEscolarAnoLetivo.Columns.Ativo & "='false' "
        End If

        Dim strquery As String = DALIDENT.DB.
        Select(ManualEscolar.Columns.Pk_ManualEscolar, ManualEscolar.Columns.Titulo, ManualEscolar.Columns.Editora, ManualEscolar.Columns.Isbn, ManualEscolar.Columns.Autores, ManualEscolar.Columns.Codigo, ManualEscolar.Columns.PrecoReferencia, ManualEscolar.Columns.Disciplina, ManualEscolar.Columns.Fk_AnoEscolarRefer, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, ManualEscolarAnoLetivo.Columns.AnoLectivo, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, ManualEscolar.Columns.EstaDisponivel, ManualEscolarAnoLetivo.Columns.Profissional, ManualEscolarAnoLetivo.Columns.Recorrente, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, ManualEscolarAnoLetivo.Columns.Preco, ManualEscolarAnoLetivo.Columns.Ativo).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).BuildSqlStatement()
        strquery &= "WHERE (" & ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar & " = " & FKAno & ") AND (" & ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento & " = " & FKEscolaAgrupamento & ") "
        strquery &= strAtivos
        strquery &= "ORDER BY " & ManualEscolar.Columns.Titulo & " asc , " & ManualEscolar.Columns.Disciplina & " asc"
        Dim dt As DataTable = SQL.Q(BdItem.IsConnection, strquery)
        DataTables.UnNullify(dt)

        For Each r As DataRow In dt.Rows
            rval.Add(New Manual(DataRows.Try(r, ManualEscolar.Columns.Pk_ManualEscolar, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Titulo, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Editora, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Isbn, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Autores, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Codigo, ""), DataRows.Try(Of Double)(r, ManualEscolar.Columns.PrecoReferencia, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Disciplina, ""), DataRows.Try(r, ManualEscolar.Columns.Fk_AnoEscolarRefer, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.AnoLectivo, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, 0), DataRows.Try(Of Boolean)(r, ManualEscolar.Columns.EstaDisponivel, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Profissional, False), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Recorrente, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, 0), DataRows.Try(Of Double)(r, ManualEscolarAnoLetivo.Columns.Preco, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Ativo, False)))
        Next

        Return rval

    End Function

    ''' <summary>
    ''' Links of one academic year whose Ativo equals Ativos, optionally limited to one school year;
    ''' FKAno 0 or below means all school years. The extra join on NomeAnoEscolar supplies DescAno
    ''' and drops links whose school year has no NomeAnoEscolar row.
    ''' </summary>
    Public Function GetManuaisEscolares(FKAno As Integer, Ativos As Boolean, AnoLetivo As Integer) As List(Of Manual)

        Dim rval As New List(Of Manual)

        ' Concatenating a Boolean yields True or False, so Ativos True compares the column with
        ' the literal 'True'.
        Dim StrAtivos As String = ManualEscolarAnoLetivo.Columns.Ativo & "='" & Ativos & "'"
        Dim strAno As String = ""

        If FKAno > 0 Then
            strAno = " and " & ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar & " = " & FKAno
        End If

        Dim strquery As String = DALIDENT.DB.
        Select(ManualEscolar.Columns.Pk_ManualEscolar, ManualEscolar.Columns.Titulo, ManualEscolar.Columns.Editora, ManualEscolar.Columns.Isbn, ManualEscolar.Columns.Autores, ManualEscolar.Columns.Codigo, ManualEscolar.Columns.PrecoReferencia, ManualEscolar.Columns.Disciplina, ManualEscolar.Columns.Fk_AnoEscolarRefer, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, ManualEscolarAnoLetivo.Columns.AnoLectivo, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, ManualEscolar.Columns.EstaDisponivel, ManualEscolarAnoLetivo.Columns.Profissional, ManualEscolarAnoLetivo.Columns.Recorrente, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, NomeAnoEscolar.Columns.Designacao, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, ManualEscolarAnoLetivo.Columns.Preco, ManualEscolarAnoLetivo.Columns.Ativo).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, ManualEscolarAnoLetivo.Fk_AnoEscolarColumn).BuildSqlStatement()
        strquery &= "WHERE (" & StrAtivos & ")"
        strquery &= strAno
        strquery &= " and " & ManualEscolarAnoLetivo.Columns.AnoLectivo & "=" & AnoLetivo
        strquery &= " ORDER BY " & ManualEscolar.Columns.Titulo & " asc, " & ManualEscolar.Columns.Disciplina & " asc"

        Dim dt As DataTable = SQL.Q(BdItem.IsConnection, strquery)
        DataTables.UnNullify(dt)
        Dim man As Manual
        For Each r As DataRow In dt.Rows
            man = New Manual(DataRows.Try(r, ManualEscolar.Columns.Pk_ManualEscolar, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Titulo, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Editora, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Isbn, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Autores, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Codigo, ""), DataRows.Try(Of Double)(r, ManualEscolar.Columns.PrecoReferencia, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Disciplina, ""), DataRows.Try(r, ManualEscolar.Columns.Fk_AnoEscolarRefer, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.AnoLectivo, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, 0), DataRows.Try(Of Boolean)(r, ManualEscolar.Columns.EstaDisponivel, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Profissional, False), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Recorrente, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, 0), DataRows.Try(Of Double)(r, ManualEscolarAnoLetivo.Columns.Preco, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Ativo, False))
            man.DescAno = DataRows.Try(r, NomeAnoEscolar.Columns.Designacao)
            rval.Add(man)
        Next

        Return rval

    End Function

    ''' <summary>
    ''' Links of one academic year, active and inactive alike, optionally limited to one school
    ''' year, with DescAno from NomeAnoEscolar as in the overload above.
    ''' </summary>
    Public Function GetManuaisEscolares(FKAno As Integer, AnoLetivo As Integer) As List(Of Manual)

        Dim rval As New List(Of Manual)
        Dim strAno As String = ""
        If FKAno > 0 Then
            strAno = " where " & ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar & " = " & FKAno
        End If

        Dim strquery As String = DALIDENT.DB.
        Select(ManualEscolar.Columns.Pk_ManualEscolar, ManualEscolar.Columns.Titulo, ManualEscolar.Columns.Editora, ManualEscolar.Columns.Isbn, ManualEscolar.Columns.Autores, ManualEscolar.Columns.Codigo, ManualEscolar.Columns.PrecoReferencia, ManualEscolar.Columns.Disciplina, ManualEscolar.Columns.Fk_AnoEscolarRefer, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, ManualEscolarAnoLetivo.Columns.AnoLectivo, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, ManualEscolar.Columns.EstaDisponivel, ManualEscolarAnoLetivo.Columns.Profissional, ManualEscolarAnoLetivo.Columns.Recorrente, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, NomeAnoEscolar.Columns.Designacao, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, ManualEscolarAnoLetivo.Columns.Preco, ManualEscolarAnoLetivo.Columns.Ativo).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, ManualEscolarAnoLetivo.Fk_AnoEscolarColumn).BuildSqlStatement()
        strquery &= strAno
        ' The academic-year filter opens the WHERE when no school-year filter did: FKAno 0 and
        ' AnoLetivo 5 give " where AnoLectivo=5", while FKAno 3 gives " where Fk_AnoEscolar = 3
        ' and AnoLectivo=5".
        strquery &= If(strAno = "", " where ", " and ") & ManualEscolarAnoLetivo.Columns.AnoLectivo & "=" & AnoLetivo
        strquery &= " ORDER BY " & ManualEscolar.Columns.Titulo & " asc, " & ManualEscolar.Columns.Disciplina & " asc"

        Dim dt As DataTable = SQL.Q(BdItem.IsConnection, strquery)
        DataTables.UnNullify(dt)
        Dim man As Manual
        For Each r As DataRow In dt.Rows
            man = New Manual(DataRows.Try(r, ManualEscolar.Columns.Pk_ManualEscolar, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Titulo, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Editora, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Isbn, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Autores, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Codigo, ""), DataRows.Try(Of Double)(r, ManualEscolar.Columns.PrecoReferencia, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Disciplina, ""), DataRows.Try(r, ManualEscolar.Columns.Fk_AnoEscolarRefer, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_EscolaAgrupamento, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.AnoLectivo, 0), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.UnidadesIniciais, 0), DataRows.Try(Of Boolean)(r, ManualEscolar.Columns.EstaDisponivel, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Profissional, False), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Recorrente, False), DataRows.Try(r, ManualEscolarAnoLetivo.Columns.Fk_AnoEscolar, 0), DataRows.Try(Of Double)(r, ManualEscolarAnoLetivo.Columns.Preco, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAnoLetivo.Columns.Ativo, False))
            man.DescAno = DataRows.Try(r, NomeAnoEscolar.Columns.Designacao)
            rval.Add(man)
        Next

        Return rval

    End Function
    ''' <summary>
    ''' Loans of one candidature with their Manuals. This query has no candidature join, so
    ''' FK_Turma, FK_Ano and FK_Aluno are not set; a loan whose link is not found gets the
    ''' placeholder Manual.
    ''' </summary>
    Public Function GetManuaisAlunoPelaCandidatura(idcandidatura As Integer) As List(Of ManuaisAlunos)
        Dim rval As New List(Of ManuaisAlunos)

        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, ManualEscolarAluno.Columns.Data, ManualEscolarAluno.Columns.Turma, ManualEscolarAluno.Columns.Fk_Estado, ManualEscolarAluno.Columns.Valor, ManualEscolarAluno.Columns.Subsidio, ManualEscolarAluno.Columns.Devolucao, ManualEscolarAluno.Columns.NRegisto, ManualEscolarAluno.Columns.Bolsa).From(ManualEscolarAluno.Schema).Where(ManualEscolarAluno.Columns.Fk_Candidatura).IsEqualTo(idcandidatura).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)

        If dt.Rows.Count > 0 Then
            Dim ListaIdManuais As List(Of Integer) = DataTables.Distinct(dt.Select(), ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).ToList

            Dim manuais As List(Of Manual) = GetManuaisEscolares(ListaIdManuais)
            For Each r As DataRow In dt.Rows
                Dim idmanualanoletivo As Integer = DataRows.Try(r, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, 0)
                Dim manuale As Manual = manuais.Find(Function(x) x.ID_ManualEscolarAnoLetivo = idmanualanoletivo)
                If manuale Is Nothing Then
                    manuale = New Manual(0, "", "", "", "", "", 0, "", 0, 0, 0, 0, True, 0, False, False, 0, 0, True)
                End If
                rval.Add(New ManuaisAlunos(DataRows.Try(r, ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, 0), DataRows.Try(r, ManualEscolarAluno.Columns.NRegisto, 0), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Data, New Date(1900, 1, 1)), manuale, DataRows.Try(Of String)(r, ManualEscolarAluno.Columns.Turma, ""), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Estado, 0), DataRows.Try(Of Double)(r, ManualEscolarAluno.Columns.Valor, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Subsidio, False), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Devolucao, New Date(1900, 1, 1)), idcandidatura, manuale.ID_ManualEscolarAnoLetivo, DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Bolsa, False)))
            Next
        End If
        Return rval
    End Function

    ''' <summary>
    ''' Distinct candidature keys with at least one loan in the academic year. DataTables.Distinct
    ''' reads the column by the literal name Fk_Candidatura, which has to match the selected
    ''' column's name.
    ''' </summary>
    Public Function GetCandidaturasAseComManuais(AnoLetivo As Integer) As List(Of Integer)

        Dim dt As DataTable = DALSASE.DB.Select("DISTINCT " & ManualEscolarAluno.Columns.Fk_Candidatura).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).Where(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLetivo).ExecuteDataSet().Tables(0)

        Return DataTables.Distinct(dt, "Fk_Candidatura").ToList

    End Function

    ''' <summary>
    ''' All loans whose candidature belongs to the academic year, built as in GetManuaisAlunos with
    ''' class, year and student ids taken from the candidature.
    ''' </summary>
    Public Function GetManuaisAlunos(AnoLetivo As Integer) As List(Of ManuaisAlunos)
        Dim rval As New List(Of ManuaisAlunos)

        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, ManualEscolarAluno.Columns.Data, ManualEscolarAluno.Columns.Turma, ManualEscolarAluno.Columns.Fk_Estado, ManualEscolarAluno.Columns.Valor, ManualEscolarAluno.Columns.Subsidio, ManualEscolarAluno.Columns.Devolucao, ManualEscolarAluno.Columns.NRegisto, Candidatura.Columns.Fk_Turma, Candidatura.Columns.Fk_Ano, Candidatura.Columns.Fk_Aluno, ManualEscolarAluno.Columns.Fk_Candidatura, ManualEscolarAluno.Columns.Bolsa).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).Where(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLetivo).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)

        If dt.Rows.Count > 0 Then
            Dim ListaIdManuais As List(Of Integer) = DataTables.Distinct(dt.Select(), ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).ToList

            Dim manuais As List(Of Manual) = GetManuaisEscolares(ListaIdManuais)
            For Each r As DataRow In dt.Rows
                Dim idmanualanoletivo As Integer = DataRows.Try(r, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, 0)
                Dim manuale As Manual = manuais.Find(Function(x) x.ID_ManualEscolarAnoLetivo = idmanualanoletivo)
                If manuale Is Nothing Then
                    manuale = New Manual(0, "", "", "", "", "", 0, "", 0, 0, 0, 0, True, 0, False, False, 0, 0, True)
                End If
                Dim man As New ManuaisAlunos(DataRows.Try(r, ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, 0), DataRows.Try(r, ManualEscolarAluno.Columns.NRegisto, 0), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Data, New Date(1900, 1, 1)), manuale, DataRows.Try(Of String)(r, ManualEscolarAluno.Columns.Turma, ""), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Estado, 0), DataRows.Try(Of Double)(r, ManualEscolarAluno.Columns.Valor, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Subsidio, False), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Devolucao, New Date(1900, 1, 1)), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Candidatura, 0), manuale.ID_ManualEscolarAnoLetivo, DataRows.Try(r, ManualEscolarAluno.Columns.Bolsa, False))
                man.FK_Turma = DataRows.Try(r, Candidatura.Columns.Fk_Turma, 0)
                man.FK_Ano = DataRows.Try(r, Candidatura.Columns.Fk_Ano, 0)
                man.FK_Aluno = DataRows.Try(r, Candidatura.Columns.Fk_Aluno, 0)
                rval.Add(man)
            Next
        End If

        Return rval
    End Function

    ''' <summary>
    ''' All loans of one student across every candidature; only FK_Aluno is set from the
    ''' candidature.
    ''' </summary>
    Public Function GetManuaisAlunoPeloAluno(idAluno As Integer) As List(Of ManuaisAlunos)
        Dim rval As New List(Of ManuaisAlunos)

        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, ManualEscolarAluno.Columns.Data, ManualEscolarAluno.Columns.Turma, ManualEscolarAluno.Columns.Fk_Estado, ManualEscolarAluno.Columns.Valor, ManualEscolarAluno.Columns.Subsidio, ManualEscolarAluno.Columns.Devolucao, ManualEscolarAluno.Columns.NRegisto, ManualEscolarAluno.Columns.Fk_Candidatura, Candidatura.Columns.Fk_Aluno, ManualEscolarAluno.Columns.Bolsa).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).Where(Candidatura.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)

        If dt.Rows.Count > 0 Then
            Dim ListaIdManuais As List(Of Integer) = DataTables.Distinct(dt.Select(), ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).ToList

            Dim manuais As List(Of Manual) = GetManuaisEscolares(ListaIdManuais)
            For Each r As DataRow In dt.Rows
                Dim idmanualanoletivo As Integer = DataRows.Try(r, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, 0)
                Dim manuale As Manual = manuais.Find(Function(x) x.ID_ManualEscolarAnoLetivo = idmanualanoletivo)
                If manuale Is Nothing Then
                    manuale = New Manual(0, "", "", "", "", "", 0, "", 0, 0, 0, 0, True, 0, False, False, 0, 0, True)
                End If
                Dim man As New ManuaisAlunos(DataRows.Try(r, ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, 0), DataRows.Try(r, ManualEscolarAluno.Columns.NRegisto, 0), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Data, New Date(1900, 1, 1)), manuale, DataRows.Try(Of String)(r, ManualEscolarAluno.Columns.Turma, ""), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Estado, 0), DataRows.Try(Of Double)(r, ManualEscolarAluno.Columns.Valor, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Subsidio, False), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Devolucao, New Date(1900, 1, 1)), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Candidatura, 0), manuale.ID_ManualEscolarAnoLetivo, DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Bolsa, False))
                man.FK_Aluno = DataRows.Try(r, Candidatura.Columns.Fk_Aluno, 0)
                rval.Add(man)
            Next
        End If
        Return rval
    End Function

    ''' <summary>
    ''' Loans of one academic year, optionally limited to one school year through the candidature;
    ''' idanoescolarfiltro 0 means all school years. The raw SQL runs on BdItem.IsCandidatura.
    ''' </summary>
    Public Function GetManuaisTotaisEmAnoLectivo(anolectivo As Integer, idanoescolarfiltro As Integer) As List(Of ManuaisAlunos)
        Dim rval As New List(Of ManuaisAlunos)

        Dim strquery As String = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, ManualEscolarAluno.Columns.Data, ManualEscolarAluno.Columns.Turma, ManualEscolarAluno.Columns.Fk_Estado, ManualEscolarAluno.Columns.Valor, ManualEscolarAluno.Columns.Subsidio, ManualEscolarAluno.Columns.Devolucao, ManualEscolarAluno.Columns.NRegisto, ManualEscolarAluno.Columns.Fk_Candidatura, ManualEscolarAluno.Columns.Bolsa).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).BuildSqlStatement()
        strquery &= " WHERE " & Candidatura.Columns.AnoLectivo & " = " & anolectivo
        If Not idanoescolarfiltro = 0 Then
            strquery &= " AND " & Candidatura.Columns.Fk_Ano & " = " & idanoescolarfiltro
        End If

        Dim dt As DataTable = SQL.Q(BdItem.IsCandidatura, strquery)
        DataTables.UnNullify(dt)

        If dt.Rows.Count > 0 Then
            Dim ListaIdManuais As List(Of Integer) = DataTables.Distinct(dt.Select(), ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).ToList
            Dim manuais As List(Of Manual) = GetManuaisEscolares(ListaIdManuais)
            For Each r As DataRow In dt.Rows
                Dim idmanualanoletivo As Integer = DataRows.Try(r, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, 0)
                Dim manuale As Manual = manuais.Find(Function(x) x.ID_ManualEscolarAnoLetivo = idmanualanoletivo)
                If manuale Is Nothing Then
                    ' Loans whose link is not found are dropped here, while the other loan readers
                    ' keep them with a placeholder Manual.
                    Continue For
                End If
                rval.Add(New ManuaisAlunos(DataRows.Try(r, ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, 0), DataRows.Try(r, ManualEscolarAluno.Columns.NRegisto, 0), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Data, New Date(1900, 1, 1)), manuale, DataRows.Try(Of String)(r, ManualEscolarAluno.Columns.Turma, ""), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Estado, 0), DataRows.Try(Of Double)(r, ManualEscolarAluno.Columns.Valor, 0), DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Subsidio, False), DataRows.Try(Of Date)(r, ManualEscolarAluno.Columns.Devolucao, New Date(1900, 1, 1)), DataRows.Try(r, ManualEscolarAluno.Columns.Fk_Candidatura, 0), manuale.ID_ManualEscolarAnoLetivo, DataRows.Try(Of Boolean)(r, ManualEscolarAluno.Columns.Bolsa, False)))
            Next
        End If
        Return rval
    End Function

    ''' <summary>
    ''' Textbooks by ManualEscolar key without any link data, so the link-level constructor
    ''' arguments are zero or False. An empty list loads every textbook.
    ''' </summary>
    Public Function GetManuaisIdManuais(lidsManualEscolar As List(Of Integer)) As List(Of Manual)

        Dim rval As New List(Of Manual)
        Dim strquery As String = DALIDENT.DB.
        Select(ManualEscolar.Columns.Pk_ManualEscolar, ManualEscolar.Columns.Titulo, ManualEscolar.Columns.Editora, ManualEscolar.Columns.Isbn, ManualEscolar.Columns.Autores, ManualEscolar.Columns.Codigo, ManualEscolar.Columns.PrecoReferencia, ManualEscolar.Columns.Disciplina, ManualEscolar.Columns.Fk_AnoEscolarRefer).From(ManualEscolar.Schema).BuildSqlStatement
        If lidsManualEscolar.Count > 0 Then
            strquery &= "WHERE " & ManualEscolar.Columns.Pk_ManualEscolar & " IN " & Utils.BuildIN(lidsManualEscolar, "")
        End If
        Dim dt As DataTable = SQL.Q(BdItem.IsConnection, strquery)
        DataTables.UnNullify(dt)
        Dim idmanual As Integer
        For Each r As DataRow In dt.Rows
            idmanual = DataRows.Try(r, ManualEscolar.Columns.Pk_ManualEscolar, 0)
            If lidsManualEscolar.Count > 0 Then
                If Not lidsManualEscolar.Contains(idmanual) Then
                    Continue For
                End If
            End If
            Dim man As New Manual(DataRows.Try(r, ManualEscolar.Columns.Pk_ManualEscolar, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Titulo, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Editora, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Isbn, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Autores, ""), DataRows.Try(Of String)(r, ManualEscolar.Columns.Codigo, ""), DataRows.Try(Of Double)(r, ManualEscolar.Columns.PrecoReferencia, 0), DataRows.Try(Of String)(r, ManualEscolar.Columns.Disciplina, ""), DataRows.Try(r, ManualEscolar.Columns.Fk_AnoEscolarRefer, 0), 0, 0, 0.0, False, 0, False, False, 0, 0.0, False)
            rval.Add(man)
        Next
        Return rval
    End Function

    ''' <summary>
    ''' Per-tier distribution flags of one academic year, each with its textbook attached. Fk_Manual
    ''' holds a ManualEscolar key and is matched against IDManual. The early return keeps an empty
    ''' id list from loading every textbook.
    ''' </summary>
    Public Function GetDistribuicaoManuaisEscolaresPorAnoLectivo(anolectivo As Integer) As List(Of DistribuicaoManualEscaloes)

        Dim rval As New List(Of DistribuicaoManualEscaloes)
        Dim dt As DataTable = DALSASE.DB.Select(DistribuicaoManuaisPorEscalo.Columns.Pk_DistribuicaoManuaisPorEscaloes, DistribuicaoManuaisPorEscalo.Columns.Fk_Manual, DistribuicaoManuaisPorEscalo.Columns.EscalaoA, DistribuicaoManuaisPorEscalo.Columns.EscalaoB, DistribuicaoManuaisPorEscalo.Columns.EscalaoPOPHA, DistribuicaoManuaisPorEscalo.Columns.EscalaoPOPHB).From(DistribuicaoManuaisPorEscalo.Schema).Where(DistribuicaoManuaisPorEscalo.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)

        If dt.Rows.Count = 0 Then
            Return rval
        End If

        Dim ListaIdManuais As List(Of Integer) = DataTables.Distinct(dt.Select(), DistribuicaoManuaisPorEscalo.Columns.Fk_Manual).ToList

        Dim manuais As List(Of Manual) = GetManuaisIdManuais(ListaIdManuais)

        For Each r As DataRow In dt.Rows
            Dim id As Integer = DataRows.Try(r, DistribuicaoManuaisPorEscalo.Columns.Fk_Manual, 0)
            Dim Manual As Manual = manuais.Find(Function(x) x.IDManual = id)
            ' Rows whose textbook is not found are skipped.
            If Manual Is Nothing Then Continue For
            rval.Add(New DistribuicaoManualEscaloes(DataRows.Try(r, DistribuicaoManuaisPorEscalo.Columns.Pk_DistribuicaoManuaisPorEscaloes, 0), Manual, Manual.IDManual, DataRows.Try(Of Boolean)(r, DistribuicaoManuaisPorEscalo.Columns.EscalaoA, False), DataRows.Try(Of Boolean)(r, DistribuicaoManuaisPorEscalo.Columns.EscalaoB, False), DataRows.Try(Of Boolean)(r, DistribuicaoManuaisPorEscalo.Columns.EscalaoPOPHA, False), DataRows.Try(Of Boolean)(r, DistribuicaoManuaisPorEscalo.Columns.EscalaoPOPHB, False)))
        Next

        Return rval
    End Function

    ''' <summary>
    ''' Distinct candidature keys of the academic year with a loan of exactly this link; equal links
    ''' are not included.
    ''' </summary>
    Public Function GetListaIdsCandidaturasRequisitantesManual(IdManualEscolarAnoLetivo As Integer, anolectivo As Integer) As List(Of Integer)

        'manuais alunos associados ao IdManualEscolarAnoLetivo
        'filtra apenas os que existem no ano selecionado

        Return DataTables.Distinct(Of Integer)(DALSASE.DB.Select(ManualEscolarAluno.Columns.Fk_Candidatura).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).Where(ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).IsEqualTo(IdManualEscolarAnoLetivo).And(Candidatura.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet.Tables(0), ManualEscolarAluno.Columns.Fk_Candidatura).ToList

    End Function

    ''' <summary>
    ''' True when this candidature has at least one loan of exactly this link.
    ''' </summary>
    Public Function AlunoTemManual(IdCandidatura As Integer, IdManualEscolarAnoLetivo As Integer) As Boolean
        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno).From(ManualEscolarAluno.Schema).Where(ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).IsEqualTo(IdManualEscolarAnoLetivo).And(ManualEscolarAluno.Columns.Fk_Candidatura).IsEqualTo(IdCandidatura).ExecuteDataSet().Tables(0)
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Deletes one loan and, when asked, clears the candidature's EmprestimoLivros if no loans are
    ''' left. The deletion comes first, so the remaining-loan check no longer counts it. A key of 0
    ''' stops before the candidature is touched.
    ''' </summary>
    Public Sub RetiraLigacaoAlunoManual(idalunomanual As Integer, verificaTiraEmprestimo As Boolean, idcandidatura As Integer)
        ActiveRecord(Of ManualEscolarAluno).Delete(idalunomanual)
        If idalunomanual = 0 Then Return
        If verificaTiraEmprestimo Then
            'remover campo empréstimo de livros de ASE
            RetiraEmprestimoLivrosCandidatura(idcandidatura)
        End If

    End Sub

    ''' <summary>
    ''' Upserts a batch of loans and then marks the first item's candidature as borrowing books. The
    ''' whole list is taken to belong to one candidature, and it must not be empty, because its
    ''' first item is read after the loop.
    ''' </summary>
    Public Sub SaveManuaisAlunos(lmanuais As List(Of ManuaisAlunos), Utilizador As String)

        Dim nreg As Integer = 0
        Dim Aluno As ManualEscolarAluno
        Dim numRegisto As Integer
        For Each ManualAluno As ManuaisAlunos In lmanuais
            Aluno = New ManualEscolarAluno(ManualAluno.IdManualAluno)
            numRegisto = ManualAluno.NRegisto
            ' Only loans with NRegisto 0 are numbered, counting 1, 2 and on within this call and
            ' ignoring numbers already stored: NRegisto values [0, 7, 0] become [1, 7, 2]. The
            ' number is also written back to the item.
            If numRegisto = 0 Then
                numRegisto = nreg + 1
                nreg = numRegisto
                ManualAluno.NRegisto = numRegisto
            End If
            Aluno.NRegisto = numRegisto
            Aluno.Data = ManualAluno.Data
            Aluno.Fk_Candidatura = ManualAluno.IdCandidatura
            Aluno.Fk_ManualEscolarAnoLetivo = ManualAluno.FK_ManualEscolarAnoLetivo
            Aluno.Turma = ManualAluno.Turma
            Aluno.Fk_Estado = ManualAluno.IdEstado
            Aluno.Valor = ManualAluno.Valor
            Aluno.Subsidio = ManualAluno.Subsidio
            Aluno.Bolsa = ManualAluno.Bolsa
            Aluno.Devolucao = ManualAluno.Devolucao
            Aluno.Save(Utilizador)
            ' The new key goes back on the item, so saving the same list again updates these loans
            ' instead of adding new ones.
            ManualAluno.IdManualAluno = Aluno.Pk_ManualEscolarAluno
        Next

        Dim can As New Candidatura(lmanuais(0).IdCandidatura)
        ' No candidature with that key, so there is nothing to flag.
        If can.IsNew Then Return
        can.EmprestimoLivros = True
        can.Save(Utilizador)

    End Sub

    ''' <summary>
    ''' School key of a class. Professional classes are looked up in CydaNiaDAL's Turma table and
    ''' others in DALENSINOBASICO's, returning the first column of the first row, or 0 when none. On
    ''' the professional path any exception leaves the table empty and gives 0; on the other path
    ''' exceptions propagate.
    ''' </summary>
    Public Function DevIdEscolaPelaTurma(IdTurma As Integer, Profissional As Boolean) As Integer

        Dim rval As Integer = 0

        Dim dt As New DataTable
        If Profissional Then
            Try
                dt = CydaNiaDAL.DAL.DB.Select(CydaNiaDAL.DAL.Turma.Columns.Fk_EscolaAgrupamento).From(CydaNiaDAL.DAL.Turma.Schema).Where(CydaNiaDAL.DAL.Turma.Columns.Pk_Turma).IsEqualTo(IdTurma).ExecuteDataSet().Tables(0)
            Catch ex As Exception
            End Try
        Else
            dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Fk_Escola).From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(IdTurma).ExecuteDataSet().Tables(0)
        End If

        If dt.Rows.Count > 0 Then
            ' The first column is Fk_EscolaAgrupamento on the professional path and Fk_Escola on
            ' the other.
            rval = CInt(dt.Rows(0)(0))
        End If

        Return rval
    End Function

    ''' <summary>
    ''' Highest NRegisto among this candidature's loans, or 0: MAX over no rows gives NULL, which
    ''' IsNumeric rejects. Loans numbered 1, 2 and 5 give 5.
    ''' </summary>
    Public Function DevMaxNRegistoManualAluno(IdCandidatura As Integer) As Integer
        Dim dt As DataTable = DALSASE.DB.Select("MAX(" & ManualEscolarAluno.Columns.NRegisto & ")").From(ManualEscolarAluno.Schema).Where(ManualEscolarAluno.Columns.Fk_Candidatura).IsEqualTo(IdCandidatura).ExecuteDataSet().Tables(0)
        Dim rval As Integer = 0
        If dt.Rows.Count > 0 Then
            If IsNumeric(dt.Rows(0)(0)) Then
                rval = CInt(dt.Rows(0)(0))
            End If
        End If

        Return rval
    End Function

    'remove o emprestimolivros caso também o Aluno não tenha mais manuais
    Private Sub RetiraEmprestimoLivrosCandidatura(idcandidatura As Integer)
        'verifica se tem outras entradas associadas na tabela ManuaisAlunos
        If AlunoTemManuais(idcandidatura) Then Return


        ' Reached only when the candidature has no loans left; an unknown candidature is left
        ' alone.
        Dim can As New Candidatura(idcandidatura)
        If can.IsNew Then Return
        can.EmprestimoLivros = False
        can.Save()
    End Sub

    ''' <summary>
    ''' True when the candidature has any loan, of any link or year.
    ''' </summary>
    Private Function AlunoTemManuais(idcandidatura As Integer) As Boolean
        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).From(ManualEscolarAluno.Schema).Where(ManualEscolarAluno.Columns.Fk_Candidatura).IsEqualTo(idcandidatura).ExecuteDataSet().Tables(0)
        Return dt.Rows.Count > 0
    End Function


    ''' <summary>
    ''' Candidatures of one school year and academic year as a raw DataTable. Unlike the other
    ''' readers it is not passed through UnNullify, so NULL columns reach the caller as DBNull.
    ''' </summary>
    Public Function DaCandidaturasParaDistribuicaoManuais(anolectivo As Integer, idano As Integer) As DataTable
        Return DALSASE.DB.Select(Candidatura.Columns.Pk_Candidatura, Candidatura.Columns.Fk_Escalao, Candidatura.Columns.NomeTurma, Candidatura.Columns.Repetente, Candidatura.Columns.Fk_Turma, Candidatura.Columns.Fk_Aluno, Candidatura.Columns.Fk_Matricula, Candidatura.Columns.MatriculaCydaNia, Candidatura.Columns.Fk_Escola, Candidatura.Columns.SemLivros).From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Ano).IsEqualTo(idano).And(Candidatura.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet().Tables(0)
    End Function

    ''' <summary>
    ''' Key of the state whose description is exactly Novo, loaded through the record's
    ''' column-and-value constructor.
    ''' </summary>
    Public Function TentaEncontrarEstadoNovo() As Integer
        Return New EstadoManual(EstadoManual.Columns.Descricao, "Novo").Pk_EstadoManual
    End Function

    ''' <summary>
    ''' Upserts each distribution row by ID_LigacaoManualEscaloes, stamping the academic year and
    ''' storing IdManual as Fk_Manual, then writes all rows in one BatchSave. Rows not in the list
    ''' are left as they are.
    ''' </summary>
    Public Sub GravaRegistosDistribuicaoManuaisPorEscalao(ldistribuicao As List(Of DistribuicaoManualEscaloes), anolectivo As Integer)

        Dim TabDistribuicoes As New DistribuicaoManuaisPorEscaloCollection
        For Each d As DistribuicaoManualEscaloes In ldistribuicao
            Dim reg As New DistribuicaoManuaisPorEscalo(d.ID_LigacaoManualEscaloes)
            reg.AnoLectivo = anolectivo
            reg.Fk_Manual = d.IdManual
            reg.EscalaoA = d.EscalaoA
            reg.EscalaoB = d.EscalaoB
            reg.EscalaoPOPHA = d.EscalaoPOPHA
            reg.EscalaoPOPHB = d.EscalaoPOPHB
            TabDistribuicoes.Add(reg)
        Next
        TabDistribuicoes.BatchSave()

    End Sub

#Region "Corrigir valores preços distribuição não utilizar mais"

    ''' <summary>
    ''' Fills the Valor of the academic year's loans that have Valor 0 with the current price of
    ''' their link, issuing one UPDATE per loan. A link with no price found writes 0, so that loan
    ''' keeps 0. With no such loans it returns before loading any prices.
    ''' </summary>
    Public Sub CorrigePrecoManuaisDistribuidos(anolectivo As Integer) 'NAO UTILIZAR MAIS
        'corrigir preco valor
        'obter precos
        'obter lista manauis alunos com precossociais a 0
        Dim strsql As String = ""

        Dim dt As DataTable = DALSASE.DB.Select(ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).Where(ManualEscolarAluno.Columns.Valor).IsEqualTo(0).And(Candidatura.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteDataSet().Tables(0)
        DataTables.UnNullify(dt)
        If dt.Rows.Count = 0 Then Return
        Dim lids As List(Of Integer) = DataTables.Distinct(dt.Select(), ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).ToList
        Dim precos As IDictionary(Of Integer, Double) = GetPrecosLivros(lids)
        'update de cada e um
        Dim idmanualaluno As Integer
        Dim idmanual As Integer
        Dim preco As Double

        For Each r As DataRow In dt.Rows
            idmanualaluno = DataRows.Try(r, ManualEscolarAluno.Columns.Pk_ManualEscolarAluno, 0)
            idmanual = DataRows.Try(r, ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo, 0)
            preco = If(precos.ContainsKey(idmanual), precos.Item(idmanual), 0)
            ' CStr follows the current culture, so a price of 12,5 under a comma-decimal culture
            ' becomes 12.5 in the SQL literal.
            strsql = "UPDATE " & DALSASE.Tables.ManualEscolarAluno & " SET " & ManualEscolarAluno.Columns.Valor & " = " & Replace(CStr(preco), ",", ".") & " WHERE (" & ManualEscolarAluno.Columns.Pk_ManualEscolarAluno & " = " & idmanualaluno & ")"
            SQL.X(BdItem.IsCandidatura, strsql)
        Next

    End Sub

    ''' <summary>
    ''' Maps link key to link price for the given keys; the keys are primary keys, so each appears
    ''' once.
    ''' </summary>
    Private Function GetPrecosLivros(lidsmanuais As List(Of Integer)) As IDictionary(Of Integer, Double)
        Return DataTables.ToDictionary(Of Integer, Double)(
            DALIDENT.DB.Select("DISTINCT " & ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, ManualEscolarAnoLetivo.Columns.Preco).From(ManualEscolar.Schema).InnerJoin(ManualEscolarAnoLetivo.Fk_ManualEscolarColumn, ManualEscolar.Pk_ManualEscolarColumn).Where(ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo).In(lidsmanuais).ExecuteDataSet().Tables(0), ManualEscolarAnoLetivo.Columns.Pk_ManualEscolarAnoLetivo, ManualEscolarAnoLetivo.Columns.Preco)

    End Function

#End Region

    ''' <summary>
    ''' Student name of a candidature through two record loads: the candidature, then the IdentAluno
    ''' its Fk_Aluno points to.
    ''' </summary>
    Public Function GetNomeAlunoCandidatura(IdCandidatura As Integer) As String
        Dim cand As New Candidatura(IdCandidatura)
        Dim alu As New IdentAluno(cand.Fk_Aluno)
        Return alu.Nome
    End Function

    ''' <summary>
    ''' Names of students with a loan of exactly this link, keyed by student id; unlike
    ''' DevAlunosComEsteManual it does not widen to equal links. A student with several loans
    ''' repeats in LidsAluno, and the IN lookup still yields one entry per student.
    ''' </summary>
    Public Function GetAlunosComEsteManual(IdManualEscolarAnoLetivo As Integer) As Dictionary(Of Integer, String)
        Dim dt As DataTable = DALSASE.DB.Select(Candidatura.Columns.Fk_Aluno, Candidatura.Columns.Fk_Turma, Candidatura.Columns.MatriculaLandaRia, Candidatura.Columns.MatriculaCydaNia).From(ManualEscolarAluno.Schema).InnerJoin(Candidatura.Pk_CandidaturaColumn, ManualEscolarAluno.Fk_CandidaturaColumn).Where(ManualEscolarAluno.Columns.Fk_ManualEscolarAnoLetivo).IsEqualTo(IdManualEscolarAnoLetivo).ExecuteDataSet().Tables(0)
        Dim LidsAluno As New List(Of Integer)
        Dim idaluno As Integer
        Dim idturma As Integer
        Dim prof As Boolean
        If dt.Rows.Count > 0 Then
            For Each r As DataRow In dt.Rows
                idaluno = DataRows.Try(r, Candidatura.Columns.Fk_Aluno, 0)
                idturma = DataRows.Try(r, Candidatura.Columns.Fk_Turma, 0)
                prof = DataRows.Try(Of Boolean)(r, Candidatura.Columns.MatriculaCydaNia, False)
                LidsAluno.Add(idaluno)
            Next
        End If
        Return GetDicNomeAlunosPorCandidaturas(LidsAluno)
    End Function

End Class
End Namespace
