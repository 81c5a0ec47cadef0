' Stand-ins for the common dialogs of the back office (password prompt, master search) and for the
' system's other batch programs, which are not part of this project.

Namespace FrmPassWord

    ''' <summary>Password prompt: mintPassWord is the number typed (0 when it is not a number).</summary>
    Public Class FrmPassWord
        Inherits Form

        Public mintPassWord As Integer
        Private mtxt As New TextBox With {.Location = New Point(12, 12), .Width = 160, .PasswordChar = "*"c}
        Private mbtn As New Button With {.Location = New Point(180, 10), .Text = "OK", .DialogResult = DialogResult.OK}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(260, 44)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(mtxt)
            Controls.Add(mbtn)
            AcceptButton = mbtn
        End Sub

        Private Sub FrmPassWord_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Not Visible Then Exit Sub
            mtxt.Text = ""
            mtxt.Focus()
        End Sub

        Private Sub FrmPassWord_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            If Not Integer.TryParse(mtxt.Text, mintPassWord) Then mintPassWord = 0
        End Sub

    End Class

End Namespace

Namespace FrmMs_Get

    Public Class FrmMs_Get
        Inherits Form

        Public mcnnMate As Oracle.DataAccess.Client.OracleConnection

    End Class

End Namespace

Namespace BatchProgram

    ''' <summary>
    ''' Stand-in for another batch program of the system: it prints its name and what it was asked,
    ''' and with PblnAutoRun closes itself with DialogResult.Yes; otherwise it stays until closed.
    ''' </summary>
    Public Class FrmBatchProgram
        Inherits Form

        Public PblnAutoRun As Boolean
        Public PintRunDate As Integer
        Public PstrTenpoBara As String = ""
        Public PintTenpo_S As Integer
        Public PintTenpo_E As Integer
        Public PintCD_S As Integer
        Public PintCD_E As Integer
        Private mbtn As New Button With {.Text = "閉じる", .Location = New Point(12, 12), .DialogResult = DialogResult.Cancel}

        Public Sub New(ByVal strName As String)
            Name = strName
            Text = strName
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(240, 48)
            Controls.Add(mbtn)
            CancelButton = mbtn
        End Sub

        Private Sub FrmBatchProgram_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
            If Visible Then BeginInvoke(New MethodInvoker(AddressOf sub実行))
        End Sub

        Private Sub sub実行()
            Console.WriteLine(Name & ",RunDate=" & PintRunDate & ",Tenpo=" & PintTenpo_S & "-" & PintTenpo_E &
                              ",TenpoBara=" & PstrTenpoBara & ",CD=" & PintCD_S & "-" & PintCD_E & ",AutoRun=" & PblnAutoRun)
            If PblnAutoRun Then DialogResult = DialogResult.Yes
        End Sub

    End Class

End Namespace
