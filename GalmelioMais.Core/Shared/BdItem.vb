Imports System.ComponentModel

Namespace GalmelioMais.Core.Shared

    ''' <summary>
    ''' As bases de dados a que SQL.Q / SQL.X se ligam; o nome da ligação está no App.config.
    ''' </summary>
    Public Enum BdItem
        <Description("DALIDENT")> IsConnection
        <Description("DALSASE")> IsCandidatura
    End Enum

    ''' <summary>
    ''' O tipo do ficheiro enviado ao utilizador (SendFile).
    ''' </summary>
    Public Enum DownloadContentType
        Pdf
        Excel
    End Enum

End Namespace
