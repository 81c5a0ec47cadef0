' Stand-in for the common range dialog Frmプリント範囲 of the back office, which is not part of this project:
' the definition structures, the header and footer panels, the store and date boxes and the key events.

Namespace Frmプリント範囲

    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>A check box or radio button group: flag, name, place and six boxes.</summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag As Boolean
        Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X As Integer
        Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y As Integer
        Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6 As String
        Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6 As String
        Public mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10, mstrHeaderNm11, mstrHeaderNm12 As String
        Public mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15, mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18 As String
        Public mstrHeaderNm19, mstrHeaderNm20, mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24 As String
        Public mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public Class Frmプリント範囲
        Inherits Form

        Private Const C_店舗Index As Integer = 1
        Private Const C_日付Index As Integer = 3

        Public gudtCommandData() As udtCommandData
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public gudt項目Data() As udt項目Data
        Public mstr画面定義_File As String
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        Public mblnERR_On As Boolean
        Public glngIni担当者 As Long
        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB

        Public WithEvents CntHP As New cntHaedPanel86.cntHeadPanel86 With {.Location = New Point(0, 0), .Size = New Size(800, 80)}
        Public WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86 With {.Location = New Point(0, 476), .Size = New Size(800, 93)}
        Public WithEvents txt店舗From As New NnsTextBox.NnsTextBox
        Public WithEvents txt店舗To As New NnsTextBox.NnsTextBox
        Public WithEvents txt日付From As New NnsTextBox.NnsTextBox

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public Sub New()
            ClientSize = New Size(800, 573)
            ControlBox = False
            KeyPreview = True
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            txt店舗From.Tag = C_店舗Index
            txt店舗To.Tag = C_店舗Index
            txt日付From.Tag = C_日付Index
        End Sub

        ''' <summary>Copies Fkey to the footer and redraws it.</summary>
        Public Sub subFkey_Function()
            For i As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Private Sub Frmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            If gobjCommDB IsNot Nothing Then glngIni担当者 = CLng(Val(gobjCommDB.Xml初期設定.Xml担当者))
            sub項目配置(C_店舗Index, txt店舗From, txt店舗To)
            sub項目配置(C_日付Index, txt日付From, Nothing)
            With gudt項目Data(C_店舗Index)
                txt店舗From.Text = CStr(.mlngInitFrom)
                txt店舗To.Text = CStr(.mlngInitTo)
            End With
            txt日付From.Text = Now.ToString("yyyy\/MM\/dd")
        End Sub

        ''' <summary>Places the label and boxes of item intIdx when its flag is 1.</summary>
        Private Sub sub項目配置(ByVal intIdx As Integer, ByVal txtFrom As TextBox, ByVal txtTo As TextBox)
            With gudt項目Data(intIdx)
                Dim blnShow As Boolean = (.mintFlag = 1)
                Dim lbl As New Label
                lbl.Text = Trim(.mstrName)
                lbl.Location = New Point(.mintPosX - 120, .mintPosY + 3)
                lbl.Size = New Size(115, 20)
                lbl.Visible = blnShow
                Controls.Add(lbl)
                txtFrom.Location = New Point(.mintPosX, .mintPosY)
                txtFrom.Width = 100
                txtFrom.MaxLength = .mintNnsMaxByte + 2
                txtFrom.Visible = blnShow
                Controls.Add(txtFrom)
                If txtTo IsNot Nothing Then
                    txtTo.Location = New Point(.mintPosX + 130, .mintPosY)
                    txtTo.Width = 100
                    txtTo.MaxLength = .mintNnsMaxByte
                    txtTo.Visible = blnShow AndAlso .mintToTxtFlag = 1
                    Controls.Add(txtTo)
                End If
            End With
        End Sub

        Private Sub Frmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        Private Sub Frmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                e.Handled = True
                CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
            End If
        End Sub

        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            If Fkey(e) Then RaiseEvent Frmプリント範囲_Out(e)
        End Sub

        Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txt店舗From.Enter, txt店舗To.Enter, txt日付From.Enter
            RaiseEvent Frmプリント範囲_TxtIn(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txt店舗From.TextChanged, txt店舗To.TextChanged, txt日付From.TextChanged
            RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
        End Sub

        ''' <summary>A store outside InitFrom..InitTo or a date that is not a date sets mblnERR_On.</summary>
        Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txt店舗From.Leave, txt店舗To.Leave, txt日付From.Leave
            Dim intIdx As Integer = CInt(CType(sender, Control).Tag)
            Dim strText As String = CType(sender, Control).Text
            If intIdx = C_日付Index Then
                mblnERR_On = Not IsDate(strText)
            Else
                With gudt項目Data(C_店舗Index)
                    mblnERR_On = Not (IsNumeric(strText) AndAlso Val(strText) >= .mlngInitFrom AndAlso Val(strText) <= .mlngInitTo)
                End With
            End If
            RaiseEvent Frmプリント範囲_Lost(intIdx)
        End Sub

    End Class

End Namespace
