''' <summary>
''' 部門マスタークラス（プログラムは接続と共通クラスを渡すだけ）
''' </summary>
Namespace clsBUMON
    ''' <summary>
    ''' This holds only the connection and the common object; it has no behaviour.
    ''' </summary>
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class
End Namespace
