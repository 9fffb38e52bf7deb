Option Strict Off
Option Explicit On

''' <summary>
''' 帳票出力画面: runs RptSK3004_Out when shown and, by gintPrintType, shows it (1 preview), prints it
''' to gstrPrinterNm (2, the default printer when empty) or writes it to the PDF file chosen before (3).
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Private mViewer As New DataDynamics.ActiveReports.Viewer.Viewer
    Private mCntFP As New Frmプリント範囲.CntFP

#Region "Form"
    Public Sub New()
        Me.Text = gHeaderTitle
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Size = New Size(1040, 90)
        mViewer.Dock = DockStyle.Fill
        '進捗表示(メッセージとバーの段だけ)
        mCntFP.Dock = DockStyle.Bottom
        mCntFP.Height = 42
        Me.Controls.Add(mViewer)
        Me.Controls.Add(mCntFP)
    End Sub

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        '表示の時は最大化
        If gintPrintType = 1 Then
            Me.Bounds = Screen.PrimaryScreen.WorkingArea
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    ''' <summary>
    ''' The report is built here, not in New: it counts gdtbMain's rows when it is constructed.
    ''' </summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Me.Refresh()
        '進捗表示
        mCntFP.mcntFP_Init()
        gcntFP = mCntFP
        Dim rpt As New RptSK3004_Out
        rpt.Run()
        Select Case gintPrintType
            Case 1      '表示
                mCntFP.Visible = False
                mViewer.Document = rpt.Document
                mViewer.Select()
            Case 2      '即印字
                rpt.Document.Print(gstrPrinterNm)
                Me.Close()
            Case 3      'ＰＤＦ
                Dim objPdf As New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                objPdf.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select
    End Sub
#End Region

End Class
