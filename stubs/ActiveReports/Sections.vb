' Stand-in for the DataDynamics.ActiveReports report engine, which no registry serves; written from its
' callers (RptSK3004_Out, mFrmRptPrint). Sections and controls of a layout (units: inches).
Imports System.Xml
Imports DataDynamics.ActiveReports.Document

#Region "Sections"
Public Class Section
    Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
    Public Name As String
    Public Height As Single
    Public Visible As Boolean = True
    ''' <summary>Color.Empty = no fill.</summary>
    Public BackColor As Color = Color.Empty
    Friend mcolControls As New List(Of ARControl)
    Friend mcolBookmarks As New List(Of String)

    ''' <summary>The section's controls in layout order.</summary>
    Public ReadOnly Property Controls(ByVal i As Integer) As ARControl
        Get
            Return mcolControls(i)
        End Get
    End Property

    ''' <summary>Goes to the page the section lands on; "\" separates outline levels.</summary>
    Public Sub AddBookmark(ByVal strText As String)
        mcolBookmarks.Add(strText)
    End Sub

    Friend Sub subFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub
End Class

Public Class ReportHeader : Inherits Section : End Class
Public Class PageHeader : Inherits Section : End Class
Public Class Detail : Inherits Section : End Class
Public Class GroupFooter : Inherits Section : End Class
Public Class PageFooter : Inherits Section : End Class
Public Class ReportFooter : Inherits Section : End Class

Public Class GroupHeader
    Inherits Section
    ''' <summary>The group breaks when this field's value changes.</summary>
    Public DataField As String = ""
    ''' <summary>New page before each group.</summary>
    Public NewPage As Boolean
    ''' <summary>Printed again at the top of each continued page of its group.</summary>
    Public Repeat As Boolean
    Friend mFooter As GroupFooter
    Friend mblnOpen As Boolean
    Friend mcolLast As List(Of PageItem)
    Friend msngLastH As Single
End Class
#End Region

#Region "Controls"
Public Class ARControl
    Public Name As String
    Public Left, Top, Width, Height As Single
    Public Visible As Boolean = True
    Public Text As String = ""
    ''' <summary>Field bound at run time (Label, TextBox).</summary>
    Public DataField As String = ""
    Friend mintAlign As Integer
    Friend msngSize As Single = 9
    Friend mstrSpecial As String = ""

    Friend Overridable Sub subLoad(ByVal x As XmlElement)
        Name = A(x, "Name") : Text = A(x, "Text") : DataField = A(x, "DataField")
        Left = N(x, "Left") : Top = N(x, "Top") : Width = N(x, "Width") : Height = N(x, "Height")
        Visible = A(x, "Visible", "1") = "1"
        mintAlign = Math.Max(0, Array.IndexOf({"Left", "Center", "Right"}, A(x, "Align", "Left")))
        msngSize = N(x, "FontSize", "9") : mstrSpecial = A(x, "Special")
    End Sub

    Friend Overridable Sub subBind(ByVal rec As Dictionary(Of String, Object))
        If DataField <> "" Then Text = fncText(fncVal(rec, DataField), "")
    End Sub

    Friend Overridable Function fncItem() As PageItem
        Return New PageItem With {.Kind = 1, .X = Left + Page.Margin, .Y = Top, .W = Width, .H = Height,
            .Text = Text, .Size = msngSize, .Align = mintAlign, .Special = mstrSpecial}
    End Function
End Class

Public Class Label : Inherits ARControl : End Class

Public Class TextBox
    Inherits ARControl
    ''' <summary>VB Format string for numeric values.</summary>
    Public OutputFormat As String = ""
    ''' <summary>Sum of DataField over the group (reset when the paired group ends).</summary>
    Public Summary As Boolean
    Friend mdecSum As Decimal

    Friend Overrides Sub subLoad(ByVal x As XmlElement)
        MyBase.subLoad(x)
        OutputFormat = A(x, "OutputFormat") : Summary = A(x, "Summary") = "Sum"
    End Sub

    Friend Overrides Sub subBind(ByVal rec As Dictionary(Of String, Object))
        If DataField <> "" Then Text = fncText(If(Summary, mdecSum, fncVal(rec, DataField)), OutputFormat)
    End Sub
End Class

Public Class Line
    Inherits ARControl
    Public X1, Y1, X2, Y2 As Single

    Friend Overrides Sub subLoad(ByVal x As XmlElement)
        MyBase.subLoad(x)
        X1 = N(x, "X1") : Y1 = N(x, "Y1") : X2 = N(x, "X2") : Y2 = N(x, "Y2")
    End Sub

    Friend Overrides Function fncItem() As PageItem
        Return New PageItem With {.Kind = 2, .X = X1 + Page.Margin, .Y = Y1, .W = X2 - X1, .H = Y2 - Y1}
    End Function
End Class
#End Region

Friend Module mLayout
    Friend Function A(ByVal x As XmlElement, ByVal strName As String, Optional ByVal strDef As String = "") As String
        Return If(x.HasAttribute(strName), x.GetAttribute(strName), strDef)
    End Function

    Friend Function N(ByVal x As XmlElement, ByVal strName As String, Optional ByVal strDef As String = "0") As Single
        Return CSng(Val(A(x, strName, strDef)))
    End Function

    Friend Function fncVal(ByVal rec As Dictionary(Of String, Object), ByVal strField As String) As Object
        Dim v As Object = Nothing
        If rec IsNot Nothing Then rec.TryGetValue(strField, v)
        Return v
    End Function

    ''' <summary>The value as text; OutputFormat applies to numbers (strings pass as they are).</summary>
    Friend Function fncText(ByVal v As Object, ByVal strFmt As String) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return ""
        If strFmt <> "" AndAlso Not TypeOf v Is String AndAlso IsNumeric(v) Then Return Format(v, strFmt)
        Return CStr(v)
    End Function
End Module
