''' <summary>
''' 名称マスター（SNAME）クラス
''' </summary>
Namespace clsSNAME
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>取得キー（mintKAISYA, mintMAIN, mlngSUB）と取得値（mdecVALUE1）</summary>
        Public mudtSNAME(0) As udtSNAME

        Public Structure udtSNAME
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
        End Structure

        ''' <summary>
        ''' mudtSNAME(0) の会社・MAIN・SUB で名称マスターを読み、VALUE1 を mudtSNAME(0).mdecVALUE1 へ
        ''' </summary>
        ''' <returns>見つかった時 True</returns>
        Public Function fncその他名_get() As Boolean
            ' Set the key fields of mudtSNAME(0) before calling. Only element 0 is read and
            ' written, and the provider binds the three parameters.
            Using cmd As New OracleCommand("SELECT VALUE1 FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", mcnnMate)
                cmd.Parameters.Add(":KAISYA", mudtSNAME(0).mintKAISYA)
                cmd.Parameters.Add(":MAIN", mudtSNAME(0).mintMAIN)
                cmd.Parameters.Add(":SUB", mudtSNAME(0).mlngSUB)
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    ' When no row is found, mdecVALUE1 keeps the value from the previous call, so
                    ' use it only after a True result.
                    If Not rdr.Read() Then
                        Return False
                    End If
                    ' A NULL VALUE1 makes CDec throw. There is no Try, so this error and any
                    ' database error reach the caller.
                    mudtSNAME(0).mdecVALUE1 = CDec(rdr.Item("VALUE1"))
                End Using
            End Using
            Return True
        End Function
    End Class
End Namespace
