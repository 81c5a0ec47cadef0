Partial Public Class AutoRunBatchForm

    Private Const WM_CLOSE As Integer = &H10

    ''' <summary>
    ''' Mono ignores Close() on a disabled form, which .NET closes, so the form is enabled for the close.
    ''' Not while the range dialog runs modally: Mono cannot leave Application.Run when the main form
    ''' closes inside a dialog's loop, and the Shown handler closes the form once the dialog returns.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = WM_CLOSE AndAlso Not Enabled AndAlso (gFrmプリント範囲 Is Nothing OrElse Not gFrmプリント範囲.Modal) Then Enabled = True
        MyBase.WndProc(m)
    End Sub

    ''' <summary>Mono still raises Shown after Close() in Load; .NET does not.</summary>
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If Not IsDisposed Then MyBase.OnShown(e)
    End Sub

End Class
