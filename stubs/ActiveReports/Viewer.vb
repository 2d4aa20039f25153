' Stand-in for the GrapeCity ActiveReports report library (not served here): the preview control.
' Only what mFrmRptPrint uses: the pages of a document drawn one under another, scrolled with the scroll bars.
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Document.Section

Namespace GrapeCity.ActiveReports.Viewer.Win

    Public Class Viewer
        Inherits UserControl

        Private Const C_間隔 As Integer = 10      'ページの間隔（ピクセル）
        Private mdoc As SectionDocument

        ''' <summary>
        ''' Only scroll bars are given, with no toolbar, zoom or page navigation as in the
        ''' ActiveReports viewer, and pages are always drawn at 96 pixels an inch.
        ''' </summary>
        Public Sub New()
            AutoScroll = True
            DoubleBuffered = True
            BackColor = Color.Gray
        End Sub

        ''' <summary>表示する帳票</summary>
        Public Property Document As SectionDocument
            Get
                Return mdoc
            End Get
            Set(ByVal value As SectionDocument)
                mdoc = value
                Dim intW As Integer = 0
                Dim intH As Integer = C_間隔
                For Each pg As Page In mdoc.Pages
                    intW = Math.Max(intW, CInt(pg.Width * 96) + C_間隔 * 2)
                    intH += CInt(pg.Height * 96) + C_間隔
                Next
                AutoScrollMinSize = New Size(intW, intH)
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mdoc Is Nothing Then Exit Sub
            Dim g As Graphics = e.Graphics
            Dim intY As Integer = AutoScrollPosition.Y + C_間隔
            For Each pg As Page In mdoc.Pages
                Dim rc As New Rectangle(AutoScrollPosition.X + C_間隔, intY, CInt(pg.Width * 96), CInt(pg.Height * 96))
                g.FillRectangle(Brushes.White, rc)
                Call New GdiPagePainter(g, 96 / 72.0F, rc.Location).subDrawPage(pg)
                intY += rc.Height + C_間隔
            Next
        End Sub

        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            MyBase.OnScroll(se)
            Invalidate()
        End Sub
    End Class

End Namespace
