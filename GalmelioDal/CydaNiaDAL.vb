Imports System.Data
Imports SubSonic

Namespace CydaNiaDAL.DAL

    ''' <summary>
    ''' Table Turma: Classes of professional courses (owned by the rest of the school program).
    ''' </summary>
    Public Class Turma
        Inherits ActiveRecord(Of Turma)

        Public Shared ReadOnly Property Schema As New TableSchema.Table("Turma", DB.ConnectionStringName)
        Public Shared ReadOnly Property Pk_TurmaColumn As New TableSchema.TableColumn(Schema, Columns.Pk_Turma, DbType.Int32, isPrimaryKey:=True)
        Public Shared ReadOnly Property Fk_EscolaAgrupamentoColumn As New TableSchema.TableColumn(Schema, Columns.Fk_EscolaAgrupamento, DbType.Int32)

        ''' <summary>The column names.</summary>
        Public NotInheritable Class Columns
            Private Sub New()
            End Sub
            Public Const Pk_Turma As String = "Pk_Turma"
            Public Const Fk_EscolaAgrupamento As String = "Fk_EscolaAgrupamento"
        End Class

        Public Sub New()
        End Sub

        ''' <summary>Loads the row with this key; with none, the record stays new.</summary>
        Public Sub New(keyID As Object)
            MyBase.New(keyID)
        End Sub

        ''' <summary>Loads the first row whose column has this value; with none, the record stays new.</summary>
        Public Sub New(columnName As String, columnValue As Object)
            MyBase.New(columnName, columnValue)
        End Sub

        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

        Public Property Pk_Turma As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Pk_Turma)
            End Get
            Set(value As Integer)
                SetColumnValue(Columns.Pk_Turma, value)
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

    End Class

    ''' <summary>A list of Turma records.</summary>
    Public Class TurmaCollection
        Inherits ActiveList(Of Turma)
    End Class

End Namespace
