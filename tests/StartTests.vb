''' <summary>Start, staff check, settings and screen definition (issue: build, start and CI).</summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsDialog_F1ClosesAndWritesStaffPadded()
        Using h As New Harness
            ' The staff member in the settings is present in TANTO with level 3, so the program
            ' keeps it.
            h.Exec("INSERT INTO TANTO VALUES (1, 7, 3)")
            h.SetIni("Xml担当者", "7")
            ' An empty mode opens the dialog instead of running the batch at once.
            h.Start("")
            h.WaitWindow("H9707MK")
            Assert.True(File.Exists(Path.Combine(h.Dir, "INI", "H9707MK_夜間処理.xml")))
            ' F1 closes the dialog without starting the night run, so the log has the end entry
            ' but no start entry.
            h.Keys("F1")
            Assert.True(h.WaitExit(20))
            ' The staff code is written back padded to five digits, 7 becoming 00007.
            Assert.Contains("<Xml担当者>00007</Xml担当者>", File.ReadAllText(h.IniFile))
            Assert.Contains(",終了", h.Log())
            Assert.DoesNotContain("夜間処理を開始", h.Log())
        End Using
    End Sub

    <Fact>
    Public Sub StaffNotInTanto_FirstStaffBecomesOperator()
        Using h As New Harness
            ' The two company-1 rows are inserted as 5 and then 3, yet 3 with level 4 is chosen,
            ' so "first" follows the code and not the insert order; the code 1 of company 2 is
            ' never taken.
            h.Exec("INSERT INTO TANTO VALUES (1, 5, 2); INSERT INTO TANTO VALUES (1, 3, 4); INSERT INTO TANTO VALUES (2, 1, 9)")
            h.Run("2")
            Dim strIni As String = File.ReadAllText(h.IniFile)
            Assert.Contains("<Xml担当者>00003</Xml担当者>", strIni)
            Assert.Contains("<Xml担当Level>4</Xml担当Level>", strIni)
            Assert.Contains("担当者 : 3", h.Log())
        End Using
    End Sub

    <Fact>
    Public Sub BrokenStart_ShowsMessageAndEnds()
        ' A corrupt screen definition: message 90, then the program closes without running.
        Using h As New Harness
            ' Unterminated XML makes the screen definition unreadable.
            File.WriteAllText(Path.Combine(h.Dir, "INI", "H9707MK_夜間処理.xml"), "<XmlData><broken")
            h.Start("2")
            ' The message appears in a window titled CostRateBatch, and Return dismisses it.
            h.WaitWindow("CostRateBatch")
            h.Keys("Return")
            Assert.True(h.WaitExit(20))
            Assert.DoesNotContain("夜間処理を開始", h.Log())
        End Using
        ' A missing settings file and a database that cannot be opened end the program after their message.
        For Each blnIni As Boolean In {True, False}
            Using h As New Harness
                ' True removes the settings file; False points the database at a folder that does
                ' not exist.
                If blnIni Then File.Delete(h.IniFile) Else h.SetIni("Xmlオラクル", "nofolder/mate.db")
                h.Start("2")
                h.WaitWindow("CostRateBatch")
                h.Keys("Return")
                Assert.True(h.WaitExit(20))
                ' Only the database case also checks that the night run never started.
                If Not blnIni Then Assert.DoesNotContain("夜間処理を開始", h.Log())
            End Using
        Next
    End Sub

End Class
