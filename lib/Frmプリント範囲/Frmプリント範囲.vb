Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>
''' プリント範囲画面。呼出し側が表示前に渡す項目データから、表示時に自分を組み立てる。
''' 項目番号 1-20 は 店舗,年月,日付,大分類,分類,部門,仕入先,メーカー,商品,得意先,担当者,クラス,
''' 委託,レポート,レジ,品番,カラー,サイズ,季節,年月日。
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

#Region "イベント"
    ''' <summary>
    ''' Raised after the base Shown handling, once the form is on screen.
    ''' </summary>
    Public Event Frmプリント範囲_ShownGo()
    ''' <summary>
    ''' Carries the key number 1-24 for every enabled key except 3 and 13.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal intKey As Integer)
    ''' <summary>
    ''' These three carry the item number 1-20 taken from the text box Tag, for both the From and
    ''' the To box.
    ''' </summary>
    Public Event Frmプリント範囲_TxtIn(ByVal intItem As Integer)
    Public Event Frmプリント範囲_Lost(ByVal intItem As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal intItem As Integer)
    ''' <summary>
    ''' Radio events carry the button number 1-6 and fire only for the button that becomes checked;
    ''' check events fire both when a box is checked and when it is cleared.
    ''' </summary>
    Public Event Frmプリント範囲_Rbn1Chg(ByVal intNo As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal intNo As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal intNo As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal intNo As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal intNo As Integer)
    ''' <summary>
    ''' Raised at the end of sub中止, after all values are back at their initial state.
    ''' </summary>
    Public Event Frmプリント範囲_Disp_New_Go()
#End Region

#Region "公開変数"
    ''' <summary>
    ''' The form reads these fields, not the module arrays of the same names. Index 0 of gudt項目Data
    ''' holds the title and guide; check groups use indexes 1-2 and radio groups use 1-3.
    ''' </summary>
    Public gudtCommandData(20) As CommandData
    Public gudt項目Data(20) As 項目Data
    Public gudtチェックボックス項目Data(2) As ボックス項目Data
    Public gudtラジオボックス項目Data(3) As ボックス項目Data
    Public mstr画面定義_File As String
    ''' <summary>
    ''' Used by the selection lists in OnLoad and by the 担当者 lookup, so it must be set and open
    ''' before the form loads.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    ''' <summary>
    ''' OnLoad reads the company and 担当者 settings and the system date from it, and error texts come
    ''' from FncGET_MSG, so it must also be set before loading.
    ''' </summary>
    Public gobjCommDB As clsCommDB.clsCommDB
    Public glngIni担当者 As Long
    ''' <summary>
    ''' subTxt_Leave clears this after every Leave, so one assignment skips exactly one check.
    ''' </summary>
    Public mblnChk_Cancel As Boolean        'True:次のLostFocusのチェックを1回しない
    Public mblnERR_On As Boolean            'True:入力エラー中
    ''' <summary>
    ''' subFkey_Click ignores a key whose entry is False; after changing entries, call
    ''' subFkey_Function to redraw the buttons.
    ''' </summary>
    Public Fkey(24) As Boolean              'キー1-24の使用可否

    Public CntHP As New CntHP
    Public CntFP As New CntFP
    ''' <summary>
    ''' Aliases for the first three boxes of check group 1.
    ''' </summary>
    Public chk1_1, chk1_2, chk1_3 As CheckBox

    ''' <summary>
    ''' Select-list forms for items 1, 6, 7, 8 and 19; New wires them into mfrm選択 by item number.
    ''' </summary>
    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm季節選択 As New Frm季節選択

    Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To,
        txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
        txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
        txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番To,
        txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To As New NnsTextBox.NnsTextBox
#End Region

#Region "内部変数"
    Private Const C_年月 As Integer = 2
    Private Const C_品番 As Integer = 16
    ''' <summary>
    ''' Slot 0 is Nothing so that the item number indexes both arrays directly.
    ''' </summary>
    Private mtxtFrom(), mtxtTo() As NnsTextBox.NnsTextBox
    Private mlbl(20), mlblKara(20) As Label
    Private mbtn選択(20) As Button
    ''' <summary>
    ''' Only the five items that have a list form get a select button.
    ''' </summary>
    Private mfrm選択(20) As Frm選択
    'グループ 1,2:チェック1,2  3-5:ラジオ1-3  ボックス 1-6
    Private mgbx(5) As GroupBox
    ''' <summary>
    ''' Groups 1-2 hold CheckBoxes and groups 3-5 hold RadioButtons, six each at indexes 1-6.
    ''' </summary>
    Private mctl(5)() As ButtonBase
    ''' <summary>
    ''' The box whose check failed; while it is set, Leave checks on other boxes are skipped so
    ''' focus can return to it.
    ''' </summary>
    Private mtxtErr As NnsTextBox.NnsTextBox    'エラー中の入力欄
#End Region

#Region "初期化"
    ''' <summary>
    ''' Builds every control hidden and disabled; OnLoad later places and shows them from the item
    ''' data. KeyPreview lets OnKeyDown see function keys before the focused box does.
    ''' </summary>
    Public Sub New()
        Font = New Font("IPAGothic", 9)
        Size = New Size(1024, 768)
        FormBorderStyle = FormBorderStyle.FixedSingle
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True

        mtxtFrom = {Nothing, txt店舗From, txt年月From, txt日付From, txt大分類From, txt分類From, txt部門From, txt仕入先From,
            txtメーカーFrom, txt商品From, txt得意先From, txt担当者From, txtクラスFrom, txt委託From, txtレポートFrom, txtレジFrom,
            txt品番From, txtカラーFrom, txtサイズFrom, txt季節From, txt年月日From}
        mtxtTo = {Nothing, txt店舗To, txt年月To, txt日付To, txt大分類To, txt分類To, txt部門To, txt仕入先To,
            txtメーカーTo, txt商品To, txt得意先To, txt担当者To, txtクラスTo, txt委託To, txtレポートTo, txtレジTo,
            txt品番To, txtカラーTo, txtサイズTo, txt季節To, txt年月日To}
        mfrm選択(1) = gFrm店舗選択
        mfrm選択(6) = gFrm部門選択
        mfrm選択(7) = gFrm仕入選択
        mfrm選択(8) = gFrmメーカー選択
        mfrm選択(19) = gFrm季節選択

        For intI As Integer = 1 To 20
            mlbl(intI) = New Label With {.TextAlign = ContentAlignment.MiddleRight, .Visible = False}
            mlblKara(intI) = New Label With {.Text = "～", .TextAlign = ContentAlignment.MiddleCenter, .Visible = False}
            Controls.AddRange({mlbl(intI), mlblKara(intI)})
            For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intI), mtxtTo(intI)}
                ' The item number in Tag lets the shared handlers find the item's data and its
                ' From/To pair.
                txt.Tag = intI
                txt.Visible = False
                txt.Enabled = False
                AddHandler txt.Enter, AddressOf subTxt_Enter
                AddHandler txt.Leave, AddressOf subTxt_Leave
                AddHandler txt.TextChanged, AddressOf subTxt_Changed
                Controls.Add(txt)
            Next
            If mfrm選択(intI) IsNot Nothing Then
                mbtn選択(intI) = New Button With {.Tag = intI, .Visible = False}
                ' The button's Tag selects the list form, which is shown modally over this form.
                AddHandler mbtn選択(intI).Click, Sub(s As Object, e As EventArgs) mfrm選択(CInt(CType(s, Button).Tag)).ShowDialog(Me)
                Controls.Add(mbtn選択(intI))
            End If
        Next

        For intG As Integer = 1 To 5
            mgbx(intG) = New GroupBox With {.Visible = False}
            ReDim mctl(intG)(6)
            For intN As Integer = 1 To 6
                ' Each group box is its own container, so radio buttons in different groups do not
                ' clear one another.
                If intG <= 2 Then mctl(intG)(intN) = New CheckBox Else mctl(intG)(intN) = New RadioButton
                ' Tag packs the group and box numbers; for example, group 4 box 3 gives 43, which
                ' subBox_Changed splits with \ 10 and Mod 10.
                mctl(intG)(intN).Tag = intG * 10 + intN
                mctl(intG)(intN).AutoSize = True
                If intG <= 2 Then AddHandler CType(mctl(intG)(intN), CheckBox).CheckedChanged, AddressOf subBox_Changed
                If intG > 2 Then AddHandler CType(mctl(intG)(intN), RadioButton).CheckedChanged, AddressOf subBox_Changed
                mgbx(intG).Controls.Add(mctl(intG)(intN))
            Next
            Controls.Add(mgbx(intG))
        Next
        chk1_1 = mctl(1)(1)
        chk1_2 = mctl(1)(2)
        chk1_3 = mctl(1)(3)

        Controls.Add(CntHP)
        Controls.Add(CntFP)
        AddHandler CntFP.cntFP_Click, AddressOf subFkey_Click
    End Sub

    ''' <summary>項目データから画面を組み立て、選択リストを読み込む。</summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        glngIni担当者 = Val(gobjCommDB.Xml初期設定.Xml担当者)
        ' A caption set by the caller before loading takes priority over the title in item 0.
        If Text = "" Then Text = fncTrim(gudt項目Data(0).mstrMemo1)

        For intI As Integer = 1 To 20
            With gudt項目Data(intI)
                ' Box width allows 8 px per byte with a minimum of 4 bytes, plus 10; for example,
                ' 6 bytes gives 58 px and 2 bytes gives 42 px.
                Dim intW As Integer = Math.Max(.mintNnsMaxByte, 4) * 8 + 10
                Dim blnTxt As Boolean = (.mintFlag = 1)
                ' The To box appears only for range items (flag 1) whose To flag is also 1.
                Dim blnTo As Boolean = blnTxt And .mintToTxtFlag = 1
                mlbl(intI).Text = fncTrim(.mstrName)
                ' The label sits left of the input, at PosX - 165, and is 160 wide.
                mlbl(intI).SetBounds(.mintPosX - 165, .mintPosY, 160, 22)
                mlbl(intI).Visible = blnTxt
                mtxtFrom(intI).SetBounds(.mintPosX, .mintPosY, intW, 22)
                ' From, "～" and To run left to right. With PosX 200 and width 58, From covers
                ' 200-258, the tilde 258-282 and To 282-340.
                mlblKara(intI).SetBounds(.mintPosX + intW, .mintPosY, 24, 22)
                mtxtTo(intI).SetBounds(.mintPosX + intW + 24, .mintPosY, intW, 22)
                ' Tab order follows Y, then X. Y*4096 + X*2 keeps rows apart while X stays under
                ' 2048, and To takes the next number so it follows its From; for example, (200,
                ' 100) gives 410000 and 410001.
                mtxtFrom(intI).TabIndex = .mintPosY * 4096 + .mintPosX * 2
                mtxtTo(intI).TabIndex = mtxtFrom(intI).TabIndex + 1
                mtxtFrom(intI).Visible = blnTxt
                mtxtFrom(intI).Enabled = blnTxt
                mtxtTo(intI).Visible = blnTo
                mtxtTo(intI).Enabled = blnTo
                mlblKara(intI).Visible = blnTo
                mtxtFrom(intI).mintMaxByte = .mintNnsMaxByte
                mtxtTo(intI).mintMaxByte = .mintNnsMaxByte
                subInit値(intI)

                If mfrm選択(intI) IsNot Nothing Then
                    ' Flags 10 and 11 show the select button in place of the text boxes, which
                    ' stay hidden because the flag is not 1. Flag 10 loads the list with
                    ' everything selected; flag 11 loads it with everything cleared.
                    mbtn選択(intI).Visible = (.mintFlag = 10 Or .mintFlag = 11)
                    If mbtn選択(intI).Visible Then
                        mbtn選択(intI).Text = fncTrim(.mstrName)
                        mbtn選択(intI).SetBounds(.mintPosX, .mintPosY - 2, 160, 28)
                        mbtn選択(intI).TabIndex = mtxtFrom(intI).TabIndex
                        ' Reads the master for the configured company on each load, which replaces
                        ' the list's codes and resets its selection.
                        mfrm選択(intI).subLoad(mcnnMate, CInt(gobjCommDB.Xml初期設定.Xml会社), .mintFlag = 10)
                    End If
                End If
            End With
        Next

        For intG As Integer = 1 To 5
            ' Group settings map through fncGroup. Each box's text, position within the group and
            ' visibility are read by field name through fncBox.
            Dim udt As ボックス項目Data = fncGroup(intG)
            mgbx(intG).Visible = (udt.mintFlag = 1)
            mgbx(intG).Text = fncTrim(udt.mstrGbxNm)
            mgbx(intG).SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
            mgbx(intG).TabIndex = udt.mintLocationY * 4096 + udt.mintLocationX * 2
            For intN As Integer = 1 To 6
                mctl(intG)(intN).Text = fncTrim(udt.fncBox("mstr", intN, ""))
                mctl(intG)(intN).Location = New Point(udt.fncBox("mint", intN, "_X"), udt.fncBox("mint", intN, "_Y"))
                mctl(intG)(intN).Visible = udt.fncBox("mbln", intN, "Flag")
            Next
        Next
        ' Setting Checked raises subBox_Changed, so the check and radio events are raised during
        ' load for each box whose state changes.
        subBox_Init()
        ' Base OnLoad is called last, so Load handlers see the finished layout.
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        RaiseEvent Frmプリント範囲_ShownGo()
    End Sub

    '項目の初期値(基準年月は当月)
    Private Sub subInit値(ByVal intI As Integer)
        With gudt項目Data(intI)
            Select Case intI
                Case C_年月
                    ' The yyyyMMdd digits become yyyy/MM, which is used for both ends.
                    Dim str As String = CStr(gobjCommDB.mintSYSDATE)
                    mtxtFrom(intI).Text = str.Substring(0, 4) & "/" & str.Substring(4, 2)
                    mtxtTo(intI).Text = mtxtFrom(intI).Text
                Case C_品番
                    mtxtFrom(intI).Text = .mstrInitFrom
                    mtxtTo(intI).Text = .mstrInitTo
                Case Else
                    ' Numeric initial values are converted to text; the same values later bound
                    ' what fnc入力チェック accepts.
                    mtxtFrom(intI).Text = .mlngInitFrom
                    mtxtTo(intI).Text = .mlngInitTo
            End Select
        End With
    End Sub

    'チェック・ラジオを定義のチェック状態にする
    Private Sub subBox_Init()
        For intG As Integer = 1 To 5
            Dim udt As ボックス項目Data = fncGroup(intG)
            Dim intSel As Integer = 0
            For intN As Integer = 1 To 6
                ' Checked is set late bound because the group holds either CheckBoxes or
                ' RadioButtons.
                CType(mctl(intG)(intN), Object).Checked = udt.fncBox("mbln", intN, "_Chk")
                If CType(mctl(intG)(intN), Object).Checked AndAlso intSel = 0 Then intSel = intN
            Next
            ' The steps below apply only to radio groups 3-5.
            If intG >= 3 Then
                'チェックなしのラジオグループは最初の表示ボタンを選ぶ
                If intSel = 0 AndAlso udt.mintFlag = 1 Then
                    ' Counting down leaves intSel at the lowest-numbered visible button.
                    For intN As Integer = 6 To 1 Step -1
                        If udt.fncBox("mbln", intN, "Flag") Then intSel = intN
                    Next
                    If intSel > 0 Then CType(mctl(intG)(intSel), RadioButton).Checked = True
                End If
                ' Re-reads which radio ended up checked, because checking a later button in the
                ' same group box clears the earlier ones.
                For intN As Integer = 1 To 6
                    If CType(mctl(intG)(intN), RadioButton).Checked Then intSel = intN
                Next
                ' Groups 3 and 4 publish their choice to gintRbnFlag1 and gintRbnFlag2; group 5 is
                ' reported only through events.
                If intG = 3 Then gintRbnFlag1 = intSel
                If intG = 4 Then gintRbnFlag2 = intSel
            End If
        Next
    End Sub

    Private Function fncGroup(ByVal intG As Integer) As ボックス項目Data
        ' Groups 1-2 map to the check data, and groups 3-5 map to radio data 1-3.
        If intG <= 2 Then Return gudtチェックボックス項目Data(intG)
        Return gudtラジオボックス項目Data(intG - 2)
    End Function

    Private Function fncTrim(ByVal str As String) As String
        ' Nothing becomes an empty string, so callers can trim any field.
        Return If(str, "").Trim()
    End Function
#End Region

#Region "入力欄"
    Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        'エラー中はエラーメッセージを残す
        If Not mblnERR_On Then
            ' The guide text comes from the item's mstrMemo1.
            CntFP.mcntFPstrMsg = fncTrim(gudt項目Data(CInt(sender.Tag)).mstrMemo1)
            CntFP.cntsubFP_Disp(5)
        End If
        RaiseEvent Frmプリント範囲_TxtIn(CInt(sender.Tag))
    End Sub

    Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' The check is skipped once when mblnChk_Cancel is set. Lost is still raised, and the flag
        ' is cleared either way.
        If Not mblnChk_Cancel Then subTxt_Check(sender)
        RaiseEvent Frmプリント範囲_Lost(CInt(sender.Tag))
        mblnChk_Cancel = False
    End Sub

    Private Sub subTxt_Changed(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CInt(sender.Tag))
    End Sub

    ''' <summary>
    ''' 入力欄をチェックし、誤りならメッセージを出してその欄へフォーカスを戻す。
    ''' 他の欄がエラー中のときは、その欄へ戻る途中なのでチェックしない。
    ''' </summary>
    Private Sub subTxt_Check(ByVal txt As NnsTextBox.NnsTextBox)
        ' Another box holds the error, so this Leave is happening on the way back to it and must
        ' not replace the error.
        If mtxtErr IsNot Nothing AndAlso mtxtErr IsNot txt Then Exit Sub
        Dim intI As Integer = CInt(txt.Tag)
        ' Whether the From or the To box is being checked decides which text is validated.
        Dim intMsg As Integer = fnc入力チェック(intI, txt Is mtxtTo(intI))
        mblnERR_On = (intMsg <> 0)
        mtxtErr = If(mblnERR_On, txt, Nothing)
        If Not mblnERR_On Then Exit Sub
        ' If the message lookup fails, the message line keeps its previous text, which is still
        ' redisplayed.
        If gobjCommDB.FncGET_MSG(intMsg, intMsg) Then CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        CntFP.cntsubFP_Disp(5)
        ' Focus is restored later through the message queue, so the current focus change finishes
        ' first.
        BeginInvoke(New MethodInvoker(
            Sub()
                ' Does nothing if 中止 or a later check has cleared the error, or if the box can no
                ' longer take focus.
                If mtxtErr Is txt AndAlso txt.CanFocus Then
                    txt.Focus()
                    txt.SelectAll()
                End If
            End Sub))
    End Sub

    ''' <summary>0:正常 1:数字でない 2:範囲外 3:年月誤り 4:From&gt;To</summary>
    Private Function fnc入力チェック(ByVal intI As Integer, ByVal blnTo As Boolean) As Integer
        ' Both texts are read because the From > To test needs them, whichever box is being left.
        Dim strF As String = mtxtFrom(intI).Text
        Dim strT As String = mtxtTo(intI).Text
        Dim str As String = If(blnTo, strT, strF)
        With gudt項目Data(intI)
            Select Case intI
                Case C_年月
                    ' 年月 must be yyyy/MM with a month from 01 to 12.
                    If Not fnc年月(str) Then Return 3
                ' 品番 is free text, with no format or range check.
                Case C_品番
                Case Else
                    ' Empty or non-digit text gives 1; the 18-digit limit means CLng cannot
                    ' overflow.
                    If Not fnc数字(str) Then Return 1
                    ' The item's initial values also serve as the allowed range; for example,
                    ' initial values 0-999 reject 1000 with 2.
                    If CLng(str) < .mlngInitFrom OrElse CLng(str) > .mlngInitTo Then Return 2
            End Select
            ' The order test runs only when the item has a To box.
            If .mintToTxtFlag = 1 Then
                Select Case intI
                    Case C_年月, C_品番
                        ' 年月 and 品番 compare as text ordinally, and 年月 only when both halves are
                        ' valid. For example, 品番 From "B100" with To "A999" gives 4.
                        If String.CompareOrdinal(strF, strT) > 0 AndAlso (intI = C_品番 OrElse fnc年月(strF) And fnc年月(strT)) Then Return 4
                    Case Else
                        ' Other items compare as numbers, so From 50 with To 7 gives 4, even
                        ' though "50" sorts before "7" as text.
                        If fnc数字(strF) AndAlso fnc数字(strT) AndAlso CLng(strF) > CLng(strT) Then Return 4
                End Select
            End If
        End With
        Return 0
    End Function

    Private Function fnc数字(ByVal str As String) As Boolean
        Return Regex.IsMatch(str, "^[0-9]{1,18}$")
    End Function

    Private Function fnc年月(ByVal str As String) As Boolean
        Return Regex.IsMatch(str, "^[0-9]{4}/(0[1-9]|1[0-2])$")
    End Function
#End Region

#Region "チェック・ラジオ"
    Private Sub subBox_Changed(ByVal sender As Object, ByVal e As EventArgs)
        ' For example, Tag 43 gives group 4 and box 3.
        Dim intG As Integer = CInt(sender.Tag) \ 10
        Dim intN As Integer = CInt(sender.Tag) Mod 10
        Select Case intG
            Case 1 : RaiseEvent Frmプリント範囲_Chk1Chg(intN)
            Case 2 : RaiseEvent Frmプリント範囲_Chk2chg(intN)
        End Select
        ' A radio change also raises this handler for the button being cleared; only the button
        ' becoming checked is reported.
        If intG < 3 OrElse Not sender.Checked Then Exit Sub
        Select Case intG
            Case 3
                gintRbnFlag1 = intN
                RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
            Case 4
                gintRbnFlag2 = intN
                RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
            Case 5
                RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
        End Select
    End Sub
#End Region

#Region "ファンクションキー"
    ''' <summary>Fkey をキーボタンに反映する。</summary>
    Public Sub subFkey_Function()
        ' Copies Fkey into the key bar and redraws all buttons; call this after changing Fkey.
        For intI As Integer = 1 To 24
            CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
        Next
        CntFP.cntsubFP_Disp(1)
    End Sub

    'F1-F12:キー1-12  Shift+F1-F12:キー13-24
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' F1-F12 are consecutive Keys values, so Shift+F3 gives 2 + 1 + 12 = 15.
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            e.Handled = True
            subFkey_Click(CInt(e.KeyCode - Keys.F1) + 1 + If(e.Shift, 12, 0))
        End If
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' キーの処理(ボタン・キーボード共通)。3:中止 と 13:担当者 はこの画面で処理し、
    ''' 他は入力中の欄をチェックしてから Frmプリント範囲_Out を発生させる。
    ''' </summary>
    Public Sub subFkey_Click(ByVal intKey As Integer)
        ' Out-of-range keys and keys disabled in Fkey do nothing, so keyboard input obeys the same
        ' gate as the disabled buttons.
        If intKey < 1 OrElse intKey > 24 OrElse Not Fkey(intKey) Then Exit Sub
        Select Case intKey
            Case 3
                sub中止()
            Case 13
                sub担当者変更()
            Case Else
                ' Key 1 skips the check. For the other keys, Out is raised even when the check
                ' finds an error, so handlers can test mblnERR_On.
                If intKey <> 1 AndAlso TypeOf ActiveControl Is NnsTextBox.NnsTextBox Then subTxt_Check(ActiveControl)
                RaiseEvent Frmプリント範囲_Out(intKey)
        End Select
    End Sub

    '中止:入力・チェック・選択リストを初期値に戻す
    Private Sub sub中止()
        ' Resetting the texts raises TextChanged, so Txtchg fires for each box whose text changes.
        For intI As Integer = 1 To 20
            subInit値(intI)
            If mfrm選択(intI) IsNot Nothing Then mfrm選択(intI).subReset()
        Next
        subBox_Init()
        ' Clearing mtxtErr also cancels any refocus queued by subTxt_Check.
        mtxtErr = Nothing
        mblnERR_On = False
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        RaiseEvent Frmプリント範囲_Disp_New_Go()
    End Sub

    '担当者変更:コードを入力させて担当者マスタで確認する
    Private Sub sub担当者変更()
        ' Using disposes both the dialog and the code box.
        Using frm As New Form With {.Text = "担当者変更", .Font = Font, .ClientSize = New Size(270, 90),
                .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent,
                .MinimizeBox = False, .MaximizeBox = False},
              txt As New NnsTextBox.NnsTextBox With {.mintMaxByte = 5, .Location = New Point(120, 14), .Width = 70}
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(60, 50)}
            Dim btnCan As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Location = New Point(150, 50), .Width = 90}
            frm.Controls.AddRange({New Label With {.Text = "担当者コード", .Location = New Point(16, 18), .AutoSize = True}, txt, btnOK, btnCan})
            ' Enter confirms and Esc cancels; only OK runs the lookup.
            frm.AcceptButton = btnOK
            frm.CancelButton = btnCan
            If frm.ShowDialog(Me) = DialogResult.OK Then fnc担当者変更(txt.Text)
        End Using
    End Sub

    ''' <summary>
    ''' 担当者マスタにあれば担当者を変更してヘッダーに出す。なければメッセージ(数字でない:1 未登録:5)。
    ''' </summary>
    Public Function fnc担当者変更(ByVal strCd As String) As Boolean
        ' Message 1 stays for non-digit input, 5 is used for a code not found in tanto for this
        ' company, and 0 means success.
        Dim intMsg As Integer = 1
        If fnc数字(strCd) Then
            intMsg = 5
            ' The code and company are passed as parameters; a count above 0 means the code
            ' exists.
            Using cmd As New NpgsqlCommand("SELECT COUNT(*) FROM tanto WHERE kaisya = @k AND cd = @c", mcnnMate)
                cmd.Parameters.AddWithValue("k", CInt(gobjCommDB.Xml初期設定.Xml会社))
                cmd.Parameters.AddWithValue("c", CLng(strCd))
                If CLng(cmd.ExecuteScalar()) > 0 Then intMsg = 0
            End Using
        End If
        If intMsg = 0 Then
            glngIni担当者 = CLng(strCd)
            ' The header shows the code zero-padded to five digits; for example, 42 becomes
            ' "00042".
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
            CntFP.mcntFPstrMsg = ""
        ElseIf gobjCommDB.FncGET_MSG(intMsg, intMsg) Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        CntFP.cntsubFP_Disp(5)
        ' True only when the 担当者 was changed.
        Return intMsg = 0
    End Function
#End Region

End Class
