' Stand-in for the commercial ActiveReports engine: PDF export of a Document through PDFsharp 6.2.4.
' Every text is set in IPA Gothic from Debian's fonts-ipafont-gothic (bold is simulated).
Namespace ActiveReports.PdfExport

    ''' <summary>
    ''' An item with a fill is drawn as a plain rectangle only, so any text it has is dropped;
    ''' ActiveReports draws both a text box's back color and its text.
    ''' </summary>
    Friend Class IpaFontResolver
        Implements PdfSharp.Fonts.IFontResolver
        Public Const FONT_FILE As String = "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf"

        Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As PdfSharp.Fonts.FontResolverInfo Implements PdfSharp.Fonts.IFontResolver.ResolveTypeface
            Return New PdfSharp.Fonts.FontResolverInfo("IPAGothic", isBold, isItalic)
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements PdfSharp.Fonts.IFontResolver.GetFont
            Return System.IO.File.ReadAllBytes(FONT_FILE)
        End Function
    End Class

    Public Class PdfExport
        Private Const PT As Double = 72 ' points per inch

        Public Sub Export(ByVal doc As Global.DataDynamics.ActiveReports.Document.Document, ByVal strFile As String)
            If PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New IpaFontResolver
            Dim pdf As New PdfSharp.Pdf.PdfDocument
            For Each p As Global.DataDynamics.ActiveReports.Document.Page In doc.Pages
                Dim pp As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                pp.Width = PdfSharp.Drawing.XUnit.FromInch(doc.PageWidth)
                pp.Height = PdfSharp.Drawing.XUnit.FromInch(doc.PageHeight)
                Using g As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pp)
                    For Each it As Global.DataDynamics.ActiveReports.Document.PageItem In p.Items
                        If Not it.Fill.IsEmpty Then
                            g.DrawRectangle(New PdfSharp.Drawing.XSolidBrush(PdfSharp.Drawing.XColor.FromArgb(it.Fill.ToArgb())), it.X * PT, it.Y * PT, it.W * PT, it.H * PT)
                        ElseIf it.Line Then
                            ' Every line goes out black at 0.7 point, whatever the report set;
                            ' ActiveReports exports a line with its own color and weight.
                            g.DrawLine(New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 0.7), it.X * PT, it.Y * PT, (it.X + it.W) * PT, (it.Y + it.H) * PT)
                        ElseIf it.Text <> "" Then
                            Dim fmt As New PdfSharp.Drawing.XStringFormat With {.LineAlignment = PdfSharp.Drawing.XLineAlignment.Center,
                                .Alignment = If(it.Align = "Right", PdfSharp.Drawing.XStringAlignment.Far, If(it.Align = "Center", PdfSharp.Drawing.XStringAlignment.Center, PdfSharp.Drawing.XStringAlignment.Near))}
                            Dim f As New PdfSharp.Drawing.XFont("IPAGothic", it.FontSize, If(it.Bold, PdfSharp.Drawing.XFontStyleEx.Bold, PdfSharp.Drawing.XFontStyleEx.Regular))
                            g.DrawString(it.Text, f, PdfSharp.Drawing.XBrushes.Black, New PdfSharp.Drawing.XRect(it.X * PT, it.Y * PT, it.W * PT, it.H * PT), fmt)
                        End If
                    Next
                End Using
                ' しおり: "店舗:1\ブランド:2\..." を入れ子にする（データは並んでいるので末尾だけ見る）
                For Each strB As String In p.Bookmarks
                    Dim col As PdfSharp.Pdf.PdfOutlineCollection = pdf.Outlines
                    For Each strPart As String In strB.Split("\"c)
                        If col.Count = 0 OrElse col(col.Count - 1).Title <> strPart Then col.Add(strPart, pp)
                        col = col(col.Count - 1).Outlines
                    Next
                Next
            Next
            pdf.Save(strFile)
        End Sub
    End Class

End Namespace
