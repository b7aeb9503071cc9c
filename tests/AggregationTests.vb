''' <summary>
''' The figures of the two aggregation runs, over rows made here for one product and one
''' that is deleted from the master, around a chosen date D in the month before this one.
''' </summary>
Public Class AggregationTests
    Implements IDisposable

    ''' <summary>
    ''' These codes serve both as the SYOHN code and as the JAN of the movement rows; no movement
    ''' row is made for ZERO_JAN.
    ''' </summary>
    Private Const JAN As Long = 4909999999991
    Private Const DELETED_JAN As Long = 4909999999992
    Private Const ZERO_JAN As Long = 4909999999993
    ''' <summary>
    ''' This is the 20th of the month before the current one. Every month has a 20th, so AddMonths
    ''' keeps the day.
    ''' </summary>
    Private ReadOnly mdatD As Date = New Date(Today.Year, Today.Month, 20).AddMonths(-1)

    Public Sub New()
        ' Dispose runs first to clear rows left by a failed earlier run and to reset SIME to 0.
        ' xUnit builds a new instance for every test, so each test starts from these rows.
        Dispose()
        Sql("INSERT INTO SYOHN (KAISYA, TENPO, CD, MAKER, BUMON, HINBAN, KISETU, NM, UKIN, DKIN, SSDATE, DELDATE) VALUES " &
            $"(1, 0, {JAN}, 101, 10, 'AS-100', 2, 'テスト商品', 1000, 600, {Ymd(-30)}, 0), (1, 1, {JAN}, 101, 10, 'AS-100', 2, 'テスト商品', 1000, 600, {Ymd(-30)}, 0)," &
            $"(1, 1, {DELETED_JAN}, 101, 10, 'AS-100', 2, '削除商品', 1000, 600, {Ymd(-30)}, {Ymd(-30)})," &
            $"(1, 1, {ZERO_JAN}, 101, 10, 'AS-100', 2, '在庫なし', 1000, 600, {Ymd(-30)}, 0), (1, 0, {ZERO_JAN}, 101, 10, 'AS-100', 2, '在庫なし', 1000, 600, 0, 0)")
        ' All JAN movement is in store 1. Up to D the counts come to 10+5−2+3−1−4 = 11, valued at
        ' 11,000 (at 1000 each) and 6,600 (at 600 each), with 4 sold. The URTZM row at D+5 must
        ' count in neither figure.
        Day("SITZM", -40, 1, 10) : Day("SITZM", -10, 7, 5) : Day("SITZM", -9, 9, -2)
        Day("IDOTZ", -8, 8, 3) : Day("IDOTZ", -7, 10, -1)
        Day("URTZM", -5, 11, 4) : Day("URTZM", 5, 11, 6)
        ' This sale gives the deleted product data, so its absence from the output is not just for
        ' lack of rows.
        Sql($"INSERT INTO URTZM VALUES (1, 1, {DELETED_JAN}, {Ymd(-1)}, 11, 1, 1000, 600)")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each strTable In {"SITZM", "IDOTZ", "URTZM"}
            Sql($"DELETE FROM {strTable} WHERE JAN IN ({JAN}, {DELETED_JAN})")
        Next
        Sql($"DELETE FROM SYOHN WHERE CD IN ({JAN}, {DELETED_JAN}, {ZERO_JAN}); UPDATE SYSTM SET SIME = 0")
    End Sub

    Private Function Ymd(ByVal intDays As Integer) As String
        Return Format(mdatD.AddDays(intDays), "yyyyMMdd")
    End Function

    Private Sub Day(ByVal strTable As String, ByVal intDays As Integer, ByVal intKbn As Integer, ByVal intKosu As Integer)
        Sql($"INSERT INTO {strTable} VALUES (1, 1, {JAN}, {Ymd(intDays)}, {intKbn}, {intKosu}, {intKosu * 1000}, {intKosu * 600})")
    End Sub

    ''' <summary>
    ''' Quit in Finally ends the program even when a step times out, so the next Start begins a
    ''' fresh run.
    ''' </summary>
    Private Function RunAt(ByVal datD As Date, Optional ByVal actBoxes As Action = Nothing) As String()
        Start()
        Try
            ConfirmLists()
            Type(Dlg.txt日付From, Format(datD, "yyyyMMdd"))
            If actBoxes IsNot Nothing Then Post(actBoxes)
            Return Csv()
        Finally
            Quit()
        End Try
    End Function

    <Fact>
    Public Sub StockAtTheDate_AndSalesOfItsMonthUpToIt()
        Dim strLines = RunAt(mdatD)
        ' Store 1 holds all the movement, so its row and the total row 99999 carry the same
        ' figures from column 15 on.
        For Each intTenpo In {1, 99999}
            Assert.Equal({"11", "11000", "6600", "4"}, Row(strLines, intTenpo, JAN).Skip(15).Take(4))
        Next
        Assert.DoesNotContain(strLines, Function(l) l.Contains(CStr(DELETED_JAN)) OrElse l.Contains(CStr(ZERO_JAN)))
    End Sub

    <Fact>
    Public Sub PrintBoxes_TotalOnly_AndZeroRowsWhenTicked()
        Dim strLines = RunAt(mdatD, Sub()
                                        Dlg.chk1_1.Checked = False
                                        Dlg.chk2_1.Checked = True
                                    End Sub)
        ' Skip(3) passes the title, the line after it and the header; every remaining line must be
        ' a total row.
        Assert.True(strLines.Skip(3).All(Function(l) l.StartsWith("99999,")))
        Assert.Equal({"0", "0", "0", "0"}, Row(strLines, 99999, ZERO_JAN).Skip(15).Take(4))
    End Sub

    <Fact>
    Public Sub ClosingDay_StartsTheSalesMonthTheDayAfterIt()
        ' D is the 20th and the JAN sale is at D−5, the 15th. With SIME 15 the month starts on the
        ' 16th and leaves the sale out (0); with 14 it starts on the 15th and takes it in (4).
        Sql("UPDATE SYSTM SET SIME = 15")
        Dim strLines = RunAt(mdatD)
        Assert.Equal("0", Row(strLines, 1, JAN)(18))
        Sql("UPDATE SYSTM SET SIME = 14")
        strLines = RunAt(mdatD)
        Assert.Equal("4", Row(strLines, 1, JAN)(18))
    End Sub
End Class
