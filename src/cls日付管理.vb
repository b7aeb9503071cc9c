Namespace cls日付管理
    ''' <summary>
    ''' 日付管理: 対象日付の範囲と、その日付を含む締め月の開始日。
    ''' </summary>
    Public Class mcls日付管理

        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer           '1～28、0 または 31 は月末締め
        Public mintStartDate As Integer      'yyyyMMdd
        Public mintEndDate As Integer        'yyyyMMdd
        Public mintStart月日付 As Integer    'mintStartDate を含む締め月の初日 yyyyMMdd

        '開始日と終了日が正しい日付で、開始≦終了なら True
        Public Function Fnc日付範囲取得() As Boolean
            Dim datStart As DateTime
            Dim datEnd As DateTime
            ' AndAlso stops at the first failure, so an unparsable start returns False before the
            ' end is parsed. A start equal to the end counts as a valid range.
            Return fnc日付変換(mintStartDate, datStart) AndAlso fnc日付変換(mintEndDate, datEnd) AndAlso datStart <= datEnd
        End Function

        '開始日を含む締め月の初日を求める
        Public Function Fnc年月範囲取得() As Boolean
            Dim datStart As DateTime
            If Not fnc日付変換(mintStartDate, datStart) Then Return False
            Dim datFirst As New DateTime(datStart.Year, datStart.Month, 1)
            ' A 締日 outside 1–28, including 0 and 31, keeps the 1st of the start's own month as the
            ' result.
            If mint締日 >= 1 And mint締日 <= 28 Then
                '締日の翌日から始まる。締日以前なら前月の締日翌日から
                If datStart.Day <= mint締日 Then datFirst = datFirst.AddMonths(-1)
                ' With 締日 20, a start on the 15th gives the 1st of the previous month plus 20
                ' days, which is that month's 21st. A start on the 25th gives the 21st of its own
                ' month.
                datFirst = datFirst.AddDays(mint締日)
            End If
            mintStart月日付 = CInt(Format(datFirst, "yyyyMMdd"))
            Return True
        End Function

        Private Function fnc日付変換(ByVal intDate As Integer, ByRef datDate As DateTime) As Boolean
            ' Fails for anything that is not exactly eight digits forming a real day, such as 0 or
            ' month 13, and then leaves datDate at DateTime.MinValue.
            Return DateTime.TryParseExact(CStr(intDate), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, datDate)
        End Function

    End Class
End Namespace
