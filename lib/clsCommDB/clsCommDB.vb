Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Npgsql

''' <summary>共通DBクラス: 初期設定ファイル・接続・システム日付・メッセージ・ＣＳＶ書出し</summary>
Public Class clsCommDB

#Region "初期設定"
    ''' <summary>初期設定ファイル (INI\初期設定.xml, Shift_JIS) の内容</summary>
    <XmlRoot("Xml初期設定")>
    Public Structure XmlData初期設定
        ''' <summary>
        ''' XmlSerializer maps each public field to a child element of the same name under Xml初期設定.
        ''' All are strings, so readers convert them themselves; fnc名称取得, for example, applies Val
        ''' to Xml会社.
        ''' </summary>
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String          ' DB接続文字列
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
    End Structure

    ''' <summary>
    ''' Base folder for fnc設定File. When it is left empty, Path.Combine yields a path relative to the
    ''' current directory.
    ''' </summary>
    Public mstrPATH As String = ""               ' プログラムフォルダ
    ''' <summary>
    ''' Filled by pfc共通開始 and written back by psb共通終了. pfcDBOpen reads Xmlオラクル from it, so pfc共通開始
    ''' has to run first.
    ''' </summary>
    Public Xml初期設定 As XmlData初期設定

    Private Shared ReadOnly mencSJIS As Encoding = Encoding.GetEncoding("shift_jis")

    Private Function fnc設定File() As String
        Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
    End Function

    ''' <summary>初期設定ファイルを読込む。読めなければFalse</summary>
    Public Function pfc共通開始() As Boolean
        ' A missing file, a read error or malformed XML all return False, and Xml初期設定 keeps its
        ' previous value because the assignment never happens.
        Try
            Using sr As New StreamReader(fnc設定File(), mencSJIS)
                Xml初期設定 = CType(New XmlSerializer(GetType(XmlData初期設定)).Deserialize(sr), XmlData初期設定)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>初期設定ファイルへ書き戻す</summary>
    Public Sub psb共通終了()
        ' Rewrites the whole file from the current structure. Any exception is discarded, so the
        ' caller gets no sign that the write failed.
        Try
            Using sw As New StreamWriter(fnc設定File(), False, mencSJIS)
                Call New XmlSerializer(GetType(XmlData初期設定)).Serialize(sw, Xml初期設定)
            End Using
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "DB"
    ''' <summary>
    ''' Replaced by a new object on each pfcDBOpen. pfcGetSysdate, FncGET_MSG and fnc名称取得 all run on
    ''' this connection, so it has to be open before they are called.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection
    Public mintSYSDATE As Integer                ' yyyyMMdd
    Public mintSYSDATE_Time As Integer           ' HHmmss
    Public mstrMsg_1 As String = ""
    Public mintPrintSEQ_999 As Integer           ' 印刷SEQ

    ''' <summary>Xmlオラクルの接続文字列で接続。失敗はFalse</summary>
    Public Function pfcDBOpen() As Boolean
        ' If Open throws, the new connection stays assigned but closed, and the method returns
        ' False.
        Try
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>DBの時計からシステム日付・時刻を取得</summary>
    Public Function pfcGetSysdate() As Boolean
        ' The time comes from the database server's localtimestamp, not from the local machine's
        ' clock. A query exception propagates, because this method has no Catch.
        Using cmd = fncCmd(mcnnMate, "SELECT localtimestamp")
            Dim dt As DateTime = CDate(cmd.ExecuteScalar())
            ' The value is formatted and then converted with CInt, so leading zeros are lost:
            ' 09:05:00 gives "090500" and then 90500 in mintSYSDATE_Time.
            mintSYSDATE = CInt(dt.ToString("yyyyMMdd"))
            mintSYSDATE_Time = CInt(dt.ToString("HHmmss"))
        End Using
        Return True
    End Function

    ''' <summary>メッセージ n1～n2 を読込み、先頭をmstrMsg_1へ。見つかればTrue</summary>
    Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
        ' Cleared first, so a miss leaves "" instead of an earlier message.
        mstrMsg_1 = ""
        ' Rows are ordered by no, and only the first is read, so the lowest-numbered message in
        ' intNo1..intNo2 is the one used. A NULL msg1 becomes "".
        Using cmd = fncCmd(mcnnMate, "SELECT msg1 FROM msg WHERE no BETWEEN @p0 AND @p1 ORDER BY no", intNo1, intNo2)
            Using rdr = cmd.ExecuteReader()
                If Not rdr.Read() Then Return False
                mstrMsg_1 = If(rdr.IsDBNull(0), "", rdr.GetString(0))
                Return True
            End Using
        End Using
    End Function
#End Region

#Region "ＣＳＶ書出し"
    Public mstrCSV_Write_Title As String = ""
    ''' <summary>
    ''' fncCSV_Write_Set overwrites this with the chosen file's folder, so the next dialog opens
    ''' there.
    ''' </summary>
    Public mstrCSV_Write_Path As String = ""      ' 初期フォルダ → 選択フォルダ
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = "" ' 必須拡張子 (例 ".CSV")
    Public mstrCSV_Write_File_Name As String = ""
    ''' <summary>
    ''' Only fncCSV_Write_Set can set this to 0.
    ''' </summary>
    Public mintCSV_Write_Status As Integer        ' 0 選択, 1 キャンセル, 2 書込不可, 9 その他

    ''' <summary>保存ダイアログでファイルを選択。mintCSV_Write_Status=0のときTrue</summary>
    Public Function pfcCSV_Write_Main() As Boolean
        ' Cleared so that a cancelled or failed selection leaves no file name behind.
        mstrCSV_Write_File_Name = ""
        Try
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                If dlg.ShowDialog() = DialogResult.OK Then
                    ' The Integer result is ignored because fncCSV_Write_Set also stores it in
                    ' mintCSV_Write_Status, which the Return below tests.
                    fncCSV_Write_Set(dlg.FileName)
                Else
                    mintCSV_Write_Status = 1
                End If
            End Using
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
        Return mintCSV_Write_Status = 0
    End Function

    ''' <summary>選択されたファイル名を確定し、書込めるか確かめる (状態を返す)</summary>
    Friend Function fncCSV_Write_Set(ByVal strFile As String) As Integer
        Try
            ' Case-insensitive. With ".CSV", "data" becomes "data.CSV", while "data.csv" is kept
            ' as it is.
            If mstrCSV_Write_Filter_Chk <> "" AndAlso Not strFile.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                strFile &= mstrCSV_Write_Filter_Chk
            End If
            mstrCSV_Write_File_Name = strFile
            mstrCSV_Write_Path = Path.GetDirectoryName(strFile)
            ' Recorded before the probe, so that a file which exists only because of the probe can
            ' be removed.
            Dim blnNew As Boolean = Not File.Exists(strFile)
            Try
                ' FileMode.Append creates a missing file and never truncates an existing one, so
                ' this tests write access without changing any content.
                Using fs As New FileStream(strFile, FileMode.Append, FileAccess.Write)
                End Using
                If blnNew Then File.Delete(strFile)
                mintCSV_Write_Status = 0
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                mintCSV_Write_Status = 2
            End Try
        Catch ex As Exception
            mintCSV_Write_Status = 9
        End Try
        Return mintCSV_Write_Status
    End Function

    ''' <summary>1行書込み (Shift_JIS, 改行CRLF)。blnAppend=Falseは新規ファイル。失敗はFalse</summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' blnAppend False creates or truncates the file. Each call opens and closes it again,
            ' so every line costs one open.
            Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mencSJIS)
                ' CRLF is set explicitly, so line endings do not depend on the platform default.
                sw.NewLine = vbCrLf
                sw.WriteLine(strData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#End Region

End Class
