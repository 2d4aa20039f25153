' Stand-in for the legacy system (旧環境), which cannot be had here. It runs in the program's
' working folder: when the program writes the conditions file Z:\SIIRE\SETTING\JYOKEN.INI,
' it answers with the data file Z:\SIIRE\GETDATA\SRSEND.CSV (Shift_JIS, one row a line:
' SIIRE,NM,SIME1,SIME2,DDATE,KUBN,JAN,DKEI,UKEI) built from the database, then removes the
' conditions file. Argument: the settings file (its Xmlオラクル is the connection string).
Module LegacySystem

    Private Const mstr条件ファイル As String = "Z:\SIIRE\SETTING\JYOKEN.INI"
    Private Const mstrデータファイル As String = "Z:\SIIRE\GETDATA\SRSEND.CSV"

    Sub Main(ByVal args() As String)
        Dim strCnn As String = XDocument.Load(args(0)).Descendants("Xmlオラクル").First().Value
        Do
            Threading.Thread.Sleep(1000)
            If File.Exists(mstr条件ファイル) Then
                Try
                    Dim str条件() As String = File.ReadAllLines(mstr条件ファイル)(0).Split(","c)
                    subデータ作成(strCnn, str条件)
                    File.Delete(mstr条件ファイル)
                Catch ex As Exception
                    Console.Error.WriteLine(ex.Message)
                End Try
            End If
        Loop
    End Sub

    ''' <summary>
    ''' 条件（開始店舗,終了店舗,年月,締日,開始日,終了日,開始仕入先,終了仕入先,出力順,印刷条件）の
    ''' 仕入明細を仕入先・締日・日付・区分・JAN ごとに集計してデータファイルへ
    ''' </summary>
    Private Sub subデータ作成(ByVal strCnn As String, ByVal str条件() As String)
        Dim int締日 As Integer = CInt(str条件(3))
        Dim dtmFrom, dtmTo As Date
        If int締日 = 0 Then
            dtmFrom = Date.ParseExact(str条件(4), "yyyyMMdd", Nothing)
            dtmTo = Date.ParseExact(str条件(5), "yyyyMMdd", Nothing)
        Else
            ' プログラムの締日処理と同じ：締日（28 以上は月末）から 1 か月前の翌日まで
            Dim dtm月初 As Date = Date.ParseExact(str条件(2) & "01", "yyyyMMdd", Nothing)
            If int締日 < 28 Then
                dtmTo = dtm月初.AddDays(int締日 - 1)
            Else
                dtmTo = dtm月初.AddMonths(1).AddDays(-1)
            End If
            dtmFrom = dtmTo.AddDays(1).AddMonths(-1)
        End If

        Dim sb As New StringBuilder
        Using cnn As New OracleConnection(strCnn)
            cnn.Open()
            Dim cmd As New OracleCommand(
                "SELECT M.SIIRE, S.NM, S.SIME1, S.SIME2, M.DDATE, M.KUBN, M.JAN, SUM(M.DKEI) AS DKEI, SUM(M.UKEI) AS UKEI " &
                "FROM SITZM M INNER JOIN SIIRE S ON S.KAISYA = M.KAISYA AND S.CD = M.SIIRE " &
                "WHERE M.TENPO BETWEEN :TENPO_F AND :TENPO_T AND M.SIIRE BETWEEN :SIIRE_F AND :SIIRE_T " &
                "AND M.DDATE BETWEEN :DATE_F AND :DATE_T AND M.KUBN BETWEEN 1 AND 3 AND M.DELDATE = 0 AND M.ITAK = 0 " &
                "AND (:SIME = 0 OR S.SIME1 = :SIME OR S.SIME2 = :SIME) " &
                "GROUP BY M.SIIRE, S.NM, S.SIME1, S.SIME2, M.DDATE, M.KUBN, M.JAN " &
                "ORDER BY M.SIIRE, M.DDATE, M.KUBN, M.JAN", cnn)
            cmd.Parameters.Add(":TENPO_F", CInt(str条件(0)))
            cmd.Parameters.Add(":TENPO_T", CInt(str条件(1)))
            cmd.Parameters.Add(":SIIRE_F", CInt(str条件(6)))
            cmd.Parameters.Add(":SIIRE_T", CInt(str条件(7)))
            cmd.Parameters.Add(":DATE_F", CInt(dtmFrom.ToString("yyyyMMdd")))
            cmd.Parameters.Add(":DATE_T", CInt(dtmTo.ToString("yyyyMMdd")))
            cmd.Parameters.Add(":SIME", int締日)
            Using rdr As OracleDataReader = cmd.ExecuteReader()
                While rdr.Read()
                    For i As Integer = 0 To rdr.FieldCount - 1
                        sb.Append(If(i = 0, "", ",")).Append(Convert.ToString(rdr.GetValue(i), Globalization.CultureInfo.InvariantCulture))
                    Next
                    sb.Append(vbCrLf)
                End While
            End Using
        End Using

        ' 書きかけを読まれないよう別名で書いてから改名
        File.WriteAllText(mstrデータファイル & ".tmp", sb.ToString(), Encoding.GetEncoding(932))
        If File.Exists(mstrデータファイル) Then File.Delete(mstrデータファイル)
        File.Move(mstrデータファイル & ".tmp", mstrデータファイル)
    End Sub

End Module
