' Keeps a per-store, per-JAN history of the three latest suppliers and their prices, and starts a
' set of batch dialogs with a run date chosen by the auto-run mode. For each incoming row,
' SubLastSiireData_syori first seeds a missing history row from the product master through
' gobjSyohn. It then shifts the older supplier slots down and writes the incoming supplier into
' the top slot through sublastsiire_Update. gFrmプリント範囲_ShownGo reads the command argument into
' mintAutoMode; the Fnc… functions and RunReservedPriceChangeK read that field together with the
' range form's textboxes to set up and show their dialogs. The remaining gFrmプリント範囲_ handlers are
' event hooks whose Select blocks have empty cases.
Partial Public Class AutoRunBatchForm
    Inherits Form

#Region "仕入先最終データ更新処理"
    ''' <summary>
    ''' dRow must carry TENPO, JAN, SIIRE, DKIN, DKINS, UKIN and UKINS. gdtbLastSiire needs a
    ''' primary key of TENPO then JAN, because Rows.Find is given a two-element key in that order
    ''' and throws MissingPrimaryKeyException when the table has no key.
    ''' </summary>
    Private Sub SubLastSiireData_syori(ByVal dRow As DataRow)
        Dim dRowF As DataRow
        ' Index 0 holds the incoming supplier, and indexes 1 to 3 hold the three slots read from
        ' the existing history row, so their values can be compared.
        Dim intSiire(3) As Integer '0:This,1:Last,2:Last1,3:Last2
        Dim intTENPO As Integer
        Dim lngJAN As Long
        Dim findkey(1) As Object

        '伝票情報取得()
        intTENPO = dRow.Item("TENPO")
        lngJAN = dRow.Item("JAN")
        intSiire(0) = dRow.Item("SIIRE")
        '最終仕入先が追加行のマスター策定仕入先と不一致なら
        '伝票マスター検索処理
        '  追加行の仕入先を適用
        '  失敗の場合は、最終仕入先()
        With gobjSyohn
            ' The product buffer is cleared before the key is set, so fields from an earlier
            ' lookup cannot leak into the seeded row.
            .sub商品_Clear_All()
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTENPO
            .mudtSYOHN(0).mlngCD = lngJAN
            ' The history row is seeded only when the lookup returns True. Otherwise nothing is
            ' added here, and the second Find below creates a bare row.
            If .fnc商品_get = True Then
                '最終仕入先更新確認()
                findkey(0) = intTENPO
                findkey(1) = lngJAN
                dRowF = gdtbLastSiire.Rows.Find(findkey)
                If dRowF Is Nothing Then
                    '追加
                    dRowF = gdtbLastSiire.NewRow
                    dRowF.Item("TENPO") = intTENPO
                    dRowF.Item("JAN") = lngJAN
                    dRowF.Item("SIIRE") = .mudtSYOHN(0).mintSIIRE
                    dRowF.Item("DKIN") = .mudtSYOHN(0).mdecDKIN
                    dRowF.Item("DKINS") = .mudtSYOHN(0).mdecDKINS
                    dRowF.Item("UKIN") = .mudtSYOHN(0).mdecUKIN
                    dRowF.Item("UKINS") = .mudtSYOHN(0).mdecUKINS
                    dRowF.Item("SIIRE1") = .mudtSYOHN(0).mintSIIRE1
                    dRowF.Item("DKIN1") = .mudtSYOHN(0).mdecDKIN1
                    dRowF.Item("DKINS1") = .mudtSYOHN(0).mdecDKINS1
                    dRowF.Item("UKIN1") = .mudtSYOHN(0).mdecUKIN1
                    dRowF.Item("UKINS1") = .mudtSYOHN(0).mdecUKINS1
                    dRowF.Item("SIIRE2") = .mudtSYOHN(0).mintSIIRE2
                    dRowF.Item("DKIN2") = .mudtSYOHN(0).mdecDKIN2
                    dRowF.Item("DKINS2") = .mudtSYOHN(0).mdecDKINS2
                    dRowF.Item("UKIN2") = .mudtSYOHN(0).mdecUKIN2
                    dRowF.Item("UKINS2") = .mudtSYOHN(0).mdecUKINS2
                    ' The _O columns keep the master's supplier and cost as they were at seeding
                    ' time. Neither the shift code nor sublastsiire_Update writes them later.
                    dRowF.Item("SIIRE_O") = .mudtSYOHN(0).mintSIIRE
                    dRowF.Item("DKIN_O") = .mudtSYOHN(0).mdecDKIN
                    dRowF.Item("DKINS_O") = .mudtSYOHN(0).mdecDKINS
                    gdtbLastSiire.Rows.Add(dRowF)
                End If

            End If
        End With

        '更新&追加
        findkey(0) = intTENPO
        findkey(1) = lngJAN
        ' This second Find returns either the row just seeded or one that already existed. It
        ' returns Nothing only when the product lookup failed and no history row was present.
        dRowF = gdtbLastSiire.Rows.Find(findkey)
        If dRowF Is Nothing Then
            '追加
            dRowF = gdtbLastSiire.NewRow
            dRowF.Item("TENPO") = intTENPO
            dRowF.Item("JAN") = lngJAN

            '伝票()
            mintSiire_Co = 1
            '仕入先更新()
            sublastsiire_Update(dRowF, dRow, mintSiire_Co)
            gdtbLastSiire.Rows.Add(dRowF)
        Else
            '更新
            intSiire(1) = dRowF.Item("SIIRE")
            intSiire(2) = dRowF.Item("SIIRE1")
            intSiire(3) = dRowF.Item("SIIRE2")
            ' When the incoming supplier equals the current top supplier, no shift happens and
            ' only the top slot's prices are refreshed. Example with slots A, B, C: incoming B
            ' gives B, A, C; incoming C gives C, A, B; a new supplier D gives D, A, B, and C drops
            ' out.
            If intSiire(0) <> intSiire(1) Then
                '伝票
                If intSiire(0) = intSiire(2) Then
                    '仕入先1以降を1つ下にシフト()
                    dRowF.Item("SIIRE1") = CInt(dRowF.Item("SIIRE"))
                    dRowF.Item("DKIN1") = CDec(dRowF.Item("DKIN"))
                    dRowF.Item("DKINS1") = CDec(dRowF.Item("DKINS"))
                    dRowF.Item("UKIN1") = CDec(dRowF.Item("UKIN"))
                    dRowF.Item("UKINS1") = CDec(dRowF.Item("UKINS"))
                ElseIf intSiire(0) = intSiire(3) Then
                    '仕入先2を1つ下にシフト()
                    dRowF.Item("SIIRE2") = CInt(dRowF.Item("SIIRE1"))
                    dRowF.Item("DKIN2") = CDec(dRowF.Item("DKIN1"))
                    dRowF.Item("DKINS2") = CDec(dRowF.Item("DKINS1"))
                    dRowF.Item("UKIN2") = CDec(dRowF.Item("UKIN1"))
                    dRowF.Item("UKINS2") = CDec(dRowF.Item("UKINS1"))
                    '仕入先1以降を1つ下にシフト()
                    dRowF.Item("SIIRE1") = CInt(dRowF.Item("SIIRE"))
                    dRowF.Item("DKIN1") = CDec(dRowF.Item("DKIN"))
                    dRowF.Item("DKINS1") = CDec(dRowF.Item("DKINS"))
                    dRowF.Item("UKIN1") = CDec(dRowF.Item("UKIN"))
                    dRowF.Item("UKINS1") = CDec(dRowF.Item("UKINS"))
                Else
                    '仕入先2を1つ下にシフト()
                    dRowF.Item("SIIRE2") = CInt(dRowF.Item("SIIRE1"))
                    dRowF.Item("DKIN2") = CDec(dRowF.Item("DKIN1"))
                    dRowF.Item("DKINS2") = CDec(dRowF.Item("DKINS1"))
                    dRowF.Item("UKIN2") = CDec(dRowF.Item("UKIN1"))
                    dRowF.Item("UKINS2") = CDec(dRowF.Item("UKINS1"))
                    '仕入先1以降を1つ下にシフト()
                    dRowF.Item("SIIRE1") = CInt(dRowF.Item("SIIRE"))
                    dRowF.Item("DKIN1") = CDec(dRowF.Item("DKIN"))
                    dRowF.Item("DKINS1") = CDec(dRowF.Item("DKINS"))
                    dRowF.Item("UKIN1") = CDec(dRowF.Item("UKIN"))
                    dRowF.Item("UKINS1") = CDec(dRowF.Item("UKINS"))
                End If
            End If
            '仕入先更新
            mintSiire_Co = 1
            sublastsiire_Update(dRowF, dRow, mintSiire_Co)

        End If

    End Sub

    ''' <summary>
    ''' Copies the supplier and its four prices from drow into one slot of Findrow: 1 selects the
    ''' unsuffixed columns, 2 the columns ending in 1, and 3 those ending in 2. Any other value
    ''' writes nothing. CInt and CDec throw InvalidCastException if a source column is DBNull.
    ''' </summary>
    Private Sub sublastsiire_Update(ByVal Findrow As DataRow, ByVal drow As DataRow, ByVal intCo As Integer)

        Select Case intCo
            Case 1
                Findrow.Item("SIIRE") = CInt(drow.Item("SIIRE"))
                Findrow.Item("DKIN") = CDec(drow.Item("DKIN"))
                Findrow.Item("DKINS") = CDec(drow.Item("DKINS"))
                Findrow.Item("UKIN") = CDec(drow.Item("UKIN"))
                Findrow.Item("UKINS") = CDec(drow.Item("UKINS"))
            Case 2
                Findrow.Item("SIIRE1") = CInt(drow.Item("SIIRE"))
                Findrow.Item("DKIN1") = CDec(drow.Item("DKIN"))
                Findrow.Item("DKINS1") = CDec(drow.Item("DKINS"))
                Findrow.Item("UKIN1") = CDec(drow.Item("UKIN"))
                Findrow.Item("UKINS1") = CDec(drow.Item("UKINS"))
            Case 3
                Findrow.Item("SIIRE2") = CInt(drow.Item("SIIRE"))
                Findrow.Item("DKIN2") = CDec(drow.Item("DKIN"))
                Findrow.Item("DKINS2") = CDec(drow.Item("DKINS"))
                Findrow.Item("UKIN2") = CDec(drow.Item("UKIN"))
                Findrow.Item("UKINS2") = CDec(drow.Item("UKINS"))

        End Select

    End Sub
#End Region

    ''' <summary>
    ''' The Select has no cases, so this handler does nothing for any value of e.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
        End Select
    End Sub

    ''' <summary>
    ''' An empty argument, or any value other than "1", "2" or "3", leaves the form open for manual
    ''' entry. Because VB's = treats Nothing and "" as equal, an empty string also takes the first
    ''' branch.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲
            If gudtCommandData(1).mstrConnand = vbNullString Then
                mintAutoMode = AutoMode._通常
                .txt店舗From.Focus()
            ElseIf gudtCommandData(1).mstrConnand = "1" Then
                mintAutoMode = AutoMode._通常Exe

                '実行
                Call Sub処理実行()

                ' The operator value is copied out before .Close so that it is still available
                ' after the range form is closed.
                glngIni担当者 = .glngIni担当者
                .Close()
                Me.Close()
            ElseIf gudtCommandData(1).mstrConnand = "2" Then
                mintAutoMode = AutoMode._06時実行

                '実行
                Call Sub処理実行()

                glngIni担当者 = .glngIni担当者
                .Close()
                Me.Close()
            ElseIf gudtCommandData(1).mstrConnand = "3" Then
                mintAutoMode = AutoMode._18時実行
                '実行
                Call Sub処理実行()

                glngIni担当者 = .glngIni担当者
                .Close()
                Me.Close()
            Else
                mintAutoMode = AutoMode._通常
                .txt店舗From.Focus()
            End If

        End With
    End Sub


    Public Sub gFrmプリント範囲_TxtChg(e As Integer)
        With gFrmプリント範囲
            Select Case e

            End Select
        End With
    End Sub

    ''' <summary>
    ''' mblnChk_Cancel is reset to False on every call, so a set cancel flag suppresses only the
    ''' next lost-focus event.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(e As Integer)
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then

                Select Case e
                End Select
            End If
            .mblnChk_Cancel = False
        End With
    End Sub

    ''' <summary>
    ''' The five cases have empty bodies, as in the Rbn2, Rbn3, Chk1 and Chk2 handlers below, so
    ''' changing these controls has no effect.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub


    Public Sub gFrmプリント範囲_Chk1Chg(e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    '以下関数群 

    '予約売価変更処理
    Private Function Fnc予約売価変更処理2() As Boolean
        Dim blnRtn As Boolean = True

        ' The From text is parsed as a Date up front in every mode, so text that is not a date
        ' throws, even in the noon-based mode that ignores it.
        Dim dtLastDate As Date = CType(gFrmプリント範囲.txt日付From.Text, Date)

        '2013/04/18 オートモード追加 ------------ STRAT ---
        Dim intGetDate As Integer

        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._06時実行
                ' Removing the slashes and converting implicitly to Integer turns text in
                ' yyyy/MM/dd form into an eight-digit yyyyMMdd number.
                intGetDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._通常Exe
                ' In the command-driven mode "1", the run date is the day after the entered date.
                dtLastDate = dtLastDate.AddDays(1)
                intGetDate = Format(dtLastDate, "yyyyMMdd")
            Case AutoMode._18時実行    '検証レシートの発行条件品をオートで実行するとき 2020/07/23
                ' This mode ignores the textbox and looks at the clock instead. At 11:59, HHmm
                ' gives 1159, which is below 1200, so today is used; from 12:00 (1200) onward,
                ' tomorrow is used.
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    intGetDate = Format(Now, "yyyyMMdd")
                Else
                    intGetDate = Format(Now().AddDays(1), "yyyyMMdd")
                End If
            ' An unlisted mode leaves intGetDate at 0, and that value is passed on as the run
            ' date.
            Case Else
        End Select

        ' Every property is set before ShowDialog. The store range comes from the textboxes, and
        ' CInt throws if they are not numeric. The code range is fixed at 0 to 9999.
        With gobjH9705MK
            .PblnAutoRun = True
            .PintRunDate = intGetDate
            .PstrTenpoBara = ""
            .PintTenpo_S = CInt(gFrmプリント範囲.txt店舗From.Text)
            .PintTenpo_E = CInt(gFrmプリント範囲.txt店舗To.Text)
            .PintCD_S = 0
            .PintCD_E = 9999
            .ShowDialog()
            '戻り値
            If .DialogResult = Windows.Forms.DialogResult.Yes Then
                blnRtn = True
            Else
                blnRtn = False
            End If
        End With

        Return blnRtn

    End Function

    '売価差額在庫データ作成処理
    Private Function Fnc売価差額在庫データ作成処理() As Boolean
        ' This works like Fnc予約売価変更処理2: the same date selection, store and code ranges, and
        ' Yes-only success check, but it drives gobjH9706MK instead.
        Dim blnRtn As Boolean = True

        Dim dtLastDate As Date = CType(gFrmプリント範囲.txt日付From.Text, Date)

        '2013/04/18 オートモード追加 ------------ STRAT ---
        Dim intGetDate As Integer

        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._06時実行
                intGetDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._通常Exe
                dtLastDate = dtLastDate.AddDays(1)
                intGetDate = Format(dtLastDate, "yyyyMMdd")
            Case AutoMode._18時実行    '検証レシートの発行条件品をオートで実行するとき 2020/07/23
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    intGetDate = Format(Now, "yyyyMMdd")
                Else
                    intGetDate = Format(Now().AddDays(1), "yyyyMMdd")
                End If
            Case Else
        End Select

        With gobjH9706MK
            .PblnAutoRun = True
            .PintRunDate = intGetDate
            .PstrTenpoBara = ""
            .PintTenpo_S = CInt(gFrmプリント範囲.txt店舗From.Text)
            .PintTenpo_E = CInt(gFrmプリント範囲.txt店舗To.Text)
            .PintCD_S = 0
            .PintCD_E = 9999
            .ShowDialog()
            '戻り値
            If .DialogResult = Windows.Forms.DialogResult.Yes Then
                blnRtn = True
            Else
                blnRtn = False
            End If
        End With

        Return blnRtn

    End Function

    'レシート画像配信
    Private Function Fncレシート画像配信実行処理() As Boolean
        ' The date is chosen as in the functions above, but only the run date is passed. The
        ' dialog's result is ignored, so this always returns True.
        Dim blnRtn As Boolean = True

        Dim dtLastDate As Date = CType(gFrmプリント範囲.txt日付From.Text, Date)

        '2013/04/18 オートモード追加 ------------ STRAT ---
        Dim intGetDate As Integer

        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._06時実行
                intGetDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._通常Exe
                dtLastDate = dtLastDate.AddDays(1)
                intGetDate = Format(dtLastDate, "yyyyMMdd")
            Case AutoMode._18時実行    '検証レシートの発行条件品をオートで実行するとき 2020/07/23
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    intGetDate = Format(Now, "yyyyMMdd")
                Else
                    intGetDate = Format(Now().AddDays(1), "yyyyMMdd")
                End If
            Case Else
        End Select

        With gobjH9704MK
            ' Both branches set PblnAutoRun to True, so the mode makes no difference here.
            If mintAutoMode = AutoMode._通常 Then
                .PblnAutoRun = True
            Else
                .PblnAutoRun = True
            End If

            .PintRunDate = intGetDate
            .ShowDialog()
        End With

        Return blnRtn

    End Function

    'Ｋ予約売価変更処理　
    Private Function RunReservedPriceChangeK() As Boolean
        Dim blnRtn As Boolean = True
        ' The same date rules apply, but the result goes into the class-level field mintGetDate
        ' instead of a local variable, so it remains visible to other members after this returns.
        Dim dtLastDate As Date = CType(gFrmプリント範囲.txt日付From.Text, Date)
        '2013/04/18 オートモード追加 ------------ START ---

        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._06時実行
                mintGetDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._通常Exe
                dtLastDate = dtLastDate.AddDays(1)
                mintGetDate = Format(dtLastDate, "yyyyMMdd")
            Case AutoMode._18時実行    '検証レシートの発行条件品をオートで実行するとき 2020/07/23
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    mintGetDate = Format(Now, "yyyyMMdd")
                Else
                    mintGetDate = Format(Now().AddDays(1), "yyyyMMdd")
                End If
            Case Else
        End Select

        With gobj予約売価変更Ｋ
            .PblnAutoRun = True                             '追加
            .PintRunDate = mintGetDate                      '2013/04/18.追加
            .PintTenpo_S = CInt(gFrmプリント範囲.txt店舗From.Text)
            .PintTenpo_E = CInt(gFrmプリント範囲.txt店舗To.Text)
            .ShowDialog()
        End With
        ' The dialog's result is not checked, so this always returns True.
        Return blnRtn
    End Function

    '品番割引処理 
    Private Function Fnc品番割引処理() As Boolean
        Dim blnRtn As Boolean = True

        Dim dtLastDate As Date = CType(gFrmプリント範囲.txt日付From.Text, Date)

        '2013/04/18 オートモード追加 ------------ STRAT ---
        Dim intGetDate As Integer

        Select Case mintAutoMode
            Case AutoMode._通常, AutoMode._06時実行
                intGetDate = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            Case AutoMode._通常Exe
                dtLastDate = dtLastDate.AddDays(1)
                intGetDate = Format(dtLastDate, "yyyyMMdd")
            Case AutoMode._18時実行    '検証レシートの発行条件品をオートで実行するとき 2020/07/23
                If CInt(Format(Now, "HHmm")) < 1200 Then
                    intGetDate = Format(Now, "yyyyMMdd")
                Else
                    intGetDate = Format(Now().AddDays(1), "yyyyMMdd")
                End If
            Case Else
        End Select


        With gobj品番割引
            ' Unlike the other dialogs here, this one runs with PblnAutoRun False in the
            ' interactive normal mode, and True in every command-driven mode.
            If mintAutoMode = AutoMode._通常 Then
                .PblnAutoRun = False
            Else
                .PblnAutoRun = True
            End If
            .PintRunDate = intGetDate
            .PintTenpo_S = CInt(gFrmプリント範囲.txt店舗From.Text)
            .PintTenpo_E = CInt(gFrmプリント範囲.txt店舗To.Text)
            .ShowDialog()
        End With

        ' True is returned whatever the dialog does, so callers cannot detect a failed run.
        Return blnRtn

    End Function

End Class
