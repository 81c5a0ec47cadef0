''' <summary>Department cost ratio (部門原価率): BUMON.GENKARITU = cost / retail x 100.</summary>
Public Class CostRatioTests

    ''' <summary>The run date of mode 2: the day before the entered date (today).</summary>
    Private Shared ReadOnly RunDate As Date = Today.AddDays(-1)

    ''' <summary>
    ''' One TRN row at company 1, store 1, quantity 1; the JAN is the department x 100, so
    ''' department 10 gets 1000 and every department has its own product.
    ''' </summary>
    Private Shared Sub Trn(ByVal h As Harness, ByVal intBumon As Integer, ByVal dtm As Date, ByVal intKbn As Integer, ByVal decDkei As Decimal, ByVal decUkei As Decimal)
        h.Exec("INSERT INTO TRN (KAISYA, TENPO, JAN, BUMON, DDATE, KBN, KOSU, DKEI, UKEI) VALUES (1, 1, :BUMON * 100, :BUMON, :DDATE, :KBN, 1, :DKEI, :UKEI)",
               "BUMON", intBumon, "DDATE", Harness.Ymd(dtm), "KBN", intKbn, "DKEI", decDkei, "UKEI", decUkei)
    End Sub

    ''' <summary>
    ''' Gives "CD:GENKARITU" for each BUMON row in code order, so a department the run did not write
    ''' is missing from the list and a value left alone shows unchanged.
    ''' </summary>
    Private Shared Function Ratios(ByVal h As Harness) As List(Of String)
        Return h.Rows("SELECT CD || ':' || GENKARITU FROM BUMON ORDER BY CD")
    End Function

    <Fact>
    Public Sub Months_PurchasesOfThePeriod_CapAndZeroRule()
        Using h As New Harness
            h.SName(36, 3)
            h.Exec("INSERT INTO BUMON (KAISYA, CD, GENKARITU) VALUES (1, 10, 5)")
            ' Department 10 expects 600 / 1000 x 100 = 60, replacing the seeded 5. Counting either
            ' the 5000/5000 row, dated a day before the three-month range, or the kind 1 row
            ' (5000/100) would change that value.
            Trn(h, 10, RunDate, 14, 600, 1000)
            Trn(h, 10, RunDate.AddMonths(-3).AddDays(-1), 14, 5000, 5000)
            Trn(h, 10, RunDate, 1, 5000, 100)
            ' 1200 / 1000 x 100 = 120 is expected as 100.
            Trn(h, 20, RunDate.AddMonths(-2), 14, 1200, 1000)
            ' Departments 30 and 40 both expect 0, although 0.5 / 1000 x 100 gives 0.05 and 100 /
            ' 0.5 x 100 would give 20000, which is not capped to 100 here.
            Trn(h, 30, RunDate, 14, 0.5, 1000)
            Trn(h, 40, RunDate, 14, 100, 0.5)
            h.Run("2")
            Assert.Equal({"10:60", "20:100", "30:0", "40:0"}, Ratios(h))
            Assert.Contains($"部門原価率作成処理 ,開始範囲日付 : {Harness.Ymd(RunDate.AddMonths(-3))},終了範囲日付 : {Harness.Ymd(RunDate)},担当者 : 1", h.Log())
        End Using
    End Sub

    <Fact>
    Public Sub Setting91_StockAsOfTheRunDate()
        Using h As New Harness
            h.SName(36, 91)
            Trn(h, 10, RunDate.AddYears(-1), 1, 300, 500)
            ' Expected 50 = 300 / (500 + 100) x 100, from the kind 1 and kind 9 rows up to the run
            ' date. Also counting today's row or the kind 14 row would give 1200 / 1500 = 80.
            Trn(h, 10, RunDate, 9, 0, 100)
            Trn(h, 10, Today, 1, 900, 900)
            Trn(h, 10, RunDate, 14, 900, 900)
            h.Run("2")
            Assert.Equal({"10:50"}, Ratios(h))
        End Using
    End Sub

    <Fact>
    Public Sub Setting92_StockBeforeTheYearPlusPurchases_ClosingDay20()
        Using h As New Harness
            h.SName(36, 92)
            h.Exec("INSERT INTO SYSTM VALUES (1, 4, 20, 0)")
            ' First month April, closing day 20: the business year starts on 21 March.
            Dim dtmMonth As New Date(RunDate.Year, RunDate.Month, 1)
            ' A day after the 20th belongs to the next business month. For a run date of 25 May
            ' the month is June, and the year begins on 21 March of that year. For 10 March, April
            ' of that year lies ahead, so the start is 21 March of the year before.
            If RunDate.Day > 20 Then dtmMonth = dtmMonth.AddMonths(1)
            Dim dtmYear As New Date(dtmMonth.Year, 4, 1)
            If dtmYear > dtmMonth Then dtmYear = dtmYear.AddYears(-1)
            Dim dtmStart As New Date(dtmYear.Year, 3, 21)
            ' Expected 37.5 = (100 + 200) / (400 + 400) x 100. The kind 1 row the day before the
            ' start and the kind 14 row on the start day count. The kind 14 row before the start
            ' and the kind 1 row on the start day do not.
            Trn(h, 10, dtmStart.AddDays(-1), 1, 100, 400)
            Trn(h, 10, dtmStart.AddDays(-1), 14, 900, 900)
            Trn(h, 10, dtmStart, 14, 200, 400)
            Trn(h, 10, dtmStart, 1, 1000, 1000)
            h.Run("2")
            Assert.Equal({"10:37.5"}, Ratios(h))
        End Using
    End Sub

    <Fact>
    Public Sub NoData_LogsAndSavesNothing()
        Using h As New Harness
            h.SName(36, 3)
            ' Only a kind 1 row and no kind 14 row, so under the three-month setting no department
            ' is written and the run still ends normally.
            Trn(h, 10, RunDate, 1, 600, 1000)
            h.Run("2")
            Assert.Empty(Ratios(h))
            Assert.Contains("部門原価率処理 対象データありませんでした。", h.Log())
            Assert.Contains("夜間処理 正常終了しました。", h.Log())
        End Using
    End Sub

End Class
