' PLACEHOLDER (issue 5 fills it)
Public Class Frmプリント範囲
    Inherits System.Windows.Forms.Form
    Public CntHP As New CntHP
    Public CntFP As New CntFP
    Public txt店舗From, txt店舗To, txt日付From, txt日付To, txt仕入先From, txt仕入先To, txtレポートFrom, txt年月From, txt年月日From As New NnsTextBox.NnsTextBox
    Public cbo店舗From, cbo店舗To, cbo日付From, cbo日付To As New ComboBox
    Public lbl店舗から, lbl店舗NmTo, lbl仕入先 As New Label
    Public rbn1_1, rbn1_2, rbn2_1, rbn2_2 As New RadioButton
    Public chk1_1, chk1_2, chk2_1 As New CheckBox
    Public PblnRbn2_Date_Syori As Boolean
    Public mstr画面定義_File As String
    Public gudtCommandData() As udtCommandData
    Public gudtチェックボックス項目Data() As udtボックス項目Data
    Public gudtラジオボックス項目Data() As udtボックス項目Data
    Public gudt項目Data() As udt項目Data
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public glngIni担当者 As Long
    Public mcnnMate As OracleConnection
    Public gobjCommDB As clsCommDB.mclsCommDB
    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Sub subFkey_Function()
    End Sub
End Class
Public Class CntHP
    Inherits UserControl
    Public mcntHP_NAME(11) As String
    Public Sub mcntHP_Init()
    End Sub
    Public Sub mcntHP_Disp()
    End Sub
End Class
Public Class CntFP
    Inherits UserControl
    Public mcntFPstrMsg As String
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPintPbar(1) As Integer
    Public Sub mcntFP_Init()
    End Sub
    Public Sub cntsubFP_Disp(ByVal intMode As Integer)
    End Sub
End Class
