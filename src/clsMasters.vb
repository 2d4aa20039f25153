' PLACEHOLDER (issue 4 fills it)
Namespace clsSNAME
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As udtSNAME
        Public Structure udtSNAME
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
        End Structure
        Public Function fncその他名_get() As Boolean
        End Function
    End Class
End Namespace
Namespace clsSIIRE
    Public Class mclsSIIRE
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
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
Namespace cls共通
    Public Class mcls4Out5in
        Public mdecInData As Decimal
        Public mintInType As Integer
        Public mintInKETA As Integer
        Public mdecOutData As Decimal
        Public Sub sub4Out5In()
        End Sub
    End Class
End Namespace
Namespace TaxMaster
    Public Class TaxInfo
        Public RITU As Decimal
    End Class
    Public Class clsTaxMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public Function GetTaxInfo(ByVal intTaxNo As Integer, ByVal intDate As Integer) As TaxInfo
        End Function
    End Class
End Namespace
Namespace clsTAX
    Public Class mclsTAX
        Public mdecTAXOutData As Decimal
        Public mdecTAXInData As Decimal
        Public mintInType As Integer
        Public mintInKeta As Integer
        Public mintTAX As Integer
        Public Sub subTAXIN()
        End Sub
    End Class
End Namespace
Namespace clsTENPO
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public Function pfcSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Boolean
        End Function
        Public Function Fnc店舗をDataTableへ(ByVal dtb As DataTable, ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        End Function
    End Class
End Namespace
Namespace clsBUMON
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace
Namespace clsSYOHN
    Public Class mclsSYOHN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace
Namespace clsSYSTM
    Public Class mclsSYSTM
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As udtSYSTM
        Public Structure udtSYSTM
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure
        Public Sub subシステム_Clear_All()
        End Sub
        Public Function fncシステム_get() As Boolean
        End Function
    End Class
End Namespace
Namespace cls日付管理
    Public Class mcls日付管理
        Public mint期首, mint締日, mint週開始, mintStartDate, mintEndDate As Integer
        Public mintStart年月度, mintEnd年月度, mintStart月日付, mintEnd月日付, mintStart年日付 As Integer
        Public Function Fnc日付範囲取得() As Boolean
        End Function
        Public Function Fnc年月範囲取得() As Boolean
        End Function
    End Class
End Namespace
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
