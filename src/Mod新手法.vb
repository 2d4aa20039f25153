' Builds a per-supplier purchase tax summary for the date range, stores, suppliers and closing day
' entered on gFrmプリント範囲, and leaves the result in gdtbPrint for CSV output. Execute checks the
' dates and loads the matching suppliers into the keyed table from CreateMainTable. It then fills
' that table through two query paths. Suppliers with TAXKUBN 1 go through GetData伝票単位 and
' GroupingSiire, which round tax on each SEQ row. All other suppliers go through GetData締日指定, and
' SetTaxPrice computes their tax on the supplier totals. When a closing day is set and From and To
' fall in different months, each path runs twice: once for the days before To's month (BEF_
' columns) and once for To's month (AFT_ columns). SetTaxPrice then derives the combined and grand
' totals and, when rbn2_1 is checked, the carry-forward balances, and NewCSV_Write_Item writes
' gdtbPrint in the order of its DefaultView.
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.Document
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports.Viewer.Win
Imports System.Environment
Imports System.IO
Imports System.Text

Module Mod新手法

    ''' <summary>
    ''' Shared between Execute and NewCSV_Write_Item; Execute replaces it on each run, and replaces
    ''' it again with a filtered copy when SetTaxPrice reports a supplier with neither purchases nor
    ''' balance.
    ''' </summary>
    Public gdtbPrint As DataTable           'ＣＳＶ出力データテーブル

    ''' <summary>
    ''' Gates the SQL logging through psbログ出力 in each query builder and the intermediate files
    ''' written by SaveFile; with False both are skipped.
    ''' </summary>
    Public gblnDebug As Boolean = False
    ''' <summary>
    ''' Rate applied to KKEI_1 amounts, which go to the Z2 columns; Execute resets it to 10 and then
    ''' takes RITU of tax code 1 valid at the To date, so a rate left by an earlier run is not
    ''' reused.
    ''' </summary>
    Public gdecTaxRate1 As Decimal = 10     '消費税率（ｎ％を Set)
    ''' <summary>
    ''' Rate applied to KKEI_2 amounts, which go to the Z1 columns; Execute resets it to 8 and then
    ''' takes RITU of tax code 2 valid at the To date.
    ''' </summary>
    Public gdecTaxRate2 As Decimal = 8      '消費税率（ｎ％を Set)
    ''' <summary>
    ''' Single shared rounding object; fncRound loads its inputs, runs sub4Out5In and reads the
    ''' output back within one call.
    ''' </summary>
    Public gobj共通4Out5in As New cls共通.mcls4Out5in

    ''' <summary>
    ''' Set by Execute before any query runs and read by GetData伝票単位 and GetData締日指定; when True they
    ''' keep the whole From–To range instead of splitting it at day 1 of To's month.
    ''' </summary>
    Private mbln同月 As Boolean = False

    ''' <summary>抽出データ格納テーブル</summary>
    Private Function CreateMainTable() As DataTable
        ' Builds the empty per-supplier result table. Its column order is the column order
        ' NewCSV_Write_Item writes. Until a pass writes them, rows added to it hold 0 in every
        ' amount and a single space in every text column.
        Dim dtb As New DataTable
        Dim prmPk As DataColumn = dtb.Columns.Add("SIIRE", GetType(Integer))
        With dtb
            ' The key on SIIRE lets ToPrintTable find a supplier's row with Rows.Find, and a
            ' second row with the same code raises an error instead of being added.
            .PrimaryKey = {prmPk}
            With .Columns
                .Add("NM", GetType(String)).DefaultValue = " "
                .Add("SIME", GetType(String)).DefaultValue = " "
                .Add("KIKAN", GetType(String)).DefaultValue = " "
                .Add("TAXCOMP", GetType(Integer)).DefaultValue = 0
                .Add("TAXKUBN", GetType(Integer)).DefaultValue = 0
                .Add("BEF_Z1_TAISYO", GetType(Decimal)).DefaultValue = 0  '（前）対象額　標準税率
                .Add("BEF_Z1_ZEIGAK", GetType(Decimal)).DefaultValue = 0  '（前）消費税額
                .Add("BEF_Z2_TAISYO", GetType(Decimal)).DefaultValue = 0  '（前）対象額　異税率
                .Add("BEF_Z2_ZEIGAK", GetType(Decimal)).DefaultValue = 0  '（前）消費税額
                .Add("AFT_Z1_TAISYO", GetType(Decimal)).DefaultValue = 0  '（今）対象額　標準税率
                .Add("AFT_Z1_ZEIGAK", GetType(Decimal)).DefaultValue = 0  '（今）消費税額
                .Add("AFT_Z2_TAISYO", GetType(Decimal)).DefaultValue = 0  '（今）対象額　異税率
                .Add("AFT_Z2_ZEIGAK", GetType(Decimal)).DefaultValue = 0  '（今）消費税額
                .Add("ZGK_Z1_TAISYO", GetType(Decimal)).DefaultValue = 0  '（計）対象額　標準税率
                .Add("ZGK_Z1_ZEIGAK", GetType(Decimal)).DefaultValue = 0  '（計）消費税額
                .Add("ZGK_Z2_TAISYO", GetType(Decimal)).DefaultValue = 0  '（計）対象額　異税率
                .Add("ZGK_Z2_ZEIGAK", GetType(Decimal)).DefaultValue = 0  '（計）消費税額
                .Add("SGK_ZS_TAISYO", GetType(Decimal)).DefaultValue = 0  '（合計）対象額
                .Add("SGK_ZS_ZEIGAK", GetType(Decimal)).DefaultValue = 0  '（合計）消費税額
                ' Filled only by SetTaxPrice for suppliers whose grand total is 0 while rbn2_1 is
                ' checked; Execute filters rows on it, but it is left out of the CSV.
                .Add("ZAN", GetType(Decimal)).DefaultValue = 0  '前月繰越
                .Add("ZAN_DATE", GetType(Integer)).DefaultValue = 0  '期情報
            End With
            ' Sets the order in which NewCSV_Write_Item writes rows: by supplier code when rbn1_1
            ' is checked, otherwise by name.
            If gFrmプリント範囲.rbn1_1.Checked = True Then
                .DefaultView.Sort = "SIIRE"
            Else
                .DefaultView.Sort = "NM"
            End If
        End With
        Return dtb
    End Function

    ''' <summary>出力データ作成</summary>
    Public Function Execute() As String
        ' Returns an empty string on success or the message of the first failed check; IsDate(...)
        ' = True is evaluated before And, so both texts must parse as dates.
        If IsDate(gFrmプリント範囲.txt日付From.Text) And _
           IsDate(gFrmプリント範囲.txt日付To.Text) = True Then
        Else : Return "日付の指定値が不正です"
        End If

        ' Gives day 1 of To's month from the first eight characters of a yyyy/MM/dd text. From may
        ' be no earlier than day 1 of the month before: for To on 03/20 this is 03/01, so From on
        ' 02/01 passes and From on 01/31 is rejected.
        Dim 対象期間月 As Date = gFrmプリント範囲.txt日付To.Text.Substring(0, 8) & "01"
        Dim 時点月 As Date = gFrmプリント範囲.txt日付From.Text
        If 時点月 < 対象期間月.AddMonths(-1) Then
            Return "指定期間が２ヶ月を超えています"
        End If
        ' The supplier query fills the keyed table, so gdtbPrint starts with one row per matching
        ' supplier and the later passes only overwrite its amount columns.
        gdtbPrint = Get_対象仕入先(CreateMainTable)
        ' Only an empty supplier list stops here; suppliers without purchases go on and stay in
        ' the output unless the carry-forward filter removes them.
        If gdtbPrint.Rows.Count = 0 Then
            Return "指定締日の仕入先は在りません"
        End If
        gFrmプリント範囲.Cursor = Cursors.WaitCursor
        gFrmプリント範囲.CntFP.mcntFPstrMsg = " データの収集中・・・"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.Refresh()

        ' The To date as yyyyMMdd, the key GetTaxInfo uses to pick the rate valid at the end of
        ' the range.
        Dim intDate_To As Integer = fncCheck_CInt(gFrmプリント範囲.txt日付To.Text)

        Dim objTAX As TaxMaster.TaxInfo

        gdecTaxRate1 = 10  '消費税率（ｎ％を Set)
        objTAX = gobjTaxMF.GetTaxInfo(1, intDate_To)
        ' When no tax row exists for that date, the default set just before stays in force.
        If objTAX IsNot Nothing Then
            gdecTaxRate1 = objTAX.RITU
        End If

        gdecTaxRate2 = 8  '消費税率（ｎ％を Set)
        objTAX = gobjTaxMF.GetTaxInfo(2, intDate_To)
        If objTAX IsNot Nothing Then
            gdecTaxRate2 = objTAX.RITU
        End If

        ' Only the month digits are compared; when true, or without a closing day (the queries then
        ' do not split the range), the earlier-month passes are skipped and the current pass covers
        ' the whole range.
        mbln同月 = False
        If gFrmプリント範囲.txt日付From.Text.Substring(5, 2) = gFrmプリント範囲.txt日付To.Text.Substring(5, 2) _
           Or Val(gFrmプリント範囲.txtレポートFrom.Text) = 0 Then
            mbln同月 = True
        End If

        Dim dtbData As DataTable
        Dim lst伝票単位仕入先 As New List(Of Integer)
        Dim intSiire As Integer
        Dim intTAXCOMP As Integer
        ' TAXKUBN 1 suppliers are summed per SEQ so that tax is rounded per row. Each one is
        ' listed so the closing-day query below leaves it out and cannot overwrite its per-row
        ' taxes with that query's zero tax columns.
        For Each R As DataRow In gdtbPrint.Rows
            If CInt(R("TAXKUBN")) = 1 Then  '伝票単位、仕入先別消費税集計
                intSiire = CInt(R("SIIRE"))
                intTAXCOMP = CInt(R("TAXCOMP"))
                ' The earlier pass writes the BEF_ columns and the current pass the AFT_ columns,
                ' through the flag ToPrintTable receives.
                If mbln同月 = False Then
                    dtbData = GetData伝票単位(intSiire, True) '前月までのデータ抽出（伝票単位）
                    Dim dtbData1 As DataTable = GroupingSiire(dtbData, intTAXCOMP)
                    ToPrintTable(dtbData1, True)
                End If
                dtbData = GetData伝票単位(intSiire, False) '当月のデータ抽出（伝票単位）
                Dim dtbData2 As DataTable = GroupingSiire(dtbData, intTAXCOMP)
                ToPrintTable(dtbData2, False)

                lst伝票単位仕入先.Add(intSiire)
            End If
        Next

        ' Must run after the loop above, because it needs the complete list of per-row suppliers
        ' to exclude.
        If mbln同月 = False Then
            dtbData = GetData締日指定(lst伝票単位仕入先, True) '前月までのデータ抽出（締日指定）
            ToPrintTable(dtbData, True)
        End If

        dtbData = GetData締日指定(lst伝票単位仕入先, False) '当月のデータ抽出（締日指定）
        ToPrintTable(dtbData, False)

        ' Fills the labels, the tax of non-TAXKUBN-1 suppliers, the totals and the balances; True
        ' means at least one supplier has neither purchases nor a carry-forward balance.
        Dim blnZandaka As Boolean = SetTaxPrice()

        SaveFile("_4_最終", gdtbPrint)

        If blnZandaka = True Then '繰越残高の表示がある時、繰越を取得し残高の無い当月支払のみのデータは削除する

            ' Clone copies the columns and key but no rows. Only suppliers with a nonzero grand
            ' total or a nonzero balance are imported, so rows with zero purchases and zero
            ' balance drop out.
            Dim dtbBack As DataTable = gdtbPrint.Clone
            For Each R As DataRow In gdtbPrint.Rows
                If CDec(R("SGK_ZS_TAISYO")) <> 0 OrElse CDec(R("ZAN")) <> 0 Then
                    dtbBack.ImportRow(R)
                End If
            Next

            ' Clone does not carry the DefaultView sort, so it is set again to keep
            ' NewCSV_Write_Item's row order.
            dtbBack.DefaultView.Sort = gdtbPrint.DefaultView.Sort
            gdtbPrint = dtbBack

        End If

        ' Only this failure path restores the cursor and clears the progress message; the success
        ' path returns with them still set.
        If gdtbPrint.Rows.Count = 0 Then
            gFrmプリント範囲.Cursor = Cursors.Default
            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            gFrmプリント範囲.Refresh()
            Return "指定条件の有効なデータは在りませんでした"
        End If
        Return ""

    End Function

    ''' <summary>
    ''' 指定条件の仕入先を取得
    ''' </summary>
    ''' <param name="dtbData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Get_対象仕入先(ByVal dtbData As DataTable) As DataTable

        ' Fills dtbData with the code, name, TAXCOMP and TAXKUBN of each supplier of company
        ' gintIni会社 that matches the form's code range and closing day, ordered by code; every
        ' form box read here must hold an integer, or CInt throws.
        Dim intSITE_From As Integer    '店舗コード FROM
        Dim intSITE_To As Integer      '店舗コード TO

        Dim intSIIRE_From As Integer '仕入先 FROM
        Dim intSIIRE_To As Integer   '仕入先 TO
        Dim Sql As New StringBuilder

        intSITE_From = CInt(gFrmプリント範囲.txt店舗From.Text)
        intSITE_To = CInt(gFrmプリント範囲.txt店舗To.Text)

        intSIIRE_From = CInt(gFrmプリント範囲.txt仕入先From.Text)
        intSIIRE_To = CInt(gFrmプリント範囲.txt仕入先To.Text)
        Dim intSIME As Integer = CInt(gFrmプリント範囲.txtレポートFrom.Text)

        Sql.AppendLine(" select ")
        Sql.AppendLine("  coalesce(S.CD  , 0  ) as SIIRE ")
        Sql.AppendLine(" ,coalesce(S.NM  , ' ') as NM    ")
        Sql.AppendLine(" ,coalesce(S.TAXCOMP,0) as TAXCOMP ")
        Sql.AppendLine(" ,coalesce(S.TAXKUBN,0) as TAXKUBN ")

        Sql.AppendLine(" from SIIRE S")

        '2016/03/17 営業仕様に合わせた（改修） -------------------- START --------------------
        Sql.AppendLine(" where S.KAISYA  = " & gintIni会社)
        ' Equal bounds select one code; the default full range 0 to 999999 adds no condition, so
        ' every supplier of the company is read; any other pair becomes a between.
        If intSIIRE_From = intSIIRE_To Then
            Sql.AppendLine("   and S.CD = " & intSIIRE_From)
        ElseIf intSIIRE_From <> 0 Or intSIIRE_To <> 999999 Then
            Sql.AppendLine("   and S.CD between " & intSIIRE_From & " and " & intSIIRE_To)
        End If

        ' Closing day 0 reads suppliers regardless of closing day; otherwise either of the
        ' supplier's two closing days may match.
        If intSIME > 0 Then
            Sql.AppendLine("   and ( S.SIME1 = " & intSIME & " or S.SIME2 = " & intSIME & " )")
        End If
        '2016/03/17 営業仕様に合わせた（改修） -------------------- END   --------------------
        Sql.AppendLine(" order by S.CD")

        If gblnDebug = True Then
            gobjCommDB.psbログ出力(vbCrLf & Sql.ToString)
        End If

        ' Rows go into the table passed in, so they take its key and column defaults.
        gobjTenpo.pfcSQL_DataTable_EXEC(Sql.ToString, dtbData)

        SaveFile("_1_仕入先", dtbData)

        Return dtbData

    End Function

    ''' <summary>
    '''  伝票単位の抽出データ  日付：半期初日～終了月(対象+当月)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetData伝票単位(ByVal intSiire As Integer, ByVal bln前月 As Boolean) As DataTable

        ' Returns one row per SEQ of one supplier's purchase records in the date range, with the
        ' amount split into KKEI_1, KKEI_2 and KKEI_0 and both tax columns at 0 for GroupingSiire
        ' to fill.
        Dim intSITE_From As Integer    '店舗コード From  
        Dim intSITE_To As Integer      '店舗コード To  
        Dim Sql As New StringBuilder
        Dim dtb As New DataTable

        intSITE_From = CInt(gFrmプリント範囲.txt店舗From.Text)
        intSITE_To = CInt(gFrmプリント範囲.txt店舗To.Text)

        ' Dates become yyyyMMdd digits, compared as numbers with DDATE.
        Dim strDate_From As String = gFrmプリント範囲.txt日付From.Text.Replace("/", "")
        Dim strDate_To As String = gFrmプリント範囲.txt日付To.Text.Replace("/", "")
        Dim intSIME As Integer = CInt(gFrmプリント範囲.txtレポートFrom.Text)

        '合計消費税額の表示がある時
        If CInt(gFrmプリント範囲.txtレポートFrom.Text) = 0 Or mbln同月 = True Then
            'Nothing
        Else
            '2016/02/03 税制対応に伴う改修
            Dim dtm As Date = gFrmプリント範囲.txt日付To.Text
            ' With a closing day and different months, the range is split at day 1 of To's month.
            ' For example, From 02/21 and To 03/20 give 02/21 to the last day of February for the
            ' earlier pass and 03/01 to 03/20 for the current one.
            If bln前月 = True Then
                Dim dtmFT As Date = dtm.ToString("yyyy/MM") & "/01"
                strDate_To = dtmFT.AddDays(-1).ToString("yyyyMMdd")
            Else
                strDate_From = dtm.ToString("yyyyMM") & "01"
            End If
        End If

        Sql.AppendLine(" select ")
        Sql.AppendLine("  coalesce(M.SIIRE, 0) as SIIRE ")
        Sql.AppendLine(" ,coalesce(M.SEQ, 0) as SEQ ")
        '2016/02/03 税制対応に伴う改修 ---------------------- START --------------------
        Sql.AppendLine(" ,sum( ")
        ' Records with TAXNO_D null, 0 or 1 go to KKEI_1 and records with TAXNO_D 2 go to KKEI_2,
        ' both only when TAXKUBN is not 2. TAXKUBN 2 goes to KKEI_0, and a null TAXKUBN falls in
        ' none of the three sums.
        Sql.AppendLine("  case ")
        ' 2021/02/26    軽減税率時に 5 対応がされておらず 8% 仕入先しか表示されない事象の対応 2021/02/26
        Sql.AppendLine("   when coalesce(M.TAXNO_D, 0) <= 1 and M.TAXKUBN <> 2 then coalesce(M.KKEI, 0)")
        Sql.AppendLine("   else 0")
        Sql.AppendLine("  end ) as KKEI_1")
        '2016/02/03 税制対応に伴う改修 ---------------------- END   --------------------
        Sql.AppendLine(" ,0 as KKEI_1_TAX ")
        Sql.AppendLine(" ,sum( ")
        Sql.AppendLine("  case ")
        ' 2021/02/26    軽減税率時に 5 対応がされておらず 8% 仕入先しか表示されない事象の対応 2021/02/26
        Sql.AppendLine("   when coalesce(M.TAXNO_D, 0) = 2 and M.TAXKUBN <> 2 then coalesce(M.KKEI, 0)")
        Sql.AppendLine("   else 0")
        Sql.AppendLine("  end ) as KKEI_2")
        Sql.AppendLine(" ,0 as KKEI_2_TAX ")

        '------------2016/01/27 軽減税率対応  ST------------
        Sql.AppendLine(" ,sum( ")
        Sql.AppendLine("  case ")
        Sql.AppendLine("   when M.TAXKUBN = 2 then coalesce(M.KKEI, 0)")
        Sql.AppendLine("   else 0")
        Sql.AppendLine("  end ) as KKEI_0")
        '------------2016/01/27 軽減税率対応  ED------------

        Sql.AppendLine(" from SITZM M")

        If intSIME > 0 Then
            ' The join is needed only for the closing-day condition below, which reads S.SIME1 and
            ' S.SIME2.
            Sql.AppendLine(" left join SIIRE S on( M.KAISYA = S.KAISYA and M.SIIRE = S.CD)")
        End If

        Sql.AppendLine(" where M.KAISYA  = " & gintIni会社)
        Sql.AppendLine("   and M.SIIRE = " & intSiire)
        Sql.AppendLine("   and M.DDATE between " & strDate_From & " and " & strDate_To)

        '2016/02/03 税制対応に伴う改修 ---------------------- START --------------------
        Sql.AppendLine("   and M.KUBN in ( 1,11,21,2,12,3,13,23 ) ")
        '2016/02/03 税制対応に伴う改修 ---------------------- END   --------------------

        Sql.AppendLine("   and M.MKUBN = 0")
        Sql.AppendLine("   and M.ITAK = 0")

        ' A hidden upper store box or equal bounds restrict the query to the From store; the
        ' default full range 0 to 99999 adds no condition; anything else becomes a between.
        If intSITE_From = intSITE_To Or gFrmプリント範囲.txt店舗To.Visible = False Then
            Sql.AppendLine("   and M.TENPO = " & intSITE_From)
        ElseIf intSITE_From <> 0 Or intSITE_To <> 99999 Then
            Sql.AppendLine("   and M.TENPO between " & intSITE_From & " and " & intSITE_To)
        End If

        Sql.AppendLine("   and M.DELDATE = 0")

        If intSIME > 0 Then
            Sql.AppendLine("   and ( S.SIME1 = " & intSIME & " or S.SIME2 = " & intSIME & " )")
        End If

        ' Grouping by SEQ as well gives one row per SEQ, which GroupingSiire needs in order to
        ' round tax row by row.
        Sql.AppendLine(" group by M.SIIRE, SEQ")
        Sql.AppendLine(" order by M.SIIRE, SEQ")

        If gblnDebug = True Then
            gobjCommDB.psbログ出力(vbCrLf & Sql.ToString)
        End If

        gobjTenpo.pfcSQL_DataTable_EXEC(Sql.ToString, dtb)

        ' The file name carries the actual range, so the earlier and current passes write to
        ' different files.
        SaveFile("_2_伝票単位" & strDate_From & "-" & strDate_To, dtb)

        Return dtb

    End Function

    ''' <summary>
    '''  締日指定の抽出データ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetData締日指定(ByVal lst伝票単位仕入先 As List(Of Integer), ByVal bln前月 As Boolean) As DataTable

        ' Same sums as GetData伝票単位, but over the form's supplier range and grouped to one row per
        ' supplier, with tax left at 0 for SetTaxPrice to compute on the supplier totals.
        Dim intSITE_From As Integer    '店舗コード From  
        Dim intSITE_To As Integer      '店舗コード To  
        Dim Sql As New StringBuilder
        Dim dtb As New DataTable

        Dim intSIIRE_From As Integer '仕入先 FROM
        Dim intSIIRE_To As Integer   '仕入先 TO

        intSITE_From = CInt(gFrmプリント範囲.txt店舗From.Text)
        intSITE_To = CInt(gFrmプリント範囲.txt店舗To.Text)

        intSIIRE_From = CInt(gFrmプリント範囲.txt仕入先From.Text)
        intSIIRE_To = CInt(gFrmプリント範囲.txt仕入先To.Text)

        Dim strDate_From As String = gFrmプリント範囲.txt日付From.Text.Replace("/", "")
        Dim strDate_To As String = gFrmプリント範囲.txt日付To.Text.Replace("/", "")
        Dim intSIME As Integer = CInt(gFrmプリント範囲.txtレポートFrom.Text)

        '合計消費税額の表示がある時
        If CInt(gFrmプリント範囲.txtレポートFrom.Text) = 0 Or mbln同月 = True Then
            'Nothing
        Else
            Dim dtm As Date = gFrmプリント範囲.txt日付To.Text
            ' Same split at day 1 of To's month as in GetData伝票単位, so both paths cover identical
            ' days in each pass.
            If bln前月 = True Then
                Dim dtmFT As Date = dtm.ToString("yyyy/MM") & "/01"
                Dim dtmTT As Date = dtmFT.AddDays(-1)
                strDate_To = dtmTT.ToString("yyyyMMdd")
            Else
                strDate_From = dtm.ToString("yyyyMM") & "01"
            End If
        End If

        Sql.AppendLine(" select ")
        Sql.AppendLine("  coalesce(M.SIIRE, 0) as SIIRE ")
        '2016/02/03 税制対応に伴う改修 ---------------------- START --------------------
        Sql.AppendLine(" ,sum( ")
        Sql.AppendLine("  case ")
        ' 2021/02/26    軽減税率時に 5 対応がされておらず 8% 仕入先しか表示されない事象の対応 2021/02/26
        Sql.AppendLine("   when coalesce(M.TAXNO_D, 0) <= 1 and M.TAXKUBN <> 2 then coalesce(M.KKEI, 0)")
        Sql.AppendLine("   else 0")
        Sql.AppendLine("  end ) as KKEI_1")
        '2016/02/03 税制対応に伴う改修 ---------------------- END   --------------------
        Sql.AppendLine(" ,0 as KKEI_1_TAX ")
        '2016/02/03 税制対応に伴う改修 ---------------------- START --------------------
        Sql.AppendLine(" ,sum( ")
        Sql.AppendLine("  case ")
        ' 2021/02/26    軽減税率時に 5 対応がされておらず 8% 仕入先しか表示されない事象の対応 2021/02/26
        Sql.AppendLine("   when coalesce(M.TAXNO_D, 0) = 2 and M.TAXKUBN <> 2 then coalesce(M.KKEI, 0)")
        Sql.AppendLine("   else 0")
        Sql.AppendLine("  end ) as KKEI_2")
        '2016/02/03 税制対応に伴う改修 ---------------------- END   --------------------
        Sql.AppendLine(" ,0 as KKEI_2_TAX ")

        '------------2016/01/27 軽減税率対応  ST------------
        Sql.AppendLine(" ,sum( ")
        Sql.AppendLine("  case ")
        Sql.AppendLine("   when M.TAXKUBN = 2 then coalesce(M.KKEI, 0)")
        Sql.AppendLine("   else 0")
        Sql.AppendLine("  end ) as KKEI_0")
        '------------2016/01/27 軽減税率対応  ED------------

        Sql.AppendLine(" from SITZM M")

        If intSIME > 0 Then
            Sql.AppendLine(" left join SIIRE S on( M.KAISYA = S.KAISYA and M.SIIRE = S.CD)")
        End If

        Sql.AppendLine(" where M.KAISYA  = " & gintIni会社)
        If intSIIRE_From = intSIIRE_To Then
            Sql.AppendLine("   and M.SIIRE = " & intSIIRE_From)
        ElseIf intSIIRE_From <> 0 Or intSIIRE_To <> 999999 Then
            Sql.AppendLine("   and M.SIIRE between " & intSIIRE_From & " and " & intSIIRE_To)
        End If
        ' Adds one not-equal condition per per-row supplier; an empty list adds none, and a listed
        ' supplier never gets a row from this query.
        For Each Siire As Integer In lst伝票単位仕入先
            Sql.AppendLine("   and M.SIIRE <> " & Siire)
        Next
        Sql.AppendLine("   and M.DDATE between " & strDate_From & " and " & strDate_To)

        '2016/02/03 税制対応に伴う改修 ---------------------- START --------------------
        Sql.AppendLine("   and M.KUBN in ( 1,11,21,2,12,3,13,23 ) ")
        '2016/02/03 税制対応に伴う改修 ---------------------- END   --------------------

        Sql.AppendLine("   and M.MKUBN = 0")
        Sql.AppendLine("   and M.ITAK = 0")

        If intSITE_From = intSITE_To Or gFrmプリント範囲.txt店舗To.Visible = False Then
            Sql.AppendLine("   and M.TENPO = " & intSITE_From)
        ElseIf intSITE_From <> 0 Or intSITE_To <> 99999 Then
            Sql.AppendLine("   and M.TENPO between " & intSITE_From & " and " & intSITE_To)
        End If

        Sql.AppendLine("   and M.DELDATE = 0")

        If intSIME > 0 Then
            Sql.AppendLine("   and ( S.SIME1 = " & intSIME & " or S.SIME2 = " & intSIME & " )")
        End If

        ' One row per supplier, so ToPrintTable writes each supplier once per pass.
        Sql.AppendLine(" group by M.SIIRE")
        Sql.AppendLine(" order by M.SIIRE")

        If gblnDebug = True Then
            gobjCommDB.psbログ出力(vbCrLf & Sql.ToString)
        End If

        gobjTenpo.pfcSQL_DataTable_EXEC(Sql.ToString, dtb)

        SaveFile("_3_締日指定" & strDate_From & "-" & strDate_To, dtb)

        Return dtb

    End Function

    ''' <summary>
    ''' 伝票単位で仕入先の金額を集計した合計行を作成する
    ''' </summary>
    ''' <param name="dtbData">伝票単位の抽出データ</param>
    ''' <param name="intTAXCOMP">消費税計算区分</param>
    ''' <returns>集計行</returns>
    ''' <remarks></remarks>
    Private Function GroupingSiire(ByVal dtbData As DataTable,
                                   ByVal intTAXCOMP As Integer) As DataTable
        ' Collapses one supplier's per-SEQ rows into a single row whose tax is the sum of taxes
        ' rounded row by row. For example, two rows of 15 at 10 percent each round 1.5 before
        ' adding, which need not equal the tax SetTaxPrice rounds once on 30.
        Dim lstSEQ As New List(Of Integer)
        Dim dec対象額 As Decimal
        Dim dec消費税額 As Decimal
        Dim dec対象額_今_W As Decimal = 0D
        Dim dec消費税額_今_W As Decimal = 0D
        Dim dec対象額_今_N As Decimal = 0D
        Dim dec消費税額_今_N As Decimal = 0D
        Dim intSEQ As Integer

        '支払ナンバーの取得
        For Each r As DataRow In dtbData.Rows
            ' Collects the distinct SEQ values in first-seen order; each row has exactly one SEQ,
            ' so the loops below visit every row exactly once.
            intSEQ = CInt(r("SEQ"))
            If lstSEQ.Contains(intSEQ) = False Then
                lstSEQ.Add(intSEQ)
            End If
        Next

        '支払ナンバーで集計
        For Each intSEQ_S As Integer In lstSEQ
            Dim rs() As DataRow = dtbData.Select("SEQ = " & intSEQ_S.ToString)
            For Each r As DataRow In rs
                '軽減税率対応２（外税）
                dec対象額 = CDec(r("KKEI_2"))
                ' KKEI_2 is taxed at gdecTaxRate2 and KKEI_1 at gdecTaxRate1, rounded to 0
                ' decimals in the mode given by the supplier's TAXCOMP.
                dec消費税額 = fncRound(dec対象額 * gdecTaxRate2 / 100, 0, intTAXCOMP)
                dec対象額_今_W += dec対象額
                dec消費税額_今_W += dec消費税額
                '軽減税率対応１（外税）
                dec対象額 = CDec(r("KKEI_1")) '2015/12/16
                dec消費税額 = fncRound(dec対象額 * gdecTaxRate1 / 100, 0, intTAXCOMP)
                dec対象額_今_N += dec対象額
                dec消費税額_今_N += dec消費税額
            Next
        Next

        '集計行の出力
        Dim dtbData_Wrk As DataTable = dtbData.Clone
        Dim prmNew_R As DataRow

        ' A supplier with no records in the range yields an empty table, so ToPrintTable writes
        ' nothing and that pass's columns keep 0.
        If dtbData.Rows.Count = 0 Then
            Return dtbData_Wrk
        End If

        ' Only SIIRE and the four amount and tax columns are set, which are the only columns
        ' ToPrintTable reads.
        prmNew_R = dtbData_Wrk.NewRow
        prmNew_R("SIIRE") = dtbData.Rows(0)("SIIRE")
        '軽減税率対応２（外税）
        prmNew_R("KKEI_2") = dec対象額_今_W
        prmNew_R("KKEI_2_TAX") = dec消費税額_今_W
        '軽減税率対応１（外税）
        prmNew_R("KKEI_1") = dec対象額_今_N '2015/12/16
        prmNew_R("KKEI_1_TAX") = dec消費税額_今_N '2015/12/16

        dtbData_Wrk.Rows.Add(prmNew_R)

        Return dtbData_Wrk
    End Function

    ''' <summary>集計データの印刷用書き込み</summary>
    ''' <param name="dtbData">集計データ(支払単位)に伝票単位集計の合計行追加されたもの</param>
    ''' <param name="bln前月">True:前月まで False:当月対象</param>
    ''' <remarks></remarks>
    Private Sub ToPrintTable(ByVal dtbData As DataTable, ByVal bln前月 As Boolean)
        ' Copies each row's amounts into gdtbPrint by SIIRE: KKEI_2 and its tax go to the Z1
        ' columns, KKEI_1 and its tax to the Z2 columns, BEF_ for the earlier pass and AFT_ for
        ' the current one. Values are assigned, not added, so each supplier must appear only once
        ' per pass.
        Dim objKey(0) As Object
        Dim prmOld_R As DataRow     '書込み先行
        Dim prmNew_R As DataRow     '書込み元行

        For Each prmNew_R In dtbData.Rows
            objKey(0) = prmNew_R("SIIRE")
            prmOld_R = gdtbPrint.Rows.Find(objKey)
            ' A supplier missing from the supplier list gets a new row with NM a space and TAXCOMP
            ' and TAXKUBN 0, so SetTaxPrice later treats it as a closing-day supplier and rounds
            ' its tax with mode 0.
            If prmOld_R Is Nothing Then
                'テーブル(gdtbPrint)に存在しなかったら追加
                prmOld_R = gdtbPrint.NewRow
                prmOld_R("SIIRE") = prmNew_R("SIIRE")

                If bln前月 = True Then
                    prmOld_R("BEF_Z1_TAISYO") = prmNew_R("KKEI_2")     '（前）対象額　標準税率
                    prmOld_R("BEF_Z1_ZEIGAK") = prmNew_R("KKEI_2_TAX") '（前）消費税額
                    prmOld_R("BEF_Z2_TAISYO") = prmNew_R("KKEI_1")     '（前）対象額　異税率
                    prmOld_R("BEF_Z2_ZEIGAK") = prmNew_R("KKEI_1_TAX") '（前）消費税額
                Else
                    prmOld_R("AFT_Z1_TAISYO") = prmNew_R("KKEI_2")     '（今）対象額　標準税率
                    prmOld_R("AFT_Z1_ZEIGAK") = prmNew_R("KKEI_2_TAX") '（今）消費税額
                    prmOld_R("AFT_Z2_TAISYO") = prmNew_R("KKEI_1")     '（今）対象額　異税率
                    prmOld_R("AFT_Z2_ZEIGAK") = prmNew_R("KKEI_1_TAX") '（今）消費税額
                End If

                gdtbPrint.Rows.Add(prmOld_R)
            Else
                'テーブルに存在したら集計値保持
                If bln前月 = True Then
                    prmOld_R("BEF_Z1_TAISYO") = prmNew_R("KKEI_2")     '（前）対象額　標準税率
                    prmOld_R("BEF_Z1_ZEIGAK") = prmNew_R("KKEI_2_TAX") '（前）消費税額
                    prmOld_R("BEF_Z2_TAISYO") = prmNew_R("KKEI_1")     '（前）対象額　異税率
                    prmOld_R("BEF_Z2_ZEIGAK") = prmNew_R("KKEI_1_TAX") '（前）消費税額
                Else
                    prmOld_R("AFT_Z1_TAISYO") = prmNew_R("KKEI_2")     '（今）対象額　標準税率
                    prmOld_R("AFT_Z1_ZEIGAK") = prmNew_R("KKEI_2_TAX") '（今）消費税額
                    prmOld_R("AFT_Z2_TAISYO") = prmNew_R("KKEI_1")     '（今）対象額　異税率
                    prmOld_R("AFT_Z2_ZEIGAK") = prmNew_R("KKEI_1_TAX") '（今）消費税額
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 各種額算出
    ''' </summary>
    ''' <remarks></remarks>
    Private Function SetTaxPrice() As Boolean

        ' Set True when a supplier with no purchases in the range also has no carry-forward
        ' balance; Execute then drops such rows.
        Dim blnZero As Boolean = False
        Dim dec対象額 As Decimal

        Dim intTAXCOMP As Integer

        Dim strSIME As String = gFrmプリント範囲.txtレポートFrom.Text
        ' KIKAN shows the month and day of both ends, e.g. 02/21～03/20, taken from the text after
        ' the year and slash.
        Dim strThisMonth As String = gFrmプリント範囲.txt日付From.Text.Substring(5) & "～" & gFrmプリント範囲.txt日付To.Text.Substring(5)
        ' SIME shows the day of the To date when a closing day is given, otherwise a single space.
        If Val(strSIME) = 0 Then
            strSIME = " "
        Else
            strSIME = gFrmプリント範囲.txt日付To.Text.Substring(8, 2)
        End If

        For i As Integer = 0 To gdtbPrint.Rows.Count - 1
            Dim r As DataRow = gdtbPrint.Rows(i)
            r("SIME") = strSIME
            r("KIKAN") = strThisMonth

            intTAXCOMP = CInt(r("TAXCOMP"))
            '軽減税率対応２（外税）
            If CInt(r("TAXKUBN")) <> 1 Then
                '前月額残額（今月額も同様）
                dec対象額 = CDec(r("BEF_Z1_TAISYO"))
                ' Suppliers other than TAXKUBN 1 arrive with tax 0 from GetData締日指定, so their tax
                ' is computed here on each pass total; TAXKUBN 1 suppliers keep the per-row taxes
                ' from GroupingSiire.
                r("BEF_Z1_ZEIGAK") = fncRound(dec対象額 * gdecTaxRate2 / 100, 0, intTAXCOMP)
                '軽減税率対応
                dec対象額 = CDec(r("BEF_Z2_TAISYO"))
                r("BEF_Z2_ZEIGAK") = fncRound(dec対象額 * gdecTaxRate1 / 100, 0, intTAXCOMP)
                '軽減税率対応２
                dec対象額 = CDec(r("AFT_Z1_TAISYO"))
                r("AFT_Z1_ZEIGAK") = fncRound(dec対象額 * gdecTaxRate2 / 100, 0, intTAXCOMP)
                '軽減税率対応　１
                dec対象額 = CDec(r("AFT_Z2_TAISYO"))
                r("AFT_Z2_ZEIGAK") = fncRound(dec対象額 * gdecTaxRate1 / 100, 0, intTAXCOMP)
            End If

                '軽減税率対応
                '仕入先額（計）対象額
                dec対象額 = CDec(r("BEF_Z1_TAISYO"))
                ' Combined amounts add both passes, and for every supplier, TAXKUBN 1 included,
                ' the combined tax is rounded once on that sum, so it can differ from BEF tax plus
                ' AFT tax.
                r("ZGK_Z1_TAISYO") = dec対象額 + CDec(r("AFT_Z1_TAISYO"))
                '消費税額
                dec対象額 = CDec(r("ZGK_Z1_TAISYO"))
                r("ZGK_Z1_ZEIGAK") = fncRound(dec対象額 * gdecTaxRate2 / 100, 0, intTAXCOMP)

                '（計）対象額
                dec対象額 = CDec(r("BEF_Z2_TAISYO"))
                r("ZGK_Z2_TAISYO") = dec対象額 + CDec(r("AFT_Z2_TAISYO"))
                '消費税額
                dec対象額 = CDec(r("ZGK_Z2_TAISYO"))
                r("ZGK_Z2_ZEIGAK") = fncRound(dec対象額 * gdecTaxRate1 / 100, 0, intTAXCOMP)

                '合計額　対象額
                dec対象額 = CDec(r("ZGK_Z1_TAISYO"))
                ' The grand totals add the Z1 and Z2 amounts and taxes, with no further rounding.
                r("SGK_ZS_TAISYO") = dec対象額 + CDec(r("ZGK_Z2_TAISYO"))
                '合計額　消費税額
                dec対象額 = CDec(r("ZGK_Z1_ZEIGAK"))
                r("SGK_ZS_ZEIGAK") = dec対象額 + CDec(r("ZGK_Z2_ZEIGAK"))

            ' The carry-forward balance is looked up only when rbn2_1 is checked and only for
            ' suppliers whose grand total is 0; all others keep ZAN 0.
            If gFrmプリント範囲.rbn2_1.Checked = True Then
                If CDec(r("SGK_ZS_TAISYO")) = 0 Then

                    Dim dtb繰越 As DataTable = Get_繰越残高(CInt(r("SIIRE")))
                    ' No earlier balance record gives no rows and leaves ZAN at 0, which counts as
                    ' a zero balance.
                    If dtb繰越.Rows.Count > 0 Then
                        r("ZAN") = CDec(dtb繰越.Rows(0)("GZAN"))
                        r("ZAN_DATE") = CDec(dtb繰越.Rows(0)("GDATE"))
                    End If
                    If CDec(r("ZAN")) = 0 Then
                        blnZero = True
                    End If
                End If

            End If

        Next

        Return blnZero

    End Function

    ''' <summary>
    ''' Looks up intSiire in a table with SIIRE, NM, TAXCOMP and TAXKUBN columns and returns those
    ''' values; with no match NM is an empty string and the two codes keep the structure's defaults.
    ''' </summary>
    Private Function GetSiireInfo(ByVal intSiire As Integer,
                                  ByVal dtb仕入先 As DataTable) As clsSIIRE.mclsSIIRE.Data

        Dim rs() As DataRow
        Dim structSIIRE As New clsSIIRE.mclsSIIRE.Data
        structSIIRE.mstrNM = ""

        rs = dtb仕入先.Select("SIIRE = " & intSiire.ToString)
        If rs.Length > 0 Then
            structSIIRE.mstrNM = rs(0)("NM").ToString
            structSIIRE.mintTAXCOMP = CInt(rs(0)("TAXCOMP"))
            structSIIRE.mintTAXKUBN = CInt(rs(0)("TAXKUBN"))
        End If

        Return structSIIRE

    End Function

    ''' <summary>
    ''' Returns at most one row: the supplier's balance GZAN, summed over the selected stores, on
    ''' its latest balance date GDATE strictly before the To date.
    ''' </summary>
    Private Function Get_繰越残高(ByVal intSiire As Integer) As DataTable

        Dim intSITE_From As Integer    '店舗コード From  
        Dim intSITE_To As Integer      '店舗コード To  
        Dim Sql As New StringBuilder

        Dim dtb繰越残高 As New DataTable

        intSITE_From = CInt(gFrmプリント範囲.txt店舗From.Text)
        intSITE_To = CInt(gFrmプリント範囲.txt店舗To.Text)
        Dim strDate_To As String = gFrmプリント範囲.txt日付To.Text.Replace("/", "")

        ' KURI finds that latest date; when no record qualifies its max is null, the equality
        ' below matches nothing and the result is empty.
        Sql.AppendLine(" with KURI as ( ")
        Sql.AppendLine(" select ")
        Sql.AppendLine("  max(coalesce(T.S_DATE, 0)) as S_DATE")
        Sql.AppendLine(" from SITZT T ")
        Sql.AppendLine(" where T.KAISYA  = " & gintIni会社)
        Sql.AppendLine("   and T.KUBN = 0 ")
        Sql.AppendLine("   and T.DELDATE = 0")
        Sql.AppendLine("   and T.ITAK = 0 ")
        ' Strictly before, so a balance recorded on the To date itself is not used.
        Sql.AppendLine("   and T.S_DATE < " & strDate_To)
        Sql.AppendLine("   and T.SIIRE = " & intSiire)

        If intSITE_From = intSITE_To Or gFrmプリント範囲.txt店舗To.Visible = False Then
            Sql.AppendLine("   and T.TENPO = " & intSITE_From)
        ElseIf intSITE_From <> 0 Or intSITE_To <> 99999 Then
            Sql.AppendLine("   and T.TENPO between " & intSITE_From & " and " & intSITE_To)
        End If
        Sql.AppendLine(" ) ")

        Sql.AppendLine(" select ")
        Sql.AppendLine("  coalesce(T.SIIRE, 0)       as GSIIRE ")
        Sql.AppendLine(" ,max(coalesce(T.S_DATE, 0)) as GDATE")
        ' ZAN is summed over the selected stores' records on that date, e.g. balances of 300 and
        ' 200 in two stores give 500.
        Sql.AppendLine(" ,sum(coalesce(T.ZAN, 0))    as GZAN")
        Sql.AppendLine(" from SITZT T, KURI")

        Sql.AppendLine(" where T.KAISYA  = " & gintIni会社)
        Sql.AppendLine("   and T.KUBN = 0 ")
        Sql.AppendLine("   and T.DELDATE = 0")
        Sql.AppendLine("   and T.ITAK = 0 ")

        If intSITE_From = intSITE_To Or gFrmプリント範囲.txt店舗To.Visible = False Then
            Sql.AppendLine("   and T.TENPO = " & intSITE_From)
        ElseIf intSITE_From <> 0 Or intSITE_To <> 99999 Then
            Sql.AppendLine("   and T.TENPO between " & intSITE_From & " and " & intSITE_To)
        End If

        Sql.AppendLine("   and T.S_DATE = KURI.S_DATE")
        Sql.AppendLine("   and T.SIIRE = " & intSiire)
        Sql.AppendLine(" group by T.SIIRE")

        If gblnDebug = True Then
            gobjCommDB.psbログ出力(vbCrLf & Sql.ToString)
        End If

        gobjTenpo.pfcSQL_DataTable_EXEC(Sql.ToString, dtb繰越残高)

        Return dtb繰越残高

    End Function

    ''' <summary>
    ''' 文字列(yyyy/MM/dd)を整数(yyyyMMdd)に変換する
    ''' 引数が空文字の場合は0
    ''' </summary>
    ''' <param name="strValue">日付文字列(yyyy/MM/dd)</param>
    ''' <returns>日付整数(yyyyMMdd)</returns>
    ''' <remarks></remarks>
    Public Function fncCheck_CInt(ByVal strValue As String) As Integer
        ' Blank or whitespace-only text gives 0. Otherwise commas, slashes and colons are removed
        ' before CInt, so 1,234 gives 1234 and a yyyy/MM/dd text gives yyyyMMdd, while text that
        ' is still not a number makes CInt throw.
        If Trim(strValue) = "" Then
            fncCheck_CInt = 0
            Exit Function
        End If

        Dim strInp As String = Replace(strValue, ",", "")
        strInp = Replace(strInp, "/", "")
        strInp = Replace(strInp, ":", "")

        fncCheck_CInt = CInt(strInp)
    End Function

    ''' <summary>
    ''' 四捨五入または五捨六入を行う
    ''' </summary>
    ''' <param name="decValue">変換する数値</param>
    ''' <param name="intDigit">小数点以下の桁数</param>
    ''' <param name="int小数端数計算">小数端数計算</param>
    ''' <returns>四捨五入または五捨六入した値(Decimal)</returns>
    ''' <remarks></remarks>
    Public Function fncRound(ByVal decValue As Decimal,
                             ByVal intDigit As Integer,
                             ByVal int小数端数計算 As Integer) As Decimal
        ' Writes the value, rounding mode and digit count into the shared object, runs sub4Out5In
        ' and reads mdecOutData back; every caller in this module passes 0 digits and the
        ' supplier's TAXCOMP as the mode.
        With gobj共通4Out5in
            .mdecInData = decValue
            .mintInType = int小数端数計算
            .mintInKETA = intDigit

            .sub4Out5In()
        End With

        Return gobj共通4Out5in.mdecOutData
    End Function

    '１行出力
    Public Function NewCSV_Write_Item() As Boolean

        ' Writes one CSV line per row of gdtbPrint's DefaultView, in the sort set by
        ' CreateMainTable. Returns False and stops at the first line pfcCSV_Write_Item rejects;
        ' otherwise returns True, including for an empty table.
        Dim r As DataRowView
        Dim i As Integer
        Dim c As Integer
        Dim strWork As String

        NewCSV_Write_Item = True    '--- 初期値
        '-- 書き込み行位置算出
        For i = 0 To gdtbPrint.DefaultView.Count - 1
            r = gdtbPrint.DefaultView.Item(i)

            'CSV出力
            strWork = ""
            For c = 0 To gdtbPrint.Columns.Count - 1
                '内部用の列は出力から除く
                If gdtbPrint.Columns(c).ColumnName = "TAXCOMP" _
                    Or gdtbPrint.Columns(c).ColumnName = "TAXKUBN" _
                    Or gdtbPrint.Columns(c).ColumnName = "ZAN" _
                    Or gdtbPrint.Columns(c).ColumnName = "ZAN_DATE" Then
                Else
                    ' Each kept value is followed by a comma, so every line ends with one, and
                    ' fields follow the column order of CreateMainTable.
                    strWork = strWork & r(c).ToString() & ","
                End If
            Next

            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork) = False Then
                ' The message text mstrMsg_1 is shown only when FncGET_MSG(20, 20) returns True;
                ' the write failure is reported as False either way.
                If gobjCommDB.FncGET_MSG(20, 20) = True Then
                    MsgBox(gobjCommDB.mstrMsg_1)
                End If
                NewCSV_Write_Item = False
                Exit For
            End If
        Next

    End Function

    Public Sub SaveFile(ByVal strFile As String, ByVal dtbData As DataTable)

        ' Does nothing unless gblnDebug is True; every query builder passes its result here.
        If gblnDebug = False Then
            Exit Sub
        End If

        ' Any error is shown in a message box and not raised again, so a failed write does not
        ' stop Execute.
        Try

            Dim strOut_Path As String = gstrIniCSV_WRITE_PATH
            ' The name is ProductName plus the given suffix inside gstrIniCSV_WRITE_PATH; the file
            ' is deleted first, so opening it in append mode starts an empty file.
            Dim strFile_Out As String = IO.Path.Combine(strOut_Path, Application.ProductName & strFile & ".csv")
            Dim arry(dtbData.Columns.Count - 1) As String

            If My.Computer.FileSystem.FileExists(strFile_Out) = True Then
                My.Computer.FileSystem.DeleteFile(strFile_Out)
            End If

            Using swCSVOut As New IO.StreamWriter(strFile_Out, True, Encoding.Default)

                '列名を','で区切る
                For i As Integer = 0 To dtbData.Columns.Count - 1
                    ' Header line of column names first, then one line per row in the table's own
                    ' row order.
                    arry(i) = dtbData.Columns(i).ColumnName
                Next
                'データを','で区切ってFileへWrite
                swCSVOut.WriteLine(String.Join(",", arry))

                For Each R As DataRow In dtbData.Rows
                    For i As Integer = 0 To dtbData.Columns.Count - 1
                        arry(i) = R(i).ToString
                    Next
                    swCSVOut.WriteLine(String.Join(",", arry))
                Next
            End Using
        Catch ex As Exception
            MsgBox("SaveFile Err:" & ex.Message)
        End Try

    End Sub

End Module
