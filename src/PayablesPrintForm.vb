' Sets up and tears down a payables print form that works against an Oracle database through the
' shared object gobjCommDB. On load it starts the common layer and opens a connection or adopts
' one that is already open. It hands that connection and gobjCommDB to the shared lookup objects
' and forms, copies the XML initial settings into globals, reads two settings and the system
' master, and builds the main DataTable. On close, unless gJikkouK is "1", it drops each of three
' work tables that exists. It then writes settings back, ends the common layer, closes the
' connection only if load opened it, and releases the shared objects.
Imports System.Xml.Serialization
Imports System.Text
Imports Oracle.DataAccess.Client

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PayablesPrintForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Set to True only when Load opened the connection itself, so FormClosed closes only a
    ''' connection this form opened.
    ''' </summary>
    Private mblnDBOpen As Boolean
    Private mstrXml画面定義_File As String

    '初期設定_Xml用

    Public mXml画面定義 As XmlData

    Dim mTxtBox As NnsTextBox.NnsTextBox

    Dim mintTag As Integer
    Dim mstrCommand As String

    Dim mintStepCo As Integer
    Dim mintZan_S As Integer
    Dim mintSiire As Integer
    Dim mintHenpin As Integer
    Dim mintTax As Integer
    Dim mintSonota As Integer
    Dim mintHarai As Integer
    Dim mintZan_E As Integer
    Dim mintBakGot_e As Integer


    '各処理状況Constant
    Const C_F終了 As Integer = 1
    Const C_F中止 As Integer = 3
    Const C_F印刷 As Integer = 5
    Const C_F即印刷 As Integer = 6
    Const C_FＰＤＦ As Integer = 7
    Const C_FＣＳＶ As Integer = 8
    Const C_F実行 As Integer = 12
    Const C_F担当 As Integer = 13
    Const C_F設定 As Integer = 17


    Const C_RBN1_4 As Integer = 34
    Const C_RBN1_5 As Integer = 35

    Const C_RBN2_3 As Integer = 43
    Const C_RBN2_4 As Integer = 44
    Const C_RBN2_5 As Integer = 45
    Const C_RBN2_6 As Integer = 46

    Const C_RBN3_1 As Integer = 51
    Const C_RBN3_2 As Integer = 52
    Const C_RBN3_3 As Integer = 53
    Const C_RBN3_4 As Integer = 54
    Const C_RBN3_5 As Integer = 55
    Const C_RBN3_6 As Integer = 56


    'テキストBoxTag定義(入力項目)
    Const C_店舗 As Integer = 1
    Const C_年月 As Integer = 2
    Const C_日付 As Integer = 3
    Const C_大分 As Integer = 4
    Const C_分類 As Integer = 5
    Const C_部門 As Integer = 6
    Const C_仕入先 As Integer = 7
    Const C_メーカー As Integer = 8
    Const C_商品 As Integer = 9
    Const C_得意先 As Integer = 10
    Const C_担当者 As Integer = 11
    Const C_担当者変更 As Integer = 91
    Const C_クラス As Integer = 12
    Const C_委託 As Integer = 13
    Const C_レポート As Integer = 14
    Const C_レジ As Integer = 15
    Const C_締日 As Integer = 16

    'テキストBoxFrom用Tag定義(入力項目)
    Const C_店舗F As Integer = 1
    ''' <summary>
    ''' Each From tag is twice the item tag minus one and each To tag is twice the item tag: 年月 is
    ''' 2, so its From tag is 3 and its To tag is 4.
    ''' </summary>
    Const C_年月F As Integer = 3
    Const C_日付F As Integer = 5
    Const C_大分F As Integer = 7
    Const C_分類F As Integer = 9
    Const C_部門F As Integer = 11
    Const C_仕入先F As Integer = 13
    Const C_メーカーF As Integer = 15
    Const C_商品F As Integer = 17

    'テキストBoxTo用Tag定義(入力項目)
    Const C_店舗T As Integer = 2
    Const C_年月T As Integer = 4
    Const C_日付T As Integer = 6
    Const C_大分T As Integer = 8
    Const C_分類T As Integer = 10
    Const C_部門T As Integer = 12
    Const C_仕入先T As Integer = 14
    Const C_メーカーT As Integer = 16




    'チェックBoxTag定義
    Const C_チェック1 As Integer = 1
    Const C_チェック2 As Integer = 2


    'ラジオボタンTag定義
    Const C_ラジオ1 As Integer = 1
    Const C_ラジオ2 As Integer = 2
    Const C_ラジオ3 As Integer = 3


    Const C_ヘッダー1 As Integer = 1
    Const C_ヘッダー2 As Integer = 2
    Const C_ヘッダー3 As Integer = 3
    Const C_ヘッダー4 As Integer = 4

    '出力種別
    Const C_基本 As Integer = 0
    Const C_バラ As Integer = 1

    Const C_P部門売上 As Integer = 1
    Const C_P商品売上 As Integer = 1
    Const C_Pメーカー売上 As Integer = 1
    '環境
    Const C_旧環境 As Integer = 0
    Const C_新環境 As Integer = 1


    ''' <summary>
    ''' FormClosed reads each COUNT(*) result through mdrdMate1 after FncSQL_Read and closes it
    ''' before the next query reuses it.
    ''' </summary>
    Private mdrdMate1 As OracleDataReader
    Private mdrdMate2 As OracleDataReader
    Private mdrdMate3 As OracleDataReader

    Private FncKey As Integer
    Private pCnt As Integer


    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer's components are released only on a managed dispose; the base form is
        ' disposed either way.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'PayablesPrintForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PayablesPrintForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub


#Region "FormClosed"
    ''' --------------------------------------------------------------------------------
    '''  <summary>
    '''      オブジェクトの廃棄時発生イベント 
    '''  </summary>
    ''' --------------------------------------------------------------------------------
    Private Sub mFrmH0820NZY_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim strSQL As String
        Dim blnRtn As Boolean

        ' Work tables are handled only when gJikkouK is not "1". The settings save, the connection
        ' close and the release of shared objects below run in every case.
        If Trim(gJikkouK) <> "1" Then

            ' Oracle stores unquoted table names in upper case, so the literal must match that
            ' case. The drop runs when any row matches; a count of 0 skips it.
            strSQL = "SELECT COUNT(*) AS CNT FROM dba_tables " _
                   & "WHERE table_name = 'SIIRE_NZY_WORK1'"

            ' A failed read or drop goes on to the next table, then to the settings save, the
            ' connection close and the release of the shared objects.
            blnRtn = FncSQL_Read(strSQL)
            ' A failed read jumps past the Close at WORK1閉, straight to the check for the second
            ' table.
            If blnRtn = False Then
                GoTo WORK2確認
            End If

            ' When no row comes back, or the count is 0, the table is left alone but the Close
            ' below is still reached.
            If mdrdMate1.Read = True Then
                If CInt(mdrdMate1("CNT").ToString()) >= 1 Then
                    ' An exception from the drop goes on the same way as a failed drop.
                    Try
                        strSQL = "DROP TABLE SIIRE_NZY_WORK1 "
                        blnRtn = FncSQL_Exec(strSQL)
                        If blnRtn = False Then
                            GoTo WORK1閉
                        End If
                    Catch
                        GoTo WORK1閉
                    End Try
                End If
            End If

' This label is reached after a drop, a skipped drop or a failed drop, so a reader opened by a
' successful read is closed once before mdrdMate1 is used again.
WORK1閉:
            mdrdMate1.Close()
WORK2確認:


            ' The second table follows the same read, drop and close sequence as the first; a
            ' failed read here jumps to the third table's check.
            strSQL = "SELECT COUNT(*) AS CNT FROM dba_tables " _
                   & "WHERE table_name = 'SIIRE_NZY_WORK2'"

            blnRtn = FncSQL_Read(strSQL)
            If blnRtn = False Then
                GoTo PRINT確認
            End If

            If mdrdMate1.Read = True Then
                If CInt(mdrdMate1("CNT").ToString()) >= 1 Then
                    Try
                        strSQL = "DROP TABLE SIIRE_NZY_WORK2 "
                        blnRtn = FncSQL_Exec(strSQL)
                        If blnRtn = False Then
                            GoTo WORK2閉
                        End If
                    Catch
                        GoTo WORK2閉
                    End Try
                End If
            End If

WORK2閉:
            mdrdMate1.Close()
PRINT確認:

            strSQL = "SELECT COUNT(*) AS CNT FROM dba_tables " _
                   & "WHERE table_name = 'SIIRE_NZY_PRINT'"


            ' A failed read for the last table jumps to 後処理, skipping the Close at PRINT閉.
            blnRtn = FncSQL_Read(strSQL)
            If blnRtn = False Then
                GoTo 後処理
            End If

            If mdrdMate1.Read = True Then
                If CInt(mdrdMate1("CNT").ToString()) >= 1 Then
                    Try
                        strSQL = "DROP TABLE SIIRE_NZY_PRINT "
                        blnRtn = FncSQL_Exec(strSQL)
                        If blnRtn = False Then
                            GoTo PRINT閉
                        End If
                    Catch
                        GoTo PRINT閉
                    End Try
                End If
            End If

PRINT閉:
            mdrdMate1.Close()

後処理:
            csvRecords.Remove(csvRecords)
        End If
            
            ' When gintSyoiTenpo is 3, the store setting is put back to the value saved at load in
            ' gintini店舗_Back, and subXML初期設定_WRITE is called for it.
            If gintSyoiTenpo = 3 Then
                gobjCommDB.Xml初期設定.Xml店舗 = Format(gintini店舗_Back, "0")
                gobjCommDB.subXML初期設定_WRITE()
            End If
            
            ' The staff code is formatted zero-padded to five digits, so 123 becomes "00123"; the
            ' level is formatted as plain digits, so 3 becomes "3".
            gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
            gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")


            ' The last CSV write path is copied from the global read at load, so the settings
            ' object carries any change made to it while the form was open.
            gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

            gobjCommDB.psb共通終了()                         '共通終了処理


        ' A connection adopted in Load (mblnDBOpen False) is left open for its owner.
        If mblnDBOpen = True Then

            gobjCommDB.mcnnMate.Close()

        End If

        ' The shared objects are released even when a work table could not be dropped.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjSiire = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing
        gFrmMs_Get = Nothing
        gFrm買掛売掛明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub
#End Region
#Region "Load処理"
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''     ロード処理
    ''' </summary>
    ''' --------------------------------------------------------------------------------
    Private Sub mFrmH0820NZY_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The version text from the application's ProductVersion is kept in a global.
        gstrVER = "Ver " & ProductVersion

        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the whole process at once, so none of the later setup runs.
        If Not gobjCommDB.pfc共通開始(Nothing) Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        ' If the shared connection is still closed, gobjCommDB opens it and the four connection
        ' fields all point to that one object. Otherwise the already open connection is handed to
        ' gobjCommDB instead.
        If mcnnMate.State = ConnectionState.Closed Then
            If Not gobjCommDB.pfcDBOpen Then                'Oracleデータベースオープン
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mcnnMate1 = gobjCommDB.mcnnMate
            mcnnMate2 = gobjCommDB.mcnnMate
            mcnnMate3 = gobjCommDB.mcnnMate
            ' Marking the connection as opened here makes FormClosed close it.
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mcnnMate1 = gobjCommDB.mcnnMate
            mcnnMate2 = gobjCommDB.mcnnMate
            mcnnMate3 = gobjCommDB.mcnnMate
            mblnDBOpen = False
        End If


        '各クラスの値設定
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm買掛売掛明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        ' The lookup objects and the print range form also share this same gobjCommDB instance.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjTaxMF.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB


        '現在日付・時刻の取得
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '■初期設定ファイル読込み
        '   初期設定_Readは行わないこととする。


        '■Xml初期設定_Read
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level

        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        ' This copy of the store setting is what FormClosed restores when gintSyoiTenpo is 3.
        gintini店舗_Back = gintIni店舗

        ' The value stays 0 when the lookup below fails.
        gintNameGet = 0

        ' The same mudtSNAME(0) element serves as both key and result, so company, main and sub
        ' are all set again before each call. Convert.ToInt32 rounds mdecVALUE1 to the nearest
        ' even integer, so 2.5 becomes 2.
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 193

            If .fncその他名_get Then
                gintNameGet = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        ' The value defaults to 0 when the sub 248 lookup fails; FormClosed acts only on the value
        ' 3.
        gintSyoiTenpo = 0

        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 248

            If .fncその他名_get Then
                gintSyoiTenpo = Convert.ToInt32(.mudtSNAME(0).mdecVALUE1)
            End If
        End With

        '実行パラメータ_Set
        mstrCommand = Command()

        subXml_画面定義_Read()

        'システムマスタ読込み
        gobjSystm.subシステム_Clear_All()
        '取得キー
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社

        ' Every system record is cleared first and then element 0 is keyed by company, so gint期首
        ' and gint締日 come from that element after this read and nothing is left over from an
        ' earlier one.
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        gintMultipleTax = gobjCommDB.MultipleTax

        'ＭＡＩＮテーブル(DataTable)作成
        subMainDataTable_Set()
    End Sub
#End Region
End Class
