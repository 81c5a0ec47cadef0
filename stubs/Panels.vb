' Stand-ins for the common screen parts of the back office (header panel, function-key footer, text box),
' which are not part of this project.

Namespace cntHaedPanel86

    ''' <summary>Header: 0 title, 1 program id, 2 version, 3-8 store/terminal/staff label and value, 11 printer.</summary>
    Public Class cntHeadPanel86
        Inherits UserControl

        Public mcntHP_NAME(11) As String
        Private mlbl(11) As Label

        Public Sub New()
            BackColor = Color.Navy
            For i As Integer = 0 To 11
                mlbl(i) = New Label With {.AutoSize = True, .ForeColor = Color.White}
                Controls.Add(mlbl(i))
            Next
            mlbl(0).Font = New Font(Font.FontFamily, 14)
            mlbl(0).Location = New Point(8, 8)
            mlbl(1).Location = New Point(8, 50)
            mlbl(2).Location = New Point(100, 50)
            For i As Integer = 3 To 8
                mlbl(i).Location = New Point(400 + ((i - 3) \ 2) * 130 + ((i - 3) Mod 2) * 75, 50)
            Next
            mlbl(11).Location = New Point(420, 12)
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To 11
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 11
                mlbl(i).Text = mcntHP_NAME(i)
            Next
        End Sub

    End Class

End Namespace

Namespace cntFkeyPanel86

    ''' <summary>Function-key footer: keys 1-24 in two rows, a message line and a progress bar.</summary>
    Public Class cntFkeyPanel86
        Inherits UserControl

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer

        Public Event cntFkey_Down(ByVal e As Integer)

        Private mbtn(24) As Button
        Private mlblMsg As New Label With {.Location = New Point(4, 4), .Size = New Size(560, 18)}
        Private mpbr As New ProgressBar With {.Location = New Point(570, 4), .Size = New Size(220, 16)}

        Public Sub New()
            Controls.Add(mlblMsg)
            Controls.Add(mpbr)
            For i As Integer = 1 To 24
                mbtn(i) = New Button With {.Tag = i, .Size = New Size(64, 34), .TabStop = False,
                    .Location = New Point(4 + ((i - 1) Mod 12) * 66, 26 + ((i - 1) \ 12) * 36)}
                AddHandler mbtn(i).Click, AddressOf subBtn_Click
                Controls.Add(mbtn(i))
            Next
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = Color.LightGray
                mcntFPcolFColor(i) = Color.Black
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0
            mcntFPintPbar(1) = 0
        End Sub

        ''' <summary>1 draws the keys, 5 shows the message, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For i As Integer = 1 To 24
                        mbtn(i).Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                        mbtn(i).BackColor = mcntFPcolBColor(i)
                        mbtn(i).ForeColor = mcntFPcolFColor(i)
                        mbtn(i).Visible = mcntFPintF_FUNC(i)
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Refresh()
                Case 6
                    mpbr.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
            End Select
        End Sub

        ''' <summary>Raises cntFkey_Down when key n and slot 0 are on.</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If mcntFPintF_FUNC(0) AndAlso mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub

        Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub

    End Class

End Namespace

Namespace NnsTextBox

    Public Class NnsTextBox
        Inherits TextBox
    End Class

End Namespace
