Namespace PelmeLin
''' <summary>
''' The multiview dialog MDIParent1.CallMultiview opens: lstSource lists the open profiles, and a
''' double click (or Add) moves one into lstRes, the profiles chosen for the multiview.
''' </summary>
Public Class ExportDialog
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstSource As New ListBox With {.Location = New Point(8, 8), .Size = New Size(200, 160)}
    Friend WithEvents lstRes As New ListBox With {.Location = New Point(296, 8), .Size = New Size(200, 160)}
    Friend WithEvents btnAdd As New Button With {.Text = ">>", .Location = New Point(220, 70), .Size = New Size(64, 24)}
    Friend WithEvents OK_Button As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(340, 180)}
    Friend WithEvents Cancel_Button As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(420, 180)}

    Public Sub New()
        Text = "Multiview"
        ClientSize = New Size(504, 212)
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        Controls.AddRange(New Control() {lstSource, lstRes, btnAdd, OK_Button, Cancel_Button})
    End Sub

    Private Sub AddSelected(sender As Object, e As EventArgs) Handles btnAdd.Click, lstSource.DoubleClick
        If lstSource.SelectedItem IsNot Nothing AndAlso Not lstRes.Items.Contains(lstSource.SelectedItem) Then lstRes.Items.Add(lstSource.SelectedItem)
    End Sub
End Class
End Namespace
