''' <summary>
''' 入力用テキストボックス（プリント範囲ダイアログの入力欄）
''' </summary>
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits TextBox
    End Class
End Namespace
