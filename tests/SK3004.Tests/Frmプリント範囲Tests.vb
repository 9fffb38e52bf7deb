Imports Xunit
Imports Frmプリント範囲.mFrmプリント範囲

''' <summary>
''' The print-range form: input checks on leaving a box, 中止, the function keys, the store list
''' and the operator change, against the test database.
''' </summary>
Public Class Frmプリント範囲Tests

    ''' <summary>
    ''' Shared by the helpers: NewForm opens a new connection on it for each test, Msg reads message
    ''' text through it, and Done closes that connection.
    ''' </summary>
    Private mcdb As clsCommDB.clsCommDB

    ' A fresh form with 店舗 (list, Flag given), 基準年月, 部門 (10-500) and 季節 (0-9, From-To).
    Private Function NewForm(Optional ByVal intTenpoFlag As Integer = 0) As Frmプリント範囲.Frmプリント範囲
        ' The seed rows include a store and an operator for company 2. This lets the store-list
        ' and operator tests show that only the company set on mcdb below is read.
        TestDb.Reset()
        TestDb.Exec("INSERT INTO tenpo VALUES (1, 1, 'A', 1), (1, 2, 'B', 1), (1, 3, 'C', 2), (2, 9, 'X', 1);
                     INSERT INTO tanto VALUES (1, 7, 'T7', 1), (2, 8, 'T8', 1)")
        mcdb = New clsCommDB.clsCommDB
        mcdb.Xml初期設定.Xml会社 = "1"
        mcdb.Xml初期設定.Xml担当者 = "00001"
        ' The initial 年月 value that CancelKeyRestoresInitialValues expects matches this system
        ' date's year and month.
        mcdb.mintSYSDATE = 20261215
        mcdb.mcnnMate.ConnectionString = TestDb.ConnectionString
        mcdb.mcnnMate.Open()
        ' The form and mcdb share the one opened connection, so closing it in Done ends both.
        Dim f As New Frmプリント範囲.Frmプリント範囲 With {.gobjCommDB = mcdb, .mcnnMate = mcdb.mcnnMate}
        Dim udt(20) As 項目Data
        ' Only items 1, 2, 6 and 19 are filled; the others stay default. Item 1 alone takes the
        ' caller's flag, which is 0, 10 or 11 in these tests.
        udt(1) = Item(intTenpoFlag, 220, 100, 0, 0, 99999, 5)
        udt(2) = Item(1, 220, 140, 0, 0, 999999, 7)
        udt(6) = Item(1, 220, 180, 1, 10, 500, 4)
        udt(19) = Item(1, 220, 220, 1, 0, 9, 1)
        f.gudt項目Data = udt
        f.gudtチェックボックス項目Data(1).mintFlag = 1
        f.gudtチェックボックス項目Data(1).mblnchkNm1Flag = True
        f.gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
        ' Every function key is enabled so that subFkey_Click reaches its handlers;
        ' OnlyAllowedKeysRaiseOut turns key 5 off itself.
        For intI As Integer = 1 To 24
            f.Fkey(intI) = True
        Next
        ' The form must be shown before Focus can move between its boxes. DoEvents lets the load
        ' and first focus messages run before the test starts.
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Function Item(ByVal intFlag As Integer, ByVal intX As Integer, ByVal intY As Integer, ByVal intTo As Integer,
                          ByVal lngFrom As Long, ByVal lngTo As Long, ByVal intByte As Integer) As 項目Data
        Return New 項目Data With {.mstrName = "項目:", .mintFlag = intFlag, .mintPosX = intX, .mintPosY = intY,
            .mintToTxtFlag = intTo, .mlngInitFrom = lngFrom, .mlngInitTo = lngTo, .mintNnsMaxByte = intByte, .mstrMemo1 = "ガイド"}
    End Function

    Private Sub Done(ByVal f As Form)
        f.Close()
        f.Dispose()
        mcdb.mcnnMate.Close()
    End Sub

    ' Types a text into a box and moves the focus on to another box.
    Private Sub TypeAndLeave(ByVal f As Frmプリント範囲.Frmプリント範囲, ByVal txt As TextBox, ByVal strText As String)
        ' The box gets the focus first, so that moving the focus away runs its leave-time check.
        ' The target is any other box: 季節To, or 部門From when the box itself is 季節To.
        txt.Focus()
        txt.Text = strText
        If txt Is f.txt季節To Then f.txt部門From.Focus() Else f.txt季節To.Focus()
        ' Runs the queued focus messages, so the check has finished before the caller asserts.
        Application.DoEvents()
    End Sub

    Private Function Msg(ByVal intNo As Integer) As String
        ' Also asserts that the message number exists, so a missing message fails here and not in
        ' a confusing string comparison.
        Assert.True(mcdb.FncGET_MSG(intNo, intNo))
        Return mcdb.mstrMsg_1
    End Function

    ''' <summary>
    ''' Each row gives a box, a wrong text, the expected message number and a text that clears the
    ''' error. For example, 季節To "0" lies below 季節From "5", and "5" is accepted. Likewise 部門 "600"
    ''' lies above item 6's 10-500 range.
    ''' </summary>
    <Theory>
    <InlineData("季節From", "a", 1, "7")>
    <InlineData("部門From", "600", 2, "500")>
    <InlineData("年月From", "2026/13", 3, "2026/02")>
    <InlineData("季節To", "0", 4, "5")>
    Public Sub WrongInputSetsErrorUntilRight(ByVal strBox As String, ByVal strText As String, ByVal intMsg As Integer, ByVal strRight As String)
        Dim f = NewForm()
        Try
            f.txt季節From.Text = "5"
            ' Fetches the box from the form by building its property name, such as "txt" &
            ' "部門From".
            Dim txt As TextBox = CallByName(f, "txt" & strBox, CallType.Get)
            TypeAndLeave(f, txt, strText)
            Assert.True(f.mblnERR_On)
            Assert.Equal(Msg(intMsg), f.CntFP.mcntFPstrMsg)
            Assert.Same(txt, f.ActiveControl)        'the focus stays in the wrong box
            TypeAndLeave(f, txt, strRight)
            Assert.False(f.mblnERR_On)
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub ChkCancelSkipsTheCheckOnce()
        Dim f = NewForm()
        Try
            f.mblnChk_Cancel = True
            TypeAndLeave(f, f.txt季節From, "x")
            Assert.False(f.mblnERR_On)
            ' The same wrong text now sets the error, so the flag covered only the first check.
            TypeAndLeave(f, f.txt季節From, "x")
            Assert.True(f.mblnERR_On)
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub CancelKeyRestoresInitialValues()
        ' Flag 10 starts the store list fully selected (see StoreListStartsFromItsFlag), so
        ' clearing store 0 below is a real change to undo.
        Dim f = NewForm(10)
        Dim intNew As Integer = 0
        AddHandler f.Frmプリント範囲_Disp_New_Go, Sub() intNew += 1
        Try
            TypeAndLeave(f, f.txt季節From, "x")
            f.txt季節To.Text = "3"
            f.txt年月From.Text = "2025/01"
            f.chk1_1.Checked = False
            f.gFrm店舗選択.mudtTENPO_SET(0).blnTSEL = False
            ' Key 3 must put back item 19's 0-9 range, the check box, the store selection and the
            ' error flag. It must also raise Disp_New_Go exactly once.
            f.subFkey_Click(3)
            Assert.Equal({"0", "9", "2026/12"}, {f.txt季節From.Text, f.txt季節To.Text, f.txt年月From.Text})
            Assert.True(f.chk1_1.Checked)
            Assert.True(f.gFrm店舗選択.mudtTENPO_SET(0).blnTSEL)
            Assert.False(f.mblnERR_On)
            Assert.Equal(1, intNew)
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub OnlyAllowedKeysRaiseOut()
        Dim f = NewForm()
        Dim lstKey As New List(Of Integer)
        AddHandler f.Frmプリント範囲_Out, Sub(n) lstKey.Add(n)
        Try
            f.Fkey(5) = False
            f.subFkey_Click(5)
            Assert.Empty(lstKey)
            f.Fkey(5) = True
            f.subFkey_Click(5)
            ' With key 5 re-enabled, the Out event passes each key's number through unchanged, in
            ' click order.
            f.subFkey_Click(17)
            Assert.Equal({5, 17}, lstKey.ToArray())
        Finally
            Done(f)
        End Try
    End Sub

    <Theory>
    <InlineData(10, True)>
    <InlineData(11, False)>
    Public Sub StoreListStartsFromItsFlag(ByVal intFlag As Integer, ByVal blnSel As Boolean)
        Dim f = NewForm(intFlag)
        Try
            Assert.False(f.txt店舗From.Enabled)
            ' The seed has four stores, but store 9 belongs to company 2, which leaves three.
            Assert.Equal(3, f.gFrm店舗選択.mintTenpo_Max)      'company 1's stores only
            Assert.Equal({1, 2, 3}, f.gFrm店舗選択.mudtTENPO_SET.Select(Function(t) t.intCd).ToArray())
            Assert.All(f.gFrm店舗選択.mudtTENPO_SET, Sub(t) Assert.Equal(blnSel, t.blnTSEL))
        Finally
            Done(f)
        End Try
    End Sub

    <Fact>
    Public Sub OperatorChangeCheckedAgainstTanto()
        Dim f = NewForm()
        Try
            Assert.Equal(1L, f.glngIni担当者)
            ' Operator 8 exists only under company 2, so the change is refused with message 5 and
            ' the operator stays 1, as read from Xml担当者 "00001".
            Assert.False(f.fnc担当者変更("8"))                 'company 2's operator
            Assert.Equal(Msg(5), f.CntFP.mcntFPstrMsg)
            Assert.Equal(1L, f.glngIni担当者)
            Assert.True(f.fnc担当者変更("7"))
            Assert.Equal(7L, f.glngIni担当者)
            ' The accepted operator appears in the header's slot 8 padded to five digits.
            Assert.Equal("00007", f.CntHP.mcntHP_NAME(8))
        Finally
            Done(f)
        End Try
    End Sub

End Class
