' Stand-in for the Crystal Reports engine: writes the report's title and rows as a plain PDF.
' A small PDF writer: A4 pages of text lines in the standard Helvetica fonts (WinAnsiEncoding, so
' Portuguese accents show), long lines wrapped, a title on each page and "Página i de n" at the foot.

Imports System.IO
Imports System.Text

Namespace CrystalDecisions.CrystalReports.Engine

    Friend NotInheritable Class PdfTextDocument

        Private Const LarguraPagina As Integer = 595
        Private Const AlturaPagina As Integer = 842
        Private Const Margem As Integer = 56
        Private Const TamanhoTitulo As Double = 14
        Private Const EntrelinhaTitulo As Double = 17
        Private Const TamanhoTexto As Double = 10
        Private Const EntrelinhaTexto As Double = 13
        Private Const TopoTitulo As Double = AlturaPagina - 60
        Private Const FundoTexto As Double = 60
        Private Const LinhaRodape As Double = 34

        Private ReadOnly _titulo As List(Of String)
        Private ReadOnly _linhas As New List(Of String)

        Public Sub New(titulo As String)
            _titulo = Quebrar(If(titulo, ""), TamanhoTitulo, True)
        End Sub

        ''' <summary>Adds a block of text (may hold line breaks), after a blank line if it is not the first.</summary>
        Public Sub AddBlock(texto As String)
            If _linhas.Count > 0 Then _linhas.Add("")
            Dim normal As String = If(texto, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbTab, "    ").TrimEnd(ControlChars.Lf)
            For Each paragrafo As String In normal.Split(ControlChars.Lf)
                _linhas.AddRange(Quebrar(paragrafo, TamanhoTexto, False))
            Next
        End Sub

        Public Function ToBytes() As Byte()
            Dim paginas As List(Of String) = ConteudosDasPaginas()
            Dim objetos As New List(Of Byte())
            Dim kids As New StringBuilder()
            Dim primeiraPagina As Integer = 6
            For i As Integer = 0 To paginas.Count - 1
                kids.Append(primeiraPagina + 2 * i).Append(" 0 R ")
            Next
            objetos.Add(Ascii("<< /Type /Catalog /Pages 2 0 R >>"))
            objetos.Add(Ascii("<< /Type /Pages /Kids [ " & kids.ToString() & "] /Count " & paginas.Count & " >>"))
            objetos.Add(Ascii("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"))
            objetos.Add(Ascii("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>"))
            objetos.Add(Ascii("<< /Title " & TextoUnicode(String.Join(" ", _titulo)) & " /Producer (ManuaisEscolares report stand-in) >>"))
            For i As Integer = 0 To paginas.Count - 1
                Dim conteudo As Byte() = Latin(paginas(i))
                objetos.Add(Ascii("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & LarguraPagina & " " & AlturaPagina & "]" &
                                  " /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents " & (primeiraPagina + 2 * i + 1) & " 0 R >>"))
                Using s As New MemoryStream()
                    Dim cab As Byte() = Ascii("<< /Length " & conteudo.Length & " >>" & vbLf & "stream" & vbLf)
                    s.Write(cab, 0, cab.Length)
                    s.Write(conteudo, 0, conteudo.Length)
                    Dim fim As Byte() = Ascii(vbLf & "endstream")
                    s.Write(fim, 0, fim.Length)
                    objetos.Add(s.ToArray())
                End Using
            Next

            Using pdf As New MemoryStream()
                Escrever(pdf, Ascii("%PDF-1.4" & vbLf))
                Escrever(pdf, New Byte() {AscW("%"c), &HE2, &HE3, &HCF, &HD3, 10})
                Dim posicoes As New List(Of Long)
                For i As Integer = 0 To objetos.Count - 1
                    posicoes.Add(pdf.Position)
                    Escrever(pdf, Ascii((i + 1) & " 0 obj" & vbLf))
                    Escrever(pdf, objetos(i))
                    Escrever(pdf, Ascii(vbLf & "endobj" & vbLf))
                Next
                Dim inicioXref As Long = pdf.Position
                Dim xref As New StringBuilder()
                xref.Append("xref" & vbLf & "0 " & (objetos.Count + 1) & vbLf)
                xref.Append("0000000000 65535 f " & vbLf)
                For Each p As Long In posicoes
                    xref.Append(p.ToString("D10")).Append(" 00000 n " & vbLf)
                Next
                xref.Append("trailer" & vbLf & "<< /Size " & (objetos.Count + 1) & " /Root 1 0 R /Info 5 0 R >>" & vbLf)
                xref.Append("startxref" & vbLf & inicioXref & vbLf & "%%EOF" & vbLf)
                Escrever(pdf, Ascii(xref.ToString()))
                Return pdf.ToArray()
            End Using
        End Function

        ''' <summary>The content stream of each page, as text whose characters are all below 256 (WinAnsi bytes).</summary>
        Private Function ConteudosDasPaginas() As List(Of String)
            Dim inicioTexto As Double = TopoTitulo - EntrelinhaTitulo * (_titulo.Count - 1) - 26
            Dim porPagina As Integer = Math.Max(1, CInt(Math.Floor((inicioTexto - FundoTexto) / EntrelinhaTexto)) + 1)
            Dim total As Integer = Math.Max(1, CInt(Math.Ceiling(_linhas.Count / porPagina)))
            Dim paginas As New List(Of String)
            For p As Integer = 0 To total - 1
                Dim c As New StringBuilder()
                Dim y As Double = TopoTitulo
                For Each t As String In _titulo
                    Linha(c, "F2", TamanhoTitulo, Margem, y, t)
                    y -= EntrelinhaTitulo
                Next
                Dim yRegua As Double = y + EntrelinhaTitulo - 8
                c.Append("0.5 w ").Append(Num(Margem)).Append(" "c).Append(Num(yRegua)).Append(" m ")
                c.Append(Num(LarguraPagina - Margem)).Append(" "c).Append(Num(yRegua)).Append(" l S" & vbLf)
                y = inicioTexto
                For i As Integer = p * porPagina To Math.Min(_linhas.Count, (p + 1) * porPagina) - 1
                    If _linhas(i) <> "" Then Linha(c, "F1", TamanhoTexto, Margem, y, _linhas(i))
                    y -= EntrelinhaTexto
                Next
                Dim rodape As String = "Página " & (p + 1) & " de " & total
                Linha(c, "F1", 8, LarguraPagina - Margem - Largura(rodape, 8, False), LinhaRodape, rodape)
                paginas.Add(c.ToString())
            Next
            Return paginas
        End Function

        Private Shared Sub Linha(c As StringBuilder, fonte As String, tamanho As Double, x As Double, y As Double, texto As String)
            c.Append("BT /").Append(fonte).Append(" "c).Append(Num(tamanho)).Append(" Tf ")
            c.Append(Num(x)).Append(" "c).Append(Num(y)).Append(" Td (").Append(Escapar(texto)).Append(") Tj ET" & vbLf)
        End Sub

        ''' <summary>Characters as WinAnsi codes (kept as chars below 256), with ( ) \ escaped.</summary>
        Private Shared Function Escapar(texto As String) As String
            Dim sb As New StringBuilder()
            For Each ch As Char In texto
                Dim b As Integer = WinAnsi(ch)
                If b < 0 Then Continue For
                If b = AscW("("c) OrElse b = AscW(")"c) OrElse b = AscW("\"c) Then sb.Append("\"c)
                sb.Append(ChrW(b))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>The WinAnsiEncoding code of a character, "?" for one it lacks, -1 for a control character.</summary>
        Private Shared Function WinAnsi(ch As Char) As Integer
            Dim u As Integer = AscW(ch)
            If u < 32 OrElse u = 127 Then Return -1
            If u < 127 OrElse (u >= 160 AndAlso u <= 255) Then Return u
            Select Case u
                Case &H20AC : Return &H80 ' euro
                Case &H201A : Return &H82
                Case &H192 : Return &H83
                Case &H201E : Return &H84
                Case &H2026 : Return &H85 ' ellipsis
                Case &H2020 : Return &H86
                Case &H2021 : Return &H87
                Case &H2C6 : Return &H88
                Case &H2030 : Return &H89
                Case &H160 : Return &H8A
                Case &H2039 : Return &H8B
                Case &H152 : Return &H8C
                Case &H17D : Return &H8E
                Case &H2018 : Return &H91 ' quotes
                Case &H2019 : Return &H92
                Case &H201C : Return &H93
                Case &H201D : Return &H94
                Case &H2022 : Return &H95 ' bullet
                Case &H2013 : Return &H96 ' dashes
                Case &H2014 : Return &H97
                Case &H2DC : Return &H98
                Case &H2122 : Return &H99
                Case &H161 : Return &H9A
                Case &H203A : Return &H9B
                Case &H153 : Return &H9C
                Case &H17E : Return &H9E
                Case &H178 : Return &H9F
            End Select
            Return AscW("?"c)
        End Function

        ''' <summary>Wraps a paragraph at spaces to the text width; a word longer than the width is cut.</summary>
        Private Shared Function Quebrar(paragrafo As String, tamanho As Double, negrito As Boolean) As List(Of String)
            Dim maximo As Double = LarguraPagina - 2 * Margem
            Dim linhas As New List(Of String)
            Dim texto As String = paragrafo.Normalize(NormalizationForm.FormC).TrimEnd()
            If texto = "" Then
                linhas.Add("")
                Return linhas
            End If
            Dim atual As String = ""
            For Each palavra As String In texto.Split(" "c)
                Dim candidata As String = If(atual = "", palavra, atual & " " & palavra)
                If Largura(candidata, tamanho, negrito) <= maximo Then
                    atual = candidata
                    Continue For
                End If
                If atual <> "" Then linhas.Add(atual)
                atual = palavra
                While Largura(atual, tamanho, negrito) > maximo AndAlso atual.Length > 1
                    Dim n As Integer = atual.Length - 1
                    While n > 1 AndAlso Largura(atual.Substring(0, n), tamanho, negrito) > maximo
                        n -= 1
                    End While
                    linhas.Add(atual.Substring(0, n))
                    atual = atual.Substring(n)
                End While
            Next
            linhas.Add(atual)
            Return linhas
        End Function

        ''' <summary>
        ''' Width in points, estimated from Helvetica's widths by class of character (a little over
        ''' the real widths, so wrapped lines stay inside the margins).
        ''' </summary>
        Private Shared Function Largura(texto As String, tamanho As Double, negrito As Boolean) As Double
            Dim milesimos As Double = 0
            For Each ch As Char In texto
                Dim baseCh As Char = ch
                Dim decomposto As String = ch.ToString().Normalize(NormalizationForm.FormD)
                If decomposto.Length > 0 Then baseCh = decomposto(0)
                Select Case baseCh
                    Case " "c, "i"c, "j"c, "l"c, "f"c, "t"c, "I"c, "!"c, ","c, "."c, ":"c, ";"c, "'"c, "|"c
                        milesimos += 280
                    Case "r"c, "("c, ")"c, "["c, "]"c, "-"c, "{"c, "}"c, "`"c
                        milesimos += 340
                    Case "m"c, "M"c : milesimos += 840
                    Case "w"c : milesimos += 730
                    Case "W"c : milesimos += 950
                    Case "G"c, "O"c, "Q"c : milesimos += 780
                    Case "@"c : milesimos += 1020
                    Case "%"c : milesimos += 890
                    Case Else
                        If Char.IsUpper(baseCh) Then
                            milesimos += 730
                        ElseIf AscW(baseCh) > 255 Then
                            milesimos += 1000
                        Else
                            milesimos += 560
                        End If
                End Select
            Next
            If negrito Then milesimos *= 1.1
            Return milesimos * tamanho / 1000
        End Function

        Private Shared Function Num(v As Double) As String
            Return v.ToString("0.##", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A PDF text string in UTF-16BE with its byte-order mark, written in hex.</summary>
        Private Shared Function TextoUnicode(texto As String) As String
            Dim sb As New StringBuilder("<FEFF")
            For Each b As Byte In Encoding.BigEndianUnicode.GetBytes(texto)
                sb.Append(b.ToString("X2"))
            Next
            Return sb.Append(">"c).ToString()
        End Function

        Private Shared Function Ascii(texto As String) As Byte()
            Return Encoding.ASCII.GetBytes(texto)
        End Function

        ''' <summary>Text whose characters are all below 256, one byte each.</summary>
        Private Shared Function Latin(texto As String) As Byte()
            Dim bytes(texto.Length - 1) As Byte
            For i As Integer = 0 To texto.Length - 1
                bytes(i) = CByte(AscW(texto(i)) And &HFF)
            Next
            Return bytes
        End Function

        Private Shared Sub Escrever(s As Stream, bytes As Byte())
            s.Write(bytes, 0, bytes.Length)
        End Sub

    End Class

End Namespace
