' Supplies the startup and settings logic for a host form that opens the shared print-range
' dialog, gFrmプリント範囲. When the host is shown, it passes its definition-file path and global item
' arrays to the dialog, attaches handlers for the dialog's events and builds the dialog's header
' and function-key footer. It then preselects a period option from the first startup argument,
' shows the dialog modally and closes itself once the dialog returns. A separate routine loads the
' screen definition XML in Shift_JIS, or writes a default definition when no file exists, and then
' converts it to item data.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System.IO
Imports System.Text

Partial Public Class AutoRunBatchForm
    Inherits System.Windows.Forms.Form

    '画面初期化定義書ファイル名
    Dim mstr画面定義_File As String = "\INI\H9707MK_夜間処理.xml"
    ''' <summary>
    ''' Used for both reading and writing the definition, so Japanese text survives a save followed
    ''' by a load.
    ''' </summary>
    Dim Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    Public mXml画面定義 As New XmlData

    'シリアライザ用インスタンスを生成する
    Dim serializer As New XmlSerializer(GetType(XmlData))

    Dim mdecRec_Cnt As Decimal = 0
    Dim mdecRec_Cnt_M As Decimal = 0
    Dim mdecRec_Cnt_T As Decimal = 0
    Dim mdtbBAIHN As New DataTable
    Dim mdtbBHNZAIHYO As New DataTable


    ''' <summary>
    ''' The order matters here. Handlers and data are attached first, then the header and footer,
    ''' then the keys, then the argument-driven preselection, and only after that the modal
    ''' ShowDialog, which blocks until the dialog closes.
    ''' </summary>
    Private Sub FrmH9707MK_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Me.Shown

        Dim intCnt As Integer
        With gFrmプリント範囲
            ' インターフェース一覧の設定（イベント用）
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            '-----------------------------------------------------
            '画面内コントロール設定(0)
            '-----------------------------------------------------
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1) '項目設定[初期設定:プリント項目欄]
            ' Array assignment copies the reference, so afterwards the dialog and the global
            ' variable share one array object. Changes made through either name are visible
            ' through both.
            .gudtCommandData = gudtCommandData
            '-----------------------------------------------------
            '画面内コントロール設定(1)
            '-----------------------------------------------------
            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            '-----------------------------------------------------
            '画面内コントロール設定(2)
            '-----------------------------------------------------
            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            '-----------------------------------------------------
            '画面内コントロール設定(3)
            '-----------------------------------------------------
            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data

            'タイトル設定
            gHeaderTitle = Trim(gudt項目Data(0).mstrMemo1)
            .Text = " "

            'コントロールパネルの設定（ヘッダー）
            With .CntHP

                .mcntHP_Init()

                .mcntHP_NAME(0) = gHeaderTitle '画面名称
                .mcntHP_NAME(1) = gstrPGMID 'プログラムＩＤ
                .mcntHP_NAME(2) = gstrVER    'プログラムバージョン

                .mcntHP_NAME(3) = "店舗番号:"
                ' "####0" prints the number without leading zeros, so a store number of 12 is
                ' shown as "12".
                .mcntHP_NAME(4) = Format(gintIni店舗, "####0")
                .mcntHP_NAME(5) = "端末番号:"
                .mcntHP_NAME(6) = Format(gintIni端末, "####0")
                .mcntHP_NAME(7) = "担当者:"
                .mcntHP_NAME(8) = Format(glngIni担当者, "####0")

                ' The printer name goes into header slot 11 only when the definition holds a
                ' non-blank value after trimming.
                If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
                    .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
                End If

                ' ヘッダー表示と属性設定
                .mcntHP_Disp()

            End With

            'コントロールパネルの設定（フッター）
            With .CntFP

                .mcntFP_Init()

                ' Each footer slot takes an enabled flag, a key label, a caption and back and fore
                ' colours. Slots 5 to 8, 13 and 17 are described but marked disabled here.
                .mcntFPintF_FUNC(0) = True

                'ファンクションキー１の設定
                .mcntFPintF_FUNC(1) = True
                .mcntFPstrL_NAME(1) = "F1"
                .mcntFPstrB_NAME(1) = "終了"
                .mcntFPcolBColor(1) = Color.LightCoral
                .mcntFPcolFColor(1) = Color.Black

                'ファンクションキー３の設定
                .mcntFPintF_FUNC(3) = True
                .mcntFPstrL_NAME(3) = "F3"
                .mcntFPstrB_NAME(3) = "中止"
                .mcntFPcolBColor(3) = Color.LightPink
                .mcntFPcolFColor(3) = Color.Red

                'ファンクションキー5の設定
                .mcntFPintF_FUNC(5) = False
                .mcntFPstrL_NAME(5) = "F5"
                .mcntFPstrB_NAME(5) = "表示"
                .mcntFPcolBColor(5) = gcolB表示
                .mcntFPcolFColor(5) = gcolF表示

                'ファンクションキー6の設定
                .mcntFPintF_FUNC(6) = False
                .mcntFPstrL_NAME(6) = "F6"
                .mcntFPstrB_NAME(6) = "即印字"
                .mcntFPcolBColor(6) = gcolB即印字
                .mcntFPcolFColor(6) = gcolF即印字

                'ファンクションキー7の設定
                .mcntFPintF_FUNC(7) = False
                .mcntFPstrL_NAME(7) = "F7"
                .mcntFPstrB_NAME(7) = "ＰＤＦ"
                .mcntFPcolBColor(7) = gcolBＰＤＦ
                .mcntFPcolFColor(7) = gcolFＰＤＦ

                'ファンクションキー8の設定
                .mcntFPintF_FUNC(8) = False
                .mcntFPstrL_NAME(8) = "F8"
                .mcntFPstrB_NAME(8) = "ＣＳＶ"
                .mcntFPcolBColor(8) = gcolBＣＳＶ
                .mcntFPcolFColor(8) = gcolFＣＳＶ

                'ファンクションキー12の設定
                .mcntFPintF_FUNC(12) = True
                .mcntFPstrL_NAME(12) = "F12"
                .mcntFPstrB_NAME(12) = "実行"
                .mcntFPcolBColor(12) = Color.WhiteSmoke
                .mcntFPcolFColor(12) = Color.DarkGreen

                'ファンクションキー13の設定
                .mcntFPintF_FUNC(13) = False
                ' Slots 13 and 17 reuse the labels "F1 " and "F5 " with a trailing space. The
                ' index, not the label, decides which slot is used.
                .mcntFPstrL_NAME(13) = "F1 "
                .mcntFPstrB_NAME(13) = "担当者"
                .mcntFPcolBColor(13) = Color.LightGray
                .mcntFPcolFColor(13) = Color.Black

                'ファンクションキー17の設定
                .mcntFPintF_FUNC(17) = False
                .mcntFPstrL_NAME(17) = "F5 "
                .mcntFPstrB_NAME(17) = "設定"
                .mcntFPcolBColor(17) = Color.LightGray
                .mcntFPcolFColor(17) = Color.Black

            End With

            ' Copies all 24 footer enable flags into the dialog's Fkey array, one by one by index.
            For intCnt = 1 To 24
                .Fkey(intCnt) = .CntFP.mcntFPintF_FUNC(intCnt)
            Next

            'フッター表示と属性設定
            .CntFP.cntsubFP_Disp(1)

            '中止フラグの初期化
            .mblnChk_Cancel = False

            '担当者をセットする(data)
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' These lines run after the loop above copied the footer flags, so they override it.
            ' Keys 13 and 17 end up enabled even though the footer marked them False.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = False
            .Fkey(6) = False
            .Fkey(7) = False
            .Fkey(8) = False
            .Fkey(12) = True
            .Fkey(13) = True
            .Fkey(17) = True
            ' Applies the Fkey flags once their final values are set.
            .subFkey_Function()

            '起動引数による処理区分の設定
            subCommand_処理()

            .ShowDialog()

            ' Me is this host form, not the dialog. Once the modal dialog returns, the host has
            ' nothing more to do and closes.
            Me.Close()
        End With

    End Sub

    '***************************************
    '起動引数による処理区分の設定
    '***************************************
    Private Sub subCommand_処理()

        'チェック項目の設定
        With gFrmプリント範囲
            With .gudtラジオボックス項目Data(2)
                ' The startup argument is applied only when radio group 2 has mintFlag equal to 1.
                ' Otherwise none of its options is set here.
                If .mintFlag = 1 Then
                    ' The checks run in order so that CInt is never reached with a missing,
                    ' non-numeric, out-of-range or zero value. Each of those cases selects option
                    ' 6 directly.
                    If gudtCommandData(1).mstrConnand = Nothing Then
                        .mblnchkNm6_Chk = True
                    ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                        .mblnchkNm6_Chk = True
                    ElseIf Math.Abs(CDbl(gudtCommandData(1).mstrConnand)) > Integer.MaxValue Then
                        .mblnchkNm6_Chk = True
                    ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                        .mblnchkNm6_Chk = True
                    Else
                        ' Mapping: "1" to "6" pick the matching option, while "0", "abc", "-2" or
                        ' "9" all fall back to option 6. CInt rounds "2.5" to 2. A value outside
                        ' Integer range such as "99999999999" falls back to option 6 above.
                        Select Case CInt(gudtCommandData(1).mstrConnand)
                            Case 1
                                .mblnchkNm1_Chk = True
                            Case 2
                                .mblnchkNm2_Chk = True
                            Case 3
                                .mblnchkNm3_Chk = True
                            Case 4
                                .mblnchkNm4_Chk = True
                            Case 5
                                .mblnchkNm5_Chk = True
                            Case 6
                                .mblnchkNm6_Chk = True
                            Case Else
                                .mblnchkNm6_Chk = True
                        End Select


                    End If
                End If
            End With
        End With

    End Sub

    ''' <summary>
    ''' Calls the base Form constructor first, and only then builds the designer controls.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Chooses the definition path, then either deserializes the file or creates and saves a
    ''' default, and in both of those cases converts the result to item data with subXml_to_項目Data.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        'XML画面定義書Fileのセット（Server)
        If gobjCommDB.gintSYS_TYPE = 1 Then
            'Server
            mstrXml画面定義_File = gobjCommDB.mstrSYSTEM_DIR & mstr画面定義_File
            ' Because the path is replaced here, a missing system-directory file means that a
            ' default created later is written under the application path instead.
            If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        Else
            'Server以外
            mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        End If

        'XML画面定義書Fileの存在チェック
        If System.IO.File.Exists(mstrXml画面定義_File) Then
            'XML画面定義書Fileあり

            'ファイルをデシリアライズしてプロパティに格納する
            'リーダーを作成する
            Dim sr As New StreamReader(mstrXml画面定義_File, Shift_JIS)
            'デシリアライズする
            Try
                ' Any failure in the read or in the cast to XmlData is caught below, so a
                ' malformed file does not stop the program with an unhandled error.
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)

                'ファイルを閉じる
                sr.Close()

                'Xml画面定義書FileのData項目設定処理
                subXml_to_項目Data()

            Catch ex As Exception
                ' The message text is shown only when the lookup for message 90,90 returns True.
                If gobjCommDB.FncGET_MSG(90, 90) Then
                    MsgBox(gobjCommDB.mstrMsg_1)
                End If

                'ファイルを閉じる
                sr.Close()

                ' On a read failure the form closes and subXml_to_項目Data is skipped, so no item
                ' data is built from the broken file.
                Me.Close()
            End Try

        Else
            'XML画面定義書Fileなし

            '再定義ファイルなし
            subXML_NoFile()

            'Xml画面定義書FileのData項目設定処理
            subXml_to_項目Data()

        End If

    End Sub

    '***************************************
    'XML定義ファイルない場合、データを設定する
    '***************************************
    Private Sub subXML_NoFile()

        ' The header row names the comma-separated columns. Each item string below keeps this same
        ' order: Name, Flag, Key, PosX, PosY, Inde, Tabs, Home, Order, Note, NoteContents,
        ' ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag, Memo1, Meno2.
        mXml画面定義.Xml名称 = _
        "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = _
        "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,在庫取得・最終仕入                                               ,                  ,"
        ' Read against the header row, the store item has Key 003 at position 220,124, an input
        ' range of 0 to 99999 and a maximum of 5 bytes. This agrees with the five-digit hint in
        ' its Memo1 text.
        mXml画面定義.Xml店舗 = _
        "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = _
        "Dummy,基準年月*:     ,0000,000,0220,0176,0000,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = _
        "Dummy,基準日付*:     ,0001,001,0220,0202,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000008,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = _
        "Dummy,大分類*:     ,0000,004,0220,0234,0003,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = _
        "Dummy,分類*:         ,0000,005,0220,0286,0004,0001,0006,00000,0000,分類                  ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = _
        "Dummy,部門*:         ,0000,006,0220,0336,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = _
        "Dummy,仕入先*:     ,0000,007,0220,0386,0006,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = _
        "Dummy,ブランド*: ,0000,008,0220,0386,0007,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = _
        "Dummy,商品*:         ,0000,010,0220,0498,0000,0001,0101,00001,0000,商品　　              ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = _
        "Dummy,得意先*:     ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = _
        "Dummy,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = _
        "Dummy,クラス*:   　,0000,009,0220,0498,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = _
        "Dummy,委託   :     　,0000,019,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        mXml画面定義.Xmlレポート = _
        "Dummy,レポート : ,0000,015,0220,0582,0000,0001,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = _
        "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' The product-number item leaves InitFrom blank and sets InitTo to fifteen "z" characters
        ' with a maximum of 15 bytes. The range is therefore text-based, unlike the numeric ranges
        ' of the other items.
        mXml画面定義.Xml品番 = _
        "Dummy,品番*: 　　　　,0000,021,0220,0436,0006,0001,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = _
        "Dummy,カラー*: 　　,0000,021,0220,0436,0007,0001,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = _
        "Dummy,サイズ*: 　　,0000,021,0220,0486,0008,0001,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = _
        "Dummy,シーズン*: 　　,0000,021,0220,0486,0009,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        ' The four date items share Key 001 and the same range and length, and they differ only in
        ' caption, Y position and Inde. The later captions pack tighter spacing before the colon.
        mXml画面定義.Xml年月日 = _
     "Dummy,年月日*:     ,0000,001,0220,0386,0010,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = _
     "Dummy,年月日２*: ,0000,001,0220,0436,0011,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = _
     "Dummy,年月日３*: ,0000,001,0220,0486,0012,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = _
     "Dummy,年月日４*: ,0000,001,0220,0536,0013,0001,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        ' The checkbox and radio strings use a different layout from the items. After Dummy come a
        ' flag, a group caption and four numbers, followed by six box entries, each made of a
        ' flag, an X value, a Y value and a caption.
        mXml画面定義.Xmlチェック1 = _
        "Dummy,0,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = _
        "Dummy,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"

        ' Both radio strings begin with a full-width space before Dummy, which differs from the
        ' plain "Dummy" leading field of the other rows.
        mXml画面定義.Xmlラジオ1 = _
        "　Dummy,0,プリント明細,220,480,590,062,1,152,024,部門別  ,1,388,024,分類別  ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Radio group 2 lists six period options, all flagged 1, in the order daily, weekly,
        ' monthly, quarterly, yearly and period range. The mblnchkNm1 to mblnchkNm6 flags set in
        ' subCommand_処理 follow six positions of this kind.
        mXml画面定義.Xmlラジオ2 = _
        "　Dummy,0,期間指定    ,220,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定,"

        ' The report header rows carry captions for the sales column groups, and each later row
        ' pads with empty fields to a fixed width.
        mXml画面定義.Xml帳票ヘッダーA = _
        "Dummy,日売上,週売上,月売上,9999/99/99,9999/99/99-9999/99/99,9999/99/99-9999/99/99,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = _
        "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = _
        "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = _
        "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' The default definition stores an empty printer name.
        mXml画面定義.Xmlプリンター = ""

        ' The append argument is False, so the default overwrites any file at the chosen path.
        ' This is the file that the next load will find.
        Dim sw As New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        'シリアライズする
        serializer.Serialize(sw, mXml画面定義)
        'ファイルを閉じる
        sw.Close()

    End Sub

End Class
