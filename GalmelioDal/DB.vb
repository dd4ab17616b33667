' The generated-style data layer: one namespace per database (here one PostgreSQL schema per layer,
' chosen by the connection string's Search Path), each with its DB entry point and its table
' classes. The App.config connection string of each layer carries the layer's name.

Namespace GalmelioDal.DALIDENT

    ''' <summary>Queries on the DALIDENT connection (schema ident).</summary>
    Public NotInheritable Class DB

        Friend Const ConnectionStringName As String = "DALIDENT"

        Private Sub New()
        End Sub

        ''' <summary>A SELECT of these columns; with none (also DB.Select without parentheses), every column.</summary>
        Public Shared Function [Select](ParamArray columns As String()) As SubSonic.Select
            Return New SubSonic.Select(columns)
        End Function

    End Class

End Namespace

Namespace GalmelioDal.DALSASE

    ''' <summary>Queries on the DALSASE connection (schema sase).</summary>
    Public NotInheritable Class DB

        Friend Const ConnectionStringName As String = "DALSASE"

        Private Sub New()
        End Sub

        ''' <summary>A SELECT of these columns; with none (also DB.Select without parentheses), every column.</summary>
        Public Shared Function [Select](ParamArray columns As String()) As SubSonic.Select
            Return New SubSonic.Select(columns)
        End Function

    End Class

    ''' <summary>The table names the module writes into its own SQL.</summary>
    Public NotInheritable Class Tables

        Private Sub New()
        End Sub

        Public Const ManualEscolarAluno As String = "ManualEscolarAluno"

    End Class

End Namespace

Namespace GalmelioDal.DALENSINOBASICO

    ''' <summary>Queries on the DALENSINOBASICO connection (schema ensinobasico).</summary>
    Public NotInheritable Class DB

        Friend Const ConnectionStringName As String = "DALENSINOBASICO"

        Private Sub New()
        End Sub

        ''' <summary>A SELECT of these columns; with none (also DB.Select without parentheses), every column.</summary>
        Public Shared Function [Select](ParamArray columns As String()) As SubSonic.Select
            Return New SubSonic.Select(columns)
        End Function

    End Class

End Namespace

Namespace CydaNiaDAL.DAL

    ''' <summary>Queries on the CydaNiaDAL connection (schema cydania).</summary>
    Public NotInheritable Class DB

        Friend Const ConnectionStringName As String = "CydaNiaDAL"

        Private Sub New()
        End Sub

        ''' <summary>A SELECT of these columns; with none (also DB.Select without parentheses), every column.</summary>
        Public Shared Function [Select](ParamArray columns As String()) As SubSonic.Select
            Return New SubSonic.Select(columns)
        End Function

    End Class

End Namespace
