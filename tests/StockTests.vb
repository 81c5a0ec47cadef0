''' <summary>The steps every run makes: reserved price change (予約売価変更処理) and current stock (在庫取得).</summary>
Public Class StockTests

    ''' <summary>
    ''' Shared ReadOnly values are computed once per test class, so a run that crosses midnight
    ''' compares against the earlier date.
    ''' </summary>
    Private Shared ReadOnly Today_ As String = Harness.Ymd(Today)
    Private Shared ReadOnly Tomorrow_ As String = Harness.Ymd(Today.AddDays(1))

    <Fact>
    Public Sub PriceChange_SetsPricesQueuesAndWritesLastPurchase()
        Using h As New Harness
            h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, SIIRE, UKINS, UKIN, DKINS, DKIN) VALUES (1, 1, 1001, 10, 100, 110, 60, 66), (1, 1, 1002, 20, 200, 220, 120, 132)")
            ' The rows of 1001 and 1002 are dated today; 1003 is dated tomorrow and is not in
            ' SYOHN, so mode 2 leaves it alone.
            h.Exec("INSERT INTO BAIHN VALUES (1, 1, 5, 1001, :TODAY, 90, 99, 50, 55), (1, 1, 5, 1002, :TODAY, 180, 198, 0, 0), (1, 1, 5, 1003, :TOMORROW, 1, 1, 1, 1)", "TODAY", Today_, "TOMORROW", Tomorrow_)
            h.Run("2")
            ' All four prices of 1001 take the reserved values, because none of them is zero.
            Assert.Equal({"90", "99", "50", "55"}, h.Rows("SELECT UKINS FROM SYOHN WHERE CD = 1001 UNION ALL SELECT UKIN FROM SYOHN WHERE CD = 1001 UNION ALL SELECT DKINS FROM SYOHN WHERE CD = 1001 UNION ALL SELECT DKIN FROM SYOHN WHERE CD = 1001"))
            ' A zero cost in the reserved change leaves the cost of the master as it was.
            Assert.Equal("198|120|132", h.Value("SELECT UKIN || '|' || DKINS || '|' || DKIN FROM SYOHN WHERE CD = 1002"))
            ' Only the two products that changed are queued for sending, and 1003 is not.
            Assert.Equal({"1001", "1002"}, h.Rows("SELECT CD FROM SYOHNSND ORDER BY CD"))
            ' The last purchase takes SIIRE from the master and the cost after the change: 1001
            ' gets its new 55, and 1002 keeps 132 because its reserved cost was zero.
            Assert.Equal({"1001|" & Today_ & "|10|55", "1002|" & Today_ & "|20|132"}, h.Rows("SELECT JAN || '|' || LDATE || '|' || SIIRE || '|' || DKIN FROM LASTSIIRE ORDER BY JAN"))
            ' The count is 2 because tomorrow's row for 1003 is not included.
            Assert.Contains("予約売価変更処理処理 ,対象日付 : " & Today_ & ",担当者 : 1,更新件数 : 2", h.Log())
            Assert.Contains("夜間処理 正常終了しました。", h.Log())
            ' No switch is set here, so no other program is started and nothing is printed.
            Assert.Equal("", h.Output)
        End Using
    End Sub

    <Fact>
    Public Sub ModeDates_Mode1NextDay_Mode3ByClock()
        Using h As New Harness
            h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, UKIN) VALUES (1, 1, 1001, 100)")
            ' The two reserved rows differ in their third column and in their date, so the date
            ' chosen by each mode decides which price wins.
            h.Exec("INSERT INTO BAIHN VALUES (1, 1, 5, 1001, :TODAY, 111, 111, 0, 0), (1, 1, 6, 1001, :TOMORROW, 222, 222, 0, 0)", "TODAY", Today_, "TOMORROW", Tomorrow_)
            h.Exec("INSERT INTO TRN (KAISYA, TENPO, JAN, DDATE, KBN, KOSU, DKEI, UKEI) VALUES (1, 1, 1001, :TOMORROW, 1, 4, 40, 80)", "TOMORROW", Tomorrow_)
            h.Run("1")
            ' Mode 1 targets tomorrow, so it takes price 222 and counts tomorrow's movement of 4
            ' into the stock.
            Assert.Equal("222|4", h.Value("SELECT UKIN || '|' || ZKOSU FROM SYOHN"))
            Assert.Contains("対象日付 : " & Tomorrow_, h.Log())
            ' The second run uses the same database, on which mode 1 has already applied its
            ' changes.
            h.Run("3")
            ' In mode 3 the price date is today before noon (111) and tomorrow from noon (222).
            Assert.Equal(If(Now.Hour < 12, "111", "222"), h.Value("SELECT UKIN FROM SYOHN"))
            ' Without SNAME 447 the stock of mode 3 is taken for yesterday before noon, today from noon.
            Assert.Equal("0", h.Value("SELECT ZKOSU FROM SYOHN"))
        End Using
    End Sub

    <Fact>
    Public Sub PriceChange_ProductNotInMaster_StopsTheRunUncommitted()
        ' The empty mode means the run is started from the dialog with F12.
        For Each strMode As String In {"2", ""}
            Using h As New Harness
                h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, UKIN) VALUES (1, 1, 1001, 100)")
                ' Product 4004 has no SYOHN row, which makes the price change step fail.
                h.Exec("INSERT INTO BAIHN VALUES (1, 1, 5, 1001, :TODAY, 90, 99, 0, 0), (1, 1, 5, 4004, :TODAY, 90, 99, 0, 0)", "TODAY", Today_)
                If strMode = "" Then
                    ' Run from the dialog, the program stays open after the failure and leaves the database unlocked.
                    h.Start("")
                    h.WaitWindow("H9707MK")
                    h.Keys("F12")
                    h.WaitLog("夜間処理 異常終了しました。")
                    ' The UPDATE runs while the program is still open after the failure, so it
                    ' shows the database can be written to.
                    h.Exec("UPDATE SYOHN SET BUMON = 1")
                    h.ClickDialog(InteractiveTests.StoreX, InteractiveTests.StoreY)
                    h.Keys("F1")
                    Assert.True(h.WaitExit(20))
                Else
                    h.Run(strMode)
                End If
                ' The valid change for 1001 is also undone, because the whole step is rolled back
                ' and not only the unknown product.
                Assert.Equal("100", h.Value("SELECT UKIN FROM SYOHN"))
                ' No last purchase is written after the failed step.
                Assert.Equal("0", h.Value("SELECT COUNT(*) FROM LASTSIIRE"))
                Assert.Contains("夜間処理 異常終了しました。", h.Log())
            End Using
        Next
    End Sub

    <Fact>
    Public Sub NoPriceChange_LogsNothingToDo()
        Using h As New Harness
            h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, UKIN) VALUES (1, 1, 1001, 100)")
            h.Run("2")
            ' With no BAIHN rows the step only logs that it had nothing to do, and the last
            ' purchase step reports no data.
            Assert.Contains("予約売価変更処理処理対象なし ,対象日付 : " & Today_, h.Log())
            Assert.Equal("100", h.Value("SELECT UKIN FROM SYOHN"))
            Assert.Equal("0", h.Value("SELECT COUNT(*) FROM SYOHNSND"))
            Assert.Contains("最終仕入処理 対象データありませんでした。", h.Log())
        End Using
    End Sub

    <Fact>
    Public Sub Stock_MasterProductsInSyohn_OthersInZeroSyohn_FlashStock()
        Using h As New Harness
            ' This switch setting takes the ordinary path; the store-fixed test below uses 1, 1
            ' instead.
            h.SName(40, 0, 1)
            ' Both stock values are stale: 1001 is recalculated from its movements, and 1005,
            ' which has none, ends at zero.
            h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, ZKOSU, ZDKEI, ZUKEI) VALUES (1, 1, 1001, 99, 99, 99), (1, 1, 1005, 7, 70, 140)")
            ' Product 7777 is absent from ZEROSYOHN after the run, so that table is rebuilt rather
            ' than added to.
            h.Exec("INSERT INTO ZEROSYOHN (KAISYA, TENPO, CD, ZKOSU) VALUES (1, 1, 7777, 5)")
            h.Exec("INSERT INTO BSYOHN (KAISYA, TENPO, CD, ZKOSU, ZDKEI, ZUKEI) VALUES (1, 9, 9999, 4, 40, 80)")
            ' For 1001 the stock is 5 (earlier, type 1) minus 1 (today, type 11) = 4, with costs
            ' 300 - 60 = 240 and prices 500 - 100 = 400; type 14 and tomorrow's row are left out,
            ' and 2002 is not in the master, so its type 7 row goes to ZEROSYOHN.
            h.Exec("INSERT INTO TRN (KAISYA, TENPO, JAN, BUMON, DDATE, KBN, KOSU, DKEI, UKEI) VALUES " &
                   "(1, 1, 1001, 10, :BEFORE, 1, 5, 300, 500), (1, 1, 1001, 10, :TODAY, 11, 1, 60, 100), " &
                   "(1, 1, 1001, 10, :TODAY, 14, 50, 50, 50), (1, 1, 1001, 10, :TOMORROW, 1, 10, 10, 10), (1, 1, 2002, 20, :TODAY, 7, 3, 30, 50)",
                   "BEFORE", Harness.Ymd(Today.AddDays(-3)), "TODAY", Today_, "TOMORROW", Tomorrow_)
            h.Run("2")
            Assert.Equal({"1001|4|240|400", "1005|0|0|0"}, h.Rows("SELECT CD || '|' || ZKOSU || '|' || ZDKEI || '|' || ZUKEI FROM SYOHN ORDER BY CD"))
            Assert.Equal({"2002|3|30|50"}, h.Rows("SELECT CD || '|' || ZKOSU || '|' || ZDKEI || '|' || ZUKEI FROM ZEROSYOHN"))
            ' Flash stock holds a row for each product of store 1, whether it is in the master or
            ' not, and 9999 at store 9 is set to zero rather than deleted.
            Assert.Equal({"1|1001|4", "1|2002|3", "9|9999|0"}, h.Rows("SELECT TENPO || '|' || CD || '|' || ZKOSU FROM BSYOHN ORDER BY TENPO, CD"))
            ' The date in this log line uses slashes, unlike the unseparated dates used elsewhere.
            Assert.Contains("在庫取得処理 ,開始取得店舗 : 00000,終了取得店舗 : 99999,取得日付 : " & Today.ToString("yyyy\/MM\/dd") & ",担当者 : 1,更新件数 : 2", h.Log())
        End Using
    End Sub

    <Fact>
    Public Sub FlashStockWriteFails_StepUncommitted_LaterStepsCommit()
        Using h As New Harness
            h.SName(40, 0, 1)
            h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, SIIRE) VALUES (1, 1, 1001, 100), (1, 1, 2002, 100)")
            h.Exec("INSERT INTO BSYOHN (KAISYA, TENPO, CD, ZKOSU) VALUES (1, 9, 9999, 4)")
            h.Exec("INSERT INTO TRN (KAISYA, TENPO, JAN, DDATE, KBN, KOSU, DKEI, UKEI) VALUES (1, 1, 1001, :TODAY, 1, 5, 50, 100), (1, 1, 2002, :TODAY, 1, 3, 30, 60)", "TODAY", Today_)
            ' The only source of 300 for 2002 is this last purchase row, so the master's SIIRE
            ' changing from 100 to 300 shows that the later step ran and committed.
            h.Exec("INSERT INTO LASTSIIRE (KAISYA, TENPO, JAN, LDATE, SIIRE, DKIN, DKINS, UKIN, UKINS) VALUES (1, 1, 2002, :LDATE, 300, 60, 61, 90, 91)", "LDATE", Harness.Ymd(Today.AddDays(-1)))
            ' The database rejects the flash stock of the first product; the second one is written.
            h.Exec("CREATE TRIGGER REJECT BEFORE INSERT ON BSYOHN WHEN NEW.CD = 1001 BEGIN SELECT RAISE(ABORT, 'rejected'); END")
            h.Run("2")
            ' 9999 keeps its 4, whereas a normal run sets it to zero, so the step's earlier
            ' changes are rolled back with the failed insert.
            Assert.Equal({"9|9999|4"}, h.Rows("SELECT TENPO || '|' || CD || '|' || ZKOSU FROM BSYOHN"))
            Assert.DoesNotContain("在庫取得処理 ,開始取得店舗", h.Log())
            ' The failed step leaves no transaction open: the last purchase that follows is committed.
            Assert.Equal("300", h.Value("SELECT SIIRE FROM SYOHN WHERE CD = 2002"))
        End Using
    End Sub

    <Fact>
    Public Sub StoreLock_MasterAtStoreZero_StoreFixedPass()
        Using h As New Harness
            ' With the second value set to 1, stock is taken through the store-fixed path.
            h.SName(40, 1, 1)
            h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, ZKOSU) VALUES (1, 0, 1001, 99)")
            ' Product 1001 moves at stores 1 (5) and 2 (3); 3003 moves only at store 1 (2) and has
            ' no master row.
            h.Exec("INSERT INTO TRN (KAISYA, TENPO, JAN, DDATE, KBN, KOSU, DKEI, UKEI) VALUES (1, 1, 1001, :TODAY, 1, 5, 50, 100), " &
                   "(1, 2, 1001, :TODAY, 1, 3, 30, 60), (1, 1, 3003, :TODAY, 1, 2, 20, 40)", "TODAY", Today_)
            h.Run("2")
            ' The master holds the totals of every store at store 0; the per-store stock goes to ZEROSYOHN.
            Assert.Equal({"0|1001|8"}, h.Rows("SELECT TENPO || '|' || CD || '|' || ZKOSU FROM SYOHN"))
            ' ZEROSYOHN holds each store's stock plus a store 0 total for 3003, which has no
            ' master row; 1001's total of 5 + 3 = 8 stays in SYOHN.
            Assert.Equal({"0|3003|2", "1|1001|5", "1|3003|2", "2|1001|3"}, h.Rows("SELECT TENPO || '|' || CD || '|' || ZKOSU FROM ZEROSYOHN ORDER BY TENPO, CD"))
            ' Five flash stock rows: the four ZEROSYOHN rows plus the one SYOHN row.
            Assert.Equal("5", h.Value("SELECT COUNT(*) FROM BSYOHN"))
            Assert.Contains("店舗固定の店速報在庫処理中です。", h.Log())
        End Using
    End Sub

End Class
