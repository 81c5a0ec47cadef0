Imports Oracle.DataAccess.Client

''' <summary>
''' The globals, constants and tables of H9707MK (夜間処理) that AutoRunBatchForm and FrmH9707MK_設定 use.
''' </summary>
Module ModH9707MK_Main

    Public Const gstrPGMID As String = "H9707MK"
    Public Const C_OFF As Integer = 0
    Public Const C_プログレスバー As Integer = 6

    '起動引数の位置
    Public Const COMMAND_Index As Integer = 1
    Public Const ACTION_Index As Integer = 2
    Public Const Index_Index As Integer = 3
    Public Const CONTNAME_Index As Integer = 4
    ''' <summary>
    ''' Also the upper bound of gudtCommandData below, which therefore has six slots, 0 to 5; the
    ''' positions start at 1, so slot 0 has no named position.
    ''' </summary>
    Public Const Ctrl_Type_Index As Integer = 5

    '画面定義の項目位置（subXml_to_項目Data の順）
    Public Const C_タイトルIndex As Integer = 0
    Public Const C_店舗Index As Integer = 1
    Public Const C_年月Index As Integer = 2
    Public Const C_日付Index As Integer = 3
    Public Const C_大分類Index As Integer = 4
    Public Const C_分類Index As Integer = 5
    Public Const C_部門Index As Integer = 6
    Public Const C_仕入先Index As Integer = 7
    Public Const C_メーカーIndex As Integer = 8
    Public Const C_商品Index As Integer = 9
    Public Const C_得意先Index As Integer = 10
    Public Const C_担当者Index As Integer = 11
    Public Const C_クラスIndex As Integer = 12
    Public Const C_委託Index As Integer = 13
    Public Const C_レポートIndex As Integer = 14
    Public Const C_レジIndex As Integer = 15
    Public Const C_品番Index As Integer = 16
    Public Const C_カラーIndex As Integer = 17
    Public Const C_サイズIndex As Integer = 18
    Public Const C_季節Index As Integer = 19
    Public Const C_年月日Index As Integer = 20
    Public Const C_年月日２Index As Integer = 21
    Public Const C_年月日３Index As Integer = 22
    ''' <summary>
    ''' Must stay the largest position: it is the upper bound of gudt項目Data, giving 24 slots, 0 to
    ''' 23; an item after 23 needs this bound raised, or indexing it throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Const C_年月日４Index As Integer = 23

    '実行モード（起動引数）
    Public Enum AutoMode
        ''' <summary>
        ''' Explicit values keep each startup number tied to its mode even if members are reordered;
        ''' the leading underscore is needed because a VB identifier cannot start with a digit.
        ''' </summary>
        _通常 = 0
        _通常Exe = 1
        _06時実行 = 2
        _18時実行 = 3
    End Enum

    '画面定義
    Public gudtCommandData(Ctrl_Type_Index) As Frmプリント範囲.udtCommandData
    Public gudt項目Data(C_年月日４Index) As Frmプリント範囲.udt項目Data
    ''' <summary>
    ''' The number in parentheses is an upper bound, not a length: (2) gives three entries, 0 to 2,
    ''' and (4) two lines down gives five, 0 to 4.
    ''' </summary>
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.udtボックス項目Data
    Public gudtラジオボックス項目Data(2) As Frmプリント範囲.udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As Frmプリント範囲.udt帳票ヘッダー項目Data
    Public gHeaderTitle As String
    Public gstrPrinterNm As String
    ''' <summary>
    ''' In VB.NET the As Integer covers all four names in the list, so each flag is an Integer
    ''' starting at 0.
    ''' </summary>
    Public gintRbnFlag1, gintRbnFlag2, gintRbnFlag3, gintRbnFlag4 As Integer

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightGray
    ''' <summary>
    ''' These are fields, not constants, because VB cannot declare a Color structure Const; any code
    ''' can change them, and a change holds for the rest of the run.
    ''' </summary>
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGray
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.LightGray
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.LightGray
    Public gcolFＣＳＶ As Color = Color.Black

    '共通部品
    Public mcnnMate As New OracleConnection
    ''' <summary>
    ''' Fields initialised with New are created once, before the first use of this module's members,
    ''' and shared by every form and routine for the whole process, so state one caller leaves in
    ''' these objects is seen by the next.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB
    ''' <summary>
    ''' These are single instances: a form opened with Show and then closed is disposed by Windows
    ''' Forms and cannot be shown again, while one closed after ShowDialog can be reused.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲.Frmプリント範囲
    Public gFrm集計明細 As New Frm集計明細.Frm集計明細
    Public gFrmMs_Get As New FrmMs_Get.FrmMs_Get
    Public gobjPassWord As New FrmPassWord.FrmPassWord
    Public gobjSNAME As New clsMaster.mclsSNAME
    Public gobjSystm As New clsMaster.mclsSystm
    Public gobjTANTO As New clsMaster.mclsTANTO
    Public gobjBUMON As New clsMaster.mclsBUMON
    Public gobjSyohn As New clsSyohn.mclsSyohn
    Public gobjSyohnArray As New clsSyohn.mclsSyohnArray
    Public gobjBSyohn As New clsSyohn.mclsBSyohn
    Public gobjsyohnPR As New clsSyohn.mclsSyohnPR
    Public gobjLastSiire As New clsLastSiire.mclsLastSiire
    Public gobjBaihn As New clsBaihn.mclsBaihn
    Public gobjBHNZAIHYO As New clsBaihn.mclsBHNZAIHYO
    Public gobj日付管理 As New cls日付管理.mcls日付管理

    'システムの他のバッチプログラム
    Public gobjH9705MK As New BatchProgram.FrmBatchProgram("H9705MK")
    ''' <summary>
    ''' One form per program, told apart only by the name passed in; the same object serves every
    ''' run, so values assigned to it remain for the next run unless they are set again.
    ''' </summary>
    Public gobjH9706MK As New BatchProgram.FrmBatchProgram("H9706MK")
    Public gobjH9704MK As New BatchProgram.FrmBatchProgram("H9704MK")
    Public gobj予約売価変更Ｋ As New BatchProgram.FrmBatchProgram("予約売価変更Ｋ")
    Public gobj品番割引 As New BatchProgram.FrmBatchProgram("品番割引")
    Public gobj移動平均原価 As New BatchProgram.FrmBatchProgram("移動平均原価")
    Public gobjF1112MT As New BatchProgram.FrmBatchProgram("F1112MT")
    Public gobjF1114MT As New BatchProgram.FrmBatchProgram("F1114MT")

    '処理用テーブル
    Public gdtbMain As New DataTable
    ''' <summary>
    ''' Created empty, with no columns; rows and schema persist between uses, and assigning a new
    ''' DataTable to one of these fields changes it for all code at once.
    ''' </summary>
    Public gdtbMainSub As New DataTable
    Public gdtbSub As New DataTable
    Public gdtbLastSiire As New DataTable
    Public gdtbBumon_Genka As New DataTable

    'プログラム情報
    Public gstrVER As String
    ''' <summary>
    ''' Strings here start as Nothing; VB's = treats that as equal to "", but calling an instance
    ''' member such as Length on one that was never set throws NullReferenceException.
    ''' </summary>
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    '初期設定ファイル
    Public gintIni会社 As Integer
    ''' <summary>
    ''' Each setting keeps its type's default (0, False or Nothing) until it is read in, so code
    ''' that runs before the settings are loaded sees those defaults.
    ''' </summary>
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintINI最終仕入Set As Integer
    Public gintINI最終仕入Ref As Integer
    Public gintINI原価GetType As Integer

    'データベースの設定（SNAME 999、SYSTM）
    Public gintSBumon_Send As Integer
    Public gintINI部門原価率 As Integer
    Public gintSyohnTenpoLock As Integer
    Public gintSyohnTenpoLock_Zaiko As Integer
    Public gint最終仕入_Date As Integer
    Public gint最終仕入_Type As Integer
    Public gintInI商品変更履歴 As Integer
    Public gintHinWari_Go As Integer
    Public gintKMF_RANK_UP_Go As Integer
    Public gintKAKUDOUP_Auto_Go As Integer
    Public gintZKOSU_Out As Integer
    Public gintIdoHeikinDkin_Get As Integer
    Public gintHinban_Point As Integer
    Public gintUriZan_Up As Integer
    Public gintItakUrToSi_Go As Integer
    Public gintZaikoTsuikaDate As Integer
    Public gintH9706MK_Auto_Go As Integer
    Public gintH9704MK_Auto_Go As Integer
    Public gintH9705MK_Auto_Go As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintMULTI_TAX As Integer

End Module
