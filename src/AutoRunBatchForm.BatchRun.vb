' Runs a nightly batch from the print-range form held in gFrmプリント範囲, after a function-key code
' sends control to a settings dialog, to closing, or to a run guarded by an error-flag check. The
' run calls a fixed chain of processing steps. Each step is gated by a configuration flag and by
' the success of the steps before it. The run then shows and logs the outcome and disables two
' function keys. A separate routine fills the shared gFrm集計明細 parameter arrays with a date chosen
' by mintAutoMode, plus store and value ranges, items to fetch and index hints.
Partial Public Class AutoRunBatchForm    'クラス定義'
    Inherits Form

#Region " プリント範囲 "

    'Const】

    ''' <summary>
    ''' Dispatches on a function-key code. 17 opens the settings dialog, 1 hands back the staff code
    ''' and closes both forms, and 12 runs the batch. The progress bar, the message and the four
    ''' radio button flags are cleared before every code, including codes that match no case.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim FrmWork設定 As FrmH9707MK_設定

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(C_プログレスバー)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            '初期化】
            gintRbnFlag1 = 0
            gintRbnFlag2 = 0
            gintRbnFlag3 = 0
            gintRbnFlag4 = 0

            Select Case e

                Case C_F設定

                    ' The dialog is modal, so the display call below runs only after it has been
                    ' closed.
                    FrmWork設定 = New FrmH9707MK_設定
                    FrmWork設定.ShowDialog()
                    FrmWork設定 = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case C_F終了

                    glngIni担当者 = .glngIni担当者   'プリント範囲・担当者取得
                    .Close()
                    Close()

                Case C_F実行

                    ' When the check fails it has already put its own message on the footer, so
                    ' nothing else is done here.
                    If fnc実行条件チェック() Then Sub処理実行()

            End Select
        End With
        e = 0
    End Sub

    ''' <summary>
    ''' Returns True unless mblnERR_On is set on the print-range form. In that case it fetches
    ''' message pair 17,17 and copies it to the footer only when FncGET_MSG returns True; otherwise
    ''' the message cleared by the caller stays empty. It returns False either way.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲
            If .mblnERR_On = True Then

                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With
    End Function

    ''' <summary>
    ''' One Boolean is carried through the steps, and each step is skipped once an earlier one has
    ''' returned False, so the first failure stops the rest of the chain. The header, result
    ''' message, log and key states below are still updated. Fnc予約売価変更処理 and Fnc予約売価変更_売価在庫評価処理 have
    ''' no configuration flag and run whenever the chain is still successful.
    ''' </summary>
    Private Sub Sub処理実行()

        Dim bln結果 As Boolean = True

        ' mintAutoMode is written as a plain whole number so each run's mode appears in the log.
        gobjCommDB.psbログ出力(gstrPGMID & ",夜間処理を開始しました。, 実行モードは " & Format(mintAutoMode, "0"))

        '■【予約売価変更処理】
        If bln結果 = True Then
            If gintH9705MK_Auto_Go <> C_OFF Then
                bln結果 = Fnc予約売価変更処理2()
            End If
        End If

        '■【予約売価変更処理】
        If bln結果 = True Then
            bln結果 = Fnc予約売価変更処理()
        End If

        '■【予約売価変更_売価評価処理】
        If bln結果 = True Then
            bln結果 = Fnc予約売価変更_売価在庫評価処理()
        End If

        '■【予約売価変更Ｋ処理】
        If bln結果 = True Then
            If gintMULTI_TAX <> C_OFF Then
                bln結果 = RunReservedPriceChangeK()
            End If
        End If

        '■【現在在庫取得処理】
        If bln結果 = True Then
            ' This step returns no result, so bln結果 keeps its value and the chain goes on
            ' regardless of how the step ended.
            sub在庫取得_実行処理()
        End If

        '■【最終仕入処理】'
        If bln結果 = True Then
            If gintINI最終仕入Ref <> C_OFF Then
                bln結果 = Fnc最終仕入処理()
            End If
        End If

        '■【売価差額在庫データ作成処理】'
        If bln結果 = True Then
            If gintH9706MK_Auto_Go <> C_OFF Then
                bln結果 = Fnc売価差額在庫データ作成処理() '単月で算出'
            End If
        End If

        '■【部門原価率処理】'部門別最終仕入先Mの割合を更新'
        If bln結果 = True Then
            If gintINI部門原価率 <> C_OFF Then
                bln結果 = Fnc部門原価率_Main()
            End If
        End If

        '■【品番割引処理】'
        If bln結果 = True Then
            If gintHinWari_Go <> C_OFF Then
                bln結果 = Fnc品番割引処理()
            End If
        End If

        '■【移動平均原価処理】'
        If bln結果 = True Then
            If gintIdoHeikinDkin_Get <> C_OFF Then
                bln結果 = Fnc移動平均原価処理()
            End If
        End If

        '■【売掛残高速報処理】'
        If bln結果 = True Then
            If gintUriZan_Up <> C_OFF Then
                bln結果 = Fnc売掛残高速報処理()
            End If
        End If

        '■【委託売り仕入処理】'
        If bln結果 = True Then
            If gintItakUrToSi_Go <> C_OFF Then
                bln結果 = Fnc委託売上仕入処理()
            End If
        End If

        '■【レシート画像配信実行処理】'
        If bln結果 = True Then
            If gintH9704MK_Auto_Go <> C_OFF Then
                bln結果 = Fncレシート画像配信実行処理()
            End If
        End If

        gFrmプリント範囲.CntHP.mcntHP_NAME(0) = gHeaderTitle
        gFrmプリント範囲.CntHP.mcntHP_Disp()

        If bln結果 = True Then

            gFrmプリント範囲.CntFP.mcntFPstrMsg = "夜間処理 正常終了しました。"
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            gFrmプリント範囲.CntFP.Refresh()
            gobjCommDB.psbログ出力(gstrPGMID & ",夜間処理 正常終了しました。 ")
        Else

            gFrmプリント範囲.CntFP.mcntFPstrMsg = "夜間処理 異常終了しました。。"
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            gFrmプリント範囲.CntFP.Refresh()
            gobjCommDB.psbログ出力(gstrPGMID & ",夜間処理 異常終了しました。 ")
        End If

        ' Keys 3 and 12 are turned off before subFkey_Function is called, on both the success and
        ' failure paths.
        gFrmプリント範囲.Fkey(3) = False
        gFrmプリント範囲.Fkey(12) = False
        gFrmプリント範囲.subFkey_Function()


    End Sub

    ''' <summary>
    ''' Fills the gFrm集計明細 parameters for a one-day total, so lngFrom and lngTo of date entry 1 are
    ''' equal in every branch. subPara_new is called first, so the values set below override
    ''' whatever it leaves.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        Dim dtlDate As DateTime

        ' The text is converted implicitly to DateTime, and text that is not a date raises an
        ' error here before any parameter is set.
        dtlDate = gFrmプリント範囲.txt日付From.Text

        With gFrm集計明細

            .subPara_new()

            .gintDataTableNo = 1             'データセットテーブル番号をセット
            .gintBaraType = 1                'バラ種類 0:H, 1:L
            .gblnFrmDisp = True

            .gintTanaDate = 0
            .gintSyohnTenpoLock = gintSyohnTenpoLock

            .gblnExistsSyohn = True

            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "

            .gPara基本(3).intGroup = 0
            .gPara基本(10).intGroup = 1

            ' A mode outside the four listed matches no case and leaves date entry 1 as
            ' subPara_new set it.
            Select Case mintAutoMode
                ' Removing the slashes from a year/month/day text gives the same eight-digit
                ' yyyyMMdd number that the other branches build with Format.
                Case AutoMode._通常, AutoMode._06時実行
                    '通常(日付From=日付To)'
                    .gPara基本(1).lngFrom = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
                    .gPara基本(1).lngTo = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
                    .gPara基本(1).blnWhereFlag = False
                Case AutoMode._通常Exe
                    '手動の場合、前日の夜間以降なので１日加算'
                    dtlDate = dtlDate.AddDays(1)
                    .gPara基本(1).lngFrom = Format(dtlDate, "yyyyMMdd")
                    .gPara基本(1).lngTo = Format(dtlDate, "yyyyMMdd")
                    .gPara基本(1).blnWhereFlag = False
                Case AutoMode._18時実行
                    ' The noon cut-off compares HHmm as an integer: 11:59 gives 1159, which takes
                    ' the first branch, and 12:00 gives 1200, which is not below 1200 and takes
                    ' the second. With gintZaikoTsuikaDate = 1 the day is today or tomorrow;
                    ' otherwise it is yesterday or today.
                    If gintZaikoTsuikaDate = 1 Then '設定がある場合'
                        If CInt(Format(Now, "HHmm")) < 1200 Then
                            '12時以前に実行された場合'
                            '現在の年月日'
                            .gPara基本(1).lngFrom = Format(Now, "yyyyMMdd")
                            .gPara基本(1).lngTo = Format(Now, "yyyyMMdd")
                            .gPara基本(1).blnWhereFlag = False
                        Else
                            '12時をすぎてる場合、翌日を処理'
                            .gPara基本(1).lngFrom = Format(Now.AddDays(1), "yyyyMMdd")
                            .gPara基本(1).lngTo = Format(Now.AddDays(1), "yyyyMMdd")
                            .gPara基本(1).blnWhereFlag = False
                        End If
                    Else  '設定がない場合（通常）'
                        If CInt(Format(Now, "HHmm")) < 1200 Then
                            '12時以前に実行された場合'
                            '前日の年月日'
                            .gPara基本(1).lngFrom = Format(Now.AddDays(-1), "yyyyMMdd")
                            .gPara基本(1).lngTo = Format(Now.AddDays(-1), "yyyyMMdd")
                            .gPara基本(1).blnWhereFlag = False
                        Else
                            .gPara基本(1).lngFrom = Format(Now, "yyyyMMdd")
                            .gPara基本(1).lngTo = Format(Now, "yyyyMMdd")
                            .gPara基本(1).blnWhereFlag = False
                        End If
                    End If
            End Select

            '店舗
            .gPara基本(3).blnWhereFlag = False
            ' The store bounds come straight from the two text boxes by implicit conversion. This
            ' entry's where flag is off, while entry 10 below has it on.
            .gPara基本(3).lngFrom = gFrmプリント範囲.txt店舗From.Text
            .gPara基本(3).lngTo = gFrmプリント範囲.txt店舗To.Text

            .gPara基本(10).blnWhereFlag = True
            ' The upper bound is a Long literal, beyond the Integer range.
            .gPara基本(10).lngFrom = 1
            .gPara基本(10).lngTo = 99999999999999

            '取得部品'
            '売上金額'
            .gPara取得(1).blnGetFlag = True
            .gPara取得(1).intTotal41 = 1
            '売上売価'
            .gPara取得(7).blnGetFlag = True
            .gPara取得(7).intTotal41 = 1
            '売上売変対象売価'
            .gPara取得(8).blnGetFlag = True
            .gPara取得(8).intTotal41 = 1
            '売上売変対象売価'
            .gPara取得(9).blnGetFlag = True
            .gPara取得(9).intTotal41 = 1
            '売上売上数'
            .gPara取得(10).blnGetFlag = True
            .gPara取得(10).intTotal41 = 1
            '売上原価'
            .gPara取得(11).blnGetFlag = True
            .gPara取得(11).intTotal41 = -1
            ' Items 1 and 7 to 10 get intTotal41 = 1, item 11 is the only one set to -1, and item
            ' 41 is flagged without an intTotal41 value.
            .gPara取得(41).blnGetFlag = True

            .gPara明細(1).blnGetFlag = True
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True

        End With

    End Sub

#End Region

    ''' <summary>
    ''' Every field is a String, so dates, codes and check or radio states are all kept as text.
    ''' </summary>
    Public Structure XmlData
        '帳票項目保管用構造体'
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        '共通項目'
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String '基本項目キーコード'
        Dim Xmlラジオ2 As String '取得項目キーコード'
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure

End Class
