' Turns the entries on gFrmプリント範囲 into SQL, runs it on the connection held by
' ModH0820NZYA_Main.gobjCommDB, and writes the grouped supplier rows to a Shift-JIS
' comma-separated file. Two command and reader pairs are form fields that each call reuses.
' FncSQL_Read leaves its reader open for the caller, which must read it and close it, as
' JYOKENWrite_New does. Other helpers fill the global gSiire_Item array from dtbSiire and work out
' each supplier's closing-date window. They also set store-range parameters on gFrm買掛売掛明細 and run
' the PDF save dialog and its result message.
Option Explicit On
Option Strict Off

Imports System.IO
Imports System.Text

Partial Public Class PayablesPrintForm
    Inherits Form

    Private Const C_担当者F As Integer = 21
    Private Const C_レジF As Integer = 29
    Private Const C_得意先T As Integer = 20
    Private Const C_担当者T As Integer = 22

#Region "[SQL文実行]"

    ''' <summary>
    ''' Runs a statement that returns no rows on mcmdMate1. Any exception is swallowed, so the
    ''' caller only sees False, and True means ExecuteNonQuery finished without throwing.
    ''' </summary>
    Private Function FncSQL_Exec(ByVal strSQL As String) As Boolean
        Dim ex As Exception

        FncSQL_Exec = False

        Try
            With mcmdMate1
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = ModH0820NZYA_Main.gobjCommDB.mcnnMate
            End With

            mcmdMate1.ExecuteNonQuery()
        Catch ex
            Exit Function
        End Try

        FncSQL_Exec = True
    End Function

    ''' <summary>
    ''' Opens mdrdMate1 on mcmdMate1 and leaves it open for the caller to loop over and close.
    ''' Unlike FncSQL_Exec, it does not set CommandType, so the command keeps whatever type it
    ''' already had.
    ''' </summary>
    Private Function FncSQL_Read(ByVal strSQL As String) As Boolean
        FncSQL_Read = False

        Try
            mcmdMate1.CommandText = strSQL
            mcmdMate1.Connection = ModH0820NZYA_Main.gobjCommDB.mcnnMate
            mdrdMate1 = mcmdMate1.ExecuteReader()
        Catch ex As Exception
            Exit Function
        End Try

        FncSQL_Read = True
    End Function

    ''' <summary>
    ''' Same steps as FncSQL_Read on the second pair, mcmdMate2 and mdrdMate2, so a second result
    ''' set can be opened while mdrdMate1 is still in use.
    ''' </summary>
    Private Function FncSQL_Read2(ByVal strSQL As String) As Boolean
        FncSQL_Read2 = False

        Try
            mcmdMate2.CommandText = strSQL
            mcmdMate2.Connection = ModH0820NZYA_Main.gobjCommDB.mcnnMate
            mdrdMate2 = mcmdMate2.ExecuteReader()
        Catch ex As Exception
            Exit Function
        End Try

        FncSQL_Read2 = True
    End Function

    'SQL文に埋め込む数値（数値でない時はNULL）
    Private Function FncSQL_Num(ByVal strValue As String) As String
        Dim lngValue As Long

        ' The trimmed text must parse as a Long, or the literal NULL is returned; e.g. " 0042 "
        ' gives "42", while "", "12a" or a value past Long range give NULL. Only an integer
        ' literal or NULL ever reaches the statement text. A NULL bound makes its comparison
        ' unknown in SQL, so that WHERE clause keeps no rows.
        FncSQL_Num = "NULL"
        If Long.TryParse(Trim(strValue), lngValue) Then
            FncSQL_Num = lngValue.ToString
        End If
    End Function

#End Region

#Region "[条件ファイル書込処理]"
    ''' <summary>
    ''' Builds the supplier totals query from the fixed clauses below and fills the @@@ markers. It
    ''' then writes each row to gStrKPath &amp; gStrKFile. It returns True after writing, or False
    ''' when the query cannot be opened, in which case the file just created is closed empty.
    ''' </summary>
    Private Function JYOKENWrite_New() As Boolean

        Dim win_encode As Encoding = Encoding.GetEncoding("sjis")
        Dim strSelect1 As String = "SELECT b.CD, b.NM, b.SIME1, b.SIME2, a.DDATE, a.KUBN, a.JAN, SUM(NVL(a.DKEI,0)) AS DKEI, SUM(NVL(a.UKEI,0)) AS UKEI "        'Select句１
        Dim strGroup As String = "GROUP BY b.CD, b.NM, b.SIME1, b.SIME2, a.DDATE, a.KUBN, a.JAN "                       'Group句　
        Dim strOrder1 As String = "ORDER BY b.CD, b.SIME1, b.SIME2, a.DDATE, a.KUBN, a.JAN "                   'ORDER句
        Dim strOrder2 As String = "ORDER BY b.NM, b.SIME1, b.SIME2, a.DDATE, a.KUBN, a.JAN "                   'ORDER句

        Dim strSelect As String                         'Ｓｅｌｃｔ句
        ' The inner join plus EXISTS keeps only SITZM rows that have a SITZT row matching on all
        ' five key columns. A supplier appears only if it has such rows in the date, store and
        ' KUBN range.
        Dim strFrom1 As String = "FROM SITZM a INNER JOIN SIIRE b ON a.SIIRE=b.CD " &
                                    "WHERE b.CD>=@@@STARTSIIRE@@@ AND b.CD<=@@@FINALSIIRE@@@ " &
                                    "AND a.TENPO>=@@@STARTTENPO@@@ AND a.TENPO<=@@@FINALTENPO@@@ " &
                                    "AND EXISTS  " &
                                    "(SELECT * FROM SITZT c WHERE a.TENPO=c.TENPO AND a.KUBN=c.KUBN " &
                                    "AND a.SIIRE=c.SIIRE AND a.DDATE=c.DDATE AND a.DENP=c.DENP) " &
                                    "AND a.DDATE>=@@@STARTDDATE@@@ AND a.DDATE<=@@@FINALDDATE@@@ " &
                                    "AND a.KUBN IN (1,2,3) "

        ' Starts from SIIRE with a left join, so every supplier in the code range appears even
        ' with no qualifying rows. For such a supplier the a columns come back NULL, and NVL makes
        ' both sums 0.
        Dim strFrom2 As String = "FROM SIIRE b LEFT OUTER JOIN (SELECT * FROM SITZM c WHERE EXISTS (SELECT * FROM SITZT d " &
                         "WHERE c.TENPO=d.TENPO  AND c.KUBN =d.KUBN   AND " &
                         "c.SIIRE=d.SIIRE  AND c.DDATE=d.DDATE  AND c.DENP =d.DENP   AND " &
                         "c.DDATE>=@@@STARTDDATE@@@ AND c.DDATE<=@@@FINALDDATE@@@ AND " &
                         "c.TENPO>=@@@STARTTENPO@@@ AND c.TENPO<=@@@FINALTENPO@@@ AND " &
                         "c.KUBN IN (1,2,3))) a ON b.CD=a.SIIRE " &
                         "WHERE b.CD>=@@@STARTSIIRE@@@ AND b.CD<=@@@FINALSIIRE@@@  "

        Dim strWhere_SIMEBI As String = "AND (b.SIME1=@@@SIMEBI@@@ OR   b.SIME2=@@@SIMEBI@@@) "
        Dim strWhere_SIME29 As String = "AND (b.SIME1>=29 OR b.SIME2>=29) "

        Dim strSTARTDATE, strENDDATE As String
        '取引データから、出力された仕入先マスタを抽出しデータとしてCSV出力する
        Dim strLineData As String     '仕入先コード
        '出力ファイル
        Dim win_sw As StreamWriter
        Dim Rtn As Boolean = True

        '日付条件取得
        If CInt(gFrmプリント範囲.txtレポートFrom.Text) = 0 Then
            '月＋日付
            strSTARTDATE = gFrmプリント範囲.txt日付From.Text.Replace("/", "")
            ' Day mode uses the typed From and To dates with slashes removed, giving an
            ' eight-digit number bound as STARTDDATE and FINALDDATE.
            strENDDATE = gFrmプリント範囲.txt日付To.Text.Replace("/", "")
        Else
            '月次
            strSTARTDATE = CStr(DateAdd("m", -1, (CDate(Mid(gFrmプリント範囲.txt年月From.Text, 1, 7) & "/" & "01")))).Replace("/", "")
            ' Monthly mode takes the first seven characters of txt年月From plus "/01" as the first
            ' of month M. The start is the first of M minus one, and the end is the last day of M.
            ' CStr formats these Dates by the current culture before the slashes are stripped.
            strENDDATE = CStr(DateAdd("d", -1, DateAdd("m", 1, (CDate(Mid(gFrmプリント範囲.txt年月From.Text, 1, 7) & "/" & "01"))))).Replace("/", "")
        End If
        '文字列設定
        strSelect = strSelect1
        '出力条件
        If gFrmプリント範囲.rbn2_1.Checked Then              '2.印字先選択　1.店舗
            strSelect = strSelect & strFrom1
        Else
            strSelect = strSelect & strFrom2
        End If
        ' A closing day below 29 matches suppliers whose SIME1 or SIME2 equals it. A value of 29
        ' or more matches any supplier with either day at 29 or later; e.g. 30 also picks a
        ' supplier with SIME1 = 31.
        If CInt(gFrmプリント範囲.txtレポートFrom.Text) <> 0 Then
            '締日が指定された時
            If CInt(gFrmプリント範囲.txtレポートFrom.Text) < 29 Then
                strSelect = strSelect & strWhere_SIMEBI
            Else
                strSelect = strSelect & strWhere_SIME29
            End If

        End If
        'group by
        strSelect = strSelect & strGroup
        'order by
        '1.仕入先順　2.ふりがな順
        If gFrmプリント範囲.rbn1_1.Checked Then
            strSelect = strSelect & strOrder1
        Else
            strSelect = strSelect & strOrder2
        End If

        ' Markers are replaced only after the full text is assembled, so a marker that appears
        ' twice, as in strFrom2, is filled everywhere. SIMEBI is replaced even when its clause was
        ' not appended, and then it changes nothing.
        strSelect = strSelect.Replace("@@@STARTDDATE@@@", FncSQL_Num(strSTARTDATE))
        strSelect = strSelect.Replace("@@@FINALDDATE@@@", FncSQL_Num(strENDDATE))

        strSelect = strSelect.Replace("@@@STARTTENPO@@@", FncSQL_Num(Trim(gFrmプリント範囲.txt店舗From.Text)))
        strSelect = strSelect.Replace("@@@FINALTENPO@@@", FncSQL_Num(Trim(gFrmプリント範囲.txt店舗To.Text)))

        strSelect = strSelect.Replace("@@@STARTSIIRE@@@", FncSQL_Num(Trim(gFrmプリント範囲.txt仕入先From.Text)))
        strSelect = strSelect.Replace("@@@FINALSIIRE@@@", FncSQL_Num(Trim(gFrmプリント範囲.txt仕入先To.Text)))

        strSelect = strSelect.Replace("@@@SIMEBI@@@", FncSQL_Num(Trim(gFrmプリント範囲.txtレポートFrom.Text)))

        'ファイルが存在する時は削除する
        If File.Exists(gStrKPath & gStrKFile) Then
            Try
                ' A failed delete is ignored. The writer opened next with append False overwrites
                ' the file anyway.
                File.Delete(gStrKPath & gStrKFile)            '削除
            Catch ex As Exception
                Exit Try
            End Try
        End If

        win_sw = New StreamWriter(gStrKPath & gStrKFile, False, win_encode)


        Rtn = Me.FncSQL_Read(strSelect)
        If Not Rtn Then
            win_sw.Close()
            Exit Function
        End If

        Try
            ' Nine columns go out in the query's order, each followed by a comma. Write adds no
            ' line break, so one row runs straight on into the next.
            Do While mdrdMate1.Read
                '仕入先コード
                strLineData = ""
                strLineData = strLineData & mdrdMate1("CD").ToString & ","
                strLineData = strLineData & mdrdMate1("NM").ToString & ","
                strLineData = strLineData & mdrdMate1("SIME1").ToString & ","
                strLineData = strLineData & mdrdMate1("SIME2").ToString & ","
                strLineData = strLineData & mdrdMate1("DDATE").ToString & ","

                strLineData = strLineData & mdrdMate1("KUBN").ToString & ","
                strLineData = strLineData & mdrdMate1("JAN").ToString & ","
                strLineData = strLineData & mdrdMate1("DKEI").ToString & ","
                strLineData = strLineData & mdrdMate1("UKEI").ToString & ","

                win_sw.Write(strLineData)

            Loop
        Finally
            ' The reader and the file are closed even if a row fails. Any exception still
            ' propagates, and the function then never reaches its True result.
            mdrdMate1.Close()
            win_sw.Close()
        End Try

        JYOKENWrite_New = True

    End Function
#End Region

#Region "[関数]"
    ''' <summary>
    ''' Returns the trimmed text, or "0" when the text is empty or only spaces.
    ''' </summary>
    Private Function NotNullValue(ByVal GetValue As String) As String
        NotNullValue = "0"
        If Trim(GetValue) <> "" Then
            NotNullValue = Trim(GetValue)
        End If
    End Function

    ''' <summary>
    ''' Walks the first intMax rows of dtbSiire, so intMax must not exceed its row count. With
    ''' closing day 0, every supplier gets an entry with the typed date range. Otherwise only
    ''' suppliers for which Fnc締日のチェック returns nonzero get an entry, and sub範囲日付を取得する sets their
    ''' range. A failed fnc仕入先_get leaves the name and kana blank, while the tax fields take
    ''' whatever gobjSiire holds after sub_Clear_All.
    ''' </summary>
    Private Sub sub対象仕入先条件取得(ByVal intMax As Integer)

        Dim intRepFrom As Integer           'レポートFROM
        Dim intSIME_DATE1 As Integer        '締日（検索値）
        Dim intSIME_DATE2 As Integer        '締日（検索値）

        Dim intRtn As Integer               '締日処理戻り値

        Dim i As Integer
        Dim intK As Integer
        Dim dtrJ As DataRow

        ' Option Strict Off converts the text implicitly, so a blank or non-numeric entry throws
        ' here. The dates below become yyyymmdd integers once their slashes are removed.
        intRepFrom = gFrmプリント範囲.txtレポートFrom.Text                                          'レポートFROM
        intSIME_DATE1 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "", , , CompareMethod.Binary)
        '日付開始
        intSIME_DATE2 = Replace(gFrmプリント範囲.txt日付To.Text, "/", "", , , CompareMethod.Binary)
        '日付終了

        intK = -1
        For i = 0 To intMax - 1
            dtrJ = dtbSiire.Rows(i)                                         '仕入

            If intRepFrom = 0 Then
                intK = intK + 1
                ' In this branch every row adds one entry, so intK always equals i and the upper
                ' bound tracks the last index written.
                ReDim Preserve gSiire_Item(i)
                gSiire_Item(intK).intSiire = dtrJ("SIIRE")
                gSiire_Item(intK).intSime_DateS = intSIME_DATE1
                gSiire_Item(intK).intSime_DateE = intSIME_DATE2

                With gobjSiire
                    .sub_Clear_All()
                    .mudtSIIRE(0).mintKAISYA = gintIni会社
                    .mudtSIIRE(0).mintCD = dtrJ("SIIRE")
                    If .fnc仕入先_get Then
                        gSiire_Item(intK).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                        gSiire_Item(intK).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                        gSiire_Item(intK).strNM = .mudtSIIRE(0).mstrNM
                        gSiire_Item(intK).strKANA = .mudtSIIRE(0).mstrKANA
                    Else
                        gSiire_Item(intK).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                        gSiire_Item(intK).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                        gSiire_Item(intK).strNM = String.Empty
                        gSiire_Item(intK).strKANA = String.Empty
                    End If
                End With
            Else
                With gobjSiire
                    .sub_Clear_All()
                    .mudtSIIRE(0).mintKAISYA = gintIni会社
                    .mudtSIIRE(0).mintCD = dtrJ("SIIRE")
                    ' The nonzero return value decides whether the supplier is taken. It is also
                    ' passed as the slot number into gobjSiire.mintSime_date for the date
                    ' calculation.
                    intRtn = .Fnc締日のチェック(intRepFrom)           '指定された締日の日付(YYYYMMDD)
                    If intRtn Then
                        intK = intK + 1
                        ReDim Preserve gSiire_Item(intK)
                        gSiire_Item(intK).intSiire = dtrJ("SIIRE")
                        '日付処理
                        Call sub範囲日付を取得する(intRtn, intK)

                        ' The company and code are set again just before fnc仕入先_get, so the lookup
                        ' reads the same supplier that was checked.
                        .mudtSIIRE(0).mintKAISYA = gintIni会社
                        .mudtSIIRE(0).mintCD = dtrJ("SIIRE")
                        If .fnc仕入先_get Then
                            gSiire_Item(intK).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                            gSiire_Item(intK).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                            gSiire_Item(intK).strNM = .mudtSIIRE(0).mstrNM
                            gSiire_Item(intK).strKANA = .mudtSIIRE(0).mstrKANA
                        Else
                            gSiire_Item(intK).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                            gSiire_Item(intK).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                            gSiire_Item(intK).strNM = String.Empty
                            gSiire_Item(intK).strKANA = String.Empty
                        End If
                    End If
                End With
            End If
        Next
        ' Stores a count, not an index: it is 0 when no supplier qualified, because intK then
        ' stays -1.
        gSiire_Max = intK + 1
        mdecRec_Cnt = gSiire_Max
    End Sub

    Private Sub sub範囲日付を取得する(ByVal intNo As Integer,
                              ByVal intJ As Integer)


        Dim dt1month As Date                '開始月の１日付
        Dim iDateFrom As Integer            '開始日付YYYYMM00
        Dim iDaysMonth As Integer           'その月の日数
        Dim i As Integer                '作業用

        ' YYYYMM becomes YYYYMM00, so adding a day number gives yyyymmdd; e.g. day 15 gives
        ' YYYYMM15. The slot value 99 stands for the month's last day, taken from DaysInMonth.
        iDateFrom = Replace(gFrmプリント範囲.txt年月From.Text, "/", "", , , CompareMethod.Binary)
        iDateFrom = iDateFrom * 100                                 'YYYYMM00
        ' The number YYYYMM01, formatted as "0000/00/00", becomes the text YYYY/MM/01, which is
        ' converted to the first of the month.
        dt1month = Format(CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "", , , CompareMethod.Binary)) * 100 + 1, "0000/00/00")

        '最終日の取得
        If gobjSiire.mintSime_date(intNo) = 99 Then
            '一月の日数を求める
            iDaysMonth = Date.DaysInMonth(dt1month.Year, dt1month.Month)
            gSiire_Item(intJ).intSime_DateE = iDateFrom + iDaysMonth
        Else
            gSiire_Item(intJ).intSime_DateE = iDateFrom + gobjSiire.mintSime_date(intNo)     '対象指定日
        End If

        '開始日付
        If intNo > 1 Then
            ' For a slot above 1, the start is the day after the previous slot's closing day in
            ' the same month. E.g. slots 1 and 2 holding 10 and 25 give slot 2 the range 11 to 25.
            ' When the previous slot is 99, the start is the month's last day with no +1.
            intNo = intNo - 1
            If gobjSiire.mintSime_date(intNo) = 99 Then
                '一月の日数を求める
                iDaysMonth = Date.DaysInMonth(dt1month.Year, dt1month.Month)
                gSiire_Item(intJ).intSime_DateS = iDateFrom + iDaysMonth
            Else
                gSiire_Item(intJ).intSime_DateS = iDateFrom + gobjSiire.mintSime_date(intNo) + 1    '対象指定日
            End If
        Else
            ' For slot 1, the highest nonzero slot from 6 down is used in the previous month. The
            ' first of that month plus its day gives the day after it; e.g. 25 then yields the
            ' 26th, and 99 yields the first of the current month. If all six slots are zero, the
            ' start is left unchanged.
            For i = 6 To 1 Step -1
                If gobjSiire.mintSime_date(i) <> 0 Then
                    intNo = i           '抽出対象のインデックス
                    dt1month = dt1month.AddMonths(-1)                   '先月の１日
                    If gobjSiire.mintSime_date(intNo) = 99 Then
                        '一月の日数を求める
                        iDaysMonth = Date.DaysInMonth(dt1month.Year, dt1month.Month)
                        gSiire_Item(intJ).intSime_DateS = Format(dt1month.AddDays(iDaysMonth), "yyyyMMdd")
                        Exit For
                    Else
                        gSiire_Item(intJ).intSime_DateS = Format(dt1month.AddDays(gobjSiire.mintSime_date(intNo)), "yyyyMMdd")
                        Exit For
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets an index hint string and the store filter on gPara基本(2), only when the store item's
    ''' flag is 1. With gintIni処理店舗 at 99999, a range from 0 up to 99999 or more turns the filter
    ''' off, and any other range is passed as typed. Any other configured store pins both bounds to
    ''' that store.
    ''' </summary>
    Private Sub sub買掛売掛明細_共通項目作成()

        With gFrm買掛売掛明細
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            '入力
            If gudt項目Data(C_店舗).mintFlag = 1 Then
                If gintIni処理店舗 = 99999 Then
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(2).blnWhereFlag = False
                    Else
                        .gPara基本(2).blnWhereFlag = True
                        .gPara基本(2).lngFrom = gFrmプリント範囲.txt店舗From.Text
                        .gPara基本(2).lngTo = gFrmプリント範囲.txt店舗To.Text
                    End If
                Else
                    .gPara基本(2).blnWhereFlag = True
                    .gPara基本(2).lngFrom = gintIni処理店舗
                    .gPara基本(2).lngTo = gintIni処理店舗
                End If
            End If
        End With
    End Sub

    'ＰＤＦファイルを出力する　09/06/02
    Private Function subPDFFile_Out() As Integer

        Dim strfile As String
        Dim strtitle, strpath, PDFHantei As String
        Dim Flg As Integer = 0

        ' Full-width and half-width spaces are removed from gHeaderTitle before building the
        ' dialog title and the file name; e.g. title "A B" with ID "X" gives "AB_X.PDF".
        strtitle = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        strpath = gstrIniPDF_PATH
        strfile = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        PDFHantei = "PDFファイル(*.pdf)|*.PDF"

        gobjCommDB.mstrCSV_Write_Title = strtitle
        gobjCommDB.mstrCSV_Write_Path = strpath
        gobjCommDB.mstrCSV_Write_Name = strfile
        gobjCommDB.mstrCSV_Write_Filter = PDFHantei
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        ' pfcCSV_Write_Main runs the save dialog from the settings above. It reports its outcome
        ' through mintCSV_Write_Status, which this function returns after showing the message.
        gobjCommDB.pfcCSV_Write_Main()
        strfile = gobjCommDB.mstrCSV_Write_File_Name '書込みファイル名

        Flg = gobjCommDB.mintCSV_Write_Status
        ' Status 0 shows message 29, 1 message 21, 2 message 22 and any other message 20; the message is
        ' displayed even if its lookup fails, keeping whatever text was set before.
        If Flg = 0 Then
            If gobjCommDB.FncGET_MSG(29, 29) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf Flg = 1 Then
            If gobjCommDB.FncGET_MSG(21, 21) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        ElseIf Flg = 2 Then
            If gobjCommDB.FncGET_MSG(22, 22) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End If

        '戻り値設定
        subPDFFile_Out = Flg

    End Function

#End Region

    ''' <summary>
    ''' A value type of public string fields; as a Structure, assigning it to another variable
    ''' copies every field.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String

        Public Xml買掛条件パス As String
        Public Xml買掛結果パス As String
        Public Xml買掛条件ファイル As String
        Public Xml買掛結果ファイル As String
        Public Xml実行環境 As String
    End Structure
End Class
