' Builds and outputs a stock list of products per store. Main starts this form. Load connects the
' common class and database, copies the settings, and turns the screen-definition XML into the
' shared item, check-box, radio and report-header tables. Shown configures the print-range dialog,
' routes its events back to handlers here, and shows it modally. Function keys reach
' gFrmプリント範囲_Out, which selects products from SYOHN and rewrites this terminal's work rows. It
' then merges two summary-form passes into gdtbMain, keyed by store and product code. The result
' is displayed, printed, saved as PDF or written to CSV. Most state is shared through globals such
' as gobjCommDB, gdtbMain and gudt項目Data.
Imports cntFkeyPanel86.cntFkeyPanel
Imports cntHaedPanel86.cntHaedPanel
Imports ActiveReports
Imports ActiveReports.Viewer
Imports ActiveReports.PdfExport
Imports System.Data.OracleClient

Public Class mFrmSK3005

#Region "プライベート変数定義"
    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed closes mcnnMate only in that
    ''' case, so a connection that was already open is left as it was.
    ''' </summary>
    Private mblnDBOpen As Boolean '画面内でDBをオープンし場合のT/F
#End Region

    ''' <summary>
    ''' メイン処理開始
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> Public Shared Sub Main()
        ' Application.Run blocks until this form closes. Shown keeps the print-range dialog modal
        ' and closes this form when the dialog returns, so the program lifetime follows the
        ' dialog.
        Dim objFrmMain As New mFrmSK3005
        System.Windows.Forms.Application.Run(objFrmMain)
    End Sub

    ''' <summary>
    ''' Copies the operator, operator level and last CSV write path back into the XML settings
    ''' object before psb共通終了 runs. The CSV path is the one subＣＳＶ書出処理 updates after a successful
    ''' write. The shared objects are released afterwards.
    ''' </summary>
    Private Sub mFrmSK3005_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '終了処理
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "####0")
        ' Format with "0" turns the level into plain digits, for example 3 becomes "3". The
        ' operator line above uses "####0", so 0 is still written as "0" rather than an empty
        ' string.
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        ' Runs after the settings values are copied, so whatever the common shutdown does with
        ' Xml初期設定 sees the updated operator and path.
        gobjCommDB.psb共通終了()
        'DBのクローズ
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' Clears the global references only after the connection close above, because gobjCommDB
        ' is still needed to reach mcnnMate.
        gobjCommDB = Nothing                            '共通クラス
        gobjTENPO = Nothing                             '店舗マスター用クラス
        gobjBUMON = Nothing                             '部門マスター用クラス
        gobjTANTO = Nothing                             '担当者マスター用クラス
        gobjSYSTM = Nothing                             'システムマスター用クラス
        gobjSNAME = Nothing                             '名称マスター用クラス
        gobjSYOHN = Nothing                             '商品マスター
        gobjTANAKAN = Nothing                           '棚卸しワーク用クラス

        gFrmMs_Get = Nothing                            'マスター参照用Form
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub

    ''' <summary>
    ''' Startup order matters. The common class gets the program path before pfc共通開始, and the
    ''' database must be open before the master classes receive the connection. Command() is
    ''' captured before subXml_画面定義_Read, because that method's conversion step parses mstrCommand.
    ''' The main table schema is built last.
    ''' </summary>
    Private Sub mFrmSK3005_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'SK3005の開始共通処理
        ''プログラムパスの取得
        gstrAPL_PATH = Application.StartupPath
        ''共通クラスへの移送
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' If common start-up fails, the user sees a message and End stops the program immediately;
        ' nothing after this point runs.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        'データベースのオープン
        If mcnnMate.State = ConnectionState.Closed Then
            ' When the global connection is closed, the common class opens its own and the form
            ' adopts it. Otherwise the existing open connection is handed to the common class, so
            ' both always share one connection object.
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            'フォーム終了時にデータベースをクロースをするため
            'フォーム内でオープンしたフラグを立てる
            mcnnMate = gobjCommDB.mcnnMate
            ' Marks ownership of the connection so FormClosed knows to close it.
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            ' The connection belongs to whoever opened it earlier, so FormClosed leaves it open.
            mblnDBOpen = False
        End If
        'Dimされているクラスとデータベースをリンク
        gobjTENPO.mcnnMate = gobjCommDB.mcnnMate        '店舗マスター用クラス
        ' Every master class and helper form queries through this single connection.
        ' FncTANAKAN_Set later starts its transaction on the same mcnnMate.
        gobjBUMON.mcnnMate = gobjCommDB.mcnnMate        '部門マスター用クラス
        gobjTANTO.mcnnMate = gobjCommDB.mcnnMate        '担当者マスター用クラス
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate        '名称マスター用クラス
        gobjSYSTM.mcnnMate = gobjCommDB.mcnnMate        'システムマスター用クラス
        gobjSYOHN.mcnnMate = gobjCommDB.mcnnMate        '商品マスター用クラス
        gobjTANAKAN.mcnnMate = gobjCommDB.mcnnMate      '棚卸しワーク用クラス
        gobjmaker.mcnnMate = gobjCommDB.mcnnMate        'メーカーマスター用クラス

        ' The reference form, the summary form and the print-range dialog get the same connection.
        ' The summary form is the one whose output tables subプリント実行処理 merges into gdtbMain.
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate           'マスター参照用Form
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate         '日別処理結果Form
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate     '日別処理結果Form

        ' The master classes also receive the common class object, for shared services such as
        ' messages and logging.
        gobjTENPO.mobjcommDB = gobjCommDB               '店舗マスター用クラス
        gobjBUMON.mobjcommDB = gobjCommDB               '部門マスター用クラス
        gobjTANTO.mobjcommDB = gobjCommDB               '担当者マスター用クラス
        gobjSNAME.mobjcommDB = gobjCommDB               '名称マスター用クラス
        gobjSYSTM.mobjcommDB = gobjCommDB               'システムマスター用クラス
        gobjSYOHN.mcnnMate = gobjCommDB.mcnnMate        '商品マスター用クラス
        gobjTANAKAN.mcnnMate = gobjCommDB.mcnnMate      '棚卸しワーク用クラス
        gobjmaker.mcnnMate = gobjCommDB.mcnnMate        'メーカーマスター用クラス
        ' The print-range dialog gets the common class too; the exit key later sets a log flag
        ' through it.
        gFrmプリント範囲.gobjCommDB = gobjCommDB      'メニュー用

        ' Reads the current date and time through the common class; they are kept as the program
        ' start stamp.
        gobjCommDB.pfcGetSysdate()         '日付の取得
        gintSTART_Date = gobjCommDB.mintSYSDATE         'ログ済み
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time    'ログ済み

        ' Copies every XML setting into globals. Later code reads only these globals, for example
        ' gintIni処理店舗 in sub範囲指定_Free and gintIni下代表示 in the CSV writer.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH

        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        ' Both selectors default to 0, meaning names are looked up in the name master. They stay 0
        ' when the lookups below find no entry.
        gintColor_Select = 0
        gintSize_Select = 0
        Dim objSNAME As clsSNAME.mclsSNAME
        objSNAME = gobjSNAME
        '  名称マスターよりカラーの選択方法を取得
        With objSNAME
            ' Looks up the name-master entry with main key 999 and sub key 49 for this company.
            ' Its VALUE1 becomes gintColor_Select, which subMain_Insert tests for 0 to decide
            ' between a name-master lookup and the product's own color text.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 49
            If .fncその他名_get = True Then
                ' Convert.ToInt32 rounds a decimal to the nearest integer, with ties going to the
                ' even value, so a stored 1 gives 1 and 0.5 gives 0.
                gintColor_Select = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        objSNAME = Nothing

        Dim objSNAME1 As clsSNAME.mclsSNAME
        objSNAME1 = gobjSNAME
        '  名称マスターよりサイズの選択方法を取得
        With objSNAME1
            ' Same lookup with sub key 50; the result drives the size column in subMain_Insert the
            ' same way the color selector drives the color column.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 50
            If .fncその他名_get = True Then
                gintSize_Select = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        objSNAME1 = Nothing

        'Command取得
        mstrCommand = Command()

        ' Must follow the Command() capture above: the conversion it ends with splits mstrCommand
        ' into gudtCommandData, which subCommand_処理 reads during Shown.
        subXml_画面定義_Read()

        'システムマスターへのアクセス
        gobjSYSTM.subシステム_Clear_All()
        ' The system master supplies the period start and closing day. subプリント実行処理 passes both to
        ' the date manager before it derives the month start used by the first summary pass.
        With gobjSYSTM
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            .fncシステム_get()                             'システムマスタのデータを所得
            gint期首 = gobjSYSTM.mudtSYSTM(0).mintHAJIME
            gint締日 = gobjSYSTM.mudtSYSTM(0).mintSIME

        End With

        ' Creates the main table columns and primary key once, so Rows.Find works in
        ' subRowData_Syori_SUB.
        subMainDataTable_Set()

    End Sub

    ''' <summary>
    ''' Prepares the print-range dialog and shows it modally. The dialog's events are wired to the
    ''' Public handlers in this form. It receives copies of the definition tables loaded in Load,
    ''' gets its header and function keys set up, and has its radio selection applied from the
    ''' command line. This form is closed after the dialog returns.
    ''' </summary>
    Private Sub FrmSK3005_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Dim intCnt As Integer

        ' Events are attached before ShowDialog so the dialog's first Shown or display-new event
        ' already reaches the handlers here. gFrmプリント範囲_Out is the handler that does all the real
        ' work.
        With gFrmプリント範囲
            'イベントをセット
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            '標準設定
            .mstr画面定義_File = mstr画面定義_File

            'Command項目Dataの作成
            ReDim .gudtCommandData(gudtCommandData.Length)
            ' The dialog's array field is set to the same array as the global, so later changes
            ' made through either name are visible to both.
            .gudtCommandData = gudtCommandData

            'チェックボックス項目
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            'ラジオボックス項目
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            '項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            'ヘッダータイトルのセット
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            '画面オン表示
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' A non-blank printer name in the screen definition is shown in header slot 11;
            ' otherwise that slot keeps whatever mcntHP_Init set.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()

            'ボタンタイトルのセット
            .CntFP.mcntFP_Init()

            '左ボタン
            '　初期設定
            .CntFP.mcntFPintF_FUNC(0) = True
            ' Slots 1 to 12 are set as the left group and slots 13 to 24 as the right group. Each
            ' slot has an enable flag, a label, a caption and two colors.
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
            .CntFP.mcntFPcolFColor(3) = System.Drawing.Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            ''右ボタン
            ''　初期設定
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(13) = System.Drawing.Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(17) = System.Drawing.Color.Black

            ' Copies the 24 enable flags from the panel to the dialog's Fkey array, so the panel
            ' state and Fkey agree before the first display.
            For intCnt = 1 To 24
                .Fkey(intCnt) = .CntFP.mcntFPintF_FUNC(intCnt)
            Next

            .CntFP.cntsubFP_Disp(1)

            '画面初期設定
            .mblnChk_Cancel = False
            '画面にユーザーID、ユーザー名のセット
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "#0")
            .CntHP.mcntHP_Disp()

            'ボタン初期設定
            .Fkey(1) = True     '終了
            ' After the panel is drawn, Fkey is set true for all eight configured keys, including
            ' 3, 13 and 17 whose panel flags were false. subFkey_Function then applies the final
            ' Fkey values.
            .Fkey(3) = True     '中止
            .Fkey(5) = True     '表示
            .Fkey(6) = True     '即印字
            .Fkey(7) = True     'PDF出力
            .Fkey(8) = True     'CSV出力
            .Fkey(13) = True    '担当者
            .Fkey(17) = True    '設定
            .subFkey_Function()

            ''初期チェックボックス設定
            .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
            ' Both options of check group 1 start checked. subプリント実行処理 reads these as chk1_1 and
            ' chk1_2, so by default each product gets a row per store and a store-total row.
            .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True

            'Command処理の実行
            subCommand_処理()

            'プリント範囲画面オン
            .ShowDialog()

            ' Mono does not close a disabled form.
            Me.Enabled = True
            Me.Close()
        End With

    End Sub

    ''' <summary>
    ''' Pre-selects an option in radio group 2 from the first command-line field, and only when that
    ''' group's Flag is 1. Values 1 to 6 pick the matching option. A missing, non-numeric, zero or
    ''' larger value picks option 6. For example, the command "3,..." checks option 3.
    ''' </summary>
    Private Sub subCommand_処理()
        Dim Index As Integer
        Dim objFrmプリント範囲 As Frmプリント範囲.mFrmプリント範囲

        objFrmプリント範囲 = gFrmプリント範囲

        ' Radio group 2 is the one built from Xmlラジオ2. Its default Flag is 0, so with the default
        ' definition this method changes nothing.
        Index = 2
        If objFrmプリント範囲.gudtラジオボックス項目Data(Index).mintFlag = 1 Then           '処理対象である場合
            ' For strings, VB treats Nothing and "" as equal. An empty command line splits into
            ' one empty field, so it takes this branch and selects option 6.
            If gudtCommandData(1).mstrCommand = Nothing Then '委託を設定してください。 ０－９
                objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm6_Chk = True
            Else
                If Not IsNumeric(gudtCommandData(1).mstrCommand) Then
                    objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrCommand) = 0 Then
                    objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm6_Chk = True
                Else
                    ' Reached only with a non-zero numeric value. Case Else covers negatives and
                    ' values above 6, which also fall back to option 6.
                    Select Case CInt(gudtCommandData(1).mstrCommand)
                        Case 1 : objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm1_Chk = True : Exit Select
                        Case 2 : objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm2_Chk = True : Exit Select
                        Case 3 : objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm3_Chk = True : Exit Select
                        Case 4 : objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm4_Chk = True : Exit Select
                        Case 5 : objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm5_Chk = True : Exit Select
                        Case 6 : objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm6_Chk = True : Exit Select
                        Case Else : objFrmプリント範囲.gudtラジオボックス項目Data(Index).mblnchkNm6_Chk = True
                    End Select
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stores up to five comma-separated command-line fields into gudtCommandData slots 1 to 5, in
    ''' order; extra fields are ignored. Slot 1 is the only one this file reads afterwards.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim intI As Integer

        ' GetUpperBound limits the loop to the fields actually present, so a short command line
        ' fills only the first slots and leaves the rest unchanged.
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0 : gudtCommandData(1).mstrCommand = strData(0) '委託
                Case 1 : gudtCommandData(2).mstrCommand = strData(1) 'レポート
                Case 2 : gudtCommandData(3).mstrCommand = strData(2) 'レジ番号
                Case 3 : gudtCommandData(4).mstrCommand = strData(3) '棚番号
                Case 4 : gudtCommandData(5).mstrCommand = strData(4) '明細
            End Select
        Next

    End Sub

#Region "Xml定義関連と変換処理"
    ''' <summary>
    ''' In-memory form of the screen-definition XML file. Every member is one comma-separated record
    ''' whose first field is a placeholder that the converters skip, so real data starts at index 1.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure

#Region "変数定義"
    '画面定義関連
    Private mstr画面定義_File As String = "\INI\SK3005_在庫リスト.xml"
    ''' <summary>
    ''' Full path of the definition file: the program start-up path joined with mstr画面定義_File. It is
    ''' set in subXml_画面定義_Read before either the read or the write uses it.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The definition file is read and written as Shift_JIS, so the Japanese captions round-trip in
    ''' one encoding.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Public so other code can read values such as the printer name; Shown uses Xmlプリンター for the
    ''' header.
    ''' </summary>
    Public mXml画面定義 As XmlData

    ''' <summary>
    ''' One serializer for XmlData is reused for both the read and the default write.
    ''' </summary>
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
#End Region

    ''' <summary>
    ''' Loads the definition file if it exists; otherwise writes a default file first. Either way,
    ''' the strings are then converted into the shared tables. Any failure while deserializing or
    ''' converting shows message 90 and closes the form.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        If System.IO.File.Exists(mstrXml画面定義_File) Then
            Dim Reader As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' The catch block also covers the conversion below. A malformed record, for
                ' example a non-numeric Flag, lands there even when the XML itself parsed.
                mXml画面定義 = CType(serializer.Deserialize(Reader), XmlData)
                Reader.Close()
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Reader.Close()
                Me.Close()
            End Try
        Else
            ' The default-writing path does not call the conversion itself, so it is called
            ' explicitly afterwards.
            subXML_NoFile()
            subXml_to_項目Data()
        End If
    End Sub

    ''' <summary>
    ''' Fills every record with the built-in layout and saves it, so the next start reads the same
    ''' values from the file. The writer's False argument replaces any existing file rather than
    ''' appending.
    ''' </summary>
    Private Sub subXML_NoFile()
        ' A column legend for the item records below, field by field. subXml_to_項目Data never
        ' converts this record.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        '帳票タイトル
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,在 庫 リ ス ト                             ,                  ,"
        '変更項目
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0010,003,0220,0125,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0175,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,対象日付*:     ,0001,001,0220,0175,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000007,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0234,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0286,0000,0000,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        ' Worked example of an item record: Flag 10, Key 6, position 220/258, Index 4, TabStop 1,
        ' Home 5, Order 1. The range is 0 to 9999, with a 4-byte maximum and CopyFlag 1. Because
        ' Flag is not 1, ToTxtFlag is stored as 0 and sub範囲指定_Free builds an IN list for this
        ' item.
        mXml画面定義.Xml部門 = "Dummy,アイテム*:  　 ,0010,006,0220,0258,0004,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,アイテムを設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0010,008,0220,0208,0003,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0498,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託   :     　,0001,019,0220,0390,0007,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0582,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' The product-number range is text: an empty From and "zzzzzzzzzzzzzzz" as To.
        ' sub各項目定義変換処理 therefore keeps index 16 as trimmed strings; CLng would reject both values.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0010,021,0220,0340,0006,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0001,001,0220,0308,0005,0001,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,001,0220,0436,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        ' Check-box record layout: Flag, group caption, group X, Y, width and height, then six
        ' repeats of enable flag, X, Y and caption. Here option 1 is per store and option 2 is
        ' store total.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = "Dummy,1,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        mXml画面定義.Xmlラジオ1 = "　Dummy,0,プリント明細,220,480,590,062,1,152,024,部門別  ,1,388,024,分類別  ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Radio group 2 lists six period options. Their order is the order subCommand_処理 maps
        ' values 1 to 6 onto.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,220,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,期間指定    ,220,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"


        '帳票タイトル行
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ブランド,アイテム,品　番,ｶﾗｰ,ｻｲｽﾞ,ｷｾﾂ,商品ｺｰﾄﾞ,商品名称,売価,原価,在庫数,売価在庫,原価在庫,売上数,仕入日,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        'プリンター
        mXml画面定義.Xmlプリンター = "FinePrint 2000"

        ' Writing needs mstrXml画面定義_File, which subXml_画面定義_Read sets before calling this method.
        Dim Writer As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(Writer, mXml画面定義)
        Writer.Close()
    End Sub

    ''' <summary>
    ''' Splits each definition record on commas and hands the fields to the matching converter at a
    ''' fixed index. Items use 0 to 23, check boxes 1 and 2, radio groups 1 to 3 and report headers
    ''' 1 to 4. The command line is converted last.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        '大項目としての定義変換処理
        gudt項目Data(0).mintHome = 14

        'タイトル定義変換処理

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        ' Index 0 is the title row. Its Memo1 becomes the report title, and its Flag decides
        ' whether Fnc対象の取得_Main loads product rows into the main table.
        sub各項目定義変換処理(strData, 0)

        '店舗
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)
        '年月
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)
        '日付
        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)
        '大分類
        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, 4)
        '分類
        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, 5)
        '部門
        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, 6)
        '仕入先
        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 7)
        'メーカー
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, 8)
        '商品
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 9)
        '得意先
        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, 10)
        '担当者
        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, 11)
        'クラス
        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, 12)
        '委託
        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, 13)
        'レポート
        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, 14)
        'レジ
        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, 15)
        '品番
        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, 16)
        'カラー
        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, 17)
        'サイズ
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, 18)
        '季節
        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, 19)

        '年月日
        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, 20)
        '年月日２
        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, 21)
        '年月日３
        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, 22)
        '年月日４
        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, 23)


        'チェックボックス定義変換処理
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Check-box and radio records need at least 31 fields, because the converters read indexes
        ' 1 to 30.
        subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, 2)
        'ラジオボックス定義変換処理
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, 3)
        ''帳票ヘッダー定義変換処理
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Four header rows go into report-header slots 1 to 4; each record must split into at
        ' least 31 fields.
        sub帳票ヘッダー項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 4)


        'プリンター
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'Command定義の変換処理
        strData = Split(mstrCommand, ",")
        ' Runs last because mstrCommand has already been captured in Load by this point.
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Copies fields 1 to 30 of one header record into HeaderNm1 to HeaderNm30 of the given slot. A
    ''' record with fewer than 31 fields raises IndexOutOfRangeException at the first missing index.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)
    End Sub

    ''' <summary>
    ''' Converts one check-box record: group Flag, caption and bounds, then four fields per option
    ''' for six options. CBool accepts "1" and "0", which is how the enable flags are written.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudtチェックボックス項目Data(intI).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(intI).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(intI).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(intI).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(intI).mintSizeHeight = CInt(strData(6))
        gudtチェックボックス項目Data(intI).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(intI).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(intI).mintchkNm1_Y = CInt(strData(9))
        gudtチェックボックス項目Data(intI).mstrchkNm1 = strData(10)
        gudtチェックボックス項目Data(intI).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(intI).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(intI).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(intI).mstrchkNm2 = strData(14)
        gudtチェックボックス項目Data(intI).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(intI).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(intI).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(intI).mstrchkNm3 = strData(18)
        gudtチェックボックス項目Data(intI).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(intI).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(intI).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(intI).mstrchkNm4 = strData(22)
        gudtチェックボックス項目Data(intI).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(intI).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(intI).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(intI).mstrchkNm5 = strData(26)
        gudtチェックボックス項目Data(intI).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(intI).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(intI).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(intI).mstrchkNm6 = strData(30)
    End Sub

    ''' <summary>
    ''' Same field layout as the check-box converter, written into the radio table. The group Flag
    ''' read here is what subCommand_処理 tests for 1.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudtラジオボックス項目Data(intI).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(intI).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(intI).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(intI).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(intI).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(intI).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(intI).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(intI).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(intI).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(intI).mstrchkNm1 = strData(10)
        gudtラジオボックス項目Data(intI).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(intI).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(intI).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(intI).mstrchkNm2 = strData(14)
        gudtラジオボックス項目Data(intI).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(intI).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(intI).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(intI).mstrchkNm3 = strData(18)
        gudtラジオボックス項目Data(intI).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(intI).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(intI).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(intI).mstrchkNm4 = strData(22)
        gudtラジオボックス項目Data(intI).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(intI).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(intI).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(intI).mstrchkNm5 = strData(26)
        gudtラジオボックス項目Data(intI).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(intI).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(intI).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(intI).mstrchkNm6 = strData(30)
    End Sub

    ''' <summary>
    ''' Converts one item record by fixed field index. Fields 13 and 14 are the initial range, kept
    ''' as text only for item 16 and as Long for every other item. The Flag read here decides both
    ''' the ToTxtFlag handling below and which WHERE form sub範囲指定_Free builds.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudt項目Data(intI).mstrName = strData(1)
        gudt項目Data(intI).mintFlag = CInt(strData(2))
        gudt項目Data(intI).mintKey = CInt(strData(3))
        gudt項目Data(intI).mintPosX = CInt(strData(4))
        gudt項目Data(intI).mintPosY = CInt(strData(5))
        gudt項目Data(intI).mintIndex = CInt(strData(6))
        gudt項目Data(intI).mintTabStop = CInt(strData(7))
        gudt項目Data(intI).mintHome = CInt(strData(8))
        gudt項目Data(intI).mintOrder = CInt(strData(9))
        gudt項目Data(intI).mintNoteFlag = CInt(strData(10))
        gudt項目Data(intI).mstrNoteContents = strData(11)
        ' ToTxtFlag is honoured only for items whose Flag is exactly 1; any other Flag, such as
        ' 10, forces it to 0.
        If gudt項目Data(intI).mintFlag = 1 Then
            gudt項目Data(intI).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(intI).mintToTxtFlag = 0
        End If
        '品番は文字列で範囲を保持
        If intI = 16 Then
            ' Trimming removes the padding in the fixed-width default, so the blank From becomes
            ' an empty string.
            gudt項目Data(intI).mstrInitFrom = strData(13).Trim
            gudt項目Data(intI).mstrInitTo = strData(14).Trim
        Else
            ' CLng accepts the zero-padded numbers, so "0000000009999" becomes 9999.
            gudt項目Data(intI).mlngInitFrom = CLng(strData(13))
            gudt項目Data(intI).mlngInitTo = CLng(strData(14))
        End If
        gudt項目Data(intI).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(intI).mintCopyFlag = CInt(strData(16))
        gudt項目Data(intI).mstrMemo1 = strData(17)
        gudt項目Data(intI).mstrMemo2 = strData(18)
    End Sub

#End Region

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
        End Select
    End Sub
    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲

        End With
    End Sub

    ''' <summary>
    ''' Fills both date boxes with today's date as yyyy/MM/dd. subプリント実行処理 later strips the slashes
    ''' from txt日付From to form the 8-digit reference date. When the processing store is 99999, the
    ''' free store selection opens immediately.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()

        With gFrmプリント範囲
            .txt日付From.Text = Format(Now, "yyyy/MM/dd")
            .txt日付To.Text = Format(Now, "yyyy/MM/dd")
            If gintIni処理店舗 = 99999 Then
                .txt日付From.Focus()
                .Sub店舗自由選択()
            Else
                .txt日付From.Focus()
            End If
        End With

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Leaving control 26 moves focus to function key 5, unless the dialog raised its cancel flag
    ''' for this move. The flag is then cleared, so it affects only a single focus change.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        With gFrmプリント範囲
            If gFrmプリント範囲 Is Nothing Then
                Exit Sub
            Else
                If .mblnChk_Cancel = False Then
                    Select Case e
                        Case 26
                            .CntFP.cntsubFP_Focus(5)
                    End Select
                End If
                .mblnChk_Cancel = False
            End If
        End With
    End Sub
    ''' <summary>
    ''' Opens the free selection for department (102), maker (104) or season (105) when one of those
    ''' controls gains focus. mintBakgot_e holds the last code handled, so a repeated event with the
    ''' same code is ignored. For example, 102, 102, 104 opens two dialogs.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        If mintBakgot_e = e Then
            Exit Sub
        Else
            mintBakgot_e = e
        End If

        With gFrmプリント範囲
            Select Case e
                Case 102
                    .Sub部門自由選択()
                Case 104
                    .Subメーカー自由選択()
                Case 105
                    .Sub季節自由選択()
            End Select
        End With

    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    ''' <summary>
    ''' Defines the main table once per run: the composite key TENPO + JAN, then descriptive and
    ''' quantity columns. Each column has a default, so rows whose product lookup fails still give 0
    ''' or "" to the CInt and CStr conversions in the CSV writer. Columns.Add rejects duplicate
    ''' names, so this must not run twice on the same table.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        Dim clmPK1 As DataColumn
        Dim aryclmPK(1) As DataColumn

        gdtbMain.Clear()
        '------------------------------------------------------------------------------------------------
        '仮登録
        clmPK1 = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        ' The two-column primary key lets subRowData_Syori_SUB find a row with a two-element key
        ' array holding the store and product code.
        aryclmPK(0) = clmPK1
        clmPK1 = gdtbMain.Columns.Add("JAN", GetType(Long))
        aryclmPK(1) = clmPK1

        'デフォルト値
        gdtbMain.Columns("TENPO").DefaultValue = 0
        ' Key defaults are 0; both key columns are always assigned before a row is added.
        gdtbMain.Columns("JAN").DefaultValue = 0

        'プライマリーキーの定義
        gdtbMain.PrimaryKey = aryclmPK

        gdtbMain.Columns.Add("MAKER", GetType(Integer))
        gdtbMain.Columns("MAKER").DefaultValue = 0

        gdtbMain.Columns.Add("BUMON", GetType(Integer))
        gdtbMain.Columns("BUMON").DefaultValue = 0

        gdtbMain.Columns.Add("HINBAN", GetType(String))
        gdtbMain.Columns("HINBAN").DefaultValue = ""

        gdtbMain.Columns.Add("SDATE", GetType(Integer))
        gdtbMain.Columns("SDATE").DefaultValue = 0

        gdtbMain.Columns.Add("COLOR", GetType(String))
        gdtbMain.Columns("COLOR").DefaultValue = ""

        gdtbMain.Columns.Add("SIZE", GetType(String))
        gdtbMain.Columns("SIZE").DefaultValue = ""

        gdtbMain.Columns.Add("KISETU", GetType(String))
        gdtbMain.Columns("KISETU").DefaultValue = ""

        gdtbMain.Columns.Add("NM", GetType(String))
        gdtbMain.Columns("NM").DefaultValue = ""

        gdtbMain.Columns.Add("UKIN", GetType(Decimal))
        gdtbMain.Columns("UKIN").DefaultValue = 0

        gdtbMain.Columns.Add("DKIN", GetType(Decimal))
        gdtbMain.Columns("DKIN").DefaultValue = 0

        gdtbMain.Columns.Add("ZKOSU", GetType(Decimal))
        gdtbMain.Columns("ZKOSU").DefaultValue = 0

        gdtbMain.Columns.Add("ZUKEI", GetType(Decimal))
        gdtbMain.Columns("ZUKEI").DefaultValue = 0

        gdtbMain.Columns.Add("ZDKEI", GetType(Decimal))
        gdtbMain.Columns("ZDKEI").DefaultValue = 0

        gdtbMain.Columns.Add("UKOSU", GetType(Decimal))
        gdtbMain.Columns("UKOSU").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Feeds every row of a result table into the main table with the given type. 0 adds product
    ''' rows with no quantities, 1 adds sales quantity and 2 adds stock quantity and values. Zero
    ''' rows means nothing happens.
    ''' </summary>
    Private Sub subdtbWork_To_dtbMain_Syori(ByVal intType As Integer, ByVal dtbWork As DataTable)

        Dim intI As Integer
        'データ数のセット
        Dim intDataCount As Integer = dtbWork.Rows.Count

        '処理対象の件数分レコードの見直し
        For intI = 0 To intDataCount - 1
            subRowData_Syori(intType, dtbWork.Rows(intI))
        Next

    End Sub

    ''' <summary>
    ''' Each source row is applied once under its own store when the per-store option is checked,
    ''' and once more under store 99999 when the store-total option is checked. For example, (store
    ''' 1, code X, 3) and (store 2, code X, 5) with both options give rows (1, X, 3), (2, X, 5) and
    ''' (99999, X, 8).
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal ROW_Work As DataRow)
        '店舗と商品のセット
        gItemData.intTENPO = ROW_Work("GTENPO")
        gItemData.lngJan = ROW_Work("GSYOHN")

        If gblnItemTenpo = True Then
            subRowData_Syori_SUB(intTYpe, ROW_Work)

        End If
        ' gItemData is shared state, so the store is overwritten to 99999 here after the per-store
        ' pass has already used the real store.
        If gblnAllTenpo = True Then
            gItemData.intTENPO = 99999
            subRowData_Syori_SUB(intTYpe, ROW_Work)

        End If
    End Sub

    ''' <summary>
    ''' Looks up the (store, product code) row. If there is none, it creates it and counts the
    ''' insert in mdecRec_Cnt; otherwise it adds the new quantities to the existing row.
    ''' </summary>
    Private Sub subRowData_Syori_SUB(ByVal intTYpe As Integer, ByVal ROW_Work As DataRow)

        ' Key order must match the primary key order set in subMainDataTable_Set: TENPO first, JAN
        ' second.
        Dim keys(1) As Object
        Dim rowFind As DataRow

        'Key項目の値をセット
        keys(0) = gItemData.intTENPO
        keys(1) = gItemData.lngJan
        '対象行の検索
        rowFind = gdtbMain.Rows.Find(keys)

        'メインファイルの追加処理
        If rowFind Is Nothing Then
            subMain_Insert(intTYpe, ROW_Work)
            ' This count is only provisional: subプリント実行処理 replaces it with the final row count
            ' after zero rows are removed.
            mdecRec_Cnt += 1
        Else
            subMain_Update(intTYpe, rowFind, ROW_Work)
        End If

    End Sub

    ''' <summary>
    ''' Creates a main row for the current store and code and fills it from the product master. The
    ''' product is looked up under store 0 when the row is the 99999 total. For type 1 or 2, the
    ''' source quantities are applied before the row is added, so a new row never enters the table
    ''' with missing totals.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer, ByVal ROW_work As DataRow)
        Dim intCOLONO As Integer
        Dim intSIZENO As Integer
        Dim rowAdd As DataRow

        'テーブル行の作成
        rowAdd = gdtbMain.NewRow

        rowAdd.Item("TENPO") = gItemData.intTENPO
        rowAdd.Item("JAN") = gItemData.lngJan

        With gobjSYOHN
            .sub商品_Clear_All()
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            ' Total rows use store 0 for the product lookup, because no product is stored under
            ' store 99999.
            If gItemData.intTENPO = 99999 Then
                .mudtSYOHN(0).mintTENPO = 0
            Else
                .mudtSYOHN(0).mintTENPO = gItemData.intTENPO
            End If
            .mudtSYOHN(0).mlngCD = gItemData.lngJan
            If .fnc商品_get Then
                rowAdd("MAKER") = .mudtSYOHN(0).mintMAKER
                rowAdd("BUMON") = .mudtSYOHN(0).mintBUMON
                rowAdd("HINBAN") = .mudtSYOHN(0).mstrHINBAN
                intCOLONO = .mudtSYOHN(0).mintCOLONO
                intSIZENO = .mudtSYOHN(0).mintSIZENO

                Dim objSNAME As clsSNAME.mclsSNAME
                ' Color is looked up in the name master (main 8) using the product's color number
                ' when gintColor_Select is 0. The lookup is skipped for color number 0 or below,
                ' leaving "" in the column. Otherwise the product's own color text is used.
                objSNAME = gobjSNAME
                '  マスタより名称に対するデータを所得
                If gintColor_Select = 0 Then
                    '  名称略称の存在している情報が選択された時
                    If intCOLONO > 0 Then
                        '検索KEYのセット
                        objSNAME.mintMain = 8
                        objSNAME.mlngSub = intCOLONO
                        If objSNAME.fncSname_Check = True Then
                            rowAdd("COLOR") = objSNAME.mstrSname_Name
                        End If
                    End If
                Else
                    rowAdd("COLOR") = gobjSYOHN.mudtSYOHN(0).mstrCOLOR
                End If
                '  マスタより名称に対するデータを所得
                If gintSize_Select = 0 Then
                    '検索KEYのセット
                    objSNAME.mintKaisya = gintIni会社  'CHOICE
                    ' Size follows the same rule with main 6 and gintSize_Select. A size number of
                    ' 0 leaves the default "".
                    If intSIZENO > 0 Then
                        objSNAME.mintMain = 6
                        objSNAME.mlngSub = intSIZENO
                        If objSNAME.fncSname_Check = True Then
                            rowAdd("SIZE") = objSNAME.mstrSname_Name
                        End If
                    End If
                Else
                    rowAdd("SIZE") = gobjSYOHN.mudtSYOHN(0).mstrSSIZE
                End If
                objSNAME = Nothing

                rowAdd("NM") = .mudtSYOHN(0).mstrNM
                rowAdd("UKIN") = .mudtSYOHN(0).mdecUKIN
                rowAdd("DKIN") = .mudtSYOHN(0).mdecDKIN
                '検索KEYのセット
                gobjSNAME.mintKaisya = gintIni会社  'CHOICE
                ' Season names come from name-master main 3; a season number of 0 or less leaves
                ' KISETU as "".
                gobjSNAME.mintMain = 3
                gobjSNAME.mlngSub = .mudtSYOHN(0).mintKISETU
                If .mudtSYOHN(0).mintKISETU > 0 Then
                    If gobjSNAME.fncSname_Check = True Then
                        rowAdd("KISETU") = gobjSNAME.mstrSname_Name
                    End If
                End If
                ' Total rows keep SDATE at its default 0 because they combine several stores;
                ' per-store rows take the product's SSDATE.
                If Not gItemData.intTENPO = 99999 Then
                    rowAdd("SDATE") = .mudtSYOHN(0).mintSSDATE
                End If
            End If
        End With

        ' Type 0 rows come straight from the product query and carry no quantities, so only types
        ' 1 and 2 update the row.
        If Not intType = 0 Then
            subMain_Update(intType, rowAdd, ROW_work)
        End If

        '行データの追加
        gdtbMain.Rows.Add(rowAdd)
    End Sub

    ''' <summary>
    ''' Adds one source row's quantities into a main row. Type 1 adds the sales quantity; type 2
    ''' adds stock quantity, retail value and cost value. Any other type changes nothing. For
    ''' example, UKOSU 3 plus URIALL_KOSU 5 gives 8, and a second matching row keeps adding.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByRef rowFind As DataRow, ByVal Row_work As DataRow)
        Select Case intType
            Case 1
                rowFind("UKOSU") = CDec(rowFind("UKOSU")) + CDec(Row_work("URIALL_KOSU"))
            Case 2
                rowFind("ZKOSU") = CDec(rowFind("ZKOSU")) + CDec(Row_work("TOT1_KOSU"))
                rowFind("ZUKEI") = CDec(rowFind("ZUKEI")) + CDec(Row_work("TOT1_UKEI"))
                rowFind("ZDKEI") = CDec(rowFind("ZDKEI")) + CDec(Row_work("TOT1_DKEI"))
        End Select
    End Sub

#Region "データテーブル取得処理"
    ''' <summary>
    ''' One command object is reused for every query, with its text and connection replaced each
    ''' call.
    ''' </summary>
    Dim mcmdMate As New OracleCommand()
    ''' <summary>
    ''' Runs a SELECT on the shared connection and loads the result into the caller's table,
    ''' overwriting earlier rows. Returns the row count, which is 0 for an empty result, or -1 after
    ''' logging the SQL when any exception occurs.
    ''' </summary>
    Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByRef dtbTable As DataTable) As Integer
        Dim datReader As OracleDataReader

        Dim intRec_Count As Integer = 0

        '内容のクリア
        dtbTable.Clear()

        Try
            '接続データベースのセット
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            'コマンドの実行
            datReader = mcmdMate.ExecuteReader()

            'データテーブルのクリア
            dtbTable.Clear()
            '読み込まれた一覧をテーブル形式へ
            dtbTable.Load(datReader, LoadOption.OverwriteChanges)
            '該当データ件数の取得
            intRec_Count = dtbTable.Rows.Count

        Catch ex As Exception
            '通信エラー時
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
            ' -1 lets callers tell a failed query apart from an empty result.
            Return -1
        End Try
        'データ数の判定処理
        Return intRec_Count

    End Function
#End Region

    ''' <summary>
    ''' Rows counted during the merge, later set to gdtbMain's final row count. gFrmプリント範囲_Out opens
    ''' reports or writes CSV only when it is above 0.
    ''' </summary>
    Dim mdecRec_Cnt As Decimal = 0
    Dim mdecRec_Cnt_M As Decimal = 0
    Dim mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Raw command-line text saved by Load and split by subXml_to_項目Data.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' Last focus code handled by gFrmプリント範囲_Got. It starts at 0, so the first real code always
    ''' passes.
    ''' </summary>
    Private mintBakgot_e As Integer

#Region "EXCELメニュー処理"
    ''' <summary>
    ''' Lets the user choose a CSV file through the common class, then writes the title line, the
    ''' column headings and one line per main row. Each outcome shows a message on the function
    ''' panel. Only a fully successful write remembers the chosen folder for the next run.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim strFileマスターCSV As String
        Dim intStatus As Integer
        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        '保存ダイアログボックスに渡す変数をセット
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' With the "use last path" setting equal to 1, the dialog opens in the folder remembered
        ' from the previous successful write; otherwise it uses the configured folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' With the default title the file name is "在庫リスト_" + program ID + ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        ' Shows the save dialog and reports the outcome through mstrCSV_Write_File_Name and
        ' mintCSV_Write_Status, which are read right after.
        gobjCommDB.pfcCSV_Write_Main()

        '保存ダイアログボックスに渡す変数をセット
        strFileマスターCSV = gobjCommDB.mstrCSV_Write_File_Name
        intStatus = gobjCommDB.mintCSV_Write_Status
        'intStatus 0:処理続行 1:キャンセル 2:例外 3:不整合
        Select Case intStatus
            ' The heading and the items are written only in order; a failed heading skips the item
            ' lines, and a failed item write stops the loop at that row.
            Case 0        '処理続行　を選択時
                If fncCSV_Write_Head() Then
                    If fncCSV_Write_Item() Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' Saving the path here is what FormClosed later writes back to the
                        ' settings as the last CSV path.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1        'キャンセルを選択時
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 2       '例外
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure : fncCSV_Write_Head
    ' Purpose   : CSV書出処理の中のタイトル行書き出し
    '---------------------------------------------------------------------------------------
    Private Function fncCSV_Write_Head() As Boolean
        ' Writes the title line as the title with spaces removed, followed by "(program ID)" and a
        ' new line. Then the column headings are written. The first call passes False and every
        ' later call passes True. Returns False and shows message 20 if either write fails.
        Dim strItem As String

        strItem = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine
        'タイトル行出力
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strItem) Then

            'タイトル行出力
            If fncCSV_Write_Title() Then
                Return True
            Else
                Return False
            End If
        Else
            '未登録エラーよないし論理エラーの場合
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function

    '------------------------------------------------------------------------------------------
    '機能説明
    '   CSVファイルへ項目タイトル行を書き出す
    'リターン
    '   True:処理OK False:処理エラー
    '------------------------------------------------------------------------------------------
    Private Function fncCSV_Write_Title() As Boolean
        ' Writes the 20 column headings. The order must match the 20 values fncCSV_Write_Item
        ' writes per row: store to name, then the seven value columns from retail price to last
        ' purchase date.
        Dim strItem As String
        strItem = ""
        fncCSV_Write_Title = True
        strItem = strItem & "店舗,店舗名称,ブランド,ブランド名称,アイテム,アイテム名称,品番区分,品番区分名称,"
        strItem = strItem & "カラー,サイズ,季節,商品,商品名称, "
        strItem = strItem & "売価,原価,在庫数,売価在庫,原価在庫,当月売上数,最終仕入日,"
        'タイトル行出力
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strItem) Then
            Return True
        Else
            ' CSV書出イベントへエラーを返す
            '未登録エラーよないし論理エラーの場合
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function

    'ファイルの詳細情報書き出し
    Private Function fncCSV_Write_Item() As Boolean
        ' Writes one CSV line per main row in table order, which is already sorted by subプリント実行処理.
        ' Total rows are named "店舗合計", and names come from the dialog's lookups and the maker
        ' master. The function starts as True and turns False only when a write fails, which also
        ' stops the loop.
        Dim strItem As String = ""
        Dim intI As Integer

        Dim rowWork As DataRow


        fncCSV_Write_Item = True
        Dim intMax As Integer
        ' The progress maximum is the last row index, and the bar is moved to each index as lines
        ' are written. For 50 rows it runs from 0 to 49.
        intMax = gdtbMain.Rows.Count - 1
        intI = 0
        'プログレスバーの進捗値をセット
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intMax
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intI
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        For intI = 0 To intMax
            strItem = ""

            rowWork = gdtbMain.Rows(intI)


            strItem = strItem & Format(CInt(rowWork("TENPO")), "#0") & ","
            ' 99999 marks the combined row that subRowData_Syori adds for the store-total option.
            If CInt(rowWork("TENPO")) = 99999 Then
                strItem = strItem & "店舗合計,"
            Else
                strItem = strItem & gFrmプリント範囲.fncTenpo_Nm_Get(CInt(rowWork("TENPO"))) & ","
            End If
            strItem = strItem & Format(CInt(rowWork("MAKER")), "#0") & ","
            ' An unknown maker still writes an empty name field, so every line keeps its 20
            ' columns.
            With gobjmaker
                .mintKaisya = gintIni会社
                .mintCd = rowWork("MAKER")
                '存在チェック
                If .fncMaker_Check Then
                    strItem = strItem & .mstrMaker_Name & ","
                Else
                    strItem = strItem & ","
                End If
            End With
            strItem = strItem & Format(CInt(rowWork("BUMON")), "#0") & ","
            strItem = strItem & gFrmプリント範囲.fncBumon_Nm_Get(CInt(rowWork("BUMON"))) & ","
            strItem = strItem & CStr(rowWork("HINBAN")) & ","
            strItem = strItem & gFrmプリント範囲.fncHINBAN_Nm_Get(CInt(rowWork("MAKER")), CStr(rowWork("HINBAN"))) & ","
            strItem = strItem & CStr(rowWork("COLOR")) & ","
            strItem = strItem & CStr(rowWork("SIZE")) & ","
            strItem = strItem & CStr(rowWork("KISETU")) & ","
            strItem = strItem & Format(CLng(rowWork("JAN")), "#0") & ","
            strItem = strItem & CStr(rowWork("NM")) & ","
            ' CInt rounds decimals to the nearest integer with ties to even, so 2.5 is written as
            ' 2 and 3.5 as 4. Values beyond Integer range raise OverflowException.
            strItem = strItem & Format(CInt(rowWork("UKIN")), "#0") & ","
            ' Cost columns are filled only when the cost display setting is 1; otherwise an empty
            ' field keeps the column position.
            If gintIni下代表示 = 1 Then
                strItem = strItem & Format(CInt(rowWork("DKIN")), "#0") & ","
            Else
                strItem = strItem & ","
            End If

            strItem = strItem & Format(CInt(rowWork("ZKOSU")), "#0") & ","
            strItem = strItem & Format(CInt(rowWork("ZUKEI")), "#0") & ","
            If gintIni下代表示 = 1 Then
                strItem = strItem & Format(CInt(rowWork("ZDKEI")), "#0") & ","
            Else
                strItem = strItem & ","
            End If
            strItem = strItem & Format(CInt(rowWork("UKOSU")), "#0") & ","
            strItem = strItem & Format(CInt(rowWork("SDATE")), "#0") & ","
            ' The empty Then branch means success simply continues to the progress update.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strItem) Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fncCSV_Write_Item = False
                Exit Function
            End If
            'データの件数分プログレスバーの値をセット
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intI
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        Next

    End Function
#End Region

    ''' <summary>
    ''' Asks for a PDF file name through the same common save dialog used for CSV. It always starts
    ''' in the configured PDF folder. It shows a message for the outcome and returns the status: 0
    ''' continue, 1 cancel, 2 exception, anything else mismatch. The caller opens the report only
    ''' for 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        '初期値の設定
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()

        '保存ダイアログボックスに渡す変数をセット
        Dim strFileマスターPDF As String = gobjCommDB.mstrCSV_Write_File_Name

        Dim intStatus As Integer
        intStatus = gobjCommDB.mintCSV_Write_Status
        'intStatus 0:処理続行 1:キャンセル 2:例外 3:不整合
        Select Case intStatus
            ' Status 0 means a file was chosen; the report form writes the PDF afterwards, once
            ' the caller sets print type 3.
            Case 0        '処理続行　を選択時
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 1        'キャンセルを選択時
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2       '例外
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select
        Return intStatus

    End Function

#Region "対象の取得_Main処理"
    ''' <summary>
    ''' Selects the products within the dialog's ranges from the product master into gdtbWork. It
    ''' records them in this terminal's work table and, when the title item's Flag is 1, seeds the
    ''' main table with one zero-quantity row per product. Returns the row count, or -1 when the
    ''' query or the work-table update fails.
    ''' </summary>
    Private Function Fnc対象の取得_Main() As Integer
        Dim strSELECT_SQL As String
        Dim intControlCount As Integer


        '範囲指定のセット
        sub範囲指定_Free()

        With gFrmプリント範囲
            ' One of the progress steps counted against the maximum of 10 set in subプリント実行処理.
            .CntFP.mcntFPintPbar(1) += 1
            .CntFP.cntsubFP_Disp(6)
            '対象商品の取得


            strSELECT_SQL = ""
            strSELECT_SQL = strSELECT_SQL & " SELECT "
            ' NVL turns null store or code values into 0, so subRowData_Syori can assign them
            ' without null checks.
            strSELECT_SQL = strSELECT_SQL & "   NVL(A.TENPO  ,0  ) AS GTENPO "
            strSELECT_SQL = strSELECT_SQL & "  ,NVL(A.CD     ,0  ) AS GSYOHN "

            strSELECT_SQL = strSELECT_SQL & " FROM SYOHN A "

            strSELECT_SQL = strSELECT_SQL & " WHERE "
            ' Only undeleted products (DELDATE 0) for the configured company are selected. The
            ' four fragments from sub範囲指定_Free add the store, maker, department and season limits.
            strSELECT_SQL = strSELECT_SQL & "      A.KAISYA  = " & gintIni会社
            strSELECT_SQL = strSELECT_SQL & "  AND A.DELDATE = " & "0" & " "
            strSELECT_SQL = strSELECT_SQL & gstrWhereTenpo & gstrWhereMaker & gstrWhereBumon & gstrWhereKisetu

            ' Slashes are stripped from yyyy/MM/dd text, giving an 8-digit integer compared with
            ' SSDATE. A box without digits makes CInt throw before the query runs.
            strSELECT_SQL = strSELECT_SQL & "  AND A.SSDATE BETWEEN " & CInt(Replace(.txt年月日From.Text, "/", "")) & " AND " & CInt(Replace(.txt年月日To.Text, "/", ""))
            strSELECT_SQL = strSELECT_SQL & "  AND A.ITAK   BETWEEN " & CInt(.txt委託From.Text) & " AND " & CInt(.txt委託To.Text)
            ' Orders the rows by store, then product code.
            strSELECT_SQL = strSELECT_SQL & " ORDER By 1,2 "
            '簡易データテーブルのクリア
            gdtbWork.Clear()
            ' gdtbWork is shared. It is cleared here and again inside FncSQL_DataTable_EXEC, and
            ' both FncTANAKAN_Set and the type-0 load read its rows afterwards.
            intControlCount = FncSQL_DataTable_EXEC(strSELECT_SQL, gdtbWork)

            ' A result of -1 means the query failed and 0 means no product matched. In both cases
            ' the work table and main table are left without product rows. With 0 the terminal's
            ' work rows are still rewritten (to none), so the passes find none from an earlier run.
            If intControlCount >= 0 Then
                .CntFP.mcntFPintPbar(1) += 1
                .CntFP.cntsubFP_Disp(6)
                ' The main table is seeded only after the work table was written; a failure here
                ' returns -1 and skips the seeding.
                If FncTANAKAN_Set() = True Then
                    .CntFP.mcntFPintPbar(1) += 1 : .CntFP.cntsubFP_Disp(6)
                    '商品台帳からメインへデータをセット
                    If gudt項目Data(0).mintFlag = 1 Then '商品台帳からメインへデータをセット
                        ' Type 0 inserts rows with product details and zero quantities. The later
                        ' summary passes then add quantities to the same rows, and products with
                        ' no movement survive unless zero rows are removed.
                        subdtbWork_To_dtbMain_Syori(0, gdtbWork)
                    End If
                Else
                    intControlCount = -1
                End If
            End If

        End With

        Return intControlCount

    End Function

    '商品台帳  担当棚卸し台帳Set

    Private Function FncTANAKAN_Set() As Boolean
        ' Replaces this terminal's work-table rows with one row per product in gdtbWork. Returns
        ' True only when the delete and every insert succeed.
        Dim intI As Integer
        Dim intCount As Integer
        Dim rowTANAKAN As DataRow
        Dim blnRtn As Boolean = True
        With gobjTANAKAN
            ' The company, store and terminal set here select the rows FncTANAKAN_Delete removes.
            ' The values are taken from the settings, not from the products, so each terminal
            ' rewrites only its own rows.
            .mintKAISYA = gintIni会社
            .mintTENPO = gintIni店舗
            .mintTNMTNO = gintIni端末
            ' The delete and all inserts share one transaction. It is committed only when every
            ' insert succeeds, and rolled back otherwise. The work rows are keyed by company, store
            ' and terminal.
            .mtrnOracle = mcnnMate.BeginTransaction
            '★　担当棚卸しワークの削除
            If .FncTANAKAN_Delete = True Then
                '担当棚卸しワークの登録
                intCount = gdtbWork.Rows.Count
                ' An empty gdtbWork skips the loop, so only the delete takes effect.
                For intI = 0 To intCount - 1
                    rowTANAKAN = gdtbWork.Rows(intI)
                    .mintTTENPO = rowTANAKAN("GTENPO")
                    .mintTBUMON = 0
                    .mlngTJAN = rowTANAKAN("GSYOHN")
                    ' Every inserted row gets the product's own store and code, department 0, TYOU
                    ' 1 and TANA 0.
                    .mintTYOU = 1
                    .mintTANA = 0

                    '商品台帳
                    If .fncTANAKAN_Insert_JAN = False Then
                        blnRtn = False
                        Exit For
                    End If
                Next
                If blnRtn = True Then
                    .mtrnOracle.Commit() 'コミット
                Else
                    .mtrnOracle.Rollback() 'ロールバック
                End If
            Else
                blnRtn = False
                .mtrnOracle.Rollback() 'ロールバック
            End If
        End With
        Return blnRtn
    End Function

#End Region

    ''' <summary>
    ''' Builds the four WHERE fragments used by Fnc対象の取得_Main from the dialog's boxes or free
    ''' selections. Flag 1 gives a BETWEEN range; Flag 10 or 11 gives an IN list of the selected
    ''' codes. Any other Flag leaves that global fragment as it already was.
    ''' </summary>
    Private Sub sub範囲指定_Free()
        Dim intI As Integer
        Dim intMax As Integer
        '店舗
        With gFrmプリント範囲
            If gintIni処理店舗 = 99999 Then
                ' Stores can be chosen only when the processing store is 99999; otherwise the
                ' query is limited to the single store in txt店舗From.
                If gudt項目Data(1).mintFlag = 1 Then
                    gstrWhereTenpo = " AND A.TENPO BETWEEN  " & CInt(.txt店舗From.Text) & " AND " & CInt(.txt店舗To.Text)
                Else
                    intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        ' The list starts with 0 so it is valid even when nothing is selected.
                        ' With stores 3 and 12 selected it becomes " AND A.TENPO IN ( 0 ,3,12 ) ".
                        gstrWhereTenpo = " AND A.TENPO IN ( 0 "
                        For intI = 0 To intMax - 1
                            If .gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                                gstrWhereTenpo = gstrWhereTenpo & "," & Format(.gFrm店舗選択.mudtTENPO_SET(intI).intCd, "####")
                            End If
                        Next
                        gstrWhereTenpo = gstrWhereTenpo & " ) "
                    End If
                End If
            Else
                gstrWhereTenpo = " AND A.TENPO = " & CInt(.txt店舗From.Text)
            End If
            'メーカー
            If gudt項目Data(8).mintFlag = 1 Then
                ' Maker, department and season follow the same rule as stores, each using its own
                ' item Flag (8, 6 and 19) and its own selection dialog.
                gstrWhereMaker = " AND A.Maker BETWEEN  " & CInt(.txtメーカーFrom.Text) & " AND " & CInt(.txtメーカーTo.Text)
            Else
                intMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max
                If (gudt項目Data(8).mintFlag = 10) Or (gudt項目Data(8).mintFlag = 11) Then
                    gstrWhereMaker = " AND A.Maker IN ( 0 "
                    For intI = 0 To intMax - 1
                        If .gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then
                            gstrWhereMaker = gstrWhereMaker & "," & Format(.gFrmメーカー選択.mudtmaker_SET(intI).intCd, "####")
                        End If
                    Next
                    gstrWhereMaker = gstrWhereMaker & " ) "
                End If
            End If
            '部門
            If gudt項目Data(6).mintFlag = 1 Then
                gstrWhereBumon = " AND A.BUMON BETWEEN  " & CInt(.txt部門From.Text) & " AND " & CInt(.txt部門To.Text)
            Else
                intMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    gstrWhereBumon = " AND A.BUMON IN ( 0 "
                    For intI = 0 To intMax - 1
                        If .gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then
                            gstrWhereBumon = gstrWhereBumon & "," & Format(.gFrm部門選択.mudtBUMON_SET(intI).intCd, "####")
                        End If
                    Next
                    gstrWhereBumon = gstrWhereBumon & " ) "
                End If
            End If
            '季節
            If gudt項目Data(19).mintFlag = 1 Then
                gstrWhereKisetu = " AND A.kisetu BETWEEN  " & CInt(.txt季節From.Text) & " AND " & CInt(.txt季節To.Text)
            Else
                intMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                    gstrWhereKisetu = " AND A.kisetu IN ( 0 "
                    For intI = 0 To intMax - 1
                        If .gFrm季節選択.mudtKISETU_SET(intI).blnSEL = True Then
                            gstrWhereKisetu = gstrWhereKisetu & "," & Format(.gFrm季節選択.mudtKISETU_SET(intI).intCd, "####")
                        End If
                    Next
                    gstrWhereKisetu = gstrWhereKisetu & " ) "
                End If
            End If
        End With
    End Sub

    '------------------------------------------------------------------------------------------
    '機能説明
    '   ファンクションキー押下時の処理
    'パラメータ
    '  引数1:ボタンキー
    'リターン
    '   なし
    '------------------------------------------------------------------------------------------
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' One report form is created per key press, and each branch shows it at most once and
        ' disposes it once it is closed.
        Dim clas As New mFrmRptPrint
        Dim intRtn As Integer

        With gFrmプリント範囲

            ' Each key press starts with an empty progress bar and message, and the four radio
            ' flags reset to 0.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            gintRbnFlag1 = 0
            gintRbnFlag2 = 0
            gintRbnFlag3 = 0
            gintRbnFlag4 = 0

            Select Case e
                ' Key 17 opens the settings form modally and redraws the function panel when it
                ' closes.
                Case 17
                    Dim frmset As New FrmSK3005_設定
                    frmset.ShowDialog()
                    frmset.Dispose()
                    frmset = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case 1    '終了
                    ' The operator chosen in the dialog is copied back so FormClosed saves it. The
                    ' log end flag is set before the dialog and then this form close.
                    glngIni担当者 = .glngIni担当者
                    .gobjCommDB.mbln起動終了No_Log = True 'ログテーブルの終了フラグの設定
                    .Close() 'この文がないと以前の画面が表示されます
                    Me.Close()
                Case 5    '表示
                    ' Display, print, PDF and CSV all run the same checks and data build; they
                    ' differ only in the print type set and how the result is delivered. Nothing
                    ' is output when the build leaves no rows.
                    If fnc実行条件チェック() Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            clas.ShowDialog()
                            clas.Dispose()
                            clas = Nothing
                        End If
                    End If

                Case 6    '即印字
                    If fnc実行条件チェック() Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            ' gintPrintType is set before the report form opens: 1 for display, 2
                            ' for immediate print and 3 for PDF.
                            gintPrintType = 2
                            clas.ShowDialog()
                            clas.Dispose()
                            clas = Nothing
                        End If
                    End If
                Case 7    'PDF出力
                    If fnc実行条件チェック() Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The PDF report opens only when the save dialog returned status 0;
                            ' cancel or error only leaves the message set by subPDFFile_Out.
                            intRtn = subPDFFile_Out()
                            If intRtn = 0 Then
                                gintPrintType = 3
                                clas.ShowDialog()
                                clas.Dispose()
                                clas = Nothing
                            End If

                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With

                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                ' CSV output reuses the rows just built in gdtbMain; no report form is involved.
                Case 8    'CSV出力
                    If fnc実行条件チェック() Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
            End Select
        End With

        e = 0

    End Sub

    ''' <summary>
    ''' Blocks output when the dialog reports missing or invalid input through mblnERR_On, showing
    ''' message 17; otherwise returns True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean

        Dim blnRtn As Boolean = True
        With gFrmプリント範囲
            '入力漏れエラーの場合

            If .mblnERR_On = True Then
                'エラーメッセージ出力
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnRtn = False
                Return blnRtn
            End If
        End With
        Return blnRtn

    End Function

    ''' <summary>
    ''' Rebuilds gdtbMain for the reference date in txt日付From. It seeds product rows, merges sales
    ''' quantities from the month start up to that date, and merges stock totals for that date. It
    ''' may then drop rows with no stock and no sales, sorts by store, maker, department, product
    ''' number, color, size, season and code, and sets mdecRec_Cnt to the final row count.
    ''' </summary>
    Private Sub subプリント実行処理()
        Dim strOrderBy As String
        Dim dtbTEMP As DataTable
        Dim vueMain As DataView
        Dim rowView As DataRowView
        Dim intSADATE As Integer
        Dim intReturn As Integer

        'ソート指定
        strOrderBy = " TENPO , MAKER , BUMON , HINBAN , COLOR , SIZE , KISETU , JAN "

        With gFrmプリント範囲
            '検索キー(日付)のセット
            intSADATE = CInt(Replace(.txt日付From.Text, "/", ""))

            ' The progress bar counts to 10. The steps here, plus the three inside Fnc対象の取得_Main
            ' when they all run, give 9, and the bar is set to 10 at the end.
            .CntFP.mcntFPintPbar(0) = 10
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            'メインワークテーブルのクリア
            gdtbMain.Clear()
            ' Main rows are cleared but the schema and key stay, so the merges below start from an
            ' empty table.
            .CntFP.mcntFPintPbar(1) += 1 : .CntFP.cntsubFP_Disp(6)

            'データ日付チェック
            gobj日付管理.mint週開始 = gintIni週開始曜日
            ' Start and end are both the reference date. Fnc日付範囲取得 and Fnc年月範囲取得 derive ranges
            ' from it, including mintStart月日付, which bounds the sales pass below.
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            gobj日付管理.mintStartDate = intSADATE
            gobj日付管理.mintEndDate = intSADATE
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            ' The per-store and store-total options control how subRowData_Syori writes each
            ' source row, and the zero-print option decides whether empty rows are removed.
            gblnItemTenpo = .chk1_1.Checked
            gblnAllTenpo = .chk1_2.Checked
            gblnZeroPrint = .chk2_1.Checked

            '締め別の処理対象の取得
            intReturn = Fnc対象の取得_Main()

            .CntFP.mcntFPintPbar(1) += 1 : .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPintPbar(1) += 1 : .CntFP.cntsubFP_Disp(6)

            ' First pass: the summary form is reset, configured and shown modally, and after it
            ' closes its gudtOutTable_1 holds the results. Filtering is from the month start to
            ' the reference date with request 51. The rows are merged as type 1, adding
            ' URIALL_KOSU to UKOSU.
            Dim frmクラス As Frm集計明細.mFrm集計明細
            frmクラス = gFrm集計明細
            '起動すべき画面の初期化処理
            frmクラス.subPara_new()
            'データテーブル番号の指定
            frmクラス.gintDataTableNo = 1
            '単品指定：在庫系の追加レイアウト指定-指定なし
            frmクラス.gintBaraType = 0
            '画面のコントロールフラグを表示する
            frmクラス.gblnFrmDisp = True
            frmクラス.gblnTanaJanFlag = True
            '初期表示の非表示
            frmクラス.WindowState = FormWindowState.Minimized
            '基本情報の指定
            frmクラス.gPara基本(3).intGroup = 0
            frmクラス.gPara基本(10).intGroup = 1
            'パラメーターへセットしWhere文の設定を行う
            frmクラス.gPara基本(1).blnWhereFlag = True
            ' Worked range: a month start S and reference date D give the inclusive filter S to D.
            frmクラス.gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
            frmクラス.gPara基本(1).lngTo = intSADATE
            'パラメーターへセットしWhere文の設定を行う
            frmクラス.gPara取得(51).blnGetFlag = True

            frmクラス.gPara明細(1).blnGetFlag = True

            '集計実行文
            frmクラス.ShowDialog()

            '日計ワークの結果をメインテーブルに移行
            subdtbWork_To_dtbMain_Syori(1, frmクラス.gudtOutTable_1)

            'トランプにて状況によって戻り値の設定が出来ないため
            frmクラス = Nothing
            ' The local reference is dropped, but gFrm集計明細 still refers to the same form, which
            ' the second pass reuses.
            .CntFP.mcntFPintPbar(1) += 1 : .CntFP.cntsubFP_Disp(6)

            'F5集計処理
            Dim frmクラス2 As Frm集計明細.mFrm集計明細
            ' Second pass on the same summary form: subPara_new clears the first pass's
            ' parameters. Requests 1 and 7 to 11 are combined, each with a Total41 sign, at the
            ' reference date. The output is merged as type 2 into ZKOSU, ZUKEI and ZDKEI.
            frmクラス2 = gFrm集計明細

            '起動すべき画面の初期化処理
            frmクラス2.subPara_new()

            'データテーブル番号の指定
            frmクラス2.gintDataTableNo = 1

            '単品指定：在庫系の追加レイアウト指定
            frmクラス2.gintBaraType = 1
            '画面のコントロールフラグを表示する
            frmクラス2.gblnFrmDisp = True
            '棚卸対象：面棚集計日付の指定を行う(0:指定しない)
            frmクラス2.gintTanaDate = 0

            frmクラス2.gblnTanaJanFlag = True

            'ヒント句の指定
            frmクラス2.gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            ' These strings are passed as query hints for the tables the summary form reads; this
            ' form does not interpret them.
            frmクラス2.gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            frmクラス2.gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "

            '基本情報の指定
            frmクラス2.gPara基本(3).intGroup = 0
            frmクラス2.gPara基本(10).intGroup = 1
            'パラメーターへセットしWhere文の設定を行う
            frmクラス2.gPara基本(1).blnWhereFlag = False
            ' Where filtering is off for this pass, so the From and To values are set but not used
            ' as a WHERE range.
            frmクラス2.gPara基本(1).lngFrom = intSADATE
            frmクラス2.gPara基本(1).lngTo = intSADATE

            frmクラス2.gPara取得(1).blnGetFlag = True
            frmクラス2.gPara取得(1).intTotal41 = 1
            frmクラス2.gPara取得(7).blnGetFlag = True
            frmクラス2.gPara取得(7).intTotal41 = 1
            frmクラス2.gPara取得(8).blnGetFlag = True
            frmクラス2.gPara取得(8).intTotal41 = 1
            frmクラス2.gPara取得(9).blnGetFlag = True
            frmクラス2.gPara取得(9).intTotal41 = 1
            frmクラス2.gPara取得(10).blnGetFlag = True
            frmクラス2.gPara取得(10).intTotal41 = 1
            frmクラス2.gPara取得(11).blnGetFlag = True
            ' Request 11 is combined with -1 while the others use 1.
            frmクラス2.gPara取得(11).intTotal41 = -1

            frmクラス2.gPara取得(41).blnGetFlag = True

            frmクラス2.gPara明細(1).blnGetFlag = True
            frmクラス2.gPara明細(2).blnGetFlag = True
            frmクラス2.gPara明細(3).blnGetFlag = True

            '集計実行文
            frmクラス2.ShowDialog()

            ''日計ワークの結果をメインテーブルに移行
            subdtbWork_To_dtbMain_Syori(2, frmクラス2.gudtOutTable_1)

            ''トランプにて状況によって戻り値の設定が出来ないため
            frmクラス2 = Nothing
            .CntFP.mcntFPintPbar(1) += 1 : .CntFP.cntsubFP_Disp(6)


            ' Rows with both stock and sales quantity 0 are removed unless the zero-print option
            ' was checked.
            If gblnZeroPrint = False Then
                subMain_Zero_Delete()
            End If

            .CntFP.mcntFPintPbar(1) += 1 : .CntFP.cntsubFP_Disp(6)

            'MainデーターセットのDefaultView
            vueMain = gdtbMain.DefaultView

            'SELECT順番のセットに使う
            dtbTEMP = gdtbMain.Clone

            'Main の並べ替え
            vueMain.Sort = strOrderBy

            ' Copies the rows into an empty clone in the view's sort order, so the order is kept
            ' by the table itself and not only by the view.
            For Each rowView In vueMain
                dtbTEMP.ImportRow(rowView.Row)
            Next

            'ソート後dtbtempをgdtbMainへ、このgdtbMainをデータソースに設定
            gdtbMain.Clear()
            ' The old table object is emptied before the global points at the sorted clone. The
            ' clone keeps the schema, defaults and primary key.
            gdtbMain = dtbTEMP

            .CntFP.mcntFPintPbar(1) = 10 : .CntFP.cntsubFP_Disp(6)
            '抽出モニターの表示
            .CntFP.mcntFPstrMsg = "" 'msgが消えるはず
            .CntFP.cntsubFP_Disp(5)

            ' Final count from the sorted table; gFrmプリント範囲_Out tests it to decide whether
            ' anything is output.
            mdecRec_Cnt = gdtbMain.Rows.Count
            'データが見つからなかった場合

            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(39, 39) = True Then
                        MsgBox("抽出結果、" & .mstrMsg_1)
                    End If
                End With
            End If

        End With
    End Sub

    ''' <summary>
    ''' Removes main rows whose ZKOSU and UKOSU are both 0. Rows are added but never accepted, so
    ''' Delete removes them from the collection at once. That is why the index stays put after a
    ''' delete.
    ''' </summary>
    Private Sub subMain_Zero_Delete()
        Dim decZkosu As Decimal
        Dim decUkosu As Decimal


        Dim intI As Integer
        Dim intCnt As Integer
        Dim rowDel As DataRow

        intCnt = gdtbMain.Rows.Count
        Dim intK As Integer = 0

        ' VB evaluates the loop limit once, so lowering intCnt does not shorten the loop. Each
        ' pass either deletes the row at intK or moves past it. With rows [0, 5, 0], the first
        ' pass deletes, the second keeps the 5, and the third deletes.
        For intI = 0 To intCnt - 1
            rowDel = gdtbMain.Rows(intK)
            decZkosu = rowDel.Item("ZKOSU")
            decUkosu = rowDel.Item("UKOSU")

            If decZkosu = 0 And decUkosu = 0 Then
                gdtbMain.Rows(intK).Delete()
                intCnt = intCnt - 1
            Else
                intK = intK + 1
            End If
        Next

    End Sub

End Class
