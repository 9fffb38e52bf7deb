Imports System.Linq
Imports Xunit
Imports Npgsql
Imports Frm集計明細

' Frm集計明細 (URTZM aggregation) and cls日付管理 (closing-period dates).
<Collection("DB")>
Public Class Frm集計明細Tests

#Region "日付管理"
    <Theory>
    <InlineData(0, 20240201, 20240201, 20240229)>   ' calendar month (leap February)
    <InlineData(31, 20230201, 20230201, 20230228)>  ' 31 = month end
    <InlineData(20, 20240101, 20231221, 20240120)>  ' closing day 20 across the year boundary
    <InlineData(29, 20230201, 20230130, 20230228)>  ' closing day beyond February's last day
    <InlineData(30, 20240201, 20240131, 20240229)>
    <InlineData(30, 20240301, 20240301, 20240330)>  ' the day after February's closing
    Public Sub 締め期間(ByVal intSime As Integer, ByVal intYm01 As Integer, ByVal intStart As Integer, ByVal intEnd As Integer)
        Dim obj As New cls日付管理 With {.mint締日 = intSime, .mintStartDate = intYm01, .mintEndDate = intYm01}
        Assert.True(obj.Fnc日付範囲取得())
        Assert.True(obj.Fnc年月範囲取得())
        Assert.Equal(intStart, obj.mintStart月日付)
        Assert.Equal(intEnd, obj.mintEnd月日付)
    End Sub

    <Fact>
    Public Sub 不正な日付はFalse()
        Dim obj As New cls日付管理 With {.mint締日 = 20, .mintStartDate = 20240230, .mintEndDate = 20240301}
        Assert.False(obj.Fnc日付範囲取得())
        Assert.False(obj.Fnc年月範囲取得())
        obj.mintStartDate = 20240301 : obj.mintEndDate = 20240201     ' start after end
        Assert.False(obj.Fnc日付範囲取得())
        obj.mintStartDate = 20241301 : obj.mintEndDate = 20241301
        Assert.False(obj.Fnc日付範囲取得())
        Assert.False(obj.Fnc年月範囲取得())
    End Sub
#End Region

#Region "集計"
    ' hiduke, tenpo, maker, kisetu, hinban, zai, sir, ido_i, ido_o, uri (dkei = ukei / 2)
    Private Shared ReadOnly mobjRows As Object()() = {
        New Object() {20240131, 1, 10, 1, "A100", 1000, 0, 0, 0, 0},
        New Object() {20240201, 1, 10, 1, "A100", 900, 50, 20, -10, 160},
        New Object() {20240229, 1, 10, 2, "B200", 800, 0, 0, 0, 100},
        New Object() {20240215, 1, 20, 1, "C300", 300, 40, 0, 0, 0},
        New Object() {20240215, 2, 10, 2, "B200", 500, 70, 0, -6, 10},
        New Object() {20240301, 2, 10, 2, "B200", 400, 0, 0, 0, 100}}

    Private Shared Function fncOpen() As NpgsqlConnection
        TestDb.Reset()
        For Each r In mobjRows
            TestDb.Exec("INSERT INTO urtzm (hiduke,tenpo,maker,kisetu,hinban,zai_ukei,zai_dkei,sir_ukei,sir_dkei," &
                        "ido_i_ukei,ido_i_dkei,ido_o_ukei,ido_o_dkei,uri_ukei,uri_dkei) VALUES " &
                        "(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,@p12,@p13,@p14)",
                        r(0), r(1), r(2), r(3), r(4), CDec(r(5)), CDec(r(5)) / 2, CDec(r(6)), CDec(r(6)) / 2,
                        CDec(r(7)), CDec(r(7)) / 2, CDec(r(8)), CDec(r(8)) / 2, CDec(r(9)), CDec(r(9)) / 2)
        Next
        Dim cnn As New NpgsqlConnection(TestDb.ConnectionString)
        cnn.Open()
        Return cnn
    End Function

    ' the caller's set-up: group by store then brand, every sum, the hint, a date range
    Private Shared Sub subPara(ByVal frm As Frm集計明細.Frm集計明細, ByVal lngFrom As Long, ByVal lngTo As Long)
        frm.subPara_new()
        frm.gintDataTableNo = 1
        frm.gPara基本(3).intGroup = 0
        frm.gPara基本(8).intGroup = 1
        For Each n In {1, 17, 18, 51, 53}
            frm.gPara取得(n).blnGetFlag = True
        Next
        frm.gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
        frm.gPara基本(1).blnWhereFlag = True
        frm.gPara基本(1).lngFrom = lngFrom
        frm.gPara基本(1).lngTo = lngTo
        frm.WindowState = FormWindowState.Minimized
    End Sub

    Private Shared Function fncRows(ByVal dtb As DataTable, ByVal ParamArray strCol() As String) As String
        Return String.Join(";", dtb.Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(",", strCol.Select(Function(c) If(c.StartsWith("G"), CInt(r(c)).ToString, CDec(r(c)).ToString("0.##"))))))
    End Function

    <Fact>
    Public Sub ShowDialogの度に集計して隠れる()
        Using cnn = fncOpen(), frm As New Frm集計明細.Frm集計明細
            frm.gcnnMate = cnn
            ' pass 1: stock held on one day, per store and brand
            subPara(frm, 20240201, 20240201)
            frm.ShowDialog()
            Assert.False(frm.Visible)
            Assert.Equal("1,10,900,450", fncRows(frm.gudtOutTable_1, "GTENPO", "GMAKER", "SZAI_TA_UKEI", "SZAI_TA_DKEI"))
            ' pass 3 on the same instance: the month's movements, ordered by store then brand
            subPara(frm, 20240201, 20240229)
            frm.ShowDialog()
            Assert.Equal("1,10,50,25,20,-10,260,130;1,20,40,20,0,0,0,0;2,10,70,35,0,-6,10,5",
                         fncRows(frm.gudtOutTable_1, "GTENPO", "GMAKER", "SIRALL_UKEI", "SIRALL_DKEI", "IDO_I_UKEI", "IDO_O_UKEI", "URIALL_UKEI", "URIALL_DKEI"))
        End Using
    End Sub

    <Fact>
    Public Sub 範囲_選択リスト_品番の条件()
        Using cnn = fncOpen(), frm As New Frm集計明細.Frm集計明細
            frm.gcnnMate = cnn
            Dim strCols = {"GTENPO", "GMAKER", "URIALL_UKEI"}
            ' the grouping order follows intGroup: brand first, then store
            subPara(frm, 20240101, 20241231)
            frm.gPara基本(8).intGroup = 0 : frm.gPara基本(3).intGroup = 1
            frm.sub集計処理()
            Assert.Equal("10,1,260;10,2,110;20,1,0", fncRows(frm.gudtOutTable_1, "GMAKER", "GTENPO", "URIALL_UKEI"))

            ' From-To on the brand
            subPara(frm, 20240101, 20241231)
            frm.gPara基本(8).blnWhereFlag = True
            frm.gPara基本(8).lngFrom = 15 : frm.gPara基本(8).lngTo = 99
            frm.sub集計処理()
            Assert.Equal("1,20,0", fncRows(frm.gudtOutTable_1, strCols))

            ' ticked seasons, as the caller fills the list
            subPara(frm, 20240101, 20241231)
            frm.gPara基本(29).blnWhereFlag = True
            ReDim frm.mudtKISETU_SET(-1)
            frm.mblnKisetuFree = True
            ReDim Preserve frm.mudtKISETU_SET(0)
            frm.mudtKISETU_SET(0) = 2
            frm.mintKISETU_Free_MAX = 1
            frm.sub集計処理()
            Assert.Equal("1,10,100;2,10,110", fncRows(frm.gudtOutTable_1, strCols))

            ' free store flag with nothing ticked: nothing matches
            subPara(frm, 20240101, 20241231)
            frm.gPara基本(3).blnWhereFlag = True
            frm.gPara基本(3).lngFrom = 0 : frm.gPara基本(3).lngTo = 99999
            frm.mblnTenpoFree = True
            frm.sub集計処理()
            Assert.Equal(0, frm.gudtOutTable_1.Rows.Count)

            ' 品番 as text: "A100" .. "B2" takes A100 only ("B200" > "B2")
            subPara(frm, 20240101, 20241231)
            frm.gPara基本(26).blnWhereFlag = True
            frm.gstrHINBANFrom = "A100" : frm.gstrHINBANTo = "B2"
            frm.sub集計処理()
            Assert.Equal("1,10,160", fncRows(frm.gudtOutTable_1, strCols))

            ' subPara_new clears the earlier filters: no group, no filter, one sum row over all
            frm.subPara_new()
            frm.gPara取得(53).blnGetFlag = True
            frm.sub集計処理()
            Assert.Equal("370", fncRows(frm.gudtOutTable_1, "URIALL_UKEI"))
            ' no row on the day: the sums are 0, not NULL
            frm.gPara取得(1).blnGetFlag = True
            frm.gPara基本(1).blnWhereFlag = True
            frm.gPara基本(1).lngFrom = 20250101 : frm.gPara基本(1).lngTo = 20250101
            frm.sub集計処理()
            Assert.Equal("0,0,0", fncRows(frm.gudtOutTable_1, "URIALL_UKEI", "SZAI_TA_UKEI", "SZAI_TA_DKEI"))
        End Using
    End Sub

#End Region

End Class
