Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as its start does (PayablesPrintForm: Load, then Shown opens the
''' print-range dialog) and runs a test's steps inside the dialog. Message boxes are answered
''' and their texts kept, save dialogs get the file name the test gives, report windows are kept
''' and closed.
''' </summary>
Friend Module Harness

    Public Messages As New List(Of String)
    Public Reports As New List(Of Form)
    Public SaveAs As String
    Public Answer As DialogResult = DialogResult.Yes

    Public ReadOnly AppDir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly SettingsFile As String = Path.Combine(AppDir, "INI", "初期設定.xml")
    ''' <summary>The program's own path of its screen definition (one file name under Mono on Linux).</summary>
    Public ReadOnly DefinitionFile As String = Application.StartupPath & "\INI\H0820NZY_買掛管理表.xml"

    ''' <summary>The route of the screen definition: "1" new, "0" legacy.</summary>
    Public Sub SetRoute(ByVal strRoute As String)
        If Not File.Exists(DefinitionFile) Then RunProgram(Sub(frm) Return)
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Dim s As String = File.ReadAllText(DefinitionFile, enc)
        s = Text.RegularExpressions.Regex.Replace(s, "<Xml実行環境>\d</Xml実行環境>", "<Xml実行環境>" & strRoute & "</Xml実行環境>")
        File.WriteAllText(DefinitionFile, s, enc)
    End Sub

    Public Sub RunProgram(ByVal act As Action(Of PayablesPrintForm))
        ' FormClosed releases the shared objects; the next start needs them again.
        gobjCommDB = New clsCommDB.mclsCommDB
        gobjTenpo = New clsTENPO.mclsTENPO
        gobjBumon = New clsBUMON.mclsBUMON
        gobjSiire = New clsSIIRE.mclsSIIRE
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjSname = New clsSNAME.mclsSNAME
        gFrmMs_Get = New FrmMs_Get
        gFrm買掛売掛明細 = New Frm買掛売掛明細
        gFrmプリント範囲 = New Frmプリント範囲
        gdtbMain = New DataTable
        Messages.Clear()
        Reports.Clear()

        Dim frm As New PayablesPrintForm
        Dim err As Exception = Nothing
        Dim tmrStep As New Timer With {.Interval = 300}
        Dim tmrWatch As New Timer With {.Interval = 100}
        AddHandler tmrStep.Tick,
            Sub()
                tmrStep.Stop()
                Try
                    act(frm)
                Catch ex As Exception
                    err = ex
                End Try
                If gFrmプリント範囲 IsNot Nothing AndAlso gFrmプリント範囲.Visible Then frm.gFrmプリント範囲_Out(1)
            End Sub
        AddHandler tmrWatch.Tick, AddressOf AnswerDialogs
        tmrWatch.Start()
        tmrStep.Start()
        ' Under Mono the message loop of Application.Run does not end when the main form closes
        ' inside the dialog's loop, so the test pumps messages until the form is gone.
        frm.Show()
        Do Until frm.IsDisposed
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        tmrWatch.Stop()
        tmrStep.Stop()
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Select Case f.GetType().Name
                Case "MessageBoxForm"
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    f.DialogResult = If(f.AcceptButton Is Nothing, DialogResult.OK, Answer)
                Case "DialogForm"
                    If SaveAs Is Nothing Then
                        f.CancelButton.PerformClick()
                    Else
                        AllControls(f).Where(Function(c) c.GetType() Is GetType(ComboBox)).Last().Text = SaveAs
                        f.AcceptButton.PerformClick()
                    End If
                Case "mFrmRptPrint"
                    ' A window that has set its own DialogResult (print, PDF) is ending itself: not one left open.
                    If f.Visible AndAlso f.DialogResult = DialogResult.None AndAlso Not Reports.Contains(f) Then
                        Reports.Add(f)
                        f.DialogResult = DialogResult.Cancel
                    End If
            End Select
        Next
    End Sub

    Private Function AllControls(ByVal c As Control) As List(Of Control)
        Dim lst As New List(Of Control)
        For Each x As Control In c.Controls
            lst.Add(x)
            lst.AddRange(AllControls(x))
        Next
        Return lst
    End Function

    ''' <summary>Sets a box of the dialog as a user would and leaves it (the box's tag goes to Lost).</summary>
    Public Sub Enter(ByVal frm As PayablesPrintForm, ByVal txt As TextBox, ByVal strValue As String)
        txt.Text = strValue
        frm.gFrmプリント範囲_Lost(CInt(txt.Tag))
    End Sub

    ''' <summary>Sets 対象年月 and 締日 as a user would.</summary>
    Public Sub SetPeriod(ByVal frm As PayablesPrintForm, ByVal strYM As String, ByVal strSime As String)
        Enter(frm, gFrmプリント範囲.txt年月From, strYM)
        Enter(frm, gFrmプリント範囲.txtレポートFrom, strSime)
    End Sub

    ''' <summary>Runs the program for 2024/03, 締日 20 (in name order when asked), presses the key and saves what it writes as a new file of that name in the temp folder; returns its path.</summary>
    Public Function SaveWithKey(ByVal intKey As Integer, ByVal strName As String, Optional ByVal blnByName As Boolean = False) As String
        Dim strFile As String = Path.Combine(Path.GetTempPath(), strName)
        File.Delete(strFile)
        SaveAs = strFile
        RunProgram(Sub(frm)
                       SetPeriod(frm, "2024/03", "20")
                       If blnByName Then gFrmプリント範囲.rbn1_2.Checked = True
                       frm.gFrmプリント範囲_Out(intKey)
                   End Sub)
        SaveAs = Nothing
        Return strFile
    End Function

    ''' <summary>Runs a query on the stand-in database.</summary>
    Public Function Query(ByVal strSQL As String) As DataTable
        Dim obj As New clsTENPO.mclsTENPO With {.mcnnMate = New OracleConnection(ReadSetting("Xmlオラクル"))}
        Dim dtb As New DataTable
        obj.mcnnMate.Open()
        obj.pfcSQL_DataTable_EXEC(strSQL, dtb)
        obj.mcnnMate.Close()
        Return dtb
    End Function

    Public Function ReadSetting(ByVal strName As String) As String
        Dim doc As New Xml.XmlDocument
        doc.Load(SettingsFile)
        Return doc.GetElementsByTagName(strName)(0).InnerText
    End Function

    Public Function PdfText(ByVal strPdf As String) As String
        Dim psi As New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & strPdf & """ -") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            Dim s As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function
End Module
