' Cancel click turns on the runtime Muted flag, returns Cancel as the dialog result, then closes
' the form.
Namespace PelmeLin
Partial Class CustomReport
    Inherits System.Windows.Forms.Form

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        App.RuntimeOptions.Muted = True
        ' Set before Close so a caller using ShowDialog reads Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
