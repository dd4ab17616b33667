Imports System.Data
Imports SubSonic

Namespace GalmelioDal.DALSASE

    ''' <summary>
    ''' Table ManualEscolarAluno: A manual lent to a candidature (student loan).
    ''' Saves also fill its CreatedBy/CreatedOn/ModifiedBy/ModifiedOn columns.
    ''' </summary>
    Public Class ManualEscolarAluno
        Inherits ActiveRecord(Of ManualEscolarAluno)

        ''' <summary>
        ''' Created first so every column below can receive it; auditColumns:=True gives loans the
        ''' same audit treatment as ManualEscolar and the Log tables.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("ManualEscolarAluno", DB.ConnectionStringName, auditColumns:=True)
        Public Shared ReadOnly Property Pk_ManualEscolarAlunoColumn As New TableSchema.TableColumn(Schema, Columns.Pk_ManualEscolarAluno, DbType.Int32, isPrimaryKey:=True)
        ''' <summary>
        ''' Integer link to a ManualEscolarAnoLetivo row, so a loan points at a school's yearly copy
        ''' rather than at the catalogue book; the book is reached through that row's
        ''' Fk_ManualEscolar.
        ''' </summary>
        Public Shared ReadOnly Property Fk_ManualEscolarAnoLetivoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_ManualEscolarAnoLetivo, DbType.Int32)
        ''' <summary>
        ''' Integer link to a Candidatura row; a loan is attached to a candidature rather than
        ''' straight to a student, whose key sits in Candidatura.Fk_Aluno.
        ''' </summary>
        Public Shared ReadOnly Property Fk_CandidaturaColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Candidatura, DbType.Int32)
        ''' <summary>
        ''' Data and Devolucao are DateTime columns exposed as Date, a value type, so a loan with no
        ''' return date still reads as some Date value, never Nothing.
        ''' </summary>
        Public Shared ReadOnly Property DataColumn As New TableSchema.TableColumn(Schema, Columns.Data, DbType.DateTime)
        Public Shared ReadOnly Property DevolucaoColumn As New TableSchema.TableColumn(Schema, Columns.Devolucao, DbType.DateTime)
        ''' <summary>
        ''' Turma is stored here as text, while Candidatura holds the class both as Fk_Turma and as
        ''' NomeTurma; this class keeps this column in step with neither.
        ''' </summary>
        Public Shared ReadOnly Property TurmaColumn As New TableSchema.TableColumn(Schema, Columns.Turma, DbType.String)
        ''' <summary>
        ''' Integer matching EstadoManual keys by name; EstadoManual's Activo flag decides nothing
        ''' here, so an inactive state can still be assigned.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EstadoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Estado, DbType.Int32)
        ''' <summary>
        ''' Valor is Double, so sums of several values can drift in the last digits, for example 0.1
        ''' + 0.2 gives 0.30000000000000004.
        ''' </summary>
        Public Shared ReadOnly Property ValorColumn As New TableSchema.TableColumn(Schema, Columns.Valor, DbType.Double)
        ''' <summary>
        ''' Subsidio and Bolsa are two independent Boolean columns; nothing here stops both being
        ''' True on one loan.
        ''' </summary>
        Public Shared ReadOnly Property SubsidioColumn As New TableSchema.TableColumn(Schema, Columns.Subsidio, DbType.Boolean)
        Public Shared ReadOnly Property BolsaColumn As New TableSchema.TableColumn(Schema, Columns.Bolsa, DbType.Boolean)
        ''' <summary>
        ''' Integer registration number with no generation logic in this class; whatever the caller
        ''' sets is stored.
        ''' </summary>
        Public Shared ReadOnly Property NRegistoColumn As New TableSchema.TableColumn(Schema, Columns.NRegisto, DbType.Int32)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' Holder of column names, never instantiated; these strings must equal the database
            ''' column names exactly, since both the Schema columns and every accessor look values
            ''' up by them.
            ''' </summary>
            Private Sub New()
            End Sub
            Public Const Pk_ManualEscolarAluno As String = "Pk_ManualEscolarAluno"
            Public Const Fk_ManualEscolarAnoLetivo As String = "Fk_ManualEscolarAnoLetivo"
            Public Const Fk_Candidatura As String = "Fk_Candidatura"
            Public Const Data As String = "Data"
            Public Const Devolucao As String = "Devolucao"
            Public Const Turma As String = "Turma"
            Public Const Fk_Estado As String = "Fk_Estado"
            Public Const Valor As String = "Valor"
            Public Const Subsidio As String = "Subsidio"
            Public Const Bolsa As String = "Bolsa"
            Public Const NRegisto As String = "NRegisto"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            ' Passes the key unchanged to the base constructor, which looks it up through
            ' Pk_ManualEscolarAlunoColumn, the one column marked isPrimaryKey.
            MyBase.New(keyID)
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Key exposed with a setter, unlike Candidatura, which exposes no key property.
        ''' </summary>
        Public Property Pk_ManualEscolarAluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ManualEscolarAluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ManualEscolarAluno, value)
            End Set
        End Property

        Public Property Fk_ManualEscolarAnoLetivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ManualEscolarAnoLetivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ManualEscolarAnoLetivo, value)
            End Set
        End Property

        Public Property Fk_Candidatura As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Candidatura)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Candidatura, value)
            End Set
        End Property

        ''' <summary>
        ''' The getter asks the base class for a Date; what an empty database value becomes depends
        ''' on GetColumnValue, and this class adds no handling of its own.
        ''' </summary>
        Public Property Data As Date
            Get
                Return GetColumnValue(Of Date)(Columns.Data)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Data, value)
            End Set
        End Property

        ''' <summary>
        ''' Devolucao is written independently of Data; nothing here checks that the return date
        ''' comes after the loan date.
        ''' </summary>
        Public Property Devolucao As Date
            Get
                Return GetColumnValue(Of Date)(Columns.Devolucao)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.Devolucao, value)
            End Set
        End Property

        Public Property Turma As String
            Get
                Return GetColumnValue(Of String)(Columns.Turma)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Turma, value)
            End Set
        End Property

        ''' <summary>
        ''' Written as an integer state key; no EstadoManual row is looked up when it is set.
        ''' </summary>
        Public Property Fk_Estado As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Estado)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Estado, value)
            End Set
        End Property

        Public Property Valor As Double
            Get
                Return GetColumnValue(Of Double)(Columns.Valor)
            End Get
            Set(value As Double)
                SetColumnValue(Columns.Valor, value)
            End Set
        End Property

        Public Property Subsidio As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Subsidio)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Subsidio, value)
            End Set
        End Property

        Public Property Bolsa As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Bolsa)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Bolsa, value)
            End Set
        End Property

        Public Property NRegisto As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.NRegisto)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.NRegisto, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Table Candidatura: Social-support candidatures of students (owned by the rest of the school program).
    ''' Saves also fill its CreatedBy/CreatedOn/ModifiedBy/ModifiedOn columns.
    ''' </summary>
    Public Class Candidatura
        Inherits ActiveRecord(Of Candidatura)

        ''' <summary>
        ''' Created before its columns for the same initialization-order reason as the other Schema
        ''' properties; fourteen columns are declared, though only two have accessors.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("Candidatura", DB.ConnectionStringName, auditColumns:=True)
        Public Shared ReadOnly Property Pk_CandidaturaColumn As New TableSchema.TableColumn(Schema, Columns.Pk_Candidatura, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property Fk_AlunoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Aluno, DbType.Int32)
        Public Shared ReadOnly Property Fk_TurmaColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Turma, DbType.Int32)
        Public Shared ReadOnly Property Fk_AnoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Ano, DbType.Int32)
        Public Shared ReadOnly Property AnoLectivoColumn As New TableSchema.TableColumn(Schema, Columns.AnoLectivo, DbType.Int32)
        ''' <summary>
        ''' DistribuicaoManuaisPorEscalo holds support levels as separate Boolean columns rather
        ''' than as a key like this one, so the two tables do not join directly on this column.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscalaoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Escalao, DbType.Int32)
        Public Shared ReadOnly Property NomeTurmaColumn As New TableSchema.TableColumn(Schema, Columns.NomeTurma, DbType.String)
        Public Shared ReadOnly Property RepetenteColumn As New TableSchema.TableColumn(Schema, Columns.Repetente, DbType.Boolean)
        Public Shared ReadOnly Property Fk_MatriculaColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Matricula, DbType.Int32)
        ''' <summary>
        ''' Fk_Escola here and Fk_EscolaAgrupamento in ManualEscolarAnoLetivo are different columns;
        ''' filtering one school's loans depends on knowing which key each side holds.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscolaColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Escola, DbType.Int32)
        ''' <summary>
        ''' MatriculaLandaRia and MatriculaCydaNia are two separate Booleans, not one choice; both
        ''' can be True or both False.
        ''' </summary>
        Public Shared ReadOnly Property MatriculaLandaRiaColumn As New TableSchema.TableColumn(Schema, Columns.MatriculaLandaRia, DbType.Boolean)
        Public Shared ReadOnly Property MatriculaCydaNiaColumn As New TableSchema.TableColumn(Schema, Columns.MatriculaCydaNia, DbType.Boolean)
        ''' <summary>
        ''' SemLivros and EmprestimoLivros are also independent flags; only EmprestimoLivros has a
        ''' property below, so SemLivros is read through its column name.
        ''' </summary>
        Public Shared ReadOnly Property SemLivrosColumn As New TableSchema.TableColumn(Schema, Columns.SemLivros, DbType.Boolean)
        Public Shared ReadOnly Property EmprestimoLivrosColumn As New TableSchema.TableColumn(Schema, Columns.EmprestimoLivros, DbType.Boolean)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_Candidatura As String = "Pk_Candidatura"
            Public Const Fk_Aluno As String = "Fk_Aluno"
            Public Const Fk_Turma As String = "Fk_Turma"
            Public Const Fk_Ano As String = "Fk_Ano"
            Public Const AnoLectivo As String = "AnoLectivo"
            Public Const Fk_Escalao As String = "Fk_Escalao"
            Public Const NomeTurma As String = "NomeTurma"
            Public Const Repetente As String = "Repetente"
            Public Const Fk_Matricula As String = "Fk_Matricula"
            Public Const Fk_Escola As String = "Fk_Escola"
            Public Const MatriculaLandaRia As String = "MatriculaLandaRia"
            Public Const MatriculaCydaNia As String = "MatriculaCydaNia"
            Public Const SemLivros As String = "SemLivros"
            Public Const EmprestimoLivros As String = "EmprestimoLivros"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            MyBase.New(keyID)
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Integer key of the student; being Integer it cannot report Nothing, so an unset value
        ''' still reads as a number.
        ''' </summary>
        Public Property Fk_Aluno As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Aluno)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Aluno, value)
            End Set
        End Property

        ''' <summary>
        ''' The one Boolean with an accessor in this class; reads and writes go through the shared
        ''' Columns constant like every other property.
        ''' </summary>
        Public Property EmprestimoLivros As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EmprestimoLivros)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EmprestimoLivros, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Table RegistoManualEntradaSaida: Stock entries and exits of a manual copy.
    ''' </summary>
    Public Class RegistoManualEntradaSaida
        Inherits ActiveRecord(Of RegistoManualEntradaSaida)

        ''' <summary>
        ''' Movement rows carry no audit flag, unlike the loans table; Schema is still built before
        ''' its five columns.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("RegistoManualEntradaSaida", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_RegistoManualEntradaSaidaColumn As New TableSchema.TableColumn(Schema, Columns.Pk_RegistoManualEntradaSaida, DbType.Int32, isPrimaryKey:=True)
        ''' <summary>
        ''' Integer link to the ManualEscolarAnoLetivo row whose stock moves; that row's
        ''' UnidadesIniciais holds the starting count, and these movements are stored beside it, not
        ''' applied to it.
        ''' </summary>
        Public Shared ReadOnly Property Fk_ManualEscolarAnoLetivoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_ManualEscolarAnoLetivo, DbType.Int32)
        Public Shared ReadOnly Property DataMovimentoColumn As New TableSchema.TableColumn(Schema, Columns.DataMovimento, DbType.DateTime)
        ''' <summary>
        ''' The kind of movement is a free string; this class checks no set of allowed values and no
        ''' letter case.
        ''' </summary>
        Public Shared ReadOnly Property TipoMovimentoColumn As New TableSchema.TableColumn(Schema, Columns.TipoMovimento, DbType.String)
        ''' <summary>
        ''' Plain Integer count; zero and negative values are stored as given.
        ''' </summary>
        Public Shared ReadOnly Property QuantidadeColumn As New TableSchema.TableColumn(Schema, Columns.Quantidade, DbType.Int32)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_RegistoManualEntradaSaida As String = "Pk_RegistoManualEntradaSaida"
            Public Const Fk_ManualEscolarAnoLetivo As String = "Fk_ManualEscolarAnoLetivo"
            Public Const DataMovimento As String = "DataMovimento"
            Public Const TipoMovimento As String = "TipoMovimento"
            Public Const Quantidade As String = "Quantidade"
        End Class

        ''' <summary>
        ''' Only the parameterless constructor is offered, so a movement is built fresh and its
        ''' properties set before saving.
        ''' </summary>
        Public Sub New()
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' The setter stores the key without checking that the referenced ManualEscolarAnoLetivo
        ''' row exists.
        ''' </summary>
        Public Property Fk_ManualEscolarAnoLetivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ManualEscolarAnoLetivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ManualEscolarAnoLetivo, value)
            End Set
        End Property

        ''' <summary>
        ''' Date is a value type: a movement with no date set still reads as a Date, never Nothing.
        ''' </summary>
        Public Property DataMovimento As Date
            Get
                Return GetColumnValue(Of Date)(Columns.DataMovimento)
            End Get
            Set(value As Date)
                SetColumnValue(Columns.DataMovimento, value)
            End Set
        End Property

        Public Property TipoMovimento As String
            Get
                Return GetColumnValue(Of String)(Columns.TipoMovimento)
            End Get
            Set(value As String)
                SetColumnValue(Columns.TipoMovimento, value)
            End Set
        End Property

        Public Property Quantidade As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Quantidade)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Quantidade, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Table EstadoManual: The states a lent manual can be in.
    ''' </summary>
    Public Class EstadoManual
        Inherits ActiveRecord(Of EstadoManual)

        ''' <summary>
        ''' Lookup table of states; Schema is built before its three columns, and
        ''' ManualEscolarAluno.Fk_Estado holds these keys.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("EstadoManual", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_EstadoManualColumn As New TableSchema.TableColumn(Schema, Columns.Pk_EstadoManual, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property DescricaoColumn As New TableSchema.TableColumn(Schema, Columns.Descricao, DbType.String)
        ''' <summary>
        ''' Boolean flag per state; ManualEscolarAluno refers to a state only by key and does not
        ''' read this flag.
        ''' </summary>
        Public Shared ReadOnly Property ActivoColumn As New TableSchema.TableColumn(Schema, Columns.Activo, DbType.Boolean)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_EstadoManual As String = "Pk_EstadoManual"
            Public Const Descricao As String = "Descricao"
            Public Const Activo As String = "Activo"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            MyBase.New(keyID)
        End Sub

        ''' <summary>Loads the first row whose column has this value; with none, the record stays new.</summary>
        Public Sub New(columnName As String, columnValue As Object)
            ' Pass one of the Columns constants as columnName so the name matches the database,
            ' for example Columns.Descricao with the wanted text.
            MyBase.New(columnName, columnValue)
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Key with a setter, so a state row can be created with a chosen key; the same number in
        ''' ManualEscolarAluno.Fk_Estado marks the loans in this state.
        ''' </summary>
        Public Property Pk_EstadoManual As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_EstadoManual)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_EstadoManual, value)
            End Set
        End Property

        Public Property Descricao As String
            Get
                Return GetColumnValue(Of String)(Columns.Descricao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Descricao, value)
            End Set
        End Property

        Public Property Activo As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Activo)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Activo, value)
            End Set
        End Property

    End Class

    ''' <summary>A list of EstadoManual records.</summary>
    Public Class EstadoManualCollection
        Inherits ActiveList(Of EstadoManual)
    End Class

    ''' <summary>
    ''' Table DistribuicaoManuaisPorEscaloes: Which support levels (escalões) receive a manual in a school year.
    ''' </summary>
    Public Class DistribuicaoManuaisPorEscalo
        Inherits ActiveRecord(Of DistribuicaoManuaisPorEscalo)

        ''' <summary>
        ''' The class name drops the suffix of the table name; only the string passed here reaches
        ''' the database, so the table is found as DistribuicaoManuaisPorEscaloes.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("DistribuicaoManuaisPorEscaloes", DB.ConnectionStringName)
        ''' <summary>
        ''' The key column keeps the full Escaloes spelling, matching the table rather than the
        ''' class name.
        ''' </summary>
        Public Shared ReadOnly Property Pk_DistribuicaoManuaisPorEscaloesColumn As New TableSchema.TableColumn(Schema, Columns.Pk_DistribuicaoManuaisPorEscaloes, DbType.Int32, isPrimaryKey:=True)
        ''' <summary>
        ''' Integer school year; paired with Fk_Manual it selects the row for one manual in one
        ''' year, though nothing here prevents two rows for the same pair.
        ''' </summary>
        Public Shared ReadOnly Property AnoLectivoColumn As New TableSchema.TableColumn(Schema, Columns.AnoLectivo, DbType.Int32)
        ''' <summary>
        ''' Fk_Manual is named differently from Fk_ManualEscolar and Fk_ManualEscolarAnoLetivo; this
        ''' code does not say which of those keys it holds.
        ''' </summary>
        Public Shared ReadOnly Property Fk_ManualColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Manual, DbType.Int32)
        ''' <summary>
        ''' Four independent Boolean columns, one per support level; a manual can be marked for any
        ''' combination, e.g. EscalaoA True and EscalaoB False gives it to level A but not B.
        ''' </summary>
        Public Shared ReadOnly Property EscalaoAColumn As New TableSchema.TableColumn(Schema, Columns.EscalaoA, DbType.Boolean)
        Public Shared ReadOnly Property EscalaoBColumn As New TableSchema.TableColumn(Schema, Columns.EscalaoB, DbType.Boolean)
        Public Shared ReadOnly Property EscalaoPOPHAColumn As New TableSchema.TableColumn(Schema, Columns.EscalaoPOPHA, DbType.Boolean)
        Public Shared ReadOnly Property EscalaoPOPHBColumn As New TableSchema.TableColumn(Schema, Columns.EscalaoPOPHB, DbType.Boolean)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_DistribuicaoManuaisPorEscaloes As String = "Pk_DistribuicaoManuaisPorEscaloes"
            Public Const AnoLectivo As String = "AnoLectivo"
            Public Const Fk_Manual As String = "Fk_Manual"
            Public Const EscalaoA As String = "EscalaoA"
            Public Const EscalaoB As String = "EscalaoB"
            Public Const EscalaoPOPHA As String = "EscalaoPOPHA"
            Public Const EscalaoPOPHB As String = "EscalaoPOPHB"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            MyBase.New(keyID)
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Integer year, matching the Integer AnoLectivo of ManualEscolarAnoLetivo and Candidatura
        ''' rather than the String AnoLetivo of the SASE Log.
        ''' </summary>
        Public Property AnoLectivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.AnoLectivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.AnoLectivo, value)
            End Set
        End Property

        Public Property Fk_Manual As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_Manual)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_Manual, value)
            End Set
        End Property

        Public Property EscalaoA As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EscalaoA)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EscalaoA, value)
            End Set
        End Property

        Public Property EscalaoB As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EscalaoB)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EscalaoB, value)
            End Set
        End Property

        Public Property EscalaoPOPHA As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EscalaoPOPHA)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EscalaoPOPHA, value)
            End Set
        End Property

        ''' <summary>
        ''' Last of the four flags; a row with all four False lists the manual for that year but
        ''' gives it to no level.
        ''' </summary>
        Public Property EscalaoPOPHB As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EscalaoPOPHB)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EscalaoPOPHB, value)
            End Set
        End Property

    End Class

    ''' <summary>A list of DistribuicaoManuaisPorEscalo records.</summary>
    Public Class DistribuicaoManuaisPorEscaloCollection
        Inherits ActiveList(Of DistribuicaoManuaisPorEscalo)
    End Class

    ''' <summary>
    ''' Table Log: The SASE program's log.
    ''' Saves also fill its CreatedBy/CreatedOn/ModifiedBy/ModifiedOn columns.
    ''' </summary>
    Public Class Log
        Inherits ActiveRecord(Of Log)

        ''' <summary>
        ''' Same table name Log as in DALENSINOBASICO, but with a different set of nine columns; the
        ''' two classes are separate types and do not share a Schema.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("Log", DB.ConnectionStringName, auditColumns:=True)
        Public Shared ReadOnly Property Pk_LogColumn As New TableSchema.TableColumn(Schema, Columns.Pk_Log, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property DescricaoLogColumn As New TableSchema.TableColumn(Schema, Columns.DescricaoLog, DbType.String)
        ''' <summary>
        ''' Integer whose target table Schema does not declare; the value is stored as given.
        ''' </summary>
        Public Shared ReadOnly Property Fk_TabelaRegistoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_TabelaRegisto, DbType.Int32)
        ''' <summary>
        ''' ValorInicial and Alteracoes are plain strings, so before and after states are kept as
        ''' text in whatever format the caller writes.
        ''' </summary>
        Public Shared ReadOnly Property ValorInicialColumn As New TableSchema.TableColumn(Schema, Columns.ValorInicial, DbType.String)
        Public Shared ReadOnly Property AlteracoesColumn As New TableSchema.TableColumn(Schema, Columns.Alteracoes, DbType.String)
        ''' <summary>
        ''' AnoEconomcio is Integer while AnoLetivo beside it is String, so the two years are stored
        ''' in different forms and compare only after conversion.
        ''' </summary>
        Public Shared ReadOnly Property AnoEconomcioColumn As New TableSchema.TableColumn(Schema, Columns.AnoEconomcio, DbType.Int32)
        Public Shared ReadOnly Property AnoLetivoColumn As New TableSchema.TableColumn(Schema, Columns.AnoLetivo, DbType.String)
        Public Shared ReadOnly Property NomeFicheiroColumn As New TableSchema.TableColumn(Schema, Columns.NomeFicheiro, DbType.String)
        ''' <summary>
        ''' Binary column for an attached file; Ficheiro returns Byte() and NomeFicheiro holds the
        ''' file's name as separate text.
        ''' </summary>
        Public Shared ReadOnly Property FicheiroColumn As New TableSchema.TableColumn(Schema, Columns.Ficheiro, DbType.Binary)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_Log As String = "Pk_Log"
            Public Const DescricaoLog As String = "DescricaoLog"
            Public Const Fk_TabelaRegisto As String = "Fk_TabelaRegisto"
            Public Const ValorInicial As String = "ValorInicial"
            Public Const Alteracoes As String = "Alteracoes"
            Public Const AnoEconomcio As String = "AnoEconomcio"
            Public Const AnoLetivo As String = "AnoLetivo"
            Public Const NomeFicheiro As String = "NomeFicheiro"
            Public Const Ficheiro As String = "Ficheiro"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            ' Loads by Pk_Log, the only column here marked isPrimaryKey.
            MyBase.New(keyID)
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' The description column of this Log; the DALENSINOBASICO Log names its own one Descricao,
        ''' so code writing both logs sets different properties.
        ''' </summary>
        Public Property DescricaoLog As String
            Get
                Return GetColumnValue(Of String)(Columns.DescricaoLog)
            End Get
            Set(value As String)
                SetColumnValue(Columns.DescricaoLog, value)
            End Set
        End Property

        Public Property Fk_TabelaRegisto As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_TabelaRegisto)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_TabelaRegisto, value)
            End Set
        End Property

        Public Property ValorInicial As String
            Get
                Return GetColumnValue(Of String)(Columns.ValorInicial)
            End Get
            Set(value As String)
                SetColumnValue(Columns.ValorInicial, value)
            End Set
        End Property

        Public Property Alteracoes As String
            Get
                Return GetColumnValue(Of String)(Columns.Alteracoes)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Alteracoes, value)
            End Set
        End Property

        Public Property AnoEconomcio As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.AnoEconomcio)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.AnoEconomcio, value)
            End Set
        End Property

        ''' <summary>
        ''' Exposed as String; a year written as text here is neither validated nor parsed.
        ''' </summary>
        Public Property AnoLetivo As String
            Get
                Return GetColumnValue(Of String)(Columns.AnoLetivo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.AnoLetivo, value)
            End Set
        End Property

        Public Property NomeFicheiro As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeFicheiro)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeFicheiro, value)
            End Set
        End Property

        ''' <summary>
        ''' The getter returns whatever array the base class holds for the column; for a Log with no
        ''' file, the result is whatever GetColumnValue gives for an empty binary value.
        ''' </summary>
        Public Property Ficheiro As Byte()
            Get
                Return GetColumnValue(Of Byte())(Columns.Ficheiro)
            End Get
            Set(value As Byte())
                SetColumnValue(Columns.Ficheiro, value)
            End Set
        End Property

    End Class

End Namespace
