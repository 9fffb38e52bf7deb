Imports Npgsql
Imports System.Linq

Public Module mFrm集計明細
    ' 集計明細フォーム（呼出し側が Nothing を代入できる）
    Public gFrm集計明細 As New Frm集計明細
End Module

''' <summary>
''' URTZM の集計フォーム。ShowDialog の度に gcnnMate で集計を1回行い、結果を gudtOutTable_1 に
''' 置いて隠れる（同じインスタンスを何度でも使える）。
''' </summary>
Public Class Frm集計明細
    Inherits Form

#Region "構造体"
    ''' <summary>
    ''' One per gPara基本 index; only indexes listed in mstrCol are read.
    ''' </summary>
    Public Structure udtPara基本
        Public intGroup As Integer          'グループ順（-1:グループ無し）
        Public blnWhereFlag As Boolean      '条件有り
        ''' <summary>
        ''' lngFrom and lngTo form an inclusive BETWEEN range when blnWhereFlag is set.
        ''' </summary>
        Public lngFrom As Long
        Public lngTo As Long
    End Structure
    Public Structure udtParaFlag
        Public blnGetFlag As Boolean
    End Structure
    Public Structure udtParaヒント
        Public strHinto As String
    End Structure
#End Region

#Region "パラメータ"
    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer

    ''' <summary>
    ''' Indexes run from 0 to 60; subPara_new resets all of them.
    ''' </summary>
    Public gPara基本(60) As udtPara基本
    Public gPara取得(60) As udtParaFlag
    Public gPara明細(60) As udtParaFlag
    Public gParaヒント(60) As udtParaヒント
    ''' <summary>
    ''' Used instead of lngFrom/lngTo for 品番 (index 26), because 品番 compares as text.
    ''' </summary>
    Public gstrHINBANFrom As String = ""
    Public gstrHINBANTo As String = ""

    '自由選択リスト
    Public mudtTENPO_SET() As Integer = {}
    Public mintTENPO_Free_MAX As Integer
    Public mblnTenpoFree As Boolean
    Public mudtBUMON_SET() As Integer = {}
    Public mintBUMON_Free_MAX As Integer
    Public mblnBumonFree As Boolean
    Public mudtSIIRE_SET() As Integer = {}
    Public mintSIIRE_Free_MAX As Integer
    Public mblnSiireFree As Boolean
    Public mudtMAKER_SET() As Integer = {}
    Public mintMAKER_Free_MAX As Integer
    Public mblnMakerFree As Boolean
    Public mudtKISETU_SET() As Integer = {}
    Public mintKISETU_Free_MAX As Integer
    Public mblnKisetuFree As Boolean

    '結果
    Public gudtOutTable_1 As New DataTable
#End Region

#Region "定義"
    ' gPara基本 の番号と URTZM の列
    Private Shared ReadOnly mstrCol As New Dictionary(Of Integer, String) From {
        {1, "hiduke"}, {3, "tenpo"}, {4, "dbnri"}, {5, "bunri"}, {6, "bumon"}, {7, "siire"},
        {8, "maker"}, {9, "class"}, {10, "syohn"}, {11, "tanto"}, {12, "tokui"}, {15, "juni"},
        {19, "itaku"}, {20, "regno"}, {26, "hinban"}, {27, "color"}, {28, "size"}, {29, "kisetu"}}
    ' gPara取得 の番号と 合計列名・元列
    Private Shared ReadOnly mstrSum(,) As String = {
        {"1", "SZAI_TA", "zai"}, {"17", "SIRALL", "sir"}, {"18", "IDO_I", "ido_i"},
        {"51", "IDO_O", "ido_o"}, {"53", "URIALL", "uri"}}
#End Region

    Public Sub New()
        Me.Text = "集計明細"
        Me.ClientSize = New Size(260, 60)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(New Label With {.Text = "集計中", .AutoSize = True, .Location = New Point(20, 20)})
        ' Parameters start at their defaults: no grouping, no conditions and no sums.
        subPara_new()
    End Sub

    ''' <summary>全パラメータの初期化</summary>
    Public Sub subPara_new()
        Dim intI As Integer
        For intI = 0 To 60
            gPara基本(intI).intGroup = -1
            gPara基本(intI).blnWhereFlag = False
            gPara基本(intI).lngFrom = 0
            gPara基本(intI).lngTo = 0
            gPara取得(intI).blnGetFlag = False
            gPara明細(intI).blnGetFlag = False
            gParaヒント(intI).strHinto = ""
        Next
        gstrHINBANFrom = ""
        gstrHINBANTo = ""
        mudtTENPO_SET = {} : mintTENPO_Free_MAX = 0 : mblnTenpoFree = False
        mudtBUMON_SET = {} : mintBUMON_Free_MAX = 0 : mblnBumonFree = False
        mudtSIIRE_SET = {} : mintSIIRE_Free_MAX = 0 : mblnSiireFree = False
        mudtMAKER_SET = {} : mintMAKER_Free_MAX = 0 : mblnMakerFree = False
        mudtKISETU_SET = {} : mintKISETU_Free_MAX = 0 : mblnKisetuFree = False
    End Sub

    ''' <summary>
    ''' 集計を1回行い、結果を gudtOutTable_1 に置いて戻る。集計中はこのフォームを表示しておく。
    ''' （表示イベントから集計して閉じる形は、Mono のウィンドウマネージャの下では ShowDialog と
    ''' 1対1に追従しないため、呼出しの中で集計する）
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        Try
            '最小化の指定ならウィンドウは出さない（Mono は最小化したウィンドウを隠せず、アイコンが残る）
            If Me.WindowState <> FormWindowState.Minimized Then
                Me.Show()
                ' Paints the label before the query blocks the UI thread.
                Me.Refresh()
            End If
            sub集計処理()
        Catch ex As Exception
            gudtOutTable_1 = New DataTable
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
        Finally
            ' Hiding in Finally removes the window whether or not the query succeeded.
            Me.Hide()
        End Try
        Return DialogResult.OK
    End Function

    ''' <summary>パラメータから SQL を組み、gcnnMate で実行して gudtOutTable_1 に置く</summary>
    Public Sub sub集計処理()
        Dim cmd As New NpgsqlCommand With {.Connection = gcnnMate}
        Dim strSel As New List(Of String)
        Dim strWhere As New List(Of String)
        Dim lstGrp As New List(Of KeyValuePair(Of Integer, String))
        Dim strHint As String = ""
        Dim strGrp As String
        Dim intI As Integer

        ' Cleared first so that a failed query leaves no old rows.
        gudtOutTable_1 = New DataTable
        For intI = 0 To 60
            ' All 61 hint texts are joined and placed verbatim just after SELECT.
            strHint &= gParaヒント(intI).strHinto
        Next

        For Each kv In mstrCol
            With gPara基本(kv.Key)
                ' For example, tenpo with intGroup 0 and bumon with intGroup 1 give GROUP BY tenpo
                ' , bumon, in that order.
                If .intGroup >= 0 Then lstGrp.Add(New KeyValuePair(Of Integer, String)(.intGroup, kv.Value))
                If .blnWhereFlag Then strWhere.Add(fncWhere(cmd, kv.Key, kv.Value))
            End With
        Next
        ' Sorting by intGroup means that number, not the dictionary order, decides the grouping
        ' order.
        lstGrp.Sort(Function(a, b) a.Key.CompareTo(b.Key))
        strGrp = String.Join(" , ", lstGrp.Select(Function(g) g.Value))

        For Each g In lstGrp
            ' Each group column is selected under a quoted upper-case alias; for example, tenpo AS
            ' "GTENPO".
            strSel.Add(g.Value & " AS ""G" & UCase(g.Value) & """")
        Next
        For intI = 0 To mstrSum.GetUpperBound(0)
            If gPara取得(CInt(mstrSum(intI, 0))).blnGetFlag Then
                For Each strK In {"UKEI", "DKEI"}
                    strSel.Add("COALESCE(SUM(" & mstrSum(intI, 2) & "_" & LCase(strK) & "),0) AS """ & mstrSum(intI, 1) & "_" & strK & """")
                Next
            End If
        Next

        ' Without grouping, the query returns one row of totals over the filtered rows; GROUP BY
        ' and ORDER BY use the same column list.
        cmd.CommandText = "SELECT " & strHint & " " & String.Join(" , ", strSel) & " FROM urtzm" &
            If(strWhere.Count > 0, " WHERE " & String.Join(" AND ", strWhere), "") &
            If(strGrp <> "", " GROUP BY " & strGrp & " ORDER BY " & strGrp, "")
        Using da As New NpgsqlDataAdapter(cmd)
            da.Fill(gudtOutTable_1)
        End Using
    End Sub

    ''' <summary>1項目の条件：自由選択リスト、品番（文字）、または From-To</summary>
    Private Function fncWhere(ByVal cmd As NpgsqlCommand, ByVal intNo As Integer, ByVal strCol As String) As String
        Dim intList() As Integer = Nothing
        Dim intMax As Integer
        Select Case intNo
            ' Only these five items can match a free list, and only while their flag is set; the
            ' others fall through to a range.
            Case 3 : If mblnTenpoFree Then intList = mudtTENPO_SET : intMax = mintTENPO_Free_MAX
            Case 6 : If mblnBumonFree Then intList = mudtBUMON_SET : intMax = mintBUMON_Free_MAX
            Case 7 : If mblnSiireFree Then intList = mudtSIIRE_SET : intMax = mintSIIRE_Free_MAX
            Case 8 : If mblnMakerFree Then intList = mudtMAKER_SET : intMax = mintMAKER_Free_MAX
            Case 29 : If mblnKisetuFree Then intList = mudtKISETU_SET : intMax = mintKISETU_Free_MAX
        End Select
        If intList IsNot Nothing Then
            '選択されたコードのみ（空なら該当無し）
            cmd.Parameters.AddWithValue("l" & intNo, intList.Take(Math.Max(intMax, 0)).ToArray())
            Return strCol & " = ANY(@l" & intNo & ")"
        End If
        ' Parameter names carry the item number so that several conditions in one command do not
        ' collide.
        If intNo = 26 Then
            cmd.Parameters.AddWithValue("f26", gstrHINBANFrom)
            cmd.Parameters.AddWithValue("t26", gstrHINBANTo)
        Else
            cmd.Parameters.AddWithValue("f" & intNo, gPara基本(intNo).lngFrom)
            cmd.Parameters.AddWithValue("t" & intNo, gPara基本(intNo).lngTo)
        End If
        Return strCol & " BETWEEN @f" & intNo & " AND @t" & intNo
    End Function

End Class

''' <summary>日付管理：締日から月の期間を求める</summary>
Public Class cls日付管理
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mintStartDate As Integer         'yyyyMMdd
    Public mintEndDate As Integer           'yyyyMMdd
    Public mintStart月日付 As Integer        'mintStartDate の月の締め期間の初日
    Public mintEnd月日付 As Integer          'mintEndDate の月の締め期間の末日

    ''' <summary>開始・終了が実在日付で 開始 &lt;= 終了 なら True</summary>
    Public Function Fnc日付範囲取得() As Boolean
        Dim dteS, dteE As Date
        Return fnc日付(mintStartDate, dteS) AndAlso fnc日付(mintEndDate, dteE) AndAlso dteS <= dteE
    End Function

    ''' <summary>mintStart月日付 / mintEnd月日付 を締日から求める（日付が不正なら False）</summary>
    Public Function Fnc年月範囲取得() As Boolean
        Dim dteS, dteE As Date
        If Not (fnc日付(mintStartDate, dteS) AndAlso fnc日付(mintEndDate, dteE)) Then Return False
        mintStart月日付 = CInt(Format(fnc締め日(dteS.AddMonths(-1)).AddDays(1), "yyyyMMdd"))
        mintEnd月日付 = CInt(Format(fnc締め日(dteE), "yyyyMMdd"))
        Return True
    End Function

    ' その月の締め日（締日 0・31以上・月末超えは月末）
    Private Function fnc締め日(ByVal dte As Date) As Date
        Dim intLast As Integer = Date.DaysInMonth(dte.Year, dte.Month)
        ' A 締日 of 0, a negative value, or a value at least the month's length means month end; for
        ' example, 30 in a 28-day month gives 28.
        Dim intD As Integer = If(mint締日 >= 1 AndAlso mint締日 < intLast, mint締日, intLast)
        Return New Date(dte.Year, dte.Month, intD)
    End Function

    Private Function fnc日付(ByVal intYmd As Integer, ByRef dte As Date) As Boolean
        ' The value is padded to eight digits and must be a real calendar day, so month 13 or day
        ' 32 fails.
        Return Date.TryParseExact(intYmd.ToString("00000000"), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture,
                                  Globalization.DateTimeStyles.None, dte)
    End Function
End Class
