''' <summary>
''' システムマスター（SYSTM）クラス
''' </summary>
Namespace clsSYSTM
    Public Class mclsSYSTM
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>取得キー（mintKAISYA）と取得値（mintHAJIME 期首月、mintSIME 締日）</summary>
        Public mudtSYSTM(0) As udtSYSTM

        Public Structure udtSYSTM
            Public mintKAISYA As Integer
            Public mintHAJIME As Integer
            Public mintSIME As Integer
        End Structure

        ''' <summary>mudtSYSTM(0) をクリアする</summary>
        Public Sub subシステム_Clear_All()
            ' Clearing also resets the key mintKAISYA to 0, so set the company after calling this,
            ' not before.
            mudtSYSTM(0) = New udtSYSTM
        End Sub

        ''' <summary>
        ''' mudtSYSTM(0).mintKAISYA でシステムマスターを読み、期首月・締日を mudtSYSTM(0) へ
        ''' </summary>
        ''' <returns>見つかった時 True</returns>
        Public Function fncシステム_get() As Boolean
            ' Only element 0 is used as the key and as the result.
            Using cmd As New OracleCommand("SELECT HAJIME, SIME FROM SYSTM WHERE KAISYA = :KAISYA", mcnnMate)
                cmd.Parameters.Add(":KAISYA", mudtSYSTM(0).mintKAISYA)
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    ' On a miss, HAJIME and SIME keep their old values. Clearing first makes a
                    ' miss leave them at 0.
                    If Not rdr.Read() Then
                        Return False
                    End If
                    ' A NULL column makes CInt throw. There is no Try, so the error goes to the
                    ' caller.
                    mudtSYSTM(0).mintHAJIME = CInt(rdr.Item("HAJIME"))
                    mudtSYSTM(0).mintSIME = CInt(rdr.Item("SIME"))
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace
