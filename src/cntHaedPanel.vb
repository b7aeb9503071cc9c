Namespace Global.cntHaedPanel86

    ''' <summary>
    ''' ヘッダーパネル: 0 タイトル、1 会社名、2 バージョン、3/4 店舗、5/6 端末、7/8 担当者、11 プリンター。
    ''' </summary>
    Public Class cntHaedPanel
        Inherits UserControl

        ''' <summary>
        ''' Items 0–11 each map to the label at the same index. Items 9 and 10 also exist, although
        ''' the summary does not name them.
        ''' </summary>
        Public mcntHP_NAME(11) As String

        Private mlblHP(11) As Label
        '表示位置 (X, Y, 幅) 項目0～11
        Private Shared mintPos(,) As Integer = {{8, 4, 420}, {8, 38, 300}, {320, 38, 110}, {440, 8, 80}, {520, 8, 70},
            {600, 8, 80}, {680, 8, 70}, {440, 36, 80}, {520, 36, 70}, {760, 8, 230}, {600, 36, 150}, {760, 36, 230}}

        Public Sub New()
            Dim intI As Integer
            Me.Size = New Size(1000, 60)
            For intI = 0 To 11
                mlblHP(intI) = New Label
                mlblHP(intI).Name = "lblHP" & intI
                ' Every label starts 20 pixels high. Only the title, label 0, is enlarged
                ' afterwards.
                mlblHP(intI).SetBounds(mintPos(intI, 0), mintPos(intI, 1), mintPos(intI, 2), 20)
                Me.Controls.Add(mlblHP(intI))
            Next
            mlblHP(0).Height = 32
            mlblHP(0).Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)
            ' mcntHP_Init clears only the array, not the labels. Text appears only when
            ' mcntHP_Disp copies the array into them.
            mcntHP_Init()
        End Sub

        Public Sub mcntHP_Init()
            Dim intI As Integer
            For intI = 0 To 11
                mcntHP_NAME(intI) = ""
            Next
        End Sub

        ''' <summary>
        ''' Call this after filling mcntHP_NAME. A Nothing entry gives an empty label.
        ''' </summary>
        Public Sub mcntHP_Disp()
            Dim intI As Integer
            For intI = 0 To 11
                mlblHP(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub

    End Class

End Namespace
