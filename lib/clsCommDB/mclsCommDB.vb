Imports Npgsql

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SK3004.Tests")>

''' <summary>共通DBモジュール: 接続・マスタオブジェクト・名称取得</summary>
Public Module mclsCommDB

#Region "共通オブジェクト"
    ''' <summary>
    ''' A separate object from gobjCommDB.mcnnMate. The name lookups below use gobjCommDB's
    ''' connection, not this one.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection            ' 開くまではClosed
    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTENPO
    Public gobjMaker As New clsMAKER
    Public gobjSystm As New clsSYSTM
    Public gobjSname As New clsSNAME
    ''' <summary>
    ''' Each clsMaster field starts out as Nothing, and the owner must assign it before any query
    ''' runs.
    ''' </summary>
    Public gobjDbnri As New clsMaster, gobjBunri As New clsMaster, gobjBumon As New clsMaster
    Public gobjTanto As New clsMaster, gobjSiire As New clsMaster, gobjSyohn As New clsMaster
    Public gobjKmf As New clsMaster, gobjClass As New clsMaster, gobjRegmf As New clsMaster
    Public gFrmMs_Get As New FrmMs_Get
#End Region

#Region "名称取得"
    ''' <summary>店舗名称 (未登録は "")</summary>
    Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
        ' @p0 is the company and @p1 the store code. fnc名称取得 binds them in that order.
        Return fnc名称取得("SELECT nm FROM tenpo WHERE kaisya = @p0 AND cd = @p1", intCd)
    End Function

    ''' <summary>ブランド(メーカー)名称 (未登録は "")</summary>
    Public Function gFncﾒｰｶｰ名称取得(ByVal intCd As Integer) As String
        Return fnc名称取得("SELECT nm FROM maker WHERE kaisya = @p0 AND cd = @p1", intCd)
    End Function

    Private Function fnc名称取得(ByVal strSQL As String, ByVal intCd As Integer) As String
        ' Val reads the leading number of the setting, e.g. "12" gives 12 and "" gives 0, so an
        ' empty setting queries company 0.
        Dim intKaisya As Integer = Val(gobjCommDB.Xml初期設定.Xml会社)
        Using cmd = fncCmd(gobjCommDB.mcnnMate, strSQL, intKaisya, intCd)
            ' ExecuteScalar returns Nothing when no row matches and DBNull when nm is NULL, and
            ' both give "". Using still disposes the command on the early Return.
            Dim obj As Object = cmd.ExecuteScalar()
            If obj Is Nothing OrElse IsDBNull(obj) Then Return ""
            Return CStr(obj)
        End Using
    End Function
#End Region

    ''' <summary>SQLコマンド作成 (値は @p0, @p1 ... のパラメータ)</summary>
    Friend Function fncCmd(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objValue() As Object) As NpgsqlCommand
        ' Values are bound as p0, p1, … in argument order, so the SQL must refer to them as @p0,
        ' @p1. AddWithValue infers each type from the .NET value. With no values, no parameters
        ' are added.
        Dim cmd As New NpgsqlCommand(strSQL, cnn)
        For i As Integer = 0 To objValue.Length - 1
            cmd.Parameters.AddWithValue("p" & i, objValue(i))
        Next
        Return cmd
    End Function

End Module

''' <summary>マスタ共通 (接続と共通DBオブジェクト)</summary>
Public Class clsMaster
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
End Class

''' <summary>店舗マスタ</summary>
Public Class clsTENPO
    Inherits clsMaster
    Public Structure udtTENPO
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mintGRUP As Integer     ' 事業部
        Public mstrNM As String
    End Structure
    ''' <summary>
    ''' Single-element array: callers put mintKAISYA and mintCD into element 0, and fnc店舗_get fills
    ''' the other fields of that same element.
    ''' </summary>
    Public mudtTENPO(0) As udtTENPO

    ''' <summary>mudtTENPO(0)の会社・店舗で読込み、見つかればTrue</summary>
    Public Function fnc店舗_get() As Boolean
        Using cmd = fncCmd(mcnnMate, "SELECT grup, nm FROM tenpo WHERE kaisya = @p0 AND cd = @p1", mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintCD)
            Using rdr = cmd.ExecuteReader()
                If Not rdr.Read() Then Return False
                ' GetInt32 throws on a NULL grup, while a NULL nm becomes "".
                mudtTENPO(0).mintGRUP = rdr.GetInt32(0)
                mudtTENPO(0).mstrNM = If(rdr.IsDBNull(1), "", rdr.GetString(1))
                Return True
            End Using
        End Using
    End Function
End Class

''' <summary>ブランド(メーカー)マスタ</summary>
Public Class clsMAKER
    Inherits clsMaster
    Public mintKaisya As Integer

    ''' <summary>
    ''' 店舗(A)×ブランド(B)の組合せ毎に、チェックされた集計種別のゼロ行をdtbへ追加する。
    ''' 個別店舗 (GRUP,店舗), 事業部計 (GRUP,99999), 店舗合計 (999,99999)。既存キーは追加しない。
    ''' </summary>
    Public Function FncMAKER_DT_Get_Print_Sub(ByVal dtb As DataTable, ByVal blnItemTenpo As Boolean, ByVal blnAllTenpo As Boolean,
                                              ByVal blnGrup As Boolean, ByVal strTenpoSQL As String, ByVal strMakerSQL As String) As Boolean
        ' Cross join of stores and brands for one company, both matched on @p0. strTenpoSQL and
        ' strMakerSQL are appended verbatim, so each must be empty or start with a connective such
        ' as AND and use aliases A and B.
        Dim strSQL As String = "SELECT A.grup, A.cd, B.cd, B.nm FROM tenpo A, maker B WHERE A.kaisya = @p0 AND B.kaisya = @p0 " &
                               strTenpoSQL & " " & strMakerSQL & " ORDER BY A.grup, A.cd, B.cd"
        Using cmd = fncCmd(mcnnMate, strSQL, mintKaisya)
            Using rdr = cmd.ExecuteReader()
                While rdr.Read()
                    Dim intGrup As Integer = rdr.GetInt32(0)
                    Dim strNm As String = If(rdr.IsDBNull(3), "", rdr.GetString(3))
                    ' Example: store 101 in GRUP 2 with brand 5 adds (2,101,5), (2,99999,5) and
                    ' (999,99999,5). Other stores in GRUP 2 hit the same total keys, which
                    ' subZeroRow then skips.
                    If blnItemTenpo Then subZeroRow(dtb, intGrup, rdr.GetInt32(1), rdr.GetInt32(2), strNm)
                    If blnGrup Then subZeroRow(dtb, intGrup, 99999, rdr.GetInt32(2), strNm)
                    If blnAllTenpo Then subZeroRow(dtb, 999, 99999, rdr.GetInt32(2), strNm)
                End While
            End Using
        End Using
        ' Always True, even when no row matched and dtb is unchanged. Query errors propagate.
        Return True
    End Function

    Private Sub subZeroRow(ByVal dtb As DataTable, ByVal intGrup As Integer, ByVal intTenpo As Integer, ByVal intMaker As Integer, ByVal strNm As String)
        ' Rows.Find requires dtb's primary key to be GRUP, TENPO, MAKER in that order. It throws
        ' when there is no primary key.
        If dtb.Rows.Find(New Object() {intGrup, intTenpo, intMaker}) IsNot Nothing Then Exit Sub
        Dim dr As DataRow = dtb.NewRow
        For Each col As DataColumn In dtb.Columns
            ' Every Decimal column starts at 0, so later additions never meet DBNull. Other
            ' columns stay DBNull except the four set below.
            If col.DataType Is GetType(Decimal) Then dr(col) = 0D   ' 金額項目
        Next
        dr("GRUP") = intGrup
        dr("TENPO") = intTenpo
        dr("MAKER") = intMaker
        dr("NAME") = strNm
        dtb.Rows.Add(dr)
    End Sub
End Class

''' <summary>システムマスタ (期首月・締日)</summary>
Public Class clsSYSTM
    Inherits clsMaster
    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer   ' 期首月
        Public mintSIME As Integer     ' 締日 (0,31=月末)
    End Structure
    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' Resets element 0 to defaults, including mintKAISYA = 0, so the company must be set again
        ' before fncシステム_get.
        ReDim mudtSYSTM(0)
    End Sub

    ''' <summary>mudtSYSTM(0)の会社で読込み、見つかればTrue</summary>
    Public Function fncシステム_get() As Boolean
        ' Only the first row returned for the company is read.
        Using cmd = fncCmd(mcnnMate, "SELECT hajime, sime FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA)
            Using rdr = cmd.ExecuteReader()
                If Not rdr.Read() Then Return False
                mudtSYSTM(0).mintHAJIME = rdr.GetInt32(0)
                mudtSYSTM(0).mintSIME = rdr.GetInt32(1)
                Return True
            End Using
        End Using
    End Function
End Class

''' <summary>名称マスタ</summary>
Public Class clsSNAME
    Inherits clsMaster
    Public mintKaisya As Integer

    ''' <summary>会社の名称 (MAIN, SUB, NM) をdtbへ読込む (列と主キーは呼出し側で作成済)</summary>
    Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
        Using cmd = fncCmd(mcnnMate, "SELECT main, sub, nm FROM sname WHERE kaisya = @p0 ORDER BY main, sub", mintKaisya)
            Using rdr = cmd.ExecuteReader()
                While rdr.Read()
                    ' Values must follow the column order MAIN, SUB, NM, with sub read as Int64.
                    ' With True, LoadDataRow updates a row whose key exists, otherwise adds one,
                    ' and accepts the changes.
                    dtb.LoadDataRow(New Object() {rdr.GetInt32(0), rdr.GetInt64(1), If(rdr.IsDBNull(2), "", rdr.GetString(2))}, True)
                End While
            End Using
        End Using
        ' Counts every row in dtb, so rows present before the call also make this True.
        Return dtb.Rows.Count > 0
    End Function
End Class

''' <summary>マスタ検索画面 (接続のみ)</summary>
Public Class FrmMs_Get
    Inherits Form
    Public mcnnMate As NpgsqlConnection
End Class
