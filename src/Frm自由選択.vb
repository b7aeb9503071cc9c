Namespace Frm自由選択

    ''' <summary>
    ''' 自由選択の共通フォーム: 初回表示で mstrSQL の一覧 (コード 名称) を読み、全件チェックで始める。
    ''' 表示のたびに現在の選択をチェックで示し、OK でチェックを保存 (subSet で派生クラスの配列へ)。キャンセルは前の選択のまま。
    ''' </summary>
    Public Class mFrm選択
        Inherits Form

        ''' <summary>
        ''' Used only by subLoad on the first show, so it must be set and open before ShowDialog is
        ''' first called.
        ''' </summary>
        Public mcnnMate As OracleConnection

        Protected mstrSQL As String             ':KAISYA (と :MAIN) を持つ一覧の SQL
        ''' <summary>
        ''' subLoad binds :MAIN only when this is above zero, so a subclass that sets it must use
        ''' :MAIN in mstrSQL, as the season form does.
        ''' </summary>
        Protected mintMain As Integer           '名称マスターの MAIN (0 = なし)
        Protected mintCnt As Integer            '一覧件数
        ''' <summary>
        ''' mintCd and mblnSel are parallel to the list items: index i holds the code and the check
        ''' of item i, and mintCnt is their shared length.
        ''' </summary>
        Protected mintCd() As Integer           'コード
        Protected mblnSel() As Boolean          '選択
        ''' <summary>
        ''' Set after the first load, so later shows keep the items and the last saved checks
        ''' instead of querying again.
        ''' </summary>
        Private mblnLoad As Boolean

        Private lstSel As New CheckedListBox
        Private btnOK As New Button
        Private btnCancel As New Button

        Public Sub New()
            Me.ClientSize = New Size(320, 420)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            lstSel.Name = "lstSel"
            lstSel.SetBounds(8, 8, 304, 364)
            lstSel.CheckOnClick = True
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.SetBounds(140, 382, 80, 28)
            ' With DialogResult set on both buttons, a click closes the modal form and ShowDialog
            ' returns that result; Cancel has no handler, so mblnSel keeps its earlier values.
            btnOK.DialogResult = DialogResult.OK
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "キャンセル"
            btnCancel.SetBounds(228, 382, 84, 28)
            btnCancel.DialogResult = DialogResult.Cancel
            Me.Controls.Add(lstSel)
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            AddHandler btnOK.Click, AddressOf btnOK_Click
        End Sub

        ''' <summary>
        ''' Runs on every show and hide; on a show it loads once, then redraws the checks from
        ''' mblnSel, which undoes any checks changed before a Cancel.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            Dim intI As Integer
            MyBase.OnVisibleChanged(e)
            If Me.Visible = False Then Exit Sub
            If mblnLoad = False Then subLoad()
            For intI = 0 To mintCnt - 1
                ' Item index matches array index because subLoad added the items in the same order
                ' as it filled the arrays.
                lstSel.SetItemChecked(intI, mblnSel(intI))
            Next
            lstSel.Focus()
        End Sub

        Private Sub subLoad()
            ' Empty arrays let ReDim Preserve grow them from zero; with no rows mintCnt stays 0
            ' and subSet receives empty arrays.
            ReDim mintCd(-1)
            ReDim mblnSel(-1)
            mintCnt = 0
            Using cmd As New OracleCommand(mstrSQL, mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
                If mintMain > 0 Then cmd.Parameters.AddWithValue("MAIN", mintMain)
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        ' The arrays grow by one per row: while reading the third row, mintCnt is
                        ' 2 and both arrays become length 3.
                        ReDim Preserve mintCd(mintCnt)
                        ReDim Preserve mblnSel(mintCnt)
                        ' Column 0 is the code and must convert to Integer; column 1 is the name
                        ' shown after it, so code 12 with name 本店 appears as "12 本店".
                        mintCd(mintCnt) = CInt(rdr(0))
                        ' Every code starts selected, so without user action the whole list counts
                        ' as chosen.
                        mblnSel(mintCnt) = True
                        lstSel.Items.Add(CStr(rdr(0)) & " " & CStr(rdr(1) & ""))
                        mintCnt += 1
                    End While
                End Using
            End Using
            mblnLoad = True
            ' Calling subSet here fills the subclass arrays on the first show, even if the user
            ' then cancels.
            subSet()
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim intI As Integer
            For intI = 0 To mintCnt - 1
                mblnSel(intI) = lstSel.GetItemChecked(intI)
            Next
            subSet()
        End Sub

        '派生クラスの配列へ移す
        Protected Overridable Sub subSet()
        End Sub

    End Class

    ''' <summary>
    ''' Each subclass only sets its title and SQL (first column the code, second the name) and
    ''' overrides subSet to copy the base arrays into its own structure array and count.
    ''' </summary>
    Public Class mFrm店舗選択
        Inherits mFrm選択
        Public Structure TENPO_SET
            Dim intCd As Integer
            Dim blnTSEL As Boolean
        End Structure
        Public mudtTENPO_SET() As TENPO_SET
        Public mintTenpo_Max As Integer

        Public Sub New()
            Me.Text = "店舗選択"
            mstrSQL = "SELECT CD, NM FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD"
        End Sub
        Protected Overrides Sub subSet()
            ' ReDim to mintCnt - 1 gives exactly mintCnt elements; with 0 rows it gives an empty
            ' array and the count 0.
            ReDim mudtTENPO_SET(mintCnt - 1)
            For intI As Integer = 0 To mintCnt - 1
                mudtTENPO_SET(intI).intCd = mintCd(intI) : mudtTENPO_SET(intI).blnTSEL = mblnSel(intI)
            Next
            mintTenpo_Max = mintCnt
        End Sub
    End Class

    Public Class mFrm部門選択
        Inherits mFrm選択
        Public Structure BUMON_SET
            Dim intCd As Integer
            Dim blnBSEL As Boolean
        End Structure
        Public mudtBUMON_SET() As BUMON_SET
        Public mintBumon_Max As Integer

        Public Sub New()
            Me.Text = "アイテム選択"
            mstrSQL = "SELECT CD, NM FROM BUMON WHERE KAISYA = :KAISYA ORDER BY CD"
        End Sub
        Protected Overrides Sub subSet()
            ReDim mudtBUMON_SET(mintCnt - 1)
            For intI As Integer = 0 To mintCnt - 1
                mudtBUMON_SET(intI).intCd = mintCd(intI) : mudtBUMON_SET(intI).blnBSEL = mblnSel(intI)
            Next
            mintBumon_Max = mintCnt
        End Sub
    End Class

    Public Class mFrmメーカー選択
        Inherits mFrm選択
        Public Structure maker_SET
            Dim intCd As Integer
            Dim blnSEL As Boolean
        End Structure
        Public mudtmaker_SET() As maker_SET
        Public mintmaker_Max As Integer

        Public Sub New()
            Me.Text = "ブランド選択"
            mstrSQL = "SELECT CD, NM FROM MAKER WHERE KAISYA = :KAISYA ORDER BY CD"
        End Sub
        Protected Overrides Sub subSet()
            ReDim mudtmaker_SET(mintCnt - 1)
            For intI As Integer = 0 To mintCnt - 1
                mudtmaker_SET(intI).intCd = mintCd(intI) : mudtmaker_SET(intI).blnSEL = mblnSel(intI)
            Next
            mintmaker_Max = mintCnt
        End Sub
    End Class

    Public Class mFrm季節選択
        Inherits mFrm選択
        Public Structure KISETU_SET
            Dim intCd As Integer
            Dim blnSEL As Boolean
        End Structure
        Public mudtKISETU_SET() As KISETU_SET
        Public mintKisetu_Max As Integer

        Public Sub New()
            Me.Text = "シーズン選択"
            mstrSQL = "SELECT SUB, NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN ORDER BY SUB"
            ' Being above zero, this value makes subLoad bind it to :MAIN in the SQL above.
            mintMain = 3
        End Sub
        Protected Overrides Sub subSet()
            ReDim mudtKISETU_SET(mintCnt - 1)
            For intI As Integer = 0 To mintCnt - 1
                mudtKISETU_SET(intI).intCd = mintCd(intI) : mudtKISETU_SET(intI).blnSEL = mblnSel(intI)
            Next
            mintKisetu_Max = mintCnt
        End Sub
    End Class

End Namespace
