' Stand-in for the GrapeCity ActiveReports report library (not served here): sections and their controls.
' Only what the program's report (rptH0820NZY) uses. Location and Size are in inches from the section's top left.
Imports GrapeCity.ActiveReports.Document.Section

Namespace GrapeCity.ActiveReports.SectionReportModel

    ''' <summary>文字の横位置</summary>
    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    ''' <summary>セクション：高さとコントロール</summary>
    Public MustInherit Class Section
        ''' <summary>
        ''' The height is fixed, so a section here never grows or shrinks with its content, unlike
        ''' ActiveReports sections with CanGrow or CanShrink.
        ''' </summary>
        Public Height As Single
        Public ReadOnly Controls As New List(Of ARControl)

        ''' <summary>コントロールを (x, y) を左上としてページに置く（row は明細の行、他は Nothing）</summary>
        Friend Sub subLayout(ByVal pg As Page, ByVal x As Single, ByVal y As Single, ByVal row As DataRow)
            For Each ctl As ARControl In Controls
                ctl.subLayout(pg, x, y, row)
            Next
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    ''' <summary>コントロールの共通部</summary>
    Public MustInherit Class ARControl
        Public Location As PointF
        Public Size As SizeF

        Friend MustOverride Sub subLayout(ByVal pg As Page, ByVal x As Single, ByVal y As Single, ByVal row As DataRow)

        Protected Function fncBounds(ByVal x As Single, ByVal y As Single) As RectangleF
            Return New RectangleF(x + Location.X, y + Location.Y, Size.Width, Size.Height)
        End Function
    End Class

    ''' <summary>固定の文字</summary>
    Public Class Label
        Inherits ARControl
        Public Text As String = ""
        Public Font As New Font("IPAGothic", 9.0F)
        Public Alignment As TextAlignment = TextAlignment.Left

        ''' <summary>置く文字</summary>
        Protected Overridable Function fncText(ByVal row As DataRow) As String
            Return Text
        End Function

        Friend Overrides Sub subLayout(ByVal pg As Page, ByVal x As Single, ByVal y As Single, ByVal row As DataRow)
            Dim strText As String = fncText(row).Replace("{PageNumber}", CStr(pg.Number))
            pg.Items.Add(New PageItem With {.Text = strText, .Bounds = fncBounds(x, y), .Font = Font, .Alignment = Alignment})
        End Sub
    End Class

    ''' <summary>DataField の列の値（OutputFormat で書式化）、DataField が無ければ Text</summary>
    Public Class TextBox
        Inherits Label
        Public DataField As String = ""
        Public OutputFormat As String = ""

        Protected Overrides Function fncText(ByVal row As DataRow) As String
            If DataField = "" OrElse row Is Nothing Then Return Text
            Dim objValue As Object = row(DataField)
            If IsDBNull(objValue) Then Return ""
            If OutputFormat = "" Then Return objValue.ToString()
            Return Format(objValue, OutputFormat)
        End Function
    End Class

    ''' <summary>罫線：Location から Location + Size まで</summary>
    Public Class Line
        Inherits ARControl

        Friend Overrides Sub subLayout(ByVal pg As Page, ByVal x As Single, ByVal y As Single, ByVal row As DataRow)
            pg.Items.Add(New PageItem With {.Bounds = fncBounds(x, y)})
        End Sub
    End Class

End Namespace
