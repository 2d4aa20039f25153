''' <summary>
''' プリント範囲指定画面。項目の配置は親フォームから渡される画面定義データ
''' （gudt項目Data・gudtチェックボックス項目Data・gudtラジオボックス項目Data）で決まり、
''' 入力・キー操作はイベントで親フォームへ通知する。
''' テキストBoxのTagは項目 k の From が 2k-1、To が 2k。
''' </summary>
Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form

#Region "画面項目"
    Public CntHP As CntHP
    Public WithEvents CntFP As CntFP
    ''' <summary>
    ''' These are aliases into the mtxtFrom and mtxtTo arrays, set in InitializeComponent. Item 1 is
    ''' the store pair, 2 the year-month From, 3 the date pair, 7 the supplier pair and 14 the
    ''' report From.
    ''' </summary>
    Public txt店舗From, txt店舗To, txt日付From, txt日付To, txt仕入先From, txt仕入先To, txtレポートFrom, txt年月From As NnsTextBox.NnsTextBox
    ''' <summary>年月日の入力欄。年月の入力欄と同じコントロール。</summary>
    Public txt年月日From As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' These four combo boxes are the only entries in mcboFrom and mcboTo, at items 1 and 3. The
    ''' other slots stay Nothing, and subItem_Disp checks for that before placing them.
    ''' </summary>
    Public WithEvents cbo店舗From, cbo店舗To, cbo日付From, cbo日付To As ComboBox
    Public lbl店舗から, lbl店舗NmTo, lbl仕入先 As Label
    Public rbn1_1, rbn1_2, rbn2_1, rbn2_2 As RadioButton
    Public chk1_1, chk1_2, chk2_1 As CheckBox

    '項目 1～15 の名称・From・「～」・To
    Private mlbl項目(15) As Label
    Private mtxtFrom(15) As NnsTextBox.NnsTextBox
    Private mlblから(15) As Label
    Private mtxtTo(15) As NnsTextBox.NnsTextBox
    Private mcboFrom(15) As ComboBox
    Private mcboTo(15) As ComboBox
    'チェックボックス 1～2、ラジオボックス 1～3 の枠と各 6 項目
    Private mgbxChk(2) As GroupBox
    ''' <summary>
    ''' Jagged arrays of seven elements whose index 0 is unused. Items run from 1 to 6.
    ''' </summary>
    Private mchk(2)() As CheckBox
    Private mgbxRbn(3) As GroupBox
    Private mrbn(3)() As RadioButton
#End Region

#Region "親フォームから設定される値"
    Public PblnRbn2_Date_Syori As Boolean
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    ''' <summary>有効にするファンクションキー（1～12 は F1～F12、13～24 は Shift+F1～F12）。subFkey_Functionで反映する。</summary>
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public glngIni担当者 As Long
    Public mcnnMate As OracleConnection
    Public gobjCommDB As clsCommDB.mclsCommDB
#End Region

    ''' <summary>
    ''' KeyDown reads only this copy, so a change to Fkey takes effect only after subFkey_Function
    ''' runs.
    ''' </summary>
    Private mblnFkey(24) As Boolean          'キーボードで受け付けるファンクションキー

#Region "イベント"
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    ''' <summary>
    ''' Carries key number 1 to 24, whether it comes from the keyboard or from a click on a CntFP
    ''' key.
    ''' </summary>
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    ''' <summary>
    ''' The text-box events carry the box's Tag: 2k-1 for the From box of item k, 2k for its To box.
    ''' </summary>
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    ''' <summary>
    ''' The box events carry the item number 1 to 6 within the box, taken as Tag Mod 10.
    ''' </summary>
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
#End Region

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

#Region "Windows フォーム デザイナ"
    Private Sub InitializeComponent()
        Dim k As Integer
        Dim i As Integer
        Me.CntHP = New CntHP
        Me.CntFP = New CntFP
        Me.cbo店舗From = New ComboBox
        Me.cbo店舗To = New ComboBox
        Me.cbo日付From = New ComboBox
        Me.cbo日付To = New ComboBox
        Me.lbl店舗NmTo = New Label
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Dock = DockStyle.Top
        '
        'CntFP
        '
        Me.CntFP.Dock = DockStyle.Bottom
        '
        '項目 1～15（名称・From・～・To）
        '
        For k = 1 To 15
            mlbl項目(k) = New Label
            mlbl項目(k).Size = New Size(115, 20)
            mtxtFrom(k) = New NnsTextBox.NnsTextBox
            mtxtFrom(k).Tag = 2 * k - 1
            mlblから(k) = New Label
            mlblから(k).Text = "～"
            mlblから(k).Size = New Size(22, 20)
            mtxtTo(k) = New NnsTextBox.NnsTextBox
            mtxtTo(k).Tag = 2 * k
            For Each txt As NnsTextBox.NnsTextBox In New NnsTextBox.NnsTextBox() {mtxtFrom(k), mtxtTo(k)}
                AddHandler txt.Enter, AddressOf txt_Enter
                AddHandler txt.Leave, AddressOf txt_Leave
                AddHandler txt.TextChanged, AddressOf txt_TextChanged
                AddHandler txt.KeyPress, AddressOf txt_KeyPress
            Next
            Me.Controls.Add(mlbl項目(k))
            Me.Controls.Add(mtxtFrom(k))
            Me.Controls.Add(mlblから(k))
            Me.Controls.Add(mtxtTo(k))
        Next
        Me.txt店舗From = mtxtFrom(1)
        Me.txt店舗To = mtxtTo(1)
        Me.txt年月From = mtxtFrom(2)
        Me.txt年月日From = mtxtFrom(2)
        Me.txt日付From = mtxtFrom(3)
        Me.txt日付To = mtxtTo(3)
        Me.txt仕入先From = mtxtFrom(7)
        Me.txt仕入先To = mtxtTo(7)
        Me.txtレポートFrom = mtxtFrom(14)
        Me.lbl仕入先 = mlbl項目(7)
        Me.lbl店舗から = mlblから(1)
        '
        'cbo店舗From, cbo店舗To, cbo日付From, cbo日付To（入力欄の右の選択ボタン）
        '
        mcboFrom(1) = Me.cbo店舗From
        mcboTo(1) = Me.cbo店舗To
        mcboFrom(3) = Me.cbo日付From
        mcboTo(3) = Me.cbo日付To
        For Each cbo As ComboBox In New ComboBox() {cbo店舗From, cbo店舗To, cbo日付From, cbo日付To}
            cbo.DropDownStyle = ComboBoxStyle.DropDownList
            cbo.Size = New Size(20, 20)
            cbo.DropDownWidth = 110
            cbo.TabStop = False
            Me.Controls.Add(cbo)
        Next
        '
        'lbl店舗NmTo
        '
        Me.lbl店舗NmTo.Size = New Size(150, 20)
        Me.Controls.Add(Me.lbl店舗NmTo)
        '
        'チェックボックス・ラジオボックス（Tag は 枠番号×10＋項目番号）
        '
        For k = 1 To 2
            mgbxChk(k) = New GroupBox
            mchk(k) = New CheckBox(6) {}
            For i = 1 To 6
                mchk(k)(i) = New CheckBox
                mchk(k)(i).AutoSize = True
                mchk(k)(i).Tag = k * 10 + i
                AddHandler mchk(k)(i).CheckedChanged, AddressOf chk_CheckedChanged
                mgbxChk(k).Controls.Add(mchk(k)(i))
            Next
            Me.Controls.Add(mgbxChk(k))
        Next
        For k = 1 To 3
            mgbxRbn(k) = New GroupBox
            mrbn(k) = New RadioButton(6) {}
            For i = 1 To 6
                mrbn(k)(i) = New RadioButton
                mrbn(k)(i).AutoSize = True
                mrbn(k)(i).Tag = k * 10 + i
                AddHandler mrbn(k)(i).CheckedChanged, AddressOf rbn_CheckedChanged
                mgbxRbn(k).Controls.Add(mrbn(k)(i))
            Next
            Me.Controls.Add(mgbxRbn(k))
        Next
        Me.chk1_1 = mchk(1)(1)
        Me.chk1_2 = mchk(1)(2)
        Me.chk2_1 = mchk(2)(1)
        Me.rbn1_1 = mrbn(1)(1)
        Me.rbn1_2 = mrbn(1)(2)
        Me.rbn2_1 = mrbn(2)(1)
        Me.rbn2_2 = mrbn(2)(2)
        '
        'Frmプリント範囲
        '
        Me.ClientSize = New Size(1016, 640)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.CntFP)
        Me.FormBorderStyle = FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
#End Region

#Region "画面表示"
    Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim k As Integer

        ' Copies the module-level staff value into this form's field each time the form loads.
        glngIni担当者 = ModH0820NZYA_Main.glngIni担当者

        For k = 1 To 15
            subItem_Disp(k)
        Next
        ' Load reads gudt項目Data and both box arrays, so the parent must assign them before the
        ' form is shown. Only indexes from 1 upward are read.
        For k = 1 To 2
            subBox_Disp(mgbxChk(k), mchk(k), gudtチェックボックス項目Data(k))
        Next
        For k = 1 To 3
            subBox_Disp(mgbxRbn(k), mrbn(k), gudtラジオボックス項目Data(k))
        Next
    End Sub

    Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        ' The two events are raised in this order, so a handler of the second sees whatever the
        ' first handler left on the form.
        RaiseEvent Frmプリント範囲_ShownGo()
        RaiseEvent Frmプリント範囲_Disp_New_Go()
    End Sub

    ''' <summary>
    ''' 閉じた後は配置し直さない。この画面の上にモーダルで出した画面（メッセージ・保存ダイアログ・帳票出力画面）は
    ''' この画面を Owner に持ったまま残り、Mono ではプロセス終了時のファイナライザがフォント解放後に配置し直す。
    ''' </summary>
    Private Sub Frmプリント範囲_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' SuspendLayout is never followed by ResumeLayout here, so layout stays suspended from
        ' this point on.
        Me.SuspendLayout()
    End Sub

    ''' <summary>
    ''' 項目 k の名称・From・To（ToTxtFlag=1 のとき）を画面定義の位置に置き、初期値をセットする
    ''' </summary>
    Private Sub subItem_Disp(ByVal k As Integer)
        Dim x As Integer
        Dim blnUse As Boolean
        Dim blnTo As Boolean

        With gudt項目Data(k)
            ' An item is shown only when its flag is exactly 1. The To side also needs ToTxtFlag
            ' 1, so a To flag set without the item flag stays hidden.
            blnUse = (.mintFlag = 1)
            blnTo = blnUse AndAlso .mintToTxtFlag = 1

            mlbl項目(k).Text = RTrim(.mstrName)
            ' The name label sits 120 px left of the From box. It is 115 px wide, which leaves a 5
            ' px gap, and 3 px lower to line up with the text.
            mlbl項目(k).Location = New Point(.mintPosX - 120, .mintPosY + 3)
            mlbl項目(k).Visible = blnUse

            mtxtFrom(k).MaxLength = .mintNnsMaxByte
            mtxtTo(k).MaxLength = .mintNnsMaxByte
            ' Width is 10 px per allowed character plus 10, so a maximum of 5 gives 60 px. The To
            ' box copies that size.
            mtxtFrom(k).Size = New Size(.mintNnsMaxByte * 10 + 10, 20)
            mtxtTo(k).Size = mtxtFrom(k).Size
            mtxtFrom(k).Location = New Point(.mintPosX, .mintPosY)
            ' From and To tab stops interleave. Index 3 gives From 6 and To 7, so Tab visits From,
            ' then To, then the next item.
            mtxtFrom(k).TabIndex = .mintIndex * 2          '画面定義の Index 順
            mtxtTo(k).TabIndex = .mintIndex * 2 + 1
            mtxtFrom(k).Visible = blnUse
            ' x tracks the right edge of the last placed control. With PosX 200 and width 60, From
            ' ends at 260, a combo ends at 280, 「～」 goes at 284 and To at 308.
            x = mtxtFrom(k).Right
            If mcboFrom(k) IsNot Nothing Then
                mcboFrom(k).Location = New Point(x, .mintPosY)
                mcboFrom(k).Visible = blnUse
                x = mcboFrom(k).Right
            End If
            mlblから(k).Location = New Point(x + 4, .mintPosY + 3)
            mlblから(k).Visible = blnTo
            mtxtTo(k).Location = New Point(x + 28, .mintPosY)
            mtxtTo(k).Visible = blnTo
            x = mtxtTo(k).Right
            If mcboTo(k) IsNot Nothing Then
                mcboTo(k).Location = New Point(x, .mintPosY)
                mcboTo(k).Visible = blnTo
                x = mcboTo(k).Right
            End If
            ' Only item 1 has the store-name label, placed 4 px after the last To-side control.
            If k = 1 Then
                lbl店舗NmTo.Location = New Point(x + 4, .mintPosY + 3)
                lbl店舗NmTo.Visible = blnTo
            End If

            '初期値（年月・日付は当日）
            Select Case k
                ' Item 2 ignores mlngInitFrom and starts at the current month. Its To box is not
                ' filled.
                Case 2
                    mtxtFrom(k).Text = Today.ToString("yyyy/MM")
                Case 3
                    mtxtFrom(k).Text = Today.ToString("yyyy/MM/dd")
                    mtxtTo(k).Text = Today.ToString("yyyy/MM/dd")
                Case Else
                    ' Numeric defaults are shown as text, so a default of 0 shows "0" rather than
                    ' an empty box.
                    mtxtFrom(k).Text = CStr(.mlngInitFrom)
                    mtxtTo(k).Text = CStr(.mlngInitTo)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' チェックボックス・ラジオボックスの枠と項目を画面定義に従って表示する
    ''' </summary>
    Private Sub subBox_Disp(ByVal gbx As GroupBox, ByVal ctl() As ButtonBase, ByVal udt As udtボックス項目Data)
        With udt
            gbx.Text = RTrim(.mstrGbxNm)
            gbx.Location = New Point(.mintLocationX, .mintLocationY)
            gbx.Size = New Size(.mintSizeWidth, .mintSizeHeight)
            ' A group box is shown for any nonzero flag, while an input item needs exactly 1.
            gbx.Visible = (.mintFlag <> 0)
            ' Slots 1 to 6 are used and index 0 is skipped. The CheckBox and RadioButton arrays
            ' arrive as ButtonBase() through array covariance.
            subBoxItem_Disp(ctl(1), .mblnchkNm1Flag, .mintchkNm1_X, .mintchkNm1_Y, .mstrchkNm1, .mblnchkNm1_Chk)
            subBoxItem_Disp(ctl(2), .mblnchkNm2Flag, .mintchkNm2_X, .mintchkNm2_Y, .mstrchkNm2, .mblnchkNm2_Chk)
            subBoxItem_Disp(ctl(3), .mblnchkNm3Flag, .mintchkNm3_X, .mintchkNm3_Y, .mstrchkNm3, .mblnchkNm3_Chk)
            subBoxItem_Disp(ctl(4), .mblnchkNm4Flag, .mintchkNm4_X, .mintchkNm4_Y, .mstrchkNm4, .mblnchkNm4_Chk)
            subBoxItem_Disp(ctl(5), .mblnchkNm5Flag, .mintchkNm5_X, .mintchkNm5_Y, .mstrchkNm5, .mblnchkNm5_Chk)
            subBoxItem_Disp(ctl(6), .mblnchkNm6Flag, .mintchkNm6_X, .mintchkNm6_Y, .mstrchkNm6, .mblnchkNm6_Chk)
        End With
    End Sub

    ''' <summary>
    ''' ctl is typed as Object, so Text, Location, Visible and Checked are resolved at run time.
    ''' That works for both CheckBox and RadioButton. Setting Checked to a new value raises
    ''' CheckedChanged, so Load already sends Chk and Rbn events to the parent.
    ''' </summary>
    Private Sub subBoxItem_Disp(ByVal ctl As Object, ByVal blnFlag As Boolean, ByVal intX As Integer, ByVal intY As Integer, ByVal strNm As String, ByVal blnChk As Boolean)
        ctl.Text = RTrim(strNm)
        ctl.Location = New Point(intX, intY)
        ctl.Visible = blnFlag
        ctl.Checked = blnChk
    End Sub
#End Region

#Region "ファンクションキー"
    ''' <summary>
    ''' Fkey の設定をキーボードのファンクションキーに反映する
    ''' </summary>
    Public Sub subFkey_Function()
        ' Copies all 25 entries. KeyDown never produces 0, so index 0 is never tested.
        Array.Copy(Fkey, mblnFkey, mblnFkey.Length)
    End Sub

    Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Dim intKey As Integer

        ' KeyPreview, set in InitializeComponent, lets the form see function keys while a text box
        ' has focus.
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            ' Keys.F1 to F12 are consecutive codes, so F3 gives 3 and Shift+F3 gives 15.
            intKey = e.KeyCode - Keys.F1 + 1
            If e.Shift Then intKey += 12
            ' A key whose entry is False is left unhandled and raises nothing.
            If mblnFkey(intKey) Then
                e.Handled = True
                RaiseEvent Frmプリント範囲_Out(intKey)
            End If
        End If
    End Sub

    Private Sub CntFP_cntFP_KeyClick(ByVal intKey As Integer) Handles CntFP.cntFP_KeyClick
        ' Clicks do not check mblnFkey. Whether a key label can be clicked depends only on CntFP's
        ' own mcntFPintF_FUNC setting.
        RaiseEvent Frmプリント範囲_Out(intKey)
    End Sub
#End Region

#Region "入力項目イベント"
    Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
        ' (Tag+1)\2 turns a Tag back into an item number, so From 5 and To 6 both map to item 3.
        ' That item's Memo1 becomes the guide message.
        CntFP.mcntFPstrMsg = RTrim(gudt項目Data((CInt(sender.Tag) + 1) \ 2).mstrMemo1)
        CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
        ' The message is cleared before Lost is raised, so a handler that sets a message during
        ' Lost keeps it.
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        ' Lost carries the raw Tag, odd for From and even for To, not the item number.
        RaiseEvent Frmプリント範囲_Lost(CInt(sender.Tag))
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Frmプリント範囲_Txtchg(CInt(sender.Tag))
    End Sub

    Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Raised for each key press. The key event args are not passed on, so the handler cannot
        ' cancel the keystroke.
        RaiseEvent Frmプリント範囲_TxtIn(CInt(sender.Tag))
    End Sub

    Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intTag As Integer = CInt(sender.Tag)
        ' Tag \ 10 selects the box and Tag Mod 10 the item, so Tag 23 means box 2, item 3.
        Select Case intTag \ 10
            Case 1
                RaiseEvent Frmプリント範囲_Chk1Chg(intTag Mod 10)
            Case 2
                RaiseEvent Frmプリント範囲_Chk2chg(intTag Mod 10)
        End Select
    End Sub

    Private Sub rbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim intTag As Integer = CInt(sender.Tag)
        ' A selection change fires CheckedChanged on the button turning off and on the one turning
        ' on. Only the one that becomes checked is reported.
        If Not sender.Checked Then Exit Sub
        Select Case intTag \ 10
            Case 1
                RaiseEvent Frmプリント範囲_Rbn1Chg(intTag Mod 10)
            Case 2
                RaiseEvent Frmプリント範囲_Rbn2Chg(intTag Mod 10)
            Case 3
                RaiseEvent Frmプリント範囲_Rbn3Chg(intTag Mod 10)
        End Select
    End Sub
#End Region

#Region "選択ボタン"
    ''' <summary>
    ''' 日付：入力欄の日付（日付でなければ当日）の月の日付を一覧にする
    ''' </summary>
    Private Sub cbo日付_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cbo日付From.DropDown, cbo日付To.DropDown
        Dim cbo As ComboBox = DirectCast(sender, ComboBox)
        ' Chooses the date box that belongs to this combo.
        Dim txt As TextBox = If(cbo Is cbo日付From, txt日付From, txt日付To)
        ' Text that is not a date falls back to today. The next step keeps only the year and
        ' month.
        Dim dtm As Date = If(IsDate(txt.Text), CDate(txt.Text), Today)
        Dim i As Integer

        ' The list is rebuilt from day 1 on each drop-down, so a 30-day month gives the 1st
        ' through the 30th.
        dtm = New Date(dtm.Year, dtm.Month, 1)
        cbo.Items.Clear()
        For i = 0 To Date.DaysInMonth(dtm.Year, dtm.Month) - 1
            cbo.Items.Add(dtm.AddDays(i).ToString("yyyy/MM/dd"))
        Next
    End Sub

    ''' <summary>
    ''' 店舗：店舗マスターの店舗コードを一覧にする
    ''' </summary>
    Private Sub cbo店舗_DropDown(ByVal sender As Object, ByVal e As EventArgs) Handles cbo店舗From.DropDown, cbo店舗To.DropDown
        Dim cbo As ComboBox = DirectCast(sender, ComboBox)

        ' The list is filled only while empty, so it is loaded once and then reused. With no open
        ' connection it stays empty, and the next drop-down tries again.
        If cbo.Items.Count > 0 OrElse mcnnMate Is Nothing OrElse mcnnMate.State <> ConnectionState.Open Then Exit Sub
        Using cmd As New OracleCommand("SELECT CD FROM TENPO WHERE KAISYA = :KAISYA ORDER BY CD", mcnnMate)
            cmd.Parameters.Add(":KAISYA", gintIni会社)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    ' Format "0" writes each code as a plain integer with no padding or decimals.
                    cbo.Items.Add(Format(rdr("CD"), "0"))
                End While
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' 選んだ値を左の入力欄へ入れる
    ''' </summary>
    Private Sub cbo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cbo店舗From.SelectionChangeCommitted, cbo店舗To.SelectionChangeCommitted, cbo日付From.SelectionChangeCommitted, cbo日付To.SelectionChangeCommitted
        ' The nested Ifs map each combo to its text box. Any other sender falls through to
        ' txt日付To.
        Dim txt As TextBox = If(sender Is cbo店舗From, txt店舗From, If(sender Is cbo店舗To, txt店舗To, If(sender Is cbo日付From, txt日付From, txt日付To)))
        ' SelectionChangeCommitted fires only on a user's choice. Setting Text raises TextChanged,
        ' so the parent also receives a Txtchg for that box.
        txt.Text = CStr(DirectCast(sender, ComboBox).SelectedItem)
    End Sub
#End Region

End Class
