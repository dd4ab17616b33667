' Describes one state with an id, a description text and an active flag, all set at construction
' and writable afterwards through plain properties.
Imports System
Imports System.Web
Namespace Models
    Public Class EstadoManuais
        ' id
        Private _IdEstado As Integer
        'descricao
        Private _Descricao As String
        ' activo?
        Private _Activo As Boolean

        ' id
        Public Property IdEstado() As Integer
            Get
                Return _IdEstado
            End Get
            Set(ByVal value As Integer)
                _IdEstado = value
            End Set
        End Property
        'descricao
        Public Property Descricao() As String
            Get
                Return _Descricao
            End Get
            Set(ByVal value As String)
                _Descricao = value
            End Set
        End Property
        ' activo?
        Public Property Activo() As Boolean
            Get
                Return _Activo
            End Get
            Set(ByVal value As Boolean)
                _Activo = value
            End Set
        End Property

        ''' <summary>
        ''' The constructor writes the private fields directly instead of going through the
        ''' properties. This gives the same result, since the setters only store the value.
        ''' </summary>
        Public Sub New(ByVal idestado As Integer, ByVal descricao As String, ByVal activo As Boolean)
            _IdEstado = idestado
            _Descricao = descricao
            _Activo = activo
        End Sub

    End Class
End Namespace
