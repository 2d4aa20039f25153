' Stand-in for the GrapeCity ActiveReports report library (not served here): the laid-out document,
' its pages, and the one routine that draws a page (shared by the viewer, the printer and the PDF export).
' Only what mFrmRptPrint and the report call. Page positions are in inches; painters draw in points.
Imports System.Drawing.Printing
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel

Namespace GrapeCity.ActiveReports.Document

    ''' <summary>割り付け済みの帳票</summary>
    Public Class SectionDocument
        Public ReadOnly Pages As New List(Of Page)

        Private Const C_印刷DPI As Single = 192

        ''' <summary>
        ''' 既定のプリンターへ全ページを印刷する。Mono の印刷用 Graphics は文字の位置がずれたり消えたりするため、
        ''' ページを C_印刷DPI の画像に（画面と同じ 96 DPI の描き方を拡大して）描いてから、その画像を印刷する（Graphics の単位は既定の 1/100 インチ）。
        ''' </summary>
        Public Sub Print()
            Dim intPage As Integer = 0
            Using doc As New PrintDocument
                doc.DefaultPageSettings.Landscape = Pages(0).Width > Pages(0).Height
                AddHandler doc.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim pg As Page = Pages(intPage)
                        Using bmp As New Bitmap(CInt(pg.Width * C_印刷DPI), CInt(pg.Height * C_印刷DPI))
                            Using g As Graphics = Graphics.FromImage(bmp)
                                g.Clear(Color.White)
                                g.ScaleTransform(C_印刷DPI / 96, C_印刷DPI / 96)
                                Call New GdiPagePainter(g, 96 / 72.0F, PointF.Empty).subDrawPage(pg)
                            End Using
                            e.Graphics.DrawImage(bmp, 0, 0, pg.Width * 100, pg.Height * 100)
                        End Using
                        intPage += 1
                        e.HasMorePages = intPage < Pages.Count
                    End Sub
                doc.Print()
            End Using
        End Sub
    End Class

End Namespace

Namespace GrapeCity.ActiveReports.Document.Section

    ''' <summary>1 ページ：大きさ（インチ）と置かれた文字・罫線</summary>
    Public Class Page
        Public Number As Integer
        Public Width As Single
        Public Height As Single
        Public ReadOnly Items As New List(Of PageItem)
    End Class

    ''' <summary>置かれた文字（Text が Nothing なら罫線：Bounds の左上から右下へ）</summary>
    Public Class PageItem
        Public Text As String
        Public Bounds As RectangleF
        Public Font As Font
        Public Alignment As TextAlignment
    End Class

    ''' <summary>ページを描く共通処理：インチをポイントにして DrawText / DrawLine へ渡す</summary>
    Public MustInherit Class PagePainter
        Protected MustOverride Sub DrawText(ByVal strText As String, ByVal fnt As Font, ByVal rc As RectangleF, ByVal align As TextAlignment)
        Protected MustOverride Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)

        Public Sub subDrawPage(ByVal pg As Page)
            For Each item As PageItem In pg.Items
                Dim rc As RectangleF = item.Bounds
                If item.Text Is Nothing Then
                    DrawLine(rc.Left * 72, rc.Top * 72, rc.Right * 72, rc.Bottom * 72)
                Else
                    DrawText(item.Text, item.Font, New RectangleF(rc.X * 72, rc.Y * 72, rc.Width * 72, rc.Height * 72), item.Alignment)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' System.Drawing へ描く：ポイントに sngScale を掛け ptOrigin を足して Graphics の単位（Pixel）にする。
    ''' Mono の libgdiplus は PageUnit が Pixel 以外だと文字の位置がずれるため、換算はここで行う。
    ''' </summary>
    Public Class GdiPagePainter
        Inherits PagePainter
        Private ReadOnly mg As Graphics
        Private ReadOnly msngScale As Single
        Private ReadOnly mptOrigin As PointF

        Public Sub New(ByVal g As Graphics, ByVal sngScale As Single, ByVal ptOrigin As PointF)
            mg = g
            msngScale = sngScale
            mptOrigin = ptOrigin
        End Sub

        Protected Overrides Sub DrawText(ByVal strText As String, ByVal fnt As Font, ByVal rc As RectangleF, ByVal align As TextAlignment)
            Using sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.Alignment = CType(align, StringAlignment)
                mg.DrawString(strText, fnt, Brushes.Black, New RectangleF(mptOrigin.X + rc.X * msngScale, mptOrigin.Y + rc.Y * msngScale,
                                                                          rc.Width * msngScale, rc.Height * msngScale), sf)
            End Using
        End Sub

        Protected Overrides Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            Using pen As New Pen(Color.Black, 0.5F * msngScale)
                mg.DrawLine(pen, mptOrigin.X + x1 * msngScale, mptOrigin.Y + y1 * msngScale, mptOrigin.X + x2 * msngScale, mptOrigin.Y + y2 * msngScale)
            End Using
        End Sub
    End Class

End Namespace
