''' <summary>
''' 消費税計算クラス
''' 使われる処理は呼ばれない手続き（fnc買掛税率別取得）だけなので、宣言のみ（動作なし）。
''' </summary>
Namespace clsTAX
    ''' <summary>
    ''' The fields are plain storage. subTAXIN has an empty body, so calling it leaves
    ''' mdecTAXOutData unchanged.
    ''' </summary>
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
