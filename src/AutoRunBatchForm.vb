' Serves as a tiny, disabled, borderless start-up window whose Load and FormClosed handlers do the
' program's set-up and tear-down. Main runs the form. Load starts common processing, then opens or
' reuses one database connection and hands it and gobjCommDB to each global helper object. It then
' copies the XML initial settings into globals, reads a series of その他名称 switches keyed by sub
' code, and loads the screen definition, system dates and working tables. FormClosed writes the
' staff, level and last CSV path back into the XML settings and ends common processing. It closes
' the connection only if Load opened it, then drops the global references.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class AutoRunBatchForm
    Inherits System.Windows.Forms.Form

#Region "メンバー変数定義"

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' True only when Load opened the connection itself through pfcDBOpen; FormClosed reads it so
    ''' that a connection that was already open and reused is not closed here.
    ''' </summary>
    Private mblnDBOpen As Boolean
    '==================================================
    '画面ＸＭＬ情報
    '==================================================
    Private mstrXml画面定義_File As String

    Private mTxtBox As NnsTextBox.NnsTextBox    'テキストボックス？
    Private mintTag As Integer
    ''' <summary>
    ''' Filled in Load from Command(), which gives the command-line arguments without the program
    ''' path, or an empty string when none are passed.
    ''' </summary>
    Private mstrCommand As String           'コマンドライン（バッチモードの起動判定用）

    Private mintAutoMode As Integer         '自動作成モード 0:通常 1:自動
    Private mintSiire_Co As Integer                 '仕入設定可能な日数
    Private mintGetDate As Integer                  '対象１年の値
    Private mintYoyaku_Co As Integer                '入荷予約設定可能な日数

    Private mintBHNZAIHYO_GetDate As Integer        'BH_Cnt（抽出日数）
    Private mintBHNZAIHYO_Yoyaku_Co As Integer      'BH_Cnt（予約）

    '業務固定値=============================================================================
    '=====================================================================================

    '下部ファンクション名称
    Private Const C_F終了 = 1
    Private Const C_F中止 = 3
    Private Const C_F印刷 = 5
    Private Const C_F即印刷 = 6
    Private Const C_FＰＤＦ = 7
    Private Const C_FＣＳＶ = 8
    Private Const C_F実行 = 12
    Private Const C_F担当 = 13
    Private Const C_F設定 = 17

    ''' <summary>
    ''' C_担当者変更 is 91, outside the 1–23 run of the other item numbers, so it cannot match any of
    ''' them.
    ''' </summary>
    Private Const C_店舗 = 1
    Private Const C_年月 = 2
    Private Const C_日付 = 3
    Private Const C_大分 = 4
    Private Const C_分類 = 5
    Private Const C_部門 = 6
    Private Const C_仕入先 = 7
    Private Const C_メーカー = 8
    Private Const C_商品 = 9
    Private Const C_得意先 = 10
    Private Const C_担当者 = 11
    Private Const C_担当者変更 = 91
    Private Const C_クラス = 12
    Private Const C_委託 = 13
    Private Const C_レポート = 14
    Private Const C_レジ = 15

    Private Const C_品番 = 16
    Private Const C_カラー = 17
    Private Const C_サイズ = 18
    Private Const C_季節 = 19
    Private Const C_年月日 = 20
    Private Const C_年月日２ = 21
    Private Const C_年月日３ = 22
    Private Const C_年月日４ = 23

    'ラベル位置
    Private Const C_店舗F = 1
    Private Const C_年月F = 3
    Private Const C_日付F = 5
    Private Const C_大分F = 7
    Private Const C_分類F = 9
    Private Const C_部門F = 11
    Private Const C_仕入先F = 13
    Private Const C_メーカーF = 15
    Private Const C_商品F = 17
    Private Const C_得意先F = 19
    Private Const C_担当者F = 21
    Private Const C_クラスF = 23
    Private Const C_品番F = 31
    Private Const C_季節F = 37
    Private Const C_年月日F = 39

    'テキストボックス
    Private Const C_店舗T = 2
    Private Const C_年月T = 4
    Private Const C_日付T = 6
    Private Const C_大分T = 8
    Private Const C_分類T = 10
    Private Const C_部門T = 12
    Private Const C_仕入先T = 14
    Private Const C_メーカーT = 16
    Private Const C_商品T = 18
    Private Const C_得意先T = 20
    Private Const C_担当者T = 22
    Private Const C_季節T = 38
    Private Const C_年月日T = 40

    'チェックボックス
    Private Const C_チェック1 = 1
    Private Const C_チェック2 = 2

    'ラジオボタン
    Private Const C_ラジオ1 = 1
    Private Const C_ラジオ2 = 2

    'ヘッダー
    Private Const C_ヘッダー1 = 1
    Private Const C_ヘッダー2 = 2
    Private Const C_ヘッダー3 = 3
    Private Const C_ヘッダー4 = 4

    '部門原価率==============================================================================
    Private Const C_基本 = 0
    Private Const C_バラ = 1


#End Region

#Region "メイン処理"
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on its UI thread for dialogs, the clipboard
    ''' and COM-based controls.
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main()
        ' Application.Run shows the form and blocks until it closes, so the work happens in the
        ' Load and FormClosed handlers below.
        Application.Run(New AutoRunBatchForm)
    End Sub
#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Owned components are released only on an explicit Dispose (disposing True), and the base
        ' form is always disposed afterwards.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'AutoRunBatchForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(104, 19)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmH9707MK"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The handler names use the form's Name, mFrmH9707MK, set in InitializeComponent; the handler
    ''' itself is bound to Me.FormClosed.
    ''' </summary>
    Private Sub mFrmH9707MK_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' The staff code is padded to five digits (42 becomes "00042") and the level to at least
        ' one digit. All three values are stored in the XML settings object before psb共通終了 runs.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        ' This is False when Load found the connection already open and passed it into gobjCommDB,
        ' so this form never closes a connection it did not open.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' The references are cleared only after the close above, because the connection is reached
        ' through gobjCommDB; clearing it first would lose the handle.
        gobjCommDB = Nothing
        gobjSyohn = Nothing
        gobjLastSiire = Nothing
        gobjBaihn = Nothing
        gobjBHNZAIHYO = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
        gobjSNAME = Nothing
        gobjBUMON = Nothing
        gobjBSyohn = Nothing

    End Sub

    Private Sub mFrmH9707MK_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' ProductVersion comes from the assembly's version attributes.
        gstrVER = "Ver " & ProductVersion

        gstrAPL_PATH = Application.StartupPath()

        ' The start-up path is given to the common object before pfc共通開始 is called.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' If start-up fails, End stops the process at once after the message, so no later step
        ' runs and FormClosed is not raised.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' A closed connection is opened through gobjCommDB and copied back, which marks it as
        ' owned here. An open one is handed to gobjCommDB instead and marked not owned.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every helper and sub-form shares this single connection, and this must happen before the
        ' lookups and table loads below use them. gFrm集計明細 takes it through gcnnMate rather than
        ' mcnnMate.
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohnArray.mcnnMate = gobjCommDB.mcnnMate
        gobjLastSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjBaihn.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjBUMON.mcnnMate = gobjCommDB.mcnnMate
        gobjBHNZAIHYO.mcnnMate = gobjCommDB.mcnnMate
        gobjBSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjTANTO.mcnnMate = gobjCommDB.mcnnMate

        ' gFrmMs_Get and gFrm集計明細 receive a connection but not the common object.
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSyohnArray.mobjcommDB = gobjCommDB
        gobjLastSiire.mobjcommDB = gobjCommDB
        gobjBaihn.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB
        gobjBUMON.mobjcommDB = gobjCommDB
        gobjBHNZAIHYO.mobjcommDB = gobjCommDB
        gobjBSyohn.mobjcommDB = gobjCommDB
        gobjTANTO.mobjcommDB = gobjCommDB

        gobjsyohnPR.mcnnMate = gobjCommDB.mcnnMate
        gobjsyohnPR.mobjcommDB = gobjCommDB

        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, which are kept as the run's start
        ' date and time.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' These globals copy the XML initial settings. glngIni担当者, gintIni担当Level and
        ' gstrIniCSV_WRITE_PATHLast are the three values FormClosed writes back.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last

        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH

        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH   '240905 1062
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG   '240905 1062
        '==========================================================================================

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗

        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        '=============================================================================================
        '1010 最終仕入
        gintINI最終仕入Set = gobjCommDB.Xml初期設定.Xml最終仕入Set
        gintINI最終仕入Ref = gobjCommDB.Xml初期設定.Xml最終仕入Ref
        gintINI原価GetType = gobjCommDB.Xml初期設定.Xml原価GetType '5または6 1143
        '============================================================================================
        '20071005 全部門取得
        gintSBumon_Send = 0
        '========================================================================================
        gintINI部門原価率 = 0
        'その他名称
        With gobjSNAME
            ' Every lookup reuses entry 0 of mudtSNAME, both as the key (company, main 999, sub
            ' code) and as the result. The With blocks therefore run strictly one after another.
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 36
            If .fncその他名_get = True Then
                ' CInt rounds halves to even, so a VALUE1 of 2.5 gives 2 and 3.5 gives 4. Both
                ' globals take the same VALUE1.
                gintINI部門原価率 = CInt(.mudtSNAME(0).mdecVALUE1)   'VALUE1：テキストを取得（基本）
                gintSBumon_Send = CInt(.mudtSNAME(0).mdecVALUE1)    ' 0:単品小 1:単品大 2:パッケージ
            End If
        End With

        'その他名称
        gintSyohnTenpoLock = 0      '20080221
        gintSyohnTenpoLock_Zaiko = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get = True Then
                gintSyohnTenpoLock = CInt(.mudtSNAME(0).mdecVALUE1)
                gintSyohnTenpoLock_Zaiko = CInt(.mudtSNAME(0).mdecVALUE2)
            End If
        End With
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock
        gobjSyohnArray.mintSyohnTenpoLock = gintSyohnTenpoLock

        'その他名称
        gint最終仕入_Date = -30     '180802 1138
        ' The default offset is -30. A nonzero VALUE1 is negated, so 45 becomes -45, while a
        ' VALUE1 of 0 keeps -30. The type is taken from VALUE2 whenever the lookup succeeds.
        gint最終仕入_Type = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 59
            If .fncその他名_get = True Then
                If CInt(.mudtSNAME(0).mdecVALUE1) <> 0 Then gint最終仕入_Date = CInt(.mudtSNAME(0).mdecVALUE1) * -1
                gint最終仕入_Type = CInt(.mudtSNAME(0).mdecVALUE2)
            End If
        End With
        '================================================================================================
        gintInI商品変更履歴 = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 32
            If .fncその他名_get = True Then
                gintInI商品変更履歴 = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '================================================================================================
        gintHinWari_Go = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 143
            If .fncその他名_get = True Then
                gintHinWari_Go = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '================================================================================================
        gintKMF_RANK_UP_Go = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 156
            If .fncその他名_get = True Then
                gintKMF_RANK_UP_Go = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '================================================================================================
        gintKAKUDOUP_Auto_Go = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 191
            If .fncその他名_get = True Then
                gintKAKUDOUP_Auto_Go = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '=========================================================================================
        gintZKOSU_Out = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 194
            If .fncその他名_get = True Then
                gintZKOSU_Out = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================
        gintIdoHeikinDkin_Get = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 214
            If .fncその他名_get = True Then
                gintIdoHeikinDkin_Get = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================
        gintHinban_Point = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 217
            If .fncその他名_get = True Then
                gintHinban_Point = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================
        gintUriZan_Up = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 253
            If .fncその他名_get = True Then
                gintUriZan_Up = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '====================================================================================
        gintItakUrToSi_Go = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 260
            If .fncその他名_get = True Then
                gintItakUrToSi_Go = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================
        gintZaikoTsuikaDate = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 447
            If .fncその他名_get = True Then
                gintZaikoTsuikaDate = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================
        gintH9706MK_Auto_Go = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 369
            If .fncその他名_get = True Then
                gintH9706MK_Auto_Go = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================
        gintH9704MK_Auto_Go = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 370
            If .fncその他名_get = True Then
                gintH9704MK_Auto_Go = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================
        gintH9705MK_Auto_Go = 0
        'その他名称
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999 '20061101
            .mudtSNAME(0).mlngSUB = 373
            If .fncその他名_get = True Then
                gintH9705MK_Auto_Go = CInt(.mudtSNAME(0).mdecVALUE1)
            End If
        End With
        '======================================================================================

        mstrCommand = Command()

        ' Runs after the XML settings and switches above are in the globals.
        subXml_画面定義_Read()

        'システム日付取得
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        Call gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        '消費税類型
        gintMULTI_TAX = gobjSystm.mudtSYSTM(0).mintMULTI_TAX           '20150122

        'テーブルセット==========================================================================
        subMainDataTable_Set()          '基本9706用
        subLastSiire_Set()              '最終仕入DBより
        subdtbBAIHN_Set()               '売変更履歴テーブルセット

        subgdtbBumon_Genka_Set()        '原価率部門用

        SubMainSubDataTable_Set()       'BHNZAIHYO

        ' The staff check runs last, after every table has been loaded.
        subTANTO_Check()
    End Sub
End Class
