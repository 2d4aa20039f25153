Option Strict Off
Option Explicit On

Partial Public Class PayablesPrintForm
    Inherits Form

    '****************************************************************
    '     プリントワークへの挿入
    '****************************************************************
    Private Function InsertPrintTable() As Boolean

        ' Working values for one supplier row, all set again on each pass of the loop. Only the
        ' two tax rates read before the loop carry across suppliers.
        Dim i仕入 As String
        ' i軽減率 takes RITU2 of the TAXMF row with CD=1, and i標準率 takes that of CD=2. Each stays 0
        ' when its row is missing. Both feed the SQL rate multipliers and the column labels.
        Dim i軽減率 As Integer
        Dim i標準率 As Integer

        ' Header labels built from the rates and stored in the TAI_/ZEI_ columns. With a standard
        ' rate of 10 and a reduced rate of 8 they read 対象(10), 税額(8), 対象(10+8) and so on.
        Dim w対象8 As String
        Dim w税額8 As String
        Dim w対象10 As String
        Dim w税額10 As String
        Dim w対象計 As String
        Dim w税額計 As String

        ' Four yyyyMMdd text bounds. w基準発行日 to w締め日 fill FIRST1/FINAL1 for the BEF columns, and
        ' w基準発行日P1 to w基準年月日 fill FIRST2/FINAL2 for the AFT columns. The literal "99999999" is
        ' tested later to choose which bound BASE_DATE prints.
        Dim w基準発行日 As String
        Dim w基準発行日P1 As String
        Dim w締め日 As String
        Dim w基準年月日 As String

        ' Scratch value for date arithmetic. Replace and Mid on it work on the date's text in the
        ' current culture and expect the yyyy/MM/dd form.
        Dim d締日 As Date

        Dim MySql As String
        Dim r店名 As String
        Dim w指定締日 As String

        ' Short MM/dd～MM/dd period text stored in KIKAN.
        Dim 印字期間Ｆ As String

        ' Amounts are held as text because they are spliced straight into the INSERT. Each
        ' supplier starts them at "0".
        Dim b標準BEF対象 As String
        Dim b標準BEF税額 As String
        Dim b軽減BEF対象 As String
        Dim b軽減BEF税額 As String

        Dim b標準AFT対象 As String
        Dim b標準AFT税額 As String
        Dim b軽減AFT対象 As String
        Dim b軽減AFT税額 As String

        ' Per-rate sums of BEF plus AFT. The SMT pair below adds both rates together.
        Dim s標準対象計 As String
        Dim s標準税額計 As String
        Dim s軽減対象計 As String
        Dim s軽減税額計 As String

        Dim b対象SMT As String
        Dim b税額SMT As String

        ' Screen selection values copied into every inserted row, so each printed row carries the
        ' conditions it was built from.
        Dim w対象年月 As String
        Dim w店舗From As String
        Dim w店舗To As String
        Dim w仕入先From As String
        Dim w仕入先To As String
        Dim w基準年月 As String
        Dim w締日指定 As String
        Dim w基準日付 As String

        '2019/10 用の前月・今月金額取得
        Dim SryBEFAFT10 As String = "SELECT (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3)) AS BEF_TAISYO8, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3)) AS BEF_ZEIGAK8, " &
            "(SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=9) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=9) AS BEF_TAISYO10, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=9) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=9) AS BEF_ZEIGAK10, " &
            "(SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=2) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=2) AS AFT_TAISYO8, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=2) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=2) AS AFT_ZEIGAK8, " &
            "(SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=1) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=1) AS AFT_TAISYO10, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=1) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=1) AS AFT_ZEIGAK10 FROM DUAL "

        '通常月用の前月・今月金額取得
        Dim SryBEFAFT8 As String = "SELECT (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=2) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=2) AS BEF_TAISYO8, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=2) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=2) AS BEF_ZEIGAK8, " &
            "(SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=1) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=1) AS BEF_TAISYO10, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=1) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST1@@@ AND DDATE<=@@@FINAL1@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=1) AS BEF_ZEIGAK10, " &
            "(SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=2) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=2) AS AFT_TAISYO8, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=2) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI2@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=2) AS AFT_ZEIGAK8, " &
            "(SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=1) - (SELECT NVL(SUM(DKEI),0) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=1) AS AFT_TAISYO10, " &
            "(SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN=1 AND TAXNO=1) - (SELECT TRUNC(NVL(SUM(DKEI)*@@@ZEI1@@@,0)) FROM SIIRE_NZY_WORK2  WHERE DDATE>=@@@FIRST2@@@ AND DDATE<=@@@FINAL2@@@ AND SIIRE=@@@SIIRE@@@ AND KUBN IN (2,3) AND TAXNO=1) AS AFT_ZEIGAK10 FROM DUAL "

        'チェック用フラグ
        InsertPrintTable = False

        ' An exception in the rate reads, the date handling or the amount query lands in the outer
        ' Catch, which shows a message and leaves the result False. The Finally closes mdrdMate1
        ' on every exit, the Exit Function paths included.
        Try
            '消費税率の取得（CD=1）
            MySql = "SELECT RITU2 FROM TAXMF WHERE CD=1 "
            ' After FncSQL_Read the rows are read from mdrdMate1. A False return ends the function
            ' with the result still False.
            If FncSQL_Read(MySql) = False Then
                Exit Function
            End If
            If mdrdMate1.Read Then
                ' Under Option Strict Off the RITU2 text is converted to Integer implicitly, so a
                ' fractional rate would be rounded here.
                i軽減率 = (mdrdMate1.Item("RITU2").ToString)
            End If
            ' Closed before the next query fills mdrdMate1 again.
            mdrdMate1.Close()

            '消費税率の取得（CD=2）
            MySql = "SELECT RITU2 FROM TAXMF WHERE CD=2 "
            If FncSQL_Read(MySql) = False Then
                Exit Function
            End If
            If mdrdMate1.Read Then
                i標準率 = (mdrdMate1.Item("RITU2").ToString)
            End If
            mdrdMate1.Close()

            'ソート順に仕入先ワークから
            MySql = "SELECT SIIRE, NM, SIME1, SIME2 FROM SIIRE_NZY_WORK2 "
            ' rbn1_1 orders by supplier code, otherwise by name. GROUP BY yields one row per
            ' distinct supplier, name, SIME1 and SIME2 combination, so a supplier stored with two
            ' different closing-day pairs is processed twice.
            If gFrmプリント範囲.rbn1_1.Checked = True Then
                MySql += "GROUP BY SIIRE, NM, SIME1, SIME2 ORDER BY SIIRE, SIME1, SIME2 "
            Else
                MySql += "GROUP BY SIIRE, NM, SIME1, SIME2 ORDER BY NM, SIME1, SIME2 "
            End If

            If FncSQL_Read(MySql) = True Then
                ' mdrdMate1 stays open across the whole loop. The per-supplier amount query
                ' therefore goes through FncSQL_Read2 and mdrdMate2, and the insert through
                ' FncSQL_Exec.
                While mdrdMate1.Read

                    i仕入 = (mdrdMate1.Item("SIIRE")).ToString()
                    r店名 = (mdrdMate1.Item("NM")).ToString()

                    ' w指定締日 starts as the screen's closing day. For "0" it takes SIME1 if
                    ' non-blank, else SIME2, and stays "0" when both are blank. For a positive
                    ' value it takes the row's SIME1 or SIME2 text only when that equals the
                    ' screen value after trimming.
                    w指定締日 = gFrmプリント範囲.txtレポートFrom.Text
                    If Trim(gFrmプリント範囲.txtレポートFrom.Text) = "0" Then
                        '締日(1)がセットされている場合は　締日(1)が指定締日
                        If Trim(mdrdMate1.Item("SIME1").ToString) <> "" Then
                            w指定締日 = mdrdMate1.Item("SIME1").ToString
                            '締日(1)がセットされていない場合は　締日(2)が指定締日
                        ElseIf Trim(mdrdMate1.Item("SIME2").ToString) <> "" Then
                            w指定締日 = mdrdMate1.Item("SIME2").ToString
                        End If
                    Else
                        ' CInt throws on non-numeric screen text, and the outer Catch reports it.
                        If CInt(gFrmプリント範囲.txtレポートFrom.Text) > 0 Then
                            '締日(1)と指定締日が一致する場合は　締日(1)が指定締日
                            If Trim(mdrdMate1.Item("SIME1").ToString) = Trim(gFrmプリント範囲.txtレポートFrom.Text) Then
                                w指定締日 = mdrdMate1.Item("SIME1").ToString
                                '締日(2)と指定締日が一致する場合は　締日(2)が指定締日
                            ElseIf Trim(mdrdMate1.Item("SIME2").ToString) = Trim(gFrmプリント範囲.txtレポートFrom.Text) Then
                                w指定締日 = mdrdMate1.Item("SIME2").ToString
                            End If
                        End If
                    End If

                    ' Labels are rebuilt per row from the same two rates, so every inserted row
                    ' carries identical label texts.
                    w対象8 = "対象(" & i標準率 & ")"
                    w税額8 = "税額(" & i標準率 & ")"
                    w対象10 = "対象(" & i軽減率 & ")"
                    w税額10 = "税額(" & i軽減率 & ")"

                    w対象計 = "対象(" & i標準率 & "+" & i軽減率 & ")"
                    w税額計 = "税額(" & i標準率 & "+" & i軽減率 & ")"

                    ' Cleared because the branches below assign only some bounds depending on the
                    ' closing day. A negative closing day matches no branch and leaves all four
                    ' empty.
                    w基準発行日 = ""
                    w基準発行日P1 = ""
                    w締め日 = ""
                    w基準年月日 = ""

                    '今月分開始日、終了日（チェックがある場合）
                    If CInt(gFrmプリント範囲.txtレポートFrom.Text) > 0 And CInt(gFrmプリント範囲.txtレポートFrom.Text) < 29 Then
                        ' Closing day 1–28: BEF runs from the day after the closing day in the
                        ' previous month to that month's end, and AFT from the 1st of the selected
                        ' month to the closing day. For 2020/03 and day 20: w締め日 20200229, w基準発行日
                        ' 20200221, P1 20200301, w基準年月日 20200320.
                        d締日 = CDate(Mid(gFrmプリント範囲.txt年月From.Text, 1, 7) + "/01")
                        w締め日 = Replace(DateAdd("d", -1, d締日), "/", "")

                        d締日 = CDate(Mid(gFrmプリント範囲.txt年月From.Text, 1, 7) + "/01")
                        d締日 = DateAdd("m", -1, d締日)

                        w基準発行日 = Replace(d締日, "/", "")
                        ' Mid keeps the previous month's yyyyMM and appends closing day + 1 as two
                        ' digits, so day 20 becomes 21.
                        w基準発行日 = Mid(w基準発行日, 1, 6) + Format(CInt(gFrmプリント範囲.txtレポートFrom.Text) + 1, "00")

                        w基準発行日P1 = Replace(Trim(gFrmプリント範囲.txt年月From.Text), "/", "") & "01"

                        ' String.Format pads the closing day to two digits, e.g. 2020/03 and 5
                        ' give 20200305.
                        w基準年月日 = Replace(Trim(gFrmプリント範囲.txt年月From.Text), "/", "") & String.Format("{0:00}", CInt(gFrmプリント範囲.txtレポートFrom.Text))

                    ElseIf CInt(gFrmプリント範囲.txtレポートFrom.Text) > 28 Then
                        'レジレシート（チェックがある場合）
                        w基準発行日 = "99999999"
                        ' Closing day above 28: both BEF bounds get the marker and AFT covers the
                        ' whole selected month. For 2020/02, P1 is 20200201; adding a month and
                        ' stepping back a day gives 20200229.
                        w締め日 = "99999999"

                        w基準発行日P1 = Replace(Trim(gFrmプリント範囲.txt年月From.Text), "/", "") & "01"

                        d締日 = CDate(Mid(w基準発行日P1, 1, 4) + "/" + Mid(w基準発行日P1, 5, 2) + "/" + Mid(w基準発行日P1, 7, 2))
                        d締日 = DateAdd("m", 1, d締日)
                        d締日 = DateAdd("d", -1, d締日)

                        w基準年月日 = Replace(d締日, "/", "")

                    ElseIf CInt(gFrmプリント範囲.txtレポートFrom.Text) = 0 Then

                        ' Closing day 0 uses the From/To date range. If the year-month equals the
                        ' From date's month, or is before it, the whole range goes to AFT. If it
                        ' is after the To date's month, the whole range goes to BEF.
                        If Replace(gFrmプリント範囲.txt年月From.Text, "/", "") = Mid(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""), 1, 6) Then
                            'パラメタ範囲の指定が１ヶ月の場合
                            w基準発行日 = "99999999"
                            w締め日 = "99999999"

                            w基準発行日P1 = Replace(Trim(gFrmプリント範囲.txt日付From.Text), "/", "")
                            w基準年月日 = Replace(Trim(gFrmプリント範囲.txt日付To.Text), "/", "")
                        ElseIf CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) > CInt(Mid(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""), 1, 6)) Then
                            'パラメタの指定が複数月で　指定開始が次月を超える場合
                            w基準発行日 = Replace(Trim(gFrmプリント範囲.txt日付From.Text), "/", "")
                            w締め日 = Replace(Trim(gFrmプリント範囲.txt日付To.Text), "/", "")

                            w基準発行日P1 = "99999999"
                            w基準年月日 = "99999999"

                        ElseIf CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) < CInt(Mid(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""), 1, 6)) Then
                            'パラメタの指定が複数月で　指定開始が前月を超える場合
                            w基準発行日 = "99999999"
                            w締め日 = "99999999"

                            w基準発行日P1 = Replace(Trim(gFrmプリント範囲.txt日付From.Text), "/", "")
                            w基準年月日 = Replace(Trim(gFrmプリント範囲.txt日付To.Text), "/", "")
                        Else
                            ' Otherwise the range is split at the end of the From date's month.
                            ' From 2020/02/21 to 2020/03/20 with year-month 2020/03 gives BEF
                            ' 20200221–20200229 and AFT 20200301–20200320.
                            w基準発行日 = Replace(Trim(gFrmプリント範囲.txt日付From.Text), "/", "")

                            d締日 = CDate(Mid(w基準発行日, 1, 4) + "/" + Mid(w基準発行日, 5, 2) + "/01")
                            ' Adding a month to the 1st and stepping back one day yields that
                            ' month's last day, leap years included.
                            d締日 = DateAdd("m", 1, d締日)
                            d締日 = DateAdd("d", -1, d締日)

                            w締め日 = Replace(d締日, "/", "")

                            ' The day after that month end starts AFT, so the BEF and AFT ranges
                            ' meet with no overlap or gap.
                            d締日 = DateAdd("d", 1, d締日)

                            w基準発行日P1 = Replace(d締日, "/", "")

                            w基準年月日 = Replace(Trim(gFrmプリント範囲.txt日付To.Text), "/", "")

                        End If

                    End If

                    ' KIKAN text. For closing day 0 with a row closing day under 29, it prints
                    ' previous month (closing + 1) to selected month (closing day); 2020/03 and
                    ' SIME 20 give 02/21～03/20. Other cases print the AFT range, or the BEF start
                    ' to the AFT end for days 1–28.
                    If CInt(gFrmプリント範囲.txtレポートFrom.Text) = 0 Then
                        ' CInt throws when the row's closing-day text is not numeric.
                        If CInt(w指定締日) < 29 Then
                            ' The string is converted to Date implicitly under Option Strict Off.
                            ' Mid(d締日, 6, 2) then expects the month at positions 6–7 of its text.
                            d締日 = gFrmプリント範囲.txt年月From.Text & "/01"
                            d締日 = DateAdd("d", -1, d締日)

                            印字期間Ｆ = Mid(d締日, 6, 2) + "/" + Format(CInt(w指定締日) + 1, "00") + "～" + Mid(gFrmプリント範囲.txt年月From.Text, 6, 2) + "/" + Format(CInt(w指定締日), "00")

                        Else
                            印字期間Ｆ = Mid(w基準発行日P1, 5, 2) + "/" + Mid(w基準発行日P1, 7, 2) + "～" + Mid(w基準年月日, 5, 2) + "/" + Mid(w基準年月日, 7, 2)
                        End If

                    ElseIf CInt(gFrmプリント範囲.txtレポートFrom.Text) > 0 And CInt(gFrmプリント範囲.txtレポートFrom.Text) < 29 Then
                        印字期間Ｆ = Mid(w基準発行日, 5, 2) + "/" + Mid(w基準発行日, 7, 2) + "～" + Mid(w基準年月日, 5, 2) + "/" + Mid(w基準年月日, 7, 2)

                    Else
                        印字期間Ｆ = Mid(w基準発行日P1, 5, 2) + "/" + Mid(w基準発行日P1, 7, 2) + "～" + Mid(w基準年月日, 5, 2) + "/" + Mid(w基準年月日, 7, 2)
                    End If

                    '2019/09/23 標準利率、軽減利率の修正 START--------------------------------------->>>>>
                    If CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) = 201910 Then
                        ' For year-month 201910 only the BEF columns differ. BEF_TAISYO8 and
                        ' BEF_ZEIGAK8 sum every TAXNO, and BEF_TAISYO10/BEF_ZEIGAK10 take TAXNO=9.
                        ' AFT still uses TAXNO=2 at ZEI2 and TAXNO=1 at ZEI1.
                        MySql = SryBEFAFT10
                    Else
                        ' Each column is the KUBN=1 total minus the KUBN 2 and 3 total. Tax is
                        ' truncated on each side before subtracting, so sums of 1050 and 30 at
                        ' 0.08 give TRUNC(84) − TRUNC(2.4) = 82, not TRUNC(81.6) = 81.
                        MySql = SryBEFAFT8
                    End If
                    '2019/09/23 標準利率、軽減利率の修正   END---------------------------------------<<<<<
                    MySql = Replace(MySql, "@@@SIIRE@@@", i仕入)

                    ' Placeholders are replaced as plain text, so the bounds must already be bare
                    ' yyyyMMdd digits. Replace substitutes every occurrence, covering both
                    ' subqueries of each column.
                    MySql = Replace(MySql, "@@@FIRST1@@@", w基準発行日)
                    MySql = Replace(MySql, "@@@FINAL1@@@", w締め日)

                    MySql = Replace(MySql, "@@@FIRST2@@@", w基準発行日P1)
                    MySql = Replace(MySql, "@@@FINAL2@@@", w基準年月日)

                    ' ZEI1 gets the CD=1 rate and ZEI2 the CD=2 rate. The Double quotient is
                    ' turned into text by the current culture, e.g. 8 / 100 gives 0.08.
                    MySql = Replace(MySql, "@@@ZEI1@@@", i軽減率 / 100)
                    MySql = Replace(MySql, "@@@ZEI2@@@", i標準率 / 100)

                    '前月分
                    b標準BEF対象 = "0"
                    b標準BEF税額 = "0"
                    b軽減BEF対象 = "0"
                    b軽減BEF税額 = "0"

                    '今月分
                    b標準AFT対象 = "0"
                    b標準AFT税額 = "0"
                    b軽減AFT対象 = "0"
                    b軽減AFT税額 = "0"

                    '計
                    s標準対象計 = "0"
                    s標準税額計 = "0"
                    s軽減対象計 = "0"
                    s軽減税額計 = "0"

                    b対象SMT = "0"
                    b税額SMT = "0"

                    '画面の抽出条件
                    w対象年月 = ""
                    w店舗From = ""
                    w店舗To = ""
                    w仕入先From = ""
                    w仕入先To = ""
                    w基準年月 = ""
                    w締日指定 = ""
                    w基準日付 = ""

                    ' A year-month of 2020/03 produces 2020年03月度：.
                    w対象年月 = Mid(gFrmプリント範囲.txt年月From.Text, 1, 4) + "年" + Mid(gFrmプリント範囲.txt年月From.Text, 6, 2) + "月度："

                    w店舗From = gFrmプリント範囲.txt店舗From.Text
                    w店舗To = gFrmプリント範囲.txt店舗To.Text

                    w仕入先From = gFrmプリント範囲.txt仕入先From.Text
                    w仕入先To = gFrmプリント範囲.txt仕入先To.Text

                    w基準年月 = gFrmプリント範囲.txt年月From.Text
                    w締日指定 = gFrmプリント範囲.txtレポートFrom.Text

                    ' BASE_DATE spans the outer bounds. It starts at w基準発行日 unless that is the
                    ' marker, then P1, and ends at w基準年月日 unless marked, then w締め日. In the over-28
                    ' case for 2020/02 it reads 2020/02/01～2020/02/29.
                    If w基準発行日 <> "99999999" Then
                        w基準日付 = Mid(w基準発行日, 1, 4) + "/" + Mid(w基準発行日, 5, 2) + "/" + Mid(w基準発行日, 7, 2)
                    Else
                        w基準日付 = Mid(w基準発行日P1, 1, 4) + "/" + Mid(w基準発行日P1, 5, 2) + "/" + Mid(w基準発行日P1, 7, 2)
                    End If
                    If w基準年月日 = "99999999" Then
                        w基準日付 = w基準日付 + "～" + Mid(w締め日, 1, 4) + "/" + Mid(w締め日, 5, 2) + "/" + Mid(w締め日, 7, 2)
                    Else
                        w基準日付 = w基準日付 + "～" + Mid(w基準年月日, 1, 4) + "/" + Mid(w基準年月日, 5, 2) + "/" + Mid(w基準年月日, 7, 2)
                    End If

                    'ベース金額の取得
                    If FncSQL_Read2(MySql) = False Then
                        Exit Function
                    End If
                    If mdrdMate2.Read Then

                        b標準BEF対象 = (mdrdMate2.Item("BEF_TAISYO8")).ToString()
                        b標準BEF税額 = (mdrdMate2.Item("BEF_ZEIGAK8")).ToString()
                        b軽減BEF対象 = (mdrdMate2.Item("BEF_TAISYO10")).ToString()
                        b軽減BEF税額 = (mdrdMate2.Item("BEF_ZEIGAK10")).ToString()

                        b標準AFT対象 = (mdrdMate2.Item("AFT_TAISYO8")).ToString()
                        b標準AFT税額 = (mdrdMate2.Item("AFT_ZEIGAK8")).ToString()
                        b軽減AFT対象 = (mdrdMate2.Item("AFT_TAISYO10")).ToString()
                        b軽減AFT税額 = (mdrdMate2.Item("AFT_ZEIGAK10")).ToString()

                        '計
                        s標準対象計 = CStr(CInt((mdrdMate2.Item("BEF_TAISYO8")).ToString()) + CInt((mdrdMate2.Item("AFT_TAISYO8")).ToString()))
                        ' The totals go through CInt, so each amount must fit the Integer range
                        ' and is rounded to a whole number. An out-of-range value throws into the
                        ' outer Catch.
                        s標準税額計 = CStr(CInt((mdrdMate2.Item("BEF_ZEIGAK8")).ToString()) + CInt((mdrdMate2.Item("AFT_ZEIGAK8")).ToString()))
                        s軽減対象計 = CStr(CInt((mdrdMate2.Item("BEF_TAISYO10")).ToString()) + CInt((mdrdMate2.Item("AFT_TAISYO10")).ToString()))
                        s軽減税額計 = CStr(CInt((mdrdMate2.Item("BEF_ZEIGAK10")).ToString()) + CInt((mdrdMate2.Item("AFT_ZEIGAK10")).ToString()))

                        ' The SMT totals add both rates, e.g. standard target 1000 plus reduced
                        ' target 500 gives 1500.
                        b対象SMT = CStr(CInt(s標準対象計) + CInt(s軽減対象計))
                        b税額SMT = CStr(CInt(s標準税額計) + CInt(s軽減税額計))
                    End If
                    ' Closed each iteration so the next supplier's query can fill mdrdMate2 again.
                    mdrdMate2.Close()

                    ' With rbn2_1 checked, suppliers whose combined target and tax are both zero
                    ' are left out. Otherwise every grouped row is inserted.
                    If gFrmプリント範囲.rbn2_1.Checked And CInt(b対象SMT) = 0 And CInt(b税額SMT) = 0 Then
                        '合計がゼロの仕入先はワークへ挿入しない
                    Else
                        ' The inner Catch covers only building and running the INSERT, such as
                        ' ToSqlNumber failing on blank store or supplier bounds. It shows the
                        ' message and returns False; rows already inserted for earlier suppliers
                        ' are not removed by this method.
                        Try
                            'ワークへの挿入
                            MySql = "INSERT INTO SIIRE_NZY_PRINT (SIIRE, NM, SIME, KIKAN, "
                            MySql += "BEF_Z1_TAISYO, BEF_Z1_ZEIGAK, BEF_Z2_TAISYO, BEF_Z2_ZEIGAK, AFT_Z1_TAISYO, AFT_Z1_ZEIGAK, AFT_Z2_TAISYO, AFT_Z2_ZEIGAK, "
                            MySql += "ZGK_Z1_TAISYO, ZGK_Z1_ZEIGAK, ZGK_Z2_TAISYO, ZGK_Z2_ZEIGAK, SGK_ZS_TAISYO, SGK_ZS_ZEIGAK,"
                            MySql += "TARGET_YM, TENPO_FROM, TENPO_TO, SIIRE_FROM, SIIRE_TO, BASE_YM, SIME_DATE, BASE_DATE, "
                            MySql += "TAI_ZEIRITU2, ZEI_ZEIRITU2, TAI_ZEIRITU1, ZEI_ZEIRITU1, TAI_ZEIRITUG, ZEI_ZEIRITUG) VALUES( "

                            MySql = MySql & i仕入 & ","                                         'SIIRE
                            ' Text values double their single quotes to stay valid SQL literals.
                            ' Numeric values are spliced bare.
                            MySql = MySql & "'" & Replace(r店名, "'", "''") & "',"              'NM
                            ' ToSqlNumber writes the numeric screen fields with an invariant
                            ' decimal point.
                            MySql = MySql & ToSqlNumber(w指定締日) & ","                        'SIME
                            MySql = MySql & "'" & Replace(印字期間Ｆ, "'", "''") & "',"         'KIKAN

                            MySql = MySql & b標準BEF対象 & ","                                  'BEF_Z1_TAISYO
                            MySql = MySql & b標準BEF税額 & ","                                  'BEF_Z1_ZEIGAK
                            MySql = MySql & b軽減BEF対象 & ","                                  'BEF_Z2_TAISYO
                            MySql = MySql & b軽減BEF税額 & ","                                  'BEF_Z2_ZEIGAK
                            MySql = MySql & b標準AFT対象 & ","                                  'AFT_Z1_TAISYO
                            MySql = MySql & b標準AFT税額 & ","                                  'AFT_Z1_ZEIGAK
                            MySql = MySql & b軽減AFT対象 & ","                                  'AFT_Z2_TAISYO
                            MySql = MySql & b軽減AFT税額 & ","                                  'AFT_Z2_ZEIGAK
                            MySql = MySql & s標準対象計 & ","                                   'ZGK_Z1_TAISYO
                            MySql = MySql & s標準税額計 & ","                                   'ZGK_Z1_ZEIGAK
                            MySql = MySql & s軽減対象計 & ","                                   'ZGK_Z2_TAISYO
                            MySql = MySql & s軽減税額計 & ","                                   'ZGK_Z2_ZEIGAK
                            MySql = MySql & b対象SMT & ","                                      'SGK_ZS_TAISYO
                            MySql = MySql & b税額SMT & ","                                      'SGK_ZS_ZEIGAK

                            MySql = MySql & "'" & Replace(w対象年月, "'", "''") & "',"          'TARGET_YM
                            MySql = MySql & ToSqlNumber(w店舗From) & ","                        'TENPO_FROM
                            MySql = MySql & ToSqlNumber(w店舗To) & ","                          'TENPO_TO
                            MySql = MySql & ToSqlNumber(w仕入先From) & ","                      'SIIRE_FROM
                            MySql = MySql & ToSqlNumber(w仕入先To) & ","                        'SIIRE_TO
                            MySql = MySql & "'" & Replace(w基準年月, "'", "''") & "',"          'BASE_YM
                            MySql = MySql & ToSqlNumber(w締日指定) & ","                        'SIME_DATE
                            MySql = MySql & "'" & Replace(w基準日付, "'", "''") & "',"          'BASE_DATE

                            MySql = MySql & "'" & w対象8 & "',"                                 'TAI_ZEIRITU2
                            MySql = MySql & "'" & w税額8 & "',"                                 'ZEI_ZEIRITU2
                            MySql = MySql & "'" & w対象10 & "',"                                'TAI_ZEIRITU1
                            MySql = MySql & "'" & w税額10 & "',"                                'ZEI_ZEIRITU1
                            MySql = MySql & "'" & w対象計 & "',"                                'TAI_ZEIRITUG
                            MySql = MySql & "'" & w税額計 & "')"                                'ZEI_ZEIRITUG

                            ' An FncSQL_Exec failure stops the loop and returns False.
                            If FncSQL_Exec(MySql) = False Then
                                Exit Function
                            End If
                        Catch ex As Exception
                            MsgBox("InsertPrintTable Error!!! " & ex.Message)
                            Exit Function
                        End Try
                    End If
                End While
            Else
                Exit Function
            End If

        Catch ex As Exception
            MsgBox("InsertPrintTable Error!!! " & ex.Message)
            Exit Function
        Finally
            ' Runs on every exit from the outer Try, including after the explicit Close calls
            ' earlier.
            If mdrdMate1 IsNot Nothing Then mdrdMate1.Close()
        End Try

        ' Reached only after every grouped supplier row has been handled without an early exit.
        InsertPrintTable = True

    End Function

    ''' <summary>
    ''' CDec parses with the current culture and ToString writes invariant text, so "1,5" in a
    ''' comma-decimal culture becomes 1.5. Blank or non-numeric text throws InvalidCastException.
    ''' </summary>
    Private Function ToSqlNumber(ByVal value As String) As String
        Return CDec(value).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
