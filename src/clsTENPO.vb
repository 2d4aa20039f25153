''' <summary>
''' 店舗マスター（TENPO）クラス
''' </summary>
Namespace clsTENPO
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>会社（Fnc店舗をDataTableへ 用。宣言のみ）</summary>
        Public mintKAISYA As Integer

        ''' <summary>
        ''' SQL を実行し、結果の行を呼出し側の DataTable に追加する。
        ''' 既存の列（型・既定値・主キー）はそのまま使い、無い列は最初の行の値の型で追加する（NULL の時は Object）。
        ''' </summary>
        ''' <param name="strSQL">SQL</param>
        ''' <param name="dtb">結果を入れる DataTable</param>
        ''' <returns>実行できなかった時 False</returns>
        Public Function pfcSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Boolean
            Try
                ' The SQL text runs exactly as given, with no parameters bound.
                Using cmd As New OracleCommand(strSQL, mcnnMate)
                    Using rdr As OracleDataReader = cmd.ExecuteReader()
                        ' Columns are checked only on the first row. When the result is empty, no
                        ' column or row is added, dtb is unchanged and True is returned.
                        Dim blnFirst As Boolean = True
                        Do While rdr.Read()
                            If blnFirst Then
                                For i As Integer = 0 To rdr.FieldCount - 1
                                    If Not dtb.Columns.Contains(rdr.GetName(i)) Then
                                        ' A new column takes the runtime type of the first row's
                                        ' value, or Object when that value is NULL. Columns the
                                        ' caller already created keep their own type.
                                        dtb.Columns.Add(rdr.GetName(i), If(IsDBNull(rdr.GetValue(i)), GetType(Object), rdr.GetValue(i).GetType()))
                                    End If
                                Next
                                blnFirst = False
                            End If
                            Dim row As DataRow = dtb.NewRow()
                            For i As Integer = 0 To rdr.FieldCount - 1
                                ' Values are assigned by column name and DBNull is stored as is.
                                ' Columns of dtb that are not in the result keep their defaults. A
                                ' later value that does not fit a typed column throws.
                                row(rdr.GetName(i)) = rdr.GetValue(i)
                            Next
                            dtb.Rows.Add(row)
                        Loop
                    End Using
                End Using
            Catch ex As Exception
                ' Rows added before the error stay in dtb, so on False the table may hold a
                ' partial result.
                Return False
            End Try
            Return True
        End Function

        ''' <summary>店舗範囲を DataTable へ（呼ばれない手続きだけが使う。宣言のみ）</summary>
        Public Function Fnc店舗をDataTableへ(ByVal dtb As DataTable, ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        End Function
    End Class
End Namespace
