Imports System.Linq
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports Xunit

''' <summary>
''' The rules of the ActiveReports stand-in that RptSK3004_Out rests on, run on the program's own
''' layout (SK3004.RptSK3004_Out.rpx): group breaks and footer sums, binding and output format, the
''' Format event, invisible parts, page breaks with the repeated group header, and the PDF export.
''' </summary>
Public Class ActiveReportsTests

    ''' <summary>A report on RptSK3004_Out's layout, fed with the given records.</summary>
    Private Class TestReport
        Inherits ActiveReport
        Private mcolRec As List(Of Dictionary(Of String, Object))
        Private mintI As Integer

        Public Sub New(ByVal colRec As List(Of Dictionary(Of String, Object)))
            LoadLayout(GetType(Global.SK3004.RptSK3004_Out), "SK3004.RptSK3004_Out.rpx")
            mcolRec = colRec
            AddHandler Sections("GrpFTENPO").Format, AddressOf Footer_Format
        End Sub

        Private Sub Report_DataInitialize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DataInitialize
            For Each k In mcolRec(0).Keys
                Fields.Add(k)
            Next
            Sections("ReportFooter").Visible = False
        End Sub

        Private Sub Report_FetchData(ByVal sender As Object, ByVal e As FetchEventArgs) Handles MyBase.FetchData
            If mintI = mcolRec.Count Then Return
            For Each kv In mcolRec(mintI)
                Fields(kv.Key).Value = kv.Value
            Next
            mintI += 1
            e.EOF = False
        End Sub

        ' Like GrpFTENPO_Format: reads a summed box and writes another one before the footer is placed.
        Private Sub Footer_Format(ByVal sender As Object, ByVal e As EventArgs)
            Dim s As Section = sender
            s.Controls(3).Text = "P" & s.Controls(5).Text
        End Sub
    End Class

    Private Shared Function Rec(ByVal strKey As String, ByVal strCd As String, ByVal strMaker As String, ByVal decUri As Decimal) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"TITLE", "T-TITLE"}, {"TENPO_KEY", strKey}, {"TENPO_CD", strCd},
            {"MAKER_NM", strMaker}, {"URI_UKEI", decUri}}
    End Function

    Private Shared Function Texts(ByVal p As Page) As List(Of String)
        Return p.Items.Where(Function(it) it.Kind = 1).Select(Function(it) it.Text).ToList
    End Function

    Private Shared Function RunReport(ByVal colRec As List(Of Dictionary(Of String, Object))) As DataDynamics.ActiveReports.Document.Document
        Dim rpt As New TestReport(colRec)
        rpt.Run()
        Return rpt.Document
    End Function

    <Fact>
    Public Sub GroupBreak_NewPageAndFooterSumsPerGroup_WithThePreviousRecordBound()
        Dim doc = RunReport(New List(Of Dictionary(Of String, Object)) From {
            Rec("K-A", "S-A", "M1", 1000), Rec("K-A", "S-A", "M2", 2000), Rec("K-B", "S-B", "M3", 300), Rec("K-B", "S-B", "M4", 400)})

        ' a new page for each group (GrpHead NewPage)
        Assert.Equal(2, doc.Pages.Count)
        Dim p1 = Texts(doc.Pages(0)), p2 = Texts(doc.Pages(1))
        ' details: the bound value as it is (no OutputFormat); footer: the group's sum with "#,##0"
        Assert.Contains("1000", p1)
        Assert.Contains("3,000", p1)
        Assert.Contains("700", p2)
        Assert.DoesNotContain("3,700", p2)
        ' the footer shows its own group's record (S-A), though the break is seen at the next one
        Assert.Contains("S-A", p1)
        Assert.DoesNotContain("S-B", p1)
        Assert.Contains("S-B", p2)
        ' Format is raised with the sums bound, before the footer is placed
        Assert.Contains("P3,000", p1)
        Assert.Contains("P700", p2)
    End Sub

    <Fact>
    Public Sub FullPage_BreaksWithTheGroupHeaderRepeated_InvisiblePartsNotDrawn_AndExportsToPdf()
        Dim colRec As New List(Of Dictionary(Of String, Object))
        For i = 1 To 40
            colRec.Add(Rec("K-HIDDEN", "S-A", "M" & i, i))
        Next
        Dim doc = RunReport(colRec)

        Assert.True(doc.Pages.Count >= 3)
        For Each p In doc.Pages
            Dim t = Texts(p)
            ' GrpHead again at the top of each continued page, with its page number and count
            Assert.Contains("T-TITLE", t)
            Assert.Equal(CStr(doc.Pages.IndexOf(p) + 1), p.Items.Single(Function(it) it.Special = "PageNumber").Text)
            Assert.Equal(CStr(doc.Pages.Count), p.Items.Single(Function(it) it.Special = "PageCount").Text)
            ' the invisible TENPO_KEY box and the report footer hidden in DataInitialize are not drawn
            Assert.DoesNotContain("K-HIDDEN", t)
            Assert.DoesNotContain("[合計]", t)
            ' nothing placed below the bottom margin
            Assert.True(p.Items.All(Function(it) it.Y + Math.Max(it.H, 0) <= Page.PageHeight - Page.Margin + 0.001))
        Next
        ' every record once, in order
        Dim colM = doc.Pages.SelectMany(Function(p) Texts(p)).Where(Function(s) s.StartsWith("M")).ToList
        Assert.Equal(Enumerable.Range(1, 40).Select(Function(i) "M" & i), colM)
        Assert.Contains("820", Texts(doc.Pages.Last))

        ' the PDF export writes a PDF with one page per document page
        Dim strFile = IO.Path.Combine(IO.Path.GetTempPath(), "ActiveReportsTests.pdf")
        Call New DataDynamics.ActiveReports.Export.Pdf.PdfExport().Export(doc, strFile)
        Using pdf = PdfSharp.Pdf.IO.PdfReader.Open(strFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
            Assert.Equal(doc.Pages.Count, pdf.PageCount)
        End Using
        IO.File.Delete(strFile)
    End Sub

End Class
