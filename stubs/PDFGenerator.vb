' Stand-in for the HTML-to-PDF renderer Cylaza.Sysatro.PdfGenerator, which is not to be had here:
' it takes the page's HTML and renders no PDF. ErrorString stays empty and DebugMode False.
Namespace Cylaza.Sysatro.PdfGenerator
    Public Class PDFGenerator
        Public Property SourceHtmlString As String
        Public Property ErrorString As String = ""
        Public Property DebugMode As Boolean

        Public Sub GenerateAndDownloadPdf(ByVal fileName As String, ByVal openInline As Boolean, ByVal landscape As Boolean)
        End Sub
    End Class
End Namespace
