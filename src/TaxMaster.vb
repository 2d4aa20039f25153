''' <summary>
''' 消費税マスター（TAXMF）
''' </summary>
Namespace TaxMaster
    ''' <summary>ある日付の税率</summary>
    Public Class TaxInfo
        ''' <summary>税率（％）</summary>
        Public RITU As Decimal
    End Class

    ''' <summary>
    ''' GetTaxInfo uses only mcnnMate, which the caller must set and open beforehand. mobjcommDB is
    ''' not read in this class.
    ''' </summary>
    Public Class clsTaxMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB

        ''' <summary>
        ''' 税番号の、指定日に有効な税率を取得する（HDATE 以降は RITU2、それより前は RITU1）
        ''' </summary>
        ''' <param name="intTaxNo">税番号（TAXMF.CD）</param>
        ''' <param name="intDate">日付 yyyyMMdd</param>
        ''' <returns>税率。税番号が無い時は Nothing</returns>
        Public Function GetTaxInfo(ByVal intTaxNo As Integer, ByVal intDate As Integer) As TaxInfo
            Dim objTax As TaxInfo = Nothing
            ' The database picks the rate, and a date equal to HDATE already gets RITU2. For
            ' example, with HDATE 20191001 the date 20191001 gives RITU2 and 20190930 gives RITU1.
            Using cmd As New OracleCommand("SELECT CASE WHEN :DDATE >= HDATE THEN RITU2 ELSE RITU1 END AS RITU FROM TAXMF WHERE CD = :CD", mcnnMate)
                cmd.Parameters.Add(":DDATE", intDate)
                cmd.Parameters.Add(":CD", intTaxNo)
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    ' Only the first matching row is used. With no row, objTax stays Nothing, so
                    ' callers must test for Nothing before reading RITU.
                    If rdr.Read() Then
                        objTax = New TaxInfo
                        ' A NULL rate makes CDec throw. There is no Try here, so that error, like
                        ' any database error, reaches the caller.
                        objTax.RITU = CDec(rdr.Item("RITU"))
                    End If
                End Using
            End Using
            Return objTax
        End Function
    End Class
End Namespace
