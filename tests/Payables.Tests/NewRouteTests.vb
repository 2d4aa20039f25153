''' <summary>The new route (Xml実行環境 "1"), F5 to F8 on the sample data.</summary>
Public Class NewRouteTests

    ''' <summary>
    ''' Rows.Find searches on the primary key of gdtbPrint and returns Nothing when no row matches,
    ''' which Assert.Null relies on for 106.
    ''' </summary>
    Private Shared Function Row(ByVal intSiire As Integer) As DataRow
        Return Mod新手法.gdtbPrint.Rows.Find(intSiire)
    End Function

    <Fact>
    Public Sub F5_PreviewsTheTotalsPerSupplierAndRate()
        ' LegacyRouteTests writes "0" into the same definition file, so each test here sets "1"
        ' again.
        SetRoute("1")
        RunProgram(Sub(frm)
                       SetPeriod(frm, "2024/03", "20")
                       frm.gFrmプリント範囲_Out(5)
                   End Sub)
        Assert.Single(Reports)
        ' 101: 8% before 3/1 1833 (五捨六入 146.64 → 147), from 3/1 1000; 10% 2000 and 2505.
        Dim r As DataRow = Row(101)
        ' ZGK sums BEF and AFT per rate, and SGK sums both rates. 10% of 2505 is 250.5, which
        ' becomes 250 under 五捨六入. Totals: 147 + 80 = 227, 200 + 250 = 450, 227 + 450 = 677.
        Assert.Equal({1833D, 147D, 2000D, 200D, 1000D, 80D, 2505D, 250D, 2833D, 227D, 4505D, 450D, 7338D, 677D},
                     {"BEF_Z1_TAISYO", "BEF_Z1_ZEIGAK", "BEF_Z2_TAISYO", "BEF_Z2_ZEIGAK", "AFT_Z1_TAISYO", "AFT_Z1_ZEIGAK",
                      "AFT_Z2_TAISYO", "AFT_Z2_ZEIGAK", "ZGK_Z1_TAISYO", "ZGK_Z1_ZEIGAK", "ZGK_Z2_TAISYO", "ZGK_Z2_ZEIGAK",
                      "SGK_ZS_TAISYO", "SGK_ZS_ZEIGAK"}.Select(Function(c) CDec(r(c))).ToArray())
        Assert.Equal("20", r("SIME"))
        ' The period runs from the day after the closing day in February to the closing day in
        ' March.
        Assert.Equal("02/21～03/20", r("KIKAN"))
        ' 102 (slip unit): tax per slip, 105 at 8% twice gives 8 + 8; its totals are rounded by its
        ' own rule (四捨五入: 24.5 → 25), not that of 101 before it.
        Assert.Equal({16D, 16D, 25D, 25D, 665D}, {"BEF_Z1_ZEIGAK", "AFT_Z1_ZEIGAK", "AFT_Z2_ZEIGAK", "ZGK_Z2_ZEIGAK", "SGK_ZS_TAISYO"}.Select(Function(c) CDec(Row(102)(c))).ToArray())
        ' 104 has no purchases but a balance; 106 has neither and is left out.
        Assert.Equal(18000D, CDec(Row(104)("ZAN")))
        Assert.Null(Row(106))
    End Sub

    <Fact>
    Public Sub F6_PrintsTheReport()
        SetRoute("1")
        ' The default printer is CUPS's PDF printer, which writes each job into ~/PDF.
        Dim strDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Directory.CreateDirectory(strDir)
        Dim intJobs As Integer = Directory.GetFiles(strDir).Length
        RunProgram(Sub(frm)
                       SetPeriod(frm, "2024/03", "20")
                       frm.gFrmプリント範囲_Out(6)
                   End Sub)
        Assert.Empty(Messages)
        ' The report window ends itself once the job is sent: none is left for the user to close.
        Assert.Empty(Reports)
        ' The printer writes its file after the program has finished, so the test polls every 0.5
        ' s for up to 30 s.
        Dim dtmEnd As Date = Now.AddSeconds(30)
        Do While Directory.GetFiles(strDir).Length = intJobs AndAlso Now < dtmEnd
            Threading.Thread.Sleep(500)
        Loop
        ' Exactly one new job file is expected.
        Assert.Equal(intJobs + 1, Directory.GetFiles(strDir).Length)
    End Sub

    <Fact>
    Public Sub F7_WritesThePdf()
        SetRoute("1")
        Dim strPdf As String = SaveWithKey(7, "payables-new.pdf")
        Assert.Empty(Reports)
        Dim strText As String = PdfText(strPdf)
        Assert.Contains("仕入買掛チェックリスト", strText)
        Assert.Contains("山田商店", strText)
        Assert.Contains("7,338", strText)
        ' 677 is 101's total tax.
        Assert.Contains("677", strText)
    End Sub

    <Fact>
    Public Sub F8_WritesTheCsv()
        SetRoute("1")
        Dim strCsv As String = SaveWithKey(8, "payables-new.csv")
        Dim lines() As String = File.ReadAllLines(strCsv, Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.Equal("仕入買掛チェックリスト(H0820NZY)", lines(0))
        Assert.StartsWith("仕入先,仕入先名,締日,期間,前月対象(8),前月税額(8),前月対象(10),", lines(1))
        Assert.Equal("101,山田商店,20,02/21～03/20,1833,147,2000,200,1000,80,2505,250,2833,227,4505,450,7338,677,", lines(2))
        ' Two header lines plus three suppliers, 101, 102 and 104.
        Assert.Equal(5, lines.Length)
        ' By name, after 106 (no purchases, no balance) is pruned.
        lines = File.ReadAllLines(SaveWithKey(8, "payables-new.csv", True), Text.Encoding.GetEncoding("Shift_JIS"))
        ' The third argument checks rbn1_2; Skip(2) passes over the header lines.
        Assert.Equal({"102", "101", "104"}, lines.Skip(2).Select(Function(l) l.Split(","c)(0)))
    End Sub

    <Fact>
    Public Sub Execute_RefusesBadConditions()
        SetRoute("1")
        RunProgram(Sub(frm)
                       With gFrmプリント範囲
                           ' Closing day 0 unlocks the date boxes, so dates can be typed directly.
                           Enter(frm, .txtレポートFrom, "0")
                           ' The four Out(5) calls must produce the four expected messages in
                           ' order, with no report.
                           .txt日付From.Text = "2024/13/01"
                           frm.gFrmプリント範囲_Out(5)
                           ' 2024/01/31 to 2024/03/20 is expected to be refused as longer than two
                           ' months.
                           .txt日付From.Text = "2024/01/31"
                           .txt日付To.Text = "2024/03/20"
                           frm.gFrmプリント範囲_Out(5)
                           SetPeriod(frm, "2024/03", "15")
                           frm.gFrmプリント範囲_Out(5)
                           SetPeriod(frm, "2023/01", "20")
                           frm.gFrmプリント範囲_Out(5)
                       End With
                   End Sub)
        Assert.Equal({"日付の指定値が不正です", "指定期間が２ヶ月を超えています", "指定締日の仕入先は在りません",
                      "指定条件の有効なデータは在りませんでした"}, Messages)
        Assert.Empty(Reports)
    End Sub

    <Fact>
    Public Sub Execute_SameMonth_PutsEverythingInTheCurrentMonth()
        SetRoute("1")
        RunProgram(Sub(frm)
                       ' Closing day 99 takes the whole of March, so nothing falls before 3/1 and
                       ' BEF stays 0. SGK is 999 + 1001 = 2000 and 80 + 101 = 181.
                       SetPeriod(frm, "2024/03", "99")
                       frm.gFrmプリント範囲_Out(5)
                   End Sub)
        ' 103 (切上げ) in March: 8% 999 → 79.92 → 80, 10% 2002 - 1001 → 100.1 → 101.
        Assert.Equal({0D, 999D, 80D, 1001D, 101D, 2000D, 181D},
                     {"BEF_Z1_TAISYO", "AFT_Z1_TAISYO", "AFT_Z1_ZEIGAK", "AFT_Z2_TAISYO", "AFT_Z2_ZEIGAK", "SGK_ZS_TAISYO", "SGK_ZS_ZEIGAK"}.Select(Function(c) CDec(Row(103)(c))).ToArray())
    End Sub

    <Fact>
    Public Sub Execute_WithoutClosingDay_CountsEachPurchaseOnce()
        SetRoute("1")
        RunProgram(Sub(frm)
                       With gFrmプリント範囲
                           Enter(frm, .txtレポートFrom, "0")
                           ' This range spans two 20th-day closing periods.
                           .txt日付From.Text = "2024/02/01"
                           .txt日付To.Text = "2024/03/31"
                           frm.gFrmプリント範囲_Out(5)
                       End With
                   End Sub)
        ' 101 from 2/1 to 3/31: 8% 2833, 10% 1000 + 2000 + 3005 - 500 + 4000.
        Assert.Equal(2833D, CDec(Row(101)("ZGK_Z1_TAISYO")))
        Assert.Equal(9505D, CDec(Row(101)("ZGK_Z2_TAISYO")))
    End Sub
End Class
