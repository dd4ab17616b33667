Imports System.Data
Imports SubSonic

Namespace CydaNiaDAL.DAL

    ''' <summary>
    ''' Table Turma: Classes of professional courses (owned by the rest of the school program).
    ''' </summary>
    Public Class Turma
        Inherits ActiveRecord(Of Turma)

        ''' <summary>
        ''' Built once per type and shared by every Turma instance; it stays the first shared
        ''' property because each column below receives it while the type initializes, and VB runs
        ''' these initializers in the order written.
        ''' </summary>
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

        ''' <summary>
        ''' Hands the base class the shared Schema, so every instance maps to the same Turma table
        ''' description.
        ''' </summary>
        Protected Overrides Function GetSchema() As TableSchema.Table
            Return Schema
        End Function

    End Class

End Namespace
