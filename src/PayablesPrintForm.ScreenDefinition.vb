' Prepares the payables check-list print screen by loading a screen-definition XML file, or
' writing a default one when none exists. It turns that file's comma-separated rows into the
' shared item, checkbox, radio-box, report-header and command arrays, then hands those arrays to
' the print-range form gFrmプリント範囲. The read step chooses the file path, deserializes XmlData as
' Shift_JIS and calls subXml_to_項目Data, which also copies the printer name, condition and result
' paths and the run-environment flag into globals. The Shown handler relies on that data already
' being in place. It wires the print-range form's events to handlers here, fills the header and
' function-key panels, shows that form modally and closes this one when it returns.
Option Explicit On
Imports GrapeCity.ActiveReports
Imports System
Imports System.Text
Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml.Serialization

Partial Public Class PayablesPrintForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Relative path only: subXml_画面定義_Read prefixes it with either the system directory or the
    ''' application path before reading or writing.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\H0820NZY_買掛管理表.xml"             'フォーム定義XMLファイル
    ''' <summary>
    ''' The same encoding is used for both reading and writing the definition file, so a default
    ''' file written by subXML_NoFile reads back unchanged.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")           '文字コード指定
    ''' <summary>
    ''' One serializer per form instance is reused for both the Deserialize in the read step and the
    ''' Serialize in subXML_NoFile.
    ''' </summary>
    Dim serializer As New XmlSerializer(GetType(XmlData))                   '項目定義XMLを読み込む時に使うクラス
    Dim mdecRec_Cnt As Decimal = 0                                          'レコード件数
    Dim mdecRec_Cnt_M As Decimal = 0                                        'レコード件数
    Dim mdecRec_Cnt_T As Decimal = 0                                        'レコード件数

    ''' <summary>
    ''' Runs when this form is first shown and drives the whole screen: everything after the handler
    ''' wiring configures gFrmプリント範囲, which then runs as a modal dialog while this form stays behind
    ''' it.
    ''' </summary>
    Private Sub FrmH0820NZY_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim i As Integer

        With gFrmプリント範囲
            ' The handlers are attached before ShowDialog so that events raised while the
            ' print-range form is open are routed back into this class.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo  '初期設定
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go    'フォーカス移動
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out  '出力処理
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn              'pressイベント
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg                    'TextChgイベント
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg        'Rbnイベント
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg        'Rbnイベント
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg        'Rbnイベント
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg        'Chkイベント
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg        'Chkイベント
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost

            .PblnRbn2_Date_Syori = False
            ' Gives the print-range form the same relative definition file name this form reads.
            .mstr画面定義_File = Me.mstr画面定義_File          '画面情報XMLファイル名
            ReDim .gudtCommandData(0 To gudtCommandData.Length)    'コマンド項目Ｄａｔａ情報設定
            ' Arrays are reference types, so this assignment makes the print-range form use the
            ' very array held by this side, and later edits through either name are seen by both.
            .gudtCommandData = gudtCommandData                                   'コマンド項目Ｄａｔａ設定
            ReDim .gudtチェックボックス項目Data(0 To gudtチェックボックス項目Data.Length)    'チェックボックス項目（プリント対象）
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(0 To gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(0 To gudt項目Data.Length)    '項目Data情報設定
            .gudt項目Data = gudt項目Data                                        '項目Dataクラスのデータを引き渡し
            ' Slot 0 is the one subXml_to_項目Data fills from the Xmlタイトル row, so this relies on
            ' that conversion having run before the form is shown.
            gHeaderTitle = RTrim(gudt項目Data(0).mstrMemo1)                     '画面タイトル

            .Text = " "

            'クラスメンバに値を設定
            .CntHP.mcntHP_Init()

            .CntHP.mcntHP_NAME(0) = gHeaderTitle           '値0　タイトル
            .CntHP.mcntHP_NAME(1) = gstrPGMID              '値1　機能ＩＤ
            .CntHP.mcntHP_NAME(2) = gstrVER                '値2　バージョン
            .CntHP.mcntHP_NAME(3) = "店舗番号:"       '値3　名称1
            ' "####0" gives no leading zeros: a store number of 7 shows as "7".
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"       '値5　名称2
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"     '値7　名称3
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' The printer slot is filled only when a printer name is configured; the default
            ' definition leaves Xmlプリンター empty, so slot 11 then stays at whatever mcntHP_Init
            ' left.
            If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            ' Each key slot gets an enable flag, a key label, a caption and two colours; F3, F8,
            ' F12 and slots 13 and 17 are defined but start disabled.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True                    'F１。：終了
            .CntFP.mcntFPstrL_NAME(1) = "F1"                    'F1
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral     'bg=Color
            .CntFP.mcntFPcolFColor(1) = Color.Black          'fg=Color

            .CntFP.mcntFPintF_FUNC(3) = False                    'F3。
            .CntFP.mcntFPstrL_NAME(3) = "F3"                    'F３．
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink          'bg=Color
            .CntFP.mcntFPcolFColor(3) = Color.Red          'fg=Color

            .CntFP.mcntFPintF_FUNC(5) = True                       'F5。
            .CntFP.mcntFPstrL_NAME(5) = "F5"                    'F5
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示          'bg=Color
            .CntFP.mcntFPcolFColor(5) = gcolF表示       'fg=Color

            .CntFP.mcntFPintF_FUNC(6) = True                       'F6。
            .CntFP.mcntFPstrL_NAME(6) = "F6"                    'F6
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字              'bg=Color
            .CntFP.mcntFPcolFColor(6) = gcolF即印字              'fg=Color

            .CntFP.mcntFPintF_FUNC(7) = True                       'F7。
            .CntFP.mcntFPstrL_NAME(7) = "F7"                    'F7
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ               'bg=Color
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ               'fg=Color

            .CntFP.mcntFPintF_FUNC(8) = False                       'F8。
            .CntFP.mcntFPstrL_NAME(8) = "F8"                    'F8
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ               'bg=Color
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ               'fg=Color

            .CntFP.mcntFPintF_FUNC(12) = False                       'F12。
            .CntFP.mcntFPstrL_NAME(12) = "F12"                    'F12
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White               'bg=Color
            .CntFP.mcntFPcolFColor(12) = Color.Black               'fg=Color

            .CntFP.mcntFPintF_FUNC(13) = False                      'F13：担当者
            ' Slot 13 is labelled "F1 " and slot 17 "F5 ", so these slots carry a second caption
            ' for physical keys that already have slots 1 and 5.
            .CntFP.mcntFPstrL_NAME(13) = "F1 "                    'F13
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray           'bg=Color
            .CntFP.mcntFPcolFColor(13) = Color.Black               'fg=Color

            .CntFP.mcntFPintF_FUNC(17) = False                       'F17：設定
            .CntFP.mcntFPstrL_NAME(17) = "F5 "                    'F17
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray           'bg=Color
            .CntFP.mcntFPcolFColor(17) = Color.Black               'fg=Color


            ' Only slots 1 to 24 are copied, so slot 0, set True above, never reaches Fkey.
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next

            ' Draws the panel from the CntFP values copied just above.
            .CntFP.cntsubFP_Disp(1)

            '----↓　ワーク定義
            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()
            ' These flags are set after the copy loop and the panel draw, so subFkey_Function sees
            ' keys 3, 8, 13 and 17 as enabled even though their CntFP flags were set False.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            ' Blocks until the print-range form closes; the Close after it then ends this host
            ' form as well.
            .ShowDialog()
            Close()

        End With
    End Sub

    ''' <summary>
    ''' コマンド処理
    ''' </summary>
    Private Sub subCommand_処理()

    End Sub


    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' XML定義ファイル読込処理
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        ' Chooses the definition path: with gintSYS_TYPE 1 the shared system directory is tried
        ' first, and any other value goes straight to the application path.
        With gobjCommDB

            '共通ディレクトリは存在するか？
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & Me.mstr画面定義_File
                ' A missing file in the system directory falls back to the application path, so a
                ' default written later by subXML_NoFile lands under the application path, not the
                ' system directory.
                If Not System.IO.File.Exists(mstrXml画面定義_File) Then
                    mstrXml画面定義_File = gstrAPL_PATH & Me.mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & Me.mstr画面定義_File

            End If
        End With

        'XMLファイル読込
        If System.IO.File.Exists(mstrXml画面定義_File) Then
            ' The reader is opened only after File.Exists succeeds.
            Dim fs As New StreamReader(mstrXml画面定義_File, Shift_JIS)
            ' Any exception from deserializing or from the conversion that follows lands in the
            ' same Catch.
            Try
                ' XMLファイルを読み込む
                mXml画面定義 = CType(serializer.Deserialize(fs), XmlData)

                ' The file is closed before conversion so it is not held open while the definition
                ' arrays are filled.
                fs.Close()
                Call subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    ' The message text is shown only when FncGET_MSG reports that it found message
                    ' 90/90.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                fs.Close()
                ' On a failed read the form is closed instead of running with partly filled
                ' definition data.
                Me.Close()                              'フォームを閉じる
            End Try
        Else
            ' When no file exists, defaults are written to the chosen path first, so the next run
            ' reads that file instead of rebuilding it.
            Call subXML_NoFile()                'XMLファイルがないため作成
            Call subXml_to_項目Data()
        End If

    End Sub

    ''' <summary>
    ''' XMLファイルが無い（xml項目設定）
    ''' </summary>
    Private Sub subXML_NoFile()

        ' Each item row follows the column layout named in the Xml名称 row (Dummy, Name, Flag, Key,
        ' PosX, PosY, and so on to Memo1 and Meno2). For example, the store row has Key 001,
        ' InitTo 0000000099999 and NnsMaxByte 5. Every row ends with a comma, so Split yields one
        ' extra empty element.
        With mXml画面定義
            .Xml名称 = _
            "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

            .Xmlタイトル = _
            "Use   ,             ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,仕入買掛チェックリスト                                     ,                  ,"

            .Xml店舗 = _
            "Use   　　,店舗コード:  ,0001,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"

            .Xml年月 = _
            "Use       ,対象年月*:   ,0001,002,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,抽出対象の年月を設定してください。                         ,                  ,"

            .Xmlレポート = _
            "Use　 ,締日 :    　 ,0001,003,0220,0201,0003,0001,0999,00001,0001,00-基準日付 ??-締日基準,000000000,0000000000000,00000000099,0000000002,00000001,締日を設定してください。００＝基準日付　？？＝締日基準      ,                  ,"

            .Xml日付 = _
            "Use       ,基準日付*:   ,0001,004,0220,0258,0004,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ,"

            .Xml大分類 = _
            "Notuse  ,大分類*:     ,0000,005,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"

            .Xml分類 = _
            "Notuse    ,分類*:       ,0000,006,0220,0232,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"

            .Xml部門 = _
            "Notuse    ,部門*:       ,0000,007,0220,0282,0000,0001,0005,00001,0000,部門                  ,000000000,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"

            .Xml仕入先 = _
            "Use     ,仕入先:      ,0001,008,0220,0293,0005,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"

            .Xmlメーカー = _
            "Notuse,メーカー*:   ,0000,009,0220,0382,0000,0001,0009,00001,0000,メーカー              ,000000000,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"

            .Xml商品 = _
            "Notuse    ,商品*:       ,0000,010,0220,0332,0000,0001,0101,00001,0000,商品　　              ,000000000,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"

            .Xml得意先 = _
            "Notuse  ,得意先*:     ,0000,011,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"

            .Xml担当者 = _
            "Notuse  ,担当者*:   　,0000,012,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"

            .Xmlクラス = _
            "Notuse  ,クラス*:   　,0000,013,0220,0432,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

            .Xml委託 = _
            "Notuse    ,委託   :     ,0000,014,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"

            .Xmlレジ = _
            "NotUse    ,レジ番号 :   ,0000,015,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

            ' Checkbox and radio rows use their own layout: a use flag, a value, a caption and
            ' position fields, followed by repeated groups of option label, flag and two
            ' coordinates.
            .Xmlチェック1 = _
            "Use     ,1,プリント店舗  ,220,430,590,062,1,152,024,個別店舗  ,2,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
            .Xmlチェック2 = _
            "Use     ,0,一部項目      ,220,500,590,062,1,152,024,表示しない,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"

            .Xmlラジオ1 = _
            "  Use     ,1,出力順    　  ,820,110,180,150,2,030,040,仕入先ｺｰﾄﾞ,1,030,080,仕入先名  ,0,040,120,メーカー別,0,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"

            .Xmlラジオ2 = _
            "　Use     ,1,プリント条件  ,820,280,180,150,2,030,040,取引有のみ,1,030,080,全  て    ,0,040,120,メーカー  ,0,040,160,４半期    ,0,040,200,年　次    ,1,040,240,期間指定,,,"
            .Xmlラジオ3 = _
            "　使用禁止,0,月範囲は      ,220,480,590,062,1,152,024,カレンダー,1,338,024,締日単位  ,0,040,110,NotUse    ,0,040,150,NotUse    ,0,040,190,NotUse    ,0,060,240,NotUse  ,,,"

            ' Column 0 of each header row is "Dummy"; the labels begin at index 1.
            .Xml帳票ヘッダーA = _
            "Dummy,仕　　入　　先,繰越残高,掛仕入,消費税,支払,買掛残高,掛返品仕入,現金仕入,当月仕入合計,当年仕入合計,,,,,,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーB = _
            "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーC = _
            "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
            .Xml帳票ヘッダーD = _
            "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

            ' An empty printer name means the header panel gets no printer slot and gstrPrinterNm
            ' ends up empty.
            .Xmlプリンター = ""

            ' Default locations of the payables condition file and result CSV; subXml_to_項目Data
            ' trims these into gStrJPath/gStrJFile and gStrKPath/gStrKFile.
            .Xml買掛条件パス = "Z:\SIIRE\SETTING\"
            .Xml買掛条件ファイル = "JYOKEN.INI"

            .Xml買掛結果パス = "Z:\SIIRE\GETDATA\"
            .Xml買掛結果ファイル = "SRSEND.CSV"
            .Xml実行環境 = "0"

        End With

        ' False means overwrite: any existing file at this path is replaced, using the Shift_JIS
        ' encoding the reader expects.
        Dim fs As New StreamWriter(mstrXml画面定義_File,
           False,
           Shift_JIS)

        serializer.Serialize(fs, mXml画面定義)
        'ファイルを閉じる
        fs.Close()

        Exit Sub

    End Sub

    ''' <summary>
    ''' XMLの項目定義をデータに変換
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String
        Dim strXml項目() As String

        ' Home is set on slot 0 before the title row is converted into that same slot.
        gudt項目Data(0).mintHome = 14

        ' Each definition string is split on commas, and the resulting array goes to the converter
        ' along with the slot constant for that item.
        strXml項目 = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strXml項目, 0)    　  '展開

        '店舗コード
        strXml項目 = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strXml項目, C_店舗)    　  '展開

        '対象年月
        strXml項目 = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strXml項目, C_年月)    　  '展開

        '基準日付
        strXml項目 = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strXml項目, C_日付)    　  '展開

        '大分類
        strXml項目 = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strXml項目, C_大分)    　  '展開

        '分類
        strXml項目 = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strXml項目, C_分類)    　  '展開

        '部門
        strXml項目 = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strXml項目, C_部門)    　  '展開

        '仕入先
        strXml項目 = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strXml項目, C_仕入先)    　  '展開

        'メーカー
        strXml項目 = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strXml項目, C_メーカー)    　  '展開

        '商品
        strXml項目 = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strXml項目, C_商品)    　  '展開

        '得意先
        strXml項目 = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strXml項目, C_得意先)    　  '展開

        '担当者
        strXml項目 = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strXml項目, C_担当者)    　  '展開

        'クラス
        strXml項目 = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strXml項目, C_クラス)    　  '展開

        '委託
        strXml項目 = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strXml項目, C_委託)    　  '展開

        'レポート番号
        strXml項目 = Split(mXml画面定義.Xmlレポート, ",")
        ' The Xmlレポート row goes to index C_レポート (14), not 3, even though it is third in the
        ' definition list and its key column is 003.
        Call sub各項目定義変換処理(strXml項目, C_レポート)    　  '展開

        'レジ
        strXml項目 = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strXml項目, C_レジ)    　  '展開

        'チェック項目1
        strXml項目 = Split(mXml画面定義.Xmlチェック1, ",")
        ' Checkbox, radio and header rows go to their own converters, because their column layouts
        ' differ from the item rows.
        Call subチェックボックス定義変換処理(strXml項目, C_チェック1)    　  '展開

        'チェック項目2
        strXml項目 = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strXml項目, C_チェック2)    　  '展開

        'ラジオ項目1
        strXml項目 = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strXml項目, C_ラジオ1)    　  '展開

        'ラジオ項目2
        strXml項目 = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strXml項目, C_ラジオ2)    　  '展開

        'ラジオ項目3
        strXml項目 = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strXml項目, C_ラジオ3)    　  '展開

        ''帳票ヘッダー
        'ヘッダー1
        strXml項目 = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXml項目, C_ヘッダー1)    　  '展開

        'ヘッダー2
        strXml項目 = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXml項目, C_ヘッダー2)    　  '展開
        'ヘッダー3
        strXml項目 = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXml項目, C_ヘッダー3)    　  '展開

        'ヘッダー4
        strXml項目 = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strXml項目, C_ヘッダー4)    　  '展開

        '---------------

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        '買掛条件パス、ファイル設定

        gStrJPath = Trim(mXml画面定義.Xml買掛条件パス)

        ' Values are trimmed so padding spaces in the XML do not end up in the paths or file
        ' names.
        gStrJFile = Trim(mXml画面定義.Xml買掛条件ファイル)

        '結果パス、ファイル

        gStrKPath = Trim(mXml画面定義.Xml買掛結果パス)

        gStrKFile = Trim(mXml画面定義.Xml買掛結果ファイル)

        ' Read as text; the default definition writes "0".
        gJikkouK = Trim(mXml画面定義.Xml実行環境)

        'Command項目
        strData = Split(mstrCommand, ",")
        ' The command list comes from mstrCommand, not from the XML definition, and is split the
        ' same way as the item rows.
        Call ApplyCommandItemDefinitions(strData)        'Command項目1定義
    End Sub


    ''' <summary>
    ''' XML Command項目定義をクラスへ変換
    ''' </summary>
    ''' <param name="strData">編集元データ</param>
    Private Sub ApplyCommandItemDefinitions(ByVal strData() As String)

        ' Copies up to five comma-separated command strings into gudtCommandData slots 1 to 5,
        ' shifted by one: "A,B" sets slot 1 to A and slot 2 to B. Slot 0 is never written,
        ' elements past the fifth are ignored, and slots with no matching element keep their
        ' earlier values.
        Dim intCnt As Integer

        For intCnt = 0 To strData.GetUpperBound(0)
            Select Case intCnt
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next
    End Sub


    ''' <summary>
    ''' Each command is created along with the form instance; nothing here gives it a connection or
    ''' command text.
    ''' </summary>
    Dim mcmdMate1 As New Oracle.DataAccess.Client.OracleCommand
    Dim mcmdMate2 As New Oracle.DataAccess.Client.OracleCommand
    Dim mcmdMate3 As New Oracle.DataAccess.Client.OracleCommand
    ''' <summary>
    ''' An untyped ArrayList, so any element read back has to be cast by the code using it.
    ''' </summary>
    Dim csvRecords As New ArrayList

End Class
