' Builds an ActiveReports listing with one detail line per row of the shared table gdtbMain, using
' a layout loaded from an embedded .rpx resource and binding its sections and controls by
' position. When the engine starts, DataInitialize fills the header band with the search
' conditions read from the print-range form and the radio-button settings, sets the column
' captions, hides the DKEI columns when gintIni下代表示 is 0, and registers the unbound fields.
' FetchData then hands over one gdtbMain row per call through the cursor mintI, choosing store or
' group captions from GRUP and TENPO and deriving BAIBAI and EKI_RITU. Detail_Format adds a
' bookmark and alternates the shading of each line, and GrpFTENPO_Format recomputes BAIBAI and
' EKI_RITU from the values in the store footer. gdtbMain must already hold its rows when the
' report is constructed, because the row count is captured then.
Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' The engine calls DataInitialize once, then FetchData again and again until it sets EOF, and
''' raises the Format event of each section as its band is laid out. DataInitialize resets the
''' per-run counters, but the row cursor mintI is only set by its declaration, so an instance hands
''' out its rows only once; printing again needs a new instance.
''' </summary>
Public Class RptSK3004_Out
    Inherits ActiveReport

    ''' <summary>
    ''' Item numbers for the search-condition entries. They match the Case labels in Sub検索条件格納,
    ''' which visits items 1 through C_年月日 and looks up each one in gFrmプリント範囲.gudt項目Data by the
    ''' same index.
    ''' </summary>
    Const C_店舗 As Integer = 1
    Const C_年月 As Integer = 2
    Const C_日付 As Integer = 3
    Const C_大分 As Integer = 4
    Const C_分類 As Integer = 5
    Const C_部門 As Integer = 6
    Const C_仕入先 As Integer = 7
    Const C_メーカー As Integer = 8
    Const C_商品 As Integer = 9
    Const C_得意先 As Integer = 10
    Const C_担当者 As Integer = 11
    ''' <summary>
    ''' At 91 this value lies outside the range 1 to C_年月日 that Sub検索条件格納 loops over, so that loop
    ''' never reaches it.
    ''' </summary>
    Const C_担当者変更 As Integer = 91
    Const C_クラス As Integer = 12
    Const C_委託 As Integer = 13
    Const C_レポート As Integer = 14
    Const C_レジ As Integer = 15
    Const C_品番 As Integer = 16
    Const C_カラー As Integer = 17
    Const C_サイズ As Integer = 18
    Const C_季節 As Integer = 19
    ''' <summary>
    ''' Upper bound of the loop in Sub検索条件格納. Raising it without adding a matching Case adds no
    ''' rows. Lowering it drops the items above the new bound, including the year-month-day range in
    ''' Case 20.
    ''' </summary>
    Const C_年月日 As Integer = 20


    ''' <summary>
    ''' Row cursor into gdtbMain for FetchData: the index of the next row to hand out. FetchData
    ''' advances it by one per row, and it reaches mintDitailMax when the data runs out.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Counts formatted detail lines to alternate their shading. DataInitialize sets it back to 0,
    ''' so the value 1 given here is overwritten before the first line prints.
    ''' </summary>
    Dim mintDetailCnt As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' Captured from gdtbMain.Rows.Count when the instance is constructed, not when the report
    ''' runs. Rows added to or removed from gdtbMain after New are not reflected in the EOF test or
    ''' in the progress maximum.
    ''' </summary>
    Dim mintDitailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean
    ''' <summary>
    ''' The gdtbMain row that FetchData is working on. It is set at the top of each FetchData call,
    ''' after the EOF check.
    ''' </summary>
    Dim mRow_Main As DataRow

    ''' <summary>
    ''' In VB the field initializers, including the mintDitailMax count and the section fields set
    ''' to Nothing, run right after MyBase.New and before InitializeReport. That order is why the
    ''' section references assigned in InitializeReport are not wiped out afterwards.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Loads the layout and wires every section and control to a field. This must finish before
    ''' DataInitialize or any Format handler runs, since they all use these fields.
    ''' </summary>
    Sub InitializeReport()

        ' The layout is read from a resource embedded in the assembly under this exact name.
        ' Renaming the .rpx file or changing the root namespace breaks the load when the report is
        ' constructed.
        Me.LoadLayout(Me.GetType, "SK3004.RptSK3004_Out.rpx")

        ' Sections are looked up by the names given in the layout. Assigning to the WithEvents
        ' fields here is what attaches the Handles clauses of Detail_Format and GrpFTENPO_Format,
        ' so a section name that does not match leaves its field empty and its handler never
        ' fires.
        ReportHeader = Me.Sections("ReportHeader")
        PageHeader = Me.Sections("PageHeader")
        GrpHead = Me.Sections("GrpHead")
        GrpHTENPO = Me.Sections("GrpHTENPO")
        Detail = Me.Sections("Detail")
        GrpFTENPO = Me.Sections("GrpFTENPO")
        GroupFooter1 = Me.Sections("GroupFooter1")
        PageFooter = Me.Sections("PageFooter")
        ReportFooter = Me.Sections("ReportFooter")

        ' Controls are bound by their position in each section's Controls collection, not by name.
        ' If controls in the layout are reordered, added or removed, every later index shifts:
        ' fields then point at the wrong controls, or the cast to Label, TextBox or Line fails at
        ' run time because Option Strict is Off.
        lblH19 = GrpHead.Controls(0)
        lblH20 = GrpHead.Controls(1)
        lblH18 = GrpHead.Controls(2)
        lblH17 = GrpHead.Controls(3)
        lblH16 = GrpHead.Controls(4)
        lblH15 = GrpHead.Controls(5)
        lblH4 = GrpHead.Controls(6)
        lblH5 = GrpHead.Controls(7)
        lblH6 = GrpHead.Controls(8)
        lblH7 = GrpHead.Controls(9)
        lblH8 = GrpHead.Controls(10)
        lblH9 = GrpHead.Controls(11)
        lblH10 = GrpHead.Controls(12)
        lblH11 = GrpHead.Controls(13)
        lblH12 = GrpHead.Controls(14)
        lblH13 = GrpHead.Controls(15)
        lblH14 = GrpHead.Controls(16)
        lblH3 = GrpHead.Controls(17)
        lblH2 = GrpHead.Controls(18)
        lblH1 = GrpHead.Controls(19)
        txtHead = GrpHead.Controls(20)
        lblDATE = GrpHead.Controls(21)
        Label1 = GrpHead.Controls(22)
        Label3 = GrpHead.Controls(23)
        Label4 = GrpHead.Controls(24)
        txtPGMID = GrpHead.Controls(25)
        txtVer = GrpHead.Controls(26)
        txtSEQ = GrpHead.Controls(27)
        txtPage = GrpHead.Controls(28)
        txtTotalPage = GrpHead.Controls(29)
        Label5 = GrpHead.Controls(30)
        Label6 = GrpHead.Controls(31)
        Line1 = GrpHead.Controls(32)
        lblF_NM = GrpHead.Controls(33)
        lblH_TENPO_CD = GrpHead.Controls(34)
        lblH_TENPO_NM = GrpHead.Controls(35)
        lblH21 = GrpHead.Controls(36)
        lblH22 = GrpHead.Controls(37)
        lblH23 = GrpHead.Controls(38)
        lblH24 = GrpHead.Controls(39)
        lblH25 = GrpHead.Controls(40)
        lblH26 = GrpHead.Controls(41)
        lblH27 = GrpHead.Controls(42)
        lblH28 = GrpHead.Controls(43)
        lblH29 = GrpHead.Controls(44)
        lblH30 = GrpHead.Controls(45)
        lbl1 = GrpHead.Controls(46)
        lbl2 = GrpHead.Controls(47)
        lbl3 = GrpHead.Controls(48)
        lbl4 = GrpHead.Controls(49)
        lbl5 = GrpHead.Controls(50)
        lbl6 = GrpHead.Controls(51)
        lbl1Kara = GrpHead.Controls(52)
        lbl2Kara = GrpHead.Controls(53)
        lbl4Kara = GrpHead.Controls(54)
        lbl3Kara = GrpHead.Controls(55)
        lbl1From = GrpHead.Controls(56)
        lbl1To = GrpHead.Controls(57)
        lbl2From = GrpHead.Controls(58)
        lbl2To = GrpHead.Controls(59)
        lbl3From = GrpHead.Controls(60)
        lbl4From = GrpHead.Controls(61)
        lbl3To = GrpHead.Controls(62)
        lbl4To = GrpHead.Controls(63)
        lbl5Kara = GrpHead.Controls(64)
        lbl6Kara = GrpHead.Controls(65)
        lbl5From = GrpHead.Controls(66)
        lbl6From = GrpHead.Controls(67)
        lbl5To = GrpHead.Controls(68)
        lbl6To = GrpHead.Controls(69)
        lbl7 = GrpHead.Controls(70)
        lbl8 = GrpHead.Controls(71)
        lbl7Kara = GrpHead.Controls(72)
        lbl8Kara = GrpHead.Controls(73)
        lbl7From = GrpHead.Controls(74)
        lbl8From = GrpHead.Controls(75)
        lbl7To = GrpHead.Controls(76)
        lbl8To = GrpHead.Controls(77)
        lbl9 = GrpHead.Controls(78)
        lbl10 = GrpHead.Controls(79)
        lbl9Kara = GrpHead.Controls(80)
        lbl9From = GrpHead.Controls(81)
        lbl10From = GrpHead.Controls(82)
        lbl9To = GrpHead.Controls(83)
        lbl10To = GrpHead.Controls(84)
        lbl10Kara = GrpHead.Controls(85)
        LineHead = GrpHead.Controls(86)
        lbl12 = GrpHead.Controls(87)
        lbl11 = GrpHead.Controls(88)
        ' Detail controls 0 through 18. FetchData fills the matching Fields, and Detail_Format
        ' reads txtTENPO_KEY, txtMAKER_CD and txtMAKER_NM to build its bookmark.
        txtMAKER_CD = Detail.Controls(0)
        txtBM_ZAI_UKEI = Detail.Controls(1)
        txtMAKER_NM = Detail.Controls(2)
        txtTENPO_KEY = Detail.Controls(3)
        txtBM_ZAI_DKEI = Detail.Controls(4)
        txtTITLE_UKEI = Detail.Controls(5)
        txtTITLE_DKEI = Detail.Controls(6)
        txtSIR_UKEI = Detail.Controls(7)
        txtSIR_DKEI = Detail.Controls(8)
        txtURI_UKEI = Detail.Controls(9)
        txtURI_DKEI = Detail.Controls(10)
        txtEM_ZAI_UKEI = Detail.Controls(11)
        txtEM_ZAI_DKEI = Detail.Controls(12)
        txtBAIBAI_UKEI = Detail.Controls(13)
        txtBAIBAI_DKEI = Detail.Controls(14)
        txtEKI_RITU_UKEI = Detail.Controls(15)
        txtEKI_RITU_DKEI = Detail.Controls(16)
        txtIDO_UKEI = Detail.Controls(17)
        txtIDO_DKEI = Detail.Controls(18)
        ' Store-footer controls. GrpFTENPO_Format parses the text of the URI, BM_ZAI, SIR, IDO and
        ' EM_ZAI boxes and overwrites the BAIBAI and EKI_RITU boxes.
        txtTENPO_EKI_RITU_DKEI = GrpFTENPO.Controls(0)
        txtTENPO_EKI_RITU_UKEI = GrpFTENPO.Controls(1)
        txtTENPO_BAIBAI_DKEI = GrpFTENPO.Controls(2)
        txtTENPO_BAIBAI_UKEI = GrpFTENPO.Controls(3)
        txtTENPO_EM_ZAI_DKEI = GrpFTENPO.Controls(4)
        txtTENPO_URI_UKEI = GrpFTENPO.Controls(5)
        txtTENPO_URI_DKEI = GrpFTENPO.Controls(6)
        txtTENPO_EM_ZAI_UKEI = GrpFTENPO.Controls(7)
        txtTENPO_SIR_UKEI = GrpFTENPO.Controls(8)
        txtTENPO_SIR_DKEI = GrpFTENPO.Controls(9)
        txtTENPO_BM_ZAI_DKEI = GrpFTENPO.Controls(10)
        txtTENPO_BM_ZAI_UKEI = GrpFTENPO.Controls(11)
        txtTENPO_CD = GrpFTENPO.Controls(12)
        txtTENPO_NM = GrpFTENPO.Controls(13)
        txtF_NM_KEI = GrpFTENPO.Controls(14)
        Line2 = GrpFTENPO.Controls(15)
        txtTENPO_IDO_DKEI = GrpFTENPO.Controls(16)
        txtTENPO_IDO_UKEI = GrpFTENPO.Controls(17)
        ' Report-footer controls. DataInitialize hides the whole ReportFooter, so nothing here
        ' prints unless that line changes.
        txtTOTAL_M_ZENNEN = ReportFooter.Controls(0)
        txtTOTAL_M_KINGAKU = ReportFooter.Controls(1)
        txtTOTAL_M_KOSU = ReportFooter.Controls(2)
        txtTOTAL_W_ZENNEN = ReportFooter.Controls(3)
        txtTOTAL_W_KINGAKU = ReportFooter.Controls(4)
        txtTOTAL_W_KOSU = ReportFooter.Controls(5)
        txtTOTAL_D_ZENNEN = ReportFooter.Controls(6)
        txtTOTAL_D_KINGAKU = ReportFooter.Controls(7)
        txtTOTAL_D_KOSU = ReportFooter.Controls(8)
        Label7 = ReportFooter.Controls(9)
        Line4 = ReportFooter.Controls(10)

    End Sub

    ''' <summary>
    ''' Section references filled in by InitializeReport. WithEvents lets Detail and GrpFTENPO raise
    ''' the Format handlers declared with Handles further down.
    ''' </summary>
    Private WithEvents ReportHeader As ReportHeader = Nothing
    Public WithEvents PageHeader As PageHeader = Nothing
    Private WithEvents GrpHead As GroupHeader = Nothing
    Private WithEvents GrpHTENPO As GroupHeader = Nothing
    Private WithEvents Detail As Detail = Nothing
    Private WithEvents GrpFTENPO As GroupFooter = Nothing
    Private WithEvents GroupFooter1 As GroupFooter = Nothing
    Private WithEvents PageFooter As PageFooter = Nothing
    Private WithEvents ReportFooter As ReportFooter = Nothing

    ''' <summary>
    ''' Header-band controls. The lblH1 to lblH30 captions come from subヘッダー項目設定処理, and the lbl1 to
    ''' lbl12 families show the search conditions and radio-button choices set in sub検索条件設定処理.
    ''' </summary>
    Private lblH19 As DataDynamics.ActiveReports.Label
    Private lblH20 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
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
    Private lblF_NM As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lblH21 As DataDynamics.ActiveReports.Label
    Private lblH22 As DataDynamics.ActiveReports.Label
    Private lblH23 As DataDynamics.ActiveReports.Label
    Private lblH24 As DataDynamics.ActiveReports.Label
    Private lblH25 As DataDynamics.ActiveReports.Label
    Private lblH26 As DataDynamics.ActiveReports.Label
    Private lblH27 As DataDynamics.ActiveReports.Label
    Private lblH28 As DataDynamics.ActiveReports.Label
    Private lblH29 As DataDynamics.ActiveReports.Label
    Private lblH30 As DataDynamics.ActiveReports.Label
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
    ''' <summary>
    ''' Detail-band text boxes. Each appears to carry a field of the same name that FetchData sets;
    ''' the layout holds the actual bindings.
    ''' </summary>
    Private txtMAKER_CD As DataDynamics.ActiveReports.TextBox
    Private txtBM_ZAI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtMAKER_NM As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtBM_ZAI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTITLE_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTITLE_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtSIR_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtSIR_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtURI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtURI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtEM_ZAI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtEM_ZAI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBAIBAI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtBAIBAI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtEKI_RITU_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtEKI_RITU_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtIDO_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtIDO_DKEI As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Store-footer text boxes that GrpFTENPO_Format reads and rewrites each time the footer is
    ''' formatted.
    ''' </summary>
    Private txtTENPO_EKI_RITU_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_EKI_RITU_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BAIBAI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BAIBAI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_EM_ZAI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_URI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_EM_ZAI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_SIR_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_SIR_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BM_ZAI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_BM_ZAI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private txtF_NM_KEI As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private txtTENPO_IDO_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_IDO_UKEI As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Report-footer text boxes. Their section is made invisible in DataInitialize.
    ''' </summary>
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
    ''' Runs once before the first FetchData. It sets up the header text, the column visibility and
    ''' the field list, then resets the run counters.
    ''' </summary>
    Private Sub RptSK3004_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' The conditions and captions are written straight into label Text here, once per run, so
        ' they stay the same on every page the group header repeats on.
        Call sub検索条件設定処理()
        Call subヘッダー項目設定処理()
        ' When gintIni下代表示 is 0, the DKEI text boxes in the detail and store-footer bands are
        ' hidden and both bands are shortened, so each line takes less height. The IDO_DKEI boxes
        ' are not on this list and keep their layout visibility.
        If gintIni下代表示 = 0 Then
            Me.Detail.Height = 0.15
            Me.GrpFTENPO.Height = 0.2
            Me.txtTITLE_DKEI.Visible = False
            Me.txtBM_ZAI_DKEI.Visible = False
            Me.txtSIR_DKEI.Visible = False
            Me.txtURI_DKEI.Visible = False
            Me.txtEM_ZAI_DKEI.Visible = False
            Me.txtBAIBAI_DKEI.Visible = False
            Me.txtEKI_RITU_DKEI.Visible = False
            Me.txtTENPO_BM_ZAI_DKEI.Visible = False
            Me.txtTENPO_SIR_DKEI.Visible = False
            Me.txtTENPO_URI_DKEI.Visible = False
            Me.txtTENPO_EM_ZAI_DKEI.Visible = False
            Me.txtTENPO_BAIBAI_DKEI.Visible = False
            Me.txtTENPO_EKI_RITU_DKEI.Visible = False
        End If
        ' The store footer is forced on and the report footer off, whatever the layout says.
        Me.GrpFTENPO.Visible = True
        Me.ReportFooter.Visible = False

        ' Unbound fields must be registered before any Fields("name").Value access. FetchData
        ' reads and writes them by name, so a name used there but missing here fails at run time.
        Me.Fields.Add("PGMID")

        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("H_TENPO_CD")
        Me.Fields.Add("H_TENPO_NM")

        Me.Fields.Add("TENPO_KEY")
        Me.Fields.Add("MAKER_CD")
        Me.Fields.Add("MAKER_NM")
        Me.Fields.Add("BM_ZAI_UKEI")
        Me.Fields.Add("BM_ZAI_DKEI")
        Me.Fields.Add("SIR_UKEI")
        Me.Fields.Add("SIR_DKEI")
        Me.Fields.Add("URI_UKEI")
        Me.Fields.Add("URI_DKEI")
        Me.Fields.Add("EM_ZAI_UKEI")
        Me.Fields.Add("EM_ZAI_DKEI")
        Me.Fields.Add("BAIBAI_UKEI")
        Me.Fields.Add("BAIBAI_DKEI")
        Me.Fields.Add("EKI_RITU_UKEI")
        Me.Fields.Add("EKI_RITU_DKEI")

        Me.Fields.Add("IDO_UKEI")
        Me.Fields.Add("IDO_DKEI")


        Me.Fields.Add("SUBTITLE")
        Me.Fields.Add("F_NM")
        Me.Fields.Add("F_NM_KEI")
        Me.Fields.Add("TENPO_CD")
        Me.Fields.Add("TENPO_NM")

        ' Reset so that the first detail line gets count 0, which is even and therefore shaded.
        mintDetailCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' These values do not change per row, so they are set once here rather than in FetchData.
        ' They persist because fields keep their values between fetches.
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The format "#######0" prints the sequence number with no padding and at least one digit,
        ' so 0 prints as "0" and 42 as "42".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Index 0 of the progress array receives the total row count, and FetchData writes the
        ' number of rows handed out so far to index 1.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' Called by the engine once per record. Each call copies row mintI of gdtbMain into the fields
    ''' and advances mintI. Setting EOF to True tells the engine there are no more records.
    ''' </summary>
    Private Sub RptSK3004_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        ' A two-element key for gdtbSname.Rows.Find. That table needs a two-column primary key,
        ' otherwise Find throws.
        Dim key(1) As Object

        ' mintI greater than mintDitailMax - 1 means every captured row has been handed out. With
        ' an empty gdtbMain, mintDitailMax is 0, so the very first call ends the report with no
        ' detail lines.
        If mintI > (mintDitailMax - 1) Then  'データがもうない場合
            eArgs.EOF = True
            Exit Sub
        End If

        ' GRUP, TENPO and the amount columns are passed through CInt and CDec below, so a DBNull
        ' in any of them throws instead of printing.
        mRow_Main = gdtbMain.Rows(mintI)

        Me.Fields("TITLE").Value = gHeaderTitle
        ' A zero-padded composite key of 3 digits of GRUP followed by 5 digits of TENPO. For
        ' example, GRUP 5 and TENPO 123 give "005" + "00123" = "00500123". Detail_Format splits
        ' this string back apart at those widths.
        Me.Fields("TENPO_KEY").Value = Format(mRow_Main("GRUP"), "000") + Format(mRow_Main("TENPO"), "00000")

        ' Three cases, chosen from GRUP and TENPO. TENPO 99999 with GRUP neither 0 nor 999 takes
        ' the group captions and looks up the group name. TENPO 99999 with GRUP 999 takes fixed
        ' "店舗合計" captions. Everything else, including GRUP 0 with TENPO 99999, is treated as a
        ' store row. For example, GRUP 12 with TENPO 99999 shows code "12" and the name found
        ' under key (30, 12).
        If CInt(mRow_Main("GRUP")) <> 0 And CInt(mRow_Main("GRUP")) <> 999 And CInt(mRow_Main("TENPO")) = 99999 Then
            Me.Fields("F_NM").Value = "事業部："
            Me.Fields("F_NM_KEI").Value = "[事業部計]"
            Me.Fields("H_TENPO_CD").Value = Format(mRow_Main("GRUP"), "##0")
            Me.Fields("TENPO_CD").Value = Format(mRow_Main("GRUP"), "##0")
            ' The name is looked up with 30 as the first key part and the GRUP value as the
            ' second.
            key(0) = 30
            key(1) = mRow_Main("GRUP")
            Dim row As DataRow = gdtbSname.Rows.Find(key)
            ' When no name is found, FncGET_MSG(87, 87) supplies the text through mstrMsg_1. If
            ' that call returns False, both name fields stay as they are and still hold the
            ' previous row's values.
            If row Is Nothing Then
                With gobjCommDB
                    If .FncGET_MSG(87, 87) Then
                        Me.Fields("H_TENPO_NM").Value = .mstrMsg_1
                        Me.Fields("TENPO_NM").Value = .mstrMsg_1
                    End If
                End With
            Else
                Me.Fields("H_TENPO_NM").Value = CType(row("NM"), String)
                Me.Fields("TENPO_NM").Value = CType(row("NM"), String)
            End If
        ElseIf CInt(mRow_Main("GRUP")) = 999 And CInt(mRow_Main("TENPO")) = 99999 Then
            ' Both codes are set to empty strings and both names to the fixed caption, so no
            ' lookup happens for this row.
            Me.Fields("F_NM").Value = "店舗："
            Me.Fields("F_NM_KEI").Value = "[店舗計]"
            Me.Fields("H_TENPO_CD").Value = ""
            Me.Fields("H_TENPO_NM").Value = "店舗合計"
            Me.Fields("TENPO_CD").Value = ""
            Me.Fields("TENPO_NM").Value = "店舗合計"
        Else
            ' Store row: the code is TENPO with no padding (123 prints as "123"), and the name
            ' comes from gFnc店舗名称取得. That function is called twice with the same argument, once
            ' for the header field and once for the footer field.
            Me.Fields("F_NM").Value = "店舗："
            Me.Fields("F_NM_KEI").Value = "[店舗計]"
            Me.Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Me.Fields("H_TENPO_NM").Value = gFnc店舗名称取得(mRow_Main("TENPO"))
            Me.Fields("TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Me.Fields("TENPO_NM").Value = gFnc店舗名称取得(mRow_Main("TENPO"))
        End If

        ' The "########0" format drops leading zeros, so MAKER 7 prints as "7". The full name
        ' comes from gFncﾒｰｶｰ名称取得.
        Me.Fields("MAKER_CD").Value = Format(mRow_Main("MAKER"), "########0")
        Me.Fields("MAKER_NM").Value = gFncﾒｰｶｰ名称取得(mRow_Main("MAKER"))

        ' Amounts are stored in the fields as formatted strings with thousands separators.
        ' Anything that later reads them as numbers has to parse those strings back.
        Me.Fields("BM_ZAI_UKEI").Value = Format(mRow_Main("BM_ZAI_UKEI"), "###,###,##0")
        Me.Fields("BM_ZAI_DKEI").Value = Format(mRow_Main("BM_ZAI_DKEI"), "###,###,##0")
        ' The SIR fields printed on the line already include IDO. For example, SIR_UKEI 300 plus
        ' IDO_UKEI 50 prints as 350.
        Me.Fields("SIR_UKEI").Value = Format(CDec(mRow_Main("SIR_UKEI")) + CDec(mRow_Main("IDO_UKEI")), "###,###,##0")
        Me.Fields("SIR_DKEI").Value = Format(CDec(mRow_Main("SIR_DKEI")) + CDec(mRow_Main("IDO_DKEI")), "###,###,##0")
        Me.Fields("URI_UKEI").Value = Format(mRow_Main("URI_UKEI"), "###,###,##0")
        Me.Fields("URI_DKEI").Value = Format(mRow_Main("URI_DKEI"), "###,###,##0")
        Me.Fields("EM_ZAI_UKEI").Value = Format(mRow_Main("EM_ZAI_UKEI"), "###,###,##0")
        Me.Fields("EM_ZAI_DKEI").Value = Format(mRow_Main("EM_ZAI_DKEI"), "###,###,##0")
        ' BAIBAI = URI - (BM_ZAI + SIR + IDO - EM_ZAI), taken from the raw row columns rather than
        ' the formatted fields. For example, URI 1000, BM_ZAI 500, SIR 300, IDO 50 and EM_ZAI 200
        ' give 1000 - (500 + 300 + 50 - 200) = 1000 - 650 = 350.
        Me.Fields("BAIBAI_UKEI").Value = Format(CDec(mRow_Main("URI_UKEI")) - (CDec(mRow_Main("BM_ZAI_UKEI")) + CDec(mRow_Main("SIR_UKEI")) + CDec(mRow_Main("IDO_UKEI")) - CDec(mRow_Main("EM_ZAI_UKEI"))), "###,###,##0")
        Me.Fields("BAIBAI_DKEI").Value = Format(CDec(mRow_Main("URI_DKEI")) - (CDec(mRow_Main("BM_ZAI_DKEI")) + CDec(mRow_Main("SIR_DKEI")) + CDec(mRow_Main("IDO_DKEI")) - CDec(mRow_Main("EM_ZAI_DKEI"))), "###,###,##0")

        ' The ratio divides the formatted BAIBAI, parsed back with CDec and so already rounded to
        ' a whole number, by the row's URI, and prints two decimals plus "%". Continuing the
        ' example: 350 / 1000 * 100 = "35.00%". A zero BAIBAI or a zero URI prints "0.00%", which
        ' also avoids dividing by zero.
        If CDec(Me.Fields("BAIBAI_UKEI").Value) = 0 Or CDec(mRow_Main("URI_UKEI")) = 0 Then
            Me.Fields("EKI_RITU_UKEI").Value = Format(0, "###0.00") + "%"
        Else
            Me.Fields("EKI_RITU_UKEI").Value = Format((CDec(Me.Fields("BAIBAI_UKEI").Value) / CDec(mRow_Main("URI_UKEI"))) * 100, "###0.00") + "%"
        End If

        ' Same rule for the DKEI side. The value is computed even when the DKEI columns are
        ' hidden.
        If CDec(Me.Fields("BAIBAI_DKEI").Value) = 0 Or CDec(mRow_Main("URI_DKEI")) = 0 Then
            Me.Fields("EKI_RITU_DKEI").Value = Format(0, "###0.00") + "%"
        Else
            Me.Fields("EKI_RITU_DKEI").Value = Format((CDec(Me.Fields("BAIBAI_DKEI").Value) / CDec(mRow_Main("URI_DKEI"))) * 100, "###0.00") + "%"
        End If

        ' The IDO fields take the raw column values without formatting, unlike the other amounts.
        Me.Fields("IDO_UKEI").Value = mRow_Main("IDO_UKEI")
        Me.Fields("IDO_DKEI").Value = mRow_Main("IDO_DKEI")

        ' Advancing after the fields are filled keeps mintI equal to the number of rows handed
        ' out, which is the value the progress display and the EOF test rely on.
        mintI = mintI + 1

        ' Reports progress as rows fetched so far against the total set in DataInitialize, then
        ' refreshes the display through cntsubFP_Disp.
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)

        '明細行のプリント
        eArgs.EOF = False
    End Sub
    ''' <summary>
    ''' Runs as each detail line is laid out, after FetchData has supplied the row's values. It adds
    ''' a bookmark entry and alternates the background color from line to line.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        ' Builds a bookmark path split on "\" into three levels: the first 3 characters of
        ' TENPO_KEY, the next 5, and the maker code and name. For example, key "00500123" gives
        ' "(事業所：005)\(店舗：00123)" followed by the current text of lblH_TENPO_NM, then "\(ﾌﾞﾗﾝﾄﾞ：7)"
        ' and the maker name.
        Me.Detail.AddBookmark("(事業所：" & Mid(Me.txtTENPO_KEY.Text, 1, 3) & ")\" & _
                              "(店舗：" & Mid(Me.txtTENPO_KEY.Text, 4, 5) & ")" & _
                              Me.lblH_TENPO_NM.Text & "\" & _
                              "(ﾌﾞﾗﾝﾄﾞ：" & Me.txtMAKER_CD.Text & ")" & _
                              Me.txtMAKER_NM.Text)

        ' Lines with an even count get Gainsboro and odd ones the default. Because the count
        ' starts at 0, the first, third and fifth lines are shaded.
        If mintDetailCnt Mod 2 = 0 Then
            Me.Detail.BackColor = Color.Gainsboro
        Else
            ' Nothing assigns the default Color value, Color.Empty, which clears any shading left
            ' from the previous line.
            Me.Detail.BackColor = Nothing
        End If
        mintDetailCnt = mintDetailCnt + 1
    End Sub

    ''' <summary>
    ''' Copies the 30 column captions from entry 1 of gudt帳票ヘッダー項目Data into lblH1 to lblH30,
    ''' matching each label number to the caption with the same number. Entry 1 must be filled
    ''' before the report runs.
    ''' </summary>
    Private Sub subヘッダー項目設定処理()
        Dim i_int As Integer

        '奇数行のヘッダー項目設定
        i_int = 1
        Me.lblH1.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm1
        Me.lblH2.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm2
        Me.lblH3.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm3
        Me.lblH4.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm4
        Me.lblH5.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm5
        Me.lblH6.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm6
        Me.lblH7.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm7
        Me.lblH8.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm8
        Me.lblH9.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm9
        Me.lblH10.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm10
        Me.lblH11.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm11
        Me.lblH12.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm12
        Me.lblH13.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm13
        Me.lblH14.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm14
        Me.lblH15.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm15
        Me.lblH16.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm16
        Me.lblH17.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm17
        Me.lblH18.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm18
        Me.lblH19.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm19
        Me.lblH20.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm20
        Me.lblH21.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm21
        Me.lblH22.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm22
        Me.lblH23.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm23
        Me.lblH24.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm24
        Me.lblH25.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm25
        Me.lblH26.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm26
        Me.lblH27.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm27
        Me.lblH28.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm28
        Me.lblH29.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm29
        Me.lblH30.Text = gudt帳票ヘッダー項目Data(i_int).mstrHeaderNm30

    End Sub
    ''' <summary>
    ''' Recomputes BAIBAI and EKI_RITU for the store footer from the values already in the footer's
    ''' text boxes, instead of summing each line's ratio. For example, lines with URI 1000 and
    ''' BAIBAI 350 and with URI 3000 and BAIBAI 300 give 650 / 4000 = 16.25%, not the 22.5% average
    ''' of 35% and 10%.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format

        ' Every input box is parsed with CDec when the footer is formatted, so each one must hold
        ' text that parses as a number at that point, with group separators allowed. Empty or
        ' non-numeric text throws.
        Me.txtTENPO_BAIBAI_UKEI.Text = Format((CDec(Me.txtTENPO_URI_UKEI.Text) - (CDec(Me.txtTENPO_BM_ZAI_UKEI.Text) + CDec(Me.txtTENPO_SIR_UKEI.Text) + CDec(Me.txtTENPO_IDO_UKEI.Text) - CDec(Me.txtTENPO_EM_ZAI_UKEI.Text))), "###,###,##0")
        Me.txtTENPO_BAIBAI_DKEI.Text = Format((CDec(Me.txtTENPO_URI_DKEI.Text) - (CDec(Me.txtTENPO_BM_ZAI_DKEI.Text) + CDec(Me.txtTENPO_SIR_DKEI.Text) + CDec(Me.txtTENPO_IDO_DKEI.Text) - CDec(Me.txtTENPO_EM_ZAI_DKEI.Text))), "###,###,##0")
        ' Same zero guard as in FetchData: a zero BAIBAI or a zero URI prints "0.00%" instead of
        ' dividing.
        If CDec(Me.txtTENPO_BAIBAI_UKEI.Text) = 0 Or CDec(Me.txtTENPO_URI_UKEI.Text) = 0 Then
            Me.txtTENPO_EKI_RITU_UKEI.Text = Format(0, "###0.00") + "%"
        Else
            Me.txtTENPO_EKI_RITU_UKEI.Text = Format((CDec(Me.txtTENPO_BAIBAI_UKEI.Text) / CDec(Me.txtTENPO_URI_UKEI.Text)) * 100, "###0.00") + "%"
        End If
        ' DKEI side, computed even when gintIni下代表示 has hidden these boxes.
        If CDec(Me.txtTENPO_BAIBAI_DKEI.Text) = 0 Or CDec(Me.txtTENPO_URI_DKEI.Text) = 0 Then
            Me.txtTENPO_EKI_RITU_DKEI.Text = Format(0, "###0.00") + "%"
        Else
            Me.txtTENPO_EKI_RITU_DKEI.Text = Format((CDec(Me.txtTENPO_BAIBAI_DKEI.Text) / CDec(Me.txtTENPO_URI_DKEI.Text)) * 100, "###0.00") + "%"
        End If

    End Sub

    ''' <summary>
    ''' Fills the condition labels in the header. It collects the selected ranges into a table,
    ''' orders them by their POSY value, and places them into label slots 1 to 10 in that order. It
    ''' then shows the captions of the chosen radio options in lbl11 and lbl12.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim dtbSerch_Sort As New DataTable '検索条件設定用ソートデータテーブル
        Dim strSort As String = " POSY "
        Dim dtbSj As DataTable
        Dim intMaxCnt As Integer '検索条件設定項目数
        'データテーブル作成
        Call subdtbTilet_New_Set(dtbSerch_Sort)
        ' Starts at -1 so that, after Sub検索条件格納 adds n rows, it holds n - 1, the index of the last
        ' row. Sub検索条件設定 uses that as its inclusive upper bound, and no rows leaves -1, so its
        ' loop never runs.
        intMaxCnt = -1
        '検索条件格納
        Call Sub検索条件格納(dtbSerch_Sort, intMaxCnt)

        ' The DataView only orders its view, not the table's Rows collection, which Sub検索条件設定
        ' reads by index. So the rows are copied in view order into an empty copy of the schema.
        ' For example, rows added with POSY 3, 1 and 2 come out as 1, 2, 3, and the row with POSY
        ' 1 lands in lbl1.
        Dim dtvList As DataView = dtbSerch_Sort.DefaultView
        ' Clone copies only the columns, so dtbSj starts empty and ImportRow adds the rows in
        ' sorted order.
        dtbSj = dtbSerch_Sort.Clone
        dtvList.Sort = strSort
        For Each dtrCurrent As DataRowView In dtvList
            dtbSj.ImportRow(dtrCurrent.Row)
        Next

        ' The unsorted table is emptied and replaced by the sorted copy before it is passed on.
        dtbSerch_Sort.Clear()
        dtbSerch_Sort = dtbSj

        '検索条件設定
        Call Sub検索条件設定(dtbSerch_Sort, intMaxCnt)

        dtbSerch_Sort = Nothing

        Dim i_int As Integer

        ' The loop runs exactly twice, and each pass handles one radio group. Pass 1 writes lbl11
        ' and pass 2 writes lbl12.
        For i_int = 1 To 2

            If i_int = 1 Then

                ' The label is shown only when the group's mintFlag is 1. Its text is the group
                ' name, two spaces, and the option name picked by gintRbnFlag1 (1 to 4). Any other
                ' flag value makes the label visible but leaves its layout text unchanged.
                If gudtラジオボックス項目Data(1).mintFlag = 1 Then
                    Me.lbl11.Visible = True
                    If gintRbnFlag1 = 1 Then
                        Me.lbl11.Text = gudtラジオボックス項目Data(1).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(1).mstrchkNm1
                    ElseIf gintRbnFlag1 = 2 Then
                        Me.lbl11.Text = gudtラジオボックス項目Data(1).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(1).mstrchkNm2
                    ElseIf gintRbnFlag1 = 3 Then
                        Me.lbl11.Text = gudtラジオボックス項目Data(1).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(1).mstrchkNm3
                    ElseIf gintRbnFlag1 = 4 Then
                        Me.lbl11.Text = gudtラジオボックス項目Data(1).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(1).mstrchkNm4
                    End If
                End If

            ElseIf i_int = 2 Then

                ' Same rule for the second group, whose selector gintRbnFlag2 covers options 1 to
                ' 6. The same variable also decides in Sub検索条件格納 whether the year-month range is
                ' listed.
                If gudtラジオボックス項目Data(2).mintFlag = 1 Then
                    Me.lbl12.Visible = True
                    If gintRbnFlag2 = 1 Then
                        Me.lbl12.Text = gudtラジオボックス項目Data(2).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(2).mstrchkNm1
                    ElseIf gintRbnFlag2 = 2 Then
                        Me.lbl12.Text = gudtラジオボックス項目Data(2).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(2).mstrchkNm2
                    ElseIf gintRbnFlag2 = 3 Then
                        Me.lbl12.Text = gudtラジオボックス項目Data(2).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(2).mstrchkNm3
                    ElseIf gintRbnFlag2 = 4 Then
                        Me.lbl12.Text = gudtラジオボックス項目Data(2).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(2).mstrchkNm4
                    ElseIf gintRbnFlag2 = 5 Then
                        Me.lbl12.Text = gudtラジオボックス項目Data(2).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(2).mstrchkNm5
                    ElseIf gintRbnFlag2 = 6 Then
                        Me.lbl12.Text = gudtラジオボックス項目Data(2).mstrGbxNm + Space(2) + gudtラジオボックス項目Data(2).mstrchkNm6
                    End If
                End If

            End If
        Next


    End Sub

    ''' <summary>
    ''' Gives an empty table the five columns that Sub検索条件格納 fills and Sub検索条件設定 reads. Calling it
    ''' twice on the same table would throw, because the columns would already exist.
    ''' </summary>
    Private Sub subdtbTilet_New_Set(ByRef dtbtitle As DataTable)
        '更新ファイルデータテーブルのテーブル設定

        dtbtitle.Clear()
        'ファイルデータテーブルの列を作成する
        dtbtitle.Columns.Add("NAME", GetType(String))
        ' POSY is typed Integer so that sorting on it in sub検索条件設定処理 is numeric. Position 10
        ' therefore sorts after 9, not between 1 and 2 as text would.
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' The column is named "To", but the other routines write and read it as "TO". That works
        ' because DataColumnCollection name lookup ignores case when only one column matches.
        dtbtitle.Columns.Add("To", GetType(String))
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))
        '初期値を設定する
        dtbtitle.Columns("NAME").DefaultValue = ""
        ' Defaults fill any column a new row does not set. Every row added in Sub検索条件格納 sets all
        ' five columns explicitly, so these only serve as a fallback.
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Walks condition items 1 to C_年月日 and adds a row for each selected one, counting the added
    ''' rows in intJ. A flag of 1 adds the From/To texts from the print-range form. For items 1, 6,
    ''' 7, 8 and 19, a flag of 10 adds a fixed "自由選択" row with no To part.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim i_int As Integer
        Dim drwNewRow As DataRow
        'データテーブルに格納
        For i_int = 1 To C_年月日
            ' Reads item flags, positions and range text straight from the gFrmプリント範囲 form, so
            ' that form and its text boxes must still exist and hold the user's entries while the
            ' report initializes.
            With gFrmプリント範囲
                Select Case i_int
                    Case 1
                        ' A flag of 1 records the name with "*" removed, the From and To texts
                        ' from the matching pair of text boxes, and the item's own TOFLAG, which
                        ' decides later whether the To part prints.
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                        ' A flag value cannot be both 1 and 10, so each item adds at most one row.
                        ' The fixed row sets TOFLAG to 0, so only "自由選択" prints, with no range.
                        If .gudt項目Data(i_int).mintFlag = 10 Or .gudt項目Data(i_int).mintFlag = 10 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = "自由選択"
                            drwNewRow.Item("TO") = ""
                            drwNewRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 2
                        ' The year-month range is listed only when the second radio group's
                        ' selector is 6. With any other option it is skipped even if its flag is
                        ' 1, so it never takes a label slot.
                        If gintRbnFlag2 = 6 Then
                            If .gudt項目Data(i_int).mintFlag = 1 Then
                                intJ += 1
                                drwNewRow = dtbTitle.NewRow
                                drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                                drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                                drwNewRow.Item("FROM") = gFrmプリント範囲.txt年月From.Text
                                drwNewRow.Item("TO") = gFrmプリント範囲.txt年月To.Text
                                drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                                dtbTitle.Rows.Add(drwNewRow)
                            End If
                        End If

                    ' From here on each item follows the same pattern as Case 1. Only the source
                    ' text boxes differ, and the counter intJ rises by one for every row added.
                    Case 3
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt日付From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt日付To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 4
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt大分類To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 5
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt分類From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt分類To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 6
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt部門From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt部門To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                        If .gudt項目Data(i_int).mintFlag = 10 Or .gudt項目Data(i_int).mintFlag = 10 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = "自由選択"
                            drwNewRow.Item("TO") = ""
                            drwNewRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 7
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                        If .gudt項目Data(i_int).mintFlag = 10 Or .gudt項目Data(i_int).mintFlag = 10 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = "自由選択"
                            drwNewRow.Item("TO") = ""
                            drwNewRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 8
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                        If .gudt項目Data(i_int).mintFlag = 10 Or .gudt項目Data(i_int).mintFlag = 10 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = "自由選択"
                            drwNewRow.Item("TO") = ""
                            drwNewRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 9
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt商品From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt商品To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 10
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt得意先To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 11
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt担当者To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 12
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 13
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt委託From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt委託To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 14
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 15
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txtレジTo.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 16
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt品番From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt品番to.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 17
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 18
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 19
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt季節From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt季節To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                        If .gudt項目Data(i_int).mintFlag = 10 Or .gudt項目Data(i_int).mintFlag = 10 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = "自由選択"
                            drwNewRow.Item("TO") = ""
                            drwNewRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                    Case 20
                        If .gudt項目Data(i_int).mintFlag = 1 Then
                            intJ += 1
                            drwNewRow = dtbTitle.NewRow
                            drwNewRow.Item("POSY") = .gudt項目Data(i_int).mintPosY
                            drwNewRow.Item("NAME") = Replace(.gudt項目Data(i_int).mstrName, "*", "")
                            drwNewRow.Item("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drwNewRow.Item("TO") = gFrmプリント範囲.txt年月日To.Text
                            drwNewRow.Item("TOFLAG") = .gudt項目Data(i_int).mintToTxtFlag
                            dtbTitle.Rows.Add(drwNewRow)
                        End If
                End Select
            End With
        Next

    End Sub

    ''' <summary>
    ''' Writes the sorted condition rows to label slots 1 to 10: row i goes to lbl(i+1) with its
    ''' lbl(i+1)From, lbl(i+1)Kara and lbl(i+1)To. Rows at index 10 or above match no Case and are
    ''' not shown. Labels are only ever made visible here, never hidden.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim i_int As Integer

        ' intmax is the index of the last row, counted by Sub検索条件格納, and it must not exceed the
        ' row count minus one, or Rows(i_int) throws.
        For i_int = 0 To intmax
            With dtbTitle.Rows(i_int)
                Select Case i_int
                    Case 0
                        ' The Kara and To labels appear only when TOFLAG is 1. Otherwise the slot
                        ' shows just the name and the From text, which is how the "自由選択" rows
                        ' print.
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl1Kara.Visible = True
                            Me.lbl1To.Visible = True
                            Me.lbl1To.Text = CType(.Item("TO"), String)
                        End If
                        ' The name and From text are always shown for an occupied slot, whatever
                        ' TOFLAG is.
                        Me.lbl1.Visible = True
                        Me.lbl1From.Visible = True
                        Me.lbl1.Text = CType(.Item("NAME"), String)
                        Me.lbl1From.Text = CType(.Item("FROM"), String)
                    Case 1
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl2Kara.Visible = True
                            Me.lbl2To.Visible = True
                            Me.lbl2To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl2.Visible = True
                        Me.lbl2From.Visible = True
                        Me.lbl2.Text = CType(.Item("NAME"), String)
                        Me.lbl2From.Text = CType(.Item("FROM"), String)
                    Case 2
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl3Kara.Visible = True
                            Me.lbl3To.Visible = True
                            Me.lbl3To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl3.Visible = True
                        Me.lbl3From.Visible = True
                        Me.lbl3.Text = CType(.Item("NAME"), String)
                        Me.lbl3From.Text = CType(.Item("FROM"), String)
                    Case 3
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl4Kara.Visible = True
                            Me.lbl4To.Visible = True
                            Me.lbl4To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl4.Visible = True
                        Me.lbl4From.Visible = True
                        Me.lbl4.Text = CType(.Item("NAME"), String)
                        Me.lbl4From.Text = CType(.Item("FROM"), String)
                    Case 4
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl5Kara.Visible = True
                            Me.lbl5To.Visible = True
                            Me.lbl5To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl5.Visible = True
                        Me.lbl5From.Visible = True
                        Me.lbl5.Text = CType(.Item("NAME"), String)
                        Me.lbl5From.Text = CType(.Item("FROM"), String)
                    Case 5
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl6Kara.Visible = True
                            Me.lbl6To.Visible = True
                            Me.lbl6To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl6.Visible = True
                        Me.lbl6From.Visible = True
                        Me.lbl6.Text = CType(.Item("NAME"), String)
                        Me.lbl6From.Text = CType(.Item("FROM"), String)
                    Case 6
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl7Kara.Visible = True
                            Me.lbl7To.Visible = True
                            Me.lbl7To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl7.Visible = True
                        Me.lbl7From.Visible = True
                        Me.lbl7.Text = CType(.Item("NAME"), String)
                        Me.lbl7From.Text = CType(.Item("FROM"), String)
                    Case 7
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl8Kara.Visible = True
                            Me.lbl8To.Visible = True
                            Me.lbl8To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl8.Visible = True
                        Me.lbl8From.Visible = True
                        Me.lbl8.Text = CType(.Item("NAME"), String)
                        Me.lbl8From.Text = CType(.Item("FROM"), String)
                    Case 8
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl9Kara.Visible = True
                            Me.lbl9To.Visible = True
                            Me.lbl9To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl9.Visible = True
                        Me.lbl9From.Visible = True
                        Me.lbl9.Text = CType(.Item("NAME"), String)
                        Me.lbl9From.Text = CType(.Item("FROM"), String)
                    ' Slot 10 is the last one. An eleventh selected condition would be counted but
                    ' never displayed.
                    Case 9
                        If CType(.Item("TOFLAG"), Integer) = 1 Then
                            Me.lbl10Kara.Visible = True
                            Me.lbl10To.Visible = True
                            Me.lbl10To.Text = CType(.Item("TO"), String)
                        End If
                        Me.lbl10.Visible = True
                        Me.lbl10From.Visible = True
                        Me.lbl10.Text = CType(.Item("NAME"), String)
                        Me.lbl10From.Text = CType(.Item("FROM"), String)
                End Select
            End With
        Next

    End Sub


End Class
