''' <summary>
''' 設定（Shift+F5）: 画面定義ファイルのプリンターを変える。OK で定義ファイルの Xmlプリンター と gstrPrinterNm に書き、
''' ヘッダーの表示も変える。キャンセルは何も変えない。閉じるのは DialogResult で(ウィンドウマネージャーが
''' まだ前の画面をアクティブにしていると Close は効かない)。
''' </summary>
Public Class FrmSK3005_設定
    Inherits Form

    Friend WithEvents cmbPrinter As New ComboBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button
    ''' <summary>
    ''' Load reads the whole screen definition. OK changes only Xmlプリンター and writes the whole object
    ''' back, so every other field round-trips through the serializer.
    ''' </summary>
    Private mXml画面定義 As mFrmSK3005.XmlData
    Private mstrFile As String
    ''' <summary>
    ''' Reading and writing both use Shift_JIS, so a save keeps the file's encoding.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmSK3005.XmlData))

    Public Sub New()
        Dim lbl As New Label
        Me.Text = gstrPGMID & " 設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(420, 110)
        lbl.Text = "プリンター"
        lbl.SetBounds(12, 18, 80, 20)
        cmbPrinter.Name = "cmbPrinter"
        ' DropDown style lets the user type a printer name that is not in the installed list.
        cmbPrinter.DropDownStyle = ComboBoxStyle.DropDown
        cmbPrinter.SetBounds(96, 14, 310, 24)
        btnOK.Name = "btnOK"
        btnOK.Text = "OK"
        btnOK.SetBounds(226, 64, 86, 30)
        btnCancel.Name = "btnCancel"
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(320, 64, 86, 30)
        Me.Controls.AddRange(New Control() {lbl, cmbPrinter, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub FrmSK3005_設定_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The path comes from gFrmプリント範囲.mstr画面定義_File, so that field must be set before this
        ' dialog loads.
        mstrFile = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim Reader As New System.IO.StreamReader(mstrFile, Shift_JIS)
        mXml画面定義 = CType(serializer.Deserialize(Reader), mFrmSK3005.XmlData)
        Reader.Close()
        For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbPrinter.Items.Add(strPrinter)
        Next
        ' The text is set after the list is filled, so a saved name shows even when that printer
        ' is not installed.
        cmbPrinter.Text = mXml画面定義.Xmlプリンター
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        mXml画面定義.Xmlプリンター = cmbPrinter.Text.Trim
        ' False overwrites the file instead of appending to it.
        Dim Writer As New System.IO.StreamWriter(mstrFile, False, Shift_JIS)
        serializer.Serialize(Writer, mXml画面定義)
        Writer.Close()
        gstrPrinterNm = mXml画面定義.Xmlプリンター
        ' Header slot 11 takes the printer name, and mcntHP_Disp redraws the header.
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
