''' <summary>
''' ファンクションキー部ユーザーコントロール（メッセージ行・プログレスバー・ファンクションキー）
''' キー n（1～24）は F1～F12 を上段、Shift+F1～Shift+F12 を下段に並べる。
''' </summary>
Public Class CntFP
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Message text for lblMsg. It reaches the screen only when cntsubFP_Disp(5) is called.
    ''' </summary>
    Public mcntFPstrMsg As String
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    ''' <summary>(0) ステップ数、(1) 現在ステップ</summary>
    Public mcntFPintPbar(1) As Integer

    ''' <summary>表示中のキーがクリックされた（引数はキー番号 1～24）</summary>
    Public Event cntFP_KeyClick(ByVal intKey As Integer)

    Friend lblMsg As Label
    Friend pbrStep As ProgressBar
    ''' <summary>
    ''' Holds key labels 1 to 24, with index 0 unused. Each Tag holds the key number. Key 13 is
    ''' placed at x = 4 + ((13-1) Mod 12)*84 = 4 and y = 34 + ((13-1)\12)*44 = 78, the first slot of
    ''' the lower row.
    ''' </summary>
    Private mlblKey(24) As Label

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Windows フォーム デザイナ"
    Private Sub InitializeComponent()
        Dim i As Integer
        Me.lblMsg = New Label
        Me.pbrStep = New ProgressBar
        Me.SuspendLayout()
        '
        'lblMsg
        '
        Me.lblMsg.BorderStyle = BorderStyle.Fixed3D
        Me.lblMsg.BackColor = Color.White
        Me.lblMsg.Location = New Point(4, 4)
        Me.lblMsg.Size = New Size(800, 24)
        Me.lblMsg.TextAlign = ContentAlignment.MiddleLeft
        '
        'pbrStep
        '
        Me.pbrStep.Location = New Point(812, 4)
        Me.pbrStep.Size = New Size(200, 24)
        '
        'lblKey1～24
        '
        For i = 1 To 24
            mlblKey(i) = New Label
            mlblKey(i).BorderStyle = BorderStyle.FixedSingle
            mlblKey(i).Location = New Point(4 + ((i - 1) Mod 12) * 84, 34 + ((i - 1) \ 12) * 44)
            mlblKey(i).Size = New Size(80, 40)
            mlblKey(i).Tag = i
            mlblKey(i).TextAlign = ContentAlignment.MiddleCenter
            mlblKey(i).Visible = False
            AddHandler mlblKey(i).Click, AddressOf lblKey_Click
            Me.Controls.Add(mlblKey(i))
        Next
        '
        'CntFP
        '
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.pbrStep)
        Me.Size = New Size(1016, 122)
        Me.ResumeLayout(False)
    End Sub
#End Region

    ''' <summary>
    ''' 設定値を初期状態に戻す
    ''' </summary>
    Public Sub mcntFP_Init()
        Dim i As Integer
        mcntFPstrMsg = ""
        For i = 0 To 24
            mcntFPintF_FUNC(i) = False
            mcntFPstrL_NAME(i) = ""
            mcntFPstrB_NAME(i) = ""
            mcntFPcolBColor(i) = SystemColors.Control
            mcntFPcolFColor(i) = SystemColors.ControlText
        Next
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
        ' Pushes the cleared values to the keys, the message and the progress bar. Without these
        ' calls, the screen keeps its old text until the next display call.
        cntsubFP_Disp(1)
        cntsubFP_Disp(5)
        cntsubFP_Disp(6)
    End Sub

    ''' <summary>
    ''' 表示処理　1:ファンクションキー　5:メッセージ　6:プログレスバー
    ''' </summary>
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        Dim i As Integer
        Select Case intMode
            Case 1
                For i = 1 To 24
                    mlblKey(i).Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                    mlblKey(i).BackColor = mcntFPcolBColor(i)
                    mlblKey(i).ForeColor = mcntFPcolFColor(i)
                    ' A key with a name set stays hidden unless its mcntFPintF_FUNC entry is True.
                    mlblKey(i).Visible = mcntFPintF_FUNC(i)
                Next
            Case 5
                lblMsg.Text = mcntFPstrMsg
            Case 6
                ' Maximum is set before Value, so the capped value that follows stays in range.
                pbrStep.Maximum = mcntFPintPbar(0)
                ' Value is capped at Maximum, so a current step of 7 with 5 steps shows 5.
                pbrStep.Value = Math.Min(mcntFPintPbar(1), mcntFPintPbar(0))
        End Select
    End Sub

    Private Sub lblKey_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent cntFP_KeyClick(CInt(DirectCast(sender, Label).Tag))
    End Sub

End Class
