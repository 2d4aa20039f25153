Public Class StartTests
    <Fact>
    Public Sub Smoke()
        Assert.Equal("H0820NZY", gstrPGMID)
    End Sub
End Class
