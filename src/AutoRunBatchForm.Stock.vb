' Runs the batch steps that load stock figures into the product master and the bulletin product
' table, along with date-driven handoffs to other screens. sub在庫取得_実行処理 shows the range dialog,
' fills the shared gdtbMain table and opens one Oracle transaction. Inside it, the product stock
' is reinitialized and each row is applied: flagged rows go through a bulk array update, and other
' rows are set one at a time. Optional store-fixed and bulletin passes follow, and the transaction
' is committed only if every step reported success. Fnc店舗固定_Main and Fnc速報商品_Main reread the same
' gdtbMain rows through gobjSyohn and gobjBSyohn, whose mtrnOracle was set to that transaction.
' The remaining functions turn mintAutoMode and the date box into a yyyyMMdd run date and pass it
' to another form or to the last-purchase reader.
Partial Public Class AutoRunBatchForm
    Inherits Form

    ''' <summary>
    ''' Main stock load. The steps run in order: dialog, then aggregation into gdtbMain, then
    ''' product reinitialization, then the row updates, then the store-fixed and bulletin passes,
    ''' and finally commit or rollback. Each step after the transaction opens runs only while bln結果
    ''' is still True.
    ''' </summary>
    Private Sub sub在庫取得_実行処理()
        gFrmプリント範囲.CntHP.mcntHP_NAME(0) = "在庫取得処理"
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        gobjCommDB.psbログ出力(gstrPGMID & ",在庫取得処理")

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ取得中です。"   'データ取得メッセージ表示
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gobjCommDB.psbログ出力(gstrPGMID & ",在庫データ取得中です。")

        ' Cleared before the dialog so that rows from an earlier run cannot reach the aggregation
        ' at the call further down.
        gdtbMain.Clear()     '在庫読込用DataTable クリア

        With gFrm集計明細
            '処理範囲指定ボタン‐処理区分　各々のファンクション指定処理”
            sub集計明細_共通項目作成()
            .ShowDialog()
            ' A cancelled dialog leaves after logging, before any transaction is opened, so
            ' nothing is written.
            If .gblnCancel = False Then
            Else
                gobjCommDB.psbログ出力(gstrPGMID & ",在庫取得処理　中止されました。")
                Exit Sub
            End If
        End With

        '在庫読込処理 DataTableからの読込
        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ集計中です。"   'データ取得メッセージ表示
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()
        gobjCommDB.psbログ出力(gstrPGMID & ",データ集計中です。")
        subdtbData_To_dtbMain_Syori()
        '*******************************************************
        'gdtbMain DataTableへの在庫更新処理 Start
        '*******************************************************
        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ更新中です。"   'データ更新メッセージ表示
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                      'データ更新メッセージ表示
        gFrmプリント範囲.CntFP.Refresh()
        gobjCommDB.psbログ出力(gstrPGMID & ",商品在庫_初期化中です。")

        '商品マスタ 初期化処理
        Dim bln結果 As Boolean = True
        gobjSyohn.mintKaisya = gintIni会社
        ' With the store lock on, the range is 0 to 0, so the row filter below keeps only rows
        ' whose TENPO is 0. Otherwise the range comes from the dialog's fourth basic parameter.
        If gintSyohnTenpoLock = 1 Then
            gobjSyohn.mintTenpo_S = 0
            gobjSyohn.mintTenpo_E = 0
        Else
            gobjSyohn.mintTenpo_S = gFrm集計明細.gPara基本(3).lngFrom
            gobjSyohn.mintTenpo_E = gFrm集計明細.gPara基本(3).lngTo
        End If
        gobjSyohn.sub商品_Clear_All()
        gobjSyohn.mudtSYOHN(0).mintTNMTNO = gintIni端末
        gobjSyohn.mudtSYOHN(0).mstrPGMID = gstrPGMID
        ' The result gates the whole update block. If it is False, the row loop and array update
        ' are skipped, and the rollback below still runs.
        bln結果 = gobjSyohn.Fnc商品在庫_初期化()
        ' The transaction is opened whatever the initialization result was. From here the method
        ' ends in either the Commit or the Rollback below.
        Dim mtrnOracle As Oracle.DataAccess.Client.OracleTransaction = mcnnMate.BeginTransaction()
        If bln結果 = True Then
            gobjCommDB.psbログ出力(gstrPGMID & ",データ更新中です。")
            gobjSyohn.mtrnOracle = mtrnOracle
            '在庫データ更新処理
            Dim lngLoopC As Integer
            Dim lngDataC As Integer
            Dim udtDataRow As DataRow

            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count             'プログレスバー 最大値セット
            '商品配列更新
            Dim intKAISYA As New List(Of Integer)
            Dim intTENPO As New List(Of Integer)
            Dim lngCD As New List(Of Long)
            Dim decZKOSU As New List(Of Decimal)
            Dim decZDKEI As New List(Of Decimal)
            Dim decZUKEI As New List(Of Decimal)
            Dim intHENDATE As New List(Of Integer)
            Dim intKOSDATE As New List(Of Integer)
            Dim intKOSTIME As New List(Of Integer)
            Dim intTNMTNO As New List(Of Integer)
            Dim strPGMID As New List(Of String)
            Dim dtm As Date
            dtm = Now()
            Dim lngnow_Yymmdd As Integer
            ' The formatted text is converted implicitly to Integer; an eight-digit yyyyMMdd value
            ' fits in Integer's range.
            lngnow_Yymmdd = dtm.ToString("yyyyMMdd")
            Dim lngnow_Hhmmss As Integer
            ' Leading zeros are lost in the conversion, so 09:30:15 is stored as 93015.
            lngnow_Hhmmss = dtm.ToString("HHmmss")

            For lngLoopC = 0 To gdtbMain.Rows.Count - 1
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = lngLoopC + 1     'プログレスバー 現在行更新
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー) 'プログレスバー 変更データテーブル更新処理中表示
                udtDataRow = gdtbMain.Rows(lngLoopC)              '在庫メイン情報設定
                lngDataC = udtDataRow("TENPO")
                ' Rows outside the chosen store range are skipped, with no effect on bln結果.
                If lngDataC >= gobjSyohn.mintTenpo_S And lngDataC <= gobjSyohn.mintTenpo_E Then
                    ' A true FLAG means the row is queued for the bulk array update below. Any
                    ' other row is applied at once with Fnc商品在庫_設定, and the first failure stops
                    ' the loop.
                    If udtDataRow("FLAG") Then      'ZeroSyohn追加用
                        intKAISYA.Add(gintIni会社)
                        intTENPO.Add(udtDataRow("TENPO"))
                        lngCD.Add(udtDataRow("CD"))
                        decZKOSU.Add(udtDataRow("ZKOSU"))
                        decZDKEI.Add(udtDataRow("ZDKEI"))
                        decZUKEI.Add(udtDataRow("ZUKEI"))
                        ' All queued rows share one timestamp taken before the loop, so a long run
                        ' still writes a single date and time.
                        intHENDATE.Add(lngnow_Yymmdd)
                        intKOSDATE.Add(lngnow_Yymmdd)
                        intKOSTIME.Add(lngnow_Hhmmss)
                        intTNMTNO.Add(gintIni端末)
                        strPGMID.Add(gstrPGMID)

                    Else
                        If gobjSyohn.Fnc商品在庫_設定(udtDataRow) = True Then
                        Else
                            bln結果 = False
                            Exit For
                        End If
                    End If
                End If
            Next    'For lngLoopC = 0 To gdtbMain.Rows.Count - 1

            '取得した在庫データがある場合
            If bln結果 = True AndAlso intKAISYA.Count > 0 Then
                With gobjSyohnArray
                    .gintKAISYA = gintIni会社
                    .gintTNMTNO = gintIni端末
                    .gstrPGMID = gstrPGMID
                    .mtrnOracle = mtrnOracle
                    .mbln有効(70) = True    '在庫
                    .mbln有効(71) = True    '建在庫金額
                    .mbln有効(72) = True    '売在庫金額
                    .SubSyohn配列_Clear()
                    'ZeroSyohn
                    .gintMax = intKAISYA.Count
                    .mintKAISYA = intKAISYA.ToArray
                    .mintTENPO = intTENPO.ToArray
                    .mlngCD = lngCD.ToArray
                    .mdecZKOSU = decZKOSU.ToArray
                    .mdecZDKEI = decZDKEI.ToArray
                    .mdecZUKEI = decZUKEI.ToArray
                    .mintHENDATE = intHENDATE.ToArray
                    '粗利関連は初期化されてしまう
                    .mintKOSDATE = intKOSDATE.ToArray
                    .mintKOSTIME = intKOSTIME.ToArray
                    .mintTNMTNO = intTNMTNO.ToArray
                    .mstrPGMID = strPGMID.ToArray
                    bln結果 = .FncSyohn_UpDate配列()
                End With    'With gobjSyohnArray
            End If
        End If
        '*******************************************************
        '（画面）速報在庫商品テーブル 更新処理 Start
        '*******************************************************
        If bln結果 = True Then
            ' The store-fixed pass needs both lock flags set to 1. If either is off, it is skipped
            ' and bln結果 is unchanged.
            If gintSyohnTenpoLock = 1 Then
                If gintSyohnTenpoLock_Zaiko = 1 Then
                    gobjCommDB.psbログ出力(gstrPGMID & ",店舗固定の店速報在庫処理中です。")
                    If Fnc店舗固定_Main() = True Then
                    Else
                        bln結果 = False
                    End If
                End If
            End If
        End If

        If bln結果 = True Then
            ' The bulletin pass depends only on the stock flag, not on the store lock.
            If gintSyohnTenpoLock_Zaiko = 1 Then
                gobjCommDB.psbログ出力(gstrPGMID & ",速報商品処理中です。")
                gobjBSyohn.mtrnOracle = mtrnOracle
                With gobjBSyohn
                    .mintKAISYA = gintIni会社
                    .mintTNMTNO = gintIni端末
                    .mstrPGMID = gstrPGMID
                    ' The range 0 to 99999 is used by the zeroing SQL built below.
                    .mintTENPO_S = 0
                    .mintTENPO_E = 99999
                    Dim strSQL As String = ""
                    ' If the table check returns False, no SQL runs and bln結果 keeps its value, so
                    ' the transaction can still commit.
                    If .FncBSYOHN_Table_Check() = True Then
                        ' The SQL text is built into strSQL and executed before Fnc速報商品_Main, so
                        ' the stored stock figures are zeroed first and then rewritten row by row.
                        .SubBSYOHN_UpDate_SQL_ZAIKO_Zero(strSQL)
                        If .FncSQL_write_Exec_No(strSQL) = True Then
                            bln結果 = Fnc速報商品_Main()
                        Else
                            bln結果 = False
                        End If
                    End If

                End With 'gobjBSyohn
            End If

        End If
        If bln結果 = True Then
            gobjCommDB.psbログ出力(gstrPGMID & ",コミット中です。")
            mtrnOracle.Commit()
            Dim strプリント日付 As String
            If gintZaikoTsuikaDate = 1 Then
                ' At 11:59 the value is 1159, which gives today's date; at 13:05 it is 1305, which
                ' gives tomorrow's date.
                If CInt(Format(Now(), "HHmm")) < 1200 Then
                    strプリント日付 = Now().ToString("yyyy/MM/dd")
                Else
                    strプリント日付 = Now().AddDays(1).ToString("yyyy/MM/dd")
                End If
            Else
                strプリント日付 = gFrmプリント範囲.txt日付From.Text
            End If
            ' Store codes are padded to five digits, so 12 is logged as 00012. The count is every
            ' row in gdtbMain, including rows that the store filter skipped.
            gobjCommDB.psbログ出力(gstrPGMID & ",在庫取得処理 ,開始取得店舗 : " & Format(gobjSyohn.mintTenpo_S, "00000") & ",終了取得店舗 : " & Format(gobjSyohn.mintTenpo_E, "00000") & ",取得日付 : " & strプリント日付 & ",担当者 : " & Format(CType(gFrmプリント範囲.CntHP.mcntHP_NAME(8), Long), "#0") & ",更新件数 : " & Format(gdtbMain.Rows.Count, "#######0"))
        Else
            ' Any failed step above lands here, so none of the stock, store-fixed or bulletin
            ' writes are kept.
            mtrnOracle.Rollback()
        End If
        '*******************************************************
        'gdtbMain DataTableへの在庫更新処理 End
        '*******************************************************
        gFrmプリント範囲.CntFP.mcntFPstrMsg = "在庫更新終了しました。"   'データ更新メッセージ表示
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                    'データ更新メッセージ表示
        gFrmプリント範囲.CntFP.Refresh()
    End Sub


    ''' <summary>
    ''' Store-fixed pass. It resets gobjSyohn for the dialog's store range, sends each row in range,
    ''' or with TENPO 0, to Fnc店舗固定_処理, and then calls Fnc店舗固定_ZeroSyohn_Delete. It returns False on
    ''' the first failure.
    ''' </summary>
    Private Function Fnc店舗固定_Main() As Boolean
        Dim bln結果 As Boolean = True
        '-----------------------------------------------------------------
        '□Flagが0で商品マスタにないZeroSyohn商品を追加する
        '□ただし、店舗固定の１店舗のみ登録のため
        '　配列に退避して処理します
        '-----------------------------------------------------------------
        With gobjSyohn
            '在庫データ更新処理
            '商品マスタ 初期化処理
            .mintTenpo_S = gFrm集計明細.gPara基本(3).lngFrom
            ' The range set here overwrites the 0 to 0 range set in the main routine, so the
            ' completion log there reports the dialog range.
            .mintTenpo_E = gFrm集計明細.gPara基本(3).lngTo

            .sub商品_Clear_All()
            .mudtSYOHN(0).mintTNMTNO = gintIni端末
            .mudtSYOHN(0).mstrPGMID = gstrPGMID

            Dim lngLoopC As Integer
            Dim lngDataC As Integer
            Dim udtDataRow As DataRow
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count             'プログレスバー 最大値セット
            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー)
            If .Fnc商品在庫_初期化() = True Then
                '-----------------------------------------------------------------
                '在庫メイン取得処理
                '-----------------------------------------------------------------
                For lngLoopC = 0 To gdtbMain.Rows.Count - 1
                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = lngLoopC + 1     'プログレスバー 現在行更新
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー) 'プログレスバー 変更データテーブル更新処理中表示
                    udtDataRow = gdtbMain.Rows(lngLoopC)              '在庫メイン情報設定
                    lngDataC = udtDataRow("TENPO")
                    ' And binds tighter than Or, so the test reads as (in range) Or TENPO = 0.
                    ' With a range of 5 to 5, rows with TENPO 5 and TENPO 0 pass, and a row with
                    ' TENPO 3 does not.
                    If lngDataC >= .mintTenpo_S And lngDataC <= .mintTenpo_E Or lngDataC = 0 Then
                        If .Fnc店舗固定_処理(udtDataRow) = True Then
                        Else
                            bln結果 = False
                            Exit For
                        End If
                    End If
                Next    'For lngLoopC = 0 To gdtbMain.Rows.Count - 1

                If bln結果 = True Then
                    ' The delete runs only after every row succeeded, and its result becomes the
                    ' function's result.
                    bln結果 = .Fnc店舗固定_ZeroSyohn_Delete()
                End If
                '-----------------------------------------------------------------
                '在庫メイン取得処理 END
                '-----------------------------------------------------------------
            Else
                ' A failed initialization skips the row loop entirely.
                bln結果 = False

            End If
            '-----------------------------------------------------------------
            '□Flagが0で商品マスタにないZeroSyohn商品を追加する　End
            '-----------------------------------------------------------------

        End With
        Return bln結果
    End Function

    ''' <summary>
    ''' Bulletin pass over every gdtbMain row, with no store filter. If FncBSYOHN_Check_Org finds
    ''' the row, it updates the row's stock; otherwise it inserts a product row. Each statement runs
    ''' through the same object.
    ''' </summary>
    Private Function Fnc速報商品_Main() As Boolean
        Dim bln結果 As Boolean = True
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count         'プログレスバー 最大値セット
        Dim lngLoopC As Integer
        Dim udtDataRow As DataRow
        For lngLoopC = 0 To gdtbMain.Rows.Count - 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = lngLoopC + 1     'プログレスバー 現在行更新
            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー) 'プログレスバー 変更データテーブル更新処理中表示
            udtDataRow = gdtbMain.Rows(lngLoopC)              '在庫メイン情報設定

            With gobjBSyohn
                .mintKAISYA = gintIni会社
                .mintTNMTNO = gintIni端末
                .mstrPGMID = gstrPGMID
                ' Column values are assigned by implicit conversion; a null column value would
                ' fail here, not inside the SQL builders.
                .mintTENPO = udtDataRow("TENPO")
                .mlngCD = udtDataRow("CD")
                .mdecZKosu = udtDataRow("ZKOSU")
                .mdecZDkei = udtDataRow("ZDKEI")
                .mdecZUkei = udtDataRow("ZUKEI")
                Dim strSQL As String
                If .FncBSYOHN_Check_Org() = True Then
                    strSQL = ""
                    .SubBSYOHN_UpDate_SQL_ZAIKO(strSQL)
                    bln結果 = .FncSQL_write_Exec_No(strSQL)
                Else
                    strSQL = ""
                    .SubBSYOHN_Insert_SQL_商品(strSQL)
                    bln結果 = .FncSQL_write_Exec_No(strSQL)
                End If
            End With
            ' The first failing row stops the loop, so the caller commits nothing.
            If bln結果 = False Then Exit For
        Next    'For lngLoopC = 0 To gdtbMain.Rows.Count - 1
        Return bln結果
    End Function

    ''' <summary>
    ''' The run date depends on the mode. In normal modes it is the date box with slashes removed.
    ''' The 06:00 mode uses the day before the entered date. The 18:00 mode uses yesterday before
    ''' noon and today from noon on. For any other mode it stays 0.
    ''' </summary>
    Private Function Fnc売掛残高速報処理() As Boolean

        Dim bln結果 As Boolean = True
        Dim dtmPrint_Day As Date = gFrmプリント範囲.txt日付From.Text
        Dim lngRunDate As Integer = 0
        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._通常Exe
                lngRunDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._06時実行
                dtmPrint_Day = dtmPrint_Day.AddDays(-1)
                lngRunDate = Format(dtmPrint_Day, "yyyyMMdd")
            Case AutoMode._18時実行
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    lngRunDate = Format(Now.AddDays(-1), "yyyyMMdd")
                Else
                    lngRunDate = Format(Now, "yyyyMMdd")
                End If
        End Select

        With gobjF1112MT
            If mintAutoMode = AutoMode._通常 Then
                ' Both branches set PblnAutoRun to True.
                .PblnAutoRun = True
            Else
                .PblnAutoRun = True
            End If
            .PintRunDate = lngRunDate
            .ShowDialog()
        End With

        ' bln結果 is never changed after initialization, and the dialog's outcome is not read here.
        Return bln結果
    End Function
    '************************************************
    'H9707BAから(12) 委託売上仕入処理 部分を
    'こちらに移設している
    '************************************************
    Private Function Fnc委託売上仕入処理() As Boolean
        Dim bln結果 As Boolean = True
        Dim dtmPrint_Day As Date = gFrmプリント範囲.txt日付From.Text
        Dim lngRunDate As Integer
        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._通常Exe
                lngRunDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._06時実行
                dtmPrint_Day = dtmPrint_Day.AddDays(-1)
                lngRunDate = Format(dtmPrint_Day, "yyyyMMdd")
            Case AutoMode._18時実行
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    lngRunDate = Format(Now.AddDays(-1), "yyyyMMdd")
                Else
                    lngRunDate = Format(Now, "yyyyMMdd")
                End If
        End Select

        ' Same run-date rules as above; the store range is passed on as the raw From and To box
        ' text.
        With gobjF1114MT
            .PblnAutoRun = True
            .PintRunDate = lngRunDate
            .PintTenpo_S = gFrmプリント範囲.txt店舗From.Text
            .PintTenpo_E = gFrmプリント範囲.txt店舗To.Text
            .ShowDialog()
        End With
        ' This returns True whatever the dialog did.
        Return bln結果
    End Function
    ''' <summary>
    ''' Last-purchase step. It reads purchases into gdtbSub for a date window ending at the run
    ''' date, aggregates them into gdtbLastSiire and writes them to the product master. No rows is
    ''' not a failure: the function returns True.
    ''' </summary>
    Private Function Fnc最終仕入処理() As Boolean
        Dim bln結果 As Boolean = True
        Dim dtmPrint_Day As Date = gFrmプリント範囲.txt日付From.Text
        Dim lngRunDate As Integer = 0

        gFrmプリント範囲.CntHP.mcntHP_NAME(0) = "最終仕入処理"
        gFrmプリント範囲.CntHP.mcntHP_Disp()

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ取得中です。"   'データ取得メッセージ表示
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._通常Exe
                lngRunDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._06時実行
                dtmPrint_Day = dtmPrint_Day.AddDays(-1)
                lngRunDate = Format(dtmPrint_Day, "yyyyMMdd")
            Case AutoMode._18時実行
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    lngRunDate = Format(Now.AddDays(-1), "yyyyMMdd")
                Else
                    lngRunDate = Format(Now, "yyyyMMdd")
                End If
        End Select
        ' Cleared so that Fnc最終仕入読込 starts from an empty table.
        gdtbSub.Clear()      '一時処理用 DataTable クリア

        With gobjLastSiire
            .mintKAISYA = gintIni会社
            .mintLDate_E = lngRunDate
            .gintSyohnTenpoLock = gintSyohnTenpoLock
            ' The mask splits the eight digits as 4/2/2 with slashes, and that text is parsed back
            ' into a Date. The window start is then that date moved by gint最終仕入_Date days.
            dtmPrint_Day = Format(lngRunDate, "0000/00/00")
            dtmPrint_Day = dtmPrint_Day.AddDays(gint最終仕入_Date)
            .mintLDate_S = Format(dtmPrint_Day, "yyyyMMdd")
            ' With gintIni処理店舗 set to 99999, the full From to To range is used. Any other value
            ' limits the read to the single From store.
            If gintIni処理店舗 = 99999 Then
                .minttenpo_S = gFrmプリント範囲.txt店舗From.Text
                .mintTenpo_E = gFrmプリント範囲.txt店舗To.Text
            Else
                .minttenpo_S = gFrmプリント範囲.txt店舗From.Text
                .mintTenpo_E = gFrmプリント範囲.txt店舗From.Text
            End If
            bln結果 = .Fnc最終仕入読込(gdtbSub)
        End With    'With gobjLastSiire
        If bln結果 = True Then
            ' The jump skips aggregation and the master update while keeping bln結果 True.
            If gdtbSub.Rows.Count = 0 Then
                gobjCommDB.psbログ出力(gstrPGMID & ",最終仕入処理 対象データありませんでした。")
                GoTo A1
            End If
            '***************************************
            '一時処理用 DataTable について
            'gdtbSub⇒gdtbLastSiire 集計処理 Start
            '***************************************
            gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ集計中です。"   'データ更新メッセージ表示
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                    'データ更新メッセージ表示
            gFrmプリント範囲.CntFP.Refresh()

            gdtbLastSiire.Clear()            'gdtbLastSiire DataTableクリア
            subdtbSub_To_dtbLastSiire_Syori()
            gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ更新中です。"   'データ更新メッセージ表示
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)                    'データ更新メッセージ表示
            gFrmプリント範囲.CntFP.Refresh()

            Dim lngLoopC As Integer
            ' Indexes 0 through 80, 81 flags in all, are cleared on gobjSyohn before
            ' Fnc最終仕入_To_Syohn runs.
            For lngLoopC = 0 To 80
                gobjSyohn.mbln有効(lngLoopC) = False    '関係項目のclear
            Next
            '***************************************************
            'gdtbLastSiire⇒商品マスタ TENPOまで０クリア更新
            '***************************************************
            bln結果 = Fnc最終仕入_To_Syohn()
        End If
A1:
        Return bln結果
    End Function
End Class
