''' <summary>
''' SK3004 ﾌﾞﾗﾝﾄﾞ別売買実績表 のグローバル変数。mFrmSK3004 と RptSK3004_Out が読み書きする。
''' </summary>
Public Module mSK3004

#Region "構造体"
    '帳票ヘッダー項目（画面定義の帳票ヘッダーA-D）
    Public Structure 帳票ヘッダー項目Data
        ''' <summary>
        ''' Thirty name slots per header. gudt帳票ヘッダー項目Data(4) declares five of these, indexed 0 to
        ''' 4.
        ''' </summary>
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    '集計明細１行分（店舗・ブランド別の金額）
    Public Structure ItemData
        ''' <summary>
        ''' Keyed by store, brand and group, followed by ten Decimal amounts in _Ukei/_Dkei pairs
        ''' for Bm_Zai, Sir, Ido, Uri and Em_Zai.
        ''' </summary>
        Dim intTENPO As Integer
        Dim intMaker As Integer
        Dim intGrup As Integer
        Dim decBm_Zai_Ukei As Decimal
        Dim decBm_Zai_Dkei As Decimal
        Dim decSir_Ukei As Decimal
        Dim decSir_Dkei As Decimal
        Dim decIdo_Ukei As Decimal
        Dim decIdo_Dkei As Decimal
        Dim decUri_Ukei As Decimal
        Dim decUri_Dkei As Decimal
        Dim decEm_Zai_Ukei As Decimal
        Dim decEm_Zai_Dkei As Decimal
    End Structure
#End Region

#Region "プログラム情報"
    ''' <summary>
    ''' Used as the prefix of window titles, e.g. the settings dialog shows "SK3004 設定".
    ''' </summary>
    Public gstrPGMID As String = "SK3004"
    Public gstrVER As String = "Ver 1.00"
    ''' <summary>
    ''' Joined without a separator to the screen-definition file name in subプリンター設定, so it has to
    ''' end with one.
    ''' </summary>
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gHeaderTitle As String = ""
    ''' <summary>
    ''' Set by subプリンター設定. The settings dialog treats a blank value as "use the default printer".
    ''' </summary>
    Public gstrPrinterNm As String = ""
    '1:表示 2:即印字 3:ＰＤＦ
    Public gintPrintType As Integer
    ''' <summary>
    ''' mFrmRptPrint_Shown points this at its own progress control before it builds and runs the
    ''' report.
    ''' </summary>
    Public gcntFP As Frmプリント範囲.CntFP
#End Region

#Region "初期設定ファイルの写し"
    ''' <summary>
    ''' Typed counterparts of the string fields of clsCommDB.XmlData初期設定, with Boolean or Long where
    ''' the name's prefix says so.
    ''' </summary>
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
    '会社のシステム情報
    Public gint期首 As Integer
    Public gint締日 As Integer
#End Region

#Region "ファンクションキーの色"
    ''' <summary>
    ''' One background/foreground pair for each output type: display, immediate print, PDF and CSV.
    ''' </summary>
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "集計用"
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    ''' <summary>
    ''' Has to be filled before mFrmRptPrint is shown, because RptSK3004_Out counts its rows when it
    ''' is constructed.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbSname As New DataTable
    Public gdtbTenpoTotal As New DataTable
    Public gItemData As ItemData
    'プリント店舗：個別店舗・事業部合計・店舗合計
    Public gblnItemTenpo As Boolean
    Public gblnGrup As Boolean
    Public gblnAllTenpo As Boolean
    Public gobj日付管理 As New Frm集計明細.cls日付管理
#End Region

End Module
