''' <summary>
''' 日付管理クラス：締日から年月度・締めの日付を求める
''' </summary>
Namespace cls日付管理
    ''' <summary>
    ''' Set mint締日 and the dates, call Fnc日付範囲取得, then call Fnc年月範囲取得, which reads the mintEnd年月度
    ''' computed by the first call. mint期首 and mint週開始 are not read here.
    ''' </summary>
    Public Class mcls日付管理
        ''' <summary>期首月（入力）</summary>
        Public mint期首 As Integer
        ''' <summary>締日（入力。99 は月末）</summary>
        Public mint締日 As Integer
        ''' <summary>週開始曜日（入力）</summary>
        Public mint週開始 As Integer
        ''' <summary>開始日 yyyyMMdd（入力）</summary>
        Public mintStartDate As Integer
        ''' <summary>終了日 yyyyMMdd（入力）</summary>
        Public mintEndDate As Integer
        ''' <summary>開始日の年月度 yyyyMM（Fnc日付範囲取得）</summary>
        Public mintStart年月度 As Integer
        ''' <summary>終了日の年月度 yyyyMM（Fnc日付範囲取得）</summary>
        Public mintEnd年月度 As Integer
        ''' <summary>開始年月度の初日（宣言のみ）</summary>
        Public mintStart月日付 As Integer
        ''' <summary>終了年月度の締めの日付 yyyyMMdd（Fnc年月範囲取得）</summary>
        Public mintEnd月日付 As Integer
        ''' <summary>開始日の年度の初日（宣言のみ）</summary>
        Public mintStart年日付 As Integer

        ''' <summary>
        ''' mintStartDate・mintEndDate の年月度を求める：締日を過ぎた日は翌月度（締日 99 は月末締めなので同じ月）
        ''' </summary>
        Public Function Fnc日付範囲取得() As Boolean
            ' Dates are not checked and the result is always True, so a malformed date simply
            ' gives a malformed 年月度.
            mintStart年月度 = Fnc年月度(mintStartDate)
            mintEnd年月度 = Fnc年月度(mintEndDate)
            Return True
        End Function

        ''' <summary>
        ''' mintEnd年月度 の締めの日付を mintEnd月日付 へ：締日 99（またはその月の日数以上）は月末、ほかはその月の締日
        ''' </summary>
        ''' <returns>年月度が年月でない時 False（mintEnd月日付 は 0）</returns>
        Public Function Fnc年月範囲取得() As Boolean
            Dim intYear As Integer = mintEnd年月度 \ 100
            Dim intMonth As Integer = mintEnd年月度 Mod 100
            mintEnd月日付 = 0
            ' This check runs before DaysInMonth, which would throw for an invalid year or month.
            If intYear < 1 Or intYear > 9999 Or intMonth < 1 Or intMonth > 12 Then
                Return False
            End If
            ' The closing day is capped at the month's length. In a 30-day month, 締日 20 gives day
            ' 20, while 締日 31 or 99 gives day 30.
            mintEnd月日付 = mintEnd年月度 * 100 + Math.Min(mint締日, Date.DaysInMonth(intYear, intMonth))
            Return True
        End Function

        ''' <summary>日付 yyyyMMdd の年月度 yyyyMM</summary>
        Private Function Fnc年月度(ByVal intDate As Integer) As Integer
            Dim int年月 As Integer = intDate \ 100
            ' A day after 締日 belongs to the next month. With 締日 20, day 20 stays in its month and
            ' day 21 moves on. Days never exceed 99, so 締日 99 keeps every day in its own month.
            If intDate Mod 100 > mint締日 Then
                If int年月 Mod 100 = 12 Then
                    ' December rolls the year: month 12 of year Y with a day past 締日 gives year
                    ' Y+1, month 01.
                    Return (int年月 \ 100 + 1) * 100 + 1
                End If
                Return int年月 + 1
            End If
            Return int年月
        End Function
    End Class
End Namespace
