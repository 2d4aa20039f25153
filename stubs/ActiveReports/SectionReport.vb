' Stand-in for the GrapeCity ActiveReports report library (not served here): the section report.
' Only what the program's report (rptH0820NZY) and mFrmRptPrint call. Positions and sizes are in inches.
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.SectionReportModel

Namespace GrapeCity.ActiveReports

    ''' <summary>用紙の向き</summary>
    Public Enum PageOrientation
        Portrait
        Landscape
    End Enum

    ''' <summary>用紙設定（A4、余白は四辺共通、インチ）</summary>
    Public Class PageSettings
        Public Orientation As PageOrientation = PageOrientation.Portrait
        Public Margin As Single = 0.4F
    End Class

    ''' <summary>
    ''' セクションレポート：Run で DataSource（DataTable の DefaultView 順）の行をページに割り付け、
    ''' 結果を Document に置く。ページヘッダ・フッタは毎ページ、明細は 1 行に 1 つ。
    ''' セクション・コントロールの文字列中の {PageNumber} / {PageCount} はページ番号 / 総ページ数になる。
    ''' </summary>
    Public Class SectionReport
        Public ReadOnly Sections As New List(Of Section)
        Public ReadOnly PageSettings As New PageSettings
        Public ReadOnly Document As New SectionDocument
        Public DataSource As Object

        ''' <summary>割り付けの前に起きる（見出しの文字をここで決める）</summary>
        Public Event ReportStart As EventHandler

        Public Sub Run()
            Dim hdr As Section = Nothing
            Dim dtl As Section = Nothing
            Dim ftr As Section = Nothing
            Dim pg As Page = Nothing
            Dim sngY As Single = 0

            RaiseEvent ReportStart(Me, EventArgs.Empty)
            ' Only page header, detail and page footer sections take part, and where a type
            ' appears twice the later one wins. ActiveReports also lays out report and group
            ' sections.
            For Each sec As Section In Sections
                If TypeOf sec Is PageHeader Then hdr = sec
                If TypeOf sec Is Detail Then dtl = sec
                If TypeOf sec Is PageFooter Then ftr = sec
            Next

            Document.Pages.Clear()
            ' DataSource must be a DataTable, since any other object fails this cast, and rows
            ' follow its DefaultView order. ActiveReports accepts other data sources too.
            For Each drv As DataRowView In DirectCast(DataSource, DataTable).DefaultView
                If pg Is Nothing OrElse sngY + dtl.Height > fncBodyBottom(pg, ftr) Then
                    pg = fncNewPage(hdr, ftr)
                    sngY = PageSettings.Margin + If(hdr Is Nothing, 0, hdr.Height)
                End If
                dtl.subLayout(pg, PageSettings.Margin, sngY, drv.Row)
                sngY += dtl.Height
            Next
            If pg Is Nothing Then fncNewPage(hdr, ftr)

            '総ページ数
            For Each p As Page In Document.Pages
                For Each item As PageItem In p.Items
                    If item.Text IsNot Nothing Then item.Text = item.Text.Replace("{PageCount}", CStr(Document.Pages.Count))
                Next
            Next
        End Sub

        ''' <summary>ページを作りヘッダ・フッタを置く</summary>
        Private Function fncNewPage(ByVal hdr As Section, ByVal ftr As Section) As Page
            Dim pg As New Page
            pg.Number = Document.Pages.Count + 1
            '　A4（インチ）
            If PageSettings.Orientation = PageOrientation.Landscape Then
                pg.Width = 11.69F : pg.Height = 8.27F
            Else
                pg.Width = 8.27F : pg.Height = 11.69F
            End If
            If hdr IsNot Nothing Then hdr.subLayout(pg, PageSettings.Margin, PageSettings.Margin, Nothing)
            If ftr IsNot Nothing Then ftr.subLayout(pg, PageSettings.Margin, fncBodyBottom(pg, ftr), Nothing)
            Document.Pages.Add(pg)
            Return pg
        End Function

        ''' <summary>明細を置ける下端（フッタの上端）</summary>
        Private Function fncBodyBottom(ByVal pg As Page, ByVal ftr As Section) As Single
            Return pg.Height - PageSettings.Margin - If(ftr Is Nothing, 0, ftr.Height)
        End Function
    End Class

End Namespace
