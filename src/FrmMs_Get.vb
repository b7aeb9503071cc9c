Namespace FrmMs_Get

    ''' <summary>
    ''' マスター参照: mintHome のマスター (3 店舗、5 部門、9 メーカー、14 担当者、1300+m 名称 MAIN m) の
    ''' コードと名称を一覧し、選んだコードを mlngCD に返す (DialogResult OK)。表示のたびに読み直す。
    ''' </summary>
    Public Class mFrmMs_Get
        Inherits Form

        ''' <summary>
        ''' Set by the caller before each ShowDialog. subList runs its query on this connection as
        ''' it is given.
        ''' </summary>
        Public mcnnMate As OracleConnection
        ''' <summary>
        ''' Picks the table in subList: 3, 5, 9 or 14, or any value from 1300 up. Any other value
        ''' leaves the list empty. The list is rebuilt on every show, so set this before showing the
        ''' form.
        ''' </summary>
        Public mintHome As Integer
        ''' <summary>
        ''' Only btnOK_Click writes this, and only when a row is selected. After Cancel it keeps the
        ''' previous value, so callers should read it only after DialogResult.OK.
        ''' </summary>
        Public mlngCD As Long

        Private lstMs As New ListView
        Private btnOK As New Button
        Private btnCancel As New Button

        Public Sub New()
            Me.Text = "マスター参照"
            Me.ClientSize = New Size(360, 420)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            lstMs.Name = "lstMs"
            lstMs.SetBounds(8, 8, 344, 364)
            lstMs.View = View.Details
            lstMs.FullRowSelect = True
            lstMs.MultiSelect = False
            lstMs.HideSelection = False
            lstMs.Columns.Add("コード", 90, HorizontalAlignment.Right)
            lstMs.Columns.Add("名称", 230)
            btnOK.Name = "btnOK"
            btnOK.Text = "OK"
            btnOK.SetBounds(180, 382, 80, 28)
            btnCancel.Name = "btnCancel"
            btnCancel.Text = "キャンセル"
            btnCancel.SetBounds(268, 382, 84, 28)
            ' With DialogResult set on the button, a Cancel click closes ShowDialog without a
            ' handler. btnOK has none, so btnOK_Click sets OK itself and can refuse when nothing
            ' is selected.
            btnCancel.DialogResult = DialogResult.Cancel
            Me.Controls.Add(lstMs)
            Me.Controls.Add(btnOK)
            Me.Controls.Add(btnCancel)
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            AddHandler btnOK.Click, AddressOf btnOK_Click
            ' A double-click on a row goes through the OK handler, so it returns that row's code.
            AddHandler lstMs.DoubleClick, AddressOf btnOK_Click
        End Sub

        '表示のたびに一覧を読み直す
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            ' The base call keeps VisibleChanged handlers running. The list reloads only when the
            ' form becomes visible, not when it hides.
            MyBase.OnVisibleChanged(e)
            If Me.Visible Then subList()
        End Sub

        Private Sub subList()
            Dim strSQL As String
            Dim itm As ListViewItem
            ' The list is cleared before the Select, so an unknown mintHome shows an empty list
            ' rather than the previous table's rows.
            lstMs.Items.Clear()
            Select Case mintHome
                Case 3 : strSQL = "SELECT CD, NM FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD"
                Case 5 : strSQL = "SELECT CD, NM FROM BUMON WHERE KAISYA = :KAISYA ORDER BY CD"
                Case 9 : strSQL = "SELECT CD, NM FROM MAKER WHERE KAISYA = :KAISYA ORDER BY CD"
                Case 14 : strSQL = "SELECT CD, NM FROM TANTO WHERE KAISYA = :KAISYA ORDER BY CD"
                ' MAIN is mintHome minus 1300, so 1305 reads rows with MAIN = 5. SUB serves as the
                ' code column.
                Case Is >= 1300 : strSQL = "SELECT SUB, NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN ORDER BY SUB"
                Case Else : Exit Sub
            End Select
            Using cmd As New OracleCommand(strSQL, mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
                If mintHome >= 1300 Then cmd.Parameters.AddWithValue("MAIN", mintHome - 1300)
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        ' Column 0 becomes the item text, which btnOK_Click later turns back into
                        ' a number with CLng.
                        itm = lstMs.Items.Add(CStr(rdr(0)))
                        ' Appending "" turns a DBNull name into an empty string before CStr.
                        itm.SubItems.Add(CStr(rdr(1) & ""))
                    End While
                End Using
            End Using
            ' The first row is preselected so that Enter, through AcceptButton, returns it at
            ' once.
            If lstMs.Items.Count > 0 Then
                lstMs.Items(0).Selected = True
                lstMs.Items(0).Focused = True
            End If
            lstMs.Focus()
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            If lstMs.SelectedItems.Count = 0 Then Exit Sub
            ' The code comes from the first column's text, so "12" gives 12.
            mlngCD = CLng(lstMs.SelectedItems(0).Text)
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
