Imports System.Collections.Generic
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace ManageExcel

    ''' <summary>
    ''' Uma folha de Excel (.xls, NPOI HSSF) montada linha a linha.
    ''' </summary>
    Public Class PretyXLS

        ''' <summary>
        ''' Uma célula: o valor (os números ficam números), as colunas que ocupa, a cor do texto
        ''' (índice da paleta; 64 é a automática) e o alinhamento.
        ''' </summary>
        Public Class Cell
            Friend ReadOnly Valor As Object
            Friend ReadOnly Colunas As Integer
            Friend ReadOnly Cor As Short
            Friend ReadOnly Alinhamento As HorizontalAlignment

            Public Sub New(valor As Object, colunas As Integer, cor As Short, alinhamento As HorizontalAlignment)
                Me.Valor = valor
                Me.Colunas = Math.Max(1, colunas)
                Me.Cor = cor
                Me.Alinhamento = alinhamento
            End Sub
        End Class

        Private Livro As HSSFWorkbook
        Private Folha As ISheet
        Private ProximaLinha As Integer
        ' O HSSF tem um limite de estilos por livro: um estilo por combinação, não por célula.
        Private ReadOnly Estilos As New Dictionary(Of String, ICellStyle)

        ''' <summary>
        ''' Cria o livro com uma só folha, com o nome dado.
        ''' </summary>
        Public Sub CreatSingleShet(nome As String)
            Livro = New HSSFWorkbook()
            Folha = Livro.CreateSheet(nome)
            ProximaLinha = 0
            Estilos.Clear()
        End Sub

        ''' <summary>
        ''' Acrescenta uma linha com as células dadas, em letra do tamanho dado (pontos), a partir da coluna dada.
        ''' </summary>
        Public Sub AddRow(celulas As Cell(), tamanhoLetra As Short, colunaInicial As Integer)
            Dim linha As IRow = Folha.CreateRow(ProximaLinha)
            Dim col As Integer = colunaInicial
            For Each c As Cell In celulas
                Dim celula As ICell = linha.CreateCell(col)
                EscreveValor(celula, c.Valor)
                celula.CellStyle = Estilo(tamanhoLetra, c.Cor, c.Alinhamento)
                If c.Colunas > 1 Then
                    Folha.AddMergedRegion(New CellRangeAddress(ProximaLinha, ProximaLinha, col, col + c.Colunas - 1))
                End If
                col += c.Colunas
            Next
            ProximaLinha += 1
        End Sub

        ''' <summary>
        ''' A largura da coluna, em 1/256 de carácter.
        ''' </summary>
        Public Sub SetColumnSize(coluna As Integer, largura As Integer)
            Folha.SetColumnWidth(coluna, largura)
        End Sub

        ''' <summary>
        ''' Os bytes do ficheiro .xls.
        ''' </summary>
        Public Function AsByteArray() As Byte()
            Using ms As New MemoryStream()
                Livro.Write(ms)
                Return ms.ToArray()
            End Using
        End Function

        Private Shared Sub EscreveValor(celula As ICell, valor As Object)
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then Exit Sub
            Select Case Type.GetTypeCode(valor.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    celula.SetCellValue(Convert.ToDouble(valor))
                Case Else
                    celula.SetCellValue(valor.ToString())
            End Select
        End Sub

        Private Function Estilo(tamanhoLetra As Short, cor As Short, alinhamento As HorizontalAlignment) As ICellStyle
            Dim chave As String = tamanhoLetra & "|" & cor & "|" & CInt(alinhamento)
            Dim rval As ICellStyle = Nothing
            If Estilos.TryGetValue(chave, rval) Then Return rval
            Dim letra As IFont = Livro.CreateFont()
            letra.FontHeightInPoints = tamanhoLetra
            letra.Color = cor
            rval = Livro.CreateCellStyle()
            rval.SetFont(letra)
            rval.Alignment = alinhamento
            Estilos.Add(chave, rval)
            Return rval
        End Function

    End Class

End Namespace
