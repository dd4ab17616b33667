' Holds one student's identification data as plain read/write properties, with no constructor,
' checks or derived values. A new instance starts with 0 in every Integer and Nothing in every
' String, so callers must set each property they later read. Nothing here ties the fields to one
' another.
Namespace Models
    Public Class DadosAluno
        Private _Pk_Aluno As Integer
        Private _Nome As String
        Private _Fk_Candidatura As Integer
        ''' <summary>
        ''' The class does not link Id_TipoDocIdent to which of Bi, Cedula, Passaporte or
        ''' OutroDocIdent holds a value. Any combination can be stored, so the code that fills the
        ''' object decides which string matches the id.
        ''' </summary>
        Private _Id_TipoDocIdent As Integer
        Private _Bi As String
        Private _Cedula As String
        Private _Passaporte As String
        Private _OutroDocIdent As String
        ''' <summary>
        ''' NumeroProcesso and NumeroProcessoInt are independent fields. Setting one never updates
        ''' the other, so a caller that writes only the string and then reads the Integer gets 0.
        ''' </summary>
        Private _NumeroProcesso As String
        Private _NumeroProcessoInt As Integer

        ''' <summary>
        ''' Each property reads and writes its private field directly, so Nothing and any Integer
        ''' value are accepted as they are.
        ''' </summary>
        Public Property Pk_Aluno() As Integer
            Get
                Return _Pk_Aluno
            End Get
            Set(ByVal value As Integer)
                _Pk_Aluno = value
            End Set
        End Property
        Public Property Nome() As String
            Get
                Return _Nome
            End Get
            Set(ByVal value As String)
                _Nome = value
            End Set
        End Property
        Public Property Fk_Candidatura() As Integer
            Get
                Return _Fk_Candidatura
            End Get
            Set(ByVal value As Integer)
                _Fk_Candidatura = value
            End Set
        End Property
        Public Property Id_TipoDocIdent() As Integer
            Get
                Return _Id_TipoDocIdent
            End Get
            Set(ByVal value As Integer)
                _Id_TipoDocIdent = value
            End Set
        End Property
        Public Property Bi() As String
            Get
                Return _Bi
            End Get
            Set(ByVal value As String)
                _Bi = value
            End Set
        End Property
        Public Property Cedula() As String
            Get
                Return _Cedula
            End Get
            Set(ByVal value As String)
                _Cedula = value
            End Set
        End Property
        Public Property Passaporte() As String
            Get
                Return _Passaporte
            End Get
            Set(ByVal value As String)
                _Passaporte = value
            End Set
        End Property
        Public Property OutroDocIdent() As String
            Get
                Return _OutroDocIdent
            End Get
            Set(ByVal value As String)
                _OutroDocIdent = value
            End Set
        End Property
        Public Property NumeroProcesso() As String
            Get
                Return _NumeroProcesso
            End Get
            Set(ByVal value As String)
                _NumeroProcesso = value
            End Set
        End Property
        Public Property NumeroProcessoInt() As Integer
            Get
                Return _NumeroProcessoInt
            End Get
            Set(ByVal value As Integer)
                _NumeroProcessoInt = value
            End Set
        End Property


    End Class
End Namespace
