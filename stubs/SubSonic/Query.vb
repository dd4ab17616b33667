' Replacement for SubSonic 2 (query builder and ActiveRecord), over Npgsql.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Configuration
Imports System.Data
Imports System.Text
Imports Npgsql

Namespace SubSonic

    ''' <summary>
    ''' A SELECT built fluently: Select(columns).From(table).InnerJoin(...).Where(col).IsEqualTo(v)
    ''' .And(col).In(list).OrderDesc(col). Values always travel as parameters. Column names given as
    ''' strings are qualified with the table of the query that has them; any other text (such as
    ''' "DISTINCT x" or "MAX(x)") is written as given. Names are unquoted, so the schema is the one
    ''' of the connection (Npgsql "Search Path").
    ''' </summary>
    Public Class SqlQuery

        Private ReadOnly _columns As New List(Of String)
        Private _from As TableSchema.Table
        Private ReadOnly _joins As New List(Of TableSchema.TableColumn())
        Private ReadOnly _constraints As New List(Of Constraint)
        Private ReadOnly _orderBy As New List(Of String)

        Friend Sub New(columns As IEnumerable(Of String))
            If columns IsNot Nothing Then _columns.AddRange(columns)
        End Sub

        Public Function From(table As TableSchema.Table) As SqlQuery
            _from = table
            Return Me
        End Function

        ''' <summary>
        ''' Joins the table of <paramref name="fromColumn"/> ON toColumn = fromColumn;
        ''' <paramref name="toColumn"/> belongs to a table already in the query.
        ''' </summary>
        Public Function InnerJoin(fromColumn As TableSchema.TableColumn, toColumn As TableSchema.TableColumn) As SqlQuery
            _joins.Add({fromColumn, toColumn})
            Return Me
        End Function

        Public Function Where(columnName As String) As Constraint
            Return AddConstraint(columnName)
        End Function

        ''' <summary>Adds a condition to this same query (the result may be ignored).</summary>
        Public Function [And](columnName As String) As Constraint
            Return AddConstraint(columnName)
        End Function

        Public Function OrderDesc(ParamArray columns As String()) As SqlQuery
            For Each c As String In columns
                _orderBy.Add(c)
            Next
            Return Me
        End Function

        ''' <summary>
        ''' The SQL text, each clause on its own line and ending with a line break, so text such as
        ''' "WHERE ..." can be appended. Conditions appear as @p0, @p1... placeholders.
        ''' </summary>
        Public Function BuildSqlStatement() As String
            Return BuildSql(New List(Of NpgsqlParameter))
        End Function

        Public Function ExecuteDataSet() As DataSet
            Dim parameters As New List(Of NpgsqlParameter)
            Dim sql As String = BuildSql(parameters)
            Return DataService.Fill(FromTable.ConnectionStringName, sql, parameters)
        End Function

        ''' <summary>Loads the rows into a new collection of records (TList is a …Collection class).</summary>
        Public Function ExecuteAsCollection(Of TList As New)() As TList
            Dim list As New TList
            DirectCast(list, IRowLoader).LoadRows(ExecuteDataSet().Tables(0))
            Return list
        End Function

        Private ReadOnly Property FromTable As TableSchema.Table
            Get
                If _from Is Nothing Then Throw New InvalidOperationException("The query has no From table.")
                Return _from
            End Get
        End Property

        Private Function AddConstraint(columnName As String) As Constraint
            Dim c As New Constraint(Me, columnName)
            _constraints.Add(c)
            Return c
        End Function

        ''' <summary>The column of that name in the From table, else in the joined tables, else Nothing.</summary>
        Private Function ResolveColumn(name As String) As TableSchema.TableColumn
            Dim c As TableSchema.TableColumn = FromTable.FindColumn(name)
            If c IsNot Nothing Then Return c
            For Each j As TableSchema.TableColumn() In _joins
                c = j(0).Table.FindColumn(name)
                If c IsNot Nothing Then Return c
            Next
            Return Nothing
        End Function

        Private Function SqlName(name As String) As String
            Dim c As TableSchema.TableColumn = ResolveColumn(name)
            Return If(c Is Nothing, name, c.QualifiedName)
        End Function

        Private Shared Function AddParameter(parameters As List(Of NpgsqlParameter), column As TableSchema.TableColumn, value As Object) As String
            Dim p As New NpgsqlParameter With {.ParameterName = "p" & parameters.Count}
            If column IsNot Nothing Then
                p.DbType = column.DataType
                p.Value = column.ToDbValue(value)
            Else
                p.Value = If(value, DBNull.Value)
            End If
            parameters.Add(p)
            Return "@" & p.ParameterName
        End Function

        Friend Function BuildSql(parameters As List(Of NpgsqlParameter)) As String
            Dim nl As String = Environment.NewLine
            Dim sb As New StringBuilder
            Dim cols As New List(Of String)
            If _columns.Count = 0 Then
                For Each c As TableSchema.TableColumn In FromTable.Columns
                    cols.Add(c.QualifiedName)
                Next
            Else
                For Each c As String In _columns
                    cols.Add(SqlName(c))
                Next
            End If
            sb.Append("SELECT ").Append(String.Join(", ", cols)).Append(nl)
            sb.Append("FROM ").Append(FromTable.Name).Append(nl)
            For Each j As TableSchema.TableColumn() In _joins
                sb.Append("INNER JOIN ").Append(j(0).Table.Name).Append(" ON ").Append(j(1).QualifiedName).Append(" = ").Append(j(0).QualifiedName).Append(nl)
            Next
            Dim first As Boolean = True
            For Each k As Constraint In _constraints
                sb.Append(If(first, "WHERE ", "AND "))
                first = False
                Dim col As TableSchema.TableColumn = ResolveColumn(k.ColumnName)
                Dim lhs As String = If(col Is Nothing, k.ColumnName, col.QualifiedName)
                Select Case k.Comparison
                    Case Constraint.Kind.Equal, Constraint.Kind.NotEqual
                        If k.Value Is Nothing OrElse TypeOf k.Value Is DBNull Then
                            sb.Append(lhs).Append(If(k.Comparison = Constraint.Kind.Equal, " IS NULL", " IS NOT NULL"))
                        Else
                            sb.Append(lhs).Append(If(k.Comparison = Constraint.Kind.Equal, " = ", " <> ")).Append(AddParameter(parameters, col, k.Value))
                        End If
                    Case Constraint.Kind.In
                        Dim names As New List(Of String)
                        For Each v As Object In k.Values
                            names.Add(AddParameter(parameters, col, v))
                        Next
                        ' An empty list matches no row.
                        sb.Append(lhs).Append(" IN (").Append(If(names.Count = 0, "NULL", String.Join(", ", names))).Append(")")
                    Case Else
                        Throw New InvalidOperationException("The condition on " & k.ColumnName & " has no comparison.")
                End Select
                sb.Append(nl)
            Next
            If _orderBy.Count > 0 Then
                Dim parts As New List(Of String)
                For Each o As String In _orderBy
                    parts.Add(SqlName(o) & " DESC")
                Next
                sb.Append("ORDER BY ").Append(String.Join(", ", parts)).Append(nl)
            End If
            Return sb.ToString()
        End Function

    End Class

    ''' <summary>A SELECT of the given columns; with none, every column of the From table.</summary>
    Public Class [Select]
        Inherits SqlQuery

        Public Sub New(ParamArray columns As String())
            MyBase.New(columns)
        End Sub

    End Class

    ''' <summary>A condition on one column, completed by its comparison.</summary>
    Public Class Constraint

        Friend Enum Kind
            None
            Equal
            NotEqual
            [In]
        End Enum

        Private ReadOnly _query As SqlQuery
        Friend ReadOnly ColumnName As String
        Friend Comparison As Kind = Kind.None
        Friend Value As Object
        Friend Values As New List(Of Object)

        Friend Sub New(query As SqlQuery, columnName As String)
            _query = query
            Me.ColumnName = columnName
        End Sub

        Public Function IsEqualTo(val As Object) As SqlQuery
            Comparison = Kind.Equal
            Value = val
            Return _query
        End Function

        Public Function IsNotEqualTo(val As Object) As SqlQuery
            Comparison = Kind.NotEqual
            Value = val
            Return _query
        End Function

        Public Function [In](vals As IEnumerable) As SqlQuery
            Comparison = Kind.In
            Values.Clear()
            If vals IsNot Nothing Then
                For Each v As Object In vals
                    Values.Add(v)
                Next
            End If
            Return _query
        End Function

    End Class

    ''' <summary>Opens connections by App.config name and runs commands.</summary>
    Friend Module DataService

        Friend Function Open(connectionStringName As String) As NpgsqlConnection
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(connectionStringName)
            If settings Is Nothing Then
                Throw New ConfigurationErrorsException("No connection string named " & connectionStringName & " in the application's configuration.")
            End If
            Dim conn As New NpgsqlConnection(settings.ConnectionString)
            conn.Open()
            Return conn
        End Function

        Friend Function Command(conn As NpgsqlConnection, tx As NpgsqlTransaction, sql As String, parameters As IEnumerable(Of NpgsqlParameter)) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, conn, tx)
            For Each p As NpgsqlParameter In parameters
                cmd.Parameters.Add(p)
            Next
            Return cmd
        End Function

        Friend Function Fill(connectionStringName As String, sql As String, parameters As IEnumerable(Of NpgsqlParameter)) As DataSet
            Dim ds As New DataSet
            Using conn As NpgsqlConnection = Open(connectionStringName)
                Using cmd As NpgsqlCommand = Command(conn, Nothing, sql, parameters)
                    Using da As New NpgsqlDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            End Using
            Return ds
        End Function

    End Module

    ''' <summary>Implemented by the record collections, so ExecuteAsCollection can fill them.</summary>
    Friend Interface IRowLoader
        Sub LoadRows(table As DataTable)
    End Interface

End Namespace
