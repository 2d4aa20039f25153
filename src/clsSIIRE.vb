''' <summary>
''' 仕入先マスター（SIIRE）クラス
''' 使われる処理はどれも呼ばれない手続きだけなので、宣言のみ（動作なし）。
''' </summary>
Namespace clsSIIRE
    ''' <summary>
    ''' Every method body is empty: the Boolean functions return False, Fnc締日のチェック returns 0, and no
    ''' field is filled.
    ''' </summary>
    Public Class mclsSIIRE
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' mudtSIIRE has the single element 0, and mintSime_date has seven elements, 0 to 6.
        ''' </summary>
        Public mudtSIIRE(0) As Data
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mstrSIIRE_Name As String
        Public mintSime_date(6) As Integer

        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mstrKANA As String
            Public mintTAXKUBN As Integer
            Public mintTAXCOMP As Integer
        End Structure

        Public Sub sub_Clear_All()
        End Sub

        Public Function fnc仕入先_get() As Boolean
        End Function

        Public Function fncSIIRE_Check() As Boolean
        End Function

        Public Function FncSIIRE範囲_取得(ByVal dtb As DataTable, ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        End Function

        Public Function Fnc締日のチェック(ByVal intSime As Integer) As Integer
        End Function
    End Class
End Namespace
