''' <summary>
''' 仕入買掛チェックリスト(H0820NZY) の共通定義：グローバル変数・構造体・列挙体
''' </summary>
Public Module ModH0820NZYA_Main

    ''' <summary>
    ''' Program ID used in CSV file names and in the CSV header line.
    ''' </summary>
    Public Const gstrPGMID As String = "H0820NZY"

#Region "共通オブジェクト"
    ''' <summary>
    ''' Created on first use of the module and shared by all code. The print-range handlers work on
    ''' this one instance.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲
    Public gFrm買掛売掛明細 As New Frm買掛売掛明細
    Public gFrmMs_Get As New FrmMs_Get
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjSname As New clsSNAME.mclsSNAME
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjTaxMF As New TaxMaster.clsTaxMF
    Public gobjTax As New clsTAX.mclsTAX
    Public gobj日付管理 As New cls日付管理.mcls日付管理
    ''' <summary>
    ''' Only mcnnMate is created here. mcnnMate1 to mcnnMate3 stay Nothing until assigned.
    ''' </summary>
    Public mcnnMate As New OracleConnection
    Public mcnnMate1 As OracleConnection
    Public mcnnMate2 As OracleConnection
    Public mcnnMate3 As OracleConnection
#End Region

#Region "初期設定値"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gJikkouK As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String
    Public gStrJPath As String
    Public gStrJFile As String
    Public gStrKPath As String
    Public gStrKFile As String
    Public gstrIni名称 As String
    Public gstrIni端末名称 As String
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    ''' <summary>
    ''' When gintIniCSV_WRITE_Last is 1, the CSV export starts in PATHLast. A successful export
    ''' writes the chosen path back into PATHLast.
    ''' </summary>
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gstrIniプリンター As String
    ''' <summary>
    ''' Copied into Frmプリント範囲 each time that form loads.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gintini店舗_Back As Integer
    Public gintIni端末 As Integer
    Public gintInt複数起動 As Integer
    Public gintIniCSV_READ_Last As Integer
    Public gintIniCSV_WRITE_Last As Integer
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    ''' <summary>
    ''' A value of 99999 turns on store and closing-day setup when the print-range form opens. Any
    ''' other value sends focus straight to the From date.
    ''' </summary>
    Public gintIni処理店舗 As Integer
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
    Public gintNameGet As Integer
    ''' <summary>
    ''' Chooses the store mode when setup runs. 0 locks both boxes as they are, 1 fixes own store, 2
    ''' opens free entry, and 3 fixes To to own store while From stays editable.
    ''' </summary>
    Public gintSyoiTenpo As Integer
    ''' <summary>
    ''' Passed to the date helper as mint期首 when a month-end closing day is derived.
    ''' </summary>
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintMultipleTax As Integer
    Public gintPrintType As Integer
    Public gSiire_Max As Integer
    Public gintTenpo_S As Integer
    Public gintTenpo_E As Integer
    Public gblnIni実行chk As Boolean
    Public gblnTenpo_Item As Boolean
    Public gblnTenpo_All As Boolean
    Public gblnItem As Boolean
    Public gblnOrderByCD As Boolean
    Public gblnZanariOnly As Boolean
    Public gblnInvisibleItem As Boolean
    Public gdtmS_Date As Date
    Public gdtmE_Date As Date
#End Region

#Region "画面定義データ"
    ''' <summary>
    ''' Each array has one more slot than its bound, so gudt項目Data holds 16 entries. The print-range
    ''' form reads items 1 to 15, boxes 1 to 2 and radios 1 to 3.
    ''' </summary>
    Public gudtCommandData(5) As udtCommandData
    Public gudt項目Data(15) As udt項目Data
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    ''' <summary>
    ''' Header converter fills entry intI from columns 1 to 30.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
#End Region

#Region "ファンクションキー色"
    ''' <summary>
    ''' Background and foreground pairs, one per output type, for coloring function keys.
    ''' </summary>
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

#Region "データテーブル"
    Public gdtbMain As New DataTable
    Public gdtbTaxDataTable As DataTable
    Public dtbSiire As New DataTable
    Public gSiire_Item() As Siiredata
#End Region

#Region "列挙体"
    ''' <summary>
    ''' Values equal the function-key numbers raised by the print-range form, where unshifted F5 to
    ''' F8 arrive as 5 to 8.
    ''' </summary>
    Public Enum eFnc
        F5_帳票印刷 = 5
        F6_帳票印刷出力 = 6
        F7_ＰＤＦ出力 = 7
        F8_ＣＳＶ出力 = 8
    End Enum

    ''' <summary>
    ''' Values match item numbers within a box, the Tag Mod 10 carried by the Rbn and Chk events.
    ''' </summary>
    Public Enum eラジオボタン項目名称
        順番 = 1
        残あり = 2
    End Enum

    Public Enum eチェックボックス項目名称
        非表示項目 = 2
    End Enum

    Public Enum C_NAME種別
        mc表示名 = 0
    End Enum
#End Region

#Region "構造体"
    Public Structure Siiredata
        Public intSiire As Integer
        Public strNM As String
        Public strKANA As String
        Public intSime_DateS As Integer
        Public intSime_DateE As Integer
        Public intTaxKubn As Integer
        Public intTaxComp As Integer
    End Structure

    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    ''' <summary>
    ''' Filled from definition columns 1 to 18 in field order. mintFlag 1 shows the item,
    ''' mintNnsMaxByte sets MaxLength and width, and mstrMemo1 becomes the guide message on Enter.
    ''' </summary>
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        ''' <summary>
        ''' 1 shows the 「～」 and To box, but only when mintFlag is also 1.
        ''' </summary>
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>
    ''' A nonzero mintFlag shows the group box. Each slot n has a flag, X, Y and name, read from
    ''' columns 7 to 30 in groups of four.
    ''' </summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        ''' <summary>
        ''' The flag column value 2 sets these. For check boxes any number of slots can be set, and
        ''' for radio boxes only the first slot with 2.
        ''' </summary>
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6_Chk As Boolean
    End Structure

    ''' <summary>
    ''' Filled from strData columns 1 to 30.
    ''' </summary>
    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure
#End Region

End Module
