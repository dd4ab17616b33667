' Shared helpers for the forms: text and number checks for grid cells, program version and
' school-year strings, the text escaping used to generate Word documents, client-side text box
' validators built from regular expressions, message box helpers, SQL IN lists and integer ranges,
' and database connection tests. The validators are all built by GenericValidator, which wraps a
' pattern into a JavaScript match expression. The message helpers build the same MyOwnMessageBox
' and MyYesOrNoMessageBox used elsewhere, and MostraSimNaoMessageBox leaves showing the box to its
' caller.
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports Gizmox.WebGUI.Forms
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Configuration
Imports System.Data.SqlClient

Public Class Utils

    ''' <summary>
    ''' Counts the names declared by e's enum type, so the value passed in only supplies the type;
    ''' names that share a value are each counted.
    ''' </summary>
    Friend Shared Function EnumItemCount(e As [Enum]) As Integer
        Return [Enum].GetNames(e.[GetType]()).Length
    End Function

    ''' <summary>
    ''' Writes value through the ByRef argument and returns it, so an assignment can be used inside
    ''' an expression.
    ''' </summary>
    Friend Shared Function InlineAssignHelper(Of T)(ByRef assigned As T, value As T) As T
        assigned = value
        Return value
    End Function

    ''' <summary>
    ''' Pads Minor to three digits after Major, e.g. Major 2, Minor 5, with the dot gives "2.005",
    ''' and Minor 45 gives "2.045". A minor of any other length leaves that part empty, e.g. 1234
    ''' gives "2.".
    ''' </summary>
    Public Shared Function ConstroiVersaoDoPrograma(Major As Integer, Minor As Integer, ComPonto As Boolean) As String
        Dim ret As String, MinorNew As String
        ret = Major
        MinorNew = ""
        Select Case Len(CStr(Minor))
            Case 1
                MinorNew = "00" & Minor
            Case 2
                MinorNew = "0" & Minor
            Case 3
                MinorNew = Minor
        End Select
        ret = ret & If(ComPonto, ".", "") & MinorNew
        Return ret
    End Function

    Friend Shared Function VerificaCamposDatasTexto(Valor As String) As String
        ' In VB, Nothing compares equal to "", so Nothing also returns the empty date mask text "
        ' -  -".
        If Valor = "" Then
            Return "  -  -"
        Else
            Return Valor
        End If
    End Function
    ''' <summary>
    ''' An empty or Nothing value becomes "0" only when ColocarZero is set; any other value, Nothing
    ''' included, is returned unchanged.
    ''' </summary>
    Friend Shared Function VerificaCamposTextoNormal(Valor As String, Optional ColocarZero As Boolean = False) As String
        If Valor = "" Then
            If ColocarZero Then
                Return "0"
            End If
        End If

        Return Valor

    End Function
    Friend Shared Function VerificaCamposDecimaisDataGrid(Valor As String) As Boolean
        Dim test As Double

        ' Double.TryParse uses the current culture, so whether a comma or a dot is the decimal
        ' separator depends on the thread's culture.
        Return Double.TryParse(Valor, test)

    End Function

    Friend Shared Function VerificaCamposInteirosDataGrid(Valor As String) As Boolean
        Dim test As Integer

        Return Int32.TryParse(Valor, test)

    End Function

    ''' <summary>
    ''' Este metodo faz a correcao ao texto que será utilizado para js gerar o Word, necessario quando existem palavras reservadas
    ''' </summary>
    Public Shared Function FazTexto(ByVal Txt As String) As String
        Dim s As String

        ' The text is written into single-quoted JavaScript literals, so each ' closes the
        ' literal, concatenates chr(39) and reopens it; for example, it's becomes it' + chr(39) +
        ' 's. The apostrophe is replaced first because the text inserted for the double quote
        ' itself contains apostrophes, which a later apostrophe replacement would break.
        s = Replace(Txt, "'", "' + chr(39) + '")
        s = Replace(s, """", "' + chr(34) + '")
        ' A space followed by a bare line feed collapses to a space, and each CR LF pair becomes a
        ' chr(10) + chr(13) concatenation.
        s = Replace(s, " " & Chr(10), " ")
        s = Replace(s, Chr(13) & Chr(10), "' + chr(10) + chr(13) + '")
        Return s
    End Function

#Region "VALIDACAO TEXT BOX"
    Public Shared Function PositiveDecimal() As TextBoxValidation
        Dim errorMessage = "Este campo espera um número decimal maior ou igual a zero."
        ' The pattern allows digits with an optional comma-decimal part, e.g. 12,5 passes and 12.5
        ' or -1 fail.
        Return GenericValidator("^[0-9]+(,[0-9]+)?$", errorMessage, ",0-9")
    End Function
    Public Shared Function PositiveNegativeDecimal() As TextBoxValidation
        Dim errorMessage = "Este campo espera um número decimal."
        Return GenericValidator("^-?[0-9]+(,[0-9]+)?$", errorMessage, "-,0-9")
    End Function

    Public Shared Function PositiveInteger() As TextBoxValidation
        Dim errorMessage = "Este campo espera um número inteiro maior ou igual a zero."
        Return GenericValidator("^[0-9]+$", errorMessage, "0-9")
    End Function

    Public Shared Function PositiveIntegerComVazios() As TextBoxValidation
        Dim errorMessage = "Este campo espera um número inteiro maior ou igual a zero."
        ' Anchored by GenericValidator, [0-9]* also accepts an empty field.
        Return GenericValidator("[0-9]*", errorMessage, "0-9")
    End Function

    Public Shared Function PositiveIntegerComVazios1A5() As TextBoxValidation
        Dim errorMessage = "Este campo espera um número inteiro entre 1 e 5."
        ' Accepts an empty field or a single digit from 1 to 5.
        Return GenericValidator("[1-5]?", errorMessage, "1-5")
    End Function

    Public Shared Function PositiveIntegerComVazios1A20() As TextBoxValidation
        Dim errorMessage = "Este campo espera um número inteiro entre 1 e 20."
        ' Accepts an empty field or 1 to 20, e.g. 7, 15 and 20 pass while 0, 05 and 21 fail.
        Return GenericValidator("([1-9]|1[0-9]|20)?", errorMessage, "0-9")
    End Function

    Public Shared Function NumeroBI() As TextBoxValidation
        Dim errorMessage = "Este campo espera um número com 7 ou 8 digitos."
        Return GenericValidator("[0-9]{7,8}", errorMessage, ",0-9")
    End Function

    Private Shared Function GenericValidator(regex As String,
                                             errorMessage As String,
                                             allowedChars As String) As TextBoxValidation
        ' GenericValidator wraps the pattern as /^pattern$/, so the whole value must match, e.g.
        ' NumeroBI gives String(value).match(/^[0-9]{7,8}$/).
        Dim postScript As String =
            String.Format("String(value).match(/^{0}$/)", regex)
        Return New TextBoxValidation(postScript, errorMessage, allowedChars)
    End Function

    Private Shared Function GenericValidator(regex As String,
                                             errorMessage As String) As TextBoxValidation
        ' This overload passes no allowed characters.
        Return GenericValidator(regex, errorMessage, "")
    End Function
#End Region

    ''' <summary>
    ''' Funcao que valida se data esta dentro dos limites
    ''' </summary>
    ''' <param name="Data">Data a Verificar se esta nos limites aceites</param>
    ''' <param name="LimiteInferior">Hipotetico Limite Inferior, podendo estar vazia para nao verificar</param>
    ''' <param name="LimiteSuperior">Hipotetico Limite Superior, podendo estar vazia para nao verificar</param>
    ''' <returns>True se estiver nos limites, False se nao estiver ou as datas parecem estar erradas</returns>
    Public Shared Function VerificaDataEntreLimites(ByVal Data As Date, ByVal LimiteInferior As Date, ByVal LimiteSuperior As Date, ByVal MostraMensagem As Boolean) As Boolean
        ' Both limits are inclusive, so a date equal to either one is valid. An empty limit
        ' (Nothing) is not checked: no date is before an empty lower limit.
        If Data < LimiteInferior OrElse (LimiteSuperior <> Nothing AndAlso Data > LimiteSuperior) Then
            ' The message appears only when requested; the result is False either way.
            If MostraMensagem Then
                MessageBox.Show("Data inválida.", "Validação de Campos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return False
        Else
            Return True
        End If
    End Function

    Public Shared Function DaAnoLectivoTexto(ByVal Ano As Integer) As String
        ' Mid takes the third and fourth digits of the following year, e.g. 2015 gives "2015/16".
        Return Ano & "/" & Mid(Ano + 1, 3, 2)
    End Function

    Public Shared Sub MostraMessageBox(Mensagem As String, Optional Titulo As String = "AVISO")
        Dim Msg As New MyOwnMessageBox
        Msg.TituloMensagem = Titulo
        Msg.ConteudoMensagem = Mensagem
        Msg.PopulateForm()
        Msg.ShowDialog()
    End Sub

    ''' <summary>
    ''' The box is only configured, not shown; the caller attaches its handlers and calls
    ''' ShowDialog.
    ''' </summary>
    Public Shared Function MostraSimNaoMessageBox(mensagem As String, Optional titulo As String = "AVISO", Optional mostraBotaoFechar As Boolean = False) As MyYesOrNoMessageBox
        Dim MsgBox As New MyYesOrNoMessageBox
        MsgBox.TituloMensagem = titulo
        MsgBox.MostraBotaoFechar = mostraBotaoFechar
        MsgBox.ConteudoMensagem = mensagem
        Return MsgBox
    End Function

    Friend Shared Sub OpenPopupErrosProgressBar(Erros As String, Optional TituloJanela As String = "")
        Dim fp As New JErrosProgressBar
        fp.PopulateForm(Erros, TituloJanela)
        fp.ShowDialog()
    End Sub

    Public Shared Function BuildIN(values As IEnumerable(Of Int32), Optional toInclude As String = "") As String
        ' An empty list with nothing to include gives "(-1)", so the IN clause is never empty.
        ' toInclude is added as raw SQL, e.g. values 3 and 7 with "12" give "(3, 7, 12)", and no
        ' values with "12" give "(12)".
        If values.Count = 0 AndAlso toInclude = "" Then
            Return "(-1)"
        End If
        Dim fullString As String = String.Join(", ", values)
        If toInclude <> "" Then
            fullString = fullString & If(fullString = "", "", ", ") & toInclude
        End If
        Return "(" & fullString & ")"
    End Function
    ''' <summary>
    ''' Each value is quoted with its apostrophes doubled, e.g. a and O'Neil give ('a', 'O''Neil');
    ''' an empty list gives (''). Substring(2) drops the leading ", ".
    ''' </summary>
    Public Shared Function BuildIN(values As IEnumerable(Of String)) As String
        If values.Count = 0 Then
            Return "('')"
        End If
        Dim fullString As String = ""
        For Each val As String In values
            fullString = fullString & ", '" & Replace(val, "'", "''") & "'"
        Next
        Return "(" & fullString.Substring(2) & ")"
    End Function

    ' http://forums.asp.net/t/1617177.aspx?c++++++++++++++C1++for+while+loop+by+incrementing+x+or+decrementing+it+if+x+is+greater+than+output+list+is+filled+with+integer+x++to+y+series+i+e++++++x+++++x%2b1++++++x%2b2++++++yyyyyyy+++++++++++++yup+tops+again+:-)+many+many+thanks+++custom+string+x+to+y+c++for+loop+++++x+++++x+++++x+++++x%2b1++++X%2b1++++++x%2b2++++++x%2b2+++++yyyyyyy++++yyyyyyy
    Public Shared Function ForXtoY(x As Integer, y As Integer) As List(Of Integer)
        Dim L As New List(Of Integer)
        Dim start = x
        Dim [end] = y
        ' The step is chosen from the direction, so both ends are included and at least one item
        ' is returned, e.g. 5 to 2 gives 5, 4, 3, 2, and 3 to 3 gives 3.
        Dim step_ = If(x > y, -1, 1)
        For i = start To [end] Step step_
            L.Add(i)
        Next
        Return L
    End Function

    Public Shared Function ForXtoY_String(x As Integer, y As Integer) As List(Of String)
        Dim L As New List(Of String)
        Dim start = x
        Dim [end] = y
        ' Same range as ForXtoY, with each number as text.
        Dim step_ = If(x > y, -1, 1)
        For i = start To [end] Step step_
            L.Add(i.ToString())
        Next
        Return L
    End Function

#Region "Para backoffice (TaskWizard, Stars...) (20150724)"
    ''' <summary>
    ''' Testa se a string de ligacao para o servidor/bd dado funciona
    ''' </summary>
    Public Shared Function ExisteLigacaoBD(ByVal Servidor As String, ByVal Bd As String) As Boolean
        Dim CNN_Str As String
        ' Uses Windows integrated security; server and database names are concatenated as given,
        ' and the result comes from GalmelioMais.Core.SQL.CanConnectTo.
        CNN_Str = "Data Source=" & Servidor & "; Database=" & Bd & "; Integrated Security=true;"

        Return GalmelioMais.Core.SQL.CanConnectTo(CNN_Str)
    End Function

    ''' <summary>
    ''' Testa se a string de ligacao para o servidor/bd dado funciona
    ''' </summary>
    Public Shared Function ExisteLigacaoBD_SASE() As Boolean
        Dim CNN_StrSASE As String
        Try
            ' A missing connection string name makes ConnectionStrings return Nothing, so reading
            ' ConnectionString throws; the Catch turns that, and any error while connecting, into
            ' False.
            CNN_StrSASE = ConfigurationManager.ConnectionStrings("TruncaSaseCnnStr").ConnectionString
            If CNN_StrSASE Is Nothing Then
                Return False
            Else
                If CNN_StrSASE = "" Then
                    Return False
                Else
                    Return GalmelioMais.Core.SQL.CanConnectTo(CNN_StrSASE)
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

End Class
