Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Viewer.Win

''' <summary>
''' 帳票出力画面。gintPrintType 1：プレビュー（閉じるまで表示）、2：直接印刷、3：ＰＤＦ出力
''' （ファイルは subPDFFile_Out で選ばれた gobjCommDB.mstrCSV_Write_File_Name）。
''' 新手法（gJikkouK = "1"）は gdtbPrint、旧環境は SIIRE_NZY_PRINT を帳票にする。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The viewer displays the generated document only when gintPrintType is 1.
    ''' </summary>
    Friend WithEvents Viewer1 As Viewer

    Private Sub InitializeComponent()
        Me.Viewer1 = New Viewer
        Me.SuspendLayout()
        '
        'Viewer1
        '
        Me.Viewer1.Dock = DockStyle.Fill
        Me.Viewer1.Name = "Viewer1"
        '
        'mFrmRptPrint
        '
        Me.ClientSize = New Size(1180, 840)
        Me.Controls.Add(Me.Viewer1)
        Me.Name = "mFrmRptPrint"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "帳票出力"
        Me.ResumeLayout(False)
    End Sub
#End Region

    ''' <summary>
    ''' Before this form is shown, gHeaderTitle, gJikkouK, gintPrintType, gdtbPrint and gobjCommDB
    ''' must already be set.
    ''' </summary>
    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim rpt As New rptH0820NZY

        Me.Text = gHeaderTitle
        If Trim(gJikkouK) = "1" Then
            rpt.DataSource = gdtbPrint
        Else
            rpt.DataSource = fncPrintTable_Get()
        End If
        ' Run builds all pages before the output is chosen, so every branch works on the finished
        ' Document.
        rpt.Run()

        ' For any other value nothing is output and the empty viewer is shown. Cases 2 and 3 set
        ' DialogResult, which closes a form shown with ShowDialog.
        Select Case gintPrintType
            Case 1      'プレビュー
                Viewer1.Document = rpt.Document
            Case 2      '直接印刷（既定のプリンター）
                rpt.Document.Print()
                Me.DialogResult = DialogResult.OK
            Case 3      'ＰＤＦ出力
                Dim objPdf As New PdfExport
                ' The file must already have been chosen. The export replaces the empty file that
                ' pfcCSV_Write_Main created.
                objPdf.Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub

    ''' <summary>印刷ワーク SIIRE_NZY_PRINT を読む（並びは InsertPrintTable と同じくコード順または名称順）</summary>
    Private Function fncPrintTable_Get() As DataTable
        Dim dtb As New DataTable
        Dim strSQL As String = "SELECT * FROM SIIRE_NZY_PRINT "

        ' The sort follows the first option button of the print range form: code order when it is
        ' checked, name order otherwise.
        If gFrmプリント範囲.rbn1_1.Checked = True Then
            strSQL &= "ORDER BY SIIRE "
        Else
            strSQL &= "ORDER BY NM, SIME "
        End If
        ' The result is ignored. On failure the report prints whatever rows were loaded, possibly
        ' none.
        gobjTenpo.pfcSQL_DataTable_EXEC(strSQL, dtb)
        Return dtb
    End Function

End Class
