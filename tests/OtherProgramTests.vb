''' <summary>The steps that start the system's other batch programs (stand-in in stubs/ prints what it was asked).</summary>
Public Class OtherProgramTests

    <Fact>
    Public Sub EverySwitchOn_ProgramsStartWithTheDateOfTheirModeRule()
        Using h As New Harness
            ' Each of these seven SNAME switches is set to 1, so every run below starts all eight
            ' programs listed in the assertion.
            For Each intSub As Integer In {373, 369, 143, 214, 253, 260, 370}
                h.SName(intSub, 1)
            Next
            h.Exec("INSERT INTO SYSTM VALUES (1, 1, 31, 1)")
            ' Run dates of each mode: the steps of the next day and the steps of the day before.
            Dim dicNext As New Dictionary(Of String, Date) From {{"1", Today.AddDays(1)}, {"2", Today}, {"3", Harness.Mode3Next()}}
            ' Mode 2 runs on today with yesterday as its previous day, and mode 1 is one day later
            ' on both sides; mode 3 takes both of its dates from the harness.
            Dim dicPrev As New Dictionary(Of String, Date) From {{"1", Today}, {"2", Today.AddDays(-1)}, {"3", Harness.Mode3Prev()}}
            For Each strMode As String In {"1", "2", "3"}
                Dim n As String = Harness.Ymd(dicNext(strMode)), p As String = Harness.Ymd(dicPrev(strMode))
                h.Run(strMode)
                ' Assert.Equal compares the two sequences in order, so the start order of the
                ' programs is part of what is checked; lines without RunDate= are dropped, and
                ' Trim removes any carriage return left by splitting on line feeds only.
                Assert.Equal({$"H9705MK,RunDate={n},Tenpo=0-99999,TenpoBara=,CD=0-9999,AutoRun=True",
                              $"予約売価変更Ｋ,RunDate={n},Tenpo=0-99999,TenpoBara=,CD=0-0,AutoRun=True",
                              $"H9706MK,RunDate={n},Tenpo=0-99999,TenpoBara=,CD=0-9999,AutoRun=True",
                              $"品番割引,RunDate={n},Tenpo=0-99999,TenpoBara=,CD=0-0,AutoRun=True",
                              $"移動平均原価,RunDate={p},Tenpo=0-0,TenpoBara=,CD=0-0,AutoRun=True",
                              $"F1112MT,RunDate={p},Tenpo=0-0,TenpoBara=,CD=0-0,AutoRun=True",
                              $"F1114MT,RunDate={p},Tenpo=0-99999,TenpoBara=,CD=0-0,AutoRun=True",
                              $"H9704MK,RunDate={n},Tenpo=0-0,TenpoBara=,CD=0-0,AutoRun=True"},
                             h.Output.Split(vbLf).Where(Function(s) s.Contains("RunDate=")).Select(Function(s) s.Trim()))
                ' The run still ends normally in each mode after starting the other programs.
                Assert.Contains("夜間処理 正常終了しました。", h.Log())
            Next
        End Using
    End Sub

End Class
