Imports System.Reflection

''' <summary>The legacy route (Xml実行環境 "0") with the legacy system's stand-in.</summary>
Public Class LegacyRouteTests
    Implements IDisposable

    Private ReadOnly mprcLegacy As Diagnostics.Process

    Public Sub New()
        ' Relative paths, such as the Z:\ folder names used below, then resolve inside the
        ' program's folder.
        Environment.CurrentDirectory = AppDir
        Directory.CreateDirectory("Z:\SIIRE\SETTING")
        ' Both share folders must exist for a normal run; MissingShareFolders deletes GETDATA to
        ' get the program's message.
        Directory.CreateDirectory("Z:\SIIRE\GETDATA")
        Dim strExe As String = Path.GetFullPath(Path.Combine(AppDir, "..", "..", "..", "..", "..", "stubs", "LegacySystem", "bin", "Debug", "LegacySystem.exe"))
        mprcLegacy = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & strExe & """ """ & SettingsFile & """") With {
            .UseShellExecute = False, .WorkingDirectory = AppDir})
        ' Every test in this class runs with Xml実行環境 set to "0" in the definition file.
        SetRoute("0")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mprcLegacy.HasExited Then mprcLegacy.Kill()
    End Sub

    <Fact>
    Public Sub F8_WritesTheCsvFromThePrintTable_ThenDropsTheWorkTables()
        Dim strCsv As String = SaveWithKey(8, "payables-legacy.csv")
        Dim lines() As String = File.ReadAllLines(strCsv, Text.Encoding.GetEncoding("Shift_JIS"))
        ' The two header lines come first. Here 101's taxes are 146, 226 and 676, where the new
        ' route expects 147, 227 and 677.
        Assert.Equal("101,山田商店,20,02/21～03/20,1833,146,2000,200,1000,80,2505,250,2833,226,4505,450,7338,676,", lines(2))
        Assert.StartsWith("102,海野水産,20,", lines(3))
        ' The file holds two header lines and two suppliers.
        Assert.Equal(4, lines.Length)
        ' After output, no SIIRE_NZY work table may remain and the data file must be gone.
        Assert.Equal(0D, CDec(Query("SELECT COUNT(*) AS CNT FROM dba_tables WHERE table_name LIKE 'SIIRE_NZY%'").Rows(0)("CNT")))
        Assert.False(File.Exists("Z:\SIIRE\GETDATA\SRSEND.CSV"))
    End Sub

    <Fact>
    Public Sub F7_WritesThePdf()
        Dim strPdf As String = SaveWithKey(7, "payables-legacy.pdf")
        ' An empty Reports list means no report window was left open.
        Assert.Empty(Reports)
        Dim strText As String = PdfText(strPdf)
        Assert.Contains("海野水産", strText)
        Assert.Contains("7,338", strText)
        Assert.Contains("2024年03月度", strText)
    End Sub

    <Fact>
    Public Sub JYOKENWrite_WritesTheScreensConditions()
        ' The line is read inside the run because the file is deleted before the program closes.
        Dim strLine As String = Nothing
        RunProgram(Sub(frm)
                       SetPeriod(frm, "2024/03", "20")
                       gFrmプリント範囲.rbn1_2.Checked = True
                       ' JYOKENWrite is private, so it is called through reflection.
                       frm.GetType().GetMethod("JYOKENWrite", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                       strLine = File.ReadAllText(gStrJPath & gStrJFile)
                       File.Delete(gStrJPath & gStrJFile)
                   End Sub)
        ' 202403 and 20 come from SetPeriod; the other fields are the dialog's values at that
        ' point.
        Assert.Equal("0,99999,202403,20,0,0,0,999999,2,1" & Environment.NewLine, strLine)
    End Sub

    <Fact>
    Public Sub MissingShareFolders_GiveTheProgramsMessage()
        ' GETDATA is deleted before the run and recreated afterwards so that later tests find it.
        Directory.Delete("Z:\SIIRE\GETDATA", True)
        RunProgram(Sub(frm)
                       SetPeriod(frm, "2024/03", "20")
                       ' Key 5 runs the preview.
                       frm.gFrmプリント範囲_Out(5)
                   End Sub)
        Directory.CreateDirectory("Z:\SIIRE\GETDATA")
        Assert.Equal("ネットワークが接続していないか必要フォルダがありません。原因確認後再実行してください。", Messages.Last())
        Assert.Empty(Reports)
    End Sub

    <Fact>
    Public Sub NoMatchingData_GivesTheProgramsMessage()
        RunProgram(Sub(frm)
                       With gFrmプリント範囲
                           Enter(frm, .txt年月From, "2023/01")
                           Enter(frm, .txtレポートFrom, "20")
                       End With
                       frm.gFrmプリント範囲_Out(5)
                   End Sub)
        Assert.Equal("条件合致のデータは存在しません。条件を変更して再実行してください。", Messages.Last())
        Assert.Empty(Reports)
    End Sub

    <Fact>
    Public Sub InsertKaikake1_SkipsRowsWithBadNumbers()
        mprcLegacy.Kill()
        Dim intRows As Integer
        RunProgram(Sub(frm)
                       ' Only the second line has a non-numeric field (2024030X); the expected
                       ' count of 2 means just that line is dropped.
                       File.WriteAllLines(gStrKPath & gStrKFile,
                           {"101,山田商店,20,0,20240305,1,4901000000011,3005,4200",
                            "101,山田商店,20,0,2024030X,1,4901000000011,100,140",
                            "102,海野水産,20,99,20240304,1,4901000000028,105,150"}, Text.Encoding.GetEncoding(932))
                       ' The steps are called directly in the order the program needs: read the
                       ' file, create the work tables, then fill SIIRE_NZY_WORK1.
                       For Each strStep As String In {"CSVRead", "CreateTempTable", "InsertKaikake1"}
                           Dim m As MethodInfo = frm.GetType().GetMethod(strStep, BindingFlags.NonPublic Or BindingFlags.Instance)
                           ' Only CSVRead takes an argument, the data file path.
                           m.Invoke(frm, If(strStep = "CSVRead", New Object() {gStrKPath & gStrKFile}, Nothing))
                       Next
                       ' The count is taken inside the run because closing the program drops
                       ' leftover work tables, as F1_DropsLeftOverWorkTables checks.
                       intRows = CInt(Query("SELECT COUNT(*) AS CNT FROM SIIRE_NZY_WORK1").Rows(0)("CNT"))
                       File.Delete(gStrKPath & gStrKFile)
                   End Sub)
        Assert.Equal(2, intRows)
    End Sub

    <Fact>
    Public Sub CSVRead_BadLine_MakesNoReportOfPartOfTheFile()
        mprcLegacy.Kill()
        RunProgram(Sub(frm)
                       ' The second line has stray quotes inside a field; the test expects one
                       ' error message and no report, even though the first line is valid.
                       File.WriteAllLines(gStrKPath & gStrKFile,
                           {"101,山田商店,20,0,20240305,1,4901000000011,3005,4200",
                            "102,""海野""水産,20,99,20240304,1,4901000000028,105,150"}, Text.Encoding.GetEncoding(932))
                       SetPeriod(frm, "2024/03", "20")
                       ' KaikakeDataMain is called directly, so FncKey must be set to 5 first, as
                       ' pressing F5 would set it.
                       frm.GetType().GetField("FncKey", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, 5)
                       frm.GetType().GetMethod("KaikakeDataMain", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
                       File.Delete(gStrKPath & gStrKFile)
                   End Sub)
        Assert.StartsWith("CsvRead Error!!!", Messages.Single())
        Assert.Empty(Reports)
    End Sub

    <Fact>
    Public Sub FailedRun_LeavesNoWorkTablesForTheNext()
        ' The first run fails at CREATE TABLE SIIRE_NZY_PRINT; the second finds no table in its way.
        Query("CREATE TABLE SIIRE_NZY_PRINT (SIIRE NUMERIC(6))")
        RunProgram(Sub(frm)
                       SetPeriod(frm, "2024/03", "20")
                       frm.gFrmプリント範囲_Out(5)
                       frm.gFrmプリント範囲_Out(5)
                   End Sub)
        Assert.Single(Reports)
    End Sub

    <Fact>
    Public Sub DataFileWait_EndsWhenTheShareIsGone()
        mprcLegacy.Kill()
        ' The share goes once the conditions file is written; should the wait go on, the data file
        ' comes 25 seconds later.
        Dim evtDone As New Threading.ManualResetEvent(False)
        Dim thr As New Threading.Thread(
            Sub()
                ' The thread polls every 100 ms until the conditions file appears.
                Do Until File.Exists("Z:\SIIRE\SETTING\JYOKEN.INI")
                    Threading.Thread.Sleep(100)
                Loop
                Directory.Delete("Z:\SIIRE\GETDATA", True)
                ' The Finally block sets evtDone once the run ends. If the program is still
                ' waiting after 25 s, the thread writes a data file so the run can finish.
                Dim blnDone As Boolean = evtDone.WaitOne(25000)
                ' GETDATA is recreated in both cases so that later tests find it.
                Directory.CreateDirectory("Z:\SIIRE\GETDATA")
                If Not blnDone Then File.WriteAllText("Z:\SIIRE\GETDATA\SRSEND.CSV", "101,山田商店,20,0,20240305,1,4901000000011,3005,4200")
            End Sub)
        ' The Finally block releases and joins the thread even if RunProgram throws, and removes
        ' the conditions file.
        Try
            RunProgram(Sub(frm)
                           SetPeriod(frm, "2024/03", "20")
                           thr.Start()
                           frm.gFrmプリント範囲_Out(5)
                       End Sub)
        Finally
            evtDone.Set()
            thr.Join()
            File.Delete("Z:\SIIRE\SETTING\JYOKEN.INI")
        End Try
        Assert.Equal("仕入先別税率別集計表用データの作成に失敗しました。原因確認後再実行してください。", Messages.Last())
        Assert.Empty(Reports)
    End Sub

    <Fact>
    Public Sub F1_DropsLeftOverWorkTables()
        ' The table is created beforehand; a start followed by the harness's F1 exit is expected
        ' to drop it.
        Query("CREATE TABLE SIIRE_NZY_WORK1 (SIIRE NUMERIC(6))")
        RunProgram(Sub(frm) Return)
        Assert.Equal(0D, CDec(Query("SELECT COUNT(*) AS CNT FROM dba_tables WHERE table_name = 'SIIRE_NZY_WORK1'").Rows(0)("CNT")))
    End Sub
End Class
