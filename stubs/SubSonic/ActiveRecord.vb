' Replacement for SubSonic 2 (query builder and ActiveRecord), over Npgsql.
Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports Npgsql

Namespace SubSonic

    ''' <summary>
    ''' One row of a table. A generated class gives its Schema (GetSchema) and typed properties over
    ''' GetColumnValue/SetColumnValue. New(key) and New(column, value) load the row; when none is
    ''' found the record stays new. Save inserts a new record (the identity key is read back) or
    ''' updates the changed columns of a loaded one.
    ''' </summary>
    Public MustInherit Class ActiveRecord(Of T As {ActiveRecord(Of T), New})

        ' Current and loaded values, as sent to the database (DBNull for none).
        Private ReadOnly _values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private _original As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private _isNew As Boolean = True

        Protected Sub New()
        End Sub

        Protected Sub New(keyID As Object)
            If keyID Is Nothing OrElse TypeOf keyID Is DBNull Then Return
            LoadFirst(TableInfo.PrimaryKey, keyID)
        End Sub

        Protected Sub New(columnName As String, columnValue As Object)
            LoadFirst(TableInfo.GetColumn(columnName), columnValue)
        End Sub

        Protected MustOverride Function GetSchema() As TableSchema.Table

        Friend ReadOnly Property TableInfo As TableSchema.Table
            Get
                Return GetSchema()
            End Get
        End Property

        ''' <summary>True until the record has been loaded from or saved to the database.</summary>
        Public ReadOnly Property IsNew As Boolean
            Get
                Return _isNew
            End Get
        End Property

        ''' <summary>True when some column holds a value other than the one loaded (or, when new, other than none).</summary>
        Public ReadOnly Property IsDirty As Boolean
            Get
                Return ChangedColumns().Count > 0
            End Get
        End Property

        Protected Function GetColumnValue(Of TValue)(columnName As String) As TValue
            Dim col As TableSchema.TableColumn = TableInfo.GetColumn(columnName)
            Dim v As Object = Nothing
            If Not _values.TryGetValue(col.ColumnName, v) OrElse v Is Nothing OrElse TypeOf v Is DBNull Then
                Return Nothing
            End If
            If TypeOf v Is TValue Then Return DirectCast(v, TValue)
            Dim target As Type = If(Nullable.GetUnderlyingType(GetType(TValue)), GetType(TValue))
            Return DirectCast(Convert.ChangeType(v, target, Globalization.CultureInfo.InvariantCulture), TValue)
        End Function

        Protected Sub SetColumnValue(columnName As String, value As Object)
            Dim col As TableSchema.TableColumn = TableInfo.GetColumn(columnName)
            _values(col.ColumnName) = col.ToDbValue(value)
        End Sub

        Public Sub Save()
            Save(Nothing)
        End Sub

        ''' <summary>Saves and records <paramref name="userName"/> in CreatedBy/ModifiedBy where the table has them.</summary>
        Public Sub Save(userName As String)
            Using conn As NpgsqlConnection = DataService.Open(TableInfo.ConnectionStringName)
                SaveOn(conn, Nothing, userName)
            End Using
        End Sub

        ''' <summary>Deletes the row with that primary key; returns the number of rows deleted.</summary>
        Public Shared Function Delete(keyID As Object) As Integer
            Dim table As TableSchema.Table = (New T()).TableInfo
            Dim pk As TableSchema.TableColumn = table.PrimaryKey
            Using conn As NpgsqlConnection = DataService.Open(table.ConnectionStringName)
                ' This always runs a physical DELETE, even where the table has a Deleted or
                ' IsDeleted column; SubSonic 2's Delete marks such a row as deleted instead and
                ' leaves its removal to Destroy.
                Using cmd As NpgsqlCommand = DataService.Command(conn, Nothing, "DELETE FROM " & table.Name & " WHERE " & pk.ColumnName & " = @p0", {NewParameter(0, pk.DataType, pk.ToDbValue(keyID))})
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        Friend Sub SaveOn(conn As NpgsqlConnection, tx As NpgsqlTransaction, userName As String)
            Dim table As TableSchema.Table = TableInfo
            Dim pk As TableSchema.TableColumn = table.PrimaryKey
            Dim names As New List(Of String)
            Dim ps As New List(Of NpgsqlParameter)
            Dim now As Date = Date.Now

            If _isNew Then
                For Each col As TableSchema.TableColumn In table.Columns
                    If Not _values.ContainsKey(col.ColumnName) Then Continue For
                    Dim v As Object = _values(col.ColumnName)
                    ' The identity key is left to the database unless one was given.
                    If col.IsPrimaryKey AndAlso (TypeOf v Is DBNull OrElse Convert.ToInt64(v) = 0) Then Continue For
                    names.Add(col.ColumnName)
                    ps.Add(NewParameter(ps.Count, col.DataType, v))
                Next
                If table.HasAuditColumns Then
                    If userName IsNot Nothing Then
                        names.Add("CreatedBy") : ps.Add(NewParameter(ps.Count, DbType.String, userName))
                        names.Add("ModifiedBy") : ps.Add(NewParameter(ps.Count, DbType.String, userName))
                    End If
                    names.Add("CreatedOn") : ps.Add(NewParameter(ps.Count, DbType.DateTime, now))
                    names.Add("ModifiedOn") : ps.Add(NewParameter(ps.Count, DbType.DateTime, now))
                End If
                Dim sql As String = "INSERT INTO " & table.Name & " (" & String.Join(", ", names) & ") VALUES (" &
                                    String.Join(", ", ps.Select(Function(p) "@" & p.ParameterName)) & ") RETURNING " & pk.ColumnName
                Using cmd As NpgsqlCommand = DataService.Command(conn, tx, sql, ps)
                    _values(pk.ColumnName) = pk.ToDbValue(cmd.ExecuteScalar())
                End Using
                _isNew = False
            Else
                Dim changed As List(Of TableSchema.TableColumn) = ChangedColumns()
                If changed.Count = 0 Then Return
                For Each col As TableSchema.TableColumn In changed
                    names.Add(col.ColumnName & " = @p" & ps.Count)
                    ps.Add(NewParameter(ps.Count, col.DataType, _values(col.ColumnName)))
                Next
                If table.HasAuditColumns Then
                    If userName IsNot Nothing Then
                        names.Add("ModifiedBy = @p" & ps.Count) : ps.Add(NewParameter(ps.Count, DbType.String, userName))
                    End If
                    names.Add("ModifiedOn = @p" & ps.Count) : ps.Add(NewParameter(ps.Count, DbType.DateTime, now))
                End If
                Dim keyName As String = "p" & ps.Count
                ps.Add(NewParameter(ps.Count, pk.DataType, If(_original.ContainsKey(pk.ColumnName), _original(pk.ColumnName), _values(pk.ColumnName))))
                Dim sql As String = "UPDATE " & table.Name & " SET " & String.Join(", ", names) & " WHERE " & pk.ColumnName & " = @" & keyName
                Using cmd As NpgsqlCommand = DataService.Command(conn, tx, sql, ps)
                    cmd.ExecuteNonQuery()
                End Using
            End If
            _original = New Dictionary(Of String, Object)(_values, StringComparer.OrdinalIgnoreCase)
        End Sub

        ''' <summary>Fills the record from a result row (columns matched by name, case-insensitively).</summary>
        Friend Sub LoadFromRow(row As DataRow)
            _values.Clear()
            For Each col As TableSchema.TableColumn In TableInfo.Columns
                Dim i As Integer = row.Table.Columns.IndexOf(col.ColumnName)
                If i >= 0 Then _values(col.ColumnName) = col.ToDbValue(row(i))
            Next
            _original = New Dictionary(Of String, Object)(_values, StringComparer.OrdinalIgnoreCase)
            _isNew = False
        End Sub

        Private Sub LoadFirst(column As TableSchema.TableColumn, value As Object)
            Dim table As TableSchema.Table = TableInfo
            Dim cols As String = String.Join(", ", table.Columns.Select(Function(c) c.ColumnName))
            Dim sql As String = "SELECT " & cols & " FROM " & table.Name & " WHERE " & column.ColumnName & " = @p0 ORDER BY " & table.PrimaryKey.ColumnName & " LIMIT 1"
            Dim ds As DataSet = DataService.Fill(table.ConnectionStringName, sql, {NewParameter(0, column.DataType, column.ToDbValue(value))})
            Dim dt As DataTable = ds.Tables(0)
            If dt.Rows.Count > 0 Then LoadFromRow(dt.Rows(0))
        End Sub

        Private Function ChangedColumns() As List(Of TableSchema.TableColumn)
            Dim rval As New List(Of TableSchema.TableColumn)
            For Each col As TableSchema.TableColumn In TableInfo.Columns
                Dim current As Object = Nothing
                If Not _values.TryGetValue(col.ColumnName, current) Then Continue For
                Dim loaded As Object = Nothing
                If Not _original.TryGetValue(col.ColumnName, loaded) Then loaded = DBNull.Value
                If Not SameValue(current, loaded) Then rval.Add(col)
            Next
            Return rval
        End Function

        Private Shared Function SameValue(a As Object, b As Object) As Boolean
            Dim aNull As Boolean = a Is Nothing OrElse TypeOf a Is DBNull
            Dim bNull As Boolean = b Is Nothing OrElse TypeOf b Is DBNull
            If aNull OrElse bNull Then Return aNull AndAlso bNull
            Return a.Equals(b)
        End Function

        Private Shared Function NewParameter(index As Integer, type As DbType, value As Object) As NpgsqlParameter
            Return New NpgsqlParameter("p" & index, type) With {.Value = If(value, DBNull.Value)}
        End Function

    End Class

    ''' <summary>A list of records of one table (the generated …Collection classes derive from it).</summary>
    Public Class ActiveList(Of T As {ActiveRecord(Of T), New})
        Implements IEnumerable(Of T), IRowLoader

        Private ReadOnly _items As New List(Of T)

        Public Sub Add(item As T)
            _items.Add(item)
        End Sub

        ''' <summary>The records as a new List (changing it leaves the collection as it is).</summary>
        Public Function GetList() As List(Of T)
            Return New List(Of T)(_items)
        End Function

        ''' <summary>Saves every record, new and loaded alike, in one transaction.</summary>
        Public Sub BatchSave()
            If _items.Count = 0 Then Return
            Using conn As NpgsqlConnection = DataService.Open(_items(0).TableInfo.ConnectionStringName)
                Using tx As NpgsqlTransaction = conn.BeginTransaction()
                    For Each item As T In _items
                        item.SaveOn(conn, tx, Nothing)
                    Next
                    tx.Commit()
                End Using
            End Using
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Sub LoadRows(table As DataTable) Implements IRowLoader.LoadRows
            For Each row As DataRow In table.Rows
                Dim item As New T()
                item.LoadFromRow(row)
                _items.Add(item)
            Next
        End Sub

    End Class

End Namespace
