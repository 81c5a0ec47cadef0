' Turns comma-separated screen definition strings into the form's global item, check box, radio
' button and report header structures. It also loads the printer name and a separate command
' string, and can look up and store the logged-in staff code. Each converter reads fields by fixed
' position and never reads field 0. A shorter line throws at the first missing index and leaves
' the fields before it already assigned. Numeric fields go through VB's implicit string
' conversion, so a non-numeric value throws InvalidCastException. The last routine walks gdtbSub
' row by row, advancing a progress bar before it processes each row.
Imports Oracle.DataAccess.Client

Partial Public Class AutoRunBatchForm
    Inherits Form

#Region "メンバー変数"

                                              'メンバー変数

    'ラベル位置・テキストボックス（クラス～レジ）
    Private Const C_委託F As Integer = 25
    Private Const C_レポートF As Integer = 27
    Private Const C_レジF As Integer = 29
    Private Const C_クラスT As Integer = 24
    Private Const C_委託T As Integer = 26
    Private Const C_レポートT As Integer = 28
    Private Const C_レジT As Integer = 30

#End Region

    '************************************************************************************************
    '機能      : frmSetAutoMateに渡されるXMLコマンドを変換する処理
    '条件      : 
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub subXml_to_項目Data()

        ' sub各項目定義変換処理 later sets mintHome from field 8 of the title line. This 14 therefore
        ' remains only if that conversion stops before it reaches field 8.
        gudt項目Data(C_タイトルIndex).mintHome = 14

        ' One array is reused for every Split. Each converter reads it at once and writes into its
        ' own target slot, so the order of these blocks does not change the results.
        Dim strData() As String

        'タイトル
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        ' Split does not handle quoting, so a comma inside a name or note shifts every later field
        ' of that item by one position.
        Call sub各項目定義変換処理(strData, C_タイトルIndex)

        '店舗
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, C_店舗Index)

        '年月
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, C_年月Index)

        '日付
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, C_日付Index)

        '大分類
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, C_大分類Index)

        '分類
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, C_分類Index)

        '部門
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, C_部門Index)

        '仕入先
        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, C_仕入先Index)

        'メーカー
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, C_メーカーIndex)

        '商品
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, C_商品Index)

        '得意先
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先Index)

        '担当者
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, C_担当者Index)


        'クラス
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, C_クラスIndex)

        '委託
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, C_委託Index)

        'レポート
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, C_レポートIndex)

        'レジ
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, C_レジIndex)

        '品番
        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, C_品番Index)

        'カラー
        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, C_カラーIndex)

        'サイズ
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, C_サイズIndex)

        '季節
        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, C_季節Index)

        '年月日
        strData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strData, C_年月日Index)

        '年月日２
        strData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strData, C_年月日２Index)

        '年月日３
        strData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strData, C_年月日３Index)

        '年月日４
        strData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strData, C_年月日４Index)

        'チェックボックス1
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Check box groups and radio button groups are stored at slots 1 and 2 of their own
        ' arrays. They use the same 31-field layout, but their initial checks are set by different
        ' rules.
        Call subチェックボックス定義変換処理(strData, 1)

        'チェックボックス2
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)

        'ラジオボタン1
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)

        'ラジオボタン2
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)

        ' Report header lines A to D fill slots 1 to 4 of gudt帳票ヘッダー項目Data, in that order.
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        'プリンター
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        'コマンドコントロールのデータ
        strData = Split(mstrCommand, ",")
        ' The command string comes from mstrCommand, not from the screen definition. Its five
        ' fields are stored after every definition above has been converted.
        Call ParseCommandItems(strData)


    End Sub

    '************************************************************************************************
    '機能      : frmSetAutoMateに渡されるＸＭＬデータの内コントロールの初期設定処理
    '条件      : 
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub ParseCommandItems(ByVal strData() As String)
        Dim idx As Integer


        ' Fields are matched to slots by position. For "A,B,C", only COMMAND, ACTION and Index are
        ' assigned, and the other two slots keep their earlier values. Fields after the fifth are
        ' ignored.
        For idx = 0 To strData.GetUpperBound(0)
            Select Case idx
                Case 0

                    ' The value is stored in the member spelled mstrConnand, which is the name
                    ' used by every slot.
                    gudtCommandData(COMMAND_Index).mstrConnand = strData(0)
                Case 1

                    gudtCommandData(ACTION_Index).mstrConnand = strData(1)
                Case 2

                    gudtCommandData(Index_Index).mstrConnand = strData(2)
                Case 3

                    gudtCommandData(CONTNAME_Index).mstrConnand = strData(3)
                Case 4

                    gudtCommandData(Ctrl_Type_Index).mstrConnand = strData(4)
                Case Else
            End Select

        Next idx
    End Sub

    '************************************************************************************************
    '機能      : frmSetAutoMateに渡されるＸＭＬデータの内、各項目のデータを帳票ヘッダー項目へ設定する処理
    '条件      : strData：XML情報
    '          : intI  ：インデックス
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Each report header line must split into at least 31 fields, indices 0 to 30. Field 0 is
        ' not read, and field N goes to mstrHeaderNmN. A shorter line throws
        ' IndexOutOfRangeException.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With

    End Sub

    '************************************************************************************************
    '機能      : frmSetAutoMateに渡されるＸＭＬデータの内チェックボックスのデータを検索条件フレーム項目へ設定する処理
    '条件      : strData：XML情報
    '          : intI  ：インデックス
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' After the group fields in 1 to 6, each of the six boxes takes four fields starting at 7
        ' + 4 × (n − 1): flag, X, Y and caption. Box 3, for example, uses fields 15 to 18.
        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            ' CBool on a numeric string is False for "0" and True for any other number. Flag
            ' values 1 and 2 therefore both give True, and only 0 gives False.
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)


            ' A flag of 2 also marks the box as initially checked. Each box is tested on its own,
            ' so several boxes can start checked. These lines only set True, so a True left from
            ' an earlier call stays.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            End If

            If CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            End If

            If CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            End If

            If CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            End If

            If CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            End If

            If CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If

        End With

    End Sub

    '************************************************************************************************
    '機能      : frmSetAutoMateに渡されるＸＭＬデータの内ラジオボタンのデータを検索条件フレームの項目へ設定する処理
    '条件      : strData：XML情報
    '          : intI  ：インデックス
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)
            ' The first 31 fields use the same positional layout as the check box converter.
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)

            ' Unlike check boxes, the ElseIf chain sets only the first entry whose flag is 2. If
            ' fields 11 and 19 are both 2, only entry 2 is marked as initially checked.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If

        End With

    End Sub

    '************************************************************************************************
    '機能      : frmSetAutoMateに渡されるＸＭＬデータの内、各項目のデータを検索条件フレームの項目へ設定する処理
    '条件      : strData：XML情報
    '          : intI  ：インデックス
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' A full item line needs fields 0 to 18. Field 12 is read only when the flag in field 2 is
        ' 1.
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)
            ' mintToTxtFlag depends on mintFlag. With any flag other than 1, it is forced to 0 and
            ' field 12 is skipped.
            If .mintFlag = 1 Then
                .mintToTxtFlag = strData(12)
            Else
                .mintToTxtFlag = 0
            End If
            ' The 品番 item keeps its initial range as trimmed strings. Every other item converts
            ' fields 13 and 14 to the numeric range members, so a value such as "A01" is accepted
            ' only for 品番.
            If intI = C_品番Index Then
                .mstrInitFrom = strData(13).Trim
                .mstrInitTo = strData(14).Trim
            Else
                .mlngInitFrom = strData(13)
                .mlngInitTo = strData(14)
            End If
            ' Fields 15 to 18 are copied for every item, whichever branch above was taken.
            .mintNnsMaxByte = strData(15)

            .mintCopyFlag = strData(16)

            .mstrMemo1 = strData(17)

            .mstrMemo2 = strData(18)

        End With

    End Sub

#Region "TANTO_Check"

    'ADD 2010/12/7 TANTO_Check
    '************************************************************************************************
    '機能      : 担当者チェック処理
    '条件      : 
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub subTANTO_Check()

        Dim lngTanto As Long

        '特別処理
        lngTanto = 0
        ' The check runs with the company and staff code from the initial settings.
        With gobjTANTO
            .mintKAISYA = gintIni会社
            .mlngCD = glngIni担当者

            Dim dtb As New DataTable
            ' When fncTANTO_Check returns True, the routine ends without querying or changing any
            ' settings.
            If .fncTANTO_Check = True Then
                Exit Sub
            End If
            dtb.Clear()

            'Select文の実行
            If .fncSQL_DataTable_Index_Get(dtb) = True Then
                ' Only the first returned row is used. Its CD column becomes the staff code that
                ' is set and then verified through fnc担当者_get.
                Dim drow As DataRow = dtb.Rows(0)

                lngTanto = drow.Item("CD")

                .mlngTANTO = lngTanto
                ' sub_Clear_All runs before entry 0 is filled, so the lookup starts from the
                ' company and the new code only.
                .sub_Clear_All()
                .mudtTANTO(0).mintKAISYA = gintIni会社
                .mudtTANTO(0).mlngCD = lngTanto
                If .fnc担当者_get = True Then
                    ' The globals change only when fnc担当者_get succeeds. Otherwise, the code from
                    ' the ini and its level stay as they were.
                    glngIni担当者 = lngTanto
                    gintIni担当Level = .mudtTANTO(0).mintLEVELNO
                    'ADD START 2011/02/23
                    ' XMLファイルへの書込処理
                    ' XMLファイルの書き込み
                    gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
                    ' The code is written zero-padded to five digits and the level without
                    ' padding. For example, code 42 with level 3 is written as "00042" and "3".
                    gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
                    ' Both values are set on Xml初期設定 before this single write, so each one has to
                    ' be assigned before the call.
                    gobjCommDB.subXML初期設定_WRITE()
                    'ADD END 2011/02/23
                End If
            End If
        End With
    End Sub

#End Region

    'add　start 仕入先取得後データRead&　プログレスバーUP
    '************************************************************************************************
    '機能      : 仕入先取得後データRead
    '条件      : 
    '返り値    : 
    '機能説明  : 
    '備考      : 
    '************************************************************************************************
    Private Sub subdtbSub_To_dtbLastSiire_Syori()
        Dim ii As Integer
        ''変数
        Dim drowsub As DataRow

        ' The bar maximum is the last row index. With 5 rows the maximum is 4 and the loop sets 0
        ' to 4, so the last row fills the bar. With no rows the maximum is −1 and the loop body
        ' never runs.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = (gdtbSub.Rows.Count) - 1
        For ii = 0 To gdtbSub.Rows.Count - 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = ii
            ' The display is refreshed before each row is processed, so the bar shows the row in
            ' progress rather than the last finished row.
            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_プログレスバー)
            '最終仕入先情報獲得処理
            drowsub = gdtbSub.Rows(ii)
            ' Each row of gdtbSub is passed on its own to SubLastSiireData_syori, in table order.
            SubLastSiireData_syori(drowsub)

        Next
    End Sub

    'add　end 仕入先取得後データRead&　プログレスバーUP
End Class
