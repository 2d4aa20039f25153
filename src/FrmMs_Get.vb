''' <summary>
''' マスター参照画面。本プログラムでは接続の受け渡しだけが使われる。
''' </summary>
Public Class FrmMs_Get
    Public mcnnMate As OracleConnection
End Class
