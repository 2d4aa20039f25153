''' <summary>
''' 共通計算クラス
''' </summary>
Namespace cls共通
    ''' <summary>
    ''' 端数処理：mdecInData を小数点以下 mintInKETA 桁に mintInType の方法で丸めて mdecOutData へ
    ''' </summary>
    Public Class mcls4Out5in
        ''' <summary>丸める値</summary>
        Public mdecInData As Decimal
        ''' <summary>
        ''' 端数処理（仕入先の TAXCOMP）：0 四捨五入、1 切捨て、2 切上げ、3 五捨六入（次の桁が 6 以上で切上げ）。
        ''' いずれも絶対値に対して行い、符号を戻す（-8.5 の四捨五入は -9）。0～3 以外は四捨五入。
        ''' </summary>
        Public mintInType As Integer
        ''' <summary>小数点以下の桁数</summary>
        Public mintInKETA As Integer
        ''' <summary>丸めた値</summary>
        Public mdecOutData As Decimal

        ''' <summary>
        ''' 端数処理を行う（例：8.4→8、16.8→17 は四捨五入でも五捨六入でも同じ。8.5 は四捨五入で 9、五捨六入で 8）
        ''' </summary>
        Public Sub sub4Out5In()
            Dim decKETA As Decimal = CDec(10 ^ mintInKETA)
            Dim decAbs As Decimal = Math.Abs(mdecInData) * decKETA

            Select Case mintInType
                Case 1          '切捨て
                    decAbs = Math.Truncate(decAbs)
                Case 2          '切上げ
                    decAbs = Math.Ceiling(decAbs)
                Case 3          '五捨六入
                    decAbs = Math.Truncate(decAbs + 0.4D)
                Case Else       '四捨五入
                    decAbs = Math.Truncate(decAbs + 0.5D)
            End Select

            mdecOutData = Math.Sign(mdecInData) * decAbs / decKETA
        End Sub
    End Class
End Namespace
