''' <summary>The date range from the closing day, the store boxes.</summary>
Public Class DialogTests

    <Fact>
    Public Sub ClosingDay_FillsAndLocksTheDates()
        ' One text per step goes into the list, so a single assert at the end checks every step in
        ' order.
        Dim lst As New List(Of String)
        RunProgram(Sub(frm)
                       With gFrmプリント範囲
                           ' Enter sets the box and then calls Lost with the box's tag, as if the
                           ' user had left it.
                           Enter(frm, .txt年月From, "2024/03")
                           Enter(frm, .txtレポートFrom, "20")
                           ' The expected result is 2024/02/21 to 2024/03/20 for 2024/03 with
                           ' closing day 20, with the date boxes locked.
                           lst.Add(.txt日付From.Text & "-" & .txt日付To.Text & "-" & .txt日付From.Enabled)
                           ' 31 is expected to become 99, and the range is expected to become the
                           ' whole month, 03/01 to 03/31.
                           Enter(frm, .txtレポートFrom, "31")
                           lst.Add(.txtレポートFrom.Text & "-" & .txt日付From.Text & "-" & .txt日付To.Text)
                           ' With closing day 99, changing the month is expected to give the whole
                           ' of February, ending on 02/29 because 2024 is a leap year.
                           Enter(frm, .txt年月From, "2024/02")
                           lst.Add(.txt日付From.Text & "-" & .txt日付To.Text)
                           ' Closing day 0 is expected to unlock both date boxes.
                           Enter(frm, .txtレポートFrom, "0")
                           lst.Add(.txt日付From.Enabled.ToString() & .txt日付To.Enabled.ToString())
                       End With
                   End Sub)
        Assert.Equal({"2024/02/21-2024/03/20-False", "99-2024/03/01-2024/03/31", "2024/02/01-2024/02/29", "TrueTrue"}, lst)
    End Sub

    <Fact>
    Public Sub StoreBoxes_FollowTheNameMaster()
        Dim lst As New List(Of String)
        RunProgram(Sub(frm)
                       With gFrmプリント範囲
                           ' With a gintSyoiTenpo of 1, both store boxes are expected to show 1
                           ' and be locked.
                           gintSyoiTenpo = 1
                           frm.gFrmプリント範囲_Disp_New_Go()
                           lst.Add(.txt店舗From.Text & .txt店舗To.Text & .txt店舗From.Enabled & .txt店舗To.Enabled)
                           gintSyoiTenpo = 3
                           ' The preset "2" is expected to be replaced by 1, with From unlocked
                           ' and To hidden once gintSyoiTenpo is 3.
                           .txt店舗From.Text = "2"
                           frm.gFrmプリント範囲_Disp_New_Go()
                           lst.Add(.txt店舗From.Text & .txt店舗From.Enabled & .txt店舗To.Visible)
                       End With
                   End Sub)
        Assert.Equal({"11FalseFalse", "1TrueFalse"}, lst)
    End Sub
End Class
