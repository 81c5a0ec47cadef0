' Runs three batch cost steps for the auto-run form: copying last-purchase prices into the product
' master, launching the moving-average cost dialog, and building department cost ratios. For the
' ratios, Fnc部門原価率_Main derives a date range from the run mode, and Fnc部門データ取得 clears
' gdtbBumon_Genka and fills it through the gFrm集計明細 aggregation dialog, one path per gintINI部門原価率
' value. Per-row helpers sum KOSU/DKEI/UKEI by department, and Fnc部門原価率設定 writes one ratio per
' department. Both update paths run on one transaction begun on mcnnMate and handed to the worker
' object's mtrnOracle, so any failed row rolls back the whole batch. Status text and the progress
' bar go to gFrmプリント範囲.CntFP.
Imports Oracle.DataAccess.Client

Partial Public Class AutoRunBatchForm
    Inherits Form

    'ラベル位置・テキストボックス（品番～年月日４）
    Private Const C_サイズF As Integer = 35
    ''' <summary>
    ''' Each ...F constant is one less than its ...T partner (35/36, 41/42, 43/44, 45/46).
    ''' </summary>
    Private Const C_年月日２F As Integer = 41
    Private Const C_年月日３F As Integer = 43
    Private Const C_年月日４F As Integer = 45
    Private Const C_品番T As Integer = 32
    Private Const C_サイズT As Integer = 36
    Private Const C_年月日２T As Integer = 42
    Private Const C_年月日３T As Integer = 44
    Private Const C_年月日４T As Integer = 46

    ''' <summary>
    ''' Writes each row of gdtbLastSiire into the product master through gobjSyohn, all inside one
    ''' transaction. It returns False and rolls everything back on the first failed write. An empty
    ''' table returns True at once, before any transaction is begun and before the finished message
    ''' at the end is shown.
    ''' </summary>
    Private Function Fnc最終仕入_To_Syohn() As Boolean '最終仕入処理(sub商品マスタ）

        Fnc最終仕入_To_Syohn = True     'ReturnCode初期化
        Dim intCNT As Integer

        With gdtbLastSiire
            If .Rows.Count = 0 Then Exit Function

            Dim intUpdCNT As Integer = 0
            Dim trnOracle As OracleTransaction
            With gobjSyohn
                Dim drowSET As DataRow
                Dim strSQL As String

                ' The transaction is stored on gobjSyohn so that every SQL statement it executes
                ' below, including the history insert, commits or rolls back together.
                trnOracle = mcnnMate.BeginTransaction
                .mtrnOracle = trnOracle

                For intCNT = 0 To gdtbLastSiire.Rows.Count - 1
                    drowSET = gdtbLastSiire.Rows(intCNT)
                    ' The clear runs first so that values and flags from the previous row cannot
                    ' carry into this one.
                    .sub商品_Clear_All()

                    .mudtSYOHN(0).mintKAISYA = gintIni会社
                    .mudtSYOHN(0).mintTENPO = drowSET("TENPO")
                    .mudtSYOHN(0).mlngCD = drowSET("JAN")
                    .mudtSYOHN(0).mintTNMTNO = gintIni端末
                    .mudtSYOHN(0).mstrPGMID = gstrPGMID

                    ' The thirteen flags set here match the thirteen fields copied from the row
                    ' just below.
                    .mbln有効(32) = True    'SIIRE
                    .mbln有効(35) = True    'DKINS
                    .mbln有効(36) = True    'DKIN
                    .mbln有効(41) = True    'SIIRE1
                    .mbln有効(42) = True    'DKIN1
                    .mbln有効(43) = True    'DKINS1
                    .mbln有効(44) = True    'UKIN1
                    .mbln有効(45) = True    'UKINS1
                    .mbln有効(46) = True    'SIIRE2
                    .mbln有効(47) = True    'DKIN2
                    .mbln有効(48) = True    'DKINS2
                    .mbln有効(49) = True    'UKIN2
                    .mbln有効(50) = True    'UKINS2

                    .mudtSYOHN(0).mintSIIRE = drowSET("SIIRE")
                    .mudtSYOHN(0).mdecDKIN = drowSET("DKIN")
                    .mudtSYOHN(0).mdecDKINS = drowSET("DKINS")
                    .mudtSYOHN(0).mintSIIRE1 = drowSET("SIIRE1")
                    .mudtSYOHN(0).mdecDKIN1 = drowSET("DKIN1")
                    .mudtSYOHN(0).mdecDKINS1 = drowSET("DKINS1")
                    .mudtSYOHN(0).mdecUKIN1 = drowSET("UKIN1")
                    .mudtSYOHN(0).mdecUKINS1 = drowSET("UKINS1")
                    .mudtSYOHN(0).mintSIIRE2 = drowSET("SIIRE2")
                    .mudtSYOHN(0).mdecDKIN2 = drowSET("DKIN2")
                    .mudtSYOHN(0).mdecDKINS2 = drowSET("DKINS2")
                    .mudtSYOHN(0).mdecUKIN2 = drowSET("UKIN2")
                    .mudtSYOHN(0).mdecUKINS2 = drowSET("UKINS2")

                    ' Type 0 updates every row unconditionally and writes no send file or history.
                    ' Any other type updates only changed rows, then runs the send-file step and
                    ' optionally writes a history record.
                    If gint最終仕入_Type = 0 Then
                        strSQL = ""
                        .subSYOHN_UpDate_SQL(strSQL)
                        If .FncSQL_write_Exec_No(strSQL) = False Then
                            '異常終了
                            Fnc最終仕入_To_Syohn = False
                            Exit For
                        Else
                            intUpdCNT += 1
                        End If
                    Else
                        ' The row is skipped when SIIRE, DKIN and DKINS all equal their _O
                        ' counterparts, so unchanged rows are neither written nor counted in
                        ' intUpdCNT. The other copied fields are not compared.
                        If drowSET("SIIRE") = drowSET("SIIRE_O") And
                                drowSET("DKIN") = drowSET("DKIN_O") And
                                drowSET("DKINS") = drowSET("DKINS_O") Then Continue For
                        strSQL = ""
                        .subSYOHN_UpDate_SQL(strSQL)
                        If .FncSQL_write_Exec_No(strSQL) Then
                            intUpdCNT += 1
                            ' A False result from the send-file step aborts the loop just like a
                            ' failed update, so the already executed update is rolled back too.
                            If .Fnc送信商品ファイル処理(1) Then
                                If gintInI商品変更履歴 = 1 Then
                                    With gobjsyohnPR
                                        .mintKAISYA = gintIni会社
                                        .mintTENPO = drowSET("TENPO")
                                        .mlngCD = drowSET("JAN")
                                        .mintPR_MODE = 2        '最終仕入更新
                                        ' Date and time are stored as integers built from format
                                        ' strings, for example 14:05:09 becomes 140509.
                                        .mintPR_DATE = CInt(Format(Now, "yyyyMMdd"))
                                        .mintPR_TIME = CInt(Format(Now, "HHmmss"))
                                        .mintPR_TNMTNO = gintIni端末
                                        .mlngPR_TANTO = gFrmプリント範囲.CntHP.mcntHP_NAME(8)
                                        .mstrPR_PGMID = gstrPGMID

                                        strSQL = ""
                                        .subSYOHN_To_SYOHNPR_SQL(strSQL)
                                        If .FncSQL_write_Exec_No(strSQL) Then
                                        Else
                                            '異常終了
                                            Fnc最終仕入_To_Syohn = False
                                            Exit For
                                        End If
                                    End With
                                End If
                            Else
                                '異常終了
                                Fnc最終仕入_To_Syohn = False
                                Exit For
                            End If
                        Else
                            '異常終了
                            Fnc最終仕入_To_Syohn = False
                            Exit For
                        End If
                    End If
                Next
            End With

            ' The log line is written only after a successful commit. The date fields use the
            ' "00000" pattern, which pads only shorter values, so eight-digit values print
            ' unchanged.
            If Fnc最終仕入_To_Syohn Then
                trnOracle.Commit()

                gobjCommDB.psbログ出力(gstrPGMID & ",最終仕入処理 ," &
                            "開始取得店舗 : " & Format(gobjLastSiire.minttenpo_S, "00000") & "," &
                            "終了取得店舗 : " & Format(gobjLastSiire.mintTenpo_E, "00000") & "," &
                            "開始範囲日付 : " & Format(gobjLastSiire.mintLDate_S, "00000") & "," &
                            "終了範囲日付 : " & Format(gobjLastSiire.mintLDate_E, "00000") & "," &
                            "担当者 : " & Format(CLng(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "#0") & "," &
                            "更新件数 : " & Format(intUpdCNT, "#######0"))
            Else
                trnOracle.Rollback()
            End If

        End With

        ' This message is shown whether the batch committed or rolled back.
        gFrmプリント範囲.CntFP.mcntFPstrMsg = "最終仕入終了しました。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

    End Function
    ''' <summary>
    ''' Works out the run date for the current auto mode and opens the moving-average cost dialog
    ''' modally with it. The function itself always returns True.
    ''' </summary>
    Private Function Fnc移動平均原価処理() As Boolean
        Dim dtRunDate As DateTime
        Dim intDATE As Integer
        Fnc移動平均原価処理 = True

        ' CDate throws if the entered From text is not a valid date, even in the 18時 mode, which
        ' never uses the result.
        dtRunDate = CDate(gFrmプリント範囲.txt日付From.Text)

        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._通常Exe
                ' The normal modes take the entered yyyy/MM/dd text and strip the slashes, so it
                ' converts to a yyyyMMdd integer.
                intDATE = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._06時実行
                dtRunDate = dtRunDate.AddDays(-1)
                intDATE = Format(dtRunDate, "yyyyMMdd")      '集計日付
            Case AutoMode._18時実行
                ' HHmm below 1200 means before noon: at 09:30 the value is 930, so yesterday is
                ' used. At 18:05 the value is 1805, so today is used. The entered date is ignored
                ' in this mode.
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    intDATE = Format(Now.AddDays(-1), "yyyyMMdd")
                Else
                    intDATE = Format(Now, "yyyyMMdd")      '集計日付
                End If
        End Select

        With gobj移動平均原価
            ' Both branches set the same value, so PblnAutoRun is True for every mode.
            If mintAutoMode = AutoMode._通常 Then
                .PblnAutoRun = True
            Else
                .PblnAutoRun = True
            End If
            .PintRunDate = intDATE
            .ShowDialog()
        End With

    End Function

    ''' <summary>
    ''' Builds department cost ratios for a period that ends on the mode-dependent end date and
    ''' starts gintINI部門原価率 months earlier. The log entry is written only when both the fetch and
    ''' the write succeed; the return value stays True either way.
    ''' </summary>
    Private Function Fnc部門原価率_Main() As Boolean

        Fnc部門原価率_Main = True

        Dim dtRunDate As Date = CDate(gFrmプリント範囲.txt日付From.Text)
        Dim intDate_E As Integer
        Dim intDate_S As Integer

        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = "部門原価率作成処理"
            .CntHP.mcntHP_Disp()
        End With

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ取得中です。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Same date rules as Fnc移動平均原価処理; any mode not listed leaves intDate_E at zero.
        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._通常Exe
                intDate_E = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._06時実行
                dtRunDate = dtRunDate.AddDays(-1)
                intDate_E = Format(dtRunDate, "yyyyMMdd")      '集計日付
            Case AutoMode._18時実行
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    intDate_E = Format(Now.AddDays(-1), "yyyyMMdd")
                Else
                    intDate_E = Format(Now, "yyyyMMdd")      '集計日付
                End If
        End Select

        ' The yyyyMMdd integer is formatted as "yyyy/MM/dd" text and implicitly converted back to
        ' a Date so months can be subtracted.
        dtRunDate = Format(intDate_E, "0000/00/00")
        ' With a setting of 3, an end date in month M gives a start on the same day of month M-3.
        ' For settings 91 and 92 this start date is computed but the fetch paths ignore it.
        dtRunDate = dtRunDate.AddMonths(gintINI部門原価率 * -1)
        intDate_S = Format(dtRunDate, "yyyyMMdd")

        gdtbMain.Clear()
        ' AndAlso skips the ratio write when the fetch fails, is cancelled or finds no rows.
        If Fnc部門データ取得(intDate_S, intDate_E) AndAlso Fnc部門原価率設定() Then
            gobjCommDB.psbログ出力(gstrPGMID & ",部門原価率作成処理 ," &
                        "開始範囲日付 : " & Format(intDate_S, "00000") & "," &
                        "終了範囲日付 : " & Format(intDate_E, "00000") & "," &
                        "担当者 : " & Format(CLng(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "#0"))
        End If

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "部門原価率作成終了しました。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

    End Function

    ''' <summary>
    ''' For each accumulated department row, stores DKEI/UKEI*100 as the cost ratio via gobjBUMON,
    ''' all within one transaction. An empty table runs no iterations and commits an empty
    ''' transaction, returning True.
    ''' </summary>
    Private Function Fnc部門原価率設定() As Boolean

        Fnc部門原価率設定 = True

        Dim dblKINGAKU As Decimal
        Dim dblKINGAKU_Z As Decimal
        Dim dblUKEI As Decimal
        Dim intBUMON As Integer
        Dim intCNT As Integer
        Dim intROW_CNT As Integer = gdtbBumon_Genka.Rows.Count - 1

        Dim trnOracle As OracleTransaction
        Dim drowSET As DataRow
        With gobjBUMON
            trnOracle = mcnnMate.BeginTransaction
            .mtrnOracle = trnOracle
            .gintSBumon_Send = gintSBumon_Send

            For intCNT = 0 To intROW_CNT
                drowSET = gdtbBumon_Genka.Rows(intCNT)

                intBUMON = drowSET("BUMON")
                dblKINGAKU = drowSET("DKEI")
                dblUKEI = drowSET("UKEI")

                .sub部門_Clear_All()

                .mudtBUMON(0).mintKAISYA = gintIni会社
                .mudtBUMON(0).mintCD = intBUMON

                ' A DKEI or UKEI below 1 gives a ratio of 0, which also guards against dividing by
                ' zero.
                If dblKINGAKU < 1 Or dblUKEI < 1 Then
                    .mudtBUMON(0).mdecGENKARITU = 0
                Else
                    ' Decimal arithmetic: DKEI 700 and UKEI 1000 give 70. DKEI 1200 and UKEI 1000
                    ' give 120, which the next line caps at 100.
                    dblKINGAKU_Z = (dblKINGAKU / dblUKEI) * 100

                    If dblKINGAKU_Z > 100 Then dblKINGAKU_Z = 100
                    .mudtBUMON(0).mdecGENKARITU = dblKINGAKU_Z
                End If

                .mudtBUMON(0).mintTNMTNO = gintIni端末
                .mudtBUMON(0).mstrPGMID = gstrPGMID

                If .Fnc原価率セット() = False Then
                    '異常終了
                    Fnc部門原価率設定 = False
                    Exit For
                End If
            Next
        End With

        ' A single failed Fnc原価率セット call rolls back the ratios of every department already
        ' processed.
        If Fnc部門原価率設定 Then trnOracle.Commit() Else trnOracle.Rollback()

    End Function

    ''' <summary>
    ''' Aggregates a single day (intDate_E to intDate_E) through the gFrm集計明細 dialog and adds its
    ''' TOT1_ totals to gdtbBumon_Genka. It returns False when the dialog is cancelled or returns no
    ''' rows, logging either case.
    ''' </summary>
    Private Function Fnc部門データ取得_91(ByVal intDate_E As Integer) As Boolean
        Fnc部門データ取得_91 = True

        With gFrm集計明細
            .subPara_new()
            ' The parameters are reset before being set, so settings from an earlier dialog run do
            ' not leak into this one.
            .gintDataTableNo = 1

            .gintBaraType = 1
            .gblnFrmDisp = True
            .gintTanaDate = 0
            .gPara基本(6).intGroup = 0

            .gPara基本(1).lngFrom = intDate_E
            .gPara基本(1).lngTo = intDate_E
            ' Unlike the _Else path, this one leaves blnWhereFlag False for the date parameter.
            .gPara基本(1).blnWhereFlag = False

            .gPara取得(1).blnGetFlag = True
            .gPara取得(1).intTotal41 = 1

            .gPara取得(7).blnGetFlag = True
            .gPara取得(7).intTotal41 = 1

            .gPara取得(8).blnGetFlag = True
            .gPara取得(8).intTotal41 = 1

            .gPara取得(9).blnGetFlag = True
            .gPara取得(9).intTotal41 = 1

            .gPara取得(10).blnGetFlag = True
            .gPara取得(10).intTotal41 = 1

            .gPara取得(41).blnGetFlag = True

            .gPara明細(1).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True

            ' The dialog runs modally, and its gblnCancel and gudtOutTable_1 results are read only
            ' after it closes.
            .ShowDialog()
            If .gblnCancel = False Then
                If .gudtOutTable_1.Rows.Count = 0 Then
                    gobjCommDB.psbログ出力(gstrPGMID & ",部門原価率処理 対象データありませんでした。")
                    Fnc部門データ取得_91 = False
                    Exit Function
                End If

                gFrmプリント範囲.CntFP.mcntFPstrMsg = "部門原価率データ集計中です。"
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                gFrmプリント範囲.CntFP.Refresh()

                subdtbData_To_gdtbBumon_Genka_Syori91()
            Else
                gobjCommDB.psbログ出力(gstrPGMID & ",部門原価率処理　中止されました。")
                Fnc部門データ取得_91 = False
            End If
        End With

    End Function

    ''' <summary>
    ''' Feeds each output row of the dialog to subRowData_Bumon_Genka91 while moving the progress
    ''' bar; the bar maximum is set to the last row index so the final row reaches it.
    ''' </summary>
    Private Sub subdtbData_To_gdtbBumon_Genka_Syori91()
        Dim intROW_CNT As Integer
        Dim intROW As Integer

        With gFrm集計明細
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = .gudtOutTable_1.Rows.Count - 1

            intROW_CNT = .gudtOutTable_1.Rows.Count

            For intROW = 0 To intROW_CNT - 1
                '個別処理
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intROW
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー)

                subRowData_Bumon_Genka91(.gudtOutTable_1.Rows(intROW))
            Next
        End With

    End Sub

    ''' <summary>
    ''' Merges one aggregated row into gdtbBumon_Genka keyed by department. Rows.Find needs a
    ''' primary key on that table, and CDec throws if a total column holds DBNull.
    ''' </summary>
    Private Sub subRowData_Bumon_Genka91(ByVal dROW As DataRow)
        Dim drowTemp As DataRow
        Dim args(0) As Object
        Dim intBUMON As Integer

        intBUMON = dROW("GBUMON")
        args(0) = intBUMON

        drowTemp = gdtbBumon_Genka.Rows.Find(args)

        ' The first row for a department creates the entry. Later rows add to it, so two GBUMON 5
        ' rows with TOT1_DKEI 300 and 200 give one row with DKEI 500.
        If drowTemp Is Nothing Then
            drowTemp = gdtbBumon_Genka.NewRow
            drowTemp("BUMON") = intBUMON
            drowTemp("KOSU") = CDec(dROW("TOT1_KOSU"))
            drowTemp("DKEI") = CDec(dROW("TOT1_DKEI"))
            drowTemp("UKEI") = CDec(dROW("TOT1_UKEI"))
            gdtbBumon_Genka.Rows.Add(drowTemp)
        Else
            drowTemp("KOSU") = CDec(drowTemp("KOSU")) + CDec(dROW("TOT1_KOSU"))
            drowTemp("DKEI") = CDec(drowTemp("DKEI")) + CDec(dROW("TOT1_DKEI"))
            drowTemp("UKEI") = CDec(drowTemp("UKEI")) + CDec(dROW("TOT1_UKEI"))
        End If

    End Sub

    ''' <summary>
    ''' Combines two fetches into gdtbBumon_Genka: the 91-style single-day totals for the day before
    ''' the period start reported by gobj日付管理, then the _Else-style purchase totals from that start
    ''' to intDate_E. The caller clears the table only once, so both results accumulate per
    ''' department; neither fetch clears it.
    ''' </summary>
    Private Function Fnc部門データ取得_92(ByVal intDate_E As Integer) As Boolean
        Fnc部門データ取得_92 = True

        Dim intDate_S As Integer
        Dim intDate_E_Z As Integer

        With gobj日付管理
            .mint期首 = gint期首
            .mint締日 = gint締日
            .mintStartDate = intDate_E
            .mintEndDate = intDate_E
            ' The range method runs before the year-month method, and mintStart年日付 is read only
            ' after both calls.
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()

            intDate_S = .mintStart年日付
            ' The start integer is turned into a date and moved back one day, so a start on the
            ' first of a month gives the last day of the previous month.
            intDate_E_Z = Format(CDate(Format(intDate_S, "0000/00/00")).AddDays(-1), "yyyyMMdd")
        End With

        ' If the first fetch fails or is cancelled, the second is not attempted.
        If Fnc部門データ取得_91(intDate_E_Z) = False Then Fnc部門データ取得_92 = False : Exit Function

        If Fnc部門データ取得_Else(intDate_S, intDate_E) = False Then Fnc部門データ取得_92 = False : Exit Function

    End Function

    ''' <summary>
    ''' Dispatches on gintINI部門原価率: 91 and 92 select the special paths, and any other value is
    ''' treated as a month count by the caller and uses the plain date range.
    ''' </summary>
    Private Function Fnc部門データ取得(ByVal intDate_S As Integer, ByVal intDate_E As Integer) As Boolean
        Fnc部門データ取得 = True
        ' Clearing here is the only reset of the accumulation table; the fetch helpers only add to
        ' it.
        gdtbBumon_Genka.Clear()

        Select Case gintINI部門原価率
            Case 91
                Fnc部門データ取得 = Fnc部門データ取得_91(intDate_E)
            Case 92
                Fnc部門データ取得 = Fnc部門データ取得_92(intDate_E)
            Case Else
                Fnc部門データ取得 = Fnc部門データ取得_Else(intDate_S, intDate_E)
        End Select

    End Function

    ''' <summary>
    ''' Aggregates the range intDate_S to intDate_E through the gFrm集計明細 dialog and sums the SIR_
    ''' columns per department into gdtbBumon_Genka. Cancellation and empty results are logged and
    ''' return False.
    ''' </summary>
    Private Function Fnc部門データ取得_Else(ByVal intDate_S As Integer, ByVal intDate_E As Integer) As Boolean

        Fnc部門データ取得_Else = True

        With gFrm集計明細
            .subPara_new()
            .gintDataTableNo = 1

            .gintBaraType = 1
            .gblnFrmDisp = True
            .gintTanaDate = 0
            .gPara基本(6).intGroup = 0

            .gPara基本(1).lngFrom = intDate_S
            .gPara基本(1).lngTo = intDate_E
            .gPara基本(1).blnWhereFlag = True

            .gPara取得(14).blnGetFlag = True

            .gPara明細(1).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True

            .ShowDialog()
            If .gblnCancel = False Then
                If .gudtOutTable_1.Rows.Count = 0 Then
                    gobjCommDB.psbログ出力(gstrPGMID & ",部門原価率処理 対象データありませんでした。")
                    Fnc部門データ取得_Else = False
                    Exit Function
                End If

                gFrmプリント範囲.CntFP.mcntFPstrMsg = "部門原価率データ集計中です。"
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                gFrmプリント範囲.CntFP.Refresh()

                subdtbData_To_gdtbBumon_Genka_Syori()
            Else
                gobjCommDB.psbログ出力(gstrPGMID & ",部門原価率処理　中止されました。")
                Fnc部門データ取得_Else = False
            End If
        End With

    End Function

    ''' <summary>
    ''' Same loop as the 91 variant but feeds subRowData_Bumon_Genka, which reads the SIR_ columns
    ''' instead of TOT1_.
    ''' </summary>
    Private Sub subdtbData_To_gdtbBumon_Genka_Syori()
        Dim intROW_CNT As Integer
        Dim intROW As Integer

        With gFrm集計明細
            gFrmプリント範囲.CntFP.mcntFPintPbar(0) = .gudtOutTable_1.Rows.Count - 1

            intROW_CNT = .gudtOutTable_1.Rows.Count

            For intROW = 0 To intROW_CNT - 1
                '個別処理
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intROW
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー)

                subRowData_Bumon_Genka(.gudtOutTable_1.Rows(intROW))
            Next
        End With

    End Sub

    ''' <summary>
    ''' Same find-or-add merge as subRowData_Bumon_Genka91, summing SIR_KOSU, SIR_DKEI and SIR_UKEI.
    ''' </summary>
    Private Sub subRowData_Bumon_Genka(ByVal dROW As DataRow)
        Dim drowTemp As DataRow
        Dim args(0) As Object
        Dim intBUMON As Integer

        intBUMON = dROW("GBUMON")
        args(0) = intBUMON

        drowTemp = gdtbBumon_Genka.Rows.Find(args)

        If drowTemp Is Nothing Then
            drowTemp = gdtbBumon_Genka.NewRow
            drowTemp("BUMON") = intBUMON
            drowTemp("KOSU") = CDec(dROW("SIR_KOSU"))
            drowTemp("DKEI") = CDec(dROW("SIR_DKEI"))
            drowTemp("UKEI") = CDec(dROW("SIR_UKEI"))
            gdtbBumon_Genka.Rows.Add(drowTemp)
        Else
            drowTemp("KOSU") = CDec(drowTemp("KOSU")) + CDec(dROW("SIR_KOSU"))
            drowTemp("DKEI") = CDec(drowTemp("DKEI")) + CDec(dROW("SIR_DKEI"))
            drowTemp("UKEI") = CDec(drowTemp("UKEI")) + CDec(dROW("SIR_UKEI"))
        End If

    End Sub

    ''' <summary>
    ''' Defines gdtbMain with a composite primary key TENPO+CD plus a flag and three decimal totals,
    ''' all defaulting to zero or False.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        ' Clear removes rows only, so calling this a second time on the same table would try to
        ' add columns that already exist, which DataTable rejects.
        gdtbMain.Clear()

        Dim aryDCKEY(1) As DataColumn

        aryDCKEY(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        aryDCKEY(1) = gdtbMain.Columns.Add("CD", GetType(Long))

        ' With this key, adding a second row for the same store and code raises a constraint error
        ' instead of creating a duplicate.
        gdtbMain.PrimaryKey = aryDCKEY

        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("CD").DefaultValue = 0

        gdtbMain.Columns.Add("FLAG", GetType(Boolean))

        gdtbMain.Columns.Add("ZKOSU", GetType(Decimal))
        gdtbMain.Columns.Add("ZDKEI", GetType(Decimal))
        gdtbMain.Columns.Add("ZUKEI", GetType(Decimal))

        gdtbMain.Columns("FLAG").DefaultValue = False

        gdtbMain.Columns("ZKOSU").DefaultValue = 0
        gdtbMain.Columns("ZDKEI").DefaultValue = 0
        gdtbMain.Columns("ZUKEI").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Builds the same schema as subMainDataTable_Set on gdtbMainSub, so rows shaped for one table
    ''' fit the other; the same call-once rule applies.
    ''' </summary>
    Private Sub SubMainSubDataTable_Set()

        gdtbMainSub.Clear()

        Dim aryDCKEY(1) As DataColumn

        aryDCKEY(0) = gdtbMainSub.Columns.Add("TENPO", GetType(Integer))
        aryDCKEY(1) = gdtbMainSub.Columns.Add("CD", GetType(Long))

        gdtbMainSub.PrimaryKey = aryDCKEY

        gdtbMainSub.Columns("TENPO").DefaultValue = 0
        gdtbMainSub.Columns("CD").DefaultValue = 0

        gdtbMainSub.Columns.Add("FLAG", GetType(Boolean))

        gdtbMainSub.Columns.Add("ZKOSU", GetType(Decimal))
        gdtbMainSub.Columns.Add("ZDKEI", GetType(Decimal))
        gdtbMainSub.Columns.Add("ZUKEI", GetType(Decimal))

        gdtbMainSub.Columns("FLAG").DefaultValue = False

        gdtbMainSub.Columns("ZKOSU").DefaultValue = 0
        gdtbMainSub.Columns("ZDKEI").DefaultValue = 0
        gdtbMainSub.Columns("ZUKEI").DefaultValue = 0

    End Sub

End Class
