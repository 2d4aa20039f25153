' Builds the in-memory tables behind a payables report and writes the same report's rows to CSV.
' sub問合せ実行処理 drives the report path: it reads the print options, empties gdtbMain, creates a fresh
' tax table, rebuilds the work data through gFrm買掛売掛明細, then runs the fetch stages in a fixed
' order, advancing the progress bar after each success. The _Set methods merge one source row into
' gdtbMain keyed by store and supplier: once under the row's own store when gblnTenpo_Item is set,
' and once under store 99999 when gblnTenpo_All is set. Afterwards rows with no amounts may be
' dropped, and gdtbMain is replaced by a copy in the chosen sort order.
Option Strict Off
Option Explicit On

Imports GrapeCity.ActiveReports.Document.Section
Imports GrapeCity.ActiveReports.Export.Pdf
Imports GrapeCity.ActiveReports
Imports GrapeCity.ActiveReports.SectionReportModel

Partial Public Class PayablesPrintForm
    Inherits System.Windows.Forms.Form

#Region "メニュー選択処理(帳票出力or CSV作成)"
    ''' <summary>
    ''' Reads every row of SIIRE_NZY_PRINT through mdrdMate1 and writes one CSV line per row.
    ''' Returns False when the read fails or any write fails, otherwise True.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim blnDataOUT As Boolean    '追加
        Dim intLine As Integer       'add 2004/08/24
        Dim strLineData As String    'add 2004/08/24
        Dim strSQL As String

        intLine = 0 '追加
        blnDataOUT = True '追加

        strSQL = "SELECT * FROM SIIRE_NZY_PRINT "

        ' On a failed read the function leaves at once with the default False, and no line is
        ' written.
        blnDataOUT = FncSQL_Read(strSQL)
        If blnDataOUT = False Then Exit Function

        Do While mdrdMate1.Read = True
            'add 2004/08/24
            strLineData = ""
            ' Each of the 18 columns is appended as its plain ToString text followed by a comma,
            ' so every line, including its last field, ends with a comma. Values are not quoted or
            ' escaped, and a null column becomes an empty field.
            strLineData = strLineData & mdrdMate1.Item("SIIRE").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("NM").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("SIME").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("KIKAN").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("BEF_Z1_TAISYO").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("BEF_Z1_ZEIGAK").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("BEF_Z2_TAISYO").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("BEF_Z2_ZEIGAK").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("AFT_Z1_TAISYO").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("AFT_Z1_ZEIGAK").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("AFT_Z2_TAISYO").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("AFT_Z2_ZEIGAK").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("ZGK_Z1_TAISYO").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("ZGK_Z1_ZEIGAK").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("ZGK_Z2_TAISYO").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("ZGK_Z2_ZEIGAK").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("SGK_ZS_TAISYO").ToString & ","
            strLineData = strLineData & mdrdMate1.Item("SGK_ZS_ZEIGAK").ToString & ","


            ' The first write failure shows message 20, stops the loop and makes the function
            ' return False. Rows after that one are not written.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strLineData) = True Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                blnDataOUT = False
                Exit Do
            End If

        Loop

' Reached by falling out of the loop, both after the last row and after a write failure, so the
' reader is closed on either path.
PrintProcEnd:

        mdrdMate1.Close()

        fncCSV_Write_Item = blnDataOUT

        Return fncCSV_Write_Item
    End Function

    ''' <summary>
    ''' Defines the report table's columns on gdtbMain. Clear only removes rows, so this must run on
    ''' a table that has no columns yet; adding an existing column name throws.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        gdtbMain.Clear()

        Dim column(1) As DataColumn

        column(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        gdtbMain.Columns("TENPO").DefaultValue = 0

        column(1) = gdtbMain.Columns.Add("SIIRECD", GetType(Integer))
        gdtbMain.Columns("SIIRECD").DefaultValue = 0

        ' The two-column key (TENPO, SIIRECD) is what the _Set methods pass to Rows.Find. Adding a
        ' second row with the same pair would throw a constraint error, which is why every insert
        ' is preceded by a Find.
        gdtbMain.PrimaryKey = column

        gdtbMain.Columns.Add("SIIRENM", GetType(String)).DefaultValue = ""
        ' The zero defaults matter: the Update methods add to these columns on rows fresh from
        ' NewRow, so each accumulation starts at 0.
        gdtbMain.Columns.Add("ZENZAN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("SIIRE", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("TAX", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("HARAI", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("ZAN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("HENPIN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("GENKIN", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("MONTH", GetType(Decimal)).DefaultValue = 0
        gdtbMain.Columns.Add("YEAR", GetType(Decimal)).DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Returns a new table with one row per store, supplier and tax rate. Because TAXRATE is part
    ''' of the key, one supplier in one store can hold several rows, one per distinct rate.
    ''' </summary>
    Private Function CreateTaxDataTable() As DataTable

        Dim dtb As New DataTable()
        Dim c1 As DataColumn = dtb.Columns.Add("TENPO", GetType(Integer))
        Dim c2 As DataColumn = dtb.Columns.Add("SIIRECD", GetType(Integer))
        Dim c3 As DataColumn = dtb.Columns.Add("TAXRATE", GetType(Integer))
        dtb.PrimaryKey = New DataColumn() {c1, c2, c3}
        dtb.Columns.Add("SIIRE", GetType(Decimal)).DefaultValue = 0
        dtb.Columns.Add("HENPIN", GetType(Decimal)).DefaultValue = 0
        dtb.Columns.Add("TAX", GetType(Decimal)).DefaultValue = 0
        dtb.Columns.Add("GENKIN", GetType(Decimal)).DefaultValue = 0

        Return dtb

    End Function

    '仕入_前月残高明細データ設定
    Private Sub Sub前残データ_Set(ByVal dROW As DataRow)
        ' Adds a row's TOT1_KURI to the matching gdtbMain rows. For example, store 3, supplier
        ' 120, TOT1_KURI 5000 with both flags set adds 5000 to row (3,120) and to row (99999,120).
        Dim dRowFind As DataRow
        Dim keys(1) As Object
        Dim intTenpo As Integer

        intTenpo = CType(dROW.Item("GTENPO"), Integer)

        If gblnTenpo_Item = True Then
            keys(0) = intTenpo
            keys(1) = CType(dROW.Item("GSIIRE"), Integer)
            dRowFind = gdtbMain.Rows.Find(keys)
            If dRowFind Is Nothing Then
                Call subMain_Insert_前残(dROW, intTenpo)
            Else
                Call subMain_Update_前残(dRowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            ' With both flags set, every source row is counted twice: once for its own store and
            ' once for the 99999 total row. The keys array is reused, and only its first element
            ' changes.
            keys(0) = 99999
            keys(1) = CType(dROW.Item("GSIIRE"), Integer)
            dRowFind = gdtbMain.Rows.Find(keys)
            If dRowFind Is Nothing Then
                Call subMain_Insert_前残(dROW, 99999)
            Else
                Call subMain_Update_前残(dRowFind, dROW)
            End If
        End If

    End Sub

    '仕入_原価明細データ新規追加
    Private Sub subMain_Insert_前残(ByVal Row As System.Data.DataRow, ByVal intTenpo As Integer)
        ' Creates a gdtbMain row for a store and supplier pair not yet present, resolves the
        ' supplier name, then accumulates the first amounts into it.
        Dim dROW As DataRow
        Dim blnSiireName As Boolean
        Dim intSiire As Integer
        Dim strSiire As String
        Dim siire As Siiredata

        dROW = gdtbMain.NewRow
        dROW.Item("TENPO") = intTenpo        'Key
        dROW.Item("SIIRECD") = CType(Row.Item("GSIIRE"), Integer)  'Key
        '仕入先名称を取得し編集する
        blnSiireName = False
        intSiire = CType(Row.Item("GSIIRE"), Integer)
        strSiire = String.Empty
        ' The cached gSiire_Item list is searched first. gintNameGet chooses between the display
        ' name and the kana name, and the first matching entry wins.
        For Each siire In gSiire_Item
            If intSiire = siire.intSiire Then
                If gintNameGet = CInt(C_NAME種別.mc表示名) Then
                    strSiire = siire.strNM
                Else
                    strSiire = siire.strKANA
                End If
                blnSiireName = True
                Exit For
            End If
        Next
        dROW.Item("SIIRENM") = strSiire
        ' Falls back to a master lookup through gobjSiire only when the list had no match.
        ' sub_Clear_All runs before the key fields are set, and a failed lookup leaves the name
        ' empty.
        If blnSiireName = False Then
            With gobjSiire
                .sub_Clear_All()
                .mudtSIIRE(0).mintKAISYA = gintIni会社
                .mudtSIIRE(0).mintCD = CType(Row.Item("GSIIRE"), Integer)
                If .fnc仕入先_get() = True Then
                    If gintNameGet = CInt(C_NAME種別.mc表示名) Then
                        dROW.Item("SIIRENM") = .mudtSIIRE(0).mstrNM
                    Else
                        dROW.Item("SIIRENM") = .mudtSIIRE(0).mstrKANA
                    End If
                Else
                    dROW.Item("SIIRENM") = ""
                End If
            End With
        End If

        ' Amounts are set before Rows.Add, so the row joins the table already holding its totals.
        Call subMain_Update_前残(dROW, Row)
        gdtbMain.Rows.Add(dROW)
    End Sub

    '仕入_原価明細データ更新
    Private Sub subMain_Update_前残(ByVal rowFind As DataRow, ByVal ROW As System.Data.DataRow)

        ' ZENZAN accumulates the carried balance. ZAN is then overwritten with ZENZAN alone, and
        ' it only gains the other terms when subMain_Update_伝票合計 recomputes it.
        rowFind.Item("ZENZAN") = CType(rowFind.Item("ZENZAN"), Decimal) + CType(ROW.Item("TOT1_KURI"), Decimal)
        rowFind.Item("ZAN") = CType(rowFind.Item("ZENZAN"), Decimal)

    End Sub

    '仕入_伝票合計データ設定
    Private Sub Sub伝票合計データ_Set(ByVal dROW As DataRow)
        ' Same store and 99999 routing as Sub前残データ_Set, applied to slip totals.
        Dim dRowFind As DataRow
        Dim keys(1) As Object
        Dim intTenpo As Integer

        intTenpo = CType(dROW.Item("GTENPO"), Integer)

        If gblnTenpo_Item = True Then
            keys(0) = intTenpo
            keys(1) = CType(dROW.Item("GSIIRE"), Integer)
            dRowFind = gdtbMain.Rows.Find(keys)
            If dRowFind Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, intTenpo)
            Else
                Call subMain_Update_伝票合計(dRowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            keys(0) = 99999
            keys(1) = CType(dROW.Item("GSIIRE"), Integer)
            dRowFind = gdtbMain.Rows.Find(keys)
            If dRowFind Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, 99999)
            Else
                Call subMain_Update_伝票合計(dRowFind, dROW)
            End If
        End If

    End Sub

    '仕入_原価明細データ新規追加
    Private Sub subMain_Insert_伝票合計(ByVal Row As System.Data.DataRow, ByVal intTenpo As Integer)
        ' Unlike the 前残 insert, the name here comes only from gobjSiire.fncSIIRE_Check, without
        ' searching gSiire_Item first or choosing between display and kana names.
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow
        dROW.Item("TENPO") = intTenpo        'Key
        dROW.Item("SIIRECD") = CType(Row.Item("GSIIRE"), Integer)  'Key
        With gobjSiire
            .mintKAISYA = gintIni会社
            .mintCD = CType(Row.Item("GSIIRE"), Integer)
            If .fncSIIRE_Check = True Then
                dROW.Item("SIIRENM") = .mstrSIIRE_Name
            Else
                dROW.Item("SIIRENM") = ""
            End If
        End With

        Call subMain_Update_伝票合計(dROW, Row)
        gdtbMain.Rows.Add(dROW)
    End Sub

    '仕入_原価明細データ更新
    Private Sub subMain_Update_伝票合計(ByVal rowFind As DataRow, ByVal ROW As System.Data.DataRow)

        ' SIIRE takes both KA_MEISAI_SIIRE and KA_MEISAI_HENPIN, while HENPIN also keeps its own
        ' running total below.
        rowFind.Item("SIIRE") = CType(rowFind.Item("SIIRE"), Decimal) + CType(ROW.Item("KA_MEISAI_SIIRE"), Decimal) + CType(ROW.Item("KA_MEISAI_HENPIN"), Decimal)
        rowFind.Item("TAX") = CType(rowFind.Item("TAX"), Decimal) + CType(ROW.Item("KA_MEISAI_TAX"), Decimal)
        rowFind.Item("HARAI") = CType(rowFind.Item("HARAI"), Decimal) + CType(ROW.Item("KA_MEISAI_HARAI"), Decimal)
        ' ZAN is recomputed from the accumulated columns on every call, so it stays consistent
        ' whatever the row count. Example: ZENZAN 10000, SIIRE 3000, TAX 300, HARAI 2000 gives ZAN
        ' 11300.
        rowFind.Item("ZAN") = CType(rowFind.Item("ZENZAN"), Decimal) + CType(rowFind.Item("SIIRE"), Decimal) + CType(rowFind.Item("TAX"), Decimal) - CType(rowFind.Item("HARAI"), Decimal)
        rowFind.Item("HENPIN") = CType(rowFind.Item("HENPIN"), Decimal) + CType(ROW.Item("KA_MEISAI_HENPIN"), Decimal)
        rowFind.Item("GENKIN") = CType(rowFind.Item("GENKIN"), Decimal) + CType(ROW.Item("KA_MEISAI_GSIIRE"), Decimal) + CType(ROW.Item("KA_MEISAI_GHENPIN"), Decimal)
        ' MONTH gains the same two amounts added to SIIRE plus the same two added to GENKIN, so
        ' each call raises MONTH by the SIIRE increment plus the GENKIN increment.
        rowFind.Item("MONTH") = CType(rowFind.Item("MONTH"), Decimal) + CType(ROW.Item("KA_MEISAI_SIIRE"), Decimal) + CType(ROW.Item("KA_MEISAI_HENPIN"), Decimal) + CType(ROW.Item("KA_MEISAI_GSIIRE"), Decimal) + CType(ROW.Item("KA_MEISAI_GHENPIN"), Decimal)

    End Sub

    '仕入_税率別明細データ設定
    Private Sub Sub税率別データ_Set(ByVal tenpo As Integer, ByVal siire As Integer, ByVal taxKubn As Integer, ByVal dROW As DataRow)
        ' Accumulates amounts into gdtbTaxDataTable by store, supplier and resolved tax rate.
        ' Unlike the gdtbMain methods, it writes only to the store passed by the caller and never
        ' to a 99999 row.
        Dim dRowFind As DataRow
        Dim intDate As Integer
        Dim KA_MEISAI_SITZM_TAXNO_D As Integer
        Dim KA_MEISAI_SITZM_TAXRATE_D As Integer
        Dim taxRec As TaxMaster.TaxInfo

        intDate = CType(dROW.Item("GDATE"), Integer)

        KA_MEISAI_SITZM_TAXNO_D = CType(dROW.Item("KA_MEISAI_SITZM_TAXNO_D"), Integer)
        KA_MEISAI_SITZM_TAXRATE_D = CType(dROW.Item("KA_MEISAI_SITZM_TAXRATE_D"), Integer)
        ' A stored rate of 0 is resolved from the tax master by tax number and the row's GDATE,
        ' and tax number 0 is treated as 1. If the lookup returns Nothing, the rate stays 0 and
        ' the amounts go to a rate-0 row.
        If KA_MEISAI_SITZM_TAXRATE_D = 0 Then
            '20151104税込非課税対応
            If KA_MEISAI_SITZM_TAXNO_D = 0 Then
                KA_MEISAI_SITZM_TAXNO_D = 1
            End If
            taxRec = gobjTaxMF.GetTaxInfo(KA_MEISAI_SITZM_TAXNO_D, intDate)
            If taxRec IsNot Nothing Then
                KA_MEISAI_SITZM_TAXRATE_D = Convert.ToInt32(taxRec.RITU)
            End If
        End If

        ' Find takes the key values in primary-key order: TENPO, SIIRECD, TAXRATE.
        dRowFind = gdtbTaxDataTable.Rows.Find(New Object() {tenpo, siire, KA_MEISAI_SITZM_TAXRATE_D})

        If dRowFind Is Nothing Then
            dRowFind = gdtbTaxDataTable.NewRow
            dRowFind("TENPO") = tenpo
            dRowFind("SIIRECD") = siire
            dRowFind("TAXRATE") = KA_MEISAI_SITZM_TAXRATE_D
            ' The new row is added before accumulation. Its amount columns start at their zero
            ' defaults.
            gdtbTaxDataTable.Rows.Add(dRowFind)
        End If

        dRowFind.Item("SIIRE") = CType(dRowFind.Item("SIIRE"), Decimal) + CType(dROW.Item("KA_MEISAI_SITZM_SIIRE"), Decimal)
        dRowFind.Item("HENPIN") = CType(dRowFind.Item("HENPIN"), Decimal) + CType(dROW.Item("KA_MEISAI_SITZM_HENPIN"), Decimal)
        dRowFind.Item("GENKIN") = CType(dRowFind.Item("GENKIN"), Decimal) + CType(dROW.Item("KA_MEISAI_SITZM_GSIIRE"), Decimal) + CType(dROW.Item("KA_MEISAI_SITZM_GHENPIN"), Decimal)
        ' TAX is accumulated only when taxKubn is 1. For any other value the TAX column of these
        ' rows is left untouched.
        If taxKubn = 1 Then
            '端数処理ありの場合
            dRowFind.Item("TAX") = CType(dRowFind.Item("TAX"), Decimal) + CType(dROW.Item("KA_MEISAI_SITZM_TAX"), Decimal)
        End If

    End Sub


    '仕入_年計データ設定
    Private Sub Sub伝票年データ_Set(ByVal dROW As DataRow)
        ' Same store and 99999 routing as the other _Set methods, feeding only the YEAR column.
        Dim dRowFind As DataRow
        Dim keys(1) As Object
        Dim intTenpo As Integer

        intTenpo = CType(dROW.Item("GTENPO"), Integer)

        If gblnTenpo_Item = True Then

            keys(0) = intTenpo
            keys(1) = CType(dROW.Item("GSIIRE"), Integer)
            dRowFind = gdtbMain.Rows.Find(keys)
            If dRowFind Is Nothing Then
                Call subMain_Insert_伝票年(dROW, intTenpo)
            Else
                Call subMain_Update_伝票年(dRowFind, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            keys(0) = 99999
            keys(1) = CType(dROW.Item("GSIIRE"), Integer)
            dRowFind = gdtbMain.Rows.Find(keys)
            If dRowFind Is Nothing Then
                Call subMain_Insert_伝票年(dROW, 99999)
            Else
                Call subMain_Update_伝票年(dRowFind, dROW)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The name is resolved the same way as in subMain_Insert_伝票合計. A row created here holds only
    ''' YEAR until other stages add to it.
    ''' </summary>
    Private Sub subMain_Insert_伝票年(ByVal Row As System.Data.DataRow, ByVal intTenpo As Integer)
        Dim dROW As DataRow
        dROW = gdtbMain.NewRow
        dROW.Item("TENPO") = intTenpo        'Key
        dROW.Item("SIIRECD") = CType(Row.Item("GSIIRE"), Integer)  'Key
        With gobjSiire
            .mintKAISYA = gintIni会社
            .mintCD = CType(Row.Item("GSIIRE"), Integer)
            If .fncSIIRE_Check = True Then
                dROW.Item("SIIRENM") = .mstrSIIRE_Name
            Else
                dROW.Item("SIIRENM") = ""
            End If
        End With

        Call subMain_Update_伝票年(dROW, Row)
        gdtbMain.Rows.Add(dROW)
    End Sub


    Private Sub subMain_Update_伝票年(ByVal rowFind As DataRow, ByVal ROW As System.Data.DataRow)

        ' YEAR gains the same four amounts that MONTH takes in subMain_Update_伝票合計.
        rowFind.Item("YEAR") = CType(rowFind.Item("YEAR"), Decimal) + CType(ROW.Item("KA_MEISAI_SIIRE"), Decimal) + CType(ROW.Item("KA_MEISAI_HENPIN"), Decimal) + CType(ROW.Item("KA_MEISAI_GSIIRE"), Decimal) + CType(ROW.Item("KA_MEISAI_GHENPIN"), Decimal)

    End Sub

    ''' <summary>
    ''' Runs the whole report build, leaving gdtbMain sorted and filtered, or empty with a message
    ''' and the focus returned to the form.
    ''' </summary>
    Private Sub sub問合せ実行処理()
        Dim strSortKey As String
        Dim dvwView As DataView
        Dim dtbSort As DataTable
        Dim drvRow As DataRowView
        Dim dROW As DataRow
        Dim intRowIndex As Integer

        strSortKey = "TENPO , SIIRECD  "

        mintStepCo = 1
        ' Each option has a default, and the form's control decides it only when that option's
        ' mintFlag is 1.
        gblnOrderByCD = True
        If gudtラジオボックス項目Data(eラジオボタン項目名称.順番).mintFlag = 1 Then
            gblnOrderByCD = gFrmプリント範囲.rbn1_1.Checked
        End If
        gblnZanariOnly = True
        If gudtラジオボックス項目Data(eラジオボタン項目名称.残あり).mintFlag = 1 Then
            gblnZanariOnly = gFrmプリント範囲.rbn2_1.Checked
        End If
        gblnInvisibleItem = False
        If gudtチェックボックス項目Data(eチェックボックス項目名称.非表示項目).mintFlag = 1 Then
            gblnInvisibleItem = gFrmプリント範囲.chk2_1.Checked
        End If

        With gFrmプリント範囲

            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' Index 0 of mcntFPintPbar is set to 7 and index 1 is the current step. It rises from
            ' 1 to 6 only as each stage succeeds.
            .CntFP.mcntFPintPbar(0) = 7
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            .CntFP.Refresh()


            '帳票出力用テーブルの作成
            gdtbMain.Clear()
            ' A new tax table is created on every run, so rate rows from an earlier run never
            ' carry over.
            gdtbTaxDataTable = CreateTaxDataTable()

            gFrm買掛売掛明細.gintIni会社 = gintIni会社
            ' The work data is deleted before FncKAURKAN_Set refills it. If either step fails,
            ' subErr_Syori is called and gdtbMain stays empty from the earlier Clear.
            If gFrm買掛売掛明細.FncKAURkan_Delete(gintIni店舗, gintIni端末) = True Then
                '更新データをTruncateする
                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
                If FncKAURKAN_Set() = True Then
                    .CntFP.mcntFPintPbar(1) = 3
                    .CntFP.cntsubFP_Disp(6)
                    .CntFP.Refresh()

                    'wk add 主に前月残高を合計
                    If Fnc前残高取得() = True Then
                        .CntFP.mcntFPintPbar(1) = 4
                        .CntFP.cntsubFP_Disp(6)
                        .CntFP.Refresh()

                        'wk add 伝票合計を集計
                        If fnc伝票合計取得() = True Then
                            .CntFP.mcntFPintPbar(1) = 5
                            .CntFP.cntsubFP_Disp(6)
                            .CntFP.Refresh()

                            'wk add 仕入別に納品税率(消費税率を集計)
                            If fnc買掛税率別取得() = True Then
                                .CntFP.mcntFPintPbar(1) = 6
                                .CntFP.cntsubFP_Disp(6)
                                .CntFP.Refresh()

                                'wk add 当月実績を集計
                                If Fnc伝票年取得() = True Then
                                    '正常終了時の処理
                                Else
                                    ' Any later stage that fails empties gdtbMain, so partial
                                    ' totals never reach the report and the run ends with the
                                    ' no-data message.
                                    gdtbMain.Clear()
                                End If
                            Else
                                gdtbMain.Clear()
                            End If
                        Else
                            gdtbMain.Clear()
                        End If
                    Else
                        gdtbMain.Clear()
                    End If
                Else
                    Call subErr_Syori()
                End If
            Else
                Call subErr_Syori()
            End If

            '残の無いデータを削除する
            intRowIndex = 0
            ' Walks backwards so that removing a row cannot shift rows not yet visited. MONTH,
            ' YEAR and ZAN are not checked, so a row with only YEAR set is removed.
            If gblnZanariOnly = True Then
                intRowIndex = gdtbMain.Rows.Count - 1
                Do Until intRowIndex < 0
                    dROW = gdtbMain.Rows.Item(intRowIndex)
                    If CType(dROW.Item("SIIRE"), Decimal) = 0 And _
                       CType(dROW.Item("HENPIN"), Decimal) = 0 And _
                       CType(dROW.Item("TAX"), Decimal) = 0 And _
                       CType(dROW.Item("GENKIN"), Decimal) = 0 And _
                       CType(dROW.Item("HARAI"), Decimal) = 0 And _
                       CType(dROW.Item("ZENZAN"), Decimal) = 0 Then
                        gdtbMain.Rows.Remove(dROW)
                    End If
                    intRowIndex = intRowIndex - 1
                Loop
            End If

            If gblnOrderByCD = True Then
                strSortKey = "TENPO , SIIRECD  "
            Else
                strSortKey = "TENPO , SIIRENM  "
            End If
            ' The view's sort is copied row by row into a clone that keeps the schema and key. On
            ' ties, sorting by name keeps no defined order, and 99999 rows sort after lower store
            ' numbers.
            dvwView = gdtbMain.DefaultView
            dtbSort = gdtbMain.Clone
            dvwView.Sort = strSortKey
            For Each drvRow In dvwView
                dtbSort.ImportRow(drvRow.Row)
            Next

            gdtbMain.Clear()
            ' gdtbMain now refers to the sorted copy. The old table was cleared first, so anything
            ' still holding it sees no rows.
            gdtbMain = dtbSort

            .CntFP.mcntFPintPbar(0) = 0
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            mdecRec_Cnt = gdtbMain.Rows.Count
            ' An empty result shows message 15 and moves focus to the store-from box if it is
            ' enabled, otherwise to the date-from box.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)


            End If
        End With

    End Sub

    ''' <summary>
    ''' Inserts work data for each of the first gSiire_Max suppliers inside one transaction begun on
    ''' mcnnMate and handed to gFrm買掛売掛明細. Each supplier uses its own closing-date range and the
    ''' store range gintTenpo_S to gintTenpo_E.
    ''' </summary>
    Private Function FncKAURKAN_Set() As Boolean

        FncKAURKAN_Set = True

        Dim intCnt As Integer

        With gFrm買掛売掛明細

            .gobjCommDB = gobjCommDB
            .mtrnOracle = mcnnMate.BeginTransaction
            .gintIni会社 = gintIni会社

            For intCnt = 0 To gSiire_Max - 1

                If .FncKAURKAN_KaInsert(gintIni店舗, gintIni端末, gSiire_Item(intCnt).intSiire, gintTenpo_S, gintTenpo_E, gSiire_Item(intCnt).intSime_DateS, gSiire_Item(intCnt).intSime_DateE) = True Then
                Else
                    ' The first failed insert stops the loop, and the function returns False.
                    FncKAURKAN_Set = False
                    Exit For
                End If

            Next intCnt

            ' Commit happens only when every insert succeeded. With gSiire_Max at 0 the loop does
            ' nothing, the commit still runs, and the result is True.
            If FncKAURKAN_Set = True Then
                .mtrnOracle.Commit()
            End If

        End With

    End Function
    ''' <summary>
    ''' Sets the same value as start and end so that the range covers a single period, then lets
    ''' gobj日付管理 work out its first and last dates.
    ''' </summary>
    Private Sub subDate_get(ByVal intSouYyyyMm As Integer)

        With gobj日付管理
            .mint期首 = gint期首
            .mint締日 = gint締日

            .mintStart年月度 = intSouYyyyMm
            .mintEnd年月度 = intSouYyyyMm

            .Fnc年月範囲取得()

            ' The pattern "0000/00/00" puts slashes into the integer's digits, so an eight-digit
            ' value becomes four digits, a slash, two digits, a slash and two digits.
            gdtmS_Date = Format(.mintStart月日付, "0000/00/00")
            gdtmE_Date = Format(.mintEnd月日付, "0000/00/00")
        End With
    End Sub
#End Region

End Class
