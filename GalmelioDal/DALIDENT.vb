Imports System.Data
Imports SubSonic

Namespace GalmelioDal.DALIDENT

    ''' <summary>
    ''' Table ManualEscolar: The catalogue of school manuals (one row per book).
    ''' Saves also fill its CreatedBy/CreatedOn/ModifiedBy/ModifiedOn columns.
    ''' </summary>
    Public Class ManualEscolar
        Inherits ActiveRecord(Of ManualEscolar)

        ''' <summary>
        ''' Built before every column below, since each TableColumn takes Schema as it is created
        ''' and VB runs shared initializers in the order written; auditColumns:=True is the flag
        ''' behind the audit behaviour the summary describes.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("ManualEscolar", DB.ConnectionStringName, auditColumns:=True)
        ''' <summary>
        ''' The only column flagged as key; the keyed constructor below hands its value to the base
        ''' class, which looks the row up through this column.
        ''' </summary>
        Public Shared ReadOnly Property Pk_ManualEscolarColumn As New TableSchema.TableColumn(Schema, Columns.Pk_ManualEscolar, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property TituloColumn As New TableSchema.TableColumn(Schema, Columns.Titulo, DbType.String)
        Public Shared ReadOnly Property EditoraColumn As New TableSchema.TableColumn(Schema, Columns.Editora, DbType.String)
        Public Shared ReadOnly Property IsbnColumn As New TableSchema.TableColumn(Schema, Columns.Isbn, DbType.String)
        Public Shared ReadOnly Property AutoresColumn As New TableSchema.TableColumn(Schema, Columns.Autores, DbType.String)
        Public Shared ReadOnly Property CodigoColumn As New TableSchema.TableColumn(Schema, Columns.Codigo, DbType.String)
        ''' <summary>
        ''' PrecoReferencia is Double, so prices are binary floating point: a value such as 12.10
        ''' may be held as a close approximation, and sums of several prices can differ in the last
        ''' digits.
        ''' </summary>
        Public Shared ReadOnly Property PrecoReferenciaColumn As New TableSchema.TableColumn(Schema, Columns.PrecoReferencia, DbType.Double)
        Public Shared ReadOnly Property DisciplinaColumn As New TableSchema.TableColumn(Schema, Columns.Disciplina, DbType.String)
        ''' <summary>
        ''' Integer key of a school-year row; it matches Pk_NomeAnoEscolar of NomeAnoEscolar by name
        ''' only, as Schema declares no link between the tables.
        ''' </summary>
        Public Shared ReadOnly Property Fk_AnoEscolarReferColumn As New TableSchema.TableColumn(Schema, Columns.Fk_AnoEscolarRefer, DbType.Int32)
        ''' <summary>
        ''' Boolean column; ManualEscolarAnoLetivo keeps its own Ativo flag, so a catalogue book and
        ''' a yearly offer of it can be switched on and off separately.
        ''' </summary>
        Public Shared ReadOnly Property EstaDisponivelColumn As New TableSchema.TableColumn(Schema, Columns.EstaDisponivel, DbType.Boolean)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' Each constant is both the database column name and the key the accessors pass to the
            ''' base class; the compiler cannot check these strings against the database, so a
            ''' change here has to match the real column exactly.
            ''' </summary>
            Private Sub New()
            End Sub
            Public Const Pk_ManualEscolar As String = "Pk_ManualEscolar"
            Public Const Titulo As String = "Titulo"
            Public Const Editora As String = "Editora"
            Public Const Isbn As String = "Isbn"
            Public Const Autores As String = "Autores"
            Public Const Codigo As String = "Codigo"
            Public Const PrecoReferencia As String = "PrecoReferencia"
            Public Const Disciplina As String = "Disciplina"
            Public Const Fk_AnoEscolarRefer As String = "Fk_AnoEscolarRefer"
            Public Const EstaDisponivel As String = "EstaDisponivel"
        End Class

        ''' <summary>
        ''' Parameterless constructor for a fresh record with no row behind it; values set through
        ''' the properties stay on the object until the base class saves them.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            MyBase.New(keyID)
        End Sub

        ''' <summary>
        ''' Every instance returns the same shared Schema object, so a change to a column definition
        ''' applies to all ManualEscolar records at once.
        ''' </summary>
        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Key column exposed for reading and writing; being Integer it cannot carry Nothing, so
        ''' any absent value reaches callers as whatever Integer the base class returns.
        ''' </summary>
        Public Property Pk_ManualEscolar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_ManualEscolar)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_ManualEscolar, value)
            End Set
        End Property

        ''' <summary>
        ''' The string properties follow one pattern: read with GetColumnValue(Of String) and write
        ''' with SetColumnValue under the same Columns constant, so a property's getter and setter
        ''' always address the same column.
        ''' </summary>
        Public Property Titulo As String
            Get
                Return GetColumnValue(Of String)(Columns.Titulo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Titulo, value)
            End Set
        End Property

        Public Property Editora As String
            Get
                Return GetColumnValue(Of String)(Columns.Editora)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Editora, value)
            End Set
        End Property

        ''' <summary>
        ''' Kept as free text; nothing here checks its length, digits or check digit.
        ''' </summary>
        Public Property Isbn As String
            Get
                Return GetColumnValue(Of String)(Columns.Isbn)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Isbn, value)
            End Set
        End Property

        Public Property Autores As String
            Get
                Return GetColumnValue(Of String)(Columns.Autores)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Autores, value)
            End Set
        End Property

        Public Property Codigo As String
            Get
                Return GetColumnValue(Of String)(Columns.Codigo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Codigo, value)
            End Set
        End Property

        ''' <summary>
        ''' Double property over a Double column; the same rounding caution applies to Preco in
        ''' ManualEscolarAnoLetivo and Valor in ManualEscolarAluno.
        ''' </summary>
        Public Property PrecoReferencia As Double
            Get
                Return GetColumnValue(Of Double)(Columns.PrecoReferencia)
            End Get
            Set(value As Double)
                SetColumnValue(Columns.PrecoReferencia, value)
            End Set
        End Property

        Public Property Disciplina As String
            Get
                Return GetColumnValue(Of String)(Columns.Disciplina)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Disciplina, value)
            End Set
        End Property

        ''' <summary>
        ''' Integer kept as a plain number; setting a value that no NomeAnoEscolar row has as its
        ''' key is not prevented by this class.
        ''' </summary>
        Public Property Fk_AnoEscolarRefer As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_AnoEscolarRefer)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_AnoEscolarRefer, value)
            End Set
        End Property

        ''' <summary>
        ''' Boolean is a value type, so this getter always yields True or False, never Nothing, even
        ''' on a record that has not been loaded.
        ''' </summary>
        Public Property EstaDisponivel As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.EstaDisponivel)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.EstaDisponivel, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Table ManualEscolarAnoLetivo: A manual offered by one school in one school year (the copy whose stock and loans are kept).
    ''' </summary>
    Public Class ManualEscolarAnoLetivo
        Inherits ActiveRecord(Of ManualEscolarAnoLetivo)

        ''' <summary>
        ''' No audit flag here, unlike ManualEscolar; the shared Schema is created first so the ten
        ''' columns below are bound to it during type initialization.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("ManualEscolarAnoLetivo", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_ManualEscolarAnoLetivoColumn As New TableSchema.TableColumn(Schema, Columns.Pk_ManualEscolarAnoLetivo, DbType.Int32, isPrimaryKey:=True)
        ''' <summary>
        ''' Integer reference to a ManualEscolar key, so one catalogue row can be referenced from
        ''' many rows of this table, for instance for several schools or years.
        ''' </summary>
        Public Shared ReadOnly Property Fk_ManualEscolarColumn As New TableSchema.TableColumn(Schema, Columns.Fk_ManualEscolar, DbType.Int32)
        ''' <summary>
        ''' AnoLectivo is an Integer here, while the DALSASE Log keeps its AnoLetivo as a String;
        ''' comparing the two needs a conversion.
        ''' </summary>
        Public Shared ReadOnly Property AnoLectivoColumn As New TableSchema.TableColumn(Schema, Columns.AnoLectivo, DbType.Int32)
        Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_EscolaAgrupamento, DbType.Int32)
        Public Shared ReadOnly Property Fk_AnoEscolarColumn As New TableSchema.TableColumn(Schema, Columns.Fk_AnoEscolar, DbType.Int32)
        ''' <summary>
        ''' Declared Int16 although the property for it exposes Boolean; RecorrenteColumn below is
        ''' the same, so queries built on these column objects work with the declared smallint type.
        ''' </summary>
        Public Shared ReadOnly Property ProfissionalColumn As New TableSchema.TableColumn(Schema, Columns.Profissional, DbType.Int16)
        Public Shared ReadOnly Property RecorrenteColumn As New TableSchema.TableColumn(Schema, Columns.Recorrente, DbType.Int16)
        Public Shared ReadOnly Property PrecoColumn As New TableSchema.TableColumn(Schema, Columns.Preco, DbType.Double)
        ''' <summary>
        ''' Starting stock count; movements are recorded apart in RegistoManualEntradaSaida rows
        ''' that carry this row's key, and this class keeps no running total.
        ''' </summary>
        Public Shared ReadOnly Property UnidadesIniciaisColumn As New TableSchema.TableColumn(Schema, Columns.UnidadesIniciais, DbType.Int32)
        Public Shared ReadOnly Property AtivoColumn As New TableSchema.TableColumn(Schema, Columns.Ativo, DbType.Boolean)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_ManualEscolarAnoLetivo As String = "Pk_ManualEscolarAnoLetivo"
            Public Const Fk_ManualEscolar As String = "Fk_ManualEscolar"
            Public Const AnoLectivo As String = "AnoLectivo"
            Public Const Fk_EscolaAgrupamento As String = "Fk_EscolaAgrupamento"
            Public Const Fk_AnoEscolar As String = "Fk_AnoEscolar"
            Public Const Profissional As String = "Profissional"
            Public Const Recorrente As String = "Recorrente"
            Public Const Preco As String = "Preco"
            Public Const UnidadesIniciais As String = "UnidadesIniciais"
            Public Const Ativo As String = "Ativo"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            ' Hands keyID to the base constructor unchanged; its type is not checked here, so
            ' whatever object the caller passes reaches the base class as given.
            MyBase.New(keyID)
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' No property exposes Pk_ManualEscolarAnoLetivo in this class; queries on the key use
        ''' Pk_ManualEscolarAnoLetivoColumn.
        ''' </summary>
        Public Property Fk_ManualEscolar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_ManualEscolar)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_ManualEscolar, value)
            End Set
        End Property

        Public Property AnoLectivo As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.AnoLectivo)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.AnoLectivo, value)
            End Set
        End Property

        Public Property Fk_EscolaAgrupamento As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EscolaAgrupamento)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EscolaAgrupamento, value)
            End Set
        End Property

        Public Property Fk_AnoEscolar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_AnoEscolar)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_AnoEscolar, value)
            End Set
        End Property

        ''' <summary>Kept as smallint: written as 1 (True) or 0 (False).</summary>
        Public Property Profissional As Boolean
            Get
                ' GetColumnValue(Of Boolean) reads a column whose schema type is Int16, so the
                ' conversion between the stored number and Boolean rests on the base class.
                Return GetColumnValue(Of Boolean)(Columns.Profissional)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Profissional, value)
            End Set
        End Property

        ''' <summary>Kept as smallint: written as 1 (True) or 0 (False).</summary>
        Public Property Recorrente As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Recorrente)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Recorrente, value)
            End Set
        End Property

        ''' <summary>
        ''' The price of this offer is kept apart from the catalogue's PrecoReferencia, so the two
        ''' can differ; neither is derived from the other in this class.
        ''' </summary>
        Public Property Preco As Double
            Get
                Return GetColumnValue(Of Double)(Columns.Preco)
            End Get
            Set(value As Double)
                SetColumnValue(Columns.Preco, value)
            End Set
        End Property

        ''' <summary>
        ''' Integer count with no range check here; a negative or zero value is stored as given.
        ''' </summary>
        Public Property UnidadesIniciais As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.UnidadesIniciais)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.UnidadesIniciais, value)
            End Set
        End Property

        ''' <summary>
        ''' Declared Boolean in Schema, unlike Profissional and Recorrente in the same table, which
        ''' are smallint.
        ''' </summary>
        Public Property Ativo As Boolean
            Get
                Return GetColumnValue(Of Boolean)(Columns.Ativo)
            End Get
            Set(value As Boolean)
                SetColumnValue(Columns.Ativo, value)
            End Set
        End Property

    End Class

    ''' <summary>A list of ManualEscolarAnoLetivo records.</summary>
    Public Class ManualEscolarAnoLetivoCollection
        Inherits ActiveList(Of ManualEscolarAnoLetivo)
    End Class

    ''' <summary>
    ''' Table IdentAluno: Students (owned by the rest of the school program).
    ''' </summary>
    Public Class IdentAluno
        Inherits ActiveRecord(Of IdentAluno)

        ''' <summary>
        ''' Three columns are declared, but only Nome has a property; NumeroProcesso and the key are
        ''' reachable through their Column objects for queries.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("IdentAluno", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_IdentAlunoColumn As New TableSchema.TableColumn(Schema, Columns.Pk_IdentAluno, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property NomeColumn As New TableSchema.TableColumn(Schema, Columns.Nome, DbType.String)
        ''' <summary>
        ''' Integer, so leading zeros of a process number are not kept.
        ''' </summary>
        Public Shared ReadOnly Property NumeroProcessoColumn As New TableSchema.TableColumn(Schema, Columns.NumeroProcesso, DbType.Int32)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_IdentAluno As String = "Pk_IdentAluno"
            Public Const Nome As String = "Nome"
            Public Const NumeroProcesso As String = "NumeroProcesso"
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

        Public Property Nome As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Table NomeAnoEscolar: School years (1.º ano, 10.º ano, courses...), with fixed keys.
    ''' </summary>
    Public Class NomeAnoEscolar
        Inherits ActiveRecord(Of NomeAnoEscolar)

        ''' <summary>
        ''' Pk_NomeAnoEscolar below has a setter, so a caller can assign the key of a new row
        ''' itself.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("NomeAnoEscolar", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_NomeAnoEscolarColumn As New TableSchema.TableColumn(Schema, Columns.Pk_NomeAnoEscolar, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property DesignacaoColumn As New TableSchema.TableColumn(Schema, Columns.Designacao, DbType.String)
        ''' <summary>
        ''' NomeAbreviadoParaTurma and Designacao are two independent text columns; nothing here
        ''' derives one from the other.
        ''' </summary>
        Public Shared ReadOnly Property NomeAbreviadoParaTurmaColumn As New TableSchema.TableColumn(Schema, Columns.NomeAbreviadoParaTurma, DbType.String)
        ''' <summary>
        ''' Integer key of a teaching level; EscolasAgrupamentoNivelEnsino also names its column
        ''' Fk_NivelEnsino, so that column is the join between a school year and the schools
        ''' offering its level.
        ''' </summary>
        Public Shared ReadOnly Property Fk_NivelEnsinoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_NivelEnsino, DbType.Int32)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_NomeAnoEscolar As String = "Pk_NomeAnoEscolar"
            Public Const Designacao As String = "Designacao"
            Public Const NomeAbreviadoParaTurma As String = "NomeAbreviadoParaTurma"
            Public Const Fk_NivelEnsino As String = "Fk_NivelEnsino"
        End Class

        Public Sub New()
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Setting this key addresses a row by one of the fixed keys; the value is stored as given,
        ''' with no range check.
        ''' </summary>
        Public Property Pk_NomeAnoEscolar As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_NomeAnoEscolar)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_NomeAnoEscolar, value)
            End Set
        End Property

        Public Property Designacao As String
            Get
                Return GetColumnValue(Of String)(Columns.Designacao)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Designacao, value)
            End Set
        End Property

        Public Property NomeAbreviadoParaTurma As String
            Get
                Return GetColumnValue(Of String)(Columns.NomeAbreviadoParaTurma)
            End Get
            Set(value As String)
                SetColumnValue(Columns.NomeAbreviadoParaTurma, value)
            End Set
        End Property

        Public Property Fk_NivelEnsino As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_NivelEnsino)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_NivelEnsino, value)
            End Set
        End Property

    End Class

    ''' <summary>A list of NomeAnoEscolar records.</summary>
    Public Class NomeAnoEscolarCollection
        Inherits ActiveList(Of NomeAnoEscolar)
    End Class

    ''' <summary>
    ''' Table EscolasAgrupamento: The schools of the school grouping.
    ''' </summary>
    Public Class EscolasAgrupamento
        Inherits ActiveRecord(Of EscolasAgrupamento)

        ''' <summary>
        ''' Describes four columns but exposes none as a property; values go through the base class
        ''' by column name or through queries built on these Column objects.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("EscolasAgrupamento", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_EscolaAgrupamentoColumn As New TableSchema.TableColumn(Schema, Columns.Pk_EscolaAgrupamento, DbType.Int32, isPrimaryKey:=True)
        ''' <summary>
        ''' A grouping school row carries two numbers: its own key, which ManualEscolarAnoLetivo and
        ''' the CydaNiaDAL Turma store as Fk_EscolaAgrupamento, and this Fk_Escola, the name the
        ''' DALENSINOBASICO Turma uses.
        ''' </summary>
        Public Shared ReadOnly Property Fk_EscolaColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Escola, DbType.Int32)
        Public Shared ReadOnly Property NomeEscolaColumn As New TableSchema.TableColumn(Schema, Columns.NomeEscola, DbType.String)
        ''' <summary>
        ''' Activa is Int16 rather than Boolean, so a filter built on ActivaColumn compares against
        ''' a smallint value.
        ''' </summary>
        Public Shared ReadOnly Property ActivaColumn As New TableSchema.TableColumn(Schema, Columns.Activa, DbType.Int16)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_EscolaAgrupamento As String = "Pk_EscolaAgrupamento"
            Public Const Fk_Escola As String = "Fk_Escola"
            Public Const NomeEscola As String = "NomeEscola"
            Public Const Activa As String = "Activa"
        End Class

        Public Sub New()
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

    End Class

    ''' <summary>
    ''' Table EscolasAgrupamentoNivelEnsino: The teaching levels of each school of the grouping.
    ''' </summary>
    Public Class EscolasAgrupamentoNivelEnsino
        Inherits ActiveRecord(Of EscolasAgrupamentoNivelEnsino)

        ''' <summary>
        ''' Link table: each row pairs one Fk_EscolaAgrupamento with one Fk_NivelEnsino, so a school
        ''' with three levels has three rows; nothing here stops the same pair being saved twice.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("EscolasAgrupamentoNivelEnsino", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_EscolasAgrupamentoNivelEnsinoColumn As New TableSchema.TableColumn(Schema, Columns.Pk_EscolasAgrupamentoNivelEnsino, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_EscolaAgrupamento, DbType.Int32)
        ''' <summary>
        ''' Declared Int32 like Fk_NivelEnsino in NomeAnoEscolar, so the two columns compare
        ''' directly without conversion.
        ''' </summary>
        Public Shared ReadOnly Property Fk_NivelEnsinoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_NivelEnsino, DbType.Int32)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_EscolasAgrupamentoNivelEnsino As String = "Pk_EscolasAgrupamentoNivelEnsino"
            Public Const Fk_EscolaAgrupamento As String = "Fk_EscolaAgrupamento"
            Public Const Fk_NivelEnsino As String = "Fk_NivelEnsino"
        End Class

        Public Sub New()
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Fk_EscolaAgrupamento As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_EscolaAgrupamento)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_EscolaAgrupamento, value)
            End Set
        End Property

        Public Property Fk_NivelEnsino As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Fk_NivelEnsino)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Fk_NivelEnsino, value)
            End Set
        End Property

    End Class

    ''' <summary>A list of EscolasAgrupamentoNivelEnsino records.</summary>
    Public Class EscolasAgrupamentoNivelEnsinoCollection
        Inherits ActiveList(Of EscolasAgrupamentoNivelEnsino)
    End Class

End Namespace
