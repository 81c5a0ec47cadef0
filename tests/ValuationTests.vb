''' <summary>Retail stock valuation of reserved price changes (予約売価変更_売価在庫評価処理).</summary>
Public Class ValuationTests

    Private Shared ReadOnly Today_ As String = Harness.Ymd(Today)

    ''' <summary>
    ''' The slips for products 1001 and 2001 are dated today and slip 12 is dated tomorrow; the type
    ''' 9 movement of -999 is stale and must disappear.
    ''' </summary>
    Private Shared Sub Seed(ByVal h As Harness)
        h.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, BUMON, UKIN, ZKOSU) VALUES (1, 1, 1001, 5, 100, 10), (1, 2, 2001, 6, 200, 3)")
        h.Exec("INSERT INTO BHNZAIHYO (KAISYA, TENPO, DENP, JAN, STRDATE, UKIN) VALUES (1, 1, 11, 1001, :TODAY, 80), (1, 2, 22, 2001, :TODAY, 250), " &
               "(1, 1, 12, 1001, :TOMORROW, 1)", "TODAY", Today_, "TOMORROW", Harness.Ymd(Today.AddDays(1)))
        h.Exec("INSERT INTO TRN (KAISYA, TENPO, JAN, BUMON, DDATE, KBN, KOSU, DKEI, UKEI) VALUES (1, 1, 1001, 5, :TODAY, 1, 10, 500, 1000), (1, 1, 1001, 5, :TODAY, 9, 0, 0, -999)", "TODAY", Today_)
    End Sub

    <Fact>
    Public Sub Valuation_AppliesSlips_RebuildsMovements_StockCountsThem()
        Using h As New Harness
            h.SName(146, 1)
            Seed(h)
            h.Run("2")
            ' Slip 11 sets 1001 to 80, and its ZUKEI of 800 is the movements 1000 + (-200); for
            ' 2001 the only movement is the rebuilt 150.
            Assert.Equal({"1|1001|80|800", "2|2001|250|150"}, h.Rows("SELECT TENPO || '|' || CD || '|' || UKIN || '|' || ZUKEI FROM SYOHN ORDER BY TENPO"))
            ' The price difference is multiplied by the master stock: (80 - 100) × 10 = -200 and
            ' (250 - 200) × 3 = 150; tomorrow's slip 12 is not applied and gets no base date.
            Assert.Equal({"11|-200|1|" & Today_, "12|0|0|", "22|150|1|" & Today_},
                         h.Rows("SELECT DENP || '|' || BAIHENGAKU || '|' || TEKIYO || '|' || IFNULL(KIJUNBI, '') FROM BHNZAIHYO ORDER BY DENP"))
            ' The stale -999 row is replaced by one type 9 row for each applied slip, with the
            ' department taken from the master.
            Assert.Equal({"1|1001|5|-200", "2|2001|6|150"}, h.Rows("SELECT TENPO || '|' || JAN || '|' || BUMON || '|' || UKEI FROM TRN WHERE KBN = 9 ORDER BY TENPO"))
            ' The success line names the last slip handled, with store and slip padded to eight
            ' digits.
            Assert.Contains($"売価在庫評価_予約売価変更処理 正常終了,対象日付 : {Today_},店舗コード : 00000002,伝票番号 : 00000022", h.Log())
            Assert.Contains("売価在庫評価_売変移動TRN洗替 正常終了", h.Log())
        End Using
    End Sub

    <Fact>
    Public Sub SwitchOff_NothingDone_UnknownProduct_StopsTheRun()
        Using h As New Harness
            Seed(h)
            ' With switch 146 not set, no slip is applied and the stale movement stays.
            h.Run("2")
            Assert.Equal("0", h.Value("SELECT SUM(TEKIYO) FROM BHNZAIHYO"))
            Assert.Equal("-999", h.Value("SELECT UKEI FROM TRN WHERE KBN = 9"))
        End Using
        Using h As New Harness
            h.SName(146, 1)
            Seed(h)
            ' Slip 33 is at store 3, where neither 3001 nor 1001 has a master row.
            h.Exec("INSERT INTO BHNZAIHYO (KAISYA, TENPO, DENP, JAN, STRDATE, UKIN) VALUES (1, 3, 33, 3001, :TODAY, 10), (1, 3, 33, 1001, :TODAY, 10)", "TODAY", Today_)
            h.Run("2")
            ' Slips 11 and 22 stay applied while both lines of slip 33 stay at zero.
            Assert.Equal({"11|1", "12|0", "22|1", "33|0", "33|0"}, h.Rows("SELECT DENP || '|' || TEKIYO FROM BHNZAIHYO ORDER BY DENP"))
            Assert.Contains("売価在庫評価_予約売価変更処理 異常終了,対象日付 : " & Today_ & ",店舗コード : 00000003,伝票番号 : 00000033", h.Log())
            ' The failure stops the run before the stock step starts.
            Assert.DoesNotContain("在庫取得処理", h.Log())
            Assert.Contains("夜間処理 異常終了しました。", h.Log())
        End Using
    End Sub

End Class
