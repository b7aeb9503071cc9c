' Fills an ActiveReports layout from the rows of the shared table gdtbMain, one detail line per
' row, under a header that echoes the search criteria chosen on the gFrmプリント範囲 form. At
' DataInitialize the report builds a small criteria table, sorts it by position and uses it to
' fill the lbl1 to lbl10 slots, then copies the column captions, declares its unbound fields and
' sets the fixed header fields. FetchData then walks gdtbMain with the forward-only cursor mintI,
' formatting each column into a field and resolving the store heading through subTENPO_Get. As
' sections format, Detail_Format adds a bookmark and alternates shading using mintStripe, which
' the brand footer resets, and Detail_AfterPrint looks up the brand name shown in that footer.
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' The row count is read when an instance is constructed and the cursor mintI only moves forward,
''' so gdtbMain must be fully loaded before New is called, and each instance walks the table a
''' single time.
''' </summary>
Public Class RptSK3005_Out
    Inherits ActiveReport
    ''' <summary>
    ''' Index of the next gdtbMain row FetchData will read; it advances by one per delivered row and
    ''' DataInitialize does not reset it.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Counter whose parity picks the detail shading; the initial 1 is overwritten with 0 in
    ''' DataInitialize, and GrpFMaker_Format sets it back to 0 at each brand footer.
    ''' </summary>
    Private mintStripe As Integer = 1
    Private mintGyo As Integer
    ''' <summary>
    ''' Read once during field initialization, before the constructor body runs, so gdtbMain must
    ''' already exist (a Nothing table throws NullReferenceException here) and rows added after
    ''' construction are never fetched.
    ''' </summary>
    Private mintDataMax As Integer = gdtbMain.Rows.Count
    ''' <summary>
    ''' Copy of mintDataMax that DataInitialize hands to the progress bar.
    ''' </summary>
    Private mintDetailMax As Integer
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    Private mintInitFlag As Integer = 0
    ''' <summary>
    ''' Store code of the row being fetched; FetchData sets it before calling subTENPO_Get, which
    ''' reads it, so those two steps must stay in that order.
    ''' </summary>
    Private mintTenpo As Integer = 0

    ''' <summary>
    ''' Field initializers, including the read of gdtbMain.Rows.Count, run right after MyBase.New
    ''' and before InitializeReport builds the sections and controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

#Region " ActiveReports Designer で作成されたコード "
    '注意: 以下のプロシージャは ActiveReports デザイナで必要です。
    'ActiveReports デザイナを使用して変更できます。
    'コード エディタを使用して変更しないでください。

    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    ''' <summary>
    ''' GrpHTENPO and GrpMaker are bound by name here, but InitializeReport takes no controls from
    ''' them.
    ''' </summary>
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpMaker As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFMaker As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing

    Public Sub InitializeReport()
        ' The string must match the embedded layout resource name exactly; every section and
        ' control lookup below depends on this load succeeding.
        Me.LoadLayout(Me.GetType(), "SK3005.RptSK3005_Out.rpx")
        ' Sections are fetched by name, so each string here must match a section name in the
        ' layout for the cast to produce a usable section.
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Me.Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpMaker = CType(Me.Sections("GrpMaker"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFMaker = CType(Me.Sections("GrpFMaker"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' Controls are taken by position, not by name: GrpHead must hold exactly this order of 74
        ' controls (indexes 0 to 73). Reordering, adding or deleting one in the designer shifts
        ' every later index, which throws InvalidCastException where a Line and a Label swap
        ' places, or quietly binds the wrong label where both are Labels.
        Me.txtHead = CType(Me.GrpHead.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(Me.GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(Me.GrpHead.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.GrpHead.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.GrpHead.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.GrpHead.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.GrpHead.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GrpHead.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(Me.GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_CD = CType(Me.GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = CType(Me.GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(Me.GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(Me.GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(Me.GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(Me.GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(Me.GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(Me.GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(Me.GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(Me.GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(Me.GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(Me.GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(Me.GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(Me.GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(Me.GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(Me.GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(Me.GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(Me.GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(Me.GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(Me.GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(Me.GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(Me.GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(Me.GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(Me.GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(Me.GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(Me.GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(Me.GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(Me.GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(Me.GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(Me.GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(Me.GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(Me.GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(Me.GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(Me.GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(Me.GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(Me.GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(Me.GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(Me.GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(Me.GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(Me.GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(Me.GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(Me.GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.GrpHead.Controls(56), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(Me.GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(Me.GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lblMaker = CType(Me.GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lblBumon = CType(Me.GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lblHinban = CType(Me.GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblColor = CType(Me.GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lblSize = CType(Me.GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lblKISETU = CType(Me.GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lblJAN = CType(Me.GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lblUKOSU = CType(Me.GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lblZDKEI = CType(Me.GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lblZUKEI = CType(Me.GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lblZKOSU = CType(Me.GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblSDATE = CType(Me.GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lblDKIN = CType(Me.GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lblUKIN = CType(Me.GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lblNM = CType(Me.GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        ' Detail must hold these 18 controls in this order; Detail_Format and Detail_AfterPrint
        ' read maker, bumon, hinban, jan and tenpo through the positions bound here.
        Me.maker = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.bumon = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.hinban = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.color = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.size = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.kisetu = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.jan = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.ukosu = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.zdkei = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.zukei = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.zkosu = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.sdate = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.dkin = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.ukin = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Label)
        Me.nm = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Label)
        Me.tenpo = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Label)
        Me.Label8 = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Label)
        Me.TextBox1 = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.TextBox)
        ' GrpFMaker supplies seven controls; the seventh, lblMakerSub, is the one
        ' Detail_AfterPrint writes the brand name into.
        Me.Line = CType(Me.GrpFMaker.Controls(0), DataDynamics.ActiveReports.Line)
        Me.Label = CType(Me.GrpFMaker.Controls(1), DataDynamics.ActiveReports.Label)
        Me.TextBox5 = CType(Me.GrpFMaker.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.TextBox6 = CType(Me.GrpFMaker.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.TextBox7 = CType(Me.GrpFMaker.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.TextBox8 = CType(Me.GrpFMaker.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.lblMakerSub = CType(Me.GrpFMaker.Controls(6), DataDynamics.ActiveReports.Label)
        ' GrpFTENPO supplies six controls; DataInitialize forces this footer visible on each run.
        Me.Line2 = CType(Me.GrpFTENPO.Controls(0), DataDynamics.ActiveReports.Line)
        Me.Label2 = CType(Me.GrpFTENPO.Controls(1), DataDynamics.ActiveReports.Label)
        Me.TextBox = CType(Me.GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Me.GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.TextBox3 = CType(Me.GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.TextBox4 = CType(Me.GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        ' The eleven ReportFooter controls are bound even though DataInitialize hides the whole
        ' ReportFooter, and no code in this class writes to them.
        Me.txtTOTAL_M_ZENNEN = CType(Me.ReportFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KINGAKU = CType(Me.ReportFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_M_KOSU = CType(Me.ReportFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_ZENNEN = CType(Me.ReportFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KINGAKU = CType(Me.ReportFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_W_KOSU = CType(Me.ReportFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_ZENNEN = CType(Me.ReportFooter.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KINGAKU = CType(Me.ReportFooter.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_D_KOSU = CType(Me.ReportFooter.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Label7 = CType(Me.ReportFooter.Controls(9), DataDynamics.ActiveReports.Label)
        Me.Line4 = CType(Me.ReportFooter.Controls(10), DataDynamics.ActiveReports.Line)
    End Sub

#End Region

    ''' <summary>
    ''' Control fields filled only by InitializeReport; each is Nothing until that method has run,
    ''' so no handler may use them before the constructor finishes.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Declared Public, so code outside the class can reach this header label once the report is
    ''' constructed.
    ''' </summary>
    Public lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lblMaker As DataDynamics.ActiveReports.Label
    Private lblBumon As DataDynamics.ActiveReports.Label
    Private lblHinban As DataDynamics.ActiveReports.Label
    Private lblColor As DataDynamics.ActiveReports.Label
    Private lblSize As DataDynamics.ActiveReports.Label
    Private lblKISETU As DataDynamics.ActiveReports.Label
    Private lblJAN As DataDynamics.ActiveReports.Label
    Private lblUKOSU As DataDynamics.ActiveReports.Label
    Private lblZDKEI As DataDynamics.ActiveReports.Label
    Private lblZUKEI As DataDynamics.ActiveReports.Label
    Private lblZKOSU As DataDynamics.ActiveReports.Label
    Private lblSDATE As DataDynamics.ActiveReports.Label
    Private lblDKIN As DataDynamics.ActiveReports.Label
    Private lblUKIN As DataDynamics.ActiveReports.Label
    Private lblNM As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Detail_Format and Detail_AfterPrint read the Text of these labels, not the Fields
    ''' collection, when they build bookmarks and look up brands.
    ''' </summary>
    Private maker As DataDynamics.ActiveReports.Label
    Private bumon As DataDynamics.ActiveReports.Label
    Private hinban As DataDynamics.ActiveReports.Label
    Private color As DataDynamics.ActiveReports.Label
    Private size As DataDynamics.ActiveReports.Label
    Private kisetu As DataDynamics.ActiveReports.Label
    Private jan As DataDynamics.ActiveReports.Label
    Private ukosu As DataDynamics.ActiveReports.Label
    Private zdkei As DataDynamics.ActiveReports.Label
    Private zukei As DataDynamics.ActiveReports.Label
    Private zkosu As DataDynamics.ActiveReports.Label
    Private sdate As DataDynamics.ActiveReports.Label
    Private dkin As DataDynamics.ActiveReports.Label
    Private ukin As DataDynamics.ActiveReports.Label
    Private nm As DataDynamics.ActiveReports.Label
    Private tenpo As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Line As DataDynamics.ActiveReports.Line
    Private Label As DataDynamics.ActiveReports.Label
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private TextBox6 As DataDynamics.ActiveReports.TextBox
    Private TextBox7 As DataDynamics.ActiveReports.TextBox
    Private TextBox8 As DataDynamics.ActiveReports.TextBox
    Private lblMakerSub As DataDynamics.ActiveReports.Label
    Private Line2 As DataDynamics.ActiveReports.Line
    Private Label2 As DataDynamics.ActiveReports.Label
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_M_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_W_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_ZENNEN As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KINGAKU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_D_KOSU As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line4 As DataDynamics.ActiveReports.Line

    ''' <summary>
    ''' Runs once before the first FetchData, so every unbound field must be added here before
    ''' FetchData assigns it; the criteria and caption labels are also set here once per run, not
    ''' once per page.
    ''' </summary>
    Private Sub RptSK3005_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' Both calls read global state left by the calling form (the gFrmプリント範囲 form and the gudt
        ' arrays), so that state must be filled before the report is run.
        sub検索条件設定処理()
        subヘッダー項目設定処理()
        ' Unconditional: the store footer is forced visible and the report footer hidden whatever
        ' the layout says.
        GrpFTENPO.Visible = True
        ReportFooter.Visible = False
        ' Each name assigned below or in FetchData must appear in this list, or the Fields lookup
        ' has no field to set.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("H_TENPO_CD")
        Fields.Add("H_TENPO_NM")
        Fields.Add("TENPO")
        Fields.Add("MAKER")
        Fields.Add("BUMON")
        Fields.Add("HINBAN")
        Fields.Add("COLOR")
        Fields.Add("SIZE")
        Fields.Add("KISETU")
        Fields.Add("JAN")
        Fields.Add("NM")
        Fields.Add("UKIN")
        Fields.Add("DKIN")
        Fields.Add("ZKOSU")
        Fields.Add("ZUKEI")
        Fields.Add("ZDKEI")
        Fields.Add("UKOSU")
        Fields.Add("SDATE")
        mintInitFlag = 0
        ' Starting mintStripe at 0 shades the first detail row of the report, because
        ' Detail_Format shades even values.
        mintStripe = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True
        Fields("TITLE").Value = Replace(Replace(gHeaderTitle, "　", ""), " ", "")
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' The pattern "#######0" prints the sequence with no grouping and at least one digit, so 0
        ' gives "0" and 1234 gives "1234".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' Now is formatted only here, so every page carries the same print time, the moment of
        ' data initialization, not the time each page was rendered.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        ' The progress bar's first slot is given the number of detail rows as its maximum.
        mintDetailMax = mintDataMax
        gcntFP.mcntFPintPbar(0) = mintDetailMax
    End Sub

    ''' <summary>
    ''' ActiveReports calls this repeatedly; each call either delivers one row into Fields with EOF
    ''' False or sets EOF True to end the data. With three rows, the calls with mintI 0, 1 and 2
    ''' deliver rows and the fourth sees 3 &gt; 2 and stops; with an empty table the first call
    ''' stops and no detail prints.
    ''' </summary>
    Private Sub RptSK3005_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        If mintI > mintDataMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If
        ' Rows are delivered in the table's own order; no sorting happens in this class.
        Dim drMain As DataRow = gdtbMain.Rows(mintI)
        ' CInt, CLng, CDec and CStr all throw InvalidCastException on DBNull, so every column
        ' converted below must hold a value in each row (DKIN and ZDKEI only when they are read).
        mintTenpo = CInt(drMain("TENPO"))
        ' The store lookup runs for every row, not only when the store changes.
        subTENPO_Get()
        ' "#0" prints the integer with no grouping and no leading zeros, so a stored "00123"
        ' converts to 123 and prints "123".
        Fields("TENPO").Value = Format(CInt(drMain("TENPO")), "#0")
        Fields("MAKER").Value = Format(CInt(drMain("MAKER")), "#0")
        Fields("BUMON").Value = Format(CInt(drMain("BUMON")), "#0")
        Fields("HINBAN").Value = CStr(drMain("HINBAN"))
        Fields("COLOR").Value = CStr(drMain("COLOR"))
        Fields("SIZE").Value = CStr(drMain("SIZE"))
        Fields("KISETU").Value = CStr(drMain("KISETU"))
        Fields("NM").Value = CStr(drMain("NM"))
        ' CLng lets JAN values above Integer's 2,147,483,647 convert; "#0" prints them with no
        ' separators.
        Fields("JAN").Value = Format(CLng(drMain("JAN")), "#0")
        ' "#,##0" rounds to whole units and groups thousands, so 1234567.6 prints "1,234,568".
        Fields("UKIN").Value = Format(CDec(drMain("UKIN")), "#,##0")
        ' DKIN and ZDKEI start as a single space so their cells print blank unless the display
        ' switch below is on.
        Fields("DKIN").Value = " "
        Fields("ZKOSU").Value = Format(CDec(drMain("ZKOSU")), "#,##0")
        Fields("ZUKEI").Value = Format(CDec(drMain("ZUKEI")), "#,##0")
        Fields("ZDKEI").Value = " "
        Fields("UKOSU").Value = Format(CDec(drMain("UKOSU")), "#,##0")
        ' "0000/00/00" zero-pads the integer to eight digits and splits them 4-2-2 with slashes:
        ' 12345678 prints "1234/56/78" and 1234567 prints "0123/45/67".
        Fields("SDATE").Value = Format(CInt(drMain("SDATE")), "0000/00/00")
        ' DKIN and ZDKEI are read from the row only when gintIni下代表示 equals 1; otherwise those
        ' columns are never touched, so they may hold nulls without error.
        If gintIni下代表示 = 1 Then
            Fields("DKIN").Value = Format(CDec(drMain("DKIN")), "#,##0")
            Fields("ZDKEI").Value = Format(CDec(drMain("ZDKEI")), "#,##0")
        End If
        ' The cursor advances only after every field is set, so an exception above leaves mintI on
        ' the same row.
        mintI += 1
        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' Sets the store heading fields from mintTenpo. The code 99999 yields an empty code and the
    ''' fixed name 店舗合計; any other code prints as digits, and its name is fetched only when
    ''' gobjTENPO's check passes, or else left empty.
    ''' </summary>
    Private Sub subTENPO_Get()
        If mintTenpo = 99999 Then
            Fields("H_TENPO_CD").Value = ""
            Fields("H_TENPO_NM").Value = "店舗合計"
        Else
            Fields("H_TENPO_CD").Value = Format(mintTenpo, "#0")
            ' gobjTENPO is shared: its company and code are overwritten before each check, so the
            ' check runs against the current row's store.
            With gobjTENPO
                .mintKAISYA = gintIni会社
                .mintCD = mintTenpo
                If .fncTENPO_Check() Then
                    ' The name comes from the form's fncTenpo_Nm_Get, not from gobjTENPO, so the
                    ' existence check and the name lookup are two separate calls.
                    Fields("H_TENPO_NM").Value = gFrmプリント範囲.fncTenpo_Nm_Get(mintTenpo)
                Else
                    Fields("H_TENPO_NM").Value = ""
                End If
            End With
        End If
    End Sub

    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format

    End Sub

    ''' <summary>
    ''' Runs after each detail row prints and writes that row's brand name into lblMakerSub in the
    ''' brand footer, so the footer text reflects the most recent row whose check succeeded.
    ''' </summary>
    Private Sub Detail_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.AfterPrint
        With gobjmaker
            .mintKaisya = gintIni会社
            ' CInt parses the label's text, so the maker label must hold digits; empty or
            ' non-numeric text throws InvalidCastException.
            .mintCd = CInt(maker.Text)
            ' When the check fails, lblMakerSub keeps its previous text, which may be the
            ' preceding brand's name.
            If .fncMaker_Check() Then
                lblMakerSub.Text = .mstrMaker_Name
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fires once per detail row before it is laid out; it adds a navigation bookmark, then shades
    ''' the row according to the parity of mintStripe.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Backslashes separate bookmark levels, so a row with store 1, brand 20, item 3, part A1
        ' and code 45 files under 店舗:1, then ブランド:20, and so on down to 商品:45; rows that share
        ' leading values share those parent nodes.
        Detail.AddBookmark("店舗:" & tenpo.Text & "\ブランド:" & maker.Text & "\アイテム:" & bumon.Text & "\品番:" & hinban.Text & "\商品:" & jan.Text)
        ' clrBack is never assigned, so it holds the default System.Drawing.Color value,
        ' Color.Empty.
        Dim clrBack As System.Drawing.Color
        ' Even counts shade Gainsboro and odd counts get Color.Empty; after a reset to 0 the rows
        ' run gray, plain, gray, so the first row after each brand footer is shaded.
        If mintStripe Mod 2 = 0 Then
            Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            Detail.BackColor = clrBack
        End If
        mintStripe += 1
    End Sub

    ''' <summary>
    ''' Copies fifteen column captions from entry 1 of gudt帳票ヘッダー項目Data, which must be filled at
    ''' that index. The pairing is fixed by field name, not by detail control order: mstrHeaderNm8
    ''' goes to lblNM and mstrHeaderNm14 to lblUKOSU, for example.
    ''' </summary>
    Private Sub subヘッダー項目設定処理()
        Dim intI As Integer = 1
        lblMaker.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1
        lblBumon.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2
        lblHinban.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3
        lblColor.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4
        lblSize.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5
        lblKISETU.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblJAN.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblNM.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblUKIN.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblDKIN.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10
        lblZKOSU.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11
        lblZUKEI.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12
        lblZDKEI.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13
        lblUKOSU.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14
        lblSDATE.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15
    End Sub

    ''' <summary>
    ''' Handles GrpFMaker, the brand footer. Resetting the stripe counter here
    ''' makes shading restart with each brand instead of running on across brand boundaries.
    ''' </summary>
    Private Sub GrpFMaker_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFMaker.Format
        mintStripe = 0
    End Sub

    Private Sub GrpHead_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpHead.BeforePrint

    End Sub

    Private Sub GrpHead_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpHead.Format

    End Sub

    ''' <summary>
    ''' Builds a criteria table from the print-range form, sorts it by POSY and passes it to
    ''' Sub検索条件設定 to fill slots lbl1 to lbl10; then shows the two radio-option lines lbl11 and
    ''' lbl12.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim dtbWork As DataTable
        Dim dtbTitle As New DataTable
        Dim intJ As Integer
        Dim intI As Integer
        ' DataView.Sort ignores the surrounding spaces; the sort is ascending on POSY.
        Dim strSort As String = " POSY "

        subdtbTitle_New_Set(dtbTitle)
        ' intJ starts at -1 and is passed ByRef, so afterwards it holds the index of the last row
        ' added: three rows leave 2, none leave -1.
        intJ = -1
        Sub検索条件格納(dtbTitle, intJ)

        ' Sorting goes through the default view, and ImportRow copies rows in view order into an
        ' empty clone, producing a table whose physical row order is POSY order; Sub検索条件設定 depends
        ' on this because it reads Rows by index.
        Dim dvTitle As DataView = dtbTitle.DefaultView
        ' Clone copies the columns and their defaults but no rows, so the copy starts empty.
        dtbWork = dtbTitle.Clone()
        dvTitle.Sort = strSort
        Dim drvRow As DataRowView
        For Each drvRow In dvTitle
            dtbWork.ImportRow(drvRow.Row)
        Next
        ' The unsorted original is cleared and replaced by the sorted copy; intJ still equals the
        ' row count minus one because the copy holds the same rows.
        dtbTitle.Clear()
        dtbTitle = dtbWork
        Sub検索条件設定(dtbTitle, intJ)
        ' Only the local reference is dropped here; the labels already hold their text.
        dtbTitle = Nothing

        ' Entry 1 of gudtラジオボックス項目Data drives lbl11 and entry 2 drives lbl12.
        For intI = 1 To 2
            Select Case intI
                Case 1
                    With gudtラジオボックス項目Data(intI)
                        ' A group prints only when its mintFlag is 1. The label is made visible
                        ' before the flags are tested, so if none of gintRbnFlag1 to 4 is 1 the
                        ' label shows whatever text the layout gave it.
                        If .mintFlag = 1 Then
                            lbl11.Visible = True
                            ' The flags are tested in order 1 to 4 and the first equal to 1 wins,
                            ' so with flags 2 and 3 both at 1 the text uses mstrchkNm2; the group
                            ' name and the choice are joined by two spaces.
                            If gintRbnFlag1 = 1 Then
                                lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                            ElseIf gintRbnFlag2 = 1 Then
                                lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                            ElseIf gintRbnFlag3 = 1 Then
                                lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                            ElseIf gintRbnFlag4 = 1 Then
                                lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                            End If
                        End If
                    End With
                Case 2
                    ' Same selection as for lbl11; both groups read the same four global flags, so
                    ' they pick the same choice number.
                    With gudtラジオボックス項目Data(intI)
                        If .mintFlag = 1 Then
                            lbl12.Visible = True
                            If gintRbnFlag1 = 1 Then
                                lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                            ElseIf gintRbnFlag2 = 1 Then
                                lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                            ElseIf gintRbnFlag3 = 1 Then
                                lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                            ElseIf gintRbnFlag4 = 1 Then
                                lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                            End If
                        End If
                    End With
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Defines the five criteria columns with defaults, so a new row starts with empty strings and
    ''' zeros; the caller passes a freshly created table, so Clear finds nothing to remove.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)
        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' The column is named "To" while rows are written and read as "TO"; DataTable column
        ' lookup ignores case when no two columns differ only by case, so both refer to this
        ' column.
        dtbtitle.Columns.Add("To", GetType(String))
        ' A TOFLAG of 1 later makes Sub検索条件設定 reveal and fill the To part of that criterion.
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Scans items 1 to 20 of the form's gudt項目Data and adds one row per active item, incrementing
    ''' intJ each time. mintFlag 1 takes From and To from that item's pair of range text boxes,
    ''' while mintFlag 10, handled only for items 1, 6, 7, 8 and 19, records 自由選択 with an empty To
    ''' and TOFLAG 0.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim drRow As DataRow
        Dim intI As Integer
        ' The Case number fixes which text boxes supply each item's range (Case 1 reads txt店舗From
        ' and To, Case 20 reads txt年月日From and To), so the form's gudt項目Data entries must follow
        ' the same numbering.
        For intI = 1 To 20
            With gFrmプリント範囲.gudt項目Data(intI)
                Select Case intI
                    Case 1
                        ' An item adds at most one row, since mintFlag cannot equal both 1 and 10.
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            ' Asterisks are removed from the item name before printing, so "*ABC"
                            ' becomes "ABC".
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt店舗From.Text
                            drRow("TO") = gFrmプリント範囲.txt店舗To.Text
                            ' TOFLAG copies the item's mintToTxtFlag, which later decides whether
                            ' the To value is shown.
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 10 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            ' For a free selection the From column carries the fixed text 自由選択,
                            ' and TOFLAG 0 keeps Sub検索条件設定 from revealing the To label.
                            drRow("FROM") = "自由選択"
                            drRow("TO") = ""
                            drRow("TOFLAG") = 0
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 2
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt年月From.Text
                            drRow("TO") = gFrmプリント範囲.txt年月To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 3
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt日付From.Text
                            drRow("TO") = gFrmプリント範囲.txt日付To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 4
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drRow("TO") = gFrmプリント範囲.txt大分類To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 5
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt分類From.Text
                            drRow("TO") = gFrmプリント範囲.txt分類To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 6
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt部門From.Text
                            drRow("TO") = gFrmプリント範囲.txt部門To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 10 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = "自由選択"
                            drRow("TO") = ""
                            drRow("TOFLAG") = 0
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 7
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drRow("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 10 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = "自由選択"
                            drRow("TO") = ""
                            drRow("TOFLAG") = 0
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 8
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drRow("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 10 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = "自由選択"
                            drRow("TO") = ""
                            drRow("TOFLAG") = 0
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 9
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt商品From.Text
                            drRow("TO") = gFrmプリント範囲.txt商品To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 10
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drRow("TO") = gFrmプリント範囲.txt得意先To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 11
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drRow("TO") = gFrmプリント範囲.txt担当者To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 12
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drRow("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 13
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt委託From.Text
                            drRow("TO") = gFrmプリント範囲.txt委託To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 14
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drRow("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 15
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drRow("TO") = gFrmプリント範囲.txtレジTo.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 16
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt品番From.Text
                            drRow("TO") = gFrmプリント範囲.txt品番to.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 17
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drRow("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 18
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drRow("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 19
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt季節From.Text
                            drRow("TO") = gFrmプリント範囲.txt季節To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 10 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = "自由選択"
                            drRow("TO") = ""
                            drRow("TOFLAG") = 0
                            dtbTitle.Rows.Add(drRow)
                        End If
                    Case 20
                        If .mintFlag = 1 Then
                            intJ += 1
                            drRow = dtbTitle.NewRow
                            drRow("POSY") = .mintPosY
                            drRow("NAME") = Replace(.mstrName, "*", "")
                            drRow("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drRow("TO") = gFrmプリント範囲.txt年月日To.Text
                            drRow("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drRow)
                        End If
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Places sorted criteria rows 0 to intmax into the ten header slots lbl1 to lbl10, row N going
    ''' to slot N+1. Each placed row reveals and fills its name and From labels, while the Kara and
    ''' To labels are revealed and filled only when TOFLAG is 1.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim drRow As DataRow
        Dim intI As Integer
        ' intmax is the last row index, so -1 skips the loop and leaves every slot untouched. Rows
        ' past index 9 have no slot in the Select Case and do not print, and intmax must not
        ' exceed Rows.Count - 1, or Rows(intI) throws.
        For intI = 0 To intmax
            ' Rows that sorted by POSY as 2, 5 and 9 land in slots 1, 2 and 3 in that order,
            ' whatever their item number.
            drRow = dtbTitle.Rows(intI)
            Select Case intI
                Case 0
                    ' With TOFLAG 0 the Kara and To labels keep the visibility and text the layout
                    ' gave them.
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = CStr(drRow("TO"))
                    End If
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = CStr(drRow("NAME"))
                    lbl1From.Text = CStr(drRow("FROM"))
                Case 1
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = CStr(drRow("TO"))
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = CStr(drRow("NAME"))
                    lbl2From.Text = CStr(drRow("FROM"))
                Case 2
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = CStr(drRow("TO"))
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = CStr(drRow("NAME"))
                    lbl3From.Text = CStr(drRow("FROM"))
                Case 3
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = CStr(drRow("TO"))
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = CStr(drRow("NAME"))
                    lbl4From.Text = CStr(drRow("FROM"))
                Case 4
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = CStr(drRow("TO"))
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = CStr(drRow("NAME"))
                    lbl5From.Text = CStr(drRow("FROM"))
                Case 5
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = CStr(drRow("TO"))
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = CStr(drRow("NAME"))
                    lbl6From.Text = CStr(drRow("FROM"))
                Case 6
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = CStr(drRow("TO"))
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = CStr(drRow("NAME"))
                    lbl7From.Text = CStr(drRow("FROM"))
                Case 7
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = CStr(drRow("TO"))
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = CStr(drRow("NAME"))
                    lbl8From.Text = CStr(drRow("FROM"))
                Case 8
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = CStr(drRow("TO"))
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = CStr(drRow("NAME"))
                    lbl9From.Text = CStr(drRow("FROM"))
                Case 9
                    If CInt(drRow("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = CStr(drRow("TO"))
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = CStr(drRow("NAME"))
                    lbl10From.Text = CStr(drRow("FROM"))
            End Select
        Next
    End Sub
End Class
