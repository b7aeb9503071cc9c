Namespace Global.cntFkeyPanel86

    ''' <summary>
    ''' ファンクションキーパネル: 左 F1～F12 (1～12)、右 Shift+F1～F12 (13～24) の2段、メッセージとプログレスバー。
    ''' </summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        ''' <summary>
        ''' The arrays have 25 slots, 0–24. Slot 0 is cleared by mcntFP_Init but never displayed,
        ''' and slots 1–24 map to buttons btnF1–btnF24.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean       '使用可
        Public mcntFPstrL_NAME(24) As String        'キー名 (F5)
        Public mcntFPstrB_NAME(24) As String        'ボタン名 (表示)
        Public mcntFPcolBColor(24) As Color         '背景色
        Public mcntFPcolFColor(24) As Color         '文字色
        Public mcntFPstrMsg As String               'メッセージ
        ''' <summary>
        ''' cntsubFP_Disp(6) clamps these before using them, so out-of-range values cannot make the
        ''' ProgressBar throw.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer          '0:最大値 1:値

        ''' <summary>
        ''' Raised with the key number 1–24 (13–24 for the Shift row). It is raised only by a click
        ''' on an enabled button.
        ''' </summary>
        Public Event FkeyClick(ByVal n As Integer)

        Private mbtnF(24) As Button
        Private lblMsg As New Label
        Private pbrMain As New ProgressBar

        Public Sub New()
            Dim intI As Integer
            Me.Size = New Size(1000, 110)
            lblMsg.Name = "lblMsg"
            lblMsg.SetBounds(4, 3, 700, 20)
            lblMsg.ForeColor = Color.Red
            lblMsg.TextAlign = ContentAlignment.MiddleLeft
            pbrMain.Name = "pbrMain"
            pbrMain.SetBounds(710, 4, 276, 18)
            Me.Controls.Add(lblMsg)
            Me.Controls.Add(pbrMain)
            '1段目 F1～F12、2段目 Shift+F1～F12 (4個ごとに間隔)
            For intI = 1 To 24
                mbtnF(intI) = New Button
                mbtnF(intI).Name = "btnF" & intI
                mbtnF(intI).Tag = intI
                ' The column is (intI-1) Mod 12, and each block of four columns adds a 12-pixel
                ' gap. The row is (intI-1) \ 12. For example, key 6 is at x = 4 + 5*80 + 1*12 =
                ' 416, y = 26. Key 13 starts the second row at x = 4, y = 68.
                mbtnF(intI).SetBounds(4 + ((intI - 1) Mod 12) * 80 + (((intI - 1) Mod 12) \ 4) * 12, 26 + ((intI - 1) \ 12) * 42, 78, 40)
                ' Buttons stay disabled until the caller fills the arrays and calls
                ' cntsubFP_Disp(1).
                mbtnF(intI).Enabled = False
                AddHandler mbtnF(intI).Click, AddressOf btnF_Click
                Me.Controls.Add(mbtnF(intI))
            Next
            ' The constructor leaves every slot blank, so displaying right after construction
            ' shows all keys empty and disabled.
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            Dim intI As Integer
            For intI = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = Color.Empty
                mcntFPcolFColor(intI) = Color.Empty
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        '1:キー表示 5:メッセージ表示 6:プログレスバー表示
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Dim intI As Integer
            Select Case intMode
                Case 1
                    For intI = 1 To 24
                        With mbtnF(intI)
                            ' A blank button name wins over everything else: the key is cleared
                            ' and disabled even if mcntFPintF_FUNC is True for it.
                            If Trim(mcntFPstrB_NAME(intI) & "") = "" Then
                                .Text = ""
                                .BackColor = Color.Empty
                                .ForeColor = Color.Empty
                                .Enabled = False
                            Else
                                .Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                                .BackColor = mcntFPcolBColor(intI)
                                .ForeColor = mcntFPcolFColor(intI)
                                ' A named key is still shown but cannot be clicked unless its flag
                                ' is True.
                                .Enabled = mcntFPintF_FUNC(intI)
                            End If
                        End With
                    Next
                Case 5
                    lblMsg.Text = mcntFPstrMsg
                    lblMsg.Refresh()
                    ' Refresh followed by DoEvents lets the message paint while the caller is
                    ' still busy on the UI thread. Queued input such as key clicks can also run at
                    ' this point.
                    Application.DoEvents()
                Case 6
                    ' Maximum is set first so that the Value clamp uses the new Maximum. For
                    ' example, a maximum of 100 and a value of 150 show 100, and a negative
                    ' maximum becomes 0.
                    pbrMain.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    pbrMain.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), pbrMain.Maximum)
                    pbrMain.Refresh()
                    Application.DoEvents()
            End Select
        End Sub

        Public Sub cntsubFP_Focus(ByVal n As Integer)
            ' n must be 1–24. Slot 0 has no button, so n = 0 throws.
            mbtnF(n).Focus()
        End Sub

        Private Sub btnF_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Tag holds the key number that the constructor stored, so one handler serves all 24
            ' buttons.
            RaiseEvent FkeyClick(CInt(CType(sender, Button).Tag))
        End Sub

    End Class

End Namespace
