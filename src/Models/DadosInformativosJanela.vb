' Bundles the context a window needs: which TipoPrograma it serves, the school and economic year,
' the user's IP and name, a user-type flag, and two lists of constrained years and disciplines.
' Everything is set through one constructor, which copies its arguments into the properties. Only
' when the program is ALUNOS does it replace missing lists with empty ones. The properties stay
' writable afterwards, so later code can change any value, including putting Nothing back into a
' list.
Imports ManuaisEscolares.Models
Imports ManuaisEscolares.Services

Namespace Models
    Public Class DadosInformativosJanela
        ' se é para ALUNOS ou MANUAISESCOLARES
        Private _Prog As TipoPrograma

        ' ano letivo
        Private _AnoLetivo As Integer

        ' ano economico
        Private _AnoEconomico As Integer

        ' ano letivo em string
        Private _AnoLetivoTexto As String

        ' ip do utilizador
        Private _IP As String

        ' utilizador local
        Private _Username As String

        ' se o tipo de utilizador é do programa de galmelio
        Private _TipoUtilizadorProgramaGalmelio As Boolean


        ' lista com os anos que estão constrangidos
        Private _ListaIdsAnos As List(Of Integer)

        ' Lista dos ids das diciplinas que estao constrangidas
        Private _ListaDisciplinas As List(Of String)

        ' se é para ALUNOS ou MANUAISESCOLARES
        Public Property Prog() As TipoPrograma
            Get
                Return _Prog
            End Get
            Set(ByVal value As TipoPrograma)
                _Prog = value
            End Set
        End Property

        ' ano letivo
        Public Property AnoLetivo() As Integer
            Get
                Return _AnoLetivo
            End Get
            Set(ByVal value As Integer)
                _AnoLetivo = value
            End Set
        End Property

        ' ano economico
        Public Property AnoEconomico() As Integer
            Get
                Return _AnoEconomico
            End Get
            Set(ByVal value As Integer)
                _AnoEconomico = value
            End Set
        End Property

        ' ano letivo em string
        Public Property AnoLetivoTexto() As String
            Get
                Return _AnoLetivoTexto
            End Get
            Set(ByVal value As String)
                _AnoLetivoTexto = value
            End Set
        End Property

        ' ip do utilizador
        Public Property IP() As String
            Get
                Return _IP
            End Get
            Set(ByVal value As String)
                _IP = value
            End Set
        End Property

        ' utilizador local
        Public Property Username() As String
            Get
                Return _Username
            End Get
            Set(ByVal value As String)
                _Username = value
            End Set
        End Property

        ' se o tipo de utilizador é do programa de galmelio
        Public Property TipoUtilizadorProgramaGalmelio() As Boolean
            Get
                Return _TipoUtilizadorProgramaGalmelio
            End Get
            Set(ByVal value As Boolean)
                _TipoUtilizadorProgramaGalmelio = value
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts Nothing, so the empty-list default that the constructor gives in
        ''' ALUNOS mode holds only until someone assigns Nothing here.
        ''' </summary>
        Public Property ListaIdsAnos() As List(Of Integer)
            Get
                Return _ListaIdsAnos
            End Get
            Set(ByVal value As List(Of Integer))
                _ListaIdsAnos = value
            End Set
        End Property

        Public Property ListaDisciplinas() As List(Of String)
            Get
                Return _ListaDisciplinas
            End Get
            Set(ByVal value As List(Of String))
                _ListaDisciplinas = value
            End Set
        End Property

        ''' <summary>
        ''' Only the first five arguments are required. For example, New(TipoPrograma.ALUNOS, ip,
        ''' user, False, ano) yields AnoLetivoTexto = "", AnoEconomico = 0 and two empty, non-null
        ''' lists.
        ''' </summary>
        Public Sub New(ByVal Programa As TipoPrograma, ByVal IP As String, ByVal Username As String, ByVal TipoUtilizadorProgramaGalmelio As Boolean, ByVal AnoLetivo As Integer, Optional ByVal AnoLetivoTexto As String = "", Optional ByVal AnoEconomico As Integer = 0, Optional ByVal ListaIdsAnos As List(Of Integer) = Nothing, Optional ByVal ListaDisciplinas As List(Of String) = Nothing)
            ' Prog is assigned before the ALUNOS check below reads it. The other lines use Me.
            ' because their parameters share their property names.
            Prog = Programa
            Me.IP = IP
            Me.Username = Username
            Me.TipoUtilizadorProgramaGalmelio = TipoUtilizadorProgramaGalmelio
            Me.AnoLetivoTexto = AnoLetivoTexto
            Me.AnoLetivo = AnoLetivo
            Me.AnoEconomico = AnoEconomico
            ' The lists are kept by reference, so items the caller adds or removes later also show
            ' up in this object.
            Me.ListaIdsAnos = ListaIdsAnos
            Me.ListaDisciplinas = ListaDisciplinas

            ' With any other TipoPrograma, a list that was not passed stays Nothing, so code that
            ' reads ListaIdsAnos or ListaDisciplinas outside ALUNOS must check for Nothing first.
            If Prog = TipoPrograma.ALUNOS Then
                If Me.ListaIdsAnos Is Nothing Then
                    Me.ListaIdsAnos = New List(Of Integer)
                End If

                If Me.ListaDisciplinas Is Nothing Then
                    Me.ListaDisciplinas = New List(Of String)
                End If
            End If
        End Sub
    End Class

End Namespace
