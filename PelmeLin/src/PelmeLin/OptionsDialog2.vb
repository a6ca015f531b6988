Namespace PelmeLin
''' <summary>The About box Help > About opens: the program's title and version, and an OK button.</summary>
Public Class OptionsDialog2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both labels are AutoSize, so a long title or version string widens the label rather than
    ''' being clipped.
    ''' </summary>
    Friend WithEvents lblTitle As New Label With {.Location = New Point(12, 12), .AutoSize = True}
    Friend WithEvents lblVersion As New Label With {.Location = New Point(12, 36), .AutoSize = True}
    ''' <summary>
    ''' Because the button carries DialogResult.OK, clicking it closes the dialog when shown
    ''' modally, with no Click handler needed.
    ''' </summary>
    Friend WithEvents OK_Button As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(196, 64)}

    Public Sub New()
        Text = "About " & My.Application.Info.Title
        ClientSize = New Size(284, 98)
        FormBorderStyle = FormBorderStyle.FixedDialog
        lblTitle.Text = My.Application.Info.Title
        lblVersion.Text = "Version " & My.Application.Info.Version.ToString()
        ' Enter presses OK from anywhere in the dialog.
        AcceptButton = OK_Button
        Controls.AddRange(New Control() {lblTitle, lblVersion, OK_Button})
    End Sub
End Class
End Namespace
