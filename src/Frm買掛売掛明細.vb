''' <summary>
''' 買掛売掛明細の照会画面。本プログラムでは接続の受け渡しだけが使われ、
''' 明細の取得処理（呼ばれない手続きからの利用）は宣言のみ。
''' </summary>
Public Class Frm買掛売掛明細
    Inherits System.Windows.Forms.Form

    Public gcnnMate As OracleConnection
    Public gobjCommDB As clsCommDB.mclsCommDB
    Public mtrnOracle As OracleTransaction
    ''' <summary>
    ''' This field has the same name as the module's gintIni会社, and inside this class the name
    ''' refers to this field.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gblnCancel As Boolean
    Public gblnKAUTKAN_Date_OFF As Boolean
    ''' <summary>
    ''' This DataTable is created with the form. The other fields start at their defaults.
    ''' </summary>
    Public gudtOutTable_1 As New DataTable
    ''' <summary>
    ''' Each array has one more slot than its stated bound, so gPara明細 has 43 slots, 0 to 42.
    ''' </summary>
    Public gParaヒント(7) As udtParaヒント
    Public gPara基本(10) As udtPara基本
    Public gPara取得(41) As udtPara取得
    Public gPara明細(42) As udtPara明細

    ''' <summary>
    ''' These structures are nested in the form, so outside code names them through it, as in
    ''' Frm買掛売掛明細.udtPara基本.
    ''' </summary>
    Public Structure udtParaヒント
        Public strHinto As String
    End Structure

    Public Structure udtPara基本
        Public intGroup As Integer
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
    End Structure

    Public Structure udtPara取得
        Public blnGetFlag As Boolean
        Public intTotal41 As Integer
    End Structure

    Public Structure udtPara明細
        Public blnGetFlag As Boolean
    End Structure

    Public Sub subPara_new()
    End Sub

    Public Function FncKAURkan_Delete(ByVal intTenpo As Integer, ByVal intTanmatu As Integer) As Boolean
    End Function

    Public Function FncKAURKAN_KaInsert(ByVal intTenpo As Integer, ByVal intTanmatu As Integer, ByVal intSiire As Integer,
                                        ByVal intTenpo_S As Integer, ByVal intTenpo_E As Integer,
                                        ByVal intDate_S As Integer, ByVal intDate_E As Integer) As Boolean
    End Function
End Class
