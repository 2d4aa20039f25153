''' <summary>The start, and F1 exit.</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_OpensTheDialogWithItsHeaderAndKeys()
        Dim hdr() As String = Nothing
        Dim blnF5 As Boolean
        ' With the definition file gone, the start must write it with defaults, which 557 and 558
        ' check.
        File.Delete(DefinitionFile)
        RunProgram(Sub(frm)
                       ' The header array is copied before the dialog closes.
                       hdr = CType(gFrmプリント範囲.CntHP.mcntHP_NAME.Clone(), String())
                       blnF5 = gFrmプリント範囲.CntFP.mcntFPintF_FUNC(5)
                   End Sub)
        Assert.Equal("仕入買掛チェックリスト", hdr(0))
        Assert.Equal("H0820NZY", hdr(1))
        Assert.StartsWith("Ver ", hdr(2))
        Assert.Equal("1", hdr(4))                 ' store
        Assert.Equal("1", hdr(6))                 ' terminal
        Assert.Equal("00001", hdr(8))             ' operator
        Assert.True(blnF5)
        Assert.True(File.Exists(DefinitionFile))  ' written with the defaults
        Assert.Equal("0", gJikkouK)               ' the default route is the legacy one
    End Sub

    <Fact>
    Public Sub Start_WithoutSettingsFile_CannotStart()
        ' The settings file is moved aside; Finally puts it back so that other tests find it.
        File.Move(SettingsFile, SettingsFile & ".bak")
        Try
            Dim objCommDB As New clsCommDB.mclsCommDB With {.mstrPATH = AppDir.TrimEnd("/"c)}
            Assert.False(objCommDB.pfc共通開始(Nothing))
        Finally
            File.Move(SettingsFile & ".bak", SettingsFile)
        End Try
    End Sub

    <Fact>
    Public Sub F1_SavesOperatorAndLastCsvFolder()
        ' F1 writes the settings file, so its bytes are kept and restored in Finally.
        Dim bytBackup() As Byte = File.ReadAllBytes(SettingsFile)
        Try
            RunProgram(Sub(frm)
                           ' Set during the run; the harness's F1 exit saves them.
                           gFrmプリント範囲.glngIni担当者 = 42
                           gstrIniCSV_WRITE_PATHLast = "/tmp/last"
                       End Sub)
            ' 42 is written as the five-digit "00042".
            Assert.Equal("00042", ReadSetting("Xml担当者"))
            Assert.Equal("/tmp/last", ReadSetting("XmlCSV_WRITE_PATHLast"))
            ' The next start reads them back.
            RunProgram(Sub(frm) Return)
            ' The second start reads 42 back.
            Assert.Equal(42L, glngIni担当者)
        Finally
            File.WriteAllBytes(SettingsFile, bytBackup)
        End Try
    End Sub
End Class
