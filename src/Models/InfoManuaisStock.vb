' Represents one line of a manual's stock history: a date and a return date, quantities in and
' out, the stock figure, the student and candidatura ids, and a student name or description text.
' Objects come from three constructors: an empty one for filling properties later, one taking
' every value, and one copying another instance. Stock is stored as given and never computed from
' QtEntrada and QtSaida here, so the caller must keep the three consistent.
Imports System
Imports System.Web

Namespace Models
    Public Class InfoManuaisStock
        ' data
        Private _Data As DateTime

        ' data de devolucao
        Private _Devolucao As DateTime

        ' qt entrada
        Private _QtEntrada As Double

        ' qt saida
        Private _QtSaida As Double

        ' stock
        Private _Stock As Double

        ' id do aluno
        Private _idaluno As Integer

        ' id do manual
        Private _idmanual As Integer

        ' nome do aluno ou descricao da manipulacao
        Private _NomeAlunoOuDescricao As String

        ' id da candidatura
        Private _idCandidatura As Integer

        ' data
        Public Property Data() As DateTime
            Get
                Return _Data
            End Get
            Set(ByVal value As DateTime)
                _Data = value
            End Set
        End Property

        ' data de devolucao
        Public Property Devolucao() As DateTime
            Get
                Return _Devolucao
            End Get
            Set(ByVal value As DateTime)
                _Devolucao = value
            End Set
        End Property

        ' qt entrada
        Public Property QtEntrada() As Double
            Get
                Return _QtEntrada
            End Get
            Set(ByVal value As Double)
                _QtEntrada = value
            End Set
        End Property

        ' qt saida
        Public Property QtSaida() As Double
            Get
                Return _QtSaida
            End Get
            Set(ByVal value As Double)
                _QtSaida = value
            End Set
        End Property

        ' stock
        Public Property Stock() As Double
            Get
                Return _Stock
            End Get
            Set(ByVal value As Double)
                _Stock = value
            End Set
        End Property

        ' id do aluno
        Public Property idaluno() As Integer
            Get
                Return _idaluno
            End Get
            Set(ByVal value As Integer)
                _idaluno = value
            End Set
        End Property

        ' id do manual
        Public Property idmanual() As Integer
            Get
                Return _idmanual
            End Get
            Set(ByVal value As Integer)
                _idmanual = value
            End Set
        End Property

        ' nome do aluno ou descricao da manipulacao
        Public Property NomeAlunoOuDescricao() As String
            Get
                Return _NomeAlunoOuDescricao
            End Get
            Set(ByVal value As String)
                _NomeAlunoOuDescricao = value
            End Set
        End Property

        ' id da candidatura
        Public Property idCandidatura() As Integer
            Get
                Return _idCandidatura
            End Get
            Set(ByVal value As Integer)
                _idCandidatura = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves Data and Devolucao at DateTime.MinValue, the numbers at 0 and
        ''' NomeAlunoOuDescricao at Nothing until the caller sets them.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The parameter order differs from the field order. Because idcanditatura and idaluno are
        ''' both Integer, swapping them at a call site compiles and silently stores the wrong ids.
        ''' </summary>
        Public Sub New(ByVal idmanual As Integer, ByVal idcanditatura As Integer, ByVal idaluno As Integer, ByVal nome As String, ByVal data As DateTime, ByVal entrada As Double, ByVal saida As Double, ByVal stock As Double, ByVal Devolucao As DateTime)
            ' Me. is needed where a parameter shares a property name case-insensitively (data,
            ' stock, Devolucao, idmanual, idaluno). Without it, the parameter would be assigned to
            ' itself.
            Me.Data = data
            Me.QtEntrada = entrada
            Me.QtSaida = saida
            Me.Stock = stock
            Me.Devolucao = Devolucao
            Me.idmanual = idmanual
            Me.idCandidatura = idcanditatura
            Me.idaluno = idaluno
            Me.NomeAlunoOuDescricao = nome
        End Sub

        ''' <summary>
        ''' Copies every property from s one by one. All fields are value types or strings, so the
        ''' new instance shares no mutable state with s. Passing Nothing throws on the first read.
        ''' </summary>
        Public Sub New(ByVal s As ManuaisEscolares.Models.InfoManuaisStock)
            Data = s.Data
            QtEntrada = s.QtEntrada
            QtSaida = s.QtSaida
            Stock = s.Stock
            Devolucao = s.Devolucao
            idmanual = s.idmanual
            idCandidatura = s.idCandidatura
            idaluno = s.idaluno
            NomeAlunoOuDescricao = s.NomeAlunoOuDescricao
        End Sub

    End Class
End Namespace
