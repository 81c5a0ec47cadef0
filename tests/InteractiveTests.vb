''' <summary>Interactive use of the range dialog, driven with the keys a user presses.</summary>
Public Class InteractiveTests

    ''' <summary>The store From box and the date box, relative to the header's program id.</summary>
    Friend Const StoreX As Integer = 222, StoreY As Integer = 79, DateX As Integer = 222, DateY As Integer = 157

    <Fact>
    Public Sub F12_RunsTheBatchOnce_ThenF1Ends()
        Using h As New Harness
            h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, UKIN) VALUES (1, 1, 1001, 100)")
            h.Exec("INSERT INTO BAIHN VALUES (1, 1, 5, 1001, :TDATE, 90, 99, 0, 0)", "TDATE", Harness.Ymd(Today))
            h.Start("")
            h.WaitWindow("H9707MK")
            h.Keys("F12")
            h.WaitLog("夜間処理 正常終了しました。")
            Assert.Contains("実行モードは 0", h.Log())
            Assert.Equal("99", h.Value("SELECT UKIN FROM SYOHN"))
            ' F3 and F12 are off after a run: a second F12 does nothing.
            h.ClickDialog(StoreX, StoreY)
            h.Keys("F12", "F1")
            Assert.True(h.WaitExit(20))
            Assert.Single(h.Log().Split(vbLf).Where(Function(s) s.Contains("夜間処理を開始")))
        End Using
    End Sub

    <Fact>
    Public Sub F12_WithAnInvalidDate_DoesNotRun()
        Using h As New Harness
            h.Start("")
            h.WaitWindow("H9707MK")
            h.ClickDialog(DateX, DateY)
            h.Keys("End", "BackSpace", "BackSpace", "BackSpace", "BackSpace", "BackSpace", "type:99/99", "Tab", "F12")
            Assert.DoesNotContain("夜間処理を開始", h.Log())
            ' Once the date is a date again, F12 runs.
            h.ClickDialog(DateX, DateY)
            h.Keys("End", "BackSpace", "BackSpace", "BackSpace", "BackSpace", "BackSpace", "type:" & Today.ToString("MM\/dd"), "Tab", "F12")
            h.WaitLog("夜間処理 正常終了しました。")
            h.ClickDialog(StoreX, StoreY)
            h.Keys("F1")
            Assert.True(h.WaitExit(20))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsScreen_WrongPasswordCloses_RightPasswordStaysUntilF1()
        Using h As New Harness
            h.Start("")
            h.WaitWindow("H9707MK")
            h.Keys("shift+F5")
            h.WaitWindow("^OK$")
            h.Keys("type:1234", "Return")
            h.WaitWindow("CostRateBatch")
            h.Keys("Return")
            ' The settings screen has closed: the dialog takes the keys again.
            h.ClickDialog(StoreX, StoreY)
            h.Keys("shift+F5")
            h.WaitWindow("^OK$")
            h.Keys("type:9707", "Return", "F1")
            Threading.Thread.Sleep(1000)
            Assert.True(h.Running)
            h.ClickDialog(StoreX, StoreY)
            h.Keys("F1")
            Assert.True(h.WaitExit(20))
        End Using
    End Sub

End Class
