' Stand-in for the DataDynamics.ActiveReports report engine, which no registry serves; written from its
' callers (RptSK3004_Out, mFrmRptPrint). The finished pages, their drawing and printing.
Imports System.Drawing.Printing

Namespace Document
    ''' <summary>One thing on a page (inches): Kind 0 fill, 1 text, 2 line from (X,Y) by (W,H).</summary>
    Public Class PageItem
        Public Kind As Integer
        Public X, Y, W, H As Single
        Public Text As String = ""
        Public Size As Single = 9
        ''' <summary>0 left, 1 centre, 2 right.</summary>
        Public Align As Integer
        Public Color As Color
        ''' <summary>"PageNumber" / "PageCount": filled when the pages are finished.</summary>
        Public Special As String = ""

        Friend Function Clone() As PageItem
            Return DirectCast(MemberwiseClone(), PageItem)
        End Function
    End Class

    ''' <summary>Draws page items in inches; one implementation per graphics library.</summary>
    Public Interface IPagePainter
        Sub Fill(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal c As Color)
        Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Sub DrawText(ByVal s As String, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal sngPt As Single, ByVal intAlign As Integer)
    End Interface

    ''' <summary>A4 landscape page.</summary>
    Public Class Page
        Public Const PageWidth As Single = 11.69F
        Public Const PageHeight As Single = 8.27F
        Public Const Margin As Single = 0.4F
        Public ReadOnly Items As New List(Of PageItem)
        Public ReadOnly Bookmarks As New List(Of String)

        Public Sub Draw(ByVal p As IPagePainter)
            For Each it In Items
                Select Case it.Kind
                    Case 0 : p.Fill(it.X, it.Y, it.W, it.H, it.Color)
                    Case 1 : If it.Text <> "" Then p.DrawText(it.Text, it.X, it.Y, it.W, it.H, it.Size, it.Align)
                    Case 2 : p.DrawLine(it.X, it.Y, it.X + it.W, it.Y + it.H)
                End Select
            Next
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Pages As New List(Of Page)

        ''' <summary>Prints every page, landscape, without a dialog; "" = the default printer.</summary>
        Public Sub Print(ByVal printerName As String)
            Dim i As Integer = 0
            Using pd As New PrintDocument
                If printerName <> "" Then pd.PrinterSettings.PrinterName = printerName
                ' the paper itself laid sideways: Mono hands Landscape to CUPS as a job option, which
                ' turns every page after the first back to portrait and cuts it off
                pd.DefaultPageSettings.PaperSize = New PaperSize("A4", CInt(Page.PageWidth * 100), CInt(Page.PageHeight * 100))
                pd.PrintController = New StandardPrintController
                AddHandler pd.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        ' points: under Mono, text drawn in 1/100-inch units lands 100/72 too far
                        e.Graphics.PageUnit = GraphicsUnit.Point
                        Pages(i).Draw(New GdiPainter(e.Graphics, 72, 0, 0))
                        i += 1
                        e.HasMorePages = i < Pages.Count
                    End Sub
                pd.Print()
            End Using
        End Sub
    End Class

    ''' <summary>System.Drawing painter (preview, print): k units per inch, offset ox/oy.</summary>
    Public Class GdiPainter
        Implements IPagePainter
        Private Shared mdicFont As New Dictionary(Of Single, Font)
        Private mg As Graphics
        Private mk, mx, my As Single

        Public Sub New(ByVal g As Graphics, ByVal k As Single, ByVal ox As Single, ByVal oy As Single)
            mg = g : mk = k : mx = ox : my = oy
        End Sub

        Private Function R(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single) As RectangleF
            Return New RectangleF(mx + x * mk, my + y * mk, w * mk, h * mk)
        End Function

        Public Sub Fill(ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal c As Color) Implements IPagePainter.Fill
            Using b As New SolidBrush(c)
                mg.FillRectangle(b, R(x, y, w, h))
            End Using
        End Sub

        Public Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) Implements IPagePainter.DrawLine
            Using p As New Pen(Color.Black, mk / 100)
                mg.DrawLine(p, mx + x1 * mk, my + y1 * mk, mx + x2 * mk, my + y2 * mk)
            End Using
        End Sub

        Public Sub DrawText(ByVal s As String, ByVal x As Single, ByVal y As Single, ByVal w As Single, ByVal h As Single, ByVal sngPt As Single, ByVal intAlign As Integer) Implements IPagePainter.DrawText
            Dim sz As Single = sngPt * mk / 72
            Dim f As Font = Nothing
            If Not mdicFont.TryGetValue(sz, f) Then
                f = New Font("IPAGothic", sz, FontStyle.Regular, GraphicsUnit.World)
                mdicFont(sz) = f
            End If
            Using sf As New StringFormat(StringFormatFlags.NoWrap Or StringFormatFlags.NoClip)
                sf.Alignment = CType(intAlign, StringAlignment) : sf.LineAlignment = StringAlignment.Center
                mg.DrawString(s, f, Brushes.Black, R(x, y, w, h), sf)
            End Using
        End Sub
    End Class
End Namespace
