''' <summary>
''' Settings dialog for the current-stock step, opened modally from the batch form. When shown, it
''' labels the header, sets up the F1, F3 and F12 footer buttons, copies their enabled states into
''' Fkey and asks for the super password. Keys F1 to F12 are passed to CntFP as 1 to 12, and CntFP's
''' cntFkey_Down event is handled by the Select Case, where F1 closes the form.
''' </summary>
Public Class FrmH9707MK_設定

    Private Fkey(24) As Boolean
    Const F終了 = 1
    Const F中止 = 3
    Const F実行 = 12

    Private Sub FrmH9707MK_設定_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        CntHP.mcntHP_Init()
        CntFP.mcntFP_Init()

        CntHP.mcntHP_NAME(0) = "現在在庫取得　設定"
        CntHP.mcntHP_Disp()

        CntFP.mcntFPintF_FUNC(0) = True

        'F1ボタン設定'
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F1"
        CntFP.mcntFPstrB_NAME(F終了) = "終了"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black

        'F3ボタン設定'
        CntFP.mcntFPintF_FUNC(F中止) = True
        CntFP.mcntFPstrL_NAME(F中止) = "F3"
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        'F12ボタン設定'
        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F12"
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = Color.WhiteSmoke
        CntFP.mcntFPcolFColor(F実行) = Color.DarkGreen

        Dim i As Integer
        ' Only indices 1 to 24 are copied, so Fkey(0) stays False even though mcntFPintF_FUNC(0)
        ' was set True.
        For i = 1 To 24
            Fkey(i) = CntFP.mcntFPintF_FUNC(i)
        Next i

        CntFP.cntsubFP_Disp(1)

        Call sub処理開始()

    End Sub

    Private Sub FrmH9707MK_設定_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
            ' Keys.F1 to Keys.F12 are consecutive values, so F1 maps to 1 and F12 to 12.
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If
    End Sub

    '↓↓↓↓↓↓↓↓↓↓↓↓↓ fkey処理 ↓↓↓↓↓↓↓↓↓↓↓↓↓'
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Select Case e

            Case F終了
                Me.Close()
            Case F中止

            Case F実行

        End Select

    End Sub
    '↑↑↑↑↑↑↑↑↑↑↑↑↑ fkey処理 ↑↑↑↑↑↑↑↑↑↑↑↑↑'


    Private Sub sub処理開始()

        gobjPassWord.ShowDialog()
        ' The prompt runs from the Shown handler, so the form is already visible, and on a
        ' mismatch it closes itself.
        If gobjPassWord.mintPassWord <> gintIniSuperPassWord Then
            MsgBox("パスワードが違います。処理を終了します。")
            Me.Close()
            '強制終了'
            Exit Sub
        End If

    End Sub

End Class
