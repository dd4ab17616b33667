' Replacement for the ExcelDataReader 2.x API (namespace Excel), handing on to ExcelDataReader 3.6.
' The reading is done by the served ExcelDataReader 3.6 (namespace ExcelDataReader). Its DataSet
' add-on is not served, so AsDataSet builds the DataSet here from the 3.6 reader's rows.

Imports System.Data
Imports System.IO

Namespace Excel

    ''' <summary>A reader over one workbook, read whole into a DataSet.</summary>
    Public Interface IExcelDataReader

        ''' <summary>
        ''' True: the first row of each sheet names the columns and is not a data row. False: it is a data row
        ''' like the others, and the columns are named Column1, Column2...
        ''' </summary>
        Property IsFirstRowAsColumnNames As Boolean

        ''' <summary>One DataTable per sheet, named as the sheet, in workbook order; cells keep the values read (Object columns, DBNull for empty cells).</summary>
        Function AsDataSet() As DataSet

        ''' <summary>Closes the reader and the stream it was given.</summary>
        Sub Close()
    End Interface

    Public NotInheritable Class ExcelReaderFactory
        Private Sub New()
        End Sub

        ''' <summary>A reader for an Office Open XML workbook (.xlsx).</summary>
        Public Shared Function CreateOpenXmlReader(fileStream As Stream) As IExcelDataReader
            Return New ExcelReader(fileStream, True)
        End Function

        ''' <summary>A reader for a binary (BIFF) workbook (.xls).</summary>
        Public Shared Function CreateBinaryReader(fileStream As Stream) As IExcelDataReader
            Return New ExcelReader(fileStream, False)
        End Function
    End Class

    ''' <summary>
    ''' The 3.6 reader is opened when the workbook is read (once), so a file that cannot be read
    ''' fails in AsDataSet (where the import catches it); the stream is then closed.
    ''' </summary>
    Friend NotInheritable Class ExcelReader
        Implements IExcelDataReader

        Private ReadOnly _stream As Stream
        Private ReadOnly _openXml As Boolean
        Private _reader As Global.ExcelDataReader.IExcelDataReader

        Friend Sub New(stream As Stream, openXml As Boolean)
            _stream = stream
            _openXml = openXml
        End Sub

        Public Property IsFirstRowAsColumnNames As Boolean Implements IExcelDataReader.IsFirstRowAsColumnNames

        Public Function AsDataSet() As DataSet Implements IExcelDataReader.AsDataSet
            Try
                _reader = If(_openXml,
                    Global.ExcelDataReader.ExcelReaderFactory.CreateOpenXmlReader(_stream),
                    Global.ExcelDataReader.ExcelReaderFactory.CreateBinaryReader(_stream))
                Dim ds As New DataSet()
                Do
                    ds.Tables.Add(LerFolha())
                Loop While _reader.NextResult()
                Return ds
            Catch
                Close()
                Throw
            End Try
        End Function

        Private Function LerFolha() As DataTable
            Dim tabela As New DataTable(_reader.Name)
            Dim ultimaComDados As Integer = -1
            Dim nomeadas As Boolean = False
            While _reader.Read()
                Dim n As Integer = _reader.FieldCount
                Dim valores(n - 1) As Object
                Dim temDados As Boolean = False
                For i As Integer = 0 To n - 1
                    Dim v As Object = _reader.GetValue(i)
                    If v Is Nothing OrElse (TypeOf v Is String AndAlso DirectCast(v, String) = "") Then
                        valores(i) = DBNull.Value
                    Else
                        valores(i) = v
                        temDados = True
                    End If
                Next
                While tabela.Columns.Count < n
                    tabela.Columns.Add("Column" & (tabela.Columns.Count + 1), GetType(Object))
                End While
                If IsFirstRowAsColumnNames AndAlso Not nomeadas Then
                    nomeadas = True
                    For i As Integer = 0 To n - 1
                        Dim nome As String = Convert.ToString(valores(i))
                        If nome <> "" AndAlso Not tabela.Columns.Contains(nome) Then tabela.Columns(i).ColumnName = nome
                    Next
                    Continue While
                End If
                tabela.Rows.Add(valores)
                If temDados Then ultimaComDados = tabela.Rows.Count - 1
            End While
            ' Empty rows at the end of a sheet (formatted but blank cells) are not data.
            For i As Integer = tabela.Rows.Count - 1 To ultimaComDados + 1 Step -1
                tabela.Rows.RemoveAt(i)
            Next
            tabela.AcceptChanges()
            Return tabela
        End Function

        Public Sub Close() Implements IExcelDataReader.Close
            If _reader IsNot Nothing Then
                _reader.Dispose()
                _reader = Nothing
            End If
            _stream.Dispose()
        End Sub
    End Class

End Namespace
