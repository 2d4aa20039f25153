''' <summary>
''' 商品マスタークラス（プログラムは接続と共通クラスを渡すだけ）
''' </summary>
Namespace clsSYOHN
    ''' <summary>
    ''' This holds only the connection and the common object; it has no behaviour.
    ''' </summary>
    Public Class mclsSYOHN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace
