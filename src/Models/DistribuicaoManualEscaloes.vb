' Records which escalao groups a manual is distributed to: a link id, the Manual object and its
' id, and four independent flags for A, B, POPH A and POPH B. Every value comes in through the one
' constructor, and the properties remain writable afterwards.
Imports ManuaisEscolares.Models

Namespace Models
    Public Class DistribuicaoManualEscaloes
        ' id da ligacao
        Private _ID_LigacaoManualEscaloes As Integer

        ' manual
        Private _Manual As Manual

        ' id do manual
        Private _IdManual As Integer

        ' escalao A?
        Private _EscalaoA As Boolean

        ' escalao B?
        Private _EscalaoB As Boolean

        ' escalao POPH A?
        Private _EscalaoPOPHA As Boolean

        ' escalao POPH B?
        Private _EscalaoPOPHB As Boolean

        ' id da ligacao
        Public Property ID_LigacaoManualEscaloes() As Integer
            Get
                Return _ID_LigacaoManualEscaloes
            End Get
            Set(ByVal value As Integer)
                _ID_LigacaoManualEscaloes = value
            End Set
        End Property

        ' manual
        Public Property Manual() As Manual
            Get
                Return _Manual
            End Get
            Set(ByVal value As Manual)
                _Manual = value
            End Set
        End Property

        ' id do manual
        Public Property IdManual() As Integer
            Get
                Return _IdManual
            End Get
            Set(ByVal value As Integer)
                _IdManual = value
            End Set
        End Property

        ' escalao A?
        Public Property EscalaoA() As Boolean
            Get
                Return _EscalaoA
            End Get
            Set(ByVal value As Boolean)
                _EscalaoA = value
            End Set
        End Property

        ' escalao B?
        Public Property EscalaoB() As Boolean
            Get
                Return _EscalaoB
            End Get
            Set(ByVal value As Boolean)
                _EscalaoB = value
            End Set
        End Property

        ' escalao POPH A?
        Public Property EscalaoPOPHA() As Boolean
            Get
                Return _EscalaoPOPHA
            End Get
            Set(ByVal value As Boolean)
                _EscalaoPOPHA = value
            End Set
        End Property
        ' escalao POPH B?
        Public Property EscalaoPOPHB() As Boolean
            Get
                Return _EscalaoPOPHB
            End Get
            Set(ByVal value As Boolean)
                _EscalaoPOPHB = value
            End Set
        End Property


        ''' <summary>
        ''' All seven arguments are required. The four flags are independent, so any mix can be
        ''' stored, including all False, and no flag implies another.
        ''' </summary>
        Public Sub New(ByVal idligacaomanualescaloes As Integer, ByVal manual As Manual, ByVal idmanual As Integer, ByVal escalaoA As Boolean, ByVal escalaoB As Boolean, ByVal escalaopopha As Boolean, ByVal escalaopophb As Boolean)
            ID_LigacaoManualEscaloes = idligacaomanualescaloes
            ' Me. is required here and below because VB names are case-insensitive. Without it,
            ' manual = manual would assign the parameter to itself and leave the property unset.
            ' The first line needs no Me. because its parameter name differs.
            Me.Manual = manual
            Me.IdManual = idmanual
            Me.EscalaoA = escalaoA
            Me.EscalaoB = escalaoB
            Me.EscalaoPOPHA = escalaopopha
            Me.EscalaoPOPHB = escalaopophb
        End Sub

    End Class

End Namespace
