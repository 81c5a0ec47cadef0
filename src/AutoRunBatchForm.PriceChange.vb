' Applies reserved selling-price changes for a target date and, when a setting allows, the
' matching price-evaluation stock adjustments; it also builds in-memory tables that total detail
' rows per store and product. The target date comes from the run mode: the screen's From date, the
' day after it, or, in the 18:00 mode, today before noon and tomorrow from noon on. Reserved
' changes are fetched into mdtbBAIHN, and each row updates the product, sends the product file and
' writes a last-purchase record inside one Oracle transaction, which is committed only when every
' row succeeds. The stock-evaluation pass fetches slips into mdtbBHNZAIHYO, applies them in turn,
' stops at the first failure and then runs the transfer rebuild. The schema builders define the
' key columns that Rows.Find and the later fill code depend on.
Partial Public Class AutoRunBatchForm
    Inherits Form

    '予約売価変更処理

    '予約売価変更処理

    'ラベル位置・テキストボックス（カラー）
    Private Const C_カラーF As Integer = 33
    Private Const C_カラーT As Integer = 34

#Region "gdtbLastSiire 設定"
    ''' <summary>
    ''' Defines the last-purchase table: a composite primary key of store (TENPO) and JAN, then
    ''' supplier, cost and price columns with no suffix and with suffixes 1 and 2, plus an _O set.
    ''' Every column defaults to 0, so new rows never hold DBNull. Clear only removes rows, so a
    ''' second call on the same table throws when Columns.Add meets a name that already exists.
    ''' </summary>
    Private Sub subLastSiire_Set()
        Dim ColsPk(1) As DataColumn

        gdtbLastSiire.Clear()
        ColsPk(0) = gdtbLastSiire.Columns.Add("TENPO", GetType(Integer))
        ColsPk(1) = gdtbLastSiire.Columns.Add("JAN", GetType(Long))
        gdtbLastSiire.PrimaryKey = ColsPk
        gdtbLastSiire.Columns("TENPO").DefaultValue = 0
        gdtbLastSiire.Columns("JAN").DefaultValue = 0

        gdtbLastSiire.Columns.Add("SIIRE", GetType(Integer))
        gdtbLastSiire.Columns.Add("DKIN", GetType(Decimal))
        gdtbLastSiire.Columns.Add("DKINS", GetType(Decimal))
        gdtbLastSiire.Columns.Add("UKIN", GetType(Decimal))
        gdtbLastSiire.Columns.Add("UKINS", GetType(Decimal))

        gdtbLastSiire.Columns.Add("SIIRE1", GetType(Integer))
        gdtbLastSiire.Columns.Add("DKIN1", GetType(Decimal))
        gdtbLastSiire.Columns.Add("DKINS1", GetType(Decimal))
        gdtbLastSiire.Columns.Add("UKIN1", GetType(Decimal))
        gdtbLastSiire.Columns.Add("UKINS1", GetType(Decimal))

        gdtbLastSiire.Columns.Add("SIIRE2", GetType(Integer))
        gdtbLastSiire.Columns.Add("DKIN2", GetType(Decimal))
        gdtbLastSiire.Columns.Add("DKINS2", GetType(Decimal))
        gdtbLastSiire.Columns.Add("UKIN2", GetType(Decimal))
        gdtbLastSiire.Columns.Add("UKINS2", GetType(Decimal))
        gdtbLastSiire.Columns("SIIRE").DefaultValue = 0
        gdtbLastSiire.Columns("DKIN").DefaultValue = 0
        gdtbLastSiire.Columns("DKINS").DefaultValue = 0
        gdtbLastSiire.Columns("UKIN").DefaultValue = 0
        gdtbLastSiire.Columns("UKINS").DefaultValue = 0
        gdtbLastSiire.Columns("SIIRE1").DefaultValue = 0
        gdtbLastSiire.Columns("DKIN1").DefaultValue = 0
        gdtbLastSiire.Columns("DKINS1").DefaultValue = 0
        gdtbLastSiire.Columns("UKIN1").DefaultValue = 0
        gdtbLastSiire.Columns("UKINS1").DefaultValue = 0
        gdtbLastSiire.Columns("SIIRE2").DefaultValue = 0
        gdtbLastSiire.Columns("DKIN2").DefaultValue = 0
        gdtbLastSiire.Columns("DKINS2").DefaultValue = 0
        gdtbLastSiire.Columns("UKIN2").DefaultValue = 0
        gdtbLastSiire.Columns("UKINS2").DefaultValue = 0

        gdtbLastSiire.Columns.Add("SIIRE_O", GetType(Integer))
        gdtbLastSiire.Columns.Add("DKIN_O", GetType(Decimal))
        gdtbLastSiire.Columns.Add("DKINS_O", GetType(Decimal))
        gdtbLastSiire.Columns("SIIRE_O").DefaultValue = 0
        gdtbLastSiire.Columns("DKIN_O").DefaultValue = 0
        gdtbLastSiire.Columns("DKINS_O").DefaultValue = 0

    End Sub
#End Region

#Region "商品売変 T"
    ''' <summary>
    ''' Defines mdtbBAIHN, the buffer for reserved price changes, keyed by store, code and JAN.
    ''' Fnc予約売価変更処理 reads TENPO, JAN, UKINS, UKIN, DKINS and DKIN from its rows, and there a cost of
    ''' 0 means the cost is left out of the update.
    ''' </summary>
    Private Sub subdtbBAIHN_Set()
        Dim ColsPk(2) As DataColumn

        mdtbBAIHN.Clear()
        ColsPk(0) = mdtbBAIHN.Columns.Add("TENPO", GetType(Integer))
        ColsPk(1) = mdtbBAIHN.Columns.Add("CD", GetType(Integer))
        ColsPk(2) = mdtbBAIHN.Columns.Add("JAN", GetType(Long))
        mdtbBAIHN.PrimaryKey = ColsPk
        mdtbBAIHN.Columns("TENPO").DefaultValue = 0
        mdtbBAIHN.Columns("CD").DefaultValue = 0
        mdtbBAIHN.Columns("JAN").DefaultValue = 0

        mdtbBAIHN.Columns.Add("UKINS", GetType(Decimal))
        mdtbBAIHN.Columns.Add("UKIN", GetType(Decimal))
        mdtbBAIHN.Columns.Add("DKINS", GetType(Decimal))
        mdtbBAIHN.Columns.Add("DKIN", GetType(Decimal))

        mdtbBAIHN.Columns("UKINS").DefaultValue = 0
        mdtbBAIHN.Columns("UKIN").DefaultValue = 0
        mdtbBAIHN.Columns("DKINS").DefaultValue = 0
        mdtbBAIHN.Columns("DKIN").DefaultValue = 0

    End Sub
#End Region

#Region "gdtbBumon_Genka 設定"
    ''' <summary>
    ''' Defines the per-department totals table keyed by BUMON. Count, cost total and price total
    ''' default to 0, so amounts can be added to a new row without a DBNull check.
    ''' </summary>
    Private Sub subgdtbBumon_Genka_Set()
        Dim ColsPk(0) As DataColumn

        gdtbBumon_Genka.Clear()
        ColsPk(0) = gdtbBumon_Genka.Columns.Add("BUMON", GetType(Integer))
        gdtbBumon_Genka.PrimaryKey = ColsPk
        gdtbBumon_Genka.Columns("BUMON").DefaultValue = 0

        gdtbBumon_Genka.Columns.Add("KOSU", GetType(Decimal))
        gdtbBumon_Genka.Columns.Add("DKEI", GetType(Decimal))
        gdtbBumon_Genka.Columns.Add("UKEI", GetType(Decimal))
        gdtbBumon_Genka.Columns("KOSU").DefaultValue = 0
        gdtbBumon_Genka.Columns("DKEI").DefaultValue = 0
        gdtbBumon_Genka.Columns("UKEI").DefaultValue = 0

    End Sub
#End Region

#Region "dtbData_To_dtbBumon_New_Genka 処理"
    ''' <summary>
    ''' Feeds every row of gFrm集計明細.gudtOutTable_1 into the gdtbMain totals and advances the
    ''' progress bar at each row. The bar maximum is Count - 1, so the last index fills it; with an
    ''' empty table the maximum is -1 and the loop body never runs.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori()

        Dim dROW As DataRow
        Dim Cnt As Integer

        With gFrm集計明細

            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = .gudtOutTable_1.Rows.Count - 1

            '作業TBLをMpr作業TBLへセットする処理
            For Cnt = 0 To .gudtOutTable_1.Rows.Count - 1
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = Cnt
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー)

                dROW = .gudtOutTable_1.Rows(Cnt)
                subRowData_Syori(dROW)

            Next Cnt

        End With

    End Sub
#End Region

#Region "RowData_Syori 処理"
    ''' <summary>
    ''' Adds one detail row into gdtbMain under the key (GTENPO, GSYOHN): the key is inserted the
    ''' first time it is seen and added to afterwards. gdtbMain needs a two-column primary key,
    ''' because Rows.Find is given a two-element key.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal dROW As DataRow)
        Dim FindRow As DataRow
        Dim KeyTenpo As Integer
        Dim KeyCd As Long
        Dim FindKey(1) As Object

        KeyTenpo = dROW("GTENPO")
        KeyCd = dROW("GSYOHN")

        FindKey(0) = KeyTenpo
        FindKey(1) = KeyCd
        FindRow = gdtbMain.Rows.Find(FindKey)
        If FindRow Is Nothing Then
            subMain_Insert(KeyTenpo, KeyCd, dROW)
        Else
            subMain_Update(FindRow, dROW)
        End If

        '商品テーブルロック解除チェック
        If gintSyohnTenpoLock <> 0 AndAlso gintSyohnTenpoLock_Zaiko = 1 Then
            KeyTenpo = 0
            KeyCd = dROW("GSYOHN")

            FindKey(0) = KeyTenpo
            FindKey(1) = KeyCd
            FindRow = gdtbMain.Rows.Find(FindKey)
            If FindRow Is Nothing Then
                subMain_Insert(KeyTenpo, KeyCd, dROW)
            Else
                subMain_Update(FindRow, dROW)
            End If
        End If

    End Sub
#End Region

#Region "gdtbMain Insert"
    ''' <summary>
    ''' Creates the gdtbMain row for a new key. FLAG is True only when the detail row's ExistsSyohn
    ''' is exactly 1.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intTenpo As Integer, ByVal lngCD As Long, ByVal drow As DataRow)
        Dim Newrow As DataRow

        Newrow = gdtbMain.NewRow
        Newrow("TENPO") = intTenpo
        Newrow("CD") = lngCD
        Newrow("FLAG") = (CInt(drow("ExistsSyohn")) = 1)

        ' The totals are added while the row is still detached. ZKOSU, ZDKEI and ZUKEI must
        ' therefore already hold numbers from their column defaults, because CDec of DBNull
        ' throws.
        Call subMain_Update(Newrow, drow)

        gdtbMain.Rows.Add(Newrow)

    End Sub
#End Region

#Region "gdtbMain Update"
    ''' <summary>
    ''' Adds the detail row's TOT1 count, cost total and price total to the running Z totals.
    ''' Repeated calls for the same key keep accumulating; for example, ZKOSU 4 plus TOT1_KOSU 2
    ''' gives 6.
    ''' </summary>
    Private Sub subMain_Update(ByVal Findrow As DataRow, ByVal drow As DataRow)

        Findrow("ZKOSU") = CDec(Findrow("ZKOSU")) + CDec(drow("TOT1_KOSU"))
        Findrow("ZDKEI") = CDec(Findrow("ZDKEI")) + CDec(drow("TOT1_DKEI"))
        Findrow("ZUKEI") = CDec(Findrow("ZUKEI")) + CDec(drow("TOT1_UKEI"))

    End Sub
#End Region

#Region "gdtbMainSub Insert"
    ''' <summary>
    ''' Follows the same pattern as subMain_Insert but targets gdtbMainSub. Here FLAG comes from a
    ''' product lookup instead of from the detail row.
    ''' </summary>
    Private Sub subMainSub_Insert(ByVal intTenpo As Integer, ByVal lngCD As Long, ByVal drow As DataRow)
        Dim Newrow As DataRow

        Newrow = gdtbMainSub.NewRow
        Newrow("TENPO") = intTenpo
        Newrow("CD") = lngCD

        With gobjSyohn
            ' The lookup runs with mintSyohnTenpoLock forced to 0. Afterwards the lock is set to 1
            ' whatever it held before, so later users of gobjSyohn see 1.
            .mintSyohnTenpoLock = 0
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = lngCD
            Newrow("FLAG") = .fncSyohn_Check()
            .mintSyohnTenpoLock = 1
        End With

        Call subMainsub_Update(Newrow, drow)

        gdtbMainSub.Rows.Add(Newrow)

    End Sub
#End Region

#Region "gdtbMainSub Update"
    ''' <summary>
    ''' Performs the same accumulation as subMain_Update, applied to a gdtbMainSub row.
    ''' </summary>
    Private Sub subMainsub_Update(ByVal Findrow As DataRow, ByVal drow As DataRow)

        Findrow("ZKOSU") = CDec(Findrow("ZKOSU")) + CDec(drow("TOT1_KOSU"))
        Findrow("ZDKEI") = CDec(Findrow("ZDKEI")) + CDec(drow("TOT1_DKEI"))
        Findrow("ZUKEI") = CDec(Findrow("ZUKEI")) + CDec(drow("TOT1_UKEI"))

    End Sub
#End Region

#Region "予約売価変更処理"
    'TrnDenpoTable
    '              Field    MASK   Index
    'mintKAISYA       ;INTEGER ;#####000  ;0
    'mintTENPO        ;INTEGER ;#####000  ;1
    'mlngJAN          ;LONG    ;###########0  ;2
    'mintMonth        ;INTEGER ;####00  ;3
    'mintWeek         ;INTEGER ;####00  ;4
    'mintR_Month      ;INTEGER ;####00  ;5
    'mintR_Week       ;INTEGER ;####00  ;6
    'mintLastsale     ;INTEGER ;00  ;9
    ' 前回売上年月日
    'mintDDATE        ;INTEGER ;########  ;8

    '　INSERT項目
    'mintTNMTNO       ;INTEGER ;#####000  ;9
    'mstrPGMID        ;STRING  ;XXXXXXXXXX  ;10
    'mintKosDate      ;INTEGER ;########  ;11
    'mintKosTime      ;INTEGER ;####00  ;12
    Private Function Fnc予約売価変更処理() As Boolean
        ' Starts as True. Any failing step in the row loop sets it to False, and that value
        ' decides between commit and rollback below.
        Fnc予約売価変更処理 = True

        Dim dtmSTKDATE As Date
        Dim dtmNow As Date
        Dim dwkdate As Date

        Dim lngCnt As Integer
        Dim trnOracle As Oracle.DataAccess.Client.OracleTransaction
        Dim dROW As DataRow
        Dim strSQL As String

        ' Converts the screen text implicitly, so text that is not a valid date throws here before
        ' any work starts.
        dtmSTKDATE = gFrmプリント範囲.txt日付From.Text

        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = "予約売価変更処理"
            .CntHP.mcntHP_Disp()
        End With

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ取得中です。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Chooses mintGetDate as yyyyMMdd. Normal and 06:00 modes use the From date with its
        ' slashes removed, and 通常Exe mode uses the day after the From date. The 18:00 mode uses
        ' today if the clock reads before 12:00 and tomorrow otherwise; a run at 18:05 compares
        ' 1805 with 1200 and takes tomorrow.
        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._06時実行
                mintGetDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._通常Exe
                dwkdate = dtmSTKDATE.AddDays(1)
                mintGetDate = Format(dwkdate, "yyyyMMdd")
            Case AutoMode._18時実行
                dtmNow = Now
                If Format(dtmNow, "HHmm") < 1200 Then
                    '00:00～11:59まで
                    mintGetDate = Format(dtmNow, "yyyyMMdd")
                Else
                    '12:00～23:59まで
                    mintGetDate = Format(dtmNow.AddDays(1), "yyyyMMdd")
                End If
        End Select

        ' Clears mdtbBAIHN first so rows from an earlier run are not applied again. The row count
        ' after the fetch decides whether any update happens.
        mdtbBAIHN.Clear()
        Call Sub予約売価所得()

        mintYoyaku_Co = mdtbBAIHN.Rows.Count

        If mintYoyaku_Co = 0 Then
            With gobjCommDB
                .psbログ出力(gstrPGMID & ",予約売価変更処理処理対象なし " & ",対象日付 : " & Format(mintGetDate, "00000") & ",担当者 : " & Format(CLng(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "#0"))
            End With
        Else
            With gobjSyohn

                ' Opens one transaction for all rows and hands it to both gobjSyohn and
                ' gobjLastSiire. The product updates and the last-purchase writes therefore commit
                ' or roll back together.
                trnOracle = mcnnMate.BeginTransaction
                .mtrnOracle = trnOracle

                gobjLastSiire.mtrnOracle = trnOracle

                ' Resets all 81 update flags once, before the loop. Inside the loop only flags 33
                ' to 36 are set.
                For lngCnt = 0 To 80
                    .mbln有効(lngCnt) = False
                Next

                For lngCnt = 0 To mintYoyaku_Co - 1
                    dROW = mdtbBAIHN.Rows(lngCnt)

                    .sub商品_Clear_All()
                    .mudtSYOHN(0).mintKAISYA = gintIni会社
                    .mudtSYOHN(0).mintTENPO = dROW("TENPO")
                    .mudtSYOHN(0).mlngCD = dROW("JAN")
                    .mudtSYOHN(0).mintTNMTNO = gintIni端末
                    .mudtSYOHN(0).mstrPGMID = gstrPGMID

                    ' Always marks the selling prices for update. Cost flags 35 and 36 are set
                    ' explicitly on both branches because the flag array is not reset for each
                    ' row, so a True left by the previous row would otherwise carry over. A
                    ' reserved cost of 0 leaves its flag False and its value unset.
                    .mbln有効(33) = True    'UKINS
                    .mbln有効(34) = True    'UKIN
                    .mudtSYOHN(0).mdecUKINS = dROW("UKINS")
                    .mudtSYOHN(0).mdecUKIN = dROW("UKIN")
                    If dROW("DKINS") = 0 Then
                        .mbln有効(35) = False
                    Else
                        .mbln有効(35) = True
                        .mudtSYOHN(0).mdecDKINS = dROW("DKINS")
                    End If
                    If dROW("DKIN") = 0 Then
                        .mbln有効(36) = False
                    Else
                        .mbln有効(36) = True
                        .mudtSYOHN(0).mdecDKIN = dROW("DKIN")
                    End If

                    strSQL = ""
                    ' Builds the update SQL from the flagged fields, runs it and then sends the
                    ' product file. The first failure here, or in the last-purchase write, ends
                    ' the loop, and no later row is processed.
                    Call .subSYOHN_UpDate_SQL(strSQL)
                    If .FncSQL_write_Exec_No(strSQL) = False Then
                        Fnc予約売価変更処理 = False
                        Exit For
                    End If
                    If .Fnc送信商品ファイル処理(1) = False Then
                        Fnc予約売価変更処理 = False
                        Exit For
                    End If

                    ' Writes the last-purchase record after this row's product update, so the
                    ' product values it copies are fetched after that update.
                    If Fnc予約売価_To_LastSiire(dROW) = False Then
                        Fnc予約売価変更処理 = False
                        Exit For
                    End If
                Next lngCnt

            End With

            ' Commits only if every row succeeded. Otherwise all database work done under this
            ' transaction is rolled back, for the earlier rows as well.
            If Fnc予約売価変更処理 = True Then
                Call trnOracle.Commit()
                With gobjCommDB
                    .psbログ出力(gstrPGMID & ",予約売価変更処理処理 " & ",対象日付 : " & Format(mintGetDate, "00000000") & ",担当者 : " & Format(CLng(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "#0") & ",更新件数 : " & Format(mintYoyaku_Co, "#######0"))
                End With
            Else
                Call trnOracle.Rollback()
            End If
        End If

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "予約売価変更処理終了しました。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

    End Function
#End Region

#Region "予約売価所得"
    ''' <summary>
    ''' Fills mdtbBAIHN through gobjBaihn for the configured company and mintGetDate, which the
    ''' caller must set before this call. The caller clears the table first.
    ''' </summary>
    Private Sub Sub予約売価所得()
        With gobjBaihn
            .mintKaisya = gintIni会社

            Call .Fnc売変適用取得(mdtbBAIHN, 0, 99999, mintGetDate, 0, 999)
        End With
    End Sub
#End Region

#Region "予約売価_To_LastSiire"
    ''' <summary>
    ''' Copies the product's current supplier, costs and prices into gobjLastSiire, dated
    ''' mintGetDate and stamped with the current date and time, terminal and program ID, and returns
    ''' the result of the write. If the product cannot be read it returns False, which makes the
    ''' caller roll back the whole batch.
    ''' </summary>
    Private Function Fnc予約売価_To_LastSiire(ByVal Row As DataRow) As Boolean
        Fnc予約売価_To_LastSiire = True

        With gobjLastSiire

            ' Clears the same gobjSyohn buffer the caller just used for the update, so the caller
            ' must have finished with that buffer before calling here.
            gobjSyohn.sub商品_Clear_All()
            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSyohn.mudtSYOHN(0).mintTENPO = Row("TENPO")
            gobjSyohn.mudtSYOHN(0).mlngCD = Row("JAN")

            If gobjSyohn.fnc商品_get() = True Then
                .mintKAISYA = gintIni会社
                .mintTENPO = Row("TENPO")
                .mlngJAN = Row("JAN")

                .mintLDATE = mintGetDate
                .mintSIIRE = gobjSyohn.mudtSYOHN(0).mintSIIRE
                .mdecDKIN = gobjSyohn.mudtSYOHN(0).mdecDKIN
                .mdecDKINS = gobjSyohn.mudtSYOHN(0).mdecDKINS
                .mdecUKIN = gobjSyohn.mudtSYOHN(0).mdecUKIN
                .mdecUKINS = gobjSyohn.mudtSYOHN(0).mdecUKINS

                .mintKosDate = Format(Now, "yyyyMMdd")
                .mintKosTime = Format(Now, "HHmmss")
                .mintTNMTNO = gintIni端末
                .mstrPGMID = gstrPGMID
                Fnc予約売価_To_LastSiire = .Fnc最終仕入書込み()
            Else
                Fnc予約売価_To_LastSiire = False
            End If
        End With

    End Function
#End Region

#Region "在庫評価_処理"
    'TrnBHNZAIHYOTable
    '            Field    MASK   Index
    'mintKAISYA       ;INTEGER ;#####000  ;0
    'mintTENPO        ;INTEGER ;#####000  ;1
    'mlngJAN          ;LONG    ;###########0  ;2
    'mintZENGET       ;INTEGER ;########  ;3

    '　INSERT項目
    'mintTNMTNO       ;INTEGER ;#####000  ;11
    'mstrPGMID        ;STRING  ;XXXXXXXXXX  ;12
    'mintKosDate      ;INTEGER ;########  ;13
    'mintKosTime      ;INTEGER ;####00  ;14

    Private Function Fnc予約売価変更_売価在庫評価処理() As Boolean
        ' Stays True when the setting is off, because the check below exits without changing it.
        ' It also stays True when there are no target rows, and in that case the rebuild still
        ' runs.
        Fnc予約売価変更_売価在庫評価処理 = True

        Dim dtmSTKDATE As Date
        Dim dtmNow As Date
        Dim dwkdate As Date

        Dim dROW As DataRow
        Dim intCnt As Integer

        dtmSTKDATE = gFrmプリント範囲.txt日付From.Text

        '売価在庫評価処理
        If fncBAIHEN_ZAIHYO_CHECK() = False Then Exit Function

        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = "予約売価変更_売価在庫評価処理"
            .CntHP.mcntHP_Disp()
        End With

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ取得中です。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Uses the same date choice as Fnc予約売価変更処理 but stores it in mintBHNZAIHYO_GetDate. That
        ' date serves as both the base date and the start date for every slip.
        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._06時実行
                mintBHNZAIHYO_GetDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._通常Exe
                dwkdate = dtmSTKDATE.AddDays(1)
                mintBHNZAIHYO_GetDate = Format(dwkdate, "yyyyMMdd")
            Case AutoMode._18時実行
                dtmNow = Now
                If Format(dtmNow, "HHmm") < 1200 Then
                    '00:00～11:59まで
                    mintBHNZAIHYO_GetDate = Format(dtmNow, "yyyyMMdd")
                Else
                    '12:00～23:59まで
                    mintBHNZAIHYO_GetDate = Format(dtmNow.AddDays(1), "yyyyMMdd")
                End If
        End Select

        mdtbBHNZAIHYO.Clear()
        Call SubBHNZAIHYO_予約売価所得()

        mintBHNZAIHYO_Yoyaku_Co = mdtbBHNZAIHYO.Rows.Count

        If mintBHNZAIHYO_Yoyaku_Co = 0 Then
            With gobjCommDB
                .psbログ出力(gstrPGMID & ",売価在庫評価_予約売価変更処理対象なし " & ",対象日付 : " & Format(mintBHNZAIHYO_GetDate, "00000") & ",担当者 : " & Format(CLng(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "#0"))
            End With
        Else
            With gobjBHNZAIHYO
                ' Applies each fetched slip by store and slip number and logs each result. The
                ' first failure ends the loop and leaves the result False, which skips the rebuild
                ' below. This method opens no transaction, so slips applied before a failure are
                ' not undone here.
                For intCnt = 0 To mintBHNZAIHYO_Yoyaku_Co - 1
                    dROW = mdtbBHNZAIHYO.Rows(intCnt)

                    .mblnAutoRun = True
                    .mintKIJUNBI = mintBHNZAIHYO_GetDate
                    .mintKaisya = gintIni会社
                    .mintTENPO = dROW("TENPO")
                    .mintSTRDATE = mintBHNZAIHYO_GetDate
                    .mintDENP = dROW("DENP")
                    .mlngTANTO = 0
                    .mintTNMTNO = gintIni端末
                    .mstrPGMID = gstrPGMID
                    Fnc予約売価変更_売価在庫評価処理 = .FncBaihen_Tekiyo()
                    If Fnc予約売価変更_売価在庫評価処理 = True Then
                        gobjCommDB.psbログ出力(gstrPGMID & ",売価在庫評価_予約売価変更処理 正常終了" & ",対象日付 : " & Format(.mintSTRDATE, "00000000") & ",店舗コード : " & Format(.mintTENPO, "00000000") & ",伝票番号 : " & Format(.mintDENP, "00000000"))
                    Else
                        gobjCommDB.psbログ出力(gstrPGMID & ",売価在庫評価_予約売価変更処理 異常終了" & ",対象日付 : " & Format(.mintSTRDATE, "00000000") & ",店舗コード : " & Format(.mintTENPO, "00000000") & ",伝票番号 : " & Format(.mintDENP, "00000000"))
                        Exit For
                    End If
                Next
            End With
        End If

        ' Runs the rebuild only after all slips succeed, and its own result becomes the method's
        ' result.
        If Fnc予約売価変更_売価在庫評価処理 = True Then
            '売変移動TRN洗替処理
            With gobjBHNZAIHYO
                .mblnAutoRun = True
                .mintKIJUNBI = mintBHNZAIHYO_GetDate
                .mintKaisya = gintIni会社
                Fnc予約売価変更_売価在庫評価処理 = .Fnc売変移動TRN洗替(0, 99999)
                gobjCommDB.psbログ出力(gstrPGMID & ",売価在庫評価_売変移動TRN洗替 正常終了")
            End With
        End If

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "予約売価変更_売価在庫評価処理終了しました。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

    End Function
#End Region

#Region "BAIHEN_ZAIHYO_CHECK"
    ''' <summary>
    ''' Reads the other-name master entry with main key 999 and sub key 146. Returns False when the
    ''' entry is missing or its VALUE1 is 0, and True otherwise.
    ''' </summary>
    Private Function fncBAIHEN_ZAIHYO_CHECK() As Boolean
        fncBAIHEN_ZAIHYO_CHECK = True

        Dim intChk As Integer = 0

        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 146 '補正書自動作成
            If .fncその他名_get = True Then
                intChk = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        If intChk = 0 Then
            '『補正書自動作成』が作成しない設定の場合、"False"を返す
            fncBAIHEN_ZAIHYO_CHECK = False
            Exit Function
        End If

        fncBAIHEN_ZAIHYO_CHECK = True

    End Function
#End Region

#Region "売価在庫評価_予約売価所得"
    ''' <summary>
    ''' Fills mdtbBHNZAIHYO for the company and mintBHNZAIHYO_GetDate. The caller clears the table
    ''' first and reads TENPO and DENP from each row.
    ''' </summary>
    Private Sub SubBHNZAIHYO_予約売価所得()
        With gobjBHNZAIHYO
            .mintKaisya = gintIni会社

            Call .Fnc売変適用取得(mdtbBHNZAIHYO, 0, 99999, mintBHNZAIHYO_GetDate)
        End With
    End Sub
#End Region

End Class
