''' <summary>
''' プリント範囲画面の共通データ。呼出し側が画面定義から項目データを作り、表示前にフォームへ渡す。
''' </summary>
Public Module mFrmプリント範囲

    ''' <summary>
    ''' One shared form instance, created when the module is first used.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲

    ''' <summary>
    ''' These module arrays share names with the form's own fields. The form code reads its own
    ''' fields, so the data must be placed there before the form is shown.
    ''' </summary>
    Public gudt項目Data(20) As 項目Data
    Public gudtチェックボックス項目Data(2) As ボックス項目Data
    Public gudtラジオボックス項目Data(3) As ボックス項目Data
    Public gudtCommandData(20) As CommandData

    'ラジオグループ１・２で選ばれている番号(1-6)
    Public gintRbnFlag1 As Integer
    ''' <summary>
    ''' Both are set by the form from radio groups 3 and 4, and hold 0 when a group has nothing
    ''' checked.
    ''' </summary>
    Public gintRbnFlag2 As Integer

#Region "構造体"
    ''' <summary>入力項目の定義(0:タイトル 1-20:各項目)</summary>
    Public Structure 項目Data
        Dim mstrName As String
        ''' <summary>
        ''' OnLoad shows the text boxes only for 1; the select button for 10 and 11 appears only on
        ''' items 1, 6, 7, 8 and 19.
        ''' </summary>
        Dim mintFlag As Integer             '0:非表示 1:範囲入力 10:選択(全選択) 11:選択(全解除)
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer        '1:To入力あり
        ''' <summary>
        ''' For numeric items, these initial values also bound the accepted input.
        ''' </summary>
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mstrInitFrom As String          '品番用
        Dim mstrInitTo As String
        ''' <summary>
        ''' Also sets the text box width.
        ''' </summary>
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String             'ガイド
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>チェックボックス・ラジオボタンのグループ定義(座標はグループ内)</summary>
    Public Structure ボックス項目Data
        ''' <summary>
        ''' 1 shows the group box; for a radio group, it also lets a default button be chosen when
        ''' none is marked.
        ''' </summary>
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
        Dim mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag As Boolean
        Dim mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X As Integer
        Dim mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y As Integer
        Dim mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6 As String
        Dim mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk As Boolean

        ''' <summary>ボックス n の項目("Flag","_X","_Y","","_Chk")を名前で読む。</summary>
        Friend Function fncBox(ByVal strPre As String, ByVal n As Integer, ByVal strSuf As String) As Object
            ' Builds the field name from the parts; for example, ("mint", 3, "_X") reads
            ' mintchkNm3_X. A name that matches no field makes GetField return Nothing, and the
            ' call then throws.
            Return GetType(ボックス項目Data).GetField(strPre & "chkNm" & n & strSuf).GetValue(Me)
        End Function
    End Structure

    Public Structure CommandData
        Dim mstrConnand As String
    End Structure
#End Region

End Module
