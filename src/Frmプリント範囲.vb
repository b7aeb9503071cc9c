Namespace Frmプリント範囲

    ''' <summary>
    ''' プリント範囲画面。ホストが ShowDialog の前に写した画面定義(項目・チェックボックス・ラジオ)から
    ''' 入力欄をコードで組み立て、操作はイベントでホストへ返す。
    ''' 項目 i の From 欄は 2i-1、To 欄は 2i、自由選択は 101 店舗 102 部門 103 仕入先 104 メーカー 105 季節。
    ''' </summary>
    Public Class mFrmプリント範囲
        Inherits Form

#Region "定義の構造体"
        ''' <summary>
        ''' One entry per input item, indexed by item number 1 to 23. The host fills gudt項目Data
        ''' before ShowDialog, and OnLoad reads it through sub項目_Set.
        ''' </summary>
        Public Structure 項目Data
            Public mstrName As String
            Public mintFlag As Integer          '1:範囲入力 10,11:自由選択 それ以外:非表示
            Public mintKey As Integer
            ''' <summary>
            ''' Position of the From field. The name label sits 175 pixels to its left, and the To
            ''' field sits to its right.
            ''' </summary>
            Public mintPosX As Integer
            Public mintPosY As Integer
            Public mintIndex As Integer         'タブ順
            ''' <summary>
            ''' Only the value 1 makes the item's controls tab stops. Any other value leaves them
            ''' out of the tab order and out of the choice of mctlFirst.
            ''' </summary>
            Public mintTabStop As Integer
            Public mintHome As Integer          'マスター参照 3,5,9,14,1300+名称MAIN
            Public mintOrder As Integer
            Public mintNoteFlag As Integer      '2:日付
            Public mstrNoteContents As String
            Public mintToTxtFlag As Integer     '1:To欄あり
            Public mstrInitFrom As String       '品番(16)のみ
            Public mstrInitTo As String
            ''' <summary>
            ''' For numeric items these two values are both the initial text and the bounds that
            ''' fnc値チェック accepts. For date items the same numbers are shown with the 0000/00/00
            ''' format.
            ''' </summary>
            Public mlngInitFrom As Long
            Public mlngInitTo As Long
            ''' <summary>
            ''' Becomes mintMaxByte of both fields and sets their width in sub項目_Set.
            ''' </summary>
            Public mintNnsMaxByte As Integer
            Public mintCopyFlag As Integer
            Public mstrMemo1 As String          '入力誤りのガイド
            Public mstrMemo2 As String
        End Structure

        Public Structure CommandData
            Public mstrCommand As String
        End Structure

        ''' <summary>
        ''' Describes one group box. It holds the frame, then six slots, each with a visibility
        ''' flag, a position inside the box, a caption and an initial Checked value. subBox_Item
        ''' maps slot k to its five fields.
        ''' </summary>
        Public Structure ボックス項目Data
            Public mintFlag As Integer
            Public mstrGbxNm As String
            Public mintLocationX As Integer
            Public mintLocationY As Integer
            Public mintSizeWidth As Integer
            Public mintSizeHeight As Integer
            Public mblnchkNm1Flag As Boolean
            Public mintchkNm1_X As Integer
            Public mintchkNm1_Y As Integer
            Public mstrchkNm1 As String
            Public mblnchkNm1_Chk As Boolean
            Public mblnchkNm2Flag As Boolean
            Public mintchkNm2_X As Integer
            Public mintchkNm2_Y As Integer
            Public mstrchkNm2 As String
            Public mblnchkNm2_Chk As Boolean
            Public mblnchkNm3Flag As Boolean
            Public mintchkNm3_X As Integer
            Public mintchkNm3_Y As Integer
            Public mstrchkNm3 As String
            Public mblnchkNm3_Chk As Boolean
            Public mblnchkNm4Flag As Boolean
            Public mintchkNm4_X As Integer
            Public mintchkNm4_Y As Integer
            Public mstrchkNm4 As String
            Public mblnchkNm4_Chk As Boolean
            Public mblnchkNm5Flag As Boolean
            Public mintchkNm5_X As Integer
            Public mintchkNm5_Y As Integer
            Public mstrchkNm5 As String
            Public mblnchkNm5_Chk As Boolean
            Public mblnchkNm6Flag As Boolean
            Public mintchkNm6_X As Integer
            Public mintchkNm6_Y As Integer
            Public mstrchkNm6 As String
            Public mblnchkNm6_Chk As Boolean
        End Structure
#End Region

#Region "イベント"
        ''' <summary>
        ''' OnShown raises ShownGo and then Disp_New_Go. Whatever the host writes into the fields in
        ''' these handlers becomes the value F3 restores.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        ''' <summary>
        ''' Raised by subFkey_Go for every enabled key, with the key number 1 to 24, after the
        ''' form's own handling of F3 and 13.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        ''' <summary>
        ''' For field events e is the field's Tag: 2i-1 for the From field of item i and 2i for its
        ''' To field. Got can also carry 101 to 105 from a free-selection button.
        ''' </summary>
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        ''' <summary>
        ''' Radio events pass the slot number 1 to 6, and only for the button that became checked.
        ''' Checkbox events pass the slot on both check and uncheck.
        ''' </summary>
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
#End Region

#Region "公開データとコントロール"
        Public mstr画面定義_File As String
        Public gudtCommandData(5) As CommandData
        ''' <summary>
        ''' The check array uses indices 1 and 2 and the radio array uses 1 to 3. subBox_Set_All
        ''' never reads index 0.
        ''' </summary>
        Public gudtチェックボックス項目Data(2) As ボックス項目Data
        Public gudtラジオボックス項目Data(3) As ボックス項目Data
        ''' <summary>
        ''' The loops here read only items 1 to 23.
        ''' </summary>
        Public gudt項目Data(25) As 項目Data
        ''' <summary>
        ''' F3 sets this to True, and nothing in this form sets it back.
        ''' </summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' sub入力チェック sets this when any validated item fails. It is cleared when all items pass
        ''' again, or by F3.
        ''' </summary>
        Public mblnERR_On As Boolean
        ''' <summary>
        ''' OnLoad starts it from modGlobal.glngIni担当者, and a Shift+F1 choice replaces it.
        ''' </summary>
        Public glngIni担当者 As Long
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public mcnnMate As OracleConnection

        Public CntHP As cntHaedPanel86.cntHaedPanel
        Public CntFP As cntFkeyPanel86.cntFkeyPanel
        ''' <summary>
        ''' One flag per key, index 1 to 24. A key does nothing unless its flag is True.
        ''' subFkey_Function copies the flags to the panel.
        ''' </summary>
        Public Fkey(24) As Boolean

        ''' <summary>
        ''' These named fields point at the same controls as the mtxtFrom and mtxtTo entries that
        ''' New creates, so both routes reach one control.
        ''' </summary>
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To As NnsTextBox.NnsTextBox
        Public txt大分類From, txt大分類To, txt分類From, txt分類To, txt部門From, txt部門To As NnsTextBox.NnsTextBox
        Public txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo, txt商品From, txt商品To As NnsTextBox.NnsTextBox
        Public txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As NnsTextBox.NnsTextBox
        Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo As NnsTextBox.NnsTextBox
        Public txt品番From, txt品番to, txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo As NnsTextBox.NnsTextBox
        Public txt季節From, txt季節To, txt年月日From, txt年月日To As NnsTextBox.NnsTextBox

        ''' <summary>
        ''' Each chkG_N and rbnG_N is the same control as mobjBox. Radio group 1 is stored as box
        ''' group 3.
        ''' </summary>
        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6 As CheckBox
        Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6 As CheckBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6 As RadioButton
        Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6 As RadioButton
        Public rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6 As RadioButton

        '自由選択画面(選択内容は各画面が保持する)
        Public gFrm店舗選択 As New Frm自由選択.mFrm店舗選択
        Public gFrm部門選択 As New Frm自由選択.mFrm部門選択
        Public gFrmメーカー選択 As New Frm自由選択.mFrmメーカー選択
        Public gFrm季節選択 As New Frm自由選択.mFrm季節選択
#End Region

#Region "内部変数"
        ''' <summary>
        ''' Items 21 to 23 have fields only in the arrays; the arrays leave index 0 empty.
        ''' </summary>
        Private Const mint項目Max As Integer = 23
        Private mtxtFrom(mint項目Max) As NnsTextBox.NnsTextBox
        Private mtxtTo(mint項目Max) As NnsTextBox.NnsTextBox
        Private mlblName(mint項目Max) As Label
        Private mlblKara(mint項目Max) As Label
        Private mbtnList(mint項目Max) As Button        '自由選択の項目(1,6,7,8,19)
        Private mblnChkItem(mint項目Max) As Boolean    '入力チェックする項目
        Private mstrInitFromText(mint項目Max) As String 'F3 中止で戻す値
        Private mstrInitToText(mint項目Max) As String
        Private mgbx(5) As GroupBox                    '1,2:チェック 3-5:ラジオ
        ''' <summary>
        ''' Indexed as (box group 1 to 5, slot 1 to 6). subBox_Set sets Text and Checked on it
        ''' late-bound, because it holds both CheckBox and RadioButton.
        ''' </summary>
        Private mobjBox(5, 6) As Object                'CheckBox / RadioButton
        Private mctlFirst As Control                   '最初の入力項目
        Private mblnSet As Boolean                     '画面組み立て中
        Private mfntItem As New Font("MS UI Gothic", 11.25!) '入力項目の文字(パネルはフォームの文字のまま)
#End Region

        Public Sub New()
            Dim intI As Integer
            Me.Text = ""
            Me.Size = New Size(1024, 768)
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            ' KeyPreview lets OnKeyDown see the function keys whichever field has focus.
            Me.KeyPreview = True

            CntHP = New cntHaedPanel86.cntHaedPanel
            CntHP.Dock = DockStyle.Top
            CntHP.TabStop = False
            CntFP = New cntFkeyPanel86.cntFkeyPanel
            CntFP.Dock = DockStyle.Bottom
            ' TabIndex 900 puts the key panel after the group boxes, which take 801 to 805.
            CntFP.TabIndex = 900
            AddHandler CntFP.FkeyClick, AddressOf CntFP_FkeyClick
            Me.Controls.Add(CntFP)
            Me.Controls.Add(CntHP)

            '範囲入力欄(非表示でも帳票が Text を読む)
            txt店舗From = fncTxt(1, False) : txt店舗To = fncTxt(1, True)
            txt年月From = fncTxt(2, False) : txt年月To = fncTxt(2, True)
            txt日付From = fncTxt(3, False) : txt日付To = fncTxt(3, True)
            txt大分類From = fncTxt(4, False) : txt大分類To = fncTxt(4, True)
            txt分類From = fncTxt(5, False) : txt分類To = fncTxt(5, True)
            txt部門From = fncTxt(6, False) : txt部門To = fncTxt(6, True)
            txt仕入先From = fncTxt(7, False) : txt仕入先To = fncTxt(7, True)
            txtメーカーFrom = fncTxt(8, False) : txtメーカーTo = fncTxt(8, True)
            txt商品From = fncTxt(9, False) : txt商品To = fncTxt(9, True)
            txt得意先From = fncTxt(10, False) : txt得意先To = fncTxt(10, True)
            txt担当者From = fncTxt(11, False) : txt担当者To = fncTxt(11, True)
            txtクラスFrom = fncTxt(12, False) : txtクラスTo = fncTxt(12, True)
            txt委託From = fncTxt(13, False) : txt委託To = fncTxt(13, True)
            txtレポートFrom = fncTxt(14, False) : txtレポートTo = fncTxt(14, True)
            txtレジFrom = fncTxt(15, False) : txtレジTo = fncTxt(15, True)
            txt品番From = fncTxt(16, False) : txt品番to = fncTxt(16, True)
            txtカラーFrom = fncTxt(17, False) : txtカラーTo = fncTxt(17, True)
            txtサイズFrom = fncTxt(18, False) : txtサイズTo = fncTxt(18, True)
            txt季節From = fncTxt(19, False) : txt季節To = fncTxt(19, True)
            txt年月日From = fncTxt(20, False) : txt年月日To = fncTxt(20, True)
            ' Items 21 to 23 are reached only through the arrays, so the returned controls are
            ' dropped.
            For intI = 21 To mint項目Max
                fncTxt(intI, False) : fncTxt(intI, True)
            Next
            For intI = 1 To mint項目Max
                mlblName(intI) = fncLabel("")
                mlblName(intI).TextAlign = ContentAlignment.MiddleRight
                mlblKara(intI) = fncLabel("～")
                mlblKara(intI).TextAlign = ContentAlignment.MiddleCenter
            Next
            ' Only items 1, 6, 7, 8 and 19 get a free-selection button. Each button's Tag is its
            ' event code from fncList_Code.
            For Each intI In New Integer() {1, 6, 7, 8, 19}
                mbtnList(intI) = New Button
                mbtnList(intI).Text = "自由選択"
                mbtnList(intI).Font = mfntItem
                mbtnList(intI).Tag = fncList_Code(intI)
                mbtnList(intI).Visible = False
                ' Clicks have no handler here. Entering the button raises Got with its code and
                ' then puts focus back.
                AddHandler mbtnList(intI).Enter, AddressOf btnList_Enter
                Me.Controls.Add(mbtnList(intI))
            Next

            'チェックボックスとラジオボタン
            For intI = 1 To 5
                mgbx(intI) = New GroupBox
                mgbx(intI).Visible = False
                mgbx(intI).Font = mfntItem
                ' The group boxes take TabIndex 801 to 805. Inside each box, subAdd orders the
                ' slots 1 to 6.
                mgbx(intI).TabIndex = 800 + intI
                Me.Controls.Add(mgbx(intI))
            Next
            chk1_1 = fncChk(1, 1) : chk1_2 = fncChk(1, 2) : chk1_3 = fncChk(1, 3)
            chk1_4 = fncChk(1, 4) : chk1_5 = fncChk(1, 5) : chk1_6 = fncChk(1, 6)
            chk2_1 = fncChk(2, 1) : chk2_2 = fncChk(2, 2) : chk2_3 = fncChk(2, 3)
            chk2_4 = fncChk(2, 4) : chk2_5 = fncChk(2, 5) : chk2_6 = fncChk(2, 6)
            rbn1_1 = fncRbn(1, 1) : rbn1_2 = fncRbn(1, 2) : rbn1_3 = fncRbn(1, 3)
            rbn1_4 = fncRbn(1, 4) : rbn1_5 = fncRbn(1, 5) : rbn1_6 = fncRbn(1, 6)
            rbn2_1 = fncRbn(2, 1) : rbn2_2 = fncRbn(2, 2) : rbn2_3 = fncRbn(2, 3)
            rbn2_4 = fncRbn(2, 4) : rbn2_5 = fncRbn(2, 5) : rbn2_6 = fncRbn(2, 6)
            rbn3_1 = fncRbn(3, 1) : rbn3_2 = fncRbn(3, 2) : rbn3_3 = fncRbn(3, 3)
            rbn3_4 = fncRbn(3, 4) : rbn3_5 = fncRbn(3, 5) : rbn3_6 = fncRbn(3, 6)
        End Sub

#Region "コントロールの作成"
        Private Function fncTxt(ByVal intI As Integer, ByVal blnTo As Boolean) As NnsTextBox.NnsTextBox
            Dim txt As New NnsTextBox.NnsTextBox
            txt.Font = mfntItem
            txt.Visible = False
            If blnTo Then
                ' For item 7 the From Tag is 13 and the To Tag is 14. Handlers get the item back
                ' as (Tag+1)\2, which is 7 for both.
                txt.Tag = intI * 2
                mtxtTo(intI) = txt
            Else
                txt.Tag = intI * 2 - 1
                mtxtFrom(intI) = txt
            End If
            AddHandler txt.Enter, AddressOf txt_Enter
            AddHandler txt.Leave, AddressOf txt_Leave
            AddHandler txt.TextChanged, AddressOf txt_TextChanged
            AddHandler txt.DoubleClick, AddressOf txt_DoubleClick
            Me.Controls.Add(txt)
            Return txt
        End Function

        Private Function fncLabel(ByVal strText As String) As Label
            Dim lbl As New Label
            lbl.Text = strText
            lbl.Font = mfntItem
            lbl.Visible = False
            Me.Controls.Add(lbl)
            Return lbl
        End Function

        Private Function fncChk(ByVal intG As Integer, ByVal intN As Integer) As CheckBox
            Dim chk As New CheckBox
            subBox_Add(chk, intG, intN)
            Return chk
        End Function

        Private Function fncRbn(ByVal intG As Integer, ByVal intN As Integer) As RadioButton
            Dim rbn As New RadioButton
            ' Radio group g is stored as box group g+2. Radio groups 1 to 3 are therefore 3 to 5
            ' in mgbx and mobjBox, and 3 to 5 is also the tens digit of their Tags.
            subBox_Add(rbn, intG + 2, intN)
            Return rbn
        End Function

        Private Sub subBox_Add(ByVal ctl As ButtonBase, ByVal intG As Integer, ByVal intN As Integer)
            ' For radio group 2, slot 4, the box group is 4, so the Tag is 44. box_CheckedChanged
            ' splits the Tag with \10 and Mod 10.
            ctl.Tag = intG * 10 + intN
            ctl.AutoSize = True
            ctl.TabIndex = intN
            ctl.Visible = False
            If TypeOf ctl Is CheckBox Then
                AddHandler CType(ctl, CheckBox).CheckedChanged, AddressOf box_CheckedChanged
            Else
                AddHandler CType(ctl, RadioButton).CheckedChanged, AddressOf box_CheckedChanged
            End If
            mobjBox(intG, intN) = ctl
            ' Each group box is its own container, so radio buttons in different groups do not
            ' uncheck each other.
            mgbx(intG).Controls.Add(ctl)
        End Sub

        '自由選択の項目とイベントコード
        Private Function fncList_Code(ByVal intI As Integer) As Integer
            Select Case intI
                Case 1 : Return 101
                Case 6 : Return 102
                Case 7 : Return 103
                Case 8 : Return 104
                ' Item 19, the only other caller, gets 105.
                Case Else : Return 105
            End Select
        End Function
#End Region

#Region "画面の組み立て"
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim intI As Integer
            ' While mblnSet is True, setting initial Text and Checked raises no Txtchg, Chk or Rbn
            ' events to the host.
            mblnSet = True
            '担当者は設定の値から始める
            glngIni担当者 = modGlobal.glngIni担当者
            ' Cleared so the first tab stop is chosen again from this load's definitions.
            mctlFirst = Nothing
            For intI = 1 To mint項目Max
                sub項目_Set(intI)
            Next
            subBox_Set_All()
            mblnSet = False
            ' The base OnLoad runs after the build, so Load handlers see the finished layout.
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            Dim intI As Integer
            MyBase.OnShown(e)
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
            'F3 中止で戻す値(ホストが日付を入れた後の値)
            For intI = 1 To mint項目Max
                mstrInitFromText(intI) = mtxtFrom(intI).Text
                mstrInitToText(intI) = mtxtTo(intI).Text
            Next
        End Sub

        Private Sub sub項目_Set(ByVal intI As Integer)
            Dim txtFrom As NnsTextBox.NnsTextBox = mtxtFrom(intI)
            Dim txtTo As NnsTextBox.NnsTextBox = mtxtTo(intI)
            Dim blnBox As Boolean
            Dim blnFix As Boolean
            Dim intByte As Integer
            Dim intW As Integer

            With gudt項目Data(intI)
                '初期値
                If intI = 16 Then
                    txtFrom.Text = .mstrInitFrom
                    txtTo.Text = .mstrInitTo
                ElseIf .mintNoteFlag = 2 Then
                    txtFrom.Text = Format(.mlngInitFrom, "0000/00/00")
                    txtTo.Text = Format(.mlngInitTo, "0000/00/00")
                Else
                    txtFrom.Text = Format(.mlngInitFrom, "#0")
                    txtTo.Text = Format(.mlngInitTo, "#0")
                End If
                '処理店舗の指定があれば店舗は固定
                blnFix = (intI = 1 AndAlso gintIni処理店舗 <> 99999)
                If blnFix Then
                    txtFrom.Text = Format(gintIni処理店舗, "#0")
                    txtTo.Text = txtFrom.Text
                End If
                txtFrom.ReadOnly = blnFix
                txtTo.ReadOnly = blnFix

                ' Flag 1 shows a field pair. A free-selection store item with a fixed store also
                ' shows a pair, so the fixed store appears as a read-only range instead of a
                ' button.
                blnBox = (.mintFlag = 1) OrElse (blnFix AndAlso (.mintFlag = 10 OrElse .mintFlag = 11))
                ' Only editable range items are validated. Fixed or hidden items always pass
                ' fnc項目チェック.
                mblnChkItem(intI) = (.mintFlag = 1) AndAlso Not blnFix
                ' An item is left hidden when its flag is not 1, 10 or 11. A flag 10 or 11 item is
                ' also hidden when it has no button, which means any item other than 1, 6, 7, 8 or
                ' 19.
                If Not blnBox AndAlso Not ((.mintFlag = 10 OrElse .mintFlag = 11) AndAlso mbtnList(intI) IsNot Nothing) Then
                    Exit Sub
                End If

                mlblName(intI).Text = Trim(.mstrName)
                ' The label is 170 pixels wide and right-aligned, and it ends 5 pixels before the
                ' From field.
                mlblName(intI).SetBounds(.mintPosX - 175, .mintPosY, 170, 24)
                mlblName(intI).Visible = True

                If Not blnBox Then
                    '自由選択
                    mbtnList(intI).SetBounds(.mintPosX, .mintPosY - 2, 110, 28)
                    ' From takes mintIndex*2 and To takes mintIndex*2+1, so each pair stays
                    ' together in tab order and items follow mintIndex.
                    mbtnList(intI).TabIndex = .mintIndex * 2
                    mbtnList(intI).TabStop = (.mintTabStop = 1)
                    mbtnList(intI).Visible = True
                    subFirst_Set(mbtnList(intI))
                    Exit Sub
                End If

                '日付は yyyy/MM/dd が入る長さにする
                intByte = .mintNnsMaxByte
                If .mintNoteFlag = 2 AndAlso intByte < 10 Then intByte = 10
                ' Width examples: 8 bytes gives 94 pixels. A date item set to 6 is raised to 10
                ' and gives 114. 2 bytes gives 34, which is raised to the 40 minimum.
                intW = intByte * 10 + 14
                If intW < 40 Then intW = 40
                txtFrom.mintMaxByte = intByte
                txtTo.mintMaxByte = intByte
                txtFrom.SetBounds(.mintPosX, .mintPosY, intW, 24)
                txtFrom.TabIndex = .mintIndex * 2
                txtFrom.TabStop = (.mintTabStop = 1) AndAlso Not blnFix
                txtFrom.Visible = True
                ' A read-only fixed field can never be the target that F3 returns focus to.
                If Not blnFix Then subFirst_Set(txtFrom)
                If .mintToTxtFlag = 1 Then
                    mlblKara(intI).SetBounds(.mintPosX + intW, .mintPosY, 28, 24)
                    mlblKara(intI).Visible = True
                    ' The 28-pixel "～" label sits between the two fields, so To starts intW+28 to
                    ' the right of From.
                    txtTo.SetBounds(.mintPosX + intW + 28, .mintPosY, intW, 24)
                    txtTo.TabIndex = .mintIndex * 2 + 1
                    ' The To field follows From's tab-stop setting, including the fixed-store
                    ' case.
                    txtTo.TabStop = txtFrom.TabStop
                    txtTo.Visible = True
                End If
            End With
        End Sub

        '最初の入力項目(F3 中止でフォーカスを戻す先)
        Private Sub subFirst_Set(ByVal ctl As Control)
            ' Controls that are not tab stops are skipped. Among the rest the lowest TabIndex
            ' wins, whatever order the items are built in.
            If Not ctl.TabStop Then Exit Sub
            If mctlFirst Is Nothing OrElse ctl.TabIndex < mctlFirst.TabIndex Then
                mctlFirst = ctl
            End If
        End Sub

        'チェックボックスとラジオボタンを定義どおりに(Checked は表示直前にホストが入れた値)
        Private Sub subBox_Set_All()
            Dim intG As Integer
            For intG = 1 To 2
                ' Runs both at load and on F3, so F3 restores Checked from the definition arrays.
                subBox_Set(intG, gudtチェックボックス項目Data(intG))
            Next
            For intG = 1 To 3
                subBox_Set(intG + 2, gudtラジオボックス項目Data(intG))
            Next
        End Sub

        Private Sub subBox_Set(ByVal intG As Integer, ByRef udtBox As ボックス項目Data)
            Dim intK As Integer
            Dim blnFlag As Boolean
            Dim intX As Integer
            Dim intY As Integer
            Dim strNm As String = ""
            Dim blnChk As Boolean
            With udtBox
                mgbx(intG).Text = Trim(.mstrGbxNm)
                mgbx(intG).SetBounds(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
                ' The box is visible only when its flag is 1. The slots inside follow their own
                ' flags either way.
                mgbx(intG).Visible = (.mintFlag = 1)
            End With
            For intK = 1 To 6
                subBox_Item(udtBox, intK, blnFlag, intX, intY, strNm, blnChk)
                mobjBox(intG, intK).Text = Trim(strNm)
                mobjBox(intG, intK).Location = New Point(intX, intY)
                mobjBox(intG, intK).Visible = blnFlag
                ' Setting Checked raises CheckedChanged. At load mblnSet drops the event. On F3
                ' mblnSet is False, so the host receives Chk and Rbn events for the restored
                ' values.
                mobjBox(intG, intK).Checked = blnChk
            Next
        End Sub

        ''' <summary>
        ''' Copies slot k's five fields into the ByRef outputs. If k is outside 1 to 6, the outputs
        ''' keep their previous values.
        ''' </summary>
        Private Sub subBox_Item(ByRef udtBox As ボックス項目Data, ByVal intK As Integer, ByRef blnFlag As Boolean, ByRef intX As Integer,
                                ByRef intY As Integer, ByRef strNm As String, ByRef blnChk As Boolean)
            With udtBox
                Select Case intK
                    Case 1 : blnFlag = .mblnchkNm1Flag : intX = .mintchkNm1_X : intY = .mintchkNm1_Y : strNm = .mstrchkNm1 : blnChk = .mblnchkNm1_Chk
                    Case 2 : blnFlag = .mblnchkNm2Flag : intX = .mintchkNm2_X : intY = .mintchkNm2_Y : strNm = .mstrchkNm2 : blnChk = .mblnchkNm2_Chk
                    Case 3 : blnFlag = .mblnchkNm3Flag : intX = .mintchkNm3_X : intY = .mintchkNm3_Y : strNm = .mstrchkNm3 : blnChk = .mblnchkNm3_Chk
                    Case 4 : blnFlag = .mblnchkNm4Flag : intX = .mintchkNm4_X : intY = .mintchkNm4_Y : strNm = .mstrchkNm4 : blnChk = .mblnchkNm4_Chk
                    Case 5 : blnFlag = .mblnchkNm5Flag : intX = .mintchkNm5_X : intY = .mintchkNm5_Y : strNm = .mstrchkNm5 : blnChk = .mblnchkNm5_Chk
                    Case 6 : blnFlag = .mblnchkNm6Flag : intX = .mintchkNm6_X : intY = .mintchkNm6_Y : strNm = .mstrchkNm6 : blnChk = .mblnchkNm6_Chk
                End Select
            End With
        End Sub
#End Region

#Region "入力欄のイベント"
        Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Got(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub btnList_Enter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Got(CInt(CType(sender, Control).Tag))
            ' Puts focus back after the host has handled Got; see subFocus_Back.
            subFocus_Back()
        End Sub

        'ウィンドウマネージャーがないと、Mono はモーダル画面を閉じてもキー入力をこの画面に戻さないため、入力中の欄に置き直す
        Private Sub subFocus_Back()
            Dim ctl As Control = Me.ActiveControl
            ' Walks nested containers down to the innermost active control, so a field inside a
            ' user control gets focus, not its container.
            Do While TypeOf ctl Is ContainerControl AndAlso CType(ctl, ContainerControl).ActiveControl IsNot Nothing
                ctl = CType(ctl, ContainerControl).ActiveControl
            Loop
            If ctl IsNot Nothing AndAlso Not ctl.Focused Then ctl.Focus()
        End Sub

        Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' During the build and at load this suppresses Txtchg for the initial values.
            If mblnSet Then Exit Sub
            RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
            Dim txt As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
            Dim intCd As Integer = CInt(txt.Tag)
            ' The item index comes from the Tag: 13 or 14 both give item 7.
            Dim intI As Integer = (intCd + 1) \ 2
            Dim strWork As String

            'yyyyMMdd の入力は yyyy/MM/dd で表示
            If mblnChkItem(intI) AndAlso gudt項目Data(intI).mintNoteFlag = 2 Then
                strWork = Replace(txt.Text.Trim, "/", "")
                ' Only exactly eight digits, once slashes are removed, are reformatted. Any other
                ' input is left for validation to reject.
                If strWork Like "########" Then
                    txt.Text = Format(CLng(strWork), "0000/00/00")
                End If
            End If
            ' Validation runs before Lost is raised, so the host's Lost handler already sees
            ' mblnERR_On for this field.
            sub入力チェック(intI)
            RaiseEvent Frmプリント範囲_Lost(intCd)
        End Sub

        'Enter キー: 入力確定を知らせて次の項目へ
        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            Dim ctl As Control = Me.ActiveControl
            ' Applies only to controls placed directly on the form. Enter inside group boxes or
            ' the panels gets default handling.
            If keyData = Keys.Enter AndAlso ctl IsNot Nothing AndAlso ctl.Parent Is Me Then
                If TypeOf ctl Is NnsTextBox.NnsTextBox Then
                    RaiseEvent Frmプリント範囲_TxtIn(CInt(ctl.Tag))
                    ' Moves forward through tab stops and nested controls and wraps around, so
                    ' Enter on the last field goes to the first.
                    Me.SelectNextControl(ctl, True, True, True, True)
                    Return True
                ElseIf TypeOf ctl Is Button Then
                    Me.SelectNextControl(ctl, True, True, True, True)
                    Return True
                End If
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        'マスター参照: 項目の Home が 3 店舗 5 部門 9 メーカー 14 担当者 1300+m 名称 のとき
        Private Sub txt_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            Dim txt As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
            ' Recovers the item from the field's Tag.
            Dim intI As Integer = (CInt(txt.Tag) + 1) \ 2
            Dim intHome As Integer = gudt項目Data(intI).mintHome
            ' Fixed, hidden and free-selection items ignore a double-click.
            If Not mblnChkItem(intI) Then Exit Sub
            ' Here name-master homes count only from 1301 to 1399. Values of 1300 or 1400 and
            ' above open nothing.
            If intHome = 3 OrElse intHome = 5 OrElse intHome = 9 OrElse intHome = 14 OrElse (intHome > 1300 AndAlso intHome < 1400) Then
                gFrmMs_Get.mcnnMate = mcnnMate
                gFrmMs_Get.mintHome = intHome
                If gFrmMs_Get.ShowDialog() = DialogResult.OK Then
                    ' The chosen code replaces the text in "#0" format. The text change raises
                    ' Txtchg to the host.
                    txt.Text = Format(gFrmMs_Get.mlngCD, "#0")
                End If
                subFocus_Back()
            End If
        End Sub

        Private Sub box_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' A Tag of 32 is radio group 1, slot 2, and raises Rbn1Chg(2).
            Dim intTag As Integer = CInt(CType(sender, Control).Tag)
            Dim intN As Integer = intTag Mod 10
            If mblnSet Then Exit Sub
            Select Case intTag \ 10
                Case 1 : RaiseEvent Frmプリント範囲_Chk1Chg(intN)
                Case 2 : RaiseEvent Frmプリント範囲_Chk2chg(intN)
                Case Else
                    'ラジオは選ばれた側だけ知らせる
                    If Not CType(sender, RadioButton).Checked Then Exit Sub
                    Select Case intTag \ 10
                        Case 3 : RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
                        Case 4 : RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
                        Case 5 : RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
                    End Select
            End Select
        End Sub
#End Region

#Region "入力チェック"
        ''' <summary>
        ''' 離れた項目(0 はなし)と全項目を調べ、誤りがあればその項目の Memo1 を出して mblnERR_On を立てる。
        ''' 全項目が正しくなれば mblnERR_On を下ろしてガイドを消す。
        ''' </summary>
        Private Sub sub入力チェック(ByVal intLeave As Integer)
            Dim intI As Integer
            Dim intErr As Integer = 0
            ' The item just left is checked first, so its guide wins over errors in earlier items.
            ' For 0, mblnChkItem(0) is False and the item passes.
            If Not fnc項目チェック(intLeave) Then intErr = intLeave
            For intI = 1 To mint項目Max
                ' After that, the first failing item in order 1 to 23 supplies the guide.
                If intErr = 0 AndAlso Not fnc項目チェック(intI) Then intErr = intI
            Next
            If intErr > 0 Then
                mblnERR_On = True
                CntFP.mcntFPstrMsg = gudt項目Data(intErr).mstrMemo1.Trim
                CntFP.cntsubFP_Disp(5)
            ElseIf mblnERR_On Then
                mblnERR_On = False
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            End If
        End Sub

        Private Function fnc項目チェック(ByVal intI As Integer) As Boolean
            Dim lngFrom As Long
            Dim lngTo As Long
            If Not mblnChkItem(intI) Then Return True
            With gudt項目Data(intI)
                If intI = 16 Then
                    '品番は文字列の大小
                    Return .mintToTxtFlag <> 1 OrElse String.CompareOrdinal(mtxtFrom(intI).Text.Trim, mtxtTo(intI).Text.Trim) <= 0
                End If
                If Not fnc値チェック(intI, mtxtFrom(intI).Text, lngFrom) Then Return False
                ' Without a To field only From is checked. With one, equal values pass.
                If .mintToTxtFlag <> 1 Then Return True
                If Not fnc値チェック(intI, mtxtTo(intI).Text, lngTo) Then Return False
                Return lngFrom <= lngTo
            End With
        End Function

        '数字で InitFrom-InitTo の内、日付は実在する日(範囲の端の値はそのまま可)
        Private Function fnc値チェック(ByVal intI As Integer, ByVal strVal As String, ByRef lngVal As Long) As Boolean
            Dim datWork As Date
            With gudt項目Data(intI)
                strVal = strVal.Trim
                If .mintNoteFlag = 2 Then strVal = Replace(strVal, "/", "")
                ' NumberStyles.None rejects signs, spaces left inside and separators. An empty
                ' field fails.
                If Not Long.TryParse(strVal, System.Globalization.NumberStyles.None, Nothing, lngVal) Then Return False
                If lngVal < .mlngInitFrom OrElse lngVal > .mlngInitTo Then Return False
                ' The bounds themselves skip the date check, so range ends that are not real dates
                ' are still accepted.
                If .mintNoteFlag = 2 AndAlso lngVal <> .mlngInitFrom AndAlso lngVal <> .mlngInitTo Then
                    ' The date must be exactly eight digits that parse as yyyyMMdd in the
                    ' invariant culture.
                    Return strVal.Length = 8 AndAlso Date.TryParseExact(strVal, "yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture,
                                                                        System.Globalization.DateTimeStyles.None, datWork)
                End If
            End With
            Return True
        End Function
#End Region

#Region "ファンクションキー"
        Public Sub subFkey_Function()
            Dim intI As Integer
            ' Copies all 24 flags, and display mode 1 redraws the keys.
            For intI = 1 To 24
                CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        'F1-F12 = 1-12、Shift+F1-F12 = 13-24
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim intN As Integer
            MyBase.OnKeyDown(e)
            If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 AndAlso Not e.Alt AndAlso Not e.Control Then
                ' F1 to F12 are consecutive in Keys. F5 gives 5 and Shift+F5 gives 17.
                intN = e.KeyCode - Keys.F1 + 1
                If e.Shift Then intN += 12
                ' Handled keeps the key from reaching the focused field.
                e.Handled = True
                subFkey_Go(intN)
            End If
        End Sub

        Private Sub CntFP_FkeyClick(ByVal n As Integer)
            subFkey_Go(n)
        End Sub

        Private Sub subFkey_Go(ByVal intN As Integer)
            ' Panel clicks outside 1 to 24 are ignored.
            If intN < 1 OrElse intN > 24 Then Exit Sub
            ' A disabled key does nothing, not even the Out event.
            If Not Fkey(intN) Then Exit Sub
            Select Case intN
                Case 3      '中止
                    mblnChk_Cancel = True
                    ' Restores the shown text and boxes. Because mblnSet is False here, these
                    ' restores raise Txtchg and box events.
                    sub初期値_Set()
                    mblnERR_On = False
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                    ' If no field is a tab stop, focus stays where it is.
                    If mctlFirst IsNot Nothing Then mctlFirst.Focus()
                Case 13     '担当者
                    gFrmMs_Get.mcnnMate = mcnnMate
                    gFrmMs_Get.mintHome = 14
                    If gFrmMs_Get.ShowDialog() = DialogResult.OK Then
                        glngIni担当者 = gFrmMs_Get.mlngCD
                        ' Header slot 8 shows the chosen code.
                        CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "#0")
                        CntHP.mcntHP_Disp()
                    End If
                Case Else
                    '入力中の欄は離れていないので、ここで全項目を調べ直す
                    sub入力チェック(0)
            End Select
            ' Raised for every enabled key after the form's own handling, including F3 and 13.
            RaiseEvent Frmプリント範囲_Out(intN)
            'Mono の MessageBox は閉じてもオーナーを残し、そのファイナライザーが別スレッドから本画面を組み直して落ちるため外す
            For Each frm As Form In Me.OwnedForms
                ' Only hidden owned forms are detached. Visible ones keep this form as their
                ' owner.
                If Not frm.Visible Then frm.Owner = Nothing
            Next
            subFocus_Back()
        End Sub

        Private Sub sub初期値_Set()
            Dim intI As Integer
            For intI = 1 To mint項目Max
                mtxtFrom(intI).Text = mstrInitFromText(intI)
                mtxtTo(intI).Text = mstrInitToText(intI)
            Next
            subBox_Set_All()
        End Sub
#End Region

#Region "自由選択"
        Public Sub Sub店舗自由選択()
            gFrm店舗選択.mcnnMate = mcnnMate
            ' Each selection screen is created once per form, so its state carries over between
            ' calls.
            gFrm店舗選択.ShowDialog()
        End Sub

        Public Sub Sub部門自由選択()
            gFrm部門選択.mcnnMate = mcnnMate
            gFrm部門選択.ShowDialog()
        End Sub

        Public Sub Subメーカー自由選択()
            gFrmメーカー選択.mcnnMate = mcnnMate
            gFrmメーカー選択.ShowDialog()
        End Sub

        Public Sub Sub季節自由選択()
            gFrm季節選択.mcnnMate = mcnnMate
            gFrm季節選択.ShowDialog()
        End Sub
#End Region

#Region "名称取得"
        Public Function fncTenpo_Nm_Get(ByVal cd As Integer) As String
            ' Every lookup returns "" when there is no row or the name is NULL.
            Return fncNm_Get("SELECT NM FROM TENPO WHERE KAISYA = :KAISYA AND CD = :CD", cd, Nothing)
        End Function

        Public Function fncBumon_Nm_Get(ByVal cd As Integer) As String
            Return fncNm_Get("SELECT NM FROM BUMON WHERE KAISYA = :KAISYA AND CD = :CD", cd, Nothing)
        End Function

        Public Function fncHINBAN_Nm_Get(ByVal maker As Integer, ByVal hinban As String) As String
            ' The item-number lookup reuses :CD for the MAKER column.
            Return fncNm_Get("SELECT NM FROM HINBAN WHERE KAISYA = :KAISYA AND MAKER = :CD AND HINBAN = :HINBAN", maker, hinban)
        End Function

        Private Function fncNm_Get(ByVal strSQL As String, ByVal intCd As Integer, ByVal strHinban As String) As String
            Dim objNm As Object
            Using cmd As New OracleCommand(strSQL, mcnnMate)
                cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
                cmd.Parameters.AddWithValue("CD", intCd)
                ' Only the item-number lookup passes a HINBAN value. Nothing means a query with
                ' two parameters.
                If strHinban IsNot Nothing Then cmd.Parameters.AddWithValue("HINBAN", strHinban)
                objNm = cmd.ExecuteScalar()
            End Using
            If objNm Is Nothing OrElse IsDBNull(objNm) Then Return ""
            Return CStr(objNm)
        End Function
#End Region

    End Class

End Namespace
