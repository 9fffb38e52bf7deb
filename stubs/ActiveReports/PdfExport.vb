' Stand-in for the DataDynamics.ActiveReports report engine, which no registry serves; written from its
' callers (RptSK3004_Out, mFrmRptPrint). PDF export: the pages drawn with PDFsharp.
Imports System.Linq
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports ARDoc = DataDynamics.ActiveReports.Document

Namespace Export.Pdf
    Public Class PdfExport
        ''' <summary>Writes the document's pages to a PDF file, bookmarks as outlines.</summary>
        Public Sub Export(ByVal document As ARDoc.Document, ByVal fileName As String)
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New IpaFontResolver
            Using pdf As New PdfDocument
                For Each p In document.Pages
                    Dim pg = pdf.AddPage
                    ' Each page gets the fixed A4 landscape size here, unlike ActiveReports'
                    ' export, which keeps the size of each page of the document.
                    pg.Width = XUnit.FromInch(ARDoc.Page.PageWidth) : pg.Height = XUnit.FromInch(ARDoc.Page.PageHeight)
                    Using g = XGraphics.FromPdfPage(pg)
                        p.Draw(New XPainter(g))
                    End Using
                    For Each b In p.Bookmarks
                        Dim col = pdf.Outlines
                        For Each s In b.Split("\"c)
                            Dim o = col.FirstOrDefault(Function(x) x.Title = s)
                            If o Is Nothing Then o = col.Add(s, pg)
                            col = o.Outlines
                        Next
                    Next
                Next
                pdf.Save(fileName)
            End Using
        End Sub
    End Class

    ''' <summary>PDFsharp's core build finds no system fonts on Linux: IPAGothic for every family.</summary>
    Friend Class IpaFontResolver
        Implements IFontResolver
        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            ' Every family, bold or italic, maps to one regular face, so text styles are lost
            ' here; ActiveReports' PDF export draws each control in its own font.
            Return New FontResolverInfo("IPAGothic")
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            Return System.IO.File.ReadAllBytes("/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf")
        End Function
    End Class

    ''' <summary>PDFsharp painter: 72 points per inch.</summary>
    Friend Class XPainter
        Implements ARDoc.IPagePainter
        Private mg As XGraphics
        Private mdicFont As New Dictionary(Of Single, XFont)

        Public Sub New(ByVal g As XGraphics)
            mg = g
        End Sub

        Public Sub Fill(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal c As Color) Implements ARDoc.IPagePainter.Fill
            mg.DrawRectangle(New XSolidBrush(XColor.FromArgb(c.A, c.R, c.G, c.B)), x * 72, y * 72, w * 72, h * 72)
        End Sub

        Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements ARDoc.IPagePainter.DrawLine
            mg.DrawLine(New XPen(XColors.Black, 0.72), x1 * 72, y1 * 72, x2 * 72, y2 * 72)
        End Sub

        Public Sub DrawText(ByVal s As String, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal sngPt As Single, ByVal intAlign As Integer) Implements ARDoc.IPagePainter.DrawText
            Dim f As XFont = Nothing
            If Not mdicFont.TryGetValue(sngPt, f) Then
                f = New XFont("IPAGothic", sngPt, XFontStyleEx.Regular, New XPdfFontOptions(PdfFontEncoding.Unicode))
                mdicFont(sngPt) = f
            End If
            Dim sf As New XStringFormat With {.Alignment = CType(intAlign, XStringAlignment), .LineAlignment = XLineAlignment.Center}
            mg.DrawString(s, f, XBrushes.Black, New XRect(x * 72, y * 72, w * 72, h * 72), sf)
        End Sub
    End Class
End Namespace
