''' <summary>
''' Program-wide state shared by mFrmSK3005 and RptSK3005_Out. Each object is created once here and
''' set to Nothing by FormClosed.
''' </summary>
Public Module modGlobal

    ''' <summary>
    ''' Holds one store number and one JAN code. Both are zero until code sets them.
    ''' </summary>
    Public Structure ItemData
        Dim intTENPO As Integer
        Dim lngJan As Long
    End Structure

    Public Structure 帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty header strings per report page layout. gudt帳票ヘッダー項目Data(4) allocates five of
        ''' these, indices 0–4.
        ''' </summary>
        Dim mstrHeaderNm1 As String : Dim mstrHeaderNm2 As String : Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String : Dim mstrHeaderNm5 As String : Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String : Dim mstrHeaderNm8 As String : Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String : Dim mstrHeaderNm11 As String : Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String : Dim mstrHeaderNm14 As String : Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String : Dim mstrHeaderNm17 As String : Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String : Dim mstrHeaderNm20 As String : Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String : Dim mstrHeaderNm23 As String : Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String : Dim mstrHeaderNm26 As String : Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String : Dim mstrHeaderNm29 As String : Dim mstrHeaderNm30 As String
    End Structure

#Region "共通オブジェクト"
    ''' <summary>
    ''' Module fields are created together the first time anything in modGlobal is touched, so every
    ''' master object and the three forms exist before any of them is used.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB           '共通クラス
    Public gobjTENPO As New clsTENPO.mclsTENPO              '店舗マスター
    Public gobjBUMON As New clsBUMON.mclsBUMON              '部門マスター
    Public gobjTANTO As New clsTANTO.mclsTANTO              '担当者マスター
    Public gobjSYSTM As New clsSYSTM.mclsSYSTM              'システムマスター
    Public gobjSNAME As New clsSNAME.mclsSNAME              '名称マスター
    Public gobjSYOHN As New clsSYOHN.mclsSYOHN              '商品マスター
    Public gobjTANAKAN As New clsTANAKAN.mclsTANAKAN        '棚卸しワーク
    Public gobjmaker As New clsMAKER.mclsMAKER              'メーカーマスター
    Public gobj日付管理 As New cls日付管理.mcls日付管理      '日付管理
    Public gFrmMs_Get As New FrmMs_Get.mFrmMs_Get           'マスター参照用Form
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細
    ''' <summary>
    ''' Created here but not opened. Opening and closing are left to the code that uses it.
    ''' </summary>
    Public mcnnMate As New OracleConnection                 'pfcDBOpenまでクローズ
    ''' <summary>
    ''' Nothing until mFrmRptPrint's Shown handler copies it from gFrmプリント範囲.CntFP. Report code that
    ''' drives the progress bar depends on that assignment happening before rpt.Run.
    ''' </summary>
    Public gcntFP As cntFkeyPanel86.cntFkeyPanel            'プログレスバーを持つファンクションキー
#End Region

#Region "テーブルと定義"
    ''' <summary>
    ''' These two tables are shared by every form and by the report, so a change made in one place
    ''' is seen by all of them.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbWork As New DataTable
    Public gItemData As ItemData
    ''' <summary>
    ''' VB array bounds are inclusive, so (25) gives 26 entries, 0–25. Likewise (5) gives 6, (2)
    ''' gives 3 and (3) gives 4.
    ''' </summary>
    Public gudt項目Data(25) As Frmプリント範囲.mFrmプリント範囲.項目Data
    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.CommandData
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.ボックス項目Data
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.ボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
#End Region

#Region "値"
    ''' <summary>
    ''' Combined with gHeaderTitle to form the print window's caption.
    ''' </summary>
    Public gstrPGMID As String = "SK3005"
    Public gstrVER As String = "Ver 1.00"
    Public gHeaderTitle As String
    ''' <summary>
    ''' Used only when gintPrintType is 2, as the printer name passed to Document.Print.
    ''' </summary>
    Public gstrPrinterNm As String
    Public gstrAPL_PATH As String

    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer

    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gintColor_Select As Integer
    Public gintSize_Select As Integer
    ''' <summary>
    ''' Chooses the output in mFrmRptPrint: 1 for preview, 2 for immediate print, 3 for PDF. Any
    ''' other value produces no output.
    ''' </summary>
    Public gintPrintType As Integer
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    Public gintRbnFlag3 As Integer
    Public gintRbnFlag4 As Integer
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    Public gblnZeroPrint As Boolean
    ''' <summary>
    ''' Unlike the other strings in this module, these filters start as "" instead of Nothing, so
    ''' they can be concatenated into SQL before anything sets them.
    ''' </summary>
    Public gstrWhereTenpo As String = ""
    Public gstrWhereMaker As String = ""
    Public gstrWhereBumon As String = ""
    Public gstrWhereKisetu As String = ""

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    ''' <summary>
    ''' Background and text colours come in pairs for each output kind, ready to copy into
    ''' cntFkeyPanel's mcntFPcolBColor and mcntFPcolFColor slots.
    ''' </summary>
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

End Module
