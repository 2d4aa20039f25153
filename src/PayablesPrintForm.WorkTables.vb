' Reads a payables CSV file into memory, loads its rows into Oracle work tables, and then
' previews, prints, writes a PDF or exports a CSV, depending on the function key pressed.
' KaikakeDataMain drives the steps in a fixed order. CSVRead fills the shared csvRecords list,
' CreateTempTable makes the three work tables, InsertKaikake1 copies the valid rows into
' SIIRE_NZY_WORK1, InsertKaikake2 copies them into SIIRE_NZY_WORK2 with a tax number, and
' InsertPrintTable runs next. Progress is shown through gFrmプリント範囲 and the shared pCnt counter.
' The work tables are dropped at the end, and the temporary CSV file is deleted.
Option Strict Off
Option Explicit On

Partial Public Class PayablesPrintForm
	Inherits System.Windows.Forms.Form

	'************************************************************************************************
	'*　処理概要　：　全体の流れを司る関数
	'*　関数名　　：　Sub KaikakeDataMain()
	'*　返り値　　：
	'*　機能　　　：　10-1.プレビュー
	'*　　　　　　　　10-2.直接印刷
	'*　　　　　　　　10-3.ＰＤＦ出力
	'*　　　　　　　　10-4.ＣＳＶ出力
	'*　備考　　　：
	'*　更新順序　：
	'************************************************************************************************
	Private Sub KaikakeDataMain()
		
		' The shared list is emptied and its capacity shrunk first, so rows from an earlier run
		' cannot be read again.
		csvRecords.Clear()
		'ＣＳＶレコードをクリア
		csvRecords.TrimToSize()
		' CSVRead leaves csvRecords empty when reading fails, so the count check that follows also
		' ends the run in that case, before any table exists.
		Call CSVRead(gStrKPath & gStrKFile)
		'買掛データCSVファイル
		If (csvRecords.Count <= 0) Then Exit Sub
		' The step messages run from (3/6) to (6/6) over the run. Refresh repaints the form so
		' each message shows while this thread is still busy.
		gFrmプリント範囲.CntFP.mcntFPstrMsg = "処理中です。しばらくお待ちください。(3/6)"
		gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
		Call gFrmプリント範囲.Refresh()
		
		'ワークテーブル作成
		If Not CreateTempTable() Then GoTo ワークテーブル削除
		gFrmプリント範囲.CntFP.mcntFPstrMsg = "処理中です。しばらくお待ちください。(4/6)"
		gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
		Call gFrmプリント範囲.Refresh()
		' Any failed step goes on to the DROP statements, so no work table is left for the next run.
		If Not InsertKaikake1() Then GoTo ワークテーブル削除
		gFrmプリント範囲.CntFP.mcntFPstrMsg = "処理中です。しばらくお待ちください。(5/6)"
		gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
		Call gFrmプリント範囲.Refresh()
		' InsertKaikake2 reads SIIRE_NZY_WORK1 and writes SIIRE_NZY_WORK2, so it must run after
		' InsertKaikake1 has filled the first table.
		If Not InsertKaikake2() Then GoTo ワークテーブル削除
		If Not InsertPrintTable() Then GoTo ワークテーブル削除
		
		gFrmプリント範囲.CntFP.mcntFPstrMsg = "処理中です。しばらくお待ちください。(6/6)"
		gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
		Call gFrmプリント範囲.Refresh()

		'ファンクションキーにより処理わけ（Ｆ5：プレビュー、Ｆ6：プリント、Ｆ7：ＰＤＦ出力、Ｆ8：ＣＳＶ出力）
		If (FncKey = eFnc.F5_帳票印刷) Then
			' F5 and F6 open the same dialog. Only gintPrintType differs (1 or 2), and it is set
			' before ShowDialog so the value is in place when the dialog opens.
			Dim objRptDlg As New mFrmRptPrint
			'フォーム作成
			gintPrintType = 1
			'１：プレビュー
			Call objRptDlg.ShowDialog()
			'帳票出力画面表示
			objRptDlg = Nothing

		ElseIf (FncKey = eFnc.F6_帳票印刷出力) Then 
			Dim objRptDlg As New mFrmRptPrint
			'フォーム作成
			gintPrintType = 2
			'２：直接印刷
			Call objRptDlg.ShowDialog()
			'帳票出力画面表示
			objRptDlg = Nothing

		ElseIf (FncKey = eFnc.F7_ＰＤＦ出力) Then 
			Dim intRtn As Integer
			' The PDF dialog opens only when subPDFFile_Out returns 0. Any other value goes
			' straight on to dropping the tables.
			intRtn = subPDFFile_Out()
			If (intRtn = 0) Then
				Dim objRptDlg As New mFrmRptPrint
				'フォーム作成
				gintPrintType = 3
				'３：ＰＤＦ出力
				Call objRptDlg.ShowDialog()
				'帳票出力画面表示
				objRptDlg = Nothing
			End If
		ElseIf (FncKey = eFnc.F8_ＣＳＶ出力) Then 
			' CSV export opens no dialog and sets no print type.
			Call ExportCsv()
		End If
		
		
		'----------------------------------------------------
ワークテーブル削除:
		'ワークテーブル「SIIRE_NZY_WORK1,SIIRE_NZY_WORK2,SIIRE_NZY_PRINT」を削除
		Dim strSQL As String
		Dim snmRc As Boolean
		
		' A false return or an exception from any of the three DROP blocks ends the sub there, and
		' every step below it is skipped.
		Try
			strSQL = "DROP TABLE " & "SIIRE_NZY_WORK1" & " "
			snmRc = FncSQL_Exec(strSQL)
			'SQL実行
			If (snmRc = False) Then
				'DROP失敗
				Exit Sub
			End If
		Catch
			Exit Sub
		End Try
		
		Try
			strSQL = "DROP TABLE " & "SIIRE_NZY_WORK2" & " "
			snmRc = FncSQL_Exec(strSQL)
			'SQL実行
			If (snmRc = False) Then
				'DROP失敗
				Exit Sub
			End If
		Catch
			Exit Sub
		End Try
		
		Try
			strSQL = "DROP TABLE " & "SIIRE_NZY_PRINT" & " "
			snmRc = FncSQL_Exec(strSQL)
			'SQL実行
			If (snmRc = False) Then
				'DROP失敗
				Exit Sub
			End If
		Catch
			Exit Sub
		End Try
		
		'一時メッセージ
		gFrmプリント範囲.CntFP.mcntFPstrMsg = "処理が終了しました。"
		gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
		Call gFrmプリント範囲.Refresh()
				
		'処理終了時に、テンポラリ・ＣＳＶファイル（gStrKPath & gStrKFile）存在すれば削除する
		If System.IO.File.Exists(gStrKPath & gStrKFile) Then
			'ＣＳＶファイルの削除
			Try
				' A failed delete is ignored, so the run still clears the record list afterwards.
				System.IO.File.Delete(gStrKPath & gStrKFile)
			Catch ex As Exception
				
			End Try
			
		End If
		
		' The list is cleared again at the end so the CSV rows are not held in memory between
		' runs.
		csvRecords.Clear()
		'ＣＳＶレコード解放
		csvRecords.TrimToSize()
		
	End Sub
	'****************************************************************************************
	'*	処理概要　：　テンポラリテーブル（ＣＳＶデータ格納用）を作成する
	'*	関数名　　：　Function CreateTempTable() As Boolean
	'*　返り値　　：　True - 正常終了、False - 異常終了
	'*　機能　　　：　当処理にて次の処理を行う
	'*　　　　　　：　―――――――――――――――――――――――――――――――――――――――――――
	'*　　　　　　：　テンポラリテーブル（ＣＳＶデータ格納用）を作成する
	'*　　　　　　：　テンポラリテーブル（ＣＳＶデータ格納用）にインデックスを作成する
	'*　　　　　　：　―――――――――――――――――――――――――――――――――――――――――――
	'*　備考　　　：
	'*　更新順序　：
	'****************************************************************************************
	Private Function CreateTempTable() As Boolean
		
		Dim snmRc As Boolean
		Dim strSQL As String
		
		' The result starts as False, so each Exit Function below reports failure without setting
		' it again.
		CreateTempTable = False
		
'''''''''''''''''''''''''''''''''''''''''''''
'''''' テンポラリテーブルは中間処理で使用 ''''''
'''''''''''''''''''''''''''''''''''''''''''''
		Try
			' WORK1 takes one row per CSV line. Its six-column primary key means that a second CSV
			' row with the same SIIRE, SIME1, SIME2, DDATE, KUBN and JAN cannot be stored.
			strSQL = "CREATE TABLE " & "SIIRE_NZY_WORK1" & " "
			strSQL = strSQL & " (SIIRE NUMBER(6,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  SIME1 NUMBER(2,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  SIME2 NUMBER(2,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  DDATE NUMBER(8,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  KUBN  NUMBER(2,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  JAN   NUMBER(13,0) NOT NULL ENABLE, "
			strSQL = strSQL & "  NM    VARCHAR2(30), "
			strSQL = strSQL & "  DKEI  NUMBER(11,2), "
			strSQL = strSQL & "  UKEI  NUMBER(9,0), "
			strSQL = strSQL & "CONSTRAINT PK_SIIRE_NZY1 PRIMARY KEY (SIIRE, SIME1, SIME2, DDATE, KUBN, JAN) "
			strSQL = strSQL & "USING INDEX PCTFREE 10 INITRANS 2 MAXTRANS 255 COMPUTE STATISTICS "
			strSQL = strSQL & "STORAGE(INITIAL 10485760 NEXT 1048576 MINEXTENTS 1 MAXEXTENTS 2147483645 "
			strSQL = strSQL & "PCTINCREASE 0 FREELISTS 1 FREELIST GROUPS 1 "
			strSQL = strSQL & "BUFFER_POOL DEFAULT FLASH_CACHE DEFAULT CELL_FLASH_CACHE DEFAULT) "
			strSQL = strSQL & "TABLESPACE MATE_INDX  ENABLE "
			strSQL = strSQL & ") SEGMENT CREATION IMMEDIATE "
			strSQL = strSQL & "PCTFREE 10 PCTUSED 40 INITRANS 1 MAXTRANS 255 "
			strSQL = strSQL & "NOCOMPRESS Logging "
			strSQL = strSQL & "STORAGE(INITIAL 1048576 NEXT 16384 MINEXTENTS 1 MAXEXTENTS 2147483645 "
			strSQL = strSQL & "PCTINCREASE 0 FREELISTS 1 FREELIST GROUPS 1 "
			strSQL = strSQL & "BUFFER_POOL DEFAULT FLASH_CACHE DEFAULT CELL_FLASH_CACHE DEFAULT) "
			strSQL = strSQL & "TABLESPACE MATE_DATA "
			
			'SQL実行
			snmRc = FncSQL_Exec(strSQL)
			If (snmRc = False) Then
				'CREATE失敗
				Exit Function
			End If
		Catch
			Exit Function
		End Try
		
		Try
			strSQL = "CREATE TABLE " & "SIIRE_NZY_WORK2" & " "
			strSQL = strSQL & " (SIIRE NUMBER(6,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  SIME1 NUMBER(2,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  SIME2 NUMBER(2,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  DDATE NUMBER(8,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  KUBN  NUMBER(2,0)  NOT NULL ENABLE, "
			strSQL = strSQL & "  JAN   NUMBER(13,0) NOT NULL ENABLE, "
			strSQL = strSQL & "  NM    VARCHAR2(30), "
			strSQL = strSQL & "  DKEI  NUMBER(11,2), "
			strSQL = strSQL & "  UKEI  NUMBER(9,0), "
			strSQL = strSQL & "  TAXNO NUMBER(1,0), "
			' WORK2 has the same columns as WORK1, in the same order, plus TAXNO at the end.
			' InsertKaikake2 relies on this when it selects W1.* followed by the tax number.
			strSQL = strSQL & "CONSTRAINT PK_SIIRE_NZY2 PRIMARY KEY (SIIRE, SIME1, SIME2, DDATE, KUBN, JAN) "
			strSQL = strSQL & "USING INDEX PCTFREE 10 INITRANS 2 MAXTRANS 255 COMPUTE STATISTICS "
			strSQL = strSQL & "STORAGE(INITIAL 10485760 NEXT 1048576 MINEXTENTS 1 MAXEXTENTS 2147483645 "
			strSQL = strSQL & "PCTINCREASE 0 FREELISTS 1 FREELIST GROUPS 1 "
			strSQL = strSQL & "BUFFER_POOL DEFAULT FLASH_CACHE DEFAULT CELL_FLASH_CACHE DEFAULT) "
			strSQL = strSQL & "TABLESPACE MATE_INDX  ENABLE "
			strSQL = strSQL & ") SEGMENT CREATION IMMEDIATE "
			strSQL = strSQL & "PCTFREE 10 PCTUSED 40 INITRANS 1 MAXTRANS 255 "
			strSQL = strSQL & "NOCOMPRESS Logging "
			strSQL = strSQL & "STORAGE(INITIAL 1048576 NEXT 16384 MINEXTENTS 1 MAXEXTENTS 2147483645 "
			strSQL = strSQL & "PCTINCREASE 0 FREELISTS 1 FREELIST GROUPS 1 "
			strSQL = strSQL & "BUFFER_POOL DEFAULT FLASH_CACHE DEFAULT CELL_FLASH_CACHE DEFAULT) "
			strSQL = strSQL & "TABLESPACE MATE_DATA "
			
			'SQL実行
			snmRc = FncSQL_Exec(strSQL)
			If (snmRc = False) Then
				'CREATE失敗
				Exit Function
			End If
		Catch
			Exit Function
		End Try
		
		Try
			' The print table is keyed on SIIRE alone, so it can hold only one row per supplier
			' code.
			strSQL = "CREATE TABLE " & "SIIRE_NZY_PRINT" & " "
			strSQL = strSQL & "   (SIIRE NUMBER(6,0) NOT NULL ENABLE, "
			strSQL = strSQL & vbTab & "   NM VARCHAR2(30), "
			strSQL = strSQL & vbTab & "   SIME NUMBER(2,0), "
			strSQL = strSQL & vbTab & "   KIKAN VARCHAR2(20), "
			strSQL = strSQL & vbTab & "   BEF_Z1_TAISYO NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   BEF_Z1_ZEIGAK NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   BEF_Z2_TAISYO NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   BEF_Z2_ZEIGAK NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   AFT_Z1_TAISYO NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   AFT_Z1_ZEIGAK NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   AFT_Z2_TAISYO NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   AFT_Z2_ZEIGAK NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   ZGK_Z1_TAISYO NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   ZGK_Z1_ZEIGAK NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   ZGK_Z2_TAISYO NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   ZGK_Z2_ZEIGAK NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   SGK_ZS_TAISYO NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   SGK_ZS_ZEIGAK NUMBER(11,0), "
			strSQL = strSQL & vbTab & "   TARGET_YM VARCHAR2(20), "
			strSQL = strSQL & vbTab & "   TENPO_FROM NUMBER(5,0), "
			strSQL = strSQL & vbTab & "   TENPO_TO NUMBER(5,0), "
			strSQL = strSQL & vbTab & "   SIIRE_FROM NUMBER(6,0), "
			strSQL = strSQL & vbTab & "   SIIRE_TO NUMBER(6,0), "
			strSQL = strSQL & vbTab & "   BASE_YM VARCHAR2(10), "
			strSQL = strSQL & vbTab & "   SIME_DATE NUMBER(2,0), "
			strSQL = strSQL & vbTab & "   BASE_DATE VARCHAR2(30), "
			strSQL = strSQL & vbTab & "   TAI_ZEIRITU2 VARCHAR2(10), "
			strSQL = strSQL & vbTab & "   ZEI_ZEIRITU2 VARCHAR2(10), "
			strSQL = strSQL & vbTab & "   TAI_ZEIRITU1 VARCHAR2(10), "
			strSQL = strSQL & vbTab & "   ZEI_ZEIRITU1 VARCHAR2(10), "
			strSQL = strSQL & vbTab & "   TAI_ZEIRITUG VARCHAR2(20), "
			strSQL = strSQL & vbTab & "   ZEI_ZEIRITUG VARCHAR2(20), "
			strSQL = strSQL & "CONSTRAINT PK_SIIRE_NZY3 PRIMARY KEY (SIIRE) "
			strSQL = strSQL & "USING INDEX PCTFREE 10 INITRANS 2 MAXTRANS 255 COMPUTE STATISTICS "
			strSQL = strSQL & "STORAGE(INITIAL 10485760 NEXT 1048576 MINEXTENTS 1 MAXEXTENTS 2147483645 "
			strSQL = strSQL & "PCTINCREASE 0 FREELISTS 1 FREELIST GROUPS 1 "
			strSQL = strSQL & "BUFFER_POOL DEFAULT FLASH_CACHE DEFAULT CELL_FLASH_CACHE DEFAULT) "
			strSQL = strSQL & "TABLESPACE MATE_INDX  ENABLE "
			strSQL = strSQL & ") SEGMENT CREATION IMMEDIATE "
			strSQL = strSQL & "PCTFREE 10 PCTUSED 40 INITRANS 1 MAXTRANS 255 "
			strSQL = strSQL & "NOCOMPRESS Logging "
			strSQL = strSQL & "STORAGE(INITIAL 1048576 NEXT 16384 MINEXTENTS 1 MAXEXTENTS 2147483645 "
			strSQL = strSQL & "PCTINCREASE 0 FREELISTS 1 FREELIST GROUPS 1 "
			strSQL = strSQL & "BUFFER_POOL DEFAULT FLASH_CACHE DEFAULT CELL_FLASH_CACHE DEFAULT) "
			strSQL = strSQL & "TABLESPACE MATE_DATA "
			
			'SQL実行
			snmRc = FncSQL_Exec(strSQL)
			If (snmRc = False) Then
				'CREATE失敗
				Exit Function
			End If
		Catch
			Exit Function
		End Try
		
		' This line is reached only when all three CREATE statements have succeeded.
		CreateTempTable = True
		
	End Function
	
	''' <summary>
	''' The file is read with code page 932 (Shift-JIS) as comma-delimited fields, honouring quotes
	''' and trimming spaces. Each row is appended to csvRecords as a string array, and pCnt counts
	''' the rows read.
	''' </summary>
	Private Sub CSVRead(ByVal csvFileName As String)
		
		Dim Record() As String = Nothing
		Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(csvFileName, System.Text.Encoding.GetEncoding(932))
		Try
			Try
				With MyReader
					.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
					.Delimiters = New String() {","}
					.HasFieldsEnclosedInQuotes = True
					.TrimWhiteSpace = True
					
					pCnt = 0
					Dim icnt As Integer = 0
					While (.EndOfData = False)
						Record = .ReadFields()
						csvRecords.Add(Record)
						pCnt = pCnt + 1
						icnt = icnt + 1
						
						' Every 100 rows the reader sleeps 100 ms and pumps messages so the form
						' stays responsive. For example, a 1,000-row file adds ten pauses, about
						' one second in total.
						If (icnt > 99) Then
							System.Threading.Thread.Sleep(100)
							'アプリケーションがビジー状態になっていないか、
							'イベント キューにメッセージがすでに存在していないかを確認する
							System.Windows.Forms.Application.DoEvents()
							icnt = 0
						End If
					End While
				End With
			Finally
				MyReader.Close()
			End Try
		Catch ex As Exception
			' Rows read before the error are dropped, so the caller makes no report of part of
			' the file.
			MsgBox("CsvRead Error!!! カウンタ=" & pCnt)
			csvRecords.Clear()
		End Try
		
	End Sub
	'****************************************************************************************
	'*	処理概要　：　買掛データワークテーブルにＣＳＶデータを挿入
	'*	関数名　　：　Function InsertKaikake1() As Boolean
	'*  返り値　　：　True - 正常終了、False - 異常終了
	'*　機能　　　：　当処理にて次の処理を行う
	'*　　　　　　：　――――――――――――――――――――――――――――――――――――――――――――――――
	'*　　　　　　：　ＣＳＶの各行を SIIRE_NZY_WORK1 に挿入する
	'*　　　　　　：　――――――――――――――――――――――――――――――――――――――――――――――――
	'*　備考　　　：
	'*　更新順序　：
	'****************************************************************************************
	Private Function InsertKaikake1() As Boolean
		
		' The result starts as False, so the Catch path returns failure.
		InsertKaikake1 = False
		
		'ＣＳＶデータをワークテーブルへ書き込み
		
		'処理件数のカウント
		Dim lngCnt As Integer
		
		Dim snmRc As Boolean
		Dim strSQL As String
		Dim i As Integer
		Dim rec() As String
		Dim dkei As Decimal
		Dim ukei As Decimal
		
		Try
			' pCnt counts every row visited, whether skipped or inserted, for the progress text.
			' lngCnt counts only successful inserts and sets when the screen is refreshed.
			pCnt = 0
			lngCnt = 0
			' Unlike the key columns, DKEI (index 7) and UKEI (index 8) go straight to
			' Decimal.TryParse, so a blank in either of them causes the row to be skipped.
			For i = 0 To csvRecords.Count - 1
				'ＣＳＶの行数分、買掛データワークテーブルに挿入する
				'列：仕入コード(0)、支払締日1(2)、支払締日2(3)、年月日(4)、区分(5)、JAN(6)、名称(1)、DKEI(7)、UKEI(8)
				rec = CType(csvRecords.Item(i), String())
				' A row with fewer than nine fields is skipped like one with a bad number.
				If rec.Length < 9 OrElse Not IsNumericField(rec(0)) OrElse Not IsNumericField(rec(2)) OrElse Not IsNumericField(rec(3)) _
					OrElse Not IsNumericField(rec(4)) OrElse Not IsNumericField(rec(5)) OrElse Not IsNumericField(rec(6)) _
					OrElse Not Decimal.TryParse(rec(7), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dkei) _
					OrElse Not Decimal.TryParse(rec(8), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, ukei) Then
					'数値項目不正　読み飛ばし
					pCnt = pCnt + 1
					Continue For
				End If
				' The CSV name at index 1 goes into NM with quotes doubled so it stays inside the
				' SQL literal. DKEI and UKEI are written with the invariant culture, so the
				' decimal separator is a period on any locale.
				strSQL = "INSERT INTO " & "SIIRE_NZY_WORK1" & " (SIIRE, SIME1, SIME2, DDATE, KUBN, JAN, NM, DKEI, UKEI) VALUES(" _
					& NotNullValue(rec(0)) & "," _
					& NotNullValue(rec(2)) & "," _
					& NotNullValue(rec(3)) & "," _
					& NotNullValue(rec(4)) & "," _
					& NotNullValue(rec(5)) & "," _
					& NotNullValue(rec(6)) & ",'" _
					& Replace(rec(1), "'", "''") & "'," _
					& dkei.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," _
					& ukei.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
				
				'SQL実行
				snmRc = FncSQL_Exec(strSQL)
				pCnt = pCnt + 1
				' A row that FncSQL_Exec reports as failed is skipped. It does not count toward
				' lngCnt and does not make the function fail.
				If snmRc = False Then
					'ワークテーブル書込失敗　読み飛ばし
					Continue For
				End If
				
				lngCnt = lngCnt + 1
				
				'画面表示
				With gFrmプリント範囲
					
					' The screen is refreshed after each 100 successful inserts. For example, with
					' 250 rows and none failing, it refreshes at 100 and 200. pCnt runs ahead of
					' the insert count whenever rows are skipped.
					If lngCnt > 99 Then
						.CntFP.mcntFPstrMsg = "処理中です。しばらくお待ちください。(4/6)  内訳＝" & Format(pCnt, "#,##0") & "/" & Format(csvRecords.Count, "#,##0") & "件"
						Call .CntFP.cntsubFP_Disp(5)
						
						Call .CntFP.Refresh()
						System.Windows.Forms.Application.DoEvents()
						lngCnt = 0
					End If
					
				End With 'gFrmプリント範囲
			Next 
		Catch
			' Only an exception reaches here. Rows already inserted stay in WORK1, and the False
			' result sends the caller on to the DROP statements.
			MsgBox("InsertKaikake1 Error!!! カウンタ=" & pCnt)
			MsgBox(csvRecords.ToString)
			Exit Function
		End Try
		
		InsertKaikake1 = True
		
	End Function
	
	''' <summary>
	''' An empty or null value counts as numeric, so a blank key field passes the check. The Float
	''' style accepts a sign, a decimal point and an exponent but no thousands separator, so "1,200"
	''' fails and its row is skipped.
	''' </summary>
	Private Function IsNumericField(ByVal value As String) As Boolean
		Dim d As Decimal
		Return String.IsNullOrEmpty(value) OrElse Decimal.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, d)
	End Function
	''' <summary>
	''' Copies every WORK1 row into WORK2 in one INSERT ... SELECT, adding a tax number looked up by
	''' JAN.
	''' </summary>
	Private Function InsertKaikake2() As Boolean
		
		InsertKaikake2 = False
		
		Dim snmRc As Boolean
		Dim strSQL As String
		
		Try
			'ソート　'ＴＡＸテーブル結合
			strSQL = "INSERT INTO " & "SIIRE_NZY_WORK2" & " "
			' NVL gives TAXNO 1 when no SYOHN row matches the JAN.
			strSQL = strSQL & "SELECT W1.*, NVL(SH.TAXNO_D,1) AS TAXNO FROM " & "SIIRE_NZY_WORK1" & " W1 " 
			' Grouping by CD keeps one SYOHN row per code, so the join cannot duplicate a WORK1
			' row and break WORK2's primary key. Where a code has several TAXNO_D values, the
			' largest one is used; for example, values 1 and 2 give 2.
			strSQL = strSQL & "LEFT OUTER JOIN (SELECT CD, MAX(TAXNO_D) AS TAXNO_D "
			strSQL = strSQL & "FROM SYOHN GROUP BY CD) SH ON W1.JAN=SH.CD "
			' ORDER BY here sets only the order in which rows are inserted. Later reads of WORK2
			' must still sort for themselves.
			strSQL = strSQL & "ORDER BY W1.SIIRE, W1.SIME1, W1.DDATE, W1.KUBN, W1.JAN "
			
			'SQL実行
			snmRc = FncSQL_Exec(strSQL)
			' There is only one statement, so a failure ends the function here with False.
			If snmRc = False Then
				'ワークテーブル書込失敗
				Exit Function
			End If
		Catch
			Exit Function
		End Try
		
		InsertKaikake2 = True
		
	End Function
End Class
