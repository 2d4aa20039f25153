' Converts definition records, already split into string arrays, into the header, check box, radio
' box and item definition arrays of the print range form. It also sets up the store and date boxes
' when the form is shown or reset, and re-derives the date range from the year-month and
' closing-day boxes when focus leaves them. On F9 it runs a CSV export: the file dialog on
' gobjCommDB comes first, then a header line, then a title line, then the data rows. The handlers
' share gFrmプリント範囲, gobjCommDB, the reader mdrdMate1 and the last-focus tag mintBakGot_e. The CSV
' writers must run in that order, because each step runs only when the previous one succeeded.
Option Strict Off
Option Explicit On

Partial Public Class PayablesPrintForm
	Inherits System.Windows.Forms.Form
	
    'テキストBoxFrom/To用Tag定義(入力項目)の続き
    Private Const C_得意先F As Integer = 19
    ''' <summary>
    ''' Tag values for the From/To text boxes, passed to the handlers as e. Paired From and To tags
    ''' are consecutive, such as 23/24, 25/26 and 27/28. C_レポートF (27) is the tag whose leave event
    ''' recomputes the date range.
    ''' </summary>
    Private Const C_クラスF As Integer = 23
    Private Const C_委託F As Integer = 25
    Private Const C_レポートF As Integer = 27
    Private Const C_商品T As Integer = 18
    Private Const C_クラスT As Integer = 24
    Private Const C_委託T As Integer = 26
    Private Const C_レポートT As Integer = 28
    Private Const C_レジT As Integer = 30


#Region "初期処理_項目定義データの変換処理"
    ''' <summary>
    ''' Copies fields 1 to 30 into the thirty header names of entry intI; field 0 is not read.
    ''' strData must have at least 31 elements, or the access throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub


    ''' <summary>
    ''' Fields 1 to 6 give the group box flag, name, position and size. Each of the six check boxes
    ''' then takes four consecutive fields: flag, X, Y and caption, starting at fields 7, 11, 15,
    ''' 19, 23 and 27. CInt and CBool throw InvalidCastException on non-numeric text.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

            ' The flag field is a numeric string, so CBool turns "0" into False and any other
            ' number into True. A value of 2 also marks the box as initially checked. For example,
            ' "1" gives a shown but unchecked box, and "2" gives a shown and checked box. Each box
            ' is tested on its own, so several boxes can start checked.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            End If

            If CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            End If

            If CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            End If

            If CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            End If

            If CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            End If

            If CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads the same field layout as the check box definition, with each field group describing
    ''' one radio button instead of one check box.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)
            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))
            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

            ' Unlike the check box version, this is an ElseIf chain, so only the first button
            ' whose flag is 2 is preselected. If fields 11 and 19 are both "2", only button 2 gets
            ' its _Chk flag.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If

        End With
    End Sub

    ''' <summary>
    ''' Maps fields 1 to 18 onto one item definition. The initial From/To values use CLng, and the
    ''' other numeric fields use CInt. strData needs at least 19 elements.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = CInt(strData(12))
            .mlngInitFrom = CLng(strData(13))
            .mlngInitTo = CLng(strData(14))
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With
    End Sub
#End Region

#Region "txt処理＿得意先,直送先Ｆｒｏｍ with  マスター参照 onLeave処理"
    ''' <summary>
    ''' The handler receives the tag of the text box being left, and its body does nothing.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
    End Sub
#End Region


#Region "Frmプリント範囲_Shown処理"
    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲
            'フォーム見出し
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            ' The title goes into the first header name before the header control redraws. Focus
            ' then moves to the store From box.
            .CntHP.mcntHP_Disp()

            '項目の初期値をセットする
            .txt店舗From.Focus()
        End With

    End Sub
#End Region

#Region "Frmプリント範囲_Disp_New_Go処理"
    ''' <summary>
    ''' The store range setup runs only when gintIni処理店舗 is 99999. In that case gintSyoiTenpo picks
    ''' the mode and the closing-day date range is derived before focus is placed. With any other
    ''' value, focus goes straight to the date From box and the date boxes are left as they are. A
    ''' gintSyoiTenpo value outside 0 to 3 leaves the store controls untouched.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲
            If gintIni処理店舗 = 99999 Then
                Select Case gintSyoiTenpo
                    Case 0
                        '自店及び全社
                        .txt店舗From.Enabled = False
                        .txt店舗To.Enabled = False
                        .cbo店舗From.Visible = False
                        .cbo店舗To.Visible = False
                    Case 1
                        '自店
                        .txt店舗From.Text = Format(gintIni店舗, "0")
                        .txt店舗To.Text = Format(gintIni店舗, "0")
                        .txt店舗From.Enabled = False
                        .txt店舗To.Enabled = False
                        .cbo店舗From.Visible = False
                        .cbo店舗To.Visible = False
                    Case 2
                        '全社
                        .txt店舗From.Enabled = True
                        .txt店舗To.Enabled = True
                        .cbo店舗From.Visible = True
                        .cbo店舗To.Visible = True
                        .txt店舗From.SelectAll()  '選択状態にする
                    Case 3
                        '自店（範囲）
                        .txt店舗From.Text = Format(gintIni店舗, "0")
                        .txt店舗To.Text = Format(gintIni店舗, "0")
                        .txt店舗From.Enabled = True
                        .cbo店舗From.Visible = True
                        .lbl店舗から.Visible = False
                        .lbl店舗NmTo.Visible = False
                        .txt店舗To.Visible = False
                        .cbo店舗To.Visible = False
                        .txt店舗From.SelectAll()  '選択状態にする
                End Select

                ' Runs before focus is set, so the date boxes are already filled and locked when a
                ' closing day is present.
                Call Sub締日処理()

                ' Focus follows the store item's definition flag. If that flag is 1, focus goes to
                ' the store From box; otherwise it goes to the year-month From box.
                If .gudt項目Data(C_店舗).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                End If
            Else
                .txt日付From.Focus()
            End If
        End With
    End Sub
#End Region

#Region "txt処理changeイベント"
    ''' <summary>
    ''' The change handler for text boxes has an empty body, so edits trigger nothing here.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

    End Sub
#End Region

#Region "txt処理lostイベント"
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        ' The handler can fire before the form object exists, so it returns early in that case.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲
            ' When mblnChk_Cancel is set, one leave event skips the recalculation.
            If .mblnChk_Cancel = False Then
                Select Case e
                    ' Leaving the year-month or the closing-day box re-derives the date range.
                    Case C_年月F, C_レポートF
                        Call Sub締日処理()
                End Select
            End If
            ' The flag is cleared on every call, so only the single leave that follows setting it
            ' is suppressed.
            .mblnChk_Cancel = False
        End With
    End Sub
#End Region

#Region "締日から日付範囲をセットする処理"
    ''' <summary>
    ''' Derives the date range from the year-month and closing-day boxes. Val reads each box, and
    ''' the Double result is stored in an Integer. Slashes are stripped first, so a year-month typed
    ''' as YYYY/MM becomes the number YYYYMM.
    ''' </summary>
    Private Sub Sub締日処理()
        With gFrmプリント範囲
            Dim tmp売上年月 As Integer
            Dim intMonth As Integer
            Dim tmp売上日 As Integer
            tmp売上年月 = Val(Replace(.txt年月From.Text, "/", ""))
            tmp売上日 = Val(.txtレポートFrom.Text)
            intMonth = 0

            ' An empty or zero closing day (Val of "" is 0) unlocks the four date controls for
            ' manual entry and leaves their text unchanged.
            If tmp売上日 = 0 Then
                .txt日付From.Enabled = True
                .cbo日付From.Enabled = True
                .txt日付To.Enabled = True
                .cbo日付To.Enabled = True
            Else
                ' Closing days from 1 to 27 are used as the literal day of the month. Any larger
                ' value is treated as month end.
                If tmp売上日 < 28 Then
                    ' With closing day 20, YYYYMM becomes YYYYMM20, and the "0000/00/00" format
                    ' turns it into YYYY/MM/20 for the To box.
                    intMonth = tmp売上年月 * 100 + tmp売上日
                    .txt日付To.Text = Format(intMonth, "0000/00/00")
                Else

                    ' The box is normalized to 99. The first day of the month is passed as both
                    ' start and end to gobj日付管理, together with the fiscal start, closing day and
                    ' week start. After both range calls, the To box is filled from mintEnd月日付.
                    .txtレポートFrom.Text = "99"
                    tmp売上日 = 99
                    intMonth = tmp売上年月 * 100 + 1
                    With gobj日付管理
                        .mint期首 = gint期首
                        .mint締日 = tmp売上日
                        .mint週開始 = gintIni週開始曜日
                        .mintStartDate = intMonth
                        .mintEndDate = intMonth
                        Call .Fnc日付範囲取得()
                        Call .Fnc年月範囲取得()
                        gFrmプリント範囲.txt日付To.Text = Format(.mintEnd月日付, "0000/00/00")
                    End With
                End If

                ' If the To text is not a valid date, for example when the year-month month is out
                ' of range, the From box keeps its previous text.
                If IsDate(gFrmプリント範囲.txt日付To.Text) Then
                    ' Option Strict is off, so the string is converted to Date implicitly using
                    ' the current culture.
                    Dim wk日付 As Date = gFrmプリント範囲.txt日付To.Text
                    ' From is the day after To, one month back, so a 20th close covers the 21st of
                    ' the prior month through the 20th, and a month-end close the whole month.
                    .txt日付From.Text = wk日付.AddDays(+1).AddMonths(-1).ToString("yyyy/MM/dd")
                End If
                ' All four date controls are locked whenever the closing day is nonzero, even when
                ' the IsDate check failed.
                .txt日付From.Enabled = False
                .cbo日付From.Enabled = False
                .txt日付To.Enabled = False
                .cbo日付To.Enabled = False

            End If
        End With
    End Sub


#End Region

#Region "Frmプリント範囲_Rbn1Chgイベント"
    ''' <summary>
    ''' The radio and check box change handlers list tags 1 to 5 with empty branches, so a change
    ''' has no effect.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "Frmプリント範囲_Rbn2Chgイベント"
    ''' <summary>
    ''' Every branch here is empty, like the first radio handler.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "Frmプリント範囲_Rbn3Chgイベント"
    ''' <summary>
    ''' Every branch here is empty, like the first radio handler.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "Frmプリント範囲_Chk1Chgイベント"
    ''' <summary>
    ''' Every branch here is empty, like the radio handlers.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "Frmプリント範囲_Chk2Chgイベント"
    ''' <summary>
    ''' Every branch here is empty, like the first check box handler.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

#Region "gFrmプリント範囲_Goイベント"
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        ' mintBakGot_e holds the tag of the last focused box, so repeated focus on the same box
        ' returns at once. Every branch below is empty, so updating that tag is the only effect.
        If mintBakGot_e = e Then Exit Sub
        mintBakGot_e = e

        With gFrmプリント範囲
            Select Case e
                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
                Case C_得意先T

            End Select
        End With
    End Sub
#End Region

#Region "Ｆ９　CSV書出し時の処理"
    '機能　 :ＣＳＶ書出し
    '
    '返り値 :なし
    Private Sub ExportCsv()
        ' First shows message 26 and sets the dialog title, folder, file name and filter on
        ' gobjCommDB. It then runs pfcCSV_Write_Main and branches on the status it returns. Every
        ' outcome ends by showing one message through CntFP.cntsubFP_Disp(5). Status 0 goes on to
        ' write the file; 1, 2 and any other value show messages 21, 23 and 20.
        Dim strPath As String
        Dim intStatus As Integer
        Dim blnExc As Boolean

        With gobjCommDB
            ' FncGET_MSG loads the text into mstrMsg_1 and is checked before use. If the lookup
            ' fails, the footer keeps its previous message.
            If .FncGET_MSG(26, 26) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)


        '処理名称設定
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        '初期パスの設定
        If gintIniCSV_WRITE_Last = 1 Then
            ' When the last-path option is 1, the dialog starts in the folder saved after the most
            ' recent successful export.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        'ファイル名称
        gobjCommDB.mstrCSV_Write_Name = _
           Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

        ' 初期フィルタの設定
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        ' 初期フィルタチェック用の設定
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        'CSV_WRITE
        Call gobjCommDB.pfcCSV_Write_Main()

        strPath = gobjCommDB.mstrCSV_Write_File_Name
        intStatus = gobjCommDB.mintCSV_Write_Status

        '正常終了
        If intStatus = 0 Then
            ' Rows are written only after both the header line and the title line succeed. A
            ' failure there has already shown its own message box, and no further footer message
            ' follows. gJikkouK "1" selects the writer in Mod新手法; any other value selects the
            ' local one.
            If fncCSV_Write_Head() = True Then
                If Trim(gJikkouK) = "1" Then
                    blnExc = Mod新手法.NewCSV_Write_Item()
                Else
                    blnExc = fncCSV_Write_Item()
                End If
                ' Only a full success shows message 27 and stores the dialog's folder, which the
                ' next export uses as its start when the last-path option is on.
                If blnExc = True Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    'パスの保存
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
            'キャンセル
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            'エラー
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(23, 23) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            'その他
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End If
    End Sub
#End Region

#Region "ＣＳＶ書き出し　ヘッダ　データ作成処理"
    '機能　 :ヘッダ作成
    Private Function fncCSV_Write_Head() As Boolean
        ' Builds the first CSV line: the header title with full-width and half-width spaces
        ' removed, followed by the program ID in parentheses and a CRLF. The result is True only
        ' when this line and the title line are both written. The header write passes False and
        ' the title write passes True as the second argument.
        Dim strHead As String

        'WINDOWデフォルトタイトル
        strHead = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        ' When the write fails, message 20 appears in a message box and the title line is not
        ' attempted.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) = True Then
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    Call MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function
    '機能　 :title行作成
    Private Function fncCSV_Write_Title() As Boolean
        ' Reads the rate for tax code 1 (NOR) and code 2 (KEI) from TAXMF into the column
        ' captions. If either query fails, the function exits and returns its default False
        ' without a message. If a code has no row, its rate stays 0 in the captions. CInt rounds a
        ' stored value such as 10.0 down to 10.
        Dim strSQL As String
        Dim blnRec As Boolean
        Dim strTitle As String
        Dim intNOR As Integer
        Dim intKEI As Integer

        '基本消費税率の取得ＳＱＬ文作成
        strSQL = "SELECT RITU2 FROM TAXMF WHERE CD=1 "

        'ＳＱＬの発行
        blnRec = FncSQL_Read(strSQL)
        If blnRec = False Then
            Exit Function
        End If

        If mdrdMate1.Read() Then
            intNOR = CInt(mdrdMate1.Item("RITU2").ToString)
        End If

        ' The reader is closed here because mdrdMate1 is reused for the second query.
        Call mdrdMate1.Close()

        strSQL = "SELECT RITU2 FROM TAXMF WHERE CD=2 "

        'ＳＱＬの発行
        blnRec = FncSQL_Read(strSQL)
        If blnRec = False Then
            Exit Function
        End If

        If mdrdMate1.Read() Then
            intKEI = CInt(mdrdMate1.Item("RITU2").ToString)
        End If

        Call mdrdMate1.Close()


        ' The title has 18 columns: 4 identifying columns, 12 amount and tax columns tagged with a
        ' single rate, and 2 total columns tagged with both rates.
        strTitle = "仕入先,仕入先名,締日,期間,"
        strTitle = strTitle & "前月対象(@@@KEI@@@),前月税額(@@@KEI@@@),前月対象(@@@NOR@@@),前月税額(@@@NOR@@@),"
        strTitle = strTitle & "当月対象(@@@KEI@@@),当月税額(@@@KEI@@@),当月対象(@@@NOR@@@),当月税額(@@@NOR@@@),"
        strTitle = strTitle & "税別前月対象(@@@KEI@@@),税別前月税額(@@@KEI@@@),税別当月対象(@@@NOR@@@),税別当月税額(@@@NOR@@@),"
        strTitle = strTitle & "合計対象(@@@KEI@@@+@@@NOR@@@),合計税額(@@@KEI@@@+@@@NOR@@@)"


        ' The two tokens are distinct, so the order of replacement does not matter. With KEI 8 and
        ' NOR 10, the captions read 前月対象(8), 当月税額(10) and 合計対象(8+10).
        strTitle = Replace(strTitle, "@@@KEI@@@", CStr(intKEI))
        strTitle = Replace(strTitle, "@@@NOR@@@", CStr(intNOR))


        ' A failed title write shows message 20 in a message box and returns False, which stops
        ' the export before any rows are written.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strTitle) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    Call MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If

    End Function
#End Region


End Class
