Namespace Frm集計明細
    ''' <summary>
    ''' 日計テーブル(URTZM 売上, SITZM 仕入, IDOTZ 移動)の集計。パラメータをセットして ShowDialog すると
    ''' 表示時に集計し、結果を gudtOutTable_1 に残して自分で閉じる。
    ''' </summary>
    Public Class mFrm集計明細
        Inherits Form

        Public Structure Para基本
            Dim intGroup As Integer         '-1:集計キーにしない 0～:集計キーの順番
            Dim blnWhereFlag As Boolean     '日付 True:From～To  False:To まで(残高)
            Dim lngFrom As Long
            Dim lngTo As Long
        End Structure
        Public Structure Para取得
            Dim blnGetFlag As Boolean
            Dim intTotal41 As Integer       '合計41(TOT1)への重み
        End Structure
        Public Structure Para明細
            Dim blnGetFlag As Boolean
        End Structure
        Public Structure Paraヒント
            Dim strHinto As String
        End Structure

        Public gPara基本(10) As Para基本         '1 日付 3 店舗 10 商品
        ''' <summary>
        ''' Indexed by acquisition number; sub集計 reads only the numbers in mintNo plus 41, whose
        ''' flag adds the weighted TOT1 column.
        ''' </summary>
        Public gPara取得(51) As Para取得
        Public gPara明細(3) As Para明細          '1 KOSU 2 UKEI 3 DKEI
        Public gParaヒント(8) As Paraヒント      'SELECT 直後の文字列 4 URTZM 6 SITZM 8 IDOTZ
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        ''' <summary>
        ''' Controls whether the status label is visible while the query runs.
        ''' </summary>
        Public gblnFrmDisp As Boolean
        Public gblnTanaJanFlag As Boolean       '担当棚卸しワークの店舗・JAN のみ
        Public gintTanaDate As Integer          '0 以外:残高はこの日付より後のみ
        ''' <summary>
        ''' Replaced by a new table on each run; it stays empty when nothing is requested or the
        ''' query fails.
        ''' </summary>
        Public gudtOutTable_1 As New DataTable
        Public gcnnMate As OracleConnection

        '取得番号・出力名・テーブル(4 URTZM 6 SITZM 8 IDOTZ)。KBN は取得番号と同じ(51 は全区分)
        Private ReadOnly mintNo() As Integer = {1, 7, 9, 8, 10, 11, 51}
        ''' <summary>
        ''' mintNo, mstrNm and mintTbl are parallel arrays: index 3, for example, gives number 8,
        ''' column prefix IDOIN8 and table code 8.
        ''' </summary>
        Private ReadOnly mstrNm() As String = {"ZAIKO1", "SIIRE7", "HENPIN9", "IDOIN8", "IDOOUT10", "URIAGE11", "URIALL"}
        Private ReadOnly mintTbl() As Integer = {6, 6, 6, 8, 8, 4, 4}
        ''' <summary>
        ''' Index 0 is blank so that indices 1 to 3 line up with gPara明細.
        ''' </summary>
        Private ReadOnly mstr明細() As String = {"", "KOSU", "UKEI", "DKEI"}
        Private mlbl状況 As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New()
            Text = "集計明細"
            ClientSize = New Size(320, 80)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(mlbl状況)
            subPara_new()
        End Sub

        'パラメータの初期化
        Public Sub subPara_new()
            ' ReDim resets every element to its default; intGroup is then set to -1 because its
            ' default of 0 would make each entry the first grouping key.
            ReDim gPara基本(10) : ReDim gPara取得(51) : ReDim gPara明細(3) : ReDim gParaヒント(8)
            For intI As Integer = 0 To 10
                gPara基本(intI).intGroup = -1
            Next
            gintDataTableNo = 0 : gintBaraType = 0 : gintTanaDate = 0
            gblnFrmDisp = False : gblnTanaJanFlag = False
        End Sub

        ' 閉じるのは Shown の処理が終わってから DialogResult で行う(Mono では Shown の中で閉じると、同じ
        ' インスタンスの次の ShowDialog で Shown が起きず、ウィンドウマネージャーの下では最小化した画面が
        ' Close で閉じない)。
        Private Sub mFrm集計明細_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            sub集計()
            BeginInvoke(New MethodInvoker(Sub() DialogResult = DialogResult.OK))
        End Sub

        Private Sub sub集計()
            Dim strSel As String = "", strFrom As String = "", strWhere As String, strSQL As String
            Dim str41 As String, strJk As String, intN As Integer
            Dim blnTbl(8) As Boolean
            ' SortedList orders the grouping columns by intGroup, so store 1 and product 0 give
            ' GSYOHN, GTENPO; equal intGroup values for both make Add throw.
            Dim lstKey As New SortedList(Of Integer, String)

            gudtOutTable_1 = New DataTable
            '集計キー
            If gPara基本(3).intGroup >= 0 Then lstKey.Add(gPara基本(3).intGroup, "GTENPO")
            If gPara基本(10).intGroup >= 0 Then lstKey.Add(gPara基本(10).intGroup, "GSYOHN")
            For Each strKey As String In lstKey.Values
                ' Quoted aliases keep the result column names exactly GTENPO and GSYOHN.
                strSel &= strKey & " AS """ & strKey & ""","
            Next
            '項目: <名前>_KOSU 等。TOT1 = Σ 重み × 各取得
            For intK As Integer = 1 To 3
                If Not gPara明細(intK).blnGetFlag Then Continue For
                str41 = "0"
                For intJ As Integer = 0 To mintNo.Length - 1
                    intN = mintNo(intJ)
                    If Not gPara取得(intN).blnGetFlag Then Continue For
                    ' Marks the source table so that only the needed tables enter the UNION below.
                    blnTbl(mintTbl(intJ)) = True
                    ' For detail 1 and index 0 this yields CASE WHEN T = 6 AND KBN = 1 THEN KOSU
                    ' ELSE 0 END; number 51 drops the KBN test and takes every row of table 4.
                    strJk = "CASE WHEN T = " & mintTbl(intJ) & If(intN = 51, "", " AND KBN = " & intN) & " THEN " & mstr明細(intK) & " ELSE 0 END"
                    strSel &= "COALESCE(SUM(" & strJk & "), 0) AS """ & mstrNm(intJ) & "_" & mstr明細(intK) & ""","
                    ' Only nonzero weights join TOT1, each as a bound :W parameter times its CASE;
                    ' str41 starts at "0", so the sum is 0 when none apply.
                    If gPara取得(intN).intTotal41 <> 0 Then str41 &= " + :W" & intN & " * " & strJk
                Next
                ' The TOT1 column appears only when flag 41 is set, once per requested detail.
                If gPara取得(41).blnGetFlag Then strSel &= "COALESCE(SUM(" & str41 & "), 0) AS ""TOT1_" & mstr明細(intK) & ""","
            Next

            '条件(会社・日付・担当棚卸しワーク)
            strWhere = " WHERE KAISYA = :KAISYA"
            ' A from-to range is used when the date flag is set; otherwise every row up to the end
            ' date is taken, optionally only after gintTanaDate.
            If gPara基本(1).blnWhereFlag Then
                strWhere &= " AND HIZUKE BETWEEN :DFROM AND :DTO"
            Else
                strWhere &= " AND HIZUKE <= :DTO"
                If gintTanaDate <> 0 Then strWhere &= " AND HIZUKE > :TANADATE"
            End If
            If gblnTanaJanFlag Then
                ' Restricts rows to the store and JAN pairs listed in this terminal's stocktake
                ' work.
                strWhere &= " AND (TENPO, JAN) IN (SELECT TTENPO, TJAN FROM TANAKAN WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND TNMTNO = :TNMTNO)"
            End If
            ' Each table in use is projected to the same columns with its code as T, so the outer
            ' CASE expressions can tell the rows apart; the UNION order is 6, 8, 4.
            For Each intT As Integer In {6, 8, 4}
                If Not blnTbl(intT) Then Continue For
                strFrom &= If(strFrom = "", "", " UNION ALL ") & "SELECT " & gParaヒント(intT).strHinto & " " & intT &
                           " AS T, TENPO AS GTENPO, JAN AS GSYOHN, KBN, KOSU, UKEI, DKEI FROM " & If(intT = 4, "URTZM", If(intT = 6, "SITZM", "IDOTZ")) & strWhere
            Next
            ' With no acquisition flag set, strFrom stays empty and the method returns, leaving
            ' the empty table.
            If strSel = "" Or strFrom = "" Then Return

            strSQL = "SELECT " & strSel.TrimEnd(","c) & " FROM (" & strFrom & ") Z"
            ' Without keys there is no GROUP BY, and the result is a single total row.
            If lstKey.Count > 0 Then strSQL &= " GROUP BY " & String.Join(", ", lstKey.Values) & " ORDER BY " & String.Join(", ", lstKey.Values)

            mlbl状況.Visible = gblnFrmDisp
            mlbl状況.Text = "集計中 (" & If(blnTbl(4), "売上 ", "") & If(blnTbl(6), "仕入 ", "") & If(blnTbl(8), "移動 ", "") & ")"
            ' Refresh paints the label before the blocking query starts.
            mlbl状況.Refresh()
            Try
                Using cmd As New OracleCommand(strSQL, gcnnMate)
                    ' Every parameter, including each :W weight, is bound on each run, whether or
                    ' not the SQL text refers to it.
                    With cmd.Parameters
                        .AddWithValue("KAISYA", gintIni会社)
                        .AddWithValue("DFROM", gPara基本(1).lngFrom)
                        .AddWithValue("DTO", gPara基本(1).lngTo)
                        .AddWithValue("TANADATE", gintTanaDate)
                        .AddWithValue("TENPO", gintIni店舗)
                        .AddWithValue("TNMTNO", gintIni端末)
                        For Each intN In mintNo
                            .AddWithValue("W" & intN, gPara取得(intN).intTotal41)
                        Next
                    End With
                    Using rdr As OracleDataReader = cmd.ExecuteReader()
                        gudtOutTable_1.Load(rdr)
                    End Using
                End Using
            Catch ex As Exception
                ' Logs the SQL text and resets the table, so callers get an empty result instead
                ' of an exception.
                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                gudtOutTable_1 = New DataTable
            End Try
        End Sub

    End Class
End Namespace
