Imports System.Data
Imports SubSonic

Namespace GalmelioDal.DALENSINOBASICO

    ''' <summary>
    ''' Table Turma: Classes of basic education (owned by the rest of the school program).
    ''' </summary>
    Public Class Turma
        Inherits ActiveRecord(Of Turma)

        ''' <summary>
        ''' Declared ahead of the columns on purpose: shared initializers run top to bottom, so
        ''' Pk_TurmaColumn and Fk_EscolaColumn receive an already built Schema rather than Nothing.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("Turma", DB.ConnectionStringName)
        ''' <summary>
        ''' This Turma names its school column Fk_Escola, while the Turma in CydaNiaDAL.DAL uses
        ''' Fk_EscolaAgrupamento; code that uses both classes picks the column that belongs to each.
        ''' </summary>
        Public Shared ReadOnly Property Pk_TurmaColumn As New TableSchema.TableColumn(Schema, Columns.Pk_Turma, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property Fk_EscolaColumn As New TableSchema.TableColumn(Schema, Columns.Fk_Escola, DbType.Int32)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_Turma As String = "Pk_Turma"
            Public Const Fk_Escola As String = "Fk_Escola"
        End Class

        Public Sub New()
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

    End Class

    ''' <summary>
    ''' Table Log: The ALUNOS program's log.
    ''' Saves also fill its CreatedBy/CreatedOn/ModifiedBy/ModifiedOn columns.
    ''' </summary>
    Public Class Log
        Inherits ActiveRecord(Of Log)

        ''' <summary>
        ''' The table name Log is also used by GalmelioDal.DALSASE.Log with a different column set;
        ''' each class describes only the columns its own Schema declares.
        ''' </summary>
        Public Shared ReadOnly Property Schema As New TableSchema.Table("Log", DB.ConnectionStringName, auditColumns:=True)
        Public Shared ReadOnly Property Pk_LogColumn As New TableSchema.TableColumn(Schema, Columns.Pk_Log, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property IpColumn As New TableSchema.TableColumn(Schema, Columns.Ip, DbType.String)
        Public Shared ReadOnly Property TipoColumn As New TableSchema.TableColumn(Schema, Columns.Tipo, DbType.String)
        Public Shared ReadOnly Property DescricaoColumn As New TableSchema.TableColumn(Schema, Columns.Descricao, DbType.String)
        ''' <summary>
        ''' Binary column exposed as Byte() by Ficheiro; the file's name is kept apart in
        ''' NomeFicheiro, and nothing in this class ties the two values together.
        ''' </summary>
        Public Shared ReadOnly Property FicheiroColumn As New TableSchema.TableColumn(Schema, Columns.Ficheiro, DbType.Binary)
        Public Shared ReadOnly Property NomeFicheiroColumn As New TableSchema.TableColumn(Schema, Columns.NomeFicheiro, DbType.String)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            ''' <summary>
            ''' Private constructor, so the name holder is never instantiated; each constant feeds
            ''' both the column definitions above and the accessors below, so one rename keeps them
            ''' in step.
            ''' </summary>
            Private Sub New()
            End Sub
            Public Const Pk_Log As String = "Pk_Log"
            Public Const Ip As String = "Ip"
            Public Const Tipo As String = "Tipo"
            Public Const Descricao As String = "Descricao"
            Public Const Ficheiro As String = "Ficheiro"
            Public Const NomeFicheiro As String = "NomeFicheiro"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Returning the shared Schema is how the base class learns the table name, key column and
        ''' audit setting for every Log instance.
        ''' </summary>
        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        ''' <summary>
        ''' Each property reads and writes by column name through the base class, so the value lives
        ''' in the record's column store rather than in a field of this class; Pk_Log has no
        ''' accessor here.
        ''' </summary>
        Public Property Ip As String
            Get
                Return GetColumnValue(Of String)(Columns.Ip)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Ip, value)
            End Set
        End Property

        Public Property Tipo As String
            Get
                Return GetColumnValue(Of String)(Columns.Tipo)
            End Get
            Set(value As String)
                SetColumnValue(Columns.Tipo, value)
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

        Public Property Ficheiro As Byte()
            Get
                Return GetColumnValue(Of Byte())(Columns.Ficheiro)
            End Get
            Set(value As Byte())
                SetColumnValue(Columns.Ficheiro, value)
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

    End Class

End Namespace
