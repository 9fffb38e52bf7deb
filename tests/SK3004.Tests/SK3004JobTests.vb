Imports Xunit
Imports DataDynamics.ActiveReports

''' <summary>
''' One test a job: each starts the program as Sub Main does (ProgramRun), works the print-range
''' form through its keys, reads what the user would see (report pages, files, settings) and ends
''' with F1.
''' </summary>
<Collection("DB")>
Public Class SK3004JobTests

    ''' <summary>
    ''' The definition file and the CSV are Shift_JIS, so every read and write of them goes through
    ''' this encoding; otherwise the Japanese markers that the tests search for and replace would
    ''' not match.
    ''' </summary>
    Private Shared ReadOnly SJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' November 2026: stores 1, 2 (division 1) and 3 (division 2), brands 1 and 2. Store 1 brand 1
    ''' opens at 1000, buys 500, takes in 100, sends out 200, sells 800 and closes at 900: profit
    ''' 800 - (1000 + 500 + 100 - 200 - 900) = 300, margin 37.50%. Store 3 brand 2 opens at 2000, sells
    ''' 600 and closes at 1500: profit 100, 16.67%. Cost amounts are six tenths of the retail ones.
    ''' </summary>
    Public Sub New()
        ' xUnit builds a new instance for each Fact, so every test starts from the same seeded
        ' database. The DB collection keeps these tests from running in parallel with the other
        ' database tests.
        TestDb.Reset()
        ' The fourth tenpo column holds the store's division, which the sname rows of kind 30
        ' name. That is why division 1 prints as 東日本 and division 2 as 西日本.
        TestDb.Exec("INSERT INTO tenpo VALUES (1,1,'本店',1),(1,2,'駅前店',1),(1,3,'大阪店',2);" &
                    "INSERT INTO maker VALUES (1,1,'ブランドA'),(1,2,'ブランドB');" &
                    "INSERT INTO sname VALUES (1,30,1,'東日本'),(1,30,2,'西日本');" &
                    "INSERT INTO tanto VALUES (1,2,'担当者２',1)")
        ' Each row is date, store, brand, then stock, purchase, transfer in, transfer out and
        ' sales on the retail side. Transfers out are negative, so the middle column of the report
        ' is 500 + 100 - 200 = 400. Store 2's only sale falls in the month before, so its rows in
        ' the target month stay zero.
        For Each r As Object() In {New Object() {20261101, 1, 1, 1000, 0, 0, 0, 0}, New Object() {20261110, 1, 1, 0, 500, 0, 0, 0},
                                   New Object() {20261112, 1, 1, 0, 0, 100, 0, 0}, New Object() {20261115, 1, 1, 0, 0, 0, -200, 0},
                                   New Object() {20261120, 1, 1, 0, 0, 0, 0, 800}, New Object() {20261130, 1, 1, 900, 0, 0, 0, 0},
                                   New Object() {20261101, 3, 2, 2000, 0, 0, 0, 0}, New Object() {20261120, 3, 2, 0, 0, 0, 0, 600},
                                   New Object() {20261130, 3, 2, 1500, 0, 0, 0, 0}, New Object() {20261020, 2, 1, 0, 0, 0, 0, 999}}
            ' The season is fixed at 1 and each cost amount is computed in SQL as 0.6 of its
            ' retail value. So store 1 brand 1 reads 600 240 480 540 180 on the cost side, and its
            ' margin stays 37.50%. Columns that are not listed, such as siire, keep their table
            ' defaults.
            TestDb.Exec("INSERT INTO urtzm (hiduke,tenpo,maker,kisetu,zai_ukei,sir_ukei,ido_i_ukei,ido_o_ukei,uri_ukei," &
                        "zai_dkei,sir_dkei,ido_i_dkei,ido_o_dkei,uri_dkei) VALUES (@p0,@p1,@p2,1,@p3,@p4,@p5,@p6,@p7," &
                        "@p3*0.6,@p4*0.6,@p5*0.6,@p6*0.6,@p7*0.6)", r)
        Next
        ' Removing the definition file makes the program write it anew on its first start, which
        ' the definition tests then read and edit.
        IO.File.Delete(ProgramRun.DefinitionFile)
    End Sub

    ''' <summary>
    ''' Pressing a key is a direct call to the form's key handler. The function returns True only so
    ''' it can serve as the value of a one-line Function lambda, as in Function() F(1).
    ''' </summary>
    Private Shared Function F(ByVal intKey As Integer) As Boolean
        gFrmプリント範囲.subFkey_Click(intKey)
        Return True
    End Function

    ''' <summary>
    ''' Only the year-month changes; every other condition keeps the value the program sets at
    ''' startup.
    ''' </summary>
    Private Shared Sub November()
        gFrmプリント範囲.txt年月From.Text = "2026/11"
    End Sub

    ''' <summary>Runs the program; F5's preview pages come back as one text per page, in reading order.</summary>
    Private Shared Function Preview(ByVal run As ProgramRun, ByVal script As Action) As List(Of String)
        ' Pages are collected from every preview form the timer hands over.
        Dim colPages As New List(Of String)
        run.OnForm = Function(frm)
                         ' Returning False leaves the form open and lets the timer offer it again
                         ' on a later tick, so the document can still be loading.
                         If Not TypeOf frm Is mFrmRptPrint Then Return False
                         Dim doc = frm.Controls.OfType(Of Viewer.Viewer)().First().Document
                         If doc Is Nothing Then Return False
                         ' Items are sorted by Y rounded to 0.1 and then by X, so items on one
                         ' printed line read left to right even when their Y values differ
                         ' slightly. Blank items are dropped so that single spaces separate the
                         ' texts.
                         colPages.AddRange(doc.Pages.Select(Function(p) String.Join(" ", p.Items.Where(Function(i) i.Text <> "") _
                             .OrderBy(Function(i) Math.Round(i.Y, 1)).ThenBy(Function(i) i.X).Select(Function(i) i.Text))))
                         Return True
                     End Function
        ' Run blocks until the program ends; the pages were gathered on the UI thread before that.
        run.Run(script)
        Return colPages
    End Function

    <Fact>
    Public Sub Start_ShowsHeaderKeysDefinedItemsAndTickedTotals()
        Dim strSeen As String = ""
        Call New ProgramRun().Run(Sub()
                                      With gFrmプリント範囲
                                          ' Header name 0 is the title, 1 the name from the
                                          ' settings file and 8 the operator code; the key
                                          ' captions show which keys the defined items enabled.
                                          strSeen = String.Join("|", .CntHP.mcntHP_NAME(0), .CntHP.mcntHP_NAME(1), .CntHP.mcntHP_NAME(8),
                                              .CntFP.mcntFPstrB_NAME(5), .CntFP.mcntFPstrB_NAME(13), .CntFP.mcntFPstrB_NAME(17),
                                              .txt店舗From.Enabled, .txt季節From.Visible, .txt季節From.Text, .txt季節To.Text,
                                              .txt年月From.Text = Format(Now, "yyyy/MM"), .txt部門From.Visible,
                                              .chk1_1.Checked And .chk1_2.Checked And .chk1_3.Checked, .gFrm店舗選択.mintTenpo_Max)
                                      End With
                                      ' F1 ends the program, which lets Run return.
                                      F(1)
                                  End Sub)
        ' Expected at start: the store field is disabled, the season range is shown as 0 to 9, the
        ' month is the current one, the division field is hidden, all three totals are ticked and
        ' three stores are listed.
        Assert.Equal("ﾌﾞ ﾗ ﾝ ﾄﾞ 別 売 買 実 績 表|" & ProgramRun.Settings().Xml初期設定.Xml名称 &
                     "|00001|表示|担当者|設定|False|True|0|9|True|False|True|3", strSeen)
    End Sub

    <Fact>
    Public Sub CommandLine_PicksPeriodOptionShownInReportHeader()
        ' This first run only writes the default definition file, so the next step can edit its
        ' period option.
        Call New ProgramRun().Run(Function() F(1))
        Dim strXml As String = IO.File.ReadAllText(ProgramRun.DefinitionFile, SJIS)
        IO.File.WriteAllText(ProgramRun.DefinitionFile, strXml.Replace("Dummy,0,期間指定", "Dummy,1,期間指定"), SJIS)
        ' The private command-line conversion is invoked with "3" during Load, as if the program
        ' had been started with that argument.
        Dim run As New ProgramRun With {.OnLoad = Sub(frm) frm.GetType().GetMethod("subＣｏｍｍａｎｄ項目定義変換処理",
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {New String() {"3"}})}
        Dim intOption As Integer
        Dim colPages = Preview(run, Sub()
                                        November()
                                        F(5)
                                        ' The option is read right after the preview, while the
                                        ' program still holds it.
                                        intOption = gintRbnFlag2
                                        F(1)
                                    End Sub)
        Assert.Equal(3, intOption)
        Assert.Matches("期間指定 +月　次", colPages(0))
    End Sub

    <Fact>
    Public Sub Definition_WrittenOnFirstStart_EditedChangesScreen_BrokenShowsMessage90()
        Call New ProgramRun().Run(Function() F(1))
        Dim strXml As String = IO.File.ReadAllText(ProgramRun.DefinitionFile, SJIS)
        ' A freshly written file defines the season item with 0001, and with that value the item
        ' is shown.
        Assert.Contains("シーズン*: 　 　,0001,", strXml)
        ' The season line is rewritten to 0000 and 大分類 to 0001; the next start must hide the one
        ' and show the other.
        IO.File.WriteAllText(ProgramRun.DefinitionFile, strXml.Replace("シーズン*: 　 　,0001,", "季節*: 　 　,0000,") _
                             .Replace("Dummy,大分類*:      ,0000,", "Dummy,大分類*:      ,0001,"), SJIS)
        Dim blnSeason, blnDbnri As Boolean
        Call New ProgramRun().Run(Sub()
                                      blnSeason = gFrmプリント範囲.txt季節From.Visible
                                      blnDbnri = gFrmプリント範囲.txt大分類From.Visible
                                      F(1)
                                  End Sub)
        Assert.False(blnSeason)
        Assert.True(blnDbnri)

        'A broken file: message 90, then the program ends (End, so it runs as a process of its own).
        IO.File.WriteAllText(ProgramRun.DefinitionFile, "<XmlData><Xml名称>", SJIS)
        ' FreshStart points the copied settings at the test database before the separate process
        ' reads them.
        ProgramRun.FreshStart()
        ' The program ends with End on this message, which would take the test host down with it,
        ' so it runs here as a process of its own under mono.
        Dim prc = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(ProgramRun.AppPath, "SK3004.exe") & """") With {.UseShellExecute = False})
        Dim strBox As String = ""
        ' The test polls for up to 30 seconds (60 × 500 ms) for a visible window titled exactly
        ' SK3004, the message box.
        For intWait As Integer = 1 To 60
            strBox = Xdotool("search --onlyvisible --name ^SK3004$")
            If strBox <> "" Then Exit For
            Threading.Thread.Sleep(500)
        Next
        ' The print-range form's title contains ﾌﾞﾗﾝﾄﾞ; no such window may be open while the
        ' message is shown.
        Dim strForm As String = Xdotool("search --onlyvisible --name ﾌﾞﾗﾝﾄﾞ")
        ' Return goes to the first window found; once the box is closed, the process has to exit
        ' within 30 seconds.
        Xdotool("windowfocus --sync " & strBox.Split()(0) & " key Return")
        Assert.True(prc.WaitForExit(30000))
        Assert.NotEqual("", strBox)
        Assert.Equal("", strForm)
    End Sub

    ''' <summary>
    ''' Runs the xdotool command and returns its trimmed output, such as window ids one per line, or
    ''' an empty string when nothing matches. The output is read to the end before the wait, so a
    ''' full pipe cannot stall the tool.
    ''' </summary>
    Private Shared Function Xdotool(ByVal strArgs As String) As String
        Dim prc = Process.Start(New ProcessStartInfo("xdotool", strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim strOut As String = prc.StandardOutput.ReadToEnd()
        prc.WaitForExit()
        Return strOut.Trim()
    End Function

    <Fact>
    Public Sub Display_AggregatesMonthPerStoreDivisionAndAllStores()
        Dim colPages = Preview(New ProgramRun, Sub()
                                                   November()
                                                   F(5)
                                                   F(1)
                                               End Sub)
        '本店, 駅前店 (brand rows from the master, all zero), 事業部 1, 大阪店, 事業部 2, 店舗合計
        Assert.Equal(6, colPages.Count)
        ' The margin is profit over sales: 300 / 800 = 37.50%.
        Assert.Matches("本店.*1 ブランドA 上代 1,000 400 800 900 300 37.50% 下代 600 240 480 540 180 37.50%", colPages(0))
        Assert.Matches("\[店舗計\] 1 本店 1,000 400 800 900 300 37.50%", colPages(0))
        ' Store 2 adds only zeros, so division 1 repeats store 1's figures.
        Assert.Matches("\[事業部計\] 1 東日本 1,000 400 800 900 300 37.50%", colPages(2))
        Assert.Matches("\[店舗計\] 3 大阪店 2,000 0 600 1,500 100 16.67%", colPages(3))
        ' The total adds stores 1 and 3: 1000 + 2000 opening, 800 + 600 sales and 300 + 100
        ' profit, and 400 / 1400 gives 28.57%.
        Assert.Matches("\[店舗計\] +店舗合計 3,000 400 1,400 2,400 400 28.57%", colPages(5))
    End Sub

    <Fact>
    Public Sub NoData_ShowsMessage15()
        Dim run As New ProgramRun
        run.Run(Sub()
                    ' No rows are seeded for this month. The timer reads the message box text into
                    ' Messages and closes the box.
                    gFrmプリント範囲.txt年月From.Text = "2025/01"
                    F(5)
                    F(1)
                End Sub)
        Assert.Equal({"該当データがありません。"}, run.Messages)
    End Sub

    <Fact>
    Public Sub ImmediatePrint_SendsThePagesToThePrinter()
        ' The test relies on the default printer writing PDFs into this folder. Files that were
        ' already there are noted so that only the new one counts.
        Dim strDir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim colBefore = If(IO.Directory.Exists(strDir), IO.Directory.GetFiles(strDir), {})
        Call New ProgramRun().Run(Sub()
                                      November()
                                      F(6)
                                      F(1)
                                  End Sub)
        Dim colNew As String() = {}
        For intWait As Integer = 1 To 60
            If IO.Directory.Exists(strDir) Then colNew = IO.Directory.GetFiles(strDir).Except(colBefore).ToArray()
            ' The wait ends only once the new file has some content, or after 30 seconds.
            If colNew.Length > 0 AndAlso New IO.FileInfo(colNew(0)).Length > 0 Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.Single(colNew)
        ' The extra second lets the printer finish writing before the file is opened.
        Threading.Thread.Sleep(1000)
        Dim pdf = PdfSharp.Pdf.IO.PdfReader.Open(colNew(0), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
        Assert.Equal(6, pdf.PageCount)
        'every page landscape as laid out, none turned back to portrait
        Assert.All(pdf.Pages.Cast(Of PdfSharp.Pdf.PdfPage), Sub(p) Assert.Equal("0 True", $"{p.Rotate} {p.Width.Point > p.Height.Point}"))
    End Sub

    <Fact>
    Public Sub Pdf_CancelShowsMessage21_ChosenFileGetsThePages()
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "SK3004_job.PDF")
        IO.File.Delete(strFile)
        Dim strMsg As String = ""
        Dim run As New ProgramRun
        run.Run(Sub()
                    November()
                    ' SaveAs is still Nothing here, so the timer cancels the file dialog. The
                    ' message is read from the key panel's message text, not from a message box.
                    F(7)
                    strMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg
                    ' The timer runs on this same UI thread, so the second F7's dialog sees the
                    ' path set here.
                    run.SaveAs = strFile
                    F(7)
                    F(1)
                End Sub)
        Assert.Equal("処理をキャンセルしました。", strMsg)
        Assert.Equal(6, PdfSharp.Pdf.IO.PdfReader.Open(strFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
    End Sub

    <Fact>
    Public Sub Csv_WritesShiftJisRows_RemembersFolderAtExit()
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "SK3004_csv")
        IO.Directory.CreateDirectory(strDir)
        Dim strFile As String = IO.Path.Combine(strDir, "out.CSV")
        IO.File.Delete(strFile)
        ' The path is set before the run, so the CSV dialog is answered on its first appearance.
        Dim run As New ProgramRun With {.SaveAs = strFile}
        run.Run(Sub()
                    November()
                    F(8)
                    F(1)
                End Sub)
        Dim colLines As String() = IO.File.ReadAllLines(strFile, SJIS)
        Assert.Equal("ﾌﾞﾗﾝﾄﾞ別売買実績表(SK3004)", colLines(0))
        Assert.StartsWith("店舗／事業部,店舗名称／事業部名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,月初在庫高＿上代", colLines(2))
        Assert.Contains("1,本店,1,ブランドA,1000,400,800,900,300,37.50,600,240,480,540,180,37.50,", colLines)
        ' A division row puts the division code and name in the store columns. Division 2 holds
        ' only store 3, so its figures are store 3's.
        Assert.Contains("2,西日本,2,ブランドB,2000,0,600,1500,100,16.67,1200,0,360,900,60,16.67,", colLines)
        ' In the store-total row the code column is empty.
        Assert.Contains(",店舗合計,2,ブランドB,2000,0,600,1500,100,16.67,1200,0,360,900,60,16.67,", colLines)
        ' The folder of the chosen file is written to the settings file when the program exits.
        Assert.Equal(strDir, ProgramRun.Settings().Xml初期設定.XmlCSV_WRITE_PATHLast)
    End Sub

    <Fact>
    Public Sub Cancel_PutsConditionsBackAndFocusesTheFirstField()
        Dim strSeen As String = ""
        Call New ProgramRun().Run(Sub()
                                      With gFrmプリント範囲
                                          .txt季節From.Text = "5"
                                          .chk1_2.Checked = False
                                          ' F3 must put back the season value and the tick that
                                          ' were changed just before it.
                                          F(3)
                                          strSeen = .txt季節From.Text & .chk1_2.Checked & (.ActiveControl Is .txt季節From)
                                      End With
                                      F(1)
                                  End Sub)
        Assert.Equal("0TrueTrue", strSeen)
    End Sub

    <Fact>
    Public Sub OperatorChange_ShownAndKeptAtExit_ConnectionClosed()
        Dim strHeader As String = ""
        Dim run As New ProgramRun
        ' The operator-change form is found by its title. It answers False because clicking OK is
        ' left to close the form itself.
        run.OnForm = Function(frm)
                         If frm.Text <> "担当者変更" Then Return False
                         frm.Controls.OfType(Of NnsTextBox.NnsTextBox)().First().Text = "2"
                         frm.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                         Return False
                     End Function
        run.Run(Sub()
                    F(13)
                    strHeader = gFrmプリント範囲.CntHP.mcntHP_NAME(8)
                    F(1)
                End Sub)
        ' The operator code shows in the header zero-padded to five digits.
        Assert.Equal("00002", strHeader)
        Assert.Equal("00002", ProgramRun.Settings().Xml初期設定.Xml担当者)
        ' After F1 the program's connection must be closed.
        Assert.Equal(ConnectionState.Closed, mcnnMate.State)
    End Sub

    <Fact>
    Public Sub Settings_PrinterKeptInDefinitionAndUsedOnNextStart()
        ' The settings form's OK is expected to store the default printer's name.
        Dim strPrinter As String = New Drawing.Printing.PrinterSettings().PrinterName
        Dim run As New ProgramRun
        run.OnForm = Function(frm)
                         If Not TypeOf frm Is FrmSK3004_設定 Then Return False
                         frm.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                         Return False
                     End Function
        run.Run(Sub()
                    F(17)
                    F(1)
                End Sub)
        Assert.Contains("<Xmlプリンター>" & strPrinter & "</Xmlプリンター>", IO.File.ReadAllText(ProgramRun.DefinitionFile, SJIS))
        Dim strHeader As String = ""
        Call New ProgramRun().Run(Sub()
                                      ' On the next start, header 11 and the printer name in use
                                      ' must both come from the definition file.
                                      strHeader = gFrmプリント範囲.CntHP.mcntHP_NAME(11) & "|" & gstrPrinterNm
                                      F(1)
                                  End Sub)
        Assert.Equal(strPrinter & "|" & strPrinter, strHeader)
    End Sub

    ''' <summary>Runs the program: ticks as the test says, November, 個別店舗 only, F8; gdtbMain's rows as TENPO-MAKER:URI_UKEI.</summary>
    Private Shared Function StoreRows(ByVal tick As Action) As List(Of String)
        Dim colKeys As New List(Of String)
        Call New ProgramRun().Run(Sub()
                                      tick()
                                      November()
                                      ' Unticking the second and third totals leaves only the
                                      ' per-store rows.
                                      gFrmプリント範囲.chk1_2.Checked = False
                                      gFrmプリント範囲.chk1_3.Checked = False
                                      ' SaveAs is Nothing, so the CSV dialog is cancelled, but
                                      ' gdtbMain is read after F8 and still holds the aggregated
                                      ' rows.
                                      F(8)
                                      colKeys.AddRange(gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) $"{r("TENPO")}-{r("MAKER")}:{r("URI_UKEI")}"))
                                      F(1)
                                  End Sub)
        Return colKeys
    End Function

    ''' <summary>
    ''' Every store except store 3 is ticked. Brand 2 and store 2 appear only because each brand in
    ''' the master gets a row for each ticked store, so their sums are 0.
    ''' </summary>
    <Fact>
    Public Sub StoreList_OnlyTickedStoresAggregated_BrandRowsFromMaster()
        Assert.Equal({"1-1:800", "1-2:0", "2-1:0", "2-2:0"},
                     StoreRows(Sub()
                                   With gFrmプリント範囲.gFrm店舗選択
                                       For intI As Integer = 0 To .mintTenpo_Max - 1
                                           .mudtTENPO_SET(intI).blnTSEL = .mudtTENPO_SET(intI).intCd <> 3
                                       Next
                                   End With
                               End Sub))
    End Sub

    <Fact>
    Public Sub SupplierAndBrandLists_OnlyTickedCodesAggregated()
        ' This run only writes the default file, so its supplier and brand items can be set to
        ' 0010 below.
        Call New ProgramRun().Run(Function() F(1))
        Dim strXml As String = IO.File.ReadAllText(ProgramRun.DefinitionFile, SJIS)
        IO.File.WriteAllText(ProgramRun.DefinitionFile, strXml.Replace("Dummy,仕入先*:      ,0000,", "Dummy,仕入先*:      ,0010,") _
                             .Replace("Dummy,ブランド*:  ,0000,", "Dummy,ブランド*:  ,0010,"), SJIS)
        'each store's rows come from the supplier of the same code; store 1 also sells 50 of brand 2
        TestDb.Exec("UPDATE urtzm SET siire = tenpo; INSERT INTO siire VALUES (1,1,'仕入先１'),(1,2,'仕入先２'),(1,3,'仕入先３');" &
                    "INSERT INTO urtzm (hiduke,tenpo,maker,siire,uri_ukei,uri_dkei) VALUES (20261125,1,2,1,50,30)")
        ' The brand list keeps brand 2 alone. Store 3's row stays at 0 because supplier 3 is
        ' unticked, and store 1's 50 comes from the added sale.
        Assert.Equal({"1-2:50", "2-2:0", "3-2:0"},
                     StoreRows(Sub()
                                   With gFrmプリント範囲.gFrm仕入選択
                                       For intI As Integer = 0 To .mintSiire_Max - 1
                                           ' Because siire equals tenpo, unticking supplier 3
                                           ' drops store 3's data while its brand row remains.
                                           .mudtSiire_SET(intI).blnSEL = .mudtSiire_SET(intI).intCd <> 3
                                       Next
                                   End With
                                   With gFrmプリント範囲.gFrmメーカー選択
                                       For intI As Integer = 0 To .mintmaker_Max - 1
                                           .mudtmaker_SET(intI).blnSEL = .mudtmaker_SET(intI).intCd = 2
                                       Next
                                   End With
                               End Sub))
    End Sub

End Class
