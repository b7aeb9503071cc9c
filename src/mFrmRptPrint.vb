''' <summary>
''' 在庫リストの出力。gintPrintType 1: プレビュー（閉じるまで表示）、2: gstrPrinterNm へ即印字、
''' 3: gobjCommDB.mstrCSV_Write_File_Name へ PDF 出力。2 と 3 は終わると自分で閉じる(Close は
''' ウィンドウマネージャーがまだ前の画面をアクティブにしている間は効かないので DialogResult で閉じる)。
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Private mViewer As New Global.ActiveReports.Viewer.ReportViewer

    Public Sub New()
        Me.Text = gstrPGMID & " " & gHeaderTitle
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        mViewer.Dock = DockStyle.Fill
        Me.Controls.Add(mViewer)
    End Sub

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Only preview mode gets a full-size, maximized window. Printing and PDF export show a
        ' small box while they work.
        If gintPrintType = 1 Then
            Me.Size = New Size(1100, 820)
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Size = New Size(320, 80)
        End If
    End Sub

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Me.Cursor = Cursors.WaitCursor
        'プログレスバーを持つファンクションキー
        gcntFP = gFrmプリント範囲.CntFP
        '印刷連番を進める
        gobjCommDB.subPrintSEQ_Next()
        ' Run lays out the whole report synchronously on the UI thread, which is why the wait
        ' cursor is set around it.
        Dim rpt As New RptSK3005_Out
        rpt.Run()
        Me.Cursor = Cursors.Default
        ' A gintPrintType other than 1–3 still runs the report and advances the print sequence,
        ' but it leaves this form open with an empty viewer.
        Select Case gintPrintType
            Case 1    '表示
                mViewer.Document = rpt.Document
                mViewer.Focus()
            Case 2    '即印字
                rpt.Document.Print(gstrPrinterNm)
                Me.DialogResult = DialogResult.OK
            Case 3    'PDF出力
                Dim objPdf As New Global.ActiveReports.PdfExport.PdfExport
                ' The PDF goes to the file name held by gobjCommDB. This form never checks or
                ' creates that path.
                objPdf.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub

End Class
