''' <summary>
''' ヘッダー部。0:タイトル 1:名称 2:Version 3/4:店舗 5/6:端末 7/8:担当者 9:日付 10/11:プリンター
''' </summary>
Public Class CntHP
    Inherits UserControl

    ''' <summary>
    ''' Texts for the twelve header labels, indexed as in the class summary; changing them shows
    ''' nothing until mcntHP_Disp copies them to the labels.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private mlbl(11) As Label

    ''' <summary>
    ''' Each intPos row gives X, Y and width for the label with the same index. The title label is
    ''' 28 high and the rest are 20; for example, index 11 sits at (650, 36) and is 360 wide.
    ''' </summary>
    Public Sub New()
        'X, Y, 幅 (行1: 名称・タイトル・Version  行2: 店舗～プリンター)
        Dim intPos(,) As Integer = {{250, 2, 520}, {8, 8, 230}, {860, 8, 150}, {8, 36, 72}, {80, 36, 60},
            {150, 36, 72}, {222, 36, 50}, {290, 36, 60}, {350, 36, 70}, {440, 36, 100}, {560, 36, 90}, {650, 36, 360}}
        Height = 60
        Dock = DockStyle.Top
        BackColor = Color.LightSteelBlue
        TabStop = False
        For intI As Integer = 0 To 11
            mlbl(intI) = New Label With {.Location = New Point(intPos(intI, 0), intPos(intI, 1)),
                .Size = New Size(intPos(intI, 2), If(intI = 0, 28, 20)), .TextAlign = ContentAlignment.MiddleLeft}
            Controls.Add(mlbl(intI))
        Next
        mlbl(0).TextAlign = ContentAlignment.MiddleCenter
        mlbl(0).Font = New Font("IPAGothic", 16, FontStyle.Bold)
        mlbl(2).TextAlign = ContentAlignment.MiddleRight
    End Sub

    ''' <summary>
    ''' Clears all twelve texts, then fills in the date (9), the printer caption (10) and, when the
    ''' default printer settings are valid, the printer name (11). The labels keep their old text
    ''' until mcntHP_Disp runs.
    ''' </summary>
    Public Sub mcntHP_Init()
        For intI As Integer = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
        mcntHP_NAME(9) = Format(Now, "yyyy/MM/dd")
        mcntHP_NAME(10) = "プリンター:"
        ' Any exception from the printer settings leaves index 11 empty instead of failing the
        ' header.
        Try
            Dim objPS As New System.Drawing.Printing.PrinterSettings
            If objPS.IsValid Then mcntHP_NAME(11) = objPS.PrinterName
        Catch ex As Exception
            'プリンターなし
        End Try
    End Sub

    Public Sub mcntHP_Disp()
        For intI As Integer = 0 To 11
            mlbl(intI).Text = mcntHP_NAME(intI)
        Next
        Refresh()
    End Sub

End Class

''' <summary>
''' ファンクションキー部。メッセージ行・進捗バー・キー24個(F1-F12、Shift+F1-F12)。
''' </summary>
Public Class CntFP
    Inherits UserControl

    ''' <summary>
    ''' These arrays have 25 slots so that the key number 1-24 indexes them directly; slot 0 is
    ''' reset by mcntFP_Init but never drawn.
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String
    Public mcntFPintPbar(1) As Integer      '0:最大 1:現在値

    'キーが押された(キー番号 1-24)
    Public Event cntFP_Click(ByVal intKey As Integer)

    Private mbtn(24) As Button
    Private mlblMsg As New Label With {.Location = New Point(8, 2), .Size = New Size(1000, 22),
        .TextAlign = ContentAlignment.MiddleLeft, .ForeColor = Color.Blue}
    Private mpbr As New ProgressBar With {.Location = New Point(8, 26), .Size = New Size(1000, 12)}

    ''' <summary>
    ''' Buttons form two rows of twelve, 82 px apart, with an extra 6 px gap after the 4th and 8th
    ''' columns. For example, key 9 is column 8, so X = 8 + 8*82 + 6 + 6 = 676, and key 13 starts
    ''' row two at (8, 88).
    ''' </summary>
    Public Sub New()
        Height = 136
        Dock = DockStyle.Bottom
        TabStop = False
        Controls.Add(mlblMsg)
        Controls.Add(mpbr)
        For intI As Integer = 1 To 24
            mbtn(intI) = New Button With {.Size = New Size(80, 44), .TabStop = False, .Tag = intI,
                .Location = New Point(8 + ((intI - 1) Mod 12) * 82 + If(((intI - 1) Mod 12) >= 4, 6, 0) + If(((intI - 1) Mod 12) >= 8, 6, 0),
                                      42 + ((intI - 1) \ 12) * 46)}
            ' The Tag holds the key number, so one lambda serves all buttons. A disabled button
            ' raises no Click, so mcntFPintF_FUNC also gates mouse input.
            AddHandler mbtn(intI).Click, Sub(s As Object, e As EventArgs) RaiseEvent cntFP_Click(CInt(CType(s, Button).Tag))
            Controls.Add(mbtn(intI))
        Next
        ' Every key starts blank and disabled until the owner fills the arrays and redraws.
        mcntFP_Init()
        cntsubFP_Disp(1)
    End Sub

    ''' <summary>
    ''' Only resets the stored state; call cntsubFP_Disp afterwards to show it.
    ''' </summary>
    Public Sub mcntFP_Init()
        For intI As Integer = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
    End Sub

    ''' <summary>1:キー表示 5:メッセージ表示 6:進捗バー表示</summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Select Case intMode
            Case 1
                For intI As Integer = 1 To 24
                    With mbtn(intI)
                        ' Each button shows mcntFPstrL_NAME on the first line and mcntFPstrB_NAME
                        ' on the second.
                        .Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
                        .BackColor = mcntFPcolBColor(intI)
                        .ForeColor = mcntFPcolFColor(intI)
                        .Enabled = mcntFPintF_FUNC(intI)
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
            Case 6
                '最大0は空のバー
                mpbr.Maximum = Math.Max(mcntFPintPbar(0), 1)
                mpbr.Value = If(mcntFPintPbar(0) <= 0, 0, Math.Min(Math.Max(mcntFPintPbar(1), 0), mcntFPintPbar(0)))
        End Select
        Refresh()
    End Sub

End Class
