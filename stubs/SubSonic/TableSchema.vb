' Replacement for SubSonic 2 (query builder and ActiveRecord), over Npgsql.
Imports System.Collections.Generic
Imports System.Data
Imports System.Globalization

Namespace SubSonic

    ''' <summary>
    ''' Describes the tables of a data layer: each generated record class holds one Table (its
    ''' Schema) and one TableColumn per column (its …Column members).
    ''' </summary>
    Public NotInheritable Class TableSchema

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A table: its unquoted name, the App.config connection string it lives on, its columns.
        ''' With audit columns, saves also fill CreatedBy/CreatedOn (insert) and
        ''' ModifiedBy/ModifiedOn (insert and update).
        ''' </summary>
        Public NotInheritable Class Table

            Friend ReadOnly Name As String
            Friend ReadOnly ConnectionStringName As String
            Friend ReadOnly HasAuditColumns As Boolean
            Friend ReadOnly Columns As New List(Of TableColumn)

            Public Sub New(tableName As String, connectionStringName As String, Optional auditColumns As Boolean = False)
                Name = tableName
                Me.ConnectionStringName = connectionStringName
                HasAuditColumns = auditColumns
            End Sub

            Friend ReadOnly Property PrimaryKey As TableColumn
                Get
                    For Each c As TableColumn In Columns
                        If c.IsPrimaryKey Then Return c
                    Next
                    Throw New InvalidOperationException("Table " & Name & " has no primary key column.")
                End Get
            End Property

            ''' <summary>The column of that name (case-insensitive), or Nothing.</summary>
            Friend Function FindColumn(columnName As String) As TableColumn
                For Each c As TableColumn In Columns
                    If String.Equals(c.ColumnName, columnName, StringComparison.OrdinalIgnoreCase) Then Return c
                Next
                Return Nothing
            End Function

            Friend Function GetColumn(columnName As String) As TableColumn
                Dim c As TableColumn = FindColumn(columnName)
                If c Is Nothing Then Throw New ArgumentException("Table " & Name & " has no column " & columnName & ".")
                Return c
            End Function

        End Class

        ''' <summary>
        ''' A column and the database type its values are sent as. A Boolean value given to an
        ''' integer-typed column (smallint flags such as Profissional) is sent as 1 or 0 (Convert's own rule).
        ''' </summary>
        Public NotInheritable Class TableColumn

            Friend ReadOnly Table As Table
            Friend ReadOnly ColumnName As String
            Friend ReadOnly DataType As DbType
            Friend ReadOnly IsPrimaryKey As Boolean

            ''' <summary>Creates the column and adds it to its table.</summary>
            Public Sub New(owner As Table, columnName As String, dataType As DbType, Optional isPrimaryKey As Boolean = False)
                Table = owner
                Me.ColumnName = columnName
                Me.DataType = dataType
                Me.IsPrimaryKey = isPrimaryKey
                owner.Columns.Add(Me)
            End Sub

            Friend ReadOnly Property QualifiedName As String
                Get
                    Return Table.Name & "." & ColumnName
                End Get
            End Property

            ''' <summary>The value as it is sent to and kept from the database (DBNull for none).</summary>
            Friend Function ToDbValue(value As Object) As Object
                If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
                Dim inv As CultureInfo = CultureInfo.InvariantCulture
                Select Case DataType
                    Case DbType.Int16
                        Return Convert.ToInt16(value, inv)
                    Case DbType.Int32
                        Return Convert.ToInt32(value, inv)
                    Case DbType.Double
                        Return Convert.ToDouble(value, inv)
                    Case DbType.Boolean
                        Return Convert.ToBoolean(value, inv)
                    Case DbType.DateTime
                        Return Convert.ToDateTime(value, inv)
                    Case DbType.String
                        Return Convert.ToString(value, inv)
                    Case Else
                        Return value
                End Select
            End Function

        End Class

    End Class

End Namespace
