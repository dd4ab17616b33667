' Stand-in for the Crystal Reports engine: writes the report's title and rows as a PDF with PdfSharpCore.
' CrystalDecisions.CrystalReports.Engine: the report document and the parts of it the module sets.
' The report layout (.rpt) is not read: the title comes from the "Titulo" formula and the body lists
' the rows of the report's data source.

Imports System.ComponentModel
Imports System.Data
Imports System.IO
Imports System.Text
Imports CrystalDecisions.Shared
Imports PdfSharpCore.Drawing
Imports PdfSharpCore.Pdf

Namespace CrystalDecisions.CrystalReports.Engine

    ''' <summary>A report: data source tables, formula fields and sections, exported as a PDF.</summary>
    Public Class ReportDocument
        Inherits Component

        ''' <summary>Title shown when the report's "Titulo" formula is not set.</summary>
        Private Const TituloPorOmissao As String = "Erros"
        ''' <summary>A system font PdfSharpCore finds; Debian's fonts-dejavu-core brings it (.ci/run installs it).</summary>
        Private Const Fonte As String = "DejaVu Sans"
        Private Const LarguraPagina As Double = 595
        Private Const AlturaPagina As Double = 842
        Private Const Margem As Double = 56

        Private ReadOnly _database As New Database()
        Private ReadOnly _dataDefinition As New DataDefinition()
        Private ReadOnly _reportDefinition As New ReportDefinition()

        Public ReadOnly Property Database As Database
            Get
                Return _database
            End Get
        End Property

        Public ReadOnly Property DataDefinition As DataDefinition
            Get
                Return _dataDefinition
            End Get
        End Property

        Public ReadOnly Property ReportDefinition As ReportDefinition
            Get
                Return _reportDefinition
            End Get
        End Property

        ''' <summary>
        ''' Writes the report as a new stream, positioned at its start, that stays usable after the
        ''' report is disposed. The format is PortableDocFormat, the only one there is.
        ''' </summary>
        Public Function ExportToStream(formatType As ExportFormatType) As Stream
            Dim linhas As New List(Of String)
            For Each tabela As Table In _database.Tables.Items
                If tabela.DataSource IsNot Nothing Then
                    For Each linha As DataRow In tabela.DataSource.Rows
                        If linhas.Count > 0 Then linhas.Add("")
                        linhas.AddRange(TextoDaLinha(linha).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbTab, "    ").TrimEnd(ControlChars.Lf).Split(ControlChars.Lf))
                    Next
                End If
            Next
            Return New MemoryStream(Pdf(Titulo(), linhas), False)
        End Function

        ''' <summary>
        ''' A4 pages: the title in bold at the top of each, a rule, the lines below it (wrapped to the width),
        ''' a new page when one is full and "Página i de n" at the foot. The text is WinAnsi in uncompressed
        ''' content streams, so it stays readable in the file's bytes.
        ''' </summary>
        Private Shared Function Pdf(titulo As String, linhas As List(Of String)) As Byte()
            Dim documento As New PdfDocument()
            documento.Info.Title = titulo
            documento.Options.CompressContentStreams = False
            Dim opcoes As New XPdfFontOptions(PdfFontEncoding.WinAnsi)
            Dim fonteTitulo As New XFont(Fonte, 14, XFontStyle.Bold, opcoes)
            Dim fonteTexto As New XFont(Fonte, 10, XFontStyle.Regular, opcoes)
            Dim g As XGraphics = Nothing
            Dim y As Double
            Dim novaPagina As Action =
                Sub()
                    If g IsNot Nothing Then g.Dispose()
                    Dim pagina As PdfPage = documento.AddPage()
                    pagina.Size = PdfSharpCore.PageSize.A4
                    g = XGraphics.FromPdfPage(pagina)
                    y = 60
                    For Each t As String In Quebrar(g, titulo, fonteTitulo)
                        g.DrawString(t, fonteTitulo, XBrushes.Black, Margem, y)
                        y += 17
                    Next
                    g.DrawLine(New XPen(XColors.Black, 0.5), Margem, y - 9, LarguraPagina - Margem, y - 9)
                    y += 9
                End Sub
            novaPagina()
            For Each linha As String In linhas
                For Each parte As String In Quebrar(g, linha, fonteTexto)
                    If y > AlturaPagina - 60 Then novaPagina()
                    If parte <> "" Then g.DrawString(parte, fonteTexto, XBrushes.Black, Margem, y)
                    y += 13
                Next
            Next
            g.Dispose()
            Dim fonteRodape As New XFont(Fonte, 8, XFontStyle.Regular, opcoes)
            For i As Integer = 0 To documento.PageCount - 1
                Using gp As XGraphics = XGraphics.FromPdfPage(documento.Pages(i))
                    Dim rodape As String = "Página " & (i + 1) & " de " & documento.PageCount
                    gp.DrawString(rodape, fonteRodape, XBrushes.Black, LarguraPagina - Margem - gp.MeasureString(rodape, fonteRodape).Width, AlturaPagina - 34)
                End Using
            Next
            Using s As New MemoryStream()
                documento.Save(s, False)
                Return s.ToArray()
            End Using
        End Function

        ''' <summary>Wraps a line at spaces to the width between the margins; a word longer than that is cut.</summary>
        Private Shared Function Quebrar(g As XGraphics, texto As String, fonte As XFont) As List(Of String)
            Dim maximo As Double = LarguraPagina - 2 * Margem
            Dim linhas As New List(Of String)
            Dim atual As String = ""
            For Each palavra As String In texto.Normalize(NormalizationForm.FormC).TrimEnd().Split(" "c)
                Dim candidata As String = If(atual = "", palavra, atual & " " & palavra)
                If g.MeasureString(candidata, fonte).Width <= maximo Then
                    atual = candidata
                    Continue For
                End If
                If atual <> "" Then linhas.Add(atual)
                atual = palavra
                While atual.Length > 1 AndAlso g.MeasureString(atual, fonte).Width > maximo
                    Dim n As Integer = atual.Length - 1
                    While n > 1 AndAlso g.MeasureString(atual.Substring(0, n), fonte).Width > maximo
                        n -= 1
                    End While
                    linhas.Add(atual.Substring(0, n))
                    atual = atual.Substring(n)
                End While
            Next
            linhas.Add(atual)
            Return linhas
        End Function

        ''' <summary>The "Titulo" formula's value: its text is a string literal, shown without the quotes.</summary>
        Private Function Titulo() As String
            Dim formula As FormulaFieldDefinition = _dataDefinition.FormulaFields.Find("Titulo")
            If formula Is Nothing OrElse formula.Text Is Nothing OrElse formula.Text.Trim() = "" Then
                Return TituloPorOmissao
            End If
            Dim t As String = formula.Text.Trim()
            If t.Length >= 2 AndAlso (t(0) = "'"c OrElse t(0) = """"c) AndAlso t(t.Length - 1) = t(0) Then
                t = t.Substring(1, t.Length - 2)
            End If
            Return t
        End Function

        ''' <summary>
        ''' A row's text: its non-empty values (empty text, DBNull and numeric zero count as empty), one per line.
        ''' </summary>
        Private Shared Function TextoDaLinha(linha As DataRow) As String
            Dim valores As New List(Of String)
            For Each coluna As DataColumn In linha.Table.Columns
                Dim v As Object = linha(coluna)
                If v Is Nothing OrElse v Is DBNull.Value Then Continue For
                Select Case Type.GetTypeCode(v.GetType())
                    Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                         TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        If Convert.ToDouble(v) = 0 Then Continue For
                End Select
                Dim s As String = Convert.ToString(v)
                If s.Trim() = "" Then Continue For
                valores.Add(s)
            Next
            Return String.Join(vbLf, valores)
        End Function
    End Class

    ''' <summary>The base of a typed report class; the typed class names its embedded layout.</summary>
    Public Class ReportClass
        Inherits ReportDocument

        Public Overridable Property ResourceName As String
        Public Overridable Property NewGenerator As Boolean
        Public Overridable Property FullResourceName As String
    End Class

    Public Class Database
        Private ReadOnly _tables As New Tables()

        Public ReadOnly Property Tables As Tables
            Get
                Return _tables
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The report's tables or sections by position. Without the layout their number is not known, so one
    ''' exists once asked for.
    ''' </summary>
    Public Class PorPosicao(Of T As New)
        Friend ReadOnly Items As New List(Of T)

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                While Items.Count <= index
                    Items.Add(New T())
                End While
                Return Items(index)
            End Get
        End Property
    End Class

    Public Class Tables
        Inherits PorPosicao(Of Table)
    End Class

    Public Class Table
        Friend Property DataSource As DataTable

        Public Sub SetDataSource(dataTable As DataTable)
            DataSource = dataTable
        End Sub
    End Class

    Public Class DataDefinition
        Private ReadOnly _formulaFields As New FormulaFieldDefinitions()

        Public ReadOnly Property FormulaFields As FormulaFieldDefinitions
            Get
                Return _formulaFields
            End Get
        End Property
    End Class

    ''' <summary>The report's formulas by name (not case-sensitive). Without the layout a formula exists once asked for.</summary>
    Public Class FormulaFieldDefinitions
        Private ReadOnly _items As New Dictionary(Of String, FormulaFieldDefinition)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(name As String) As FormulaFieldDefinition
            Get
                Dim f As FormulaFieldDefinition = Nothing
                If Not _items.TryGetValue(name, f) Then
                    f = New FormulaFieldDefinition()
                    _items.Add(name, f)
                End If
                Return f
            End Get
        End Property

        Friend Function Find(name As String) As FormulaFieldDefinition
            Dim f As FormulaFieldDefinition = Nothing
            _items.TryGetValue(name, f)
            Return f
        End Function
    End Class

    Public Class FormulaFieldDefinition
        ''' <summary>The formula's source text, e.g. 'Erros' for a string literal.</summary>
        Public Property Text As String
    End Class

    Public Class ReportDefinition
        Private ReadOnly _sections As New Sections()

        Public ReadOnly Property Sections As Sections
            Get
                Return _sections
            End Get
        End Property
    End Class

    Public Class Sections
        Inherits PorPosicao(Of Section)
    End Class

    Public Class Section
    End Class

End Namespace
