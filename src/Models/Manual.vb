' Holds one school manual as a mutable data object. It carries catalogue data (title, publisher,
' ISBN, authors, code, subject), two prices, school and school-year keys, and stock and
' availability values. Beyond the plain properties, it packs and unpacks a combined year code.
' AtualizaAnoTipoEnsinoPeloCodigoAno splits a code such as 99015 into Fk_AnoEscolar plus the
' Profissional or Recorrente flag, and DevCodigoIdAno rebuilds the code from those parts, so the
' two invert each other for the six codes they know. DefineNomeAno appends suffixes to DescAno and
' appends again on every call.
Namespace Models
Public Class Manual

    Private _IDManual As Integer
    Private _Titulo As String
    Private _Editora As String
    Private _ISBN As String
    Private _Autores As String
    Private _Codigo As String
    Private _Preco As Double
    Private _Disciplina As String
    ''' <summary>
    ''' Fk_AnoEscolarRef and Fk_AnoEscolar are separate values. The full constructor fills them from
    ''' separate arguments, and only Fk_AnoEscolar is read or written by the year-code methods.
    ''' </summary>
    Private _Fk_AnoEscolarRef As Integer
    Private _IDEscola As Integer
    Private _DescAno As String

    Private _UnidadesIniciais As Double
    Private _Disponivel As Boolean

    ''' <summary>
    ''' Neither constructor assigns PrecoStr, DescAno, Stock or TemCamposInvalidos. They keep their
    ''' defaults (Nothing, 0, False) until a caller sets them through their properties.
    ''' </summary>
    Private _PrecoStr As String
    Private _Recorrente As Boolean
    Private _Profissional As Boolean
    Private _AnoLetivo As Integer

    Private _ID_ManualEscolarAnoLetivo As Integer

    ''' <summary>
    ''' Kept apart from Preco: the full constructor fills PrecoReferencia from its PrecoRef argument
    ''' and Preco from its Preco argument.
    ''' </summary>
    Private _PrecoReferencia As Double
    Private _Fk_AnoEscolar As Integer
    Private _Stock As Integer
    Private _TemCamposInvalidos As Boolean

    Private _Ativo As Boolean

    Public Property IDManual() As Integer
        Get
            Return Me._IDManual
        End Get
        Set(ByVal value As Integer)
            Me._IDManual = value
        End Set
    End Property

    Public Property Titulo() As String
        Get
            Return Me._Titulo
        End Get
        Set(ByVal value As String)
            Me._Titulo = value
        End Set
    End Property

    Public Property Editora() As String
        Get
            Return Me._Editora
        End Get
        Set(ByVal value As String)
            Me._Editora = value
        End Set
    End Property

    Public Property ISBN() As String
        Get
            Return Me._ISBN
        End Get
        Set(ByVal value As String)
            Me._ISBN = value
        End Set
    End Property

    Public Property Autores() As String
        Get
            Return Me._Autores
        End Get
        Set(ByVal value As String)
            Me._Autores = value
        End Set
    End Property

    Public Property Codigo() As String
        Get
            Return Me._Codigo
        End Get
        Set(ByVal value As String)
            Me._Codigo = value
        End Set
    End Property

    Public Property Preco() As Double
        Get
            Return Me._Preco
        End Get
        Set(ByVal value As Double)
            Me._Preco = value
        End Set
    End Property

    Public Property Disciplina() As String
        Get
            Return Me._Disciplina
        End Get
        Set(ByVal value As String)
            Me._Disciplina = value
        End Set
    End Property

    Public Property Fk_AnoEscolarRef() As Integer
        Get
            Return Me._Fk_AnoEscolarRef
        End Get
        Set(ByVal value As Integer)
            Me._Fk_AnoEscolarRef = value
        End Set
    End Property

    Public Property IDEscola() As Integer
        Get
            Return Me._IDEscola
        End Get
        Set(ByVal value As Integer)
            Me._IDEscola = value
        End Set
    End Property

    Public Property DescAno As String
        Get
            Return Me._DescAno
        End Get
        Set(ByVal value As String)
            Me._DescAno = value
        End Set
    End Property

    Public Property UnidadesIniciais As Double
        Get
            Return Me._UnidadesIniciais
        End Get
        Set(ByVal value As Double)
            Me._UnidadesIniciais = value
        End Set
    End Property

    Public Property Disponivel As Boolean
        Get
            Return Me._Disponivel
        End Get
        Set(ByVal value As Boolean)
            Me._Disponivel = value
        End Set
    End Property


    Public Property PrecoStr() As String
        Get
            Return Me._PrecoStr
        End Get
        Set(ByVal value As String)
            Me._PrecoStr = value
        End Set
    End Property

    Public Property Recorrente() As Boolean
        Get
            Return Me._Recorrente
        End Get
        Set(ByVal value As Boolean)
            Me._Recorrente = value
        End Set
    End Property

    Public Property Profissional() As Boolean
        Get
            Return Me._Profissional
        End Get
        Set(ByVal value As Boolean)
            Me._Profissional = value
        End Set
    End Property

    Public Property AnoLetivo As Integer
        Get
            Return Me._AnoLetivo
        End Get
        Set(ByVal value As Integer)
            Me._AnoLetivo = value
        End Set
    End Property

    Public Property ID_ManualEscolarAnoLetivo As Integer
        Get
            Return Me._ID_ManualEscolarAnoLetivo
        End Get
        Set(ByVal value As Integer)
            Me._ID_ManualEscolarAnoLetivo = value
        End Set
    End Property

    Public Property PrecoReferencia As Double
        Get
            Return Me._PrecoReferencia
        End Get
        Set(ByVal value As Double)
            Me._PrecoReferencia = value
        End Set
    End Property

    Public Property Fk_AnoEscolar As Integer
        Get
            Return Me._Fk_AnoEscolar
        End Get
        Set(ByVal value As Integer)
            Me._Fk_AnoEscolar = value
        End Set
    End Property

    Public Property Stock As Integer
        Get
            Return Me._Stock
        End Get
        Set(ByVal value As Integer)
            Me._Stock = value
        End Set
    End Property

    Public Property TemCamposInvalidos As Boolean
        Get
            Return Me._TemCamposInvalidos
        End Get
        Set(ByVal value As Boolean)
            Me._TemCamposInvalidos = value
        End Set
    End Property

    Public Property Ativo As Boolean
        Get
            Return Me._Ativo
        End Get
        Set(ByVal value As Boolean)
            Me._Ativo = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its default so callers can fill the properties one by one.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Arguments are positional, and many neighbouring ones share a type (Integer, Double,
    ''' Boolean), so swapped arguments compile without complaint. The name mapping is PrecoRef to
    ''' PrecoReferencia, Preco to Preco, FK_anoEscolar to Fk_AnoEscolar and Fk_AnoEscolarRef to
    ''' Fk_AnoEscolarRef.
    ''' </summary>
    Public Sub New(ByVal idmanual As Integer, ByVal titulo As String, ByVal editora As String, ByVal isbn As String, ByVal autores As String, ByVal codigo As String, ByVal PrecoRef As Double, ByVal disciplina As String, ByVal Fk_AnoEscolarRef As Integer, ByVal idescola As Integer, ByVal anoLetivo As Integer, ByVal UnidadesIniciais As Double, ByVal Disponivel As Boolean, ByVal ID_ManualEscolarAnoLetivo As Integer, ByVal Profissional As Boolean, ByVal Recorrente As Boolean, ByVal FK_anoEscolar As Integer, ByVal Preco As Double, ByVal Ativo As Boolean)
        Me.IDManual = idmanual
        Me.Titulo = titulo
        Me.Editora = editora
        Me.ISBN = isbn
        Me.Autores = autores
        Me.Codigo = codigo
        Me.Preco = Preco
        Me.Disciplina = disciplina
        Me.Fk_AnoEscolar = FK_anoEscolar
        Me.IDEscola = idescola
        Me.UnidadesIniciais = UnidadesIniciais
        Me.Disponivel = Disponivel
        Me.Recorrente = False
        Me.Profissional = False
        Me.AnoLetivo = anoLetivo
        Me.Recorrente = Recorrente
        Me.Profissional = Profissional
        Me.ID_ManualEscolarAnoLetivo = ID_ManualEscolarAnoLetivo
        Me.Fk_AnoEscolarRef = Fk_AnoEscolarRef
        Me.PrecoReferencia = PrecoRef
        Me.Ativo = Ativo
    End Sub


    ''' <summary>
    ''' Decodes a combined year code. It first clears both flags and stores Id unchanged, then
    ''' replaces the key for six known codes. Example: 99915 gives Fk_AnoEscolar 15 with Recorrente
    ''' True, and 99014 gives 14 with Profissional True. Any other Id, such as 10, stays as the key
    ''' with both flags False.
    ''' </summary>
    Public Sub AtualizaAnoTipoEnsinoPeloCodigoAno(ByVal Id As Integer)
        Me.Profissional = False
        Me.Recorrente = False
        Me.Fk_AnoEscolar = Id

        ' The 990xx codes set Profissional and the 999xx codes set Recorrente, and in each case
        ' the last two digits become the year key.
        Select Case Id

            Case 99014
                Me.Fk_AnoEscolar = 14
                Me.Profissional = True


            Case 99015
                Me.Fk_AnoEscolar = 15
                Me.Profissional = True

            Case 99016
                Me.Fk_AnoEscolar = 16
                Me.Profissional = True

            Case 99914
                Me.Fk_AnoEscolar = 14
                Me.Recorrente = True

            Case 99915
                Me.Fk_AnoEscolar = 15
                Me.Recorrente = True

            Case 99916
                Me.Fk_AnoEscolar = 16
                Me.Recorrente = True

        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the combined code from Fk_AnoEscolar and the two flags, the reverse of
    ''' AtualizaAnoTipoEnsinoPeloCodigoAno. With neither flag set it returns the plain key.
    ''' </summary>
    Public Function DevCodigoIdAno() As Integer

        Dim _id As Integer = Me.Fk_AnoEscolar
        If Me.Profissional = False And Me.Recorrente = False Then

            Return _id
        Else

            ' Profissional is tested before Recorrente, so with both flags set and key 15 the
            ' result is 99015.
            If Me.Fk_AnoEscolar = 14 And Me.Profissional = True Then
                Return 99014
            End If

            If Me.Fk_AnoEscolar = 15 And Me.Profissional = True Then
                Return 99015
            End If

            If Me.Fk_AnoEscolar = 16 And Me.Profissional = True Then

                Return 99016


            End If

            If Me.Fk_AnoEscolar = 14 And Me.Recorrente = True Then

                Return 99914


            End If
            If Me.Fk_AnoEscolar = 15 And Me.Recorrente = True Then

                Return 99915


            End If
            If Me.Fk_AnoEscolar = 16 And Me.Recorrente = True Then

                Return 99916


            End If

            ' A flag set on a key other than 14, 15 or 16 has no combined code, so the plain key
            ' comes back; for example, key 10 with Profissional returns 10.
            Return _id

        End If

    End Function

    ''' <summary>
    ''' Uses the Prof and Rec arguments, not the object's own Profissional and Recorrente. Example:
    ''' DescAno "10" with both True becomes "10-PROF-REC", and a second call makes it
    ''' "10-PROF-REC-PROF-REC".
    ''' </summary>
    Public Sub DefineNomeAno(ByVal Prof As Boolean, ByVal Rec As Boolean)


        ' An empty or unset DescAno is left unchanged, so a label never becomes a bare suffix.
        If Me.DescAno <> "" Then

            If Prof = True Then
                Me.DescAno = Me.DescAno & "-PROF"

            End If
            If Rec = True Then

                Me.DescAno = Me.DescAno & "-REC"

            End If

        End If

    End Sub

End Class
End Namespace
