''' <summary>The rules the outputs rest on: rounding kinds, the tax rate by date, messages.</summary>
Public Class SharedClassTests

    <Fact>
    Public Sub FncRound_FollowsTheSuppliersKind()
        ' 0 四捨五入, 1 切捨て, 2 切上げ, 3 五捨六入
        Assert.Equal({9D, 8D, 9D, 8D}, {0, 1, 2, 3}.Select(Function(k) Mod新手法.fncRound(8.5D, 0, k)).ToArray())
        ' 8.5 separates kind 0 from kind 3 (9 against 8); 8.6 makes both give 9.
        Assert.Equal({9D, 8D, 9D, 9D}, {0, 1, 2, 3}.Select(Function(k) Mod新手法.fncRound(8.6D, 0, k)).ToArray())
        ' -8.5 becomes -9, rounding away from zero rather than to even.
        Assert.Equal(-9D, Mod新手法.fncRound(-8.5D, 0, 0))
    End Sub

    <Fact>
    Public Sub TaxMaster_GivesTheRateInForceOnTheDate()
        ' The connection string comes from the Xmlオラクル setting.
        Dim obj As New TaxMaster.clsTaxMF With {.mcnnMate = New OracleConnection(ReadSetting("Xmlオラクル"))}
        obj.mcnnMate.Open()
        Try
            Assert.Equal(8D, obj.GetTaxInfo(1, 20190930).RITU)
            ' Kind 1 changes from 8 to 10 on 20191001; kind 2 is still 8 in 2024; kind 9 has no
            ' entry.
            Assert.Equal(10D, obj.GetTaxInfo(1, 20191001).RITU)
            Assert.Equal(8D, obj.GetTaxInfo(2, 20240320).RITU)
            Assert.Null(obj.GetTaxInfo(9, 20240320))
        Finally
            obj.mcnnMate.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FncGET_MSG_FindsKnownNumbersOnly()
        Dim obj As New clsCommDB.mclsCommDB With {.mstrPATH = AppDir.TrimEnd("/"c)}
        ' Start and open are called in the program's order before any message lookup.
        Assert.True(obj.pfc共通開始(Nothing))
        Assert.True(obj.pfcDBOpen())
        Try
            Assert.True(obj.FncGET_MSG(27, 27))
            Assert.Equal("ＣＳＶファイルを書き出しました。", obj.mstrMsg_1)
            ' An unknown number returns False.
            Assert.False(obj.FncGET_MSG(999, 999))
        Finally
            obj.mcnnMate.Close()
        End Try
    End Sub
End Class
