' Stand-in for the Crystal Reports engine: writes the report's title and rows as a PDF with PdfSharpCore.
' CrystalDecisions.Shared: the export format and the options type the report's designer file names.

Namespace CrystalDecisions.Shared

    ''' <summary>The format ReportDocument.ExportToStream is asked for: the module asks for PDF only.</summary>
    Public Enum ExportFormatType
        PortableDocFormat = 5
    End Enum

    ''' <summary>Named by the cached report's ToolboxBitmap attribute only.</summary>
    Public Class ExportOptions
    End Class

End Namespace
