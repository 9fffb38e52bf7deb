' Produces a per-maker (brand) trading summary of opening stock, purchases, sales, closing stock
' and gross profit, by store, by division and for all stores. Load sets up the shared connection
' and settings, and reads the screen definition XML; if the file is missing, it writes a default
' one first. Shown hands control to the shared print range form, which calls back into this form's
' handlers; gFrmプリント範囲_Out does the work. A run drives the shared aggregation form through three
' passes and folds every result row into gdtbMain, keyed by group, store and maker. It then sorts
' the table for the report form, a PDF file or a CSV file. Both forms share the item arrays, the
' common DB object and global flags, so Load must finish before Shown, and FormClosed writes
' settings back.
Imports NnsTextBox.NnsTextBox
Imports Frmプリント範囲.mFrmプリント範囲
Imports Frm集計明細.mFrm集計明細
Imports clsCommDB.mclsCommDB
Public Class mFrmSK3004

#Region "定数定義"

    '**********************************
    '* F1/F5/F12 ｺﾝﾄﾛｰﾙView
    '**********************************
    Private Const C_F終了 = 1               '担当終了
    ''' <summary>
    ''' Slot indexes into the print range form's function-key arrays (CntFP and Fkey); Shown sets
    ''' each key's label and colours by these numbers, and gFrmプリント範囲_Out receives one of them as
    ''' the pressed key.
    ''' </summary>
    Private Const C_F中止 = 3               '中止
    Private Const C_F印刷 = 5               '印刷
    Private Const C_F即印刷 = 6             '即印刷
    Private Const C_FＰＤＦ = 7             'ＰＤＦ
    Private Const C_FＣＳＶ = 8            'ＣＳＶ
    Private Const C_F実行 = 12              '実行
    Private Const C_F担当 = 13              '担当者
    Private Const C_F設定 = 17              '設定

    '**********************************
    '* Command
    '**********************************
    Private Const C_店舗 As Integer = 1      '店舗
    ''' <summary>
    ''' Item numbers index gudt項目Data and gudtCommandData; slot 0 of gudt項目Data holds the report
    ''' title entry, and each number here must match the record passed with it in subXml_to_項目Data.
    ''' </summary>
    Private Const C_年月 As Integer = 2      '基準年月
    Private Const C_日付 As Integer = 3       '日付
    Private Const C_大分 As Integer = 4      '大分類
    Private Const C_分類 As Integer = 5       '分類
    Private Const C_部門 As Integer = 6       '部門
    Private Const C_仕入先 As Integer = 7       '仕入先
    Private Const C_メーカー As Integer = 8       'メーカー
    Private Const C_商品 As Integer = 9       '商品
    Private Const C_得意先 As Integer = 10       '得意先
    Private Const C_担当者 As Integer = 11       '担当者
    Private Const C_担当者変更 As Integer = 91    '担当者変更
    Private Const C_クラス As Integer = 12       'クラス
    Private Const C_委託 As Integer = 13       '委託
    Private Const C_レポート As Integer = 14       'レポート
    Private Const C_レジ As Integer = 15       'レジ番号
    Private Const C_品番 As Integer = 16       '品番
    Private Const C_カラー As Integer = 17       'カラー
    Private Const C_サイズ As Integer = 18       'サイズ
    Private Const C_季節 As Integer = 19       '季節
    Private Const C_年月日 As Integer = 20       '年月日


    '**********************************
    '* from To Configration
    '**********************************
    Private Const C_店舗F As Integer = 1
    ''' <summary>
    ''' Used only as field positions when splitting a report header record: From values sit at odd
    ''' positions and To values at the even position after them.
    ''' </summary>
    Private Const C_年月F As Integer = 3
    Private Const C_日付F As Integer = 5
    Private Const C_大分F As Integer = 7
    Private Const C_分類F As Integer = 9
    Private Const C_部門F As Integer = 11
    Private Const C_仕入先F As Integer = 13
    Private Const C_メーカーF As Integer = 15
    Private Const C_商品F As Integer = 17
    Private Const C_得意先F As Integer = 19
    Private Const C_担当者F As Integer = 21
    Private Const C_クラスF As Integer = 23
    Private Const C_委託F As Integer = 25
    Private Const C_レポートF As Integer = 27
    Private Const C_レジF As Integer = 29
    Private Const C_品番F As Integer = 31
    Private Const C_カラーF As Integer = 33
    Private Const C_サイズF As Integer = 35
    Private Const C_季節F As Integer = 37
    Private Const C_年月日F As Integer = 39

    Private Const C_店舗T As Integer = 2
    Private Const C_年月T As Integer = 4
    Private Const C_日付T As Integer = 6
    Private Const C_大分T As Integer = 8
    Private Const C_分類T As Integer = 10
    Private Const C_部門T As Integer = 12
    Private Const C_仕入先T As Integer = 14
    Private Const C_メーカーT As Integer = 16
    Private Const C_商品T As Integer = 18
    Private Const C_得意先T As Integer = 20
    Private Const C_担当者T As Integer = 22
    Private Const C_クラスT As Integer = 24
    Private Const C_委託T As Integer = 26
    Private Const C_レポートT As Integer = 28
    Private Const C_レジT As Integer = 30
    Private Const C_品番T As Integer = 32
    Private Const C_カラーT As Integer = 34
    Private Const C_サイズT As Integer = 36
    Private Const C_季節T As Integer = 38
    Private Const C_年月日T As Integer = 40

    'チェックボックス
    Private Const C_チェック1 As Integer = 1

    ''' <summary>
    ''' Numbers 1 and 2 select entries in gudtチェックボックス項目Data and gudtラジオボックス項目Data; checkbox entry 1
    ''' is the group whose three boxes choose per-store, division and all-store rows.
    ''' </summary>
    Private Const C_チェック2 As Integer = 2

    Private Const C_ラジオ1 As Integer = 1

    Private Const C_ラジオ2 As Integer = 2

    'B/S項目Data Head項目
    Private Const C_ヘッダー1 As Integer = 1
    ''' <summary>
    ''' Header records A to D are stored at entries 1 to 4 of gudt帳票ヘッダー項目Data.
    ''' </summary>
    Private Const C_ヘッダー2 As Integer = 2
    Private Const C_ヘッダー3 As Integer = 3
    Private Const C_ヘッダー4 As Integer = 4

    '順位進捗
    '順位進捗=0
    Private Const C_基本 As Integer = 0

    '順位進捗=1
    Private Const C_バラ As Integer = 1

#End Region

#Region "プライベート変数宣言"

    'このフォームでDB接続を開いた場合True
    Private mblnDBOpen As Boolean

    '画面定義情報読込用
    Private mstr画面定義_File As String = "\INI\SK3004_ﾌﾞﾗﾝﾄﾞ別売買実績表.xml"
    '画面定義情報の格納場所を設定
    Private mstrXml画面定義_File As String

    ''' <summary>
    ''' The screen definition file is both read and written with this Shift_JIS encoding, so the two
    ''' directions agree on the bytes.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the raw comma-separated records; subXml_to_項目Data splits them into the shared item
    ''' arrays, and Shown reads the printer name from it directly.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing
    '設定クラスの格納
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Total rows returned by the three aggregation passes of the last run; every output key checks
    ''' that it is above zero before producing a report, PDF or CSV.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = Nothing
    Private mdecRec_Cnt_M As Decimal = Nothing
    Private mdecRec_Cnt_T As Decimal = Nothing

    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    ''' <summary>
    ''' Raw command-line text, captured in Load before the definition file is parsed, because that
    ''' parse ends by splitting it into gudtCommandData.
    ''' </summary>
    Private mstrCommand As String

#End Region

#Region "Xmlデータ構造体"
    ''' <summary>
    ''' Each member holds one comma-separated record whose field 0 is a placeholder; members
    ''' declared with Dim in a structure are public, so XmlSerializer writes each one as its own
    ''' element.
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
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String

    End Structure
#End Region

#Region "メイン起動"
    ''' <summary>
    ''' Entry point: runs this form as the main window, so the message loop ends when it closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New mFrmSK3004())
    End Sub
#End Region

#Region "フォームClosed処理"
    ''' <summary>
    ''' Stores the current staff code, staff level and last CSV folder into the shared settings
    ''' before psb共通終了 runs, then releases the shared objects.
    ''' </summary>
    Private Sub mFrmSK3004_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The staff code is written five digits wide, e.g. 123 becomes 00123.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")       '担当者
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")    '担当Level
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast 'CSV書込Folder
        gobjCommDB.psb共通終了()

        ' The connection is closed only when Load opened it; a connection taken over from the
        ' shared module stays open for its owner.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjSname = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub
#End Region

#Region "フォームLoad処理"
    ''' <summary>
    ''' Prepares everything Shown needs: common start-up, the connection, shared settings in
    ''' globals, the screen definition, the company's period data and the two lookup tables. Any
    ''' start-up or connection failure shows a message and ends the program.
    ''' </summary>
    Private Sub mFrmSK3004_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The startup path is the base of the definition file path, and it is given to the common
        ' DB object before pfc共通開始 runs.
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        'プログラム開始処理
        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
            End
        End If

        ' If the shared connection is already open, it is reused and this form does not own it;
        ' otherwise a new one is opened, and mblnDBOpen marks it for closing in FormClosed.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master access object and helper form is given this one connection and the common
        ' DB object here, before any lookup in this form uses them.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Copies the loaded start-up settings into globals; gintIni処理店舗, gintIniCSV_WRITE_Last and
        ' gintIni下代表示 among them steer store filtering, the CSV folder and the cost columns later
        ' in this form.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社      '会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗      '店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称      '名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末      '端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称  '端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者    '担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動  '複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル  'オラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH  'CSV読込み
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast 'CSV読込み
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH 'CSV書込み
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast 'CSV書込み
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH  'EXCEL
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH  'PDF
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH   'LOG
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG   'LOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level   '端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level   '担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode   'メンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック '実行
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord  '実行チェック
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo   'プリント
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索 '検索Item
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗 '処理店舗Item
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター 'プリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日  '週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示  '下代表示

        ' Must come before subXml_画面定義_Read, whose parsing step splits this text into
        ' gudtCommandData.
        mstrCommand = Command()
        subXml_画面定義_Read()

        ' Clears the system record buffer, keys it by company, then reads the period start and
        ' closing day that each run gives to the date manager.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        '参照テーブル用テーブル作成
        subMainDataTable_Set()

        '名称マスタ用テーブル作成
        subGetSnameNM()

    End Sub
#End Region

#Region "フォームShown処理"
    ''' <summary>
    ''' Wires the print range form to this form's handlers, copies the item definitions to it, sets
    ''' its header and function keys, applies command-line options and shows it modally; when it
    ''' closes, this form closes and the program ends.
    ''' </summary>
    Private Sub FrmSK3004_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim intI As Integer

        ' Each handler below must have a signature that matches its event; the print range form
        ' raises these events for key, focus, text, option, checkbox and button actions.
        With gFrmプリント範囲
            'イベントを結び付ける。 
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            .mstr画面定義_File = mstr画面定義_File

            ' Arrays are reference types, so after each assignment the print range form works on
            ' the same arrays as this form; checkbox defaults set through it further down are seen
            ' here too.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            'frmプリント範囲-----------------------------------------------------
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            .CntHP.mcntHP_Init()                                 'ヘッダー初期化

            .CntHP.mcntHP_NAME(0) = gHeaderTitle                  'プログラム名称
            .CntHP.mcntHP_NAME(1) = gstrIni名称                          '名称
            .CntHP.mcntHP_NAME(2) = gstrVER                          'VERsion
            .CntHP.mcntHP_NAME(3) = "店舗番号:"                          '店舗
            ' Format ####0 prints no leading zeros, e.g. store 7 shows as 7.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"                          '端末
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"                            '担当者
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' A printer name from the definition file is shown in header slot 11 only when it is
            ' not blank.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター     'プリンター
            End If

            .CntHP.mcntHP_Disp()                                 '表示処理

            '----------------------------------------ファンクションキー
            .CntFP.mcntFP_Init()                                 'ファンクション初期化

            '初期可能Fkey
            .CntFP.mcntFPintF_FUNC(0) = True
            ' Slots 0 and 1 start enabled; each key below then gets its enabled state, label,
            ' caption and colours by its slot number.
            .CntFP.mcntFPintF_FUNC(1) = True

            '終了
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            '中止
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            '印刷
            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            '担当者
            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            '全Fkey表示
            For intI = 1 To 24
                ' Copies each slot's enabled state into the form's Fkey array, for all 24 slots,
                ' before the key row is drawn.
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next
            .CntFP.cntsubFP_Disp(1)


            .mblnChk_Cancel = False
            ' Redisplays the staff number zero-padded, e.g. 123 becomes 00123, replacing the ####0
            ' form set above.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()                                 '表示処理

            'Fkey設定
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True
            ' Applies the Fkey states just set, which turn on all eight keys, including those
            ' first defined as disabled.
            .subFkey_Function()

            ' All three output-level boxes start ticked, so a run with no changes produces
            ' per-store, division and all-store rows.
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True '個別店舗
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True '事業部合計
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm3_Chk = True '店舗合計
            ' Runs after the arrays are shared, so the radio option it picks lands in the array
            ' that the print range form uses.
            subCommand_処理()
            ' ShowDialog blocks until the print range form closes. This host form then closes and
            ' the program ends; Mono closes no disabled form, so it is enabled first.
            .ShowDialog()
            Me.Enabled = True
            Me.Close()
        End With
    End Sub
#End Region

#Region "コマンドライン処理"
    ''' <summary>
    ''' Chooses the first option of radio group 2 from the first command-line field (stored in the
    ''' store slot), but only when that group's flag is 1.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲
            Select Case .gudtラジオボックス項目Data(C_ラジオ2).mintFlag
                Case 1
                    ' In Visual Basic a string equals Nothing when it is empty too, so a missing
                    ' or empty argument selects option 6, as do non-numeric text, 0 and any number
                    ' above 5. For example, an argument of 3 ticks option 3. Numeric text beyond
                    ' the Integer range makes CInt throw.
                    If gudtCommandData(C_店舗).mstrConnand = Nothing Then
                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                    Else
                        If IsNumeric(gudtCommandData(C_店舗).mstrConnand) = False Then
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                        Else
                            If CInt(gudtCommandData(C_店舗).mstrConnand) = 0 Then
                                .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                            Else
                                Select Case CInt(gudtCommandData(C_店舗).mstrConnand)
                                    Case 1
                                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True
                                    Case 2
                                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True
                                    Case 3
                                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                                    Case 4
                                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True
                                    Case 5
                                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True
                                    Case 6
                                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                                    Case Else
                                        .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                                End Select
                            End If
                        End If
                    End If
                Case Else
            End Select
        End With
    End Sub
#End Region

#Region "Xml関連処理"

    ''' <summary>
    ''' Loads the definition file from the startup folder and fills the item arrays; when the file
    ''' is absent, a default is built, saved and parsed instead.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            Dim rdr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' Deserialize returns the structure as an Object, so CType unboxes it; the reader
                ' is closed before parsing starts.
                mXml画面定義 = CType(serializer.Deserialize(rdr), XmlData)
                rdr.Close()
                ' Errors raised while splitting the records land in the same handler, so a record
                ' with too few fields also shows message 90 and ends the program.
                subXml_to_項目Data()

            Catch ex As System.Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                rdr.Close()

                ' If deserialization fails, a message is shown and the program ends without loading
                ' item data, as it does when the settings file or the database fails.
                End

            End Try

        Else
            'ファイルが存在しない
            subXML_NoFile()
            subXml_to_項目Data()
        End If

    End Sub
    ''' <summary>
    ''' Builds the default definition records and saves them, so later starts read the file instead
    ''' of these literals.
    ''' </summary>
    Private Sub subXML_NoFile()
        ' This record names the field layout of the item records: 1 caption, 2 flag, 3 key, 4 and
        ' 5 position, then index, tab, home, order, note flag, note text, ToTxtFlag, initial From
        ' and To, maximum bytes, copy flag and two memos, matching positions 1 to 18 in
        ' sub各項目定義変換処理.
        mXml画面定義.Xml名称 = "Dummy,Name            ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,            ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,ﾌﾞ ﾗ ﾝ ﾄﾞ 別 売 買 実 績 表                                     ,                  ,"
        ' Worked example: the store record's flag field 0010 parses to 10, which makes store a
        ' selection-list item in every run, and its initial range is 0 to 99999.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:    ,0010,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:      ,0001,000,0220,0228,0003,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,売上期間*:      ,0000,001,0220,0280,0000,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000007,00000000,売上期間を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:      ,0000,004,0220,0234,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:          ,0000,005,0220,0286,0000,0001,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:          ,0000,006,0220,0336,0000,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:      ,0000,007,0220,0386,0000,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*:  ,0000,008,0220,0386,0000,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:          ,0000,010,0220,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:      ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:    　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:    　,0000,009,0220,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託:     　    ,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,順位:       ,0000,015,0220,0332,0000,0001,0999,00001,0000,レポート　            ,000000000,0000000000000,0000000000999,0000000003,00000001,順位を設定してください。　                      　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号:       ,0000,020,0220,0430,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' The product-number record keeps text bounds: a blank From and fifteen z characters as
        ' To, which sub集計明細_共通項目作成 treats as no filter.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　 　,0000,021,0220,0436,0000,0001,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*:    　,0000,021,0220,0286,0000,0001,0999,00001,0000,カラー　　            ,000000000,0000000000000,0000000000999,0000000003,00000001,カラーを設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　 　,0000,021,0220,0486,0000,0001,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　 　,0001,021,0220,0176,0002,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        mXml画面定義.Xml年月日 = "Dummy,売上対象期間*:,0000,001,0220,0332,0000,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        ' Checkbox and radio records use a different layout: 1 group flag, 2 caption, 3 to 6
        ' position and size, then four fields per box (flag, X, Y, label) for six boxes, ending at
        ' position 30.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,420,590,062,1,152,024,個別店舗,1,304,024,事業部合計,1,456,024,店舗合計,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,ﾍﾞｽﾄ・ﾜｰｽﾄ  ,270,490,590,062,1,152,024,ﾍﾞｽﾄ    ,1,388,024,ﾜｰｽﾄ    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Radio group 2 has flag 0 by default, so subCommand_処理 leaves its options untouched
        ' unless the file sets the flag to 1.
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"

        ' Header records need at least 31 fields because the parser reads positions 1 to 30; the
        ' trailing commas supply the empty ones.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名,月初在庫高,商品仕入高,商品売上高,月末在庫高,商品売買益,益率,備　　考,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        'シリアライズ先の指定とシリアル化
        Dim wr As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' Writes the defaults to the path set in subXml_画面定義_Read; the writer is opened without
        ' append, so any existing file is replaced.
        serializer.Serialize(wr, mXml画面定義)
        wr.Close()

    End Sub

    ''' <summary>
    ''' Splits each stored record on commas and hands the pieces to the parser for its kind; the
    ''' number passed chooses the array slot, so a new record needs both a structure member and a
    ''' call here.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        gudt項目Data(0).mintHome = 14
        '項目定義の設定
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        ' Slot 0 takes the title record; its Memo1 becomes the report title, and its flag (1 by
        ' default) makes each run call subMainTable_New_Set.
        sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, C_店舗)

        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, C_年月)

        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, C_日付)

        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, C_大分)

        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, C_分類)

        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, C_部門)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, C_仕入先)

        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, C_メーカー)

        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, C_商品)

        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, C_得意先)

        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, C_担当者)

        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, C_クラス)

        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, C_委託)

        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, C_レポート)

        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, C_レジ)

        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, C_品番)

        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, C_カラー)

        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, C_サイズ)

        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, C_季節)

        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, C_年月日)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strData, C_チェック1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, C_チェック2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, C_ラジオ2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        'プリンター名
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' The command line is split last; an empty command line still yields one empty field,
        ' which is stored in the store slot.
        strData = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
    ''' <summary>
    ''' Stores up to five command fields in order into the store, year-month, date, large category
    ''' and category slots; extra fields are ignored, and missing ones leave their slots unchanged.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        '項目定義の設定

        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0          '店舗
                    gudtCommandData(C_店舗).mstrConnand = strData(0)
                Case 1          '年月
                    gudtCommandData(C_年月).mstrConnand = strData(1)
                Case 2          '日付
                    gudtCommandData(C_日付).mstrConnand = strData(2)
                Case 3          '大分類
                    gudtCommandData(C_大分).mstrConnand = strData(3)
                Case 4          '分類
                    gudtCommandData(C_分類).mstrConnand = strData(4)
                Case Else
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Copies positions 1 to 30 into mstrHeaderNm1 to mstrHeaderNm30; the From/To constants are
    ''' just those positions, so field n always lands in mstrHeaderNm n.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        '項目定義の設定

        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(C_店舗F)               '店舗F
            .mstrHeaderNm2 = strData(C_店舗T)               '店舗T
            .mstrHeaderNm3 = strData(C_年月F)               '年月F
            .mstrHeaderNm4 = strData(C_年月T)               '年月T
            .mstrHeaderNm5 = strData(C_日付F)               '日付F
            .mstrHeaderNm6 = strData(C_日付T)               '日付T
            .mstrHeaderNm7 = strData(C_大分F)               '大分F
            .mstrHeaderNm8 = strData(C_大分T)               '大分T
            .mstrHeaderNm9 = strData(C_分類F)               '分類F
            .mstrHeaderNm10 = strData(C_分類T)              '分類T
            .mstrHeaderNm11 = strData(C_部門F)              '部門F
            .mstrHeaderNm12 = strData(C_部門T)              '部門T
            .mstrHeaderNm13 = strData(C_仕入先F)            '仕入先F
            .mstrHeaderNm14 = strData(C_仕入先T)            '仕入先T
            .mstrHeaderNm15 = strData(C_メーカーF)            'メーカーF
            .mstrHeaderNm16 = strData(C_メーカーT)            'メーカーT
            .mstrHeaderNm17 = strData(C_商品F)              '商品F
            .mstrHeaderNm18 = strData(C_商品T)              '商品T
            .mstrHeaderNm19 = strData(C_得意先F)            '得意先F
            .mstrHeaderNm20 = strData(C_得意先T)            '得意先T
            .mstrHeaderNm21 = strData(C_担当者F)            '担当者F
            .mstrHeaderNm22 = strData(C_担当者T)            '担当者T
            .mstrHeaderNm23 = strData(C_クラスF)            'クラスF
            .mstrHeaderNm24 = strData(C_クラスT)            'クラスT
            .mstrHeaderNm25 = strData(C_委託F)              '委託F
            .mstrHeaderNm26 = strData(C_委託T)              '委託T
            .mstrHeaderNm27 = strData(C_レポートF)          'レポートF
            .mstrHeaderNm28 = strData(C_レポートT)          'レポートT
            .mstrHeaderNm29 = strData(C_レジF)              'レジF
            .mstrHeaderNm30 = strData(C_レジT)              'レジT
        End With

    End Sub

    ''' <summary>
    ''' Fills one checkbox group entry from a record in the layout of the default checkbox records;
    ''' the record must have at least 31 fields, or indexing fails.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        '項目定義の設定

        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)                  'Flag
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            ' Flag and coordinate fields are text converted implicitly, so 1 gives True and 0
            ' gives False, and numeric text becomes the integer; text that does not convert makes
            ' the assignment throw.
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)

        End With

    End Sub
    ''' <summary>
    ''' Same field layout and positions as the checkbox parser, written into the radio group entries
    ''' instead.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        '項目定義の設定

        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)                  'Flag
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)

        End With

    End Sub
    ''' <summary>
    ''' Fills one item entry from positions 1 to 18 of its record, converting numeric text
    ''' implicitly into the integer and Long members.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        '項目定義の設定

        With gudt項目Data(intI)
            .mstrName = strData(1)                  '項目名称
            .mintFlag = strData(2)                  'Flag
            .mintKey = strData(3)                   'Key
            .mintPosX = strData(4)                  'X
            .mintPosY = strData(5)                  'Y
            .mintIndex = strData(6)                 'Index
            .mintTabStop = strData(7)               'Tab
            .mintHome = strData(8)                  'Home
            .mintOrder = strData(9)                 'Order(項目順位)
            .mintNoteFlag = strData(10)              'Note
            .mstrNoteContents = strData(11)           'Note文字列
            ' ToTxtFlag is read only for items with flag 1; any other flag forces it to 0.
            If .mintFlag = 1 Then
                .mintToTxtFlag = strData(12)        'ToTxtFlag
            Else
                .mintToTxtFlag = 0                       'ToTxtFlag
            End If
            ' Only the product number keeps its bounds as trimmed text; every other item converts
            ' them to Long, so non-numeric bounds there would throw. For example, the default
            ' product-number bounds become an empty string and fifteen z characters.
            If intI = C_品番 Then
                .mstrInitFrom = strData(13).Trim           '初期値From
                .mstrInitTo = strData(14).Trim             '初期値To
            Else
                .mlngInitFrom = strData(13)                '初期値From
                .mlngInitTo = strData(14)                 '初期値To
            End If
            .mintNnsMaxByte = strData(15)               'ByteNo
            .mintCopyFlag = strData(16)                'CopyFlag
            .mstrMemo1 = strData(17)                 'メモ1
            .mstrMemo2 = strData(18)                 'メモ2
        End With

    End Sub

#End Region

    ''' <summary>
    ''' Builds the name master lookup table, keyed by main and sub code, and fills it for the
    ''' company; fncCSV_Write_Item finds division names here with main key 30.
    ''' </summary>
    Private Sub subGetSnameNM()
        Dim dcPriKey() As DataColumn
        Dim strNM As String = ""

        ' ReDim takes the upper bound, so bound 1 gives room for the two key columns.
        ReDim dcPriKey(1)   'プライマリキー数（ARRYは０Ｓｔａｒｔ）

        dcPriKey(0) = gdtbSname.Columns.Add("MAIN", GetType(Integer))     '主キー(1)
        dcPriKey(1) = gdtbSname.Columns.Add("SUB", GetType(Long))         '主キー(2)
        gdtbSname.PrimaryKey = dcPriKey

        gdtbSname.Columns.Add("NM", GetType(String))
        With gobjSname
            .mintKaisya = gintIni会社             '会社
            .fncSQL_DataTable_Index_Get(gdtbSname)
        End With
    End Sub

#Region "全てのキーイベント"
    ''' <summary>
    ''' Has no body; it exists because Shown binds it with AddHandler, so text-entry events change
    ''' nothing here.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
    End Sub
#End Region

#Region "全てのShownイベント"
    ''' <summary>
    ''' When all stores are processed, focus moves to the season field only if the store item uses a
    ''' selection list. With a fixed store, it always moves there.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        ' The 99999 setting means the terminal may process every store; sub集計明細_共通項目作成 and
        ' subMainTable_New_Set branch on the same value.
        If gintIni処理店舗 = 99999 Then
            If gudt項目Data(C_店舗).mintFlag = 10 Or gudt項目Data(C_店舗).mintFlag = 11 Then
                gFrmプリント範囲.txt季節From.Focus()
                gFrmプリント範囲.txt季節From.SelectAll()
            End If
        Else
            gFrmプリント範囲.txt季節From.Focus()
            gFrmプリント範囲.txt季節From.SelectAll()
        End If
    End Sub
#End Region

#Region "全てのChangedイベント"
    ''' <summary>
    ''' Has no body; text changes on the print range form have no effect on this report.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
    End Sub
#End Region

#Region "全てのLostFocusイベント"
    ''' <summary>
    ''' Called when a field loses focus; it returns at once if the print range form has been
    ''' released.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        If IsNothing(gFrmプリント範囲) Then Exit Sub
        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then
                Select Case e
                    Case C_担当者
                End Select
            End If
            ' The cancel flag is cleared after every call, so a cancel set elsewhere lasts for one
            ' lost-focus event only.
            .mblnChk_Cancel = False             '初期化

        End With
    End Sub
#End Region

#Region "ラジオＧＲＰ１イベント"
    ''' <summary>
    ''' Receives the number of the option changed in radio group 1; every case is empty, so a change
    ''' has no effect here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

#End Region

#Region "ラジオＧＲＰ２イベント"
    ''' <summary>
    ''' Receives the changed option of radio group 2; every case is empty, and the group's options
    ''' only matter through subCommand_処理 at start.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

#End Region

#Region "ラジオＧＲＰ３イベント"
    ''' <summary>
    ''' Receives the changed option of radio group 3; every case is empty, so a change has no effect
    ''' here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

#End Region

#Region "Chk１イベント"
    ''' <summary>
    ''' Receives the box changed in checkbox group 1; the output levels are read from the boxes at
    ''' run time, not tracked here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

#End Region

#Region "Chk２イベント"
    ''' <summary>
    ''' Receives the box changed in checkbox group 2; every case is empty, so a change has no effect
    ''' here.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "新規ボタンイベント"
    ''' <summary>
    ''' Applies the same focus rule as gFrmプリント範囲_ShownGo after the new button; the two should be
    ''' changed together.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        If gintIni処理店舗 = 99999 Then
            If gudt項目Data(C_店舗).mintFlag = 10 Or gudt項目Data(C_店舗).mintFlag = 11 Then
                gFrmプリント範囲.txt季節From.Focus()
                gFrmプリント範囲.txt季節From.SelectAll()
            End If
        Else
            gFrmプリント範囲.txt季節From.Focus()
            gFrmプリント範囲.txt季節From.SelectAll()
        End If

    End Sub
#End Region

#Region "ＣＳＶ処理"

    ''' <summary>
    ''' Runs after a successful aggregation: it asks for the CSV file through the common save
    ''' routine, then writes the heading line, column titles and one line per gdtbMain row,
    ''' reporting each outcome on the message bar.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intCSV_Status As Integer

        With gobjCommDB

            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When gintIniCSV_WRITE_Last is 1, the dialog opens in the last folder used; otherwise it
        ' opens in the configured CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' The default file name is the compacted title, an underscore, the program ID and .csv.
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()
        intCSV_Status = gobjCommDB.mintCSV_Write_Status

        ' Status 0 lets writing go ahead; status 1, status 2 and any other value each show their
        ' own message and write nothing.
        Select Case intCSV_Status
            Case 0
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用

                        ' The folder is remembered only after every row was written; FormClosed
                        ' saves it to the shared settings.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
                End With

        End Select

    End Sub

    ''' <summary>
    ''' Writes the first line (the compacted title with the program ID in brackets) and then the
    ''' column titles; a False from either step stops the item rows.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim pstrData As String = ""

        pstrData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        ' The Boolean argument is False only for this first write and True for every later line of
        ' the same output.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, pstrData) = True Then
            If fncCSV_Write_Title() = True Then
                Return True

            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function

    ''' <summary>
    ''' Column titles must follow the order of values in fncCSV_Write_Item: four name columns, six
    ''' retail columns, then six cost columns only when gintIni下代表示 is not 0.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        '項目設定
        Dim pstrData As String = ""
        'ヘッダー
        pstrData = "店舗／事業部,店舗名称／事業部名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,"
        pstrData += "月初在庫高＿上代,商品仕入高＿上代,商品売上高＿上代,"
        pstrData += "月末在庫高＿上代,商品売買益＿上代,益率＿上代,"
        If gintIni下代表示 <> 0 Then
            pstrData += "月初在庫高＿下代,商品仕入高＿下代,商品売上高＿下代,"
            pstrData += "月末在庫高＿下代,商品売買益＿下代,益率＿下代"
        End If

        '書込み
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, pstrData) = True Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

    End Function
    ''' <summary>
    ''' Writes one CSV line per gdtbMain row, in the sorted order left by subプリント実行処理, and advances
    ''' the progress bar. It returns True when all lines are written or the table is empty, and
    ''' False at the first failed write.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim objRow As DataRow
        Dim prwFind As DataRow
        Dim pstrData As String
        Dim intRowCnt As Integer
        Dim objKey(1) As Object
        Dim decArari_Ukei As Decimal
        Dim decArari_Dkei As Decimal

        intRowCnt = 0

        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRowCnt

        ' Assigning to the function name sets the result returned when the loop ends without an
        ' early Return.
        fncCSV_Write_Item = True

        For Each objRow In gdtbMain.Rows
            intRowCnt += 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRowCnt
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)                  'Pbar用
            pstrData = ""

            ' The first two columns depend on the row kind. A division total (group neither 0 nor
            ' 999, store 99999) shows the group code and its name, and the all-store total (group
            ' 999, store 99999) shows an empty code and a fixed label. Every other row shows the
            ' store code and name, so a group-0 row with store 99999 takes this last branch.
            If CInt(objRow("GRUP")) <> 0 And CInt(objRow("GRUP")) <> 999 _
            And CInt(objRow("TENPO")) = 99999 Then
                pstrData += objRow("GRUP").ToString & ","
                ' Division names are looked up with main key 30 and the group code as sub key;
                ' when none is found, the text of message 87 is written instead.
                objKey(0) = 30
                objKey(1) = objRow("GRUP")
                prwFind = gdtbSname.Rows.Find(objKey)
                If prwFind Is Nothing Then
                    With gobjCommDB
                        If .FncGET_MSG(87, 87) = True Then
                            pstrData += .mstrMsg_1 & ","
                        End If
                    End With
                Else
                    pstrData += CStr(prwFind("NM")) & ","

                End If
            ElseIf CInt(objRow("GRUP")) = 999 And CInt(objRow("TENPO")) = 99999 Then
                pstrData += "" & ","
                pstrData += "店舗合計,"
            Else
                pstrData += objRow("TENPO").ToString & ","
                pstrData += gFnc店舗名称取得(CInt(objRow("TENPO"))) & ","

            End If
            ' Maker code and name follow for every row kind.
            pstrData += objRow("MAKER").ToString & ","
            pstrData += gFncﾒｰｶｰ名称取得(CInt(objRow("MAKER"))) & ","

            ' The purchase column includes transfers: it is SIR plus IDO.
            pstrData += objRow("BM_ZAI_UKEI").ToString & ","          '月初在庫高
            pstrData += CStr(CDec(objRow("SIR_UKEI")) + CDec(objRow("IDO_UKEI"))) & ","          '商品仕入高
            pstrData += objRow("URI_UKEI").ToString & ","          '商品売上高
            pstrData += objRow("EM_ZAI_UKEI").ToString & ","          '月末在庫高
            ' Gross profit is sales minus cost of sales, where cost of sales is opening stock plus
            ' purchases and transfers minus closing stock. Example: opening 1000, purchases 500,
            ' transfers -100 and closing 700 give a cost of 700; with sales of 800 the profit is
            ' 100.
            pstrData += CStr(CDec(objRow("URI_UKEI")) - (CDec(objRow("BM_ZAI_UKEI")) + CDec(objRow("SIR_UKEI")) + CDec(objRow("IDO_UKEI")) - CDec(objRow("EM_ZAI_UKEI")))) & ","          '商品売買益

            decArari_Ukei = 0
            decArari_Ukei = CDec(objRow("URI_UKEI")) - (CDec(objRow("BM_ZAI_UKEI")) + CDec(objRow("SIR_UKEI")) + CDec(objRow("IDO_UKEI")) - CDec(objRow("EM_ZAI_UKEI")))           '商品売買益

            ' The margin is profit over sales times 100, with two decimals; it is 0.00 when either
            ' value is zero, which avoids dividing by zero. For the example above, 100 / 800 * 100
            ' gives 12.50.
            If decArari_Ukei = 0 Or CDec(objRow("URI_UKEI")) = 0 Then
                pstrData += Format(0, "###0.00") & ","      '益率
            Else
                pstrData += Format(decArari_Ukei / CDec(objRow("URI_UKEI")) * 100, "###0.00") & ","      '益率
            End If

            ' Cost columns repeat the same formulas on the DKEI columns and appear only when
            ' gintIni下代表示 is not 0, matching the title line.
            If gintIni下代表示 <> 0 Then

                pstrData += objRow("BM_ZAI_DKEI").ToString & ","          '月初在庫高
                pstrData += CStr(CDec(objRow("SIR_DKEI")) + CDec(objRow("IDO_DKEI"))) & ","          '商品仕入高

                pstrData += objRow("URI_DKEI").ToString & ","          '商品売上高
                pstrData += objRow("EM_ZAI_DKEI").ToString & ","          '月末在庫高
                pstrData += CStr(CDec(objRow("URI_DKEI")) - (CDec(objRow("BM_ZAI_DKEI")) + CDec(objRow("SIR_DKEI")) + CDec(objRow("IDO_DKEI")) - CDec(objRow("EM_ZAI_DKEI")))) & ","          '商品売買益

                decArari_Dkei = 0
                decArari_Dkei = CDec(objRow("URI_DKEI")) - (CDec(objRow("BM_ZAI_DKEI")) + CDec(objRow("SIR_DKEI")) + CDec(objRow("IDO_DKEI")) - CDec(objRow("EM_ZAI_DKEI")))           '商品売買益

                If decArari_Dkei = 0 Or CDec(objRow("URI_DKEI")) = 0 Then
                    pstrData += Format(0, "###0.00") & ","      '益率
                Else
                    pstrData += Format(decArari_Dkei / CDec(objRow("URI_DKEI")) * 100, "###0.00") & ","      '益率
                End If
            End If

            ' A failed write shows message 20 and ends the loop with False.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, pstrData) = True Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Return False
            End If
        Next

    End Function

#End Region


    ''' <summary>
    ''' Defines gdtbMain once, at Load: a three-part key of group, store and maker, plus retail
    ''' (UKEI) and cost (DKEI) amounts. Adding the same columns again would throw for duplicate
    ''' names, so runs only clear rows; the sorted clone that replaces the table in each run keeps
    ''' this schema.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        Dim dcPriKey(2) As DataColumn     '主キー用 

        gdtbMain.Clear()

        dcPriKey(0) = gdtbMain.Columns.Add("GRUP", GetType(Integer))     '部門ｸﾞﾙｰﾌﾟ 主キーの設定)
        dcPriKey(1) = gdtbMain.Columns.Add("TENPO", GetType(Integer))     '店舗ｺｰﾄﾞ 主キーの設定)
        dcPriKey(2) = gdtbMain.Columns.Add("MAKER", GetType(Integer))     'メーカーＣＯＤＥ

        gdtbMain.Columns("GRUP").DefaultValue = 0
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("MAKER").DefaultValue = 0

        ' The primary key lets Rows.Find in subRowData_Syori locate a row by group, store and
        ' maker, and it rejects a second row with the same three values.
        gdtbMain.PrimaryKey = dcPriKey

        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""

        gdtbMain.Columns.Add("BM_ZAI_UKEI", GetType(Decimal))  '月初在庫金額(売価）
        gdtbMain.Columns("BM_ZAI_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("SIR_UKEI", GetType(Decimal))     '仕入金額(売価）
        gdtbMain.Columns("SIR_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("IDO_UKEI", GetType(Decimal))     '移動金額(売価）
        gdtbMain.Columns("IDO_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("URI_UKEI", GetType(Decimal))     '売上金額(売価）
        gdtbMain.Columns("URI_UKEI").DefaultValue = 0
        gdtbMain.Columns.Add("EM_ZAI_UKEI", GetType(Decimal))  '期末在庫金額(売価）
        gdtbMain.Columns("EM_ZAI_UKEI").DefaultValue = 0

        gdtbMain.Columns.Add("BM_ZAI_DKEI", GetType(Decimal))  '月初在庫金額(原価）
        gdtbMain.Columns("BM_ZAI_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("SIR_DKEI", GetType(Decimal))     '仕入金額(原価）
        gdtbMain.Columns("SIR_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("IDO_DKEI", GetType(Decimal))     '移動金額(原価）
        gdtbMain.Columns("IDO_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("URI_DKEI", GetType(Decimal))     '売上金額(原価）
        gdtbMain.Columns("URI_DKEI").DefaultValue = 0
        gdtbMain.Columns.Add("EM_ZAI_DKEI", GetType(Decimal))  '期末在庫金額(原価）
        gdtbMain.Columns("EM_ZAI_DKEI").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' Feeds every row of the aggregation form's output table to subRowData_Syori with the pass
    ''' number: 1 opening stock, 2 closing stock, 3 flows. Any other number does nothing.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
        Dim intCnt As Integer
        Dim intI As Integer

        With gFrm集計明細
            Select Case intType
                Case 1
                    intCnt = .gudtOutTable_1.Rows.Count

                    For intI = 0 To intCnt - 1
                        subRowData_Syori(1, .gudtOutTable_1.Rows(intI))
                    Next

                Case 2
                    intCnt = .gudtOutTable_1.Rows.Count

                    For intI = 0 To intCnt - 1
                        subRowData_Syori(2, .gudtOutTable_1.Rows(intI))
                    Next

                Case 3
                    intCnt = .gudtOutTable_1.Rows.Count

                    For intI = 0 To intCnt - 1
                        subRowData_Syori(3, .gudtOutTable_1.Rows(intI))
                    Next
            End Select

        End With

    End Sub
    ''' <summary>
    ''' Merges one aggregation row into gdtbMain at up to three levels, chosen by the checkbox flags
    ''' set in subプリント実行処理. gItemData is shared state: only this pass's amounts are refreshed, and
    ''' subMain_Update reads only those, so values left over from earlier passes are not used.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
        Dim drFind As DataRow
        Dim objValue(2) As Object

        gItemData.intTENPO = CInt(dROW("GTENPO"))
        gItemData.intMaker = CInt(dROW("GMAKER"))

        Select Case intTYpe
            Case 1
                gItemData.decBm_Zai_Ukei = CDec(dROW("SZAI_TA_UKEI"))      '期初在庫金額（売価）
                gItemData.decBm_Zai_Dkei = CDec(dROW("SZAI_TA_DKEI"))      '期初在庫金額（原価）
            Case 2
                gItemData.decEm_Zai_Ukei = CDec(dROW("SZAI_TA_UKEI"))      '期末在庫金額（売価）
                gItemData.decEm_Zai_Dkei = CDec(dROW("SZAI_TA_DKEI"))      '期末在庫金額（原価）
            Case 3
                gItemData.decSir_Ukei = CDec(dROW("SIRALL_UKEI"))       '仕入金額（売価）
                gItemData.decIdo_Ukei = CDec(dROW("IDO_I_UKEI")) + CDec(dROW("IDO_O_UKEI"))       '移動金額（売価）
                gItemData.decUri_Ukei = CDec(dROW("URIALL_UKEI"))       '売上金額（売価）

                gItemData.decSir_Dkei = CDec(dROW("SIRALL_DKEI"))       '仕入金額（原価）
                gItemData.decIdo_Dkei = CDec(dROW("IDO_I_DKEI")) + CDec(dROW("IDO_O_DKEI"))       '移動金額（原価）
                gItemData.decUri_Dkei = CDec(dROW("URIALL_DKEI"))       '売上金額（原価）

        End Select

        ' Per-store level: the key is the store's division, the store and the maker. This block
        ' must run first, because the next two overwrite intTENPO with 99999.
        If gblnItemTenpo = True Then
            gItemData.intGrup = fnc事業部ｺｰﾄﾞ取得(CInt(dROW("GTENPO")))

            objValue(0) = gItemData.intGrup
            objValue(1) = gItemData.intTENPO
            objValue(2) = gItemData.intMaker
            drFind = gdtbMain.Rows.Find(objValue)
            If drFind Is Nothing Then
                'Row作成、項目セット、DataTable追加
                subMain_Insert(intTYpe)
            Else
                '項目セット処理
                subMain_Update(intTYpe, drFind)
            End If
        End If
        ' Division level: the store code becomes 99999, so all stores of a division add into one
        ' row. Example: store 12 in division 3 with maker 500 adds into (3, 12, 500), (3, 99999,
        ' 500) and (999, 99999, 500) when all three boxes are ticked.
        If gblnGrup = True Then
            gItemData.intGrup = fnc事業部ｺｰﾄﾞ取得(CInt(dROW("GTENPO")))
            gItemData.intTENPO = 99999
            objValue(0) = gItemData.intGrup
            objValue(1) = gItemData.intTENPO
            objValue(2) = gItemData.intMaker

            drFind = gdtbMain.Rows.Find(objValue)
            If drFind Is Nothing Then
                'Row作成、項目セット、DataTable追加
                subMain_Insert(intTYpe)
            Else
                '項目セット処理
                subMain_Update(intTYpe, drFind)
            End If
        End If

        ' All-store level: the fixed group 999 and store 99999 give one row per maker across every
        ' store.
        If gblnAllTenpo = True Then
            gItemData.intGrup = 999
            gItemData.intTENPO = 99999
            objValue(0) = gItemData.intGrup
            objValue(1) = gItemData.intTENPO
            objValue(2) = gItemData.intMaker

            drFind = gdtbMain.Rows.Find(objValue)
            If drFind Is Nothing Then
                'Row作成、項目セット、DataTable追加
                subMain_Insert(intTYpe)
            Else
                '項目セット処理
                subMain_Update(intTYpe, drFind)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Creates a zeroed row for the current key, adds this pass's amounts through subMain_Update,
    ''' and only then adds the row to the table, so it enters with its first amounts already set.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer)
        Dim drAdd As DataRow
        drAdd = gdtbMain.NewRow
        drAdd("GRUP") = gItemData.intGrup
        drAdd("TENPO") = gItemData.intTENPO
        drAdd("MAKER") = gItemData.intMaker
        drAdd("NAME") = gFncﾒｰｶｰ名称取得(gItemData.intMaker)
        drAdd("BM_ZAI_UKEI") = 0
        drAdd("SIR_UKEI") = 0
        drAdd("IDO_UKEI") = 0
        drAdd("URI_UKEI") = 0
        drAdd("EM_ZAI_UKEI") = 0

        drAdd("BM_ZAI_DKEI") = 0
        drAdd("SIR_DKEI") = 0
        drAdd("IDO_DKEI") = 0
        drAdd("URI_DKEI") = 0
        drAdd("EM_ZAI_DKEI") = 0

        subMain_Update(intType, drAdd)

        gdtbMain.Rows.Add(drAdd)

    End Sub
    ''' <summary>
    ''' Adds one pass's amounts to the existing totals: pass 1 touches only opening stock, pass 2
    ''' only closing stock, and pass 3 purchases, transfers and sales. Other pass numbers change
    ''' nothing.
    ''' </summary>
    Private Sub subMain_Update(ByVal intTYpe As Integer, ByVal rowFind As DataRow)

        Select Case intTYpe
            Case 1
                rowFind("BM_ZAI_UKEI") = CDec(rowFind("BM_ZAI_UKEI")) + gItemData.decBm_Zai_Ukei
                rowFind("BM_ZAI_DKEI") = CDec(rowFind("BM_ZAI_DKEI")) + gItemData.decBm_Zai_Dkei
            Case 2
                rowFind("EM_ZAI_UKEI") = CDec(rowFind("EM_ZAI_UKEI")) + gItemData.decEm_Zai_Ukei
                rowFind("EM_ZAI_DKEI") = CDec(rowFind("EM_ZAI_DKEI")) + gItemData.decEm_Zai_Dkei
            Case 3
                rowFind("SIR_UKEI") = CDec(rowFind("SIR_UKEI")) + gItemData.decSir_Ukei
                rowFind("IDO_UKEI") = CDec(rowFind("IDO_UKEI")) + gItemData.decIdo_Ukei
                rowFind("URI_UKEI") = CDec(rowFind("URI_UKEI")) + gItemData.decUri_Ukei

                rowFind("SIR_DKEI") = CDec(rowFind("SIR_DKEI")) + gItemData.decSir_Dkei
                rowFind("IDO_DKEI") = CDec(rowFind("IDO_DKEI")) + gItemData.decIdo_Dkei
                rowFind("URI_DKEI") = CDec(rowFind("URI_DKEI")) + gItemData.decUri_Dkei
        End Select

    End Sub
    ''' <summary>
    ''' Returns the division (group) code of a store from the store master, or 0 when the store is
    ''' not found; it is called for each source row and level, so each call is a separate master
    ''' lookup.
    ''' </summary>
    Private Function fnc事業部ｺｰﾄﾞ取得(ByVal intTenpo As Integer) As Integer
        '店舗マスター取得
        Dim blnFind As Boolean
        Dim intI As Integer
        Dim intGrup As Integer


        intGrup = 0
        ' ReDim without Preserve gives a fresh one-element buffer, so only company and store code
        ' are set before the lookup.
        ReDim gobjTenpo.mudtTENPO(0)                  '構造体初期化
        With gobjTenpo
            intI = 0
            .mudtTENPO(intI).mintKAISYA = gintIni会社                '会社
            .mudtTENPO(intI).mintCD = intTenpo                  '店舗
            blnFind = gobjTenpo.fnc店舗_get()

            If blnFind = True Then
                intGrup = .mudtTENPO(intI).mintGRUP
            Else
                intGrup = 0
            End If
        End With

        Return intGrup

    End Function

#Region "OutButton"
    ''' <summary>
    ''' Handles a function key pressed on the print range form; e is a slot number from the C_F
    ''' constants. The progress bar and message bar are cleared first, so each action starts with a
    ''' clean status.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim objFrmRptPrint As New mFrmRptPrint
        Dim intRetn As Integer

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0              '初期化
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""                 'メッセージ用の初期化
            .CntFP.cntsubFP_Disp(5)
            Select Case e
                ' Opens the settings form modally, then redraws the function keys.
                Case C_F設定
                    '設定ボタン押下時
                    Dim objFrm設定 As New FrmSK3004_設定
                    objFrm設定.ShowDialog()
                    objFrm設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)


                ' The staff code held by the print range form is copied back before closing, so
                ' FormClosed saves it.
                Case C_F終了

                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()


                ' Display (1), immediate print (2) and PDF (3) all run the same aggregation and
                ' open the report form only when it returned rows; gintPrintType records which
                ' output was chosen.
                Case C_F印刷
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            objFrmRptPrint.ShowDialog()
                            objFrmRptPrint = Nothing
                        End If
                    End If

                Case C_F即印刷
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 2
                            objFrmRptPrint.ShowDialog()
                            objFrmRptPrint = Nothing
                        End If
                    End If

                ' For PDF the file is chosen first; the report form opens only when fncPDFFile_Out
                ' returns status 0.
                Case C_FＰＤＦ
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
                            intRetn = fncPDFFile_Out()
                            If intRetn = 0 Then
                                gintPrintType = 3
                                objFrmRptPrint.ShowDialog()
                                objFrmRptPrint = Nothing
                            End If
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)                  'メッセージ用
                        End If
                    End If

                ' CSV writing also needs at least one aggregated row.
                Case C_FＣＳＶ
                    If fnc実行条件チェック() = True Then
                        subプリント実行処理()
                        If mdecRec_Cnt > 0 Then
                            subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)                  'メッセージ用

                        End If
                    End If

            End Select
        End With

    End Sub
#End Region
    ''' <summary>
    ''' Blocks a run when the print range form reports an input error, or when none of the three
    ''' output-level boxes is ticked; both cases show message 17 and return False.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim blnOK As Boolean = True
        With gFrmプリント範囲
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)                  'メッセージ用
                blnOK = False
                Return blnOK
            End If
            If .chk1_1.Checked = False And .chk1_2.Checked = False _
            And .chk1_3.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)                  'メッセージ用
                blnOK = False
                Return blnOK

            End If
        End With
        Return blnOK

    End Function
#Region "FuncButton"
    ''' <summary>
    ''' Sets the aggregation form's parameters for one pass; subプリント実行処理 calls it before each of its
    ''' three passes and then sets only the date range in gPara基本(1). A filter is skipped when its
    ''' From is 0 and its To is at or above the item's maximum, so the full range sends no
    ''' condition. Text boxes are read with CLng, so non-numeric text throws.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            ' The aggregation form runs minimized, while its modal ShowDialog call holds this code
            ' until it closes.
            .WindowState = FormWindowState.Minimized

            .gPara基本(3).intGroup = 0
            .gPara基本(8).intGroup = 1

            .gPara取得(1).blnGetFlag = True

            .gPara取得(53).blnGetFlag = True
            .gPara取得(51).blnGetFlag = True
            .gPara取得(18).blnGetFlag = True
            .gPara取得(17).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True
            ' An Oracle optimizer hint string passed to the aggregation query.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            '店舗
            If gudt項目Data(C_店舗).mintFlag <> 0 Then
                ' Flags 10 and 11 send the ticked store list; other non-zero flags use the typed
                ' range, or the terminal's own store when gintIni処理店舗 is not 99999. Example: From
                ' 0 and To 99999 on an all-store terminal sends no store condition.
                If gudt項目Data(C_店舗).mintFlag = 10 Or _
                gudt項目Data(C_店舗).mintFlag = 11 Then
                    '範囲設定時の処理
                    Call sub店舗_範囲_To_集計()
                Else
                    'プリント店舗指定
                    If gintIni処理店舗 = 99999 Then
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And _
                        CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If

                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = gintIni処理店舗
                        .gPara基本(3).lngTo = gintIni処理店舗

                    End If

                End If
            End If

            ' The date condition is always on; the caller fills in its range after this method
            ' returns.
            .gPara基本(1).blnWhereFlag = True
            '大分類
            If gudt項目Data(C_大分).mintFlag = 1 Then
                ' Unlike store, department, supplier, maker and season, this item and the later
                ' single-range items apply only when their flag is exactly 1. Example: From 0 and
                ' To 9999 send no condition, while 10 to 20 sets the where flag with that range.
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And _
                CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                    .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                End If
            End If
            '分類 
            If gudt項目Data(C_分類).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And _
                CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                    .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                End If
            End If
            '部門
            If gudt項目Data(C_部門).mintFlag <> 0 Then
                If gudt項目Data(C_部門).mintFlag = 10 Or _
                gudt項目Data(C_部門).mintFlag = 11 Then
                    '範囲設定時の処理
                    Call sub部門_範囲_To_集計()

                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And _
                    CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                        .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                    End If

                End If
            End If
            '仕入先
            If gudt項目Data(C_仕入先).mintFlag <> 0 Then
                If gudt項目Data(C_仕入先).mintFlag = 10 Or _
                gudt項目Data(C_仕入先).mintFlag = 11 Then
                    Call sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And _
                    CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then

                    Else
                        .gPara基本(7).blnWhereFlag = True
                        .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                    End If
                End If
            End If
            'メーカー
            If gudt項目Data(C_メーカー).mintFlag <> 0 Then
                If gudt項目Data(C_メーカー).mintFlag = 10 Or _
                gudt項目Data(C_メーカー).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And _
                    CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                    End If
                End If

            End If
            'クラス
            If gudt項目Data(C_クラス).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And _
                CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then

                Else
                    .gPara基本(9).blnWhereFlag = True
                    .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                End If
            End If
            '商品
            If gudt項目Data(C_商品).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And _
                CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                    .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                End If
            End If
            '担当者
            If gudt項目Data(C_担当者).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And _
                CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                    .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                End If
            End If
            '得意先
            If gudt項目Data(C_得意先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And _
                CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                    .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                End If
            End If

            '委託
            If gudt項目Data(C_委託).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And _
                CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then

                Else
                    .gPara基本(19).blnWhereFlag = True
                    .gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
                    .gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
                End If
            End If

            'レポート
            If gudt項目Data(C_レポート).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And _
                CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    .gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
                    .gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
                End If
            End If

            'レジ
            If gudt項目Data(C_レジ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And _
                CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                End If
            End If
            '品番
            If gudt項目Data(C_品番).mintFlag = 1 Then
                ' Product numbers are compared as text: an empty From with a To at or above
                ' fifteen z characters means no filter; otherwise the bounds go into the text
                ' range fields, not lngFrom and lngTo.
                If gFrmプリント範囲.txt品番From.Text = "" And _
                gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                Else
                    .gPara基本(26).blnWhereFlag = True
                    .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                    .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                End If
            End If
            'カラー
            If gudt項目Data(C_カラー).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And _
                CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                End If
            End If
            'サイズ
            If gudt項目Data(C_サイズ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And _
                CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                End If
            End If
            '季節
            If gudt項目Data(C_季節).mintFlag <> 0 Then
                If gudt項目Data(C_季節).mintFlag = 10 Or _
                gudt項目Data(C_季節).mintFlag = 11 Then
                    Call sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And _
                    CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                    Else
                        .gPara基本(29).blnWhereFlag = True
                        .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                        .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                    End If
                End If
            End If

        End With
    End Sub

    ''' <summary>
    ''' Copies the codes ticked in the store selection form into a compact array on the aggregation
    ''' form and sets its count. Example: ticks on entries 0 and 2 of codes 1, 2, 3 give the array
    ''' 1, 3 and a count of 2. The store condition is switched on even when nothing is ticked, which
    ''' leaves an empty list.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intPos As Integer

        intCnt = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
        With gFrm集計明細
            intPos = -1
            .gPara基本(3).blnWhereFlag = True

            ' ReDim to -1 creates an empty array, which the loop then grows one element at a time.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For intI = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                    intPos = intPos + 1
                    .mintTENPO_Free_MAX = intPos + 1
                    ReDim Preserve .mudtTENPO_SET(intPos)
                    .mudtTENPO_SET(intPos) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd
                End If

            Next

        End With
    End Sub
    ''' <summary>
    ''' Same pattern as the store list, for the departments ticked in the department selection form.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intPos As Integer

        intCnt = gFrmプリント範囲.gFrm部門選択.mintBumon_Max
        With gFrm集計明細
            intPos = -1
            .gPara基本(6).blnWhereFlag = True

            ReDim .mudtBUMON_SET(-1)    '明細用部門テーブル初期化********
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            For intI = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then
                    intPos = intPos + 1
                    .mintBUMON_Free_MAX = intPos + 1
                    ReDim Preserve .mudtBUMON_SET(intPos)
                    .mudtBUMON_SET(intPos) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd
                End If


            Next

        End With
    End Sub
    ''' <summary>
    ''' Same pattern as the store list, for the suppliers ticked in the supplier selection form.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intPos As Integer

        intCnt = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max
        With gFrm集計明細
            intPos = -1
            .gPara基本(7).blnWhereFlag = True
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True
            For intI = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).blnSEL = True Then
                    intPos = intPos + 1
                    .mintSIIRE_Free_MAX = intPos + 1
                    ReDim Preserve .mudtSIIRE_SET(intPos)
                    .mudtSIIRE_SET(intPos) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).intCd
                End If
            Next

        End With
    End Sub
    ''' <summary>
    ''' Same pattern as the store list, for the makers ticked in the maker selection form.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intPos As Integer

        intCnt = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max
        With gFrm集計明細
            intPos = -1
            .gPara基本(8).blnWhereFlag = True

            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            For intI = 0 To intCnt - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then
                    intPos = intPos + 1
                    .mintMAKER_Free_MAX = intPos + 1
                    ReDim Preserve .mudtMAKER_SET(intPos)
                    .mudtMAKER_SET(intPos) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).intCd
                End If
            Next

        End With
    End Sub

    ''' <summary>
    ''' Same pattern as the store list, for the seasons ticked in the season selection form.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intPos As Integer

        intCnt = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
        With gFrm集計明細
            intPos = -1
            .gPara基本(29).blnWhereFlag = True

            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True

            For intI = 0 To intCnt - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).blnSEL = True Then
                    intPos = intPos + 1
                    .mintKISETU_Free_MAX = intPos + 1
                    ReDim Preserve .mudtKISETU_SET(intPos)
                    .mudtKISETU_SET(intPos) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).intCd
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Asks for the PDF file name through the same common save routine used for CSV, starting in
    ''' the PDF folder, and shows a message for the outcome; the status is returned so the caller
    ''' opens the report form only for 0.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        Dim intCSV_Status As Integer
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()
        intCSV_Status = gobjCommDB.mintCSV_Write_Status

        Select Case intCSV_Status
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
                End With
        End Select

        Return intCSV_Status
    End Function
    ''' <summary>
    ''' Runs one report. It reads the output-level boxes, works out the dates, and hands gdtbMain to
    ''' the maker object when the title flag is 1. It then runs the aggregation form three times,
    ''' folding each result into gdtbMain before sorting it, while the progress bar counts steps 1
    ''' to 8. mdecRec_Cnt ends as the total rows of the three passes; zero rows brings a message and
    ''' focus back to the input.
    ''' </summary>
    Private Sub subプリント実行処理()
        Dim strSort As String = "GRUP , TENPO , MAKER "

        Dim dtbDT As DataTable
        Dim dvwDV As DataView
        Dim drwRow As DataRowView

        'プリント開始時にメイン以外を対象にカーソルセット*****************
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 8            '範囲の指定
            .CntFP.mcntFPintPbar(1) = 1              '表示初期化
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                  'メッセージ用
            End With

            ' These flags decide which levels subRowData_Syori builds, and so which key shapes can
            ' appear in gdtbMain.
            gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked
            gblnGrup = gFrmプリント範囲.chk1_2.Checked
            gblnAllTenpo = gFrmプリント範囲.chk1_3.Checked

            ' Rows from a previous run are cleared while the schema stays; gdtbTenpoTotal is
            ' cleared too.
            gdtbMain.Clear()
            gdtbTenpoTotal.Clear()

            '集計処理に渡すパラメータの設定
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日

            ' Both dates come from the From year-month text: slashes are removed and 01 is
            ' appended, so YYYY/MM becomes the integer YYYYMM01; start and end are set from the
            ' same text.
            gobj日付管理.mintStartDate = CInt(Replace(.txt年月From.Text, "/", "") & "01")
            gobj日付管理.mintEndDate = CInt(Replace(.txt年月From.Text, "/", "") & "01")

            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            mdecRec_Cnt = 0
            ' The title flag is 1 by default, so subMainTable_New_Set runs before the passes.
            If gudt項目Data(0).mintFlag = 1 Then

                gobjMaker.mintKaisya = gintIni会社             '会社
                subMainTable_New_Set()
            End If

            '月初在庫金額
            sub集計明細_共通項目作成()
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)

            ' Pass 1 reads the single day mintStart月日付, and its rows become opening-stock amounts.
            With gFrm集計明細
                .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                .gPara基本(1).lngTo = gobj日付管理.mintStart月日付
                .ShowDialog()
                ' Rows are counted right after ShowDialog returns, before the next pass rebuilds
                ' the parameters.
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count
            End With
            subdtbData_To_dtbMain_Syori(1)

            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

            '期末在庫金額（売価）
            sub集計明細_共通項目作成()
            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            With gFrm集計明細
                ' Pass 2 reads the single day mintEnd月日付, and its rows become closing-stock
                ' amounts.
                .gPara基本(1).lngFrom = gobj日付管理.mintEnd月日付
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                .ShowDialog()
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With
            subdtbData_To_dtbMain_Syori(2)

            .CntFP.mcntFPintPbar(1) = 5
            .CntFP.cntsubFP_Disp(6)

            '仕入金額(売価）
            sub集計明細_共通項目作成()
            .CntFP.mcntFPintPbar(1) = 6
            .CntFP.cntsubFP_Disp(6)

            With gFrm集計明細
                ' Pass 3 covers the whole span from mintStart月日付 to mintEnd月日付 for purchases,
                ' transfers and sales.
                .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                .ShowDialog()
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

            End With
            subdtbData_To_dtbMain_Syori(3)

            .CntFP.mcntFPintPbar(1) = 7
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPintPbar(1) = 8
            .CntFP.cntsubFP_Disp(6)

            '手順１：参照テーブルのDataView作成
            dvwDV = gdtbMain.DefaultView
            '手順２：並び替え用のソート条件を設定
            dtbDT = gdtbMain.Clone
            ' Sorting by group, store and maker, then copying the rows into a clone, puts each
            ' division's stores before its 99999 total, and the 999 all-store rows last when
            ' division codes are below 999. Example order: (3, 12), (3, 99999), (999, 99999). The
            ' clone replaces gdtbMain, so the CSV and report read the sorted rows.
            dvwDV.Sort = strSort

            For Each drwRow In dvwDV
                dtbDT.ImportRow(drwRow.Row)
            Next

            ' The old table is cleared before the reference is replaced; the clone keeps the same
            ' columns and key.
            gdtbMain.Clear()
            gdtbMain = dtbDT

            .CntFP.mcntFPstrMsg = ""                 'メッセージ用の初期化
            .CntFP.cntsubFP_Disp(5)
            ' With zero rows across all passes, message 15 is shown and focus returns to the store
            ' field, or to the date field when store entry is disabled; the callers then skip
            ' output because mdecRec_Cnt is 0.
            If mdecRec_Cnt = 0 Then

                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If

                .CntFP.mcntFPintPbar(1) = 0              '初期化
                .CntFP.cntsubFP_Disp(6)
            End If

        End With

    End Sub
    ''' <summary>
    ''' Builds SQL condition fragments for stores (alias A) and makers (alias B) from the screen,
    ''' and hands them to the maker master object together with gdtbMain and the output-level flags.
    ''' </summary>
    Private Sub subMainTable_New_Set()
        Dim intI As Integer
        Dim intCnt As Integer
        Dim strTenpoCode As String = ""
        Dim strMakerCode As String = ""

        With gFrmプリント範囲

            'プリント店舗指定
            If gudt項目Data(C_店舗).mintFlag = 1 Then

                ' Store flag 1 on an all-store terminal uses the typed range; otherwise From is
                ' used for both ends, so only that one store is included. Numbers pass through
                ' CInt before being joined into the text.
                If gintIni処理店舗 = 99999 Then
                    strTenpoCode = " AND A.CD BETWEEN  " & _
                     CStr(CInt(.txt店舗From.Text)) & " AND " & CStr(CInt(.txt店舗To.Text))
                Else

                    strTenpoCode = " AND A.CD BETWEEN  " & _
                     CStr(CInt(.txt店舗From.Text)) & " AND " & CStr(CInt(.txt店舗From.Text))

                End If


            Else
                ' A store flag other than 1, 10 or 11 leaves the store fragment empty.
                intCnt = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
                If gudt項目Data(C_店舗).mintFlag = 10 Or gudt項目Data(C_店舗).mintFlag = 11 Then
                    ' The list starts with 0, so it holds at least one value even when no store is
                    ' ticked; each ticked code is appended as a plain integer.
                    strTenpoCode = " AND A.CD IN ( 0 "
                    For intI = 0 To intCnt - 1
                        If .gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                            strTenpoCode = strTenpoCode & "," & Format(.gFrm店舗選択.mudtTENPO_SET(intI).intCd, "###0")
                        End If
                    Next
                    strTenpoCode = strTenpoCode & " ) "
                End If

            End If
            ' Flag 1 is a From-To range, and flags 10 or 11 mean a list picked in the selection form.
            If gudt項目Data(C_メーカー).mintFlag = 1 Then
                ' Any maker flag other than 1, 10 or 11 leaves the fragment empty; the IN list
                ' starts with 0, as it does for stores.
                strMakerCode = " AND B.CD BETWEEN  " & _
                   CStr(CInt(.txtメーカーFrom.Text)) & " AND " & CStr(CInt(.txtメーカーTo.Text))
            Else
                intCnt = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max
                If gudt項目Data(C_メーカー).mintFlag = 10 Or gudt項目Data(C_メーカー).mintFlag = 11 Then
                    strMakerCode = " AND B.CD IN ( 0 "
                    For intI = 0 To intCnt - 1
                        If .gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then
                            strMakerCode = strMakerCode & "," & Format(.gFrmメーカー選択.mudtmaker_SET(intI).intCd, "########0")
                        End If
                    Next
                    strMakerCode = strMakerCode & " ) "
                End If
            End If

            ' gdtbMain is passed as a reference to the same table that the three passes fill
            ' afterwards.
            gobjMaker.FncMAKER_DT_Get_Print_Sub(gdtbMain, gblnItemTenpo, gblnAllTenpo, gblnGrup, strTenpoCode, strMakerCode)

        End With
    End Sub
#End Region

End Class
