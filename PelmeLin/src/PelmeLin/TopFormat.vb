' Dialog form whose button handlers set OK or Cancel as the dialog result and then close it.
Namespace PelmeLin
Public Class TopFormat

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs)
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    ''' <summary>
    ''' Wired to Button1's click, this closes without setting DialogResult.
    ''' </summary>
    Private Sub pb_showout_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Close()
    End Sub
End Class
End Namespace
