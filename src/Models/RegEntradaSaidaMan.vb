' Records one stock movement of a manual for a school year: its date, the quantity, whether it is
' an entry or an exit, and the ManualEscolarAnoLetivo key it belongs to. The constructors that
' take a movement type turn the unaccented "Saida" into "Saída", so exits created through them
' share one spelling. Assigning TipoMov directly skips that step.
Namespace Models
Public Class RegEntradaSaidaMan


    Private _PK_RegistoManual As Integer
    Private _Data As Date
    Private _Quant As Double
    Private _TipoMov As String
    Private _FK_ManualEscolarAnoLetivo As Integer


    Public Property PK_RegistoManual As Integer
        Get
            Return Me._PK_RegistoManual
        End Get

        Set(value As Integer)
            Me._PK_RegistoManual = value
        End Set
    End Property
    Public Property Data As Date
        Get
            Return Me._Data
        End Get

        Set(value As Date)
            Me._Data = value
        End Set
    End Property
    Public Property Quant As Double
        Get
            Return Me._Quant
        End Get

        Set(value As Double)
            Me._Quant = value
        End Set
    End Property
    Public Property TipoMov As String
        Get
            Return Me._TipoMov
        End Get

        Set(value As String)
            Me._TipoMov = value
        End Set
    End Property

    Public Property FK_ManualEscolarAnoLetivo As Integer
        Get
            Return Me._FK_ManualEscolarAnoLetivo
        End Get

        Set(value As Integer)
            Me._FK_ManualEscolarAnoLetivo = value
        End Set
    End Property

    ''' <summary>
    ''' The defaults describe a one-unit entry dated now, with manual key 0 and primary key 0.
    ''' </summary>
    Public Sub New()

        Me.Data = Date.Now
        Me.FK_ManualEscolarAnoLetivo = 0
        Me.Quant = 1
        Me.TipoMov = "Entrada"

    End Sub

    Public Sub New(ByVal Data As Date, ByVal Quant As Double, ByVal TipoMov As String, ByVal Fk_ManualEscolarAnoLetivo As Integer)

        Me.Data = Data
        Me.Quant = Quant
        Me.TipoMov = TipoMov

        ' Only the exact text "Saida" is rewritten; "Entrada" and any other value are stored as
        ' given.
        If TipoMov = "Saida" Then

            Me.TipoMov = "Saída"

        End If


        Me.FK_ManualEscolarAnoLetivo = Fk_ManualEscolarAnoLetivo

    End Sub

    ''' <summary>
    ''' Same as the previous constructor, but it also sets the primary key, which the other
    ''' constructors leave at 0.
    ''' </summary>
    Public Sub New(ByVal Pk_RegistoManual As Integer, ByVal Data As Date, ByVal Quant As Double, ByVal TipoMov As String, ByVal Fk_ManualEscolarAnoLetivo As Integer)

        Me.PK_RegistoManual = Pk_RegistoManual
        Me.Data = Data
        Me.Quant = Quant
        Me.TipoMov = TipoMov

        If TipoMov = "Saida" Then

            Me.TipoMov = "Saída"

        End If

        Me.FK_ManualEscolarAnoLetivo = Fk_ManualEscolarAnoLetivo

    End Sub

End Class
End Namespace
