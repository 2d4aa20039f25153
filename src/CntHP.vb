''' <summary>
''' ヘッダー部ユーザーコントロール（タイトル・機能ＩＤ・バージョン・店舗・端末・担当者・プリンター）
''' </summary>
Public Class CntHP
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' 表示値：0 タイトル、1 機能ＩＤ、2 バージョン、3/4 店舗、5/6 端末、7/8 担当者、11 プリンター
    ''' </summary>
    Public mcntHP_NAME(11) As String

    Friend lblTitle As Label
    Friend lblPGMID As Label
    Friend lblInfo As Label
    Friend lblPrinter As Label

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Windows フォーム デザイナ"
    Private Sub InitializeComponent()
        Me.lblTitle = New Label
        Me.lblPGMID = New Label
        Me.lblInfo = New Label
        Me.lblPrinter = New Label
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New Font(Me.Font.FontFamily, 16.0!, FontStyle.Bold)
        Me.lblTitle.Location = New Point(200, 8)
        Me.lblTitle.Size = New Size(600, 32)
        Me.lblTitle.TextAlign = ContentAlignment.MiddleCenter
        '
        'lblPGMID
        '
        Me.lblPGMID.Location = New Point(8, 8)
        Me.lblPGMID.Size = New Size(190, 20)
        '
        'lblInfo
        '
        Me.lblInfo.Location = New Point(8, 56)
        Me.lblInfo.Size = New Size(600, 20)
        '
        'lblPrinter
        '
        Me.lblPrinter.Location = New Point(620, 56)
        Me.lblPrinter.Size = New Size(380, 20)
        Me.lblPrinter.TextAlign = ContentAlignment.TopRight
        '
        'CntHP
        '
        Me.BackColor = Color.LightSteelBlue
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblPGMID)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblPrinter)
        Me.Size = New Size(1016, 84)
        Me.ResumeLayout(False)
    End Sub
#End Region

    ''' <summary>
    ''' 表示値をクリアする
    ''' </summary>
    Public Sub mcntHP_Init()
        ' Sets all twelve entries to Nothing. The labels keep their text until mcntHP_Disp runs.
        Array.Clear(mcntHP_NAME, 0, mcntHP_NAME.Length)
    End Sub

    ''' <summary>
    ''' 表示値を画面に表示する
    ''' </summary>
    Public Sub mcntHP_Disp()
        lblTitle.Text = mcntHP_NAME(0)
        lblPGMID.Text = mcntHP_NAME(1) & "  " & mcntHP_NAME(2)
        ' The entries in each pair, such as 3 and 4, are joined with no separator, and the pairs
        ' are four blanks apart. Indexes 9 and 10 are not displayed.
        lblInfo.Text = mcntHP_NAME(3) & mcntHP_NAME(4) & "    " & mcntHP_NAME(5) & mcntHP_NAME(6) & "    " & mcntHP_NAME(7) & mcntHP_NAME(8)
        lblPrinter.Text = mcntHP_NAME(11)
    End Sub

End Class
