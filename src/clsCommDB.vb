' PLACEHOLDER (issue 4 fills it)
Namespace clsCommDB
    Public Class mclsCommDB
        Public mcnnMate As New OracleConnection
        Public Xml初期設定 As New Xml初期設定
        Public mstrMsg_1 As String
        Public mstrPATH As String
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public MultipleTax As Integer
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String
        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer
        Public Sub psbログ出力(ByVal strLog As String)
        End Sub
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnCrLf As Boolean, ByVal strData As String) As Boolean
        End Function
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
        End Function
        Public Sub subXML初期設定_WRITE()
        End Sub
        Public Sub psb共通終了()
        End Sub
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        End Function
        Public Function pfcDBOpen() As Boolean
        End Function
        Public Function pfcGetSysdate() As Boolean
        End Function
        Public Function pfcCSV_Write_Main() As Boolean
        End Function
    End Class
    Public Class Xml初期設定
        Public Xml会社, Xml店舗, Xml名称, Xml端末, Xml端末名称, Xml担当者, Xml複数起動, Xmlオラクル As String
        Public XmlCSV_READ_PATH, XmlCSV_READ_PATHLast, XmlCSV_READ_Last, XmlCSV_WRITE_PATH, XmlCSV_WRITE_PATHLast, XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH, XmlPDF_PATH, XmlLOG_PATH, XmlLOG, Xml端末Level, Xml担当Level, XmlメンテMode, Xml実行チェック As String
        Public XmlSuperPassWord, XmlPrintNo, Xml検索, Xml処理店舗, Xmlプリンター, Xml週開始曜日, XmlTotalPage As String
    End Class
End Namespace
