' Stand-in for ComponentOne C1.C1Preview.Export (PDF, RTF, HTML and XLS exporters): each one
' writes the document's content as plain text to the file, whatever the format.
Namespace C1.C1Preview.Export

    Public MustInherit Class ExportProvider
        Public Property Document As C1PrintDocument
        Public Property ShowOptions As Boolean
        Public Property Paginated As Boolean
        Public Sub Export(ByVal sFile As String)
            Document.Export(sFile)
        End Sub
    End Class

    Public Class PdfExporter
        Inherits ExportProvider
    End Class

    Public Class RtfExporter
        Inherits ExportProvider
    End Class

    Public Class XlsExporter
        Inherits ExportProvider
    End Class

    Public Class HtmlExporter
        Inherits ExportProvider
        Public Property Scaling As Single = 1.0F
        Public Property FixedPositioning As Boolean
        Public Property PreserveExactHeight As Boolean
    End Class

End Namespace
