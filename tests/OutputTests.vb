''' <summary>
''' Runs each output key against the seeded tables and checks what comes out. F8 gives CSV lines,
''' also with narrowed pick lists; F5 gives the preview Document; F6 gives spooled PDFs; F7 gives a
''' PDF file, read back as text through pdftotext. Each test confirms or answers the pick lists
''' before the key and quits in Finally. Driver.Row needs exactly one line for a store and JAN.
''' </summary>
Public Class OutputTests
    Private ReadOnly mstrTemp As String = IO.Path.GetTempPath()

    <Fact>
    Public Sub F8_WritesTheStockListWithNamesPerStoreAndTotal()
        Start()
        Try
            ConfirmLists()
            Dim strLines = Csv()
            Assert.Equal("在庫リスト(SK3005)", strLines(0))
            Assert.StartsWith("店舗,店舗名称,ブランド,", strLines(2))
            Dim c = Row(strLines, 1, 4901000000011)
            Assert.Equal({"1", "本店", "101", "アオゾラ", "10", "シャツ", "AS-100", "半袖シャツ", "ホワイト", "Ｍ", "夏"}, c.Take(11))
            Assert.Equal({"2900", "1200"}, c.Skip(13).Take(2))
            Dim t = Row(strLines, 99999, 4901000000011)
            Assert.Equal("店舗合計", t(1))
            ' The total row's column 15 must equal the sum over stores 1, 2 and 3.
            Assert.Equal({1, 2, 3}.Sum(Function(s) CInt(Row(strLines, s, 4901000000011)(15))), CInt(t(15)))
        Finally
            Quit()
        End Try
        ' This is read after Quit: the settings file must keep the temp folder, minus its trailing
        ' slash, as the last CSV folder.
        Assert.Equal(mstrTemp.TrimEnd("/"c), Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(IniFile, SJIS), "<XmlCSV_WRITE_PATHLast>(.*)<").Groups(1).Value)
    End Sub

    <Fact>
    Public Sub PickLists_NarrowTheOutput()
        Start(False)
        Try
            ' Ticking store 1, brand 101, all items and season 2 must leave only store 1 and the
            ' total, for two JANs.
            Pick(Of Frm自由選択.mFrm店舗選択)(1)
            Enter(104) : Pick(Of Frm自由選択.mFrmメーカー選択)(101)
            Enter(102) : Pick(Of Frm自由選択.mFrm部門選択)()
            Enter(105) : Pick(Of Frm自由選択.mFrm季節選択)(2)
            Dim rows = Csv().Skip(3).Select(Function(l) Split(l, ",")).ToList()
            Assert.Equal({"1", "99999"}, rows.Select(Function(c) c(0)).Distinct())
            Assert.Equal({"4901000000011", "4901000000028"}, rows.Select(Function(c) c(11)).Distinct().OrderBy(Function(s) s))
            Assert.True(rows.All(Function(c) c(15) = rows(0)(15)))
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub F5_PreviewsPagesPerStoreWithBrandTotals()
        Start()
        Try
            ConfirmLists()
            Key(5)
            Dim f = WaitForm(Of mFrmRptPrint)()
            Dim doc As DataDynamics.ActiveReports.Document.Document = Nothing
            ' The viewer gets its Document after the form shows, so it is polled until set.
            WaitFor(Function()
                        doc = Find(Of Global.ActiveReports.Viewer.ReportViewer)(f, Function(v) True).Document
                        Return doc IsNot Nothing
                    End Function)
            ' Each page becomes its item texts joined by "|". So "|本店|" matches only an item whose
            ' whole text is 本店, and never the first or last item of a page.
            Dim strPages = doc.Pages.Select(Function(p) String.Join("|", p.Items.Select(Function(i) i.Text))).ToList()
            Assert.Equal(4, strPages.Count)
            Assert.Contains("|本店|", strPages(0))
            Assert.Contains("|店舗合計|", strPages(3))
            Assert.Contains("|半袖シャツ 白 M|", strPages(0))
            Assert.Contains("|在庫数|", strPages(1))
            Assert.Contains("|アオゾラ|", strPages(0))
            f.Invoke(Sub() f.Close())
            Settle()
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub F6_PrintsIntoTheSpoolOfTheDefinitionsPrinter_EachTime()
        Dim strSpool = IO.Path.Combine(Folder, "spool", "FinePrint 2000")
        ' The folder is cleared first so that the count is exactly the two files written by the
        ' two F6 presses.
        If IO.Directory.Exists(strSpool) Then IO.Directory.Delete(strSpool, True)
        Start()
        Try
            ConfirmLists()
            Key(6)
            Key(6)
            Dim strFiles = IO.Directory.GetFiles(strSpool, "*.pdf")
            Assert.Equal(2, strFiles.Length)
            Assert.Contains("リネンパンツ 紺 M", PdfText(strFiles(1)))
        Finally
            Quit()
        End Try
    End Sub

    <Fact>
    Public Sub F7_WritesAPdf_WithoutCostsWhenCostDisplayIsOff()
        ' Cost display is turned off here, and the old value is written back after Quit.
        Dim strOld = Setting("Xml下代表示", "0")
        Start()
        Try
            ConfirmLists()
            Key(7)
            ' A new name each run keeps a file left from before from passing the test.
            Dim strFile = IO.Path.Combine(mstrTemp, "sk3005_" & Guid.NewGuid.ToString("N") & ".pdf")
            SaveAs(strFile)
            Dim strText = PdfText(strFile)
            Assert.Contains("4901000000059", strText)
            Assert.Contains("店舗合計", strText)
            Assert.Contains("31,900", strText)
            Assert.DoesNotContain("13,200", strText)
            Assert.DoesNotContain("15,600", strText)
        Finally
            Quit()
            Setting("Xml下代表示", strOld)
        End Try
    End Sub
End Class
