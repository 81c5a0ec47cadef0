''' <summary>Last purchase (最終仕入処理): the supplier history of the product master.</summary>
Public Class LastPurchaseTests

    ''' <summary>
    ''' Mode 2 runs for the day before, so slips dated yesterday are the newest ones it reads.
    ''' </summary>
    Private Shared ReadOnly RunDate As String = Harness.Ymd(Today.AddDays(-1))

    ''' <summary>Products 1001-1003 at store 1, each with the history A (100), B (200), C (300).</summary>
    Private Shared Sub SeedHistory(ByVal h As Harness)
        ' Current supplier 100 with costs 10, 11 and prices 20, 21; slot 1 supplier 200 (12, 13,
        ' 22, 23); slot 2 supplier 300 (14, 15, 24, 25).
        h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, SIIRE, DKIN, DKINS, UKIN, UKINS, SIIRE1, DKIN1, DKINS1, UKIN1, UKINS1, SIIRE2, DKIN2, DKINS2, UKIN2, UKINS2) VALUES " &
               "(1, 1, 1001, 100, 10, 11, 20, 21, 200, 12, 13, 22, 23, 300, 14, 15, 24, 25), " &
               "(1, 1, 1002, 100, 10, 11, 20, 21, 200, 12, 13, 22, 23, 300, 14, 15, 24, 25), " &
               "(1, 1, 1003, 100, 10, 11, 20, 21, 200, 12, 13, 22, 23, 300, 14, 15, 24, 25)")
    End Sub

    Private Shared Sub Slip(ByVal h As Harness, ByVal lngJan As Long, ByVal intSiire As Integer, ByVal decDkin As Decimal, ByVal strDate As String)
        ' DKINS is DKIN + 1 and the prices are fixed at 90 and 91, so in History a slip is
        ' recognised by its supplier and DKIN.
        h.Exec("INSERT INTO LASTSIIRE (KAISYA, TENPO, JAN, LDATE, SIIRE, DKIN, DKINS, UKIN, UKINS) VALUES (1, 1, :JAN, :LDATE, :SIIRE, :DKIN, :DKIN + 1, 90, 91)",
               "JAN", lngJan, "LDATE", strDate, "SIIRE", intSiire, "DKIN", decDkin)
    End Sub

    Private Shared Function History(ByVal h As Harness) As List(Of String)
        ' Current supplier, DKIN, DKINS / slot 1 supplier, DKIN1, UKIN1 / slot 2 supplier, DKIN2,
        ' UKIN2, one string per product in code order.
        Return h.Rows("SELECT SIIRE || ',' || DKIN || ',' || DKINS || '/' || SIIRE1 || ',' || DKIN1 || ',' || UKIN1 || '/' || SIIRE2 || ',' || DKIN2 || ',' || UKIN2 FROM SYOHN ORDER BY CD")
    End Function

    <Fact>
    Public Sub LastPurchase_ShiftsTheSupplierHistory()
        Using h As New Harness
            SeedHistory(h)
            Slip(h, 1001, 200, 50, RunDate)
            Slip(h, 1002, 300, 60, RunDate)
            Slip(h, 1003, 400, 70, RunDate)
            ' Dated after the run date of mode 2 (the day before) and before the 30 days: not read.
            Slip(h, 1001, 900, 1, Harness.Ymd(Today))
            Slip(h, 1002, 900, 1, Harness.Ymd(Today.AddDays(-40)))
            h.Run("2")
            ' 1001 takes slot 1's supplier 200, so the old current moves into slot 1 and slot 2
            ' keeps 300. 1002 takes slot 2's 300, so 100 and 200 move down. 1003's new 400 pushes
            ' 300 out. A moved current keeps its old price 20.
            Assert.Equal({"200,50,51/100,10,20/300,14,24", "300,60,61/100,10,20/200,12,22", "400,70,71/100,10,20/200,12,22"}, History(h))
            ' The window starts at Today - 31, which is 30 days before the run date, and ends on
            ' the run date.
            Assert.Contains($"最終仕入処理 ,開始取得店舗 : 00000,終了取得店舗 : 99999,開始範囲日付 : {Harness.Ymd(Today.AddDays(-31))},終了範囲日付 : {RunDate},担当者 : 1,更新件数 : 3", h.Log())
            Assert.Equal("0", h.Value("SELECT COUNT(*) FROM SYOHNPR"))
        End Using
    End Sub

    <Fact>
    Public Sub ChangedOnly_QueuesAndWritesHistory_DaysBackSetting()
        Using h As New Harness
            h.SName(59, 5, 1)
            h.SName(32, 1)
            SeedHistory(h)
            ' 1001's slip repeats its current supplier and cost, so nothing shifts and nothing is
            ' queued for it. 1003's slip, ten days back, leaves it unchanged with setting 59 at 5,
            ' although the 30-day window of the first test would reach it.
            Slip(h, 1001, 100, 10, RunDate)
            Slip(h, 1002, 200, 60, RunDate)
            Slip(h, 1003, 400, 70, Harness.Ymd(Today.AddDays(-10)))
            h.Run("2")
            Assert.Equal({"100,10,11/200,12,22/300,14,24", "200,60,61/100,10,20/300,14,24", "100,10,11/200,12,22/300,14,24"}, History(h))
            Assert.Equal({"1002"}, h.Rows("SELECT CD FROM SYOHNSND"))
            ' The history row holds 1002's values after the update (200, 60), not the old 100 and
            ' 10.
            Assert.Equal({"1002|200|60|2|1|H9707MK"}, h.Rows("SELECT CD || '|' || SIIRE || '|' || DKIN || '|' || PR_MODE || '|' || PR_TANTO || '|' || PR_PGMID FROM SYOHNPR"))
            Assert.Contains("更新件数 : 1", h.Log())
        End Using
    End Sub

End Class
