''' <summary>
''' ﾌﾞﾗﾝﾄﾞ別売買実績表の設定画面。帳票を印字するプリンターを選び、画面定義ファイルの
''' プリンター項目に保存する。即印字（F6）はこのプリンターへ印字する。
''' </summary>
Public Class FrmSK3004_設定
    Inherits Form

    Private WithEvents cmbプリンター As New ComboBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Me.Text = gstrPGMID & " 設定"
        Me.Font = New Font("IPAGothic", 10)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(460, 110)

        Dim lblプリンター As New Label With {.Text = "プリンター:", .Location = New Point(12, 18), .AutoSize = True}
        cmbプリンター.SetBounds(110, 14, 336, 24)
        cmbプリンター.DropDownStyle = ComboBoxStyle.DropDownList
        btnOK.Text = "OK"
        btnOK.SetBounds(254, 64, 92, 30)
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(354, 64, 92, 30)
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblプリンター, cmbプリンター, btnOK, btnCancel})

        'インストール済みプリンター。未設定なら通常使うプリンターを選ぶ
        Dim strNow As String = gstrPrinterNm
        ' Blank or empty gstrPrinterNm falls back to the name held by a new PrinterSettings, the
        ' default printer.
        If Len(Trim(strNow)) = 0 Then strNow = New Printing.PrinterSettings().PrinterName
        For Each strPrinter As String In Printing.PrinterSettings.InstalledPrinters
            cmbプリンター.Items.Add(strPrinter)
        Next
        ' A name that is not in the list leaves SelectedIndex at -1, and the line below then picks
        ' the first installed printer. With no printers installed, nothing is selected and OK
        ' saves nothing.
        cmbプリンター.SelectedItem = strNow
        If cmbプリンター.SelectedIndex < 0 AndAlso cmbプリンター.Items.Count > 0 Then cmbプリンター.SelectedIndex = 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If cmbプリンター.SelectedIndex >= 0 Then
            subプリンター設定(CStr(cmbプリンター.SelectedItem))
        End If
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' 画面定義（mXml画面定義.Xmlプリンター）とその定義ファイル、即印字のプリンター名、
    ''' ヘッダーのプリンター表示を選んだプリンターにする。
    ''' </summary>
    Public Sub subプリンター設定(ByVal strPrinter As String)
        ' First() throws when no mFrmSK3004 is open, so this dialog needs the main form to be
        ' open.
        Dim frmMain As mFrmSK3004 = Application.OpenForms.OfType(Of mFrmSK3004)().First()
        ' Plain concatenation, so gstrAPL_PATH has to end with a path separator.
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File

        frmMain.mXml画面定義.Xmlプリンター = strPrinter
        ' Finally closes the writer even if Serialize throws. The exception then propagates, and
        ' the globals below are not updated, although mXml画面定義 has already changed.
        Dim wr As New IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Try
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(mFrmSK3004.XmlData))
            serializer.Serialize(wr, frmMain.mXml画面定義)
        Finally
            wr.Close()
        End Try

        ' mFrmRptPrint passes this name to the report's Print when gintPrintType is 2.
        gstrPrinterNm = strPrinter
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = strPrinter
        gFrmプリント範囲.CntHP.mcntHP_Disp()
    End Sub

End Class
