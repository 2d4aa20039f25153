Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel

''' <summary>
''' 仕入先別税率別集計表（仕入買掛チェックリスト）の帳票。A4 横。
''' DataSource は gdtbPrint（新手法）または SIIRE_NZY_PRINT を読んだ表（旧環境）。
''' 1 仕入先 2 行：上段が対象額、下段が税額。
''' </summary>
Public Class rptH0820NZY
    Inherits GrapeCity.ActiveReports.SectionReport

    ''' <summary>金額列（列名の頭）：前月分 Z1/Z2、今月分 Z1/Z2、計 Z1/Z2、合計</summary>
    Private ReadOnly mstr金額列() As String = {"BEF_Z1", "BEF_Z2", "AFT_Z1", "AFT_Z2", "ZGK_Z1", "ZGK_Z2", "SGK_ZS"}

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "デザイナで生成されたコード"
    Private WithEvents PageHeader As PageHeader
    Private WithEvents Detail As Detail
    Private WithEvents PageFooter As PageFooter
    Private lblTitle As Label
    Private lbl条件 As Label
    ''' <summary>
    ''' Each array has seven elements, one per mstr金額列 entry. The detail boxes bind to names such as
    ''' "BEF_Z1_TAISYO" and "BEF_Z1_ZEIGAK".
    ''' </summary>
    Private lbl対象(6) As Label
    Private lbl税額(6) As Label
    Private txt対象(6) As TextBox
    Private txt税額(6) As TextBox
    Private lblPage As Label

    Private Sub InitializeComponent()
        Const C_金額X As Single = 3.95F     '金額列の左端
        Const C_金額W As Single = 0.98F     '金額列の幅
        Const C_全幅 As Single = 10.89F     '印字幅（A4 横 - 余白）

        Me.PageHeader = New PageHeader
        Me.Detail = New Detail
        Me.PageFooter = New PageFooter
        Me.PageSettings.Orientation = PageOrientation.Landscape
        '
        'PageHeader
        '
        Me.lblTitle = New Label With {.Location = New PointF(0, 0), .Size = New SizeF(C_全幅, 0.3F),
                                      .Font = New Font("IPAGothic", 14.0F, FontStyle.Bold), .Alignment = TextAlignment.Center}
        Me.lbl条件 = New Label With {.Location = New PointF(0, 0.36F), .Size = New SizeF(C_全幅, 0.2F)}
        Me.PageHeader.Height = 1.26F
        Me.PageHeader.Controls.AddRange(New ARControl() {
            Me.lblTitle, Me.lbl条件,
            New Line With {.Location = New PointF(0, 0.6F), .Size = New SizeF(C_全幅, 0)},
            New Label With {.Text = "仕入先", .Location = New PointF(0, 0.85F), .Size = New SizeF(0.55F, 0.18F)},
            New Label With {.Text = "仕入先名", .Location = New PointF(0.6F, 0.85F), .Size = New SizeF(1.9F, 0.18F)},
            New Label With {.Text = "締日", .Location = New PointF(2.5F, 0.85F), .Size = New SizeF(0.35F, 0.18F), .Alignment = TextAlignment.Center},
            New Label With {.Text = "期間", .Location = New PointF(2.9F, 0.85F), .Size = New SizeF(1.0F, 0.18F), .Alignment = TextAlignment.Center},
            New Label With {.Text = "前月分", .Location = New PointF(C_金額X, 0.65F), .Size = New SizeF(C_金額W * 2, 0.18F), .Alignment = TextAlignment.Center},
            New Label With {.Text = "今月分", .Location = New PointF(C_金額X + C_金額W * 2, 0.65F), .Size = New SizeF(C_金額W * 2, 0.18F), .Alignment = TextAlignment.Center},
            New Label With {.Text = "計", .Location = New PointF(C_金額X + C_金額W * 4, 0.65F), .Size = New SizeF(C_金額W * 2, 0.18F), .Alignment = TextAlignment.Center},
            New Label With {.Text = "合計", .Location = New PointF(C_金額X + C_金額W * 6, 0.65F), .Size = New SizeF(C_金額W, 0.18F), .Alignment = TextAlignment.Center},
            New Line With {.Location = New PointF(0, 1.24F), .Size = New SizeF(C_全幅, 0)}})
        '
        'Detail（上段 対象額、下段 税額）
        '
        Me.Detail.Height = 0.42F
        Me.Detail.Controls.AddRange(New ARControl() {
            New TextBox With {.DataField = "SIIRE", .Location = New PointF(0, 0.03F), .Size = New SizeF(0.55F, 0.18F)},
            New TextBox With {.DataField = "NM", .Location = New PointF(0.6F, 0.03F), .Size = New SizeF(1.9F, 0.18F)},
            New TextBox With {.DataField = "SIME", .Location = New PointF(2.5F, 0.03F), .Size = New SizeF(0.35F, 0.18F), .Alignment = TextAlignment.Center},
            New TextBox With {.DataField = "KIKAN", .Location = New PointF(2.9F, 0.03F), .Size = New SizeF(1.0F, 0.18F), .Alignment = TextAlignment.Center},
            New Line With {.Location = New PointF(0, 0.41F), .Size = New SizeF(C_全幅, 0)}})
        For i As Integer = 0 To 6
            Me.lbl対象(i) = New Label With {.Location = New PointF(C_金額X + C_金額W * i, 0.85F), .Size = New SizeF(C_金額W - 0.03F, 0.18F), .Alignment = TextAlignment.Right}
            Me.lbl税額(i) = New Label With {.Location = New PointF(C_金額X + C_金額W * i, 1.03F), .Size = New SizeF(C_金額W - 0.03F, 0.18F), .Alignment = TextAlignment.Right}
            Me.txt対象(i) = New TextBox With {.DataField = mstr金額列(i) & "_TAISYO", .OutputFormat = "#,##0", .Location = New PointF(C_金額X + C_金額W * i, 0.03F),
                                            .Size = New SizeF(C_金額W - 0.03F, 0.18F), .Alignment = TextAlignment.Right}
            Me.txt税額(i) = New TextBox With {.DataField = mstr金額列(i) & "_ZEIGAK", .OutputFormat = "#,##0", .Location = New PointF(C_金額X + C_金額W * i, 0.21F),
                                            .Size = New SizeF(C_金額W - 0.03F, 0.18F), .Alignment = TextAlignment.Right}
            Me.PageHeader.Controls.Add(Me.lbl対象(i))
            Me.PageHeader.Controls.Add(Me.lbl税額(i))
            Me.Detail.Controls.Add(Me.txt対象(i))
            Me.Detail.Controls.Add(Me.txt税額(i))
        Next
        '
        'PageFooter
        '
        Me.lblPage = New Label With {.Text = "{PageNumber} / {PageCount} 頁", .Location = New PointF(0, 0.1F), .Size = New SizeF(C_全幅, 0.2F), .Alignment = TextAlignment.Center}
        Me.PageFooter.Height = 0.3F
        Me.PageFooter.Controls.Add(Me.lblPage)

        Me.Sections.Add(Me.PageHeader)
        Me.Sections.Add(Me.Detail)
        Me.Sections.Add(Me.PageFooter)
    End Sub
#End Region

    ''' <summary>
    ''' 見出し：タイトル、抽出条件、税率別の項目名。
    ''' 旧環境は SIIRE_NZY_PRINT の先頭行の条件列・項目名列（Z1 が ZEIRITU2、Z2 が ZEIRITU1 の項目名）、
    ''' 新手法は画面の期間・締日と税率（Z1 が gdecTaxRate2、Z2 が gdecTaxRate1 の額）。
    ''' </summary>
    Private Sub rptH0820NZY_ReportStart(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ReportStart
        ' Index 0 labels the Z1 columns, index 1 the Z2 columns, and index 2 the 合計 column.
        Dim str対象(2), str税額(2) As String    '0:Z1 1:Z2 2:合計
        Dim dtb As DataTable = DirectCast(Me.DataSource, DataTable)

        lblTitle.Text = gHeaderTitle
        If Trim(gJikkouK) = "1" Then
            With gFrmプリント範囲
                lbl条件.Text = "期間：" & .txt日付From.Text & "～" & .txt日付To.Text & "　締日：" & .txtレポートFrom.Text
            End With
            ' "0.##" drops trailing zeros: 10 becomes "10%" and 8.5 becomes "8.5%".
            Dim str率1 As String = Format(gdecTaxRate2, "0.##") & "%"
            Dim str率2 As String = Format(gdecTaxRate1, "0.##") & "%"
            str対象(0) = "対象(" & str率1 & ")" : str税額(0) = "税額(" & str率1 & ")"
            str対象(1) = "対象(" & str率2 & ")" : str税額(1) = "税額(" & str率2 & ")"
            str対象(2) = "対象(" & str率1 & "+" & str率2 & ")" : str税額(2) = "税額(" & str率1 & "+" & str率2 & ")"
        ElseIf dtb.Rows.Count > 0 Then
            Dim r As DataRow = dtb.Rows(0)
            lbl条件.Text = r("TARGET_YM").ToString & r("BASE_DATE").ToString &
                           "　店舗：" & r("TENPO_FROM").ToString & "～" & r("TENPO_TO").ToString &
                           "　仕入先：" & r("SIIRE_FROM").ToString & "～" & r("SIIRE_TO").ToString &
                           "　締日：" & r("SIME_DATE").ToString
            str対象(0) = r("TAI_ZEIRITU2").ToString : str税額(0) = r("ZEI_ZEIRITU2").ToString
            str対象(1) = r("TAI_ZEIRITU1").ToString : str税額(1) = r("ZEI_ZEIRITU1").ToString
            str対象(2) = r("TAI_ZEIRITUG").ToString : str税額(2) = r("ZEI_ZEIRITUG").ToString
        End If

        ' Columns 0, 2 and 4 (Z1) take text 0, columns 1, 3 and 5 (Z2) take text 1, and column 6
        ' takes text 2.
        For i As Integer = 0 To 6
            lbl対象(i).Text = str対象(If(i = 6, 2, i Mod 2))
            lbl税額(i).Text = str税額(If(i = 6, 2, i Mod 2))
        Next
    End Sub

End Class
