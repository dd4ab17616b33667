' Carries the data written to a log entry: an initial value and its changes as strings for
' comparison, plus an optional file as bytes with its name. The single constructor needs both
' strings. When no file is given, NomeFicheiro is "" and Ficheiro is Nothing, so readers must
' check Ficheiro for Nothing before using it.
Imports System
Imports System.Web

Namespace Models
    Public Class DadosLog

        ' valor inicio para comparacao
        Private _ValorInicial As String
        ' alteracoes para comparar
        Private _Alteracoes As String
        ' ficheiro
        Private _Ficheiro As Byte()
        ' nome do ficheiro
        Private _NomeFicheiro As String

        ' valor inicio para comparacao
        Public Property ValorInicial() As String
            Get
                Return _ValorInicial
            End Get
            Set(ByVal value As String)
                _ValorInicial = value
            End Set
        End Property
        ' alteracoes para comparar
        Public Property Alteracoes() As String
            Get
                Return _Alteracoes
            End Get
            Set(ByVal value As String)
                _Alteracoes = value
            End Set
        End Property
        ' ficheiro
        Public Property Ficheiro() As Byte()
            Get
                Return _Ficheiro
            End Get
            Set(ByVal value As Byte())
                _Ficheiro = value
            End Set
        End Property
        ' nome do ficheiro
        Public Property NomeFicheiro() As String
            Get
                Return _NomeFicheiro
            End Get
            Set(ByVal value As String)
                _NomeFicheiro = value
            End Set
        End Property

        Public Sub New(ByVal ValorInicial As String, ByVal Alteracoes As String, Optional ByVal NomeFicheiro As String = "", Optional ByVal Ficheiro As Byte() = Nothing)
            Me.ValorInicial = ValorInicial
            Me.Alteracoes = Alteracoes
            ' The byte array is stored by reference, not copied, so later changes the caller makes
            ' to that array appear in Ficheiro.
            Me.Ficheiro = Ficheiro
            Me.NomeFicheiro = NomeFicheiro
        End Sub

    End Class
End Namespace
