' Stand-in for the GrapeCity ActiveReports report library (not served here): the PDF export.
' Writes the pages through PDFsharp 6.2.4 with Debian's IPA Gothic font (fonts-ipafont-gothic), Unicode encoding.
Imports System.IO
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace GrapeCity.ActiveReports.Export.Pdf

    Public Class PdfExport

        ''' <summary>帳票を PDF ファイルに書く</summary>
        Public Sub Export(ByVal document As SectionDocument, ByVal filePath As String)
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New IpaFontResolver
            Using pdf As New PdfDocument
                For Each pg As Page In document.Pages
                    Dim pdfPage As PdfPage = pdf.AddPage()
                    pdfPage.Width = XUnit.FromInch(pg.Width)
                    pdfPage.Height = XUnit.FromInch(pg.Height)
                    Using gfx As XGraphics = XGraphics.FromPdfPage(pdfPage)
                        Call New PdfPagePainter(gfx).subDrawPage(pg)
                    End Using
                Next
                pdf.Save(filePath)
            End Using
        End Sub
    End Class

    ''' <summary>PDFsharp の XGraphics へ描く（単位はポイント）</summary>
    Friend Class PdfPagePainter
        Inherits PagePainter
        Private ReadOnly mgfx As XGraphics

        Public Sub New(ByVal gfx As XGraphics)
            mgfx = gfx
        End Sub

        Protected Overrides Sub DrawText(ByVal strText As String, ByVal fnt As Font, ByVal rc As RectangleF, ByVal align As TextAlignment)
            ' Only the size and bold of the control's font reach the PDF, always in IPA Gothic.
            ' Its family, italic and underline are dropped, whereas ActiveReports' PDF export
            ' keeps the report's fonts.
            Dim xfnt As New XFont(IpaFontResolver.C_FAMILY, fnt.SizeInPoints, If(fnt.Bold, XFontStyleEx.Bold, XFontStyleEx.Regular),
                                  New XPdfFontOptions(PdfFontEncoding.Unicode))
            Dim fmt As XStringFormat = XStringFormats.TopLeft
            If align = TextAlignment.Center Then fmt = XStringFormats.TopCenter
            If align = TextAlignment.Right Then fmt = XStringFormats.TopRight
            mgfx.DrawString(strText, xfnt, XBrushes.Black, New XRect(rc.X, rc.Y, rc.Width, rc.Height), fmt)
        End Sub

        Protected Overrides Sub DrawLine(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            mgfx.DrawLine(New XPen(XColors.Black, 0.5), x1, y1, x2, y2)
        End Sub
    End Class

    ''' <summary>どの書体名にも IPA ゴシックのファイルを返す（太字は擬似太字）</summary>
    Friend Class IpaFontResolver
        Implements IFontResolver

        Public Const C_FAMILY As String = "IPAGothic"
        Private Const C_FILE As String = "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf"

        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(C_FAMILY, bold, italic)
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(C_FILE)
        End Function
    End Class

End Namespace
