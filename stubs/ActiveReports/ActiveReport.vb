' Stand-in for the DataDynamics.ActiveReports report engine, which no registry serves; written from its
' callers (RptSK3004_Out, mFrmRptPrint). The report: layout, fields, run and page layout.
Imports System.Linq
Imports System.Xml
Imports ARDoc = DataDynamics.ActiveReports.Document

Public Class Field
    Public Name As String
    Public Value As Object
End Class

Public Class Fields
    Friend mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

    Public Sub Add(ByVal strName As String)
        If Not mdic.ContainsKey(strName) Then mdic.Add(strName, New Field With {.Name = strName})
    End Sub

    Default Public ReadOnly Property Item(ByVal strName As String) As Field
        Get
            Return mdic(strName)
        End Get
    End Property
End Class

Public Class ActiveReport
    Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public Class FetchEventArgs
        Inherits EventArgs
        ''' <summary>Leave True (no more records) or set False for a record.</summary>
        Public EOF As Boolean = True
    End Class

    Public ReadOnly Fields As New Fields
    ''' <summary>The pages made by Run.</summary>
    Public Document As New ARDoc.Document
    Private mcolSec As New List(Of Section)
    Private mcolHead As List(Of GroupHeader)
    Private mPage As ARDoc.Page
    Private msngY, msngBottom As Single
    Private mblnBody As Boolean

#Region "Layout"
    ''' <summary>Reads the layout XML from an embedded resource of t's assembly.</summary>
    Public Sub LoadLayout(ByVal t As Type, ByVal strResource As String)
        Dim xd As New XmlDocument
        Using st = t.Assembly.GetManifestResourceStream(strResource)
            If st Is Nothing Then Throw New ArgumentException("layout resource not found: " & strResource)
            xd.Load(st)
        End Using
        mcolSec.Clear()
        For Each xs As XmlElement In xd.DocumentElement.SelectNodes("Section")
            Dim s As Section = fncNew(A(xs, "Type"))
            s.Name = A(xs, "Name") : s.Height = N(xs, "Height") : s.Visible = A(xs, "Visible", "1") = "1"
            If A(xs, "BackColor") <> "" Then s.BackColor = Color.FromName(A(xs, "BackColor"))
            Dim gh = TryCast(s, GroupHeader)
            If gh IsNot Nothing Then
                gh.DataField = A(xs, "DataField") : gh.NewPage = A(xs, "NewPage") = "Before" : gh.Repeat = A(xs, "Repeat") = "1"
            End If
            For Each xc As XmlElement In xs.SelectNodes("*")
                Dim c As ARControl = fncNew(xc.Name)
                c.subLoad(xc)
                s.mcolControls.Add(c)
            Next
            mcolSec.Add(s)
        Next
    End Sub

    Private Function fncNew(ByVal strType As String) As Object
        Return Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & strType, True))
    End Function

    ''' <summary>The section with that name in the layout.</summary>
    Public ReadOnly Property Sections(ByVal strName As String) As Section
        Get
            Return mcolSec.Find(Function(s) s.Name = strName)
        End Get
    End Property

    Private Function Sec(Of T As Section)() As T
        Return mcolSec.OfType(Of T).FirstOrDefault
    End Function
#End Region

#Region "Run"
    ''' <summary>DataInitialize, FetchData until EOF, then sections laid out on Document's pages.</summary>
    Public Sub Run()
        ' Every record is fetched before any section is formatted, and only DataInitialize,
        ' FetchData and the sections' Format events are raised. ActiveReports instead fetches one
        ' record at a time between the sections' Format events, and also raises ReportStart,
        ' ReportEnd and other events.
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        Dim colRec As New List(Of Dictionary(Of String, Object))
        Do
            Dim e As New FetchEventArgs
            RaiseEvent FetchData(Me, e)
            If e.EOF Then Exit Do
            colRec.Add(Fields.mdic.ToDictionary(Function(p) p.Key, Function(p) p.Value.Value, StringComparer.OrdinalIgnoreCase))
        Loop

        Document = New ARDoc.Document : mPage = Nothing
        ' headers pair with footers by nesting: first header - last footer
        mcolHead = mcolSec.OfType(Of GroupHeader).ToList
        Dim colFoot = mcolSec.OfType(Of GroupFooter).ToList
        For i = 0 To mcolHead.Count - 1
            Dim j = mcolHead.Count - 1 - i
            mcolHead(i).mFooter = If(j < colFoot.Count, colFoot(j), Nothing)
            mcolHead(i).mblnOpen = False
        Next
        Dim pf = Sec(Of PageFooter)()
        ' The page size and margins are fixed at A4 landscape in this stub, unlike ActiveReports,
        ' which takes them from the report's PageSettings.
        msngBottom = ARDoc.Page.PageHeight - ARDoc.Page.Margin - If(pf IsNot Nothing AndAlso pf.Visible, pf.Height, 0)
        Dim colSum = mcolSec.SelectMany(Function(s) s.mcolControls).OfType(Of TextBox).Where(Function(c) c.Summary).ToList
        colSum.ForEach(Sub(c) c.mdecSum = 0)

        Dim recPrev As Dictionary(Of String, Object) = Nothing
        For Each rec In colRec
            Dim k As Integer = 0
            If recPrev IsNot Nothing Then
                k = mcolHead.FindIndex(Function(h) Not Equals(fncVal(recPrev, h.DataField), fncVal(rec, h.DataField)))
                If k < 0 Then k = mcolHead.Count
                subCloseGroups(k, recPrev)
            End If
            For Each c In colSum
                Dim v = fncVal(rec, c.DataField)
                If IsNumeric(v) Then c.mdecSum += CDec(v)
            Next
            subBind(rec)
            For j = k To mcolHead.Count - 1
                subPlace(mcolHead(j), mcolHead(j).NewPage)
                mcolHead(j).mblnOpen = True
            Next
            subPlace(Sec(Of Detail))
            recPrev = rec
        Next
        If recPrev IsNot Nothing Then subCloseGroups(0, recPrev)
        subPlace(Sec(Of ReportFooter))
        If mPage Is Nothing Then subNewPage()
        subPageFooter()

        ' page number / page count boxes
        For i = 0 To Document.Pages.Count - 1
            For Each it In Document.Pages(i).Items
                If it.Special = "PageNumber" Then it.Text = CStr(i + 1)
                If it.Special = "PageCount" Then it.Text = CStr(Document.Pages.Count)
            Next
        Next
    End Sub

    Private Sub subBind(ByVal rec As Dictionary(Of String, Object))
        For Each s In mcolSec
            For Each c In s.mcolControls
                c.subBind(rec)
            Next
        Next
    End Sub

    ''' <summary>Footers of groups k and inner, innermost first, with the last record of the group bound.</summary>
    Private Sub subCloseGroups(ByVal k As Integer, ByVal rec As Dictionary(Of String, Object))
        subBind(rec)
        For j = mcolHead.Count - 1 To k Step -1
            Dim f = mcolHead(j).mFooter
            If f IsNot Nothing Then
                subPlace(f)
                For Each c In f.mcolControls.OfType(Of TextBox)
                    c.mdecSum = 0
                Next
            End If
            mcolHead(j).mblnOpen = False
        Next
    End Sub
#End Region

#Region "Pages"
    Private Sub subPlace(ByVal s As Section, Optional ByVal blnNewPage As Boolean = False)
        If s Is Nothing Then Return
        s.subFormat()
        If Not s.Visible Then s.mcolBookmarks.Clear() : Return
        If mPage Is Nothing OrElse (mblnBody AndAlso (blnNewPage OrElse msngY + s.Height > msngBottom)) Then subNewPage()
        Dim col = fncSnap(s)
        Dim gh = TryCast(s, GroupHeader)
        If gh IsNot Nothing Then gh.mcolLast = col : gh.msngLastH = s.Height
        subPut(col, s.Height)
        mPage.Bookmarks.AddRange(s.mcolBookmarks) : s.mcolBookmarks.Clear()
        mblnBody = True
    End Sub

    Private Sub subNewPage()
        If mPage IsNot Nothing Then subPageFooter()
        mPage = New ARDoc.Page : Document.Pages.Add(mPage)
        msngY = ARDoc.Page.Margin : mblnBody = False
        If Document.Pages.Count = 1 Then subFixed(Sec(Of ReportHeader))
        subFixed(Sec(Of PageHeader))
        For Each h In mcolHead
            If h.mblnOpen AndAlso h.Repeat AndAlso h.mcolLast IsNot Nothing Then subPut(h.mcolLast, h.msngLastH)
        Next
    End Sub

    Private Sub subPageFooter()
        msngY = msngBottom
        subFixed(Sec(Of PageFooter))
    End Sub

    Private Sub subFixed(ByVal s As Section)
        If s Is Nothing Then Return
        s.subFormat()
        If s.Visible Then subPut(fncSnap(s), s.Height)
    End Sub

    ''' <summary>What the section shows now: back colour, visible controls (y relative to the section).</summary>
    Private Function fncSnap(ByVal s As Section) As List(Of ARDoc.PageItem)
        Dim col As New List(Of ARDoc.PageItem)
        If s.BackColor.A > 0 Then
            col.Add(New ARDoc.PageItem With {.Kind = 0, .X = ARDoc.Page.Margin, .W = ARDoc.Page.PageWidth - 2 * ARDoc.Page.Margin, .H = s.Height, .Color = s.BackColor})
        End If
        For Each c In s.mcolControls
            If c.Visible Then col.Add(c.fncItem)
        Next
        Return col
    End Function

    Private Sub subPut(ByVal col As List(Of ARDoc.PageItem), ByVal sngH As Single)
        For Each it In col
            Dim n = it.Clone
            n.Y += msngY
            mPage.Items.Add(n)
        Next
        msngY += sngH
    End Sub
#End Region
End Class
