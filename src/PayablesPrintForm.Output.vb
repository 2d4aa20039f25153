' Runs the output buttons of a payables print form and the queries that fill its totals. The fetch
' routines share one pattern on the shared detail form gFrm買掛売掛明細: reset its parameters, apply
' common and query-specific grouping and fetch flags, and show it as a dialog. If it is not
' cancelled, each row of gudtOutTable_1 goes to a Set routine that accumulates it. fnc買掛税率別取得 also
' posts rows into store, all-store and supplier-total rows of gdtbTaxDataTable, then corrects the
' tax on all-store rows for suppliers with tax category 0. gFrmプリント範囲_Out sends the output buttons
' either straight to report or CSV output, or through a legacy path that writes a condition file
' and waits for a data file on the Z: share.
Imports System.IO

Partial Public Class PayablesPrintForm
    Inherits System.Windows.Forms.Form

#Region "ローカル変数"

    ''' <summary>
    ''' Indexes into the gPara取得 fetch-flag array of the detail form: 31 to 33 select the
    ''' current-month, previous-month and year-to-date totals, and 36 the tax-change aggregation.
    ''' </summary>
    Private Const C_RBN1_1 As Integer = 31       '当月
    Private Const C_RBN1_2 As Integer = 32       '前月
    Private Const C_RBN1_3 As Integer = 33       '年迄
    Private Const C_RBN1_6 As Integer = 36       '消費税変更集計

    ''' <summary>
    ''' 41 and 42 index the total and per-supplier total slots; fnc買掛税率別取得 also uses them as indexes
    ''' into gPara明細.
    ''' </summary>
    Private Const C_RBN2_1 As Integer = 41       '合計
    Private Const C_RBN2_2 As Integer = 42       '仕入先計

#End Region

#Region "テーブルの初期設定用処理"

    ''' <summary>
    ''' Fills gdtbMain with the stores in the From–To store range for the current company, so the
    ''' company must be set on gobjTenpo first; the later Rows.Find on gdtbMain needs a two-column
    ''' primary key of store and supplier.
    ''' </summary>
    Private Sub subMain_Table_Date_set()

        gobjTenpo.mintKAISYA = gintIni会社
        ' CInt throws on a blank or non-numeric store field, so both fields must hold digits
        ' before this runs.
        gobjTenpo.Fnc店舗をDataTableへ(gdtbMain, CInt(gFrmプリント範囲.txt店舗From.Text), CInt(gFrmプリント範囲.txt店舗To.Text))

    End Sub

#End Region

#Region "仕入先の前月残高取得処理... Fnc前残高取得"
    ''' <summary>
    ''' Fetches opening balances per supplier from the current-month total, the previous-month total
    ''' and the overall total, without the confirmation screen; it returns False only when the
    ''' dialog is cancelled, and then no rows are processed.
    ''' </summary>
    Private Function Fnc前残高取得() As Boolean

        Fnc前残高取得 = True

        With gFrm買掛売掛明細
            ' Clears the parameters left by any earlier query on the shared form, so every setting
            ' below must come after it.
            .subPara_new()

            '共通設定
            .gintDataTableNo = 1          'DATATABLE番号  1:買掛売掛明細  2:仕入調整  3:Main画面(フォーム移動用)
            .gintBaraType = 0             '連番印字方法   0:ページ毎、 1:納品書毎
            ' False skips the interactive confirmation; the other three fetches in this file set
            ' True.
            .gblnFrmDisp = False          '実行確認画面の「1:表示画面、 0:印刷非表示画面」
            .gParaヒント(7).strHinto = " /* +INDEX(sitzt_idx_1) */ " 'ヒント()用

            Call sub買掛売掛明細_共通項目作成()

            .gPara基本(2).intGroup = 0                 'グループ項目に使用する場合の設定   --0:使わない -1:１番目の項目でグループ
            .gPara基本(3).intGroup = 1

            '「パラメータ名()」はプロパティ一覧表を参照してください。

            .gPara取得(C_RBN1_1).blnGetFlag = True
            ' intTotal41 is set only for these two month totals; no other query here sets it.
            .gPara取得(C_RBN1_1).intTotal41 = 1

            .gPara取得(C_RBN1_2).blnGetFlag = True
            .gPara取得(C_RBN1_2).intTotal41 = 1

            .gPara取得(C_RBN2_1).blnGetFlag = True    '合計金額取得

            .gPara明細(1).blnGetFlag = True           '年月日  該当日の一番若い日付を表示  --年月日の昇順に変更したため
            .gPara明細(3).blnGetFlag = True           '仕入先

            '「パラメータ名()」はプロパティ一覧表を参照してください。

            .ShowDialog()
            ' gblnCancel is read after the modal dialog closes; on cancel the output table is not
            ' read at all.
            If Not .gblnCancel Then
                '処理へ
                Call sub前残取得処理_1()
            Else
                Fnc前残高取得 = False
            End If
        End With
    End Function

    ''' <summary>
    ''' Passes each row of the output table, in table order, to Sub前残データ_Set; an empty table changes
    ''' nothing.
    ''' </summary>
    Private Sub sub前残取得処理_1()

        Dim intLOOP As Integer
        Dim intCOUNT As Integer
        Dim udtDataRow As DataRow

        With gFrm買掛売掛明細
            intCOUNT = .gudtOutTable_1.Rows.Count

            If intCOUNT <> 0 Then
                For intLOOP = 0 To intCOUNT - 1
                    udtDataRow = .gudtOutTable_1.Rows.Item(intLOOP)
                    Call Sub前残データ_Set(udtDataRow)
                Next
            End If
        End With

    End Sub

#End Region

#Region "伝票合計取得処理... fnc伝票合計取得"
    ''' <summary>
    ''' Fetches year-to-date slip totals with date, slip, supplier and delivery-destination details,
    ''' showing the confirmation screen; it returns False on cancel.
    ''' </summary>
    Private Function fnc伝票合計取得() As Boolean

        fnc伝票合計取得 = True

        With gFrm買掛売掛明細
            .subPara_new()

            '共通設定
            .gintDataTableNo = 1          'DATATABLE番号  1:買掛売掛明細  2:仕入調整  3:Main画面(フォーム移動用)
            .gintBaraType = 0             '連番印字方法   0:ページ毎、 1:納品書毎
            .gblnFrmDisp = True          '実行確認画面の「1:表示画面、 0:印刷非表示画面」
            .gParaヒント(7).strHinto = " /* +INDEX(sitzt_idx_1) */ " 'ヒント()用

            Call sub買掛売掛明細_共通項目作成()

            .gPara基本(2).intGroup = 0                 'グループ項目に使用する場合の設定   --0:使わない -1:１番目の項目でグループ
            .gPara基本(3).intGroup = 1

            '「パラメータ名()」はプロパティ一覧表を参照してください。

            '「パラメータ名()」はプロパティ一覧表を参照してください。
            .gPara取得(C_RBN1_3).blnGetFlag = True    '合計金額取得

            .gPara明細(2).blnGetFlag = True           '日付  該当日の一番若い日付を表示
            .gPara明細(3).blnGetFlag = True           '伝票
            .gPara明細(4).blnGetFlag = True           '仕入先
            .gPara明細(6).blnGetFlag = True           '納品先

            .gPara明細(13).blnGetFlag = True          '売上伝票の場合のＱＣ、スペース
            .gPara明細(14).blnGetFlag = True

            .ShowDialog()
            If Not .gblnCancel Then
                '処理へ
                mdecRec_Cnt = 1
                Call sub伝票合計取得処理_1()
            Else
                fnc伝票合計取得 = False
            End If
        End With
    End Function

    ''' <summary>
    ''' Uses the same row loop as sub前残取得処理_1, feeding each row to Sub伝票合計データ_Set.
    ''' </summary>
    Private Sub sub伝票合計取得処理_1()

        Dim intLOOP As Integer
        Dim intCOUNT As Integer
        Dim udtDataRow As DataRow

        With gFrm買掛売掛明細
            intCOUNT = .gudtOutTable_1.Rows.Count

            If intCOUNT <> 0 Then
                For intLOOP = 0 To intCOUNT - 1
                    udtDataRow = .gudtOutTable_1.Rows.Item(intLOOP)
                    Call Sub伝票合計データ_Set(udtDataRow)
                Next
            End If
        End With

    End Sub

#End Region

#Region "仕入先税率別取得処理... fnc買掛税率別取得"
    '************************************************************************************************
    '*　処理名　：fnc買掛税率別取得　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　*
    '************************************************************************************************
    '****************************  Ver.1.01 ADD 消費税の複数税率対応　***************************

    Private Function fnc買掛税率別取得() As Boolean

        Dim udtDataRow As DataRow

        Dim intTENPO As Integer
        Dim intSIIRE As Integer
        Dim intTAXKUBN As Integer
        Dim udtSIIRE As Siiredata


        ' When gintMultipleTax is not 1, this returns True without fetching, so gdtbTaxDataTable
        ' is left untouched; it returns False only on cancel.
        fnc買掛税率別取得 = True
        If gintMultipleTax = 1 Then
            With gFrm買掛売掛明細
                .subPara_new()

                '共通設定
                .gintDataTableNo = 1          'DATATABLE番号  1:買掛売掛明細  2:仕入調整  3:Main画面(フォーム移動用)
                .gintBaraType = 0             '連番印字方法   0:ページ毎、 1:納品書毎
                .gblnFrmDisp = True          '実行確認画面の「1:表示画面、 0:印刷非表示画面」
                ' Passes a blank hint, unlike the two queries above, which pass an index hint.
                .gParaヒント(7).strHinto = "  " 'ヒント()用

                Call sub買掛売掛明細_共通項目作成()

                .gPara基本(2).intGroup = 0                 'グループ項目に使用する場合の設定   --0:使わない -1:１番目の項目でグループ
                .gPara基本(3).intGroup = 1
                ' Seven basic items receive group positions 0 to 6 here; the other queries group
                ' only two.
                .gPara基本(1).intGroup = 2
                .gPara基本(7).intGroup = 3
                .gPara基本(5).intGroup = 4
                .gPara基本(6).intGroup = 5
                .gPara基本(10).intGroup = 6

                '「パラメータ名()」はプロパティ一覧表を参照してください。
                .gPara取得(C_RBN1_6).blnGetFlag = True

                .gPara明細(2).blnGetFlag = True           '日付  該当日の一番若い日付を表示
                .gPara明細(3).blnGetFlag = True           '伝票
                .gPara明細(4).blnGetFlag = True           '仕入先

                .gPara明細(13).blnGetFlag = True          '売上伝票の場合のＱＣ、スペース
                .gPara明細(14).blnGetFlag = True

                .gPara明細(C_RBN2_1).blnGetFlag = True
                .gPara明細(C_RBN2_2).blnGetFlag = True

                '「パラメータ名()」はプロパティ一覧表を参照してください。

                .ShowDialog()
                If Not .gblnCancel Then
                    '処理へ
                    mdecRec_Cnt = 1

                    For Each udtDataRow In .gudtOutTable_1.Rows

                        ' Values are converted implicitly from the row, so a DBNull in GTENPO or
                        ' GSIIRE would throw here.
                        intTENPO = udtDataRow("GTENPO")
                        intSIIRE = udtDataRow("GSIIRE")
                        intTAXKUBN = 0
                        ' Searches gSiire_Item linearly for the supplier's tax category; the first
                        ' match wins, and 0 is kept if the supplier is not found.
                        For Each udtSIIRE In gSiire_Item
                            If intSIIRE = udtSIIRE.intSiire Then
                                intTAXKUBN = udtSIIRE.intTaxKubn
                                Exit For
                            End If
                        Next
                        ' A row can be posted up to four times. For example, with both boxes
                        ' checked, a row for store 3 and supplier 120 feeds the keys (3,120),
                        ' (3,9999999), (99999,120) and (99999,9999999).
                        If gblnTenpo_Item Then
                            Call Sub税率別データ_Set(intTENPO, intSIIRE, intTAXKUBN, udtDataRow)
                            Call Sub税率別データ_Set(intTENPO, 9999999, intTAXKUBN, udtDataRow)
                        End If
                        If gblnTenpo_All Then
                            Call Sub税率別データ_Set(99999, intSIIRE, intTAXKUBN, udtDataRow)
                            Call Sub税率別データ_Set(99999, 9999999, intTAXKUBN, udtDataRow)
                        End If
                    Next

                    '店舗コード99999の仕入先が消費税非課税の消費税変更行の消費税再計算処理
                    Dim udtTaxRow As DataRow
                    Dim intTaxTenpo As Integer
                    Dim intTaxRate As Integer
                    Dim intKetasu As Integer
                    Dim udtTaxSiire As Siiredata
                    Dim decTaxTarget As Decimal
                    Dim decTaxDif As Decimal
                    Dim udtRow14 As DataRow

                    ' This second pass runs over the accumulated table. Only rows with store 99999
                    ' and a supplier code other than 9999999 are examined, and only those whose
                    ' supplier has tax category 0 are changed.
                    For Each udtTaxRow In gdtbTaxDataTable.Rows

                        intTaxTenpo = udtTaxRow("TENPO")
                        intSIIRE = udtTaxRow("SIIRECD")

                        If intTaxTenpo = 99999 AndAlso intSIIRE <> 9999999 Then

                            intTAXKUBN = 0
                            intKetasu = 0
                            ' intTaxComp becomes mintInType for subTAXIN below; a supplier missing
                            ' from gSiire_Item gives category 0 and type 0.
                            For Each udtTaxSiire In gSiire_Item
                                If intSIIRE = udtTaxSiire.intSiire Then
                                    intTAXKUBN = udtTaxSiire.intTaxKubn
                                    intKetasu = udtTaxSiire.intTaxComp
                                    Exit For
                                End If
                            Next

                            If intTAXKUBN = 0 Then
                                ' The row is skipped when gdtbMain has no (99999, supplier) row or
                                ' when that row's TAX is 0.
                                udtRow14 = gdtbMain.Rows.Find(New Object() {intTaxTenpo, intSIIRE})
                                If udtRow14 Is Nothing Then
                                    Continue For
                                Else
                                    If CDec(udtRow14.Item("TAX")) = 0 Then
                                        Continue For
                                    End If
                                End If

                                ' Purchases plus returns form the taxable base; a zero base or a
                                ' zero rate leaves the row as posted.
                                decTaxTarget = CDec(udtTaxRow("SIIRE")) + CDec(udtTaxRow("HENPIN"))
                                intTaxRate = udtTaxRow("TAXRATE")
                                If decTaxTarget = 0 OrElse intTaxRate = 0 Then
                                    Continue For
                                End If

                                gobjTax.mdecTAXOutData = decTaxTarget
                                gobjTax.mintInType = intKetasu
                                gobjTax.mintInKeta = 0
                                gobjTax.mintTAX = intTaxRate
                                gobjTax.subTAXIN()

                                ' The correction is subTAXIN's result minus the base; for example,
                                ' if it returned 11000 for a base of 10000 at rate 10, then 1000
                                ' is added to TAX.
                                decTaxDif = gobjTax.mdecTAXInData - decTaxTarget

                                udtTaxRow("TAX") = CDec(udtTaxRow("TAX")) + decTaxDif
                                If gblnTenpo_All Then
                                    Dim udtRowS As DataRow
                                    ' The key is store, supplier and rate, so the all-store,
                                    ' all-supplier row for the same rate gets the same correction.
                                    udtRowS = gdtbTaxDataTable.Rows.Find(New Object() {99999, 9999999, intTaxRate})
                                    If udtRowS IsNot Nothing Then
                                        udtRowS.Item("TAX") = CDec(udtRowS.Item("TAX")) + decTaxDif
                                    End If
                                End If

                                Continue For
                            End If
                        End If
                    Next

                Else
                    fnc買掛税率別取得 = False
                End If
            End With
        End If
    End Function

#End Region

#Region "伝票年取得処理... fnc伝票年合計取得"
    ''' <summary>
    ''' Fetches slip totals from the year start worked out below up to the To date; it returns False
    ''' on cancel.
    ''' </summary>
    Private Function Fnc伝票年取得() As Boolean

        Fnc伝票年取得 = True

        With gFrm買掛売掛明細

            .subPara_new()

            '共通設定
            .gintDataTableNo = 1           'DATATABLE番号  1:買掛売掛明細  2:仕入調整  3:Main画面(フォーム移動用)
            .gintBaraType = 0             '連番印字方法   0:ページ毎、 1:納品書毎
            .gblnFrmDisp = True          '実行確認画面の「1:表示画面、 0:印刷非表示画面」
            .gblnKAUTKAN_Date_OFF = True

            Call sub買掛売掛明細_共通項目作成()

            '●自社で設定の必要な項目

            '取得開始月（年月日設定）パラメータ基本(1の[FROM]]へ
            .gPara基本(1).blnWhereFlag = True '条件付けするようになった（С・社コンで）
            With gobj日付管理
                .mint期首 = gint期首
                .mint締日 = gint締日
                .mint週開始 = gintIni週開始曜日
                ' Start and end are both the To date with its slashes removed, so a yyyy/mm/dd
                ' entry becomes an eight-digit yyyymmdd integer; the date manager works from that
                ' single day.
                .mintStartDate = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
                .mintEndDate = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

                .Fnc日付範囲取得()   '期首取得
                .Fnc年月範囲取得()

                ' The query starts at the year start derived from gint期首, not at the From date on
                ' the screen.
                gFrm買掛売掛明細.gPara基本(1).lngFrom = .mintStart年日付
            End With

            '取得終了月（年月日設定）パラメータ基本(1の[TO]]へ
            '２山以上ある場合は最後の終了日。１山しかない場合は前項と同じになります。
            .gPara基本(1).lngTo = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

            '「パラメータ名()」はプロパティ一覧表を参照してください。
            .gPara基本(2).intGroup = 0                 'グループ項目に使用する場合の設定   --0:使わない -1:１番目の項目でグループ
            .gPara基本(3).intGroup = 1

            '「パラメータ名()」はプロパティ一覧表を参照してください。

            .gPara取得(C_RBN1_3).blnGetFlag = True       '合計金額取得
            .gPara明細(2).blnGetFlag = True              '日付  該当日の一番若い日付を表示
            .gPara明細(3).blnGetFlag = True              '伝票
            .gPara明細(13).blnGetFlag = True              '売上伝票の場合のＱＣ、スペース
            .gPara明細(14).blnGetFlag = True

            .ShowDialog()
            If Not .gblnCancel Then
                '処理へ
                mdecRec_Cnt = 1
                Call sub伝票年取得処理_1()
            Else
                Fnc伝票年取得 = False
            End If
        End With
    End Function
    ''' <summary>
    ''' Feeds each output row, in order, to Sub伝票年データ_Set.
    ''' </summary>
    Private Sub sub伝票年取得処理_1()

        Dim intLOOP As Integer
        Dim intCOUNT As Integer
        Dim udtDataRow As DataRow

        With gFrm買掛売掛明細
            intCOUNT = .gudtOutTable_1.Rows.Count

            If intCOUNT <> 0 Then
                For intLOOP = 0 To intCOUNT - 1
                    udtDataRow = .gudtOutTable_1.Rows.Item(intLOOP)
                    Call Sub伝票年データ_Set(udtDataRow)
                Next
            End If
        End With
    End Sub

#End Region

#Region "エラー処理... subErr_Syori"
    ''' <summary>
    ''' Shows the error message, zeroes the record counter and progress bar slot 1, and clears the
    ''' status message, redrawing the display after each change.
    ''' </summary>
    Private Sub subErr_Syori()

        MsgBox("エラーが発生しましたので、処理を中止してください。")

        mdecRec_Cnt = 0

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
        End With

    End Sub

#End Region

#Region "プリントフォームの実行ボタンを押下時の処理... gFrmプリント範囲_Out"

    ''' <summary>
    ''' e is the button code. Exit copies the person in charge back to the global and closes both
    ''' forms. The four output buttons set FncKey and, except CSV, gintPrintType. Any other code
    ''' stops once the status message is cleared.
    ''' </summary>
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim L_intRtn As Integer = 0
        With gFrmプリント範囲
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            .CntFP.Refresh()
            '説明：プリントフォームの実行ボタンを押下時の処理
            Select Case e
                Case C_F終了
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()
                Case C_F印刷
                    FncKey = eFnc.F5_帳票印刷
                    gintPrintType = 1
                Case C_F即印刷              '試験印刷
                    FncKey = eFnc.F6_帳票印刷出力
                    gintPrintType = 2
                Case C_FＰＤＦ
                    FncKey = eFnc.F7_ＰＤＦ出力
                    gintPrintType = 3
                Case C_FＣＳＶ  'ＣＳＶ出力ボタン押下時
                    FncKey = eFnc.F8_ＣＳＶ出力
            End Select
            '集計が終わっていて印刷時に新手法で印刷
            .mblnChk_Cancel = False

            If e = C_F印刷 Or e = C_F即印刷 Or e = C_FＰＤＦ Or e = C_FＣＳＶ Then
                ' When gJikkouK is "1", the data is output directly and the legacy collection
                ' below is skipped.
                If Trim(gJikkouK) = "1" Then
                    '実行時点でサーバーへSQL反映を確認します。
                    Dim strSQLkakunin As String = Execute()
                    If strSQLkakunin <> "" Then
                        MessageBox.Show(strSQLkakunin, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' CSV output needs no report dialog; print, test print and PDF all go through
                    ' mFrmRptPrint.
                    If FncKey = eFnc.F8_ＣＳＶ出力 Then
                        gFrmプリント範囲.Cursor = Cursors.Default
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        gFrmプリント範囲.Refresh()
                        Call ExportCsv()
                    Else
                        Dim objRptDlg As New mFrmRptPrint
                        gFrmプリント範囲.Cursor = Cursors.Default
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        gFrmプリント範囲.Refresh()
                        If FncKey = eFnc.F7_ＰＤＦ出力 Then
                            ' A non-zero return from the PDF file step cancels before the dialog
                            ' opens.
                            L_intRtn = subPDFFile_Out()
                            If L_intRtn <> 0 Then
                                objRptDlg = Nothing
                                Exit Sub
                            End If
                        End If
                        objRptDlg.ShowDialog()
                        objRptDlg = Nothing
                    End If

                    Exit Sub
                End If

                ' The default button is No, so pressing Enter alone does not start the long run.
                Dim res As DialogResult = MessageBox.Show("仕入先別税率別集計表の取得・出力を行います。" & vbNewLine &
                                                          "これには数分かかりますが実行してよろしいですか？", "実行確認", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation,
                                                                                                              MessageBoxDefaultButton.Button2)


                If res <> System.Windows.Forms.DialogResult.Yes Then
                    Exit Sub
                End If
                .CntFP.mcntFPstrMsg = "処理中です。しばらくお待ちください。(1/6)"
                .CntFP.cntsubFP_Disp(5)
                .CntFP.Refresh()

                ' CInt throws if gJikkouK is not numeric; values matching neither environment fall
                ' through with no output.
                If CInt(gJikkouK) = C_旧環境 Then
                    'Ｚドライブが繋がっているか確認
                    If Directory.Exists("Z:\SIIRE\SETTING") = False Or Directory.Exists("Z:\SIIRE\GETDATA") = False Then
                        MessageBox.Show("ネットワークが接続していないか必要フォルダがありません。原因確認後再実行してください。", "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    '最初に条件ファイル出力前に出力してるデータファイルを削除する・・旧環境に書出合っても削除する
                    If File.Exists(gStrJPath & gStrJFile) Then
                        Try
                            File.Delete(gStrJPath & gStrJFile)
                        Catch ex As Exception
                            'エラーは無視する
                        End Try
                    End If
                    ' The old data file must be removed, because KaikakeDataMake accepts any file
                    ' at that path as the new result; if it cannot be deleted, the run stops.
                    If File.Exists(gStrKPath & gStrKFile) Then
                        Try
                            File.Delete(gStrKPath & gStrKFile)
                        Catch ex As Exception
                            MessageBox.Show("前回のデータファイルを削除できません。原因確認後再実行してください。", "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End Try
                    End If
                    '旧環境への書込
                    If JYOKENWrite() = False Then
                        MessageBox.Show("旧環境への条件設定ファイルの出力に失敗しました。原因確認後再実行してください。", "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                    'データ作成
                    If KaikakeDataMake() = False Then
                        MessageBox.Show("仕入先別税率別集計表用データの作成に失敗しました。原因確認後再実行してください。", "実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End If
                ElseIf CInt(gJikkouK) = C_新環境 Then
                    Dim objRptDlg As New mFrmRptPrint
                    gintPrintType = 1
                    objRptDlg.ShowDialog()
                    objRptDlg = Nothing
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' Stores the run conditions in globals. It returns False when neither store checkbox is on
    ''' (message 17), when the supplier lookup fails, or when no supplier falls in range; otherwise
    ''' it passes the supplier count to sub対象仕入先条件取得.
    ''' </summary>
    Private Function Fnc実行条件チェック() As Boolean
        Dim intチェック_S As Integer               '処理対象仕入先範囲（FROM）
        Dim intチェック_E As Integer               '処理対象仕入先範囲（TO）
        Dim strチェック_名称 As String             'エラーメッセージにセットする変数

        Fnc実行条件チェック = True

        '処理範囲（FROM）
        intチェック_S = CInt(gFrmプリント範囲.txt仕入先From.Text)
        '処理範囲（TO）
        intチェック_E = CInt(gFrmプリント範囲.txt仕入先To.Text)

        strチェック_名称 = Replace(gFrmプリント範囲.lbl仕入先.Text, "*", "")

        gblnTenpo_Item = gFrmプリント範囲.chk1_1.Checked
        gblnTenpo_All = gFrmプリント範囲.chk1_2.Checked
        gblnItem = gFrmプリント範囲.chk2_1.Checked

        '初期設定読込
        If gintSyoiTenpo = 3 Then
            gintIni店舗 = CInt(gFrmプリント範囲.txt店舗From.Text)
            '画面表示していない店舗だった場合　初期ファイルの書き込み処理かける
            gobjCommDB.Xml初期設定.Xml店舗 = Format(gintIni店舗, "0")
            gobjCommDB.subXML初期設定_WRITE()
        End If
        With gFrmプリント範囲
            gintTenpo_S = CInt(.txt店舗From.Text)
            ' When the To field is hidden, From and To are the same, so a single store is
            ' processed.
            If .txt店舗To.Visible Then
                gintTenpo_E = CInt(.txt店舗To.Text)
            Else
                gintTenpo_E = CInt(.txt店舗From.Text)
            End If
        End With
        If gblnTenpo_Item = False And gblnTenpo_All = False Then
            With gobjCommDB
                If .FncGET_MSG(17, 17) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Fnc実行条件チェック = False
            Exit Function
        End If

        Dim L_intZanketaCnt As Integer

        With gobjSiire
            .mintKAISYA = gintIni会社

            If .FncSIIRE範囲_取得(dtbSiire, intチェック_S, intチェック_E) Then
                L_intZanketaCnt = dtbSiire.Rows.Count
                If L_intZanketaCnt = 0 Then
                    mdecRec_Cnt = 0
                    Fnc実行条件チェック = False
                    Exit Function
                End If
                Call sub対象仕入先条件取得(L_intZanketaCnt)
            Else
                Fnc実行条件チェック = False
                Exit Function
            End If
        End With
    End Function

    ''' <summary>
    ''' Writes the legacy condition file as one comma-separated ASCII line, overwriting any earlier
    ''' file; it returns False on any exception.
    ''' </summary>
    Private Function JYOKENWrite() As Boolean
        JYOKENWrite = False

        '開封前の条件設定データを作成
        Dim strDATA As String = ""
        Dim strRecord As String = ""
        Try
            Using JYOKENsw As New StreamWriter(Trim(gStrJPath) & Trim(gStrJFile), False, System.Text.Encoding.ASCII)
            strDATA = ""
            '開始店舗
            strRecord = CInt(gFrmプリント範囲.txt店舗From.Text)
            strDATA = strDATA & strRecord & ","
            '終了店舗
            strRecord = CInt(gFrmプリント範囲.txt店舗To.Text)
            strDATA = strDATA & strRecord & ","
            '開始年月
            strRecord = gFrmプリント範囲.txt年月From.Text.Replace("/", "")
            strDATA = strDATA & strRecord & ","
            '開始レポート
            strRecord = CInt(gFrmプリント範囲.txtレポートFrom.Text)
            strDATA = strDATA & strRecord & ","
            '開始日
            If CInt(gFrmプリント範囲.txtレポートFrom.Text) = 0 Then
                strRecord = gFrmプリント範囲.txt日付From.Text.Replace("/", "")
            Else
                strRecord = "0"
            End If
            strDATA = strDATA & strRecord & ","
            '終了日
            If CInt(gFrmプリント範囲.txtレポートFrom.Text) = 0 Then
                strRecord = gFrmプリント範囲.txt日付To.Text.Replace("/", "")
            Else
                strRecord = "0"
            End If
            strDATA = strDATA & strRecord & ","
            '開始仕入先
            strRecord = CInt(Trim(gFrmプリント範囲.txt仕入先From.Text))
            strDATA = strDATA & strRecord & ","
            '終了仕入先
            strRecord = CInt(Trim(gFrmプリント範囲.txt仕入先To.Text))
            strDATA = strDATA & strRecord & ","
            '出力順
            If gFrmプリント範囲.rbn1_1.Checked Then
                strDATA = strDATA & "1" & ","
            ElseIf gFrmプリント範囲.rbn1_2.Checked Then
                strDATA = strDATA & "2" & ","
            End If
            If gFrmプリント範囲.rbn2_1.Checked Then
                strDATA = strDATA & "1" & ","
            ElseIf gFrmプリント範囲.rbn2_2.Checked Then
                strDATA = strDATA & "2" & ","
            End If
            '最後のカンマを削除
            strDATA = Mid(strDATA, 1, Len(strDATA) - 1)
            '書き込み
            JYOKENsw.WriteLine(strDATA)
            JYOKENsw.Close()
            JYOKENsw.Dispose()
            End Using
        Catch ex As Exception
            Exit Function
        End Try
        JYOKENWrite = True
    End Function
    ''' <summary>
    ''' Returns False only when the wait ends without a data file; an empty file and a processed
    ''' file both return True.
    ''' </summary>
    Private Function KaikakeDataMake() As Boolean
        KaikakeDataMake = False
        Dim intWait As Integer = 0
' Polls every 10 seconds until the data file from the legacy system appears, for at most 10
' minutes and while the share is there; else False. It runs on the calling UI thread, so the
' form stays unresponsive while it waits.
IsKaikakeFile:
        If File.Exists(gStrKPath & gStrKFile) Then
            'OK
        ElseIf intWait < 60 And Directory.Exists("Z:\SIIRE\GETDATA") Then
            Threading.Thread.Sleep(10000)
            intWait = intWait + 1
            GoTo IsKaikakeFile
        Else
            Exit Function
        End If
        ' An empty file means no data matched. The user is told, the file is deleted, focus
        ' returns to the year-month field, and True is returned so the caller shows no failure
        ' message.
        If FileLen(gStrKPath & gStrKFile) = 0 Then
            MessageBox.Show("条件合致のデータは存在しません。条件を変更して再実行してください。", "条件不適", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            gFrmプリント範囲.Refresh()
            If File.Exists(gStrKPath & gStrKFile) Then
                Try
                    File.Delete(gStrKPath & gStrKFile)
                Catch ex As Exception
                    'エラーは無視する
                End Try
            End If
            gFrmプリント範囲.txt年月From.Focus()
            KaikakeDataMake = True
        Else
            ' A non-empty file moves progress to step 2 of 6, and KaikakeDataMain processes it.
            gFrmプリント範囲.CntFP.mcntFPstrMsg = "処理中です。しばらくお待ちください。(2/6)"
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            gFrmプリント範囲.Refresh()
            Call KaikakeDataMain()
            KaikakeDataMake = True
        End If
    End Function

#End Region
End Class
