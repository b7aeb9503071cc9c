' Stand-in for the commercial ActiveReports engine: the run's pages (DataDynamics.ActiveReports.Document).
' There is no printer on these machines: Print writes the pages as a PDF into a spool folder named for the
' printer under the program folder, <exe folder>\spool\<printer name>\<yyyyMMdd_HHmmss_fff>.pdf.
Namespace DataDynamics.ActiveReports.Document

    ''' <summary>A text (Text not Nothing), a line (Line) or a filled box (Fill), in inches from the page's top left.</summary>
    Public Class PageItem
        Public X, Y, W, H, FontSize As Single
        Public Text As String
        Public Bold, Line As Boolean
        Public Align As String
        Public Fill As Color
    End Class

    Public Class Page
        Public Items As New List(Of PageItem)
        Public Bookmarks As New List(Of String)
    End Class

    Public Class Document
        Public PageWidth As Single = 11.69F
        Public PageHeight As Single = 8.27F
        Public Margin As Single = 0.3F
        Public Pages As New List(Of Page)

        ''' <summary>Spools the pages as a PDF for the printer strPrinter; returns the file written.</summary>
        Public Function Print(ByVal strPrinter As String) As String
            For Each ch As Char In "\/:*?""<>|"
                strPrinter = strPrinter.Replace(ch, "_"c)
            Next
            Dim strDir As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "spool", strPrinter)
            System.IO.Directory.CreateDirectory(strDir)
            Dim strFile As String = System.IO.Path.Combine(strDir, Format(Now, "yyyyMMdd_HHmmss_fff") & ".pdf")
            Call New Global.ActiveReports.PdfExport.PdfExport().Export(Me, strFile)
            Return strFile
        End Function
    End Class

End Namespace
