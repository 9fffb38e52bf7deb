' Stand-in for the DataDynamics.ActiveReports report engine, which no registry serves; written from its
' callers (RptSK3004_Out, mFrmRptPrint). The preview control.
Imports ARDoc = DataDynamics.ActiveReports.Document

Namespace Viewer
    ''' <summary>Shows the document's pages one under the other, each scaled to the width; scrolls.</summary>
    Public Class Viewer
        Inherits UserControl
        Private mdoc As ARDoc.Document

        Public Sub New()
            AutoScroll = True : DoubleBuffered = True : BackColor = Color.DimGray
        End Sub

        Public Property Document As ARDoc.Document
            Get
                Return mdoc
            End Get
            Set(ByVal value As ARDoc.Document)
                mdoc = value
                subSize()
            End Set
        End Property

        ''' <summary>Pixels per inch.</summary>
        Private Function fncK() As Single
            Return Math.Max(ClientSize.Width - 20, 100) / ARDoc.Page.PageWidth
        End Function

        Private Sub subSize()
            If mdoc IsNot Nothing Then AutoScrollMinSize = New Size(0, CInt(mdoc.Pages.Count * (ARDoc.Page.PageHeight * fncK() + 10) + 10))
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            subSize()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mdoc Is Nothing Then Return
            Dim k = fncK(), h = ARDoc.Page.PageHeight * k
            For i = 0 To mdoc.Pages.Count - 1
                Dim y As Single = 10 + i * (h + 10) + AutoScrollPosition.Y
                If y > ClientSize.Height OrElse y + h < 0 Then Continue For
                e.Graphics.FillRectangle(Brushes.White, 10, y, ARDoc.Page.PageWidth * k, h)
                mdoc.Pages(i).Draw(New ARDoc.GdiPainter(e.Graphics, k, 10, y))
            Next
        End Sub
    End Class
End Namespace
