Imports System.IO
Imports System.Text
Imports Npgsql
Imports Xunit
Imports clsCommDB
Imports clsCommDB.mclsCommDB

''' <summary>clsCommDB: settings file, messages, CSV file, masters (against sk3004_test).</summary>
<Collection("DB")>
Public Class clsCommDBTests
    Implements IDisposable

    ''' <summary>
    ''' One connection is opened per test instance and handed to the master classes through their
    ''' mcnnMate field, so every master query in a test runs against the schema that the constructor
    ''' just reset.
    ''' </summary>
    Private ReadOnly mcnn As NpgsqlConnection
    ''' <summary>
    ''' A fresh GUID-named folder under the system temp path keeps each test's settings and CSV
    ''' files apart from every other test; Dispose deletes it.
    ''' </summary>
    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "sk3004_" & Guid.NewGuid().ToString("N"))
    Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("shift_jis")

    ''' <summary>
    ''' xUnit builds a new instance for every test, so the schema is reloaded and the tables are
    ''' emptied before each test, ahead of the connection and the folder.
    ''' </summary>
    Public Sub New()
        TestDb.Reset()
        mcnn = New NpgsqlConnection(TestDb.ConnectionString)
        mcnn.Open()
        Directory.CreateDirectory(mstrDir)
    End Sub

    ''' <summary>
    ''' The recursive delete removes the INI and CSV files that a test created inside the temp
    ''' folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mcnn.Dispose()
        Directory.Delete(mstrDir, True)
    End Sub

    ''' <summary>
    ''' Company 2 gets a store, a brand and an sname row of its own so the tests can show that
    ''' lookups for company 1 never return them. Store 3 has 2 in the column that fnc店舗_get returns
    ''' as mintGRUP.
    ''' </summary>
    Private Sub subSample()
        TestDb.Exec("INSERT INTO tenpo VALUES (1,1,'本店',1),(1,2,'駅前店',1),(1,3,'郊外店',2),(2,1,'他社店',5);
                     INSERT INTO maker VALUES (1,1,'ブランドＡ'),(1,2,'ブランドＢ'),(2,9,'他社ブランド');
                     INSERT INTO sname VALUES (1,30,1,'第一事業部'),(1,29,2,'秋冬'),(2,30,1,'他社事業部')")
    End Sub

    <Fact>
    Public Sub Settings_ShippedFileIsRead_WrittenBackAsShiftJis_MissingFileFails()
        Dim obj As New clsCommDB.clsCommDB With {.mstrPATH = mstrDir}
        ' The folder has no INI subfolder yet, so the settings file is missing and startup must
        ' report failure.
        Assert.False(obj.pfc共通開始())

        Directory.CreateDirectory(Path.Combine(mstrDir, "INI"))
        File.Copy(Path.Combine(TestDb.RepoPath(), "src", "INI", "初期設定.xml"), Path.Combine(mstrDir, "INI", "初期設定.xml"))
        Assert.True(obj.pfc共通開始())
        Assert.Equal("1", obj.Xml初期設定.Xml会社)
        Assert.Equal("99999", obj.Xml初期設定.Xml処理店舗)
        Assert.Contains("Database=sk3004", obj.Xml初期設定.Xmlオラクル)

        obj.Xml初期設定.Xml担当者 = "00002"
        obj.Xml初期設定.XmlCSV_WRITE_PATHLast = "/tmp/帳票"
        ' Closing writes the changed settings back. The file is then read as Shift_JIS, so a wrong
        ' encoding would garble the Japanese tag and the Contains check would fail.
        obj.psb共通終了()
        Dim strText As String = File.ReadAllText(Path.Combine(mstrDir, "INI", "初期設定.xml"), SJIS)
        Assert.Contains("<Xml担当者>00002</Xml担当者>", strText)

        ' A second object reads the file written by the first, which proves the changed values
        ' were saved.
        Dim obj2 As New clsCommDB.clsCommDB With {.mstrPATH = mstrDir}
        Assert.True(obj2.pfc共通開始())
        Assert.Equal("00002", obj2.Xml初期設定.Xml担当者)
        Assert.Equal("/tmp/帳票", obj2.Xml初期設定.XmlCSV_WRITE_PATHLast)
        Assert.Equal("本店", obj2.Xml初期設定.Xml名称)
    End Sub

    <Fact>
    Public Sub DBOpen_FailsOnBadConnectionString_GetMsg_FirstOfRangeOrFalse()
        Dim obj As New clsCommDB.clsCommDB
        ' Port 1 has no server, and Timeout=2 makes the failed open return within a couple of
        ' seconds.
        obj.Xml初期設定.Xmlオラクル = "Host=localhost;Port=1;Database=none;Username=none;Password=x;Timeout=2"
        Assert.False(obj.pfcDBOpen())

        obj.Xml初期設定.Xmlオラクル = TestDb.ConnectionString
        Assert.True(obj.pfcDBOpen())
        Try
            ' A one-code range returns that message. For 16..20, the first message in the range is
            ' expected. Code 99 has no message, so the call returns False and mstrMsg_1 is set to
            ' "".
            Assert.True(obj.FncGET_MSG(15, 15))
            Assert.Equal("該当データがありません。", obj.mstrMsg_1)
            Assert.True(obj.FncGET_MSG(16, 20))
            Assert.Equal("入力条件に誤りがあります。", obj.mstrMsg_1)
            Assert.False(obj.FncGET_MSG(99, 99))
            Assert.Equal("", obj.mstrMsg_1)
        Finally
            ' The connection opened by pfcDBOpen is closed even when an assertion throws.
            obj.mcnnMate.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CsvTarget_ExtensionAppended_FolderKept_UnwritableIsStatus2()
        Dim obj As New clsCommDB.clsCommDB With {.mstrCSV_Write_Filter_Chk = ".CSV"}
        ' "売買" has no extension, so the ".CSV" filter is appended. "a.csv" already ends in it, in
        ' lower case, and is kept as given.
        Assert.Equal(0, obj.fncCSV_Write_Set(Path.Combine(mstrDir, "売買")))
        Assert.Equal(Path.Combine(mstrDir, "売買.CSV"), obj.mstrCSV_Write_File_Name)
        Assert.Equal(mstrDir, obj.mstrCSV_Write_Path)
        Assert.False(File.Exists(obj.mstrCSV_Write_File_Name))   ' the check leaves no file behind

        Assert.Equal(0, obj.fncCSV_Write_Set(Path.Combine(mstrDir, "a.csv")))
        Assert.Equal(Path.Combine(mstrDir, "a.csv"), obj.mstrCSV_Write_File_Name)

        ' The folder "nodir" does not exist, so the status is 2 and the write that follows fails.
        Assert.Equal(2, obj.fncCSV_Write_Set(Path.Combine(mstrDir, "nodir", "a.csv")))
        Assert.False(obj.pfcCSV_Write_Item("SK3004", False, "x"))
    End Sub

    <Fact>
    Public Sub CsvItem_WritesShiftJisLines_NewFileOrAppend()
        Dim obj As New clsCommDB.clsCommDB With {.mstrCSV_Write_File_Name = Path.Combine(mstrDir, "a.CSV")}
        File.WriteAllText(obj.mstrCSV_Write_File_Name, "old")
        ' With append set to False, the existing "old" file is replaced. The second call appends.
        ' Each call adds a CRLF, so the title, which already ends in CRLF, is followed by a blank
        ' line.
        Assert.True(obj.pfcCSV_Write_Item("SK3004", False, "表題(SK3004)" & vbCrLf))
        Assert.True(obj.pfcCSV_Write_Item("SK3004", True, "店舗,ﾌﾞﾗﾝﾄﾞ"))
        Dim bytExpect As Byte() = SJIS.GetBytes("表題(SK3004)" & vbCrLf & vbCrLf & "店舗,ﾌﾞﾗﾝﾄﾞ" & vbCrLf)
        Assert.Equal(bytExpect, File.ReadAllBytes(obj.mstrCSV_Write_File_Name))
    End Sub

    <Fact>
    Public Sub Masters_StoreSystemNames_FoundOrNot()
        subSample()
        Dim objT As New clsTENPO With {.mcnnMate = mcnn}
        objT.mudtTENPO(0).mintKAISYA = 1 : objT.mudtTENPO(0).mintCD = 3
        Assert.True(objT.fnc店舗_get())
        Assert.Equal(2, objT.mudtTENPO(0).mintGRUP)
        objT.mudtTENPO(0).mintKAISYA = 2 : objT.mudtTENPO(0).mintCD = 3
        Assert.False(objT.fnc店舗_get())

        Dim objS As New clsSYSTM With {.mcnnMate = mcnn}
        ' No system row is inserted here, so the row found for company 1 comes from schema.sql;
        ' company 2 has none.
        objS.subシステム_Clear_All()
        objS.mudtSYSTM(0).mintKAISYA = 1
        Assert.True(objS.fncシステム_get())
        Assert.Equal(3, objS.mudtSYSTM(0).mintHAJIME)
        Assert.Equal(0, objS.mudtSYSTM(0).mintSIME)
        objS.mudtSYSTM(0).mintKAISYA = 2
        Assert.False(objS.fncシステム_get())

        ' The global name lookups use the shared gobjCommDB connection and its company setting.
        ' Brand 9 belongs to company 2, so the lookup returns "".
        gobjCommDB.mcnnMate = mcnn
        gobjCommDB.Xml初期設定.Xml会社 = "1"
        Assert.Equal("駅前店", gFnc店舗名称取得(2))
        Assert.Equal("ブランドＢ", gFncﾒｰｶｰ名称取得(2))
        Assert.Equal("", gFncﾒｰｶｰ名称取得(9))      ' other company's brand

        Dim dtb As New DataTable
        ' The key columns are Integer and Long, so Rows.Find needs 30 and 1L to match those types.
        ' Company 2's sname row is not loaded.
        dtb.PrimaryKey = {dtb.Columns.Add("MAIN", GetType(Integer)), dtb.Columns.Add("SUB", GetType(Long))}
        dtb.Columns.Add("NM", GetType(String))
        Dim objN As New clsSNAME With {.mcnnMate = mcnn, .mintKaisya = 1}
        objN.fncSQL_DataTable_Index_Get(dtb)
        Assert.Equal(2, dtb.Rows.Count)
        Assert.Equal("第一事業部", dtb.Rows.Find(New Object() {30, 1L})("NM"))
        Assert.Equal("秋冬", dtb.Rows.Find(New Object() {29, 2L})("NM"))
    End Sub

    ''' <summary>
    ''' The key GRUP/TENPO/MAKER lets rows be found or kept by key. The five amount kinds each get a
    ''' _UKEI and a _DKEI column.
    ''' </summary>
    Private Shared Function fncMainTable() As DataTable
        Dim dtb As New DataTable
        dtb.PrimaryKey = {dtb.Columns.Add("GRUP", GetType(Integer)), dtb.Columns.Add("TENPO", GetType(Integer)), dtb.Columns.Add("MAKER", GetType(Integer))}
        dtb.Columns.Add("NAME", GetType(String))
        For Each s In {"BM_ZAI", "SIR", "IDO", "URI", "EM_ZAI"}
            dtb.Columns.Add(s & "_UKEI", GetType(Decimal))
            dtb.Columns.Add(s & "_DKEI", GetType(Decimal))
        Next
        Return dtb
    End Function

    ''' <summary>
    ''' The keys are sorted so the comparison does not depend on the order in which rows were added.
    ''' </summary>
    Private Shared Function fncKeys(ByVal dtb As DataTable) As String
        Dim lst As New List(Of String)
        For Each r As DataRow In dtb.Rows
            lst.Add(r("GRUP") & "/" & r("TENPO") & "/" & r("MAKER"))
        Next
        lst.Sort()
        Return String.Join(" ", lst)
    End Function

    ''' <summary>
    ''' Item rows are 3 stores × 2 brands = 6. Group totals use TENPO 99999, giving 2 groups × 2
    ''' brands. The all-company total uses GRUP 999 with TENPO 99999, giving 2 rows.
    ''' </summary>
    <Theory>
    <InlineData(True, False, False, "1/1/1 1/1/2 1/2/1 1/2/2 2/3/1 2/3/2")>
    <InlineData(False, False, True, "1/99999/1 1/99999/2 2/99999/1 2/99999/2")>
    <InlineData(False, True, False, "999/99999/1 999/99999/2")>
    Public Sub MakerRows_OnePerBrandForEachTickedTotal(ByVal blnItem As Boolean, ByVal blnAll As Boolean, ByVal blnGrup As Boolean, ByVal strKeys As String)
        subSample()
        Dim dtb = fncMainTable()
        Dim obj As New clsMAKER With {.mcnnMate = mcnn, .mintKaisya = 1}
        obj.FncMAKER_DT_Get_Print_Sub(dtb, blnItem, blnAll, blnGrup, "", "")
        Assert.Equal(strKeys, fncKeys(dtb))
        ' Each added row carries its brand name and starts at zero.
        For Each r As DataRow In dtb.Rows
            Assert.Equal(If(CInt(r("MAKER")) = 1, "ブランドＡ", "ブランドＢ"), r("NAME"))
            Assert.Equal(0D, r("URI_DKEI"))
        Next
    End Sub

    <Fact>
    Public Sub MakerRows_FragmentsFilter_ExistingKeysKept()
        subSample()
        Dim dtb = fncMainTable()
        Dim drOld = dtb.NewRow
        drOld("GRUP") = 999 : drOld("TENPO") = 99999 : drOld("MAKER") = 2 : drOld("NAME") = "既存" : drOld("SIR_UKEI") = 5D
        dtb.Rows.Add(drOld)
        Dim obj As New clsMAKER With {.mcnnMate = mcnn, .mintKaisya = 1}
        ' The SQL fragments keep stores 1 and 3 and brand 2 only. Group 1 still gets a total
        ' through store 1. The existing 999/99999/2 row keeps its name and SIR_UKEI.
        obj.FncMAKER_DT_Get_Print_Sub(dtb, True, True, True, " AND A.CD IN ( 0 ,1,3 ) ", " AND B.CD BETWEEN 2 AND 2")
        Assert.Equal("1/1/2 1/99999/2 2/3/2 2/99999/2 999/99999/2", fncKeys(dtb))
        Assert.Equal("既存", dtb.Rows.Find(New Object() {999, 99999, 2})("NAME"))
        Assert.Equal(5D, dtb.Rows.Find(New Object() {999, 99999, 2})("SIR_UKEI"))
    End Sub

End Class
