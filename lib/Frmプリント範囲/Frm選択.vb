Imports Npgsql

''' <summary>
''' 選択リストの共通部。マスタのコードを読み込み、チェックされたものを選択とする。
''' 派生フォームが自分の配列(mudtXXX_SET)へ写す。
''' </summary>
Public Class Frm選択
    Inherits Form

    ''' <summary>
    ''' The query must return the code first and the name second, and must take the company as
    ''' parameter k.
    ''' </summary>
    Private mstrSQL As String
    ''' <summary>
    ''' mintCd and mstrNm are parallel and as long as the rows read. mblnSel is the confirmed
    ''' selection and stays separate from the list's checks until OK.
    ''' </summary>
    Protected mintCd() As Integer = {}
    Protected mblnSel() As Boolean = {}
    Private mstrNm() As String = {}
    Private mblnAll As Boolean              '初期状態 True:全選択 False:全解除
    ''' <summary>
    ''' CheckOnClick toggles an item with a single click.
    ''' </summary>
    Private WithEvents lst As New CheckedListBox With {.Location = New Point(8, 8), .Size = New Size(330, 380), .CheckOnClick = True}

    Protected Sub New(ByVal strTitle As String, ByVal strSQL As String)
        mstrSQL = strSQL
        Text = strTitle
        Font = New Font("IPAGothic", 9)
        ClientSize = New Size(346, 440)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        Controls.Add(lst)
        Dim strBtn() As String = {"全選択", "全解除", "OK", "キャンセル"}
        For intI As Integer = 0 To 3
            ' Tag 0-3 selects the action in subBtn_Click; OK is the Accept button and キャンセル is the
            ' Cancel button.
            Dim btn As New Button With {.Text = strBtn(intI), .Location = New Point(8 + intI * 84, 400), .Size = New Size(78, 30), .Tag = intI}
            AddHandler btn.Click, AddressOf subBtn_Click
            Controls.Add(btn)
            If intI = 2 Then AcceptButton = btn
            If intI = 3 Then CancelButton = btn
        Next
    End Sub

    ''' <summary>会社のマスタを読み込み、チェックを初期状態にする。</summary>
    Friend Sub subLoad(ByVal cnn As NpgsqlConnection, ByVal intKaisya As Integer, ByVal blnAll As Boolean)
        ' Rows are read in query order; a NULL name becomes an empty string.
        Dim lstCd As New List(Of Integer), lstNm As New List(Of String)
        Using cmd As New NpgsqlCommand(mstrSQL, cnn)
            cmd.Parameters.AddWithValue("k", intKaisya)
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                Do While rdr.Read()
                    lstCd.Add(Convert.ToInt32(rdr(0)))
                    lstNm.Add(If(rdr.IsDBNull(1), "", rdr.GetString(1)))
                Loop
            End Using
        End Using
        mintCd = lstCd.ToArray()
        mstrNm = lstNm.ToArray()
        mblnAll = blnAll
        ' Loading discards previous choices and starts from the initial state.
        subReset()
    End Sub

    ''' <summary>チェックを初期状態(全選択/全解除)に戻す。</summary>
    Friend Sub subReset()
        ' ReDim to Length - 1 gives an empty array when no rows were read.
        ReDim mblnSel(mintCd.Length - 1)
        For intI As Integer = 0 To mintCd.Length - 1
            mblnSel(intI) = mblnAll
        Next
        ' Pushes the reset state to the derived form's arrays.
        subSET()
    End Sub

    '派生フォームの配列へ写す
    Protected Overridable Sub subSET()
    End Sub

    '表示の度に、確定しているチェックで一覧を作る(Load は最初の表示だけ)
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        ' The list is rebuilt from mblnSel on each show, so clicks from a cancelled visit are
        ' dropped. For example, code 12 appears as "00012" followed by two spaces and the name.
        If Visible Then
            lst.Items.Clear()
            For intI As Integer = 0 To mintCd.Length - 1
                lst.Items.Add(Format(mintCd(intI), "00000") & "  " & mstrNm(intI), mblnSel(intI))
            Next
        End If
        MyBase.OnVisibleChanged(e)
    End Sub

    Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case CInt(CType(sender, Button).Tag)
            ' Buttons 0 and 1 change only the list's checks; nothing is confirmed until OK.
            Case 0, 1
                For intI As Integer = 0 To lst.Items.Count - 1
                    lst.SetItemChecked(intI, CInt(CType(sender, Button).Tag) = 0)
                Next
            Case 2
                ' List items are added in mintCd order in OnVisibleChanged, so index i maps to
                ' code i.
                For intI As Integer = 0 To mblnSel.Length - 1
                    mblnSel(intI) = lst.GetItemChecked(intI)
                Next
                subSET()
                ' Setting DialogResult closes the modal dialog.
                DialogResult = DialogResult.OK
            Case 3
                ' Cancel keeps the last confirmed selection.
                DialogResult = DialogResult.Cancel
        End Select
    End Sub

End Class

Public Structure TENPO_SET
    Dim intCd As Integer
    Dim blnTSEL As Boolean
End Structure

Public Structure BUMON_SET
    Dim intCd As Integer
    Dim blnBSEL As Boolean
End Structure

Public Structure SEL_SET
    Dim intCd As Integer
    Dim blnSEL As Boolean
End Structure

Public Class Frm店舗選択
    Inherits Frm選択
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET() As TENPO_SET = {}
    Public Sub New()
        MyBase.New("店舗選択", "SELECT cd, nm FROM tenpo WHERE kaisya = @k ORDER BY cd")
    End Sub
    Protected Overrides Sub subSET()
        ' The count is set before the array is rebuilt; ReDim with -1 leaves an empty array when
        ' there are no codes.
        mintTenpo_Max = mintCd.Length
        ReDim mudtTENPO_SET(mintTenpo_Max - 1)
        For intI As Integer = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(intI).intCd = mintCd(intI)
            mudtTENPO_SET(intI).blnTSEL = mblnSel(intI)
        Next
    End Sub
End Class

Public Class Frm部門選択
    Inherits Frm選択
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET() As BUMON_SET = {}
    Public Sub New()
        MyBase.New("部門選択", "SELECT cd, nm FROM bumon WHERE kaisya = @k ORDER BY cd")
    End Sub
    Protected Overrides Sub subSET()
        mintBumon_Max = mintCd.Length
        ReDim mudtBUMON_SET(mintBumon_Max - 1)
        For intI As Integer = 0 To mintBumon_Max - 1
            mudtBUMON_SET(intI).intCd = mintCd(intI)
            mudtBUMON_SET(intI).blnBSEL = mblnSel(intI)
        Next
    End Sub
End Class

''' <summary>仕入先・メーカー・季節の共通部(mudtSET を各名前で公開する)</summary>
Public Class Frm選択SEL
    Inherits Frm選択
    ''' <summary>
    ''' Shared by the three forms below, which expose it under their own property names.
    ''' </summary>
    Protected mudtSET() As SEL_SET = {}
    Protected Sub New(ByVal strTitle As String, ByVal strSQL As String)
        MyBase.New(strTitle, strSQL)
    End Sub
    Protected Overrides Sub subSET()
        ReDim mudtSET(mintCd.Length - 1)
        For intI As Integer = 0 To mintCd.Length - 1
            mudtSET(intI).intCd = mintCd(intI)
            mudtSET(intI).blnSEL = mblnSel(intI)
        Next
    End Sub
End Class

Public Class Frm仕入選択
    Inherits Frm選択SEL
    Public Sub New()
        MyBase.New("仕入先選択", "SELECT cd, nm FROM siire WHERE kaisya = @k ORDER BY cd")
    End Sub
    Public ReadOnly Property mintSiire_Max As Integer
        Get
            ' The count is the array length, so it stays in step with every subSET.
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtSiire_SET As SEL_SET()
        Get
            ' Returns the array itself; subSET replaces it with a new array on each reset or OK.
            Return mudtSET
        End Get
    End Property
End Class

Public Class Frmメーカー選択
    Inherits Frm選択SEL
    Public Sub New()
        MyBase.New("ブランド選択", "SELECT cd, nm FROM maker WHERE kaisya = @k ORDER BY cd")
    End Sub
    Public ReadOnly Property mintmaker_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtmaker_SET As SEL_SET()
        Get
            Return mudtSET
        End Get
    End Property
End Class

Public Class Frm季節選択
    Inherits Frm選択SEL
    Public Sub New()
        ' Season codes come from sname rows with main = 29, using sub as the code.
        MyBase.New("季節選択", "SELECT sub, nm FROM sname WHERE kaisya = @k AND main = 29 ORDER BY sub")
    End Sub
    Public ReadOnly Property mintKisetu_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtKISETU_SET As SEL_SET()
        Get
            Return mudtSET
        End Get
    End Property
End Class
