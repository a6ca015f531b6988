' This dialog names itself after the file being imported, and its title and button caption come
' from StatusMessages lookups. Its button asks the import to stop, marks the load as failed and
' re-enables the main window's menu and tool strips.
Imports App

Namespace PelmeLin
Public Class dlgImportFile

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        StopRequested = True
        MDIParent1.MenuStrip.Enabled = True
        MDIParent1.ToolStrip.Enabled = True
        LoadSucceeded = False

    End Sub

    Private Sub dlgImportFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        OpenedFileName = My.Computer.FileSystem.GetName(OpenedFilePath)

        StatusMessages.StatusText = "VAR_dlgImportFile"
        StatusMessages.Show2()
        ' The title is copied out now because the next lookup sets StatusMessages again.
        Dim sTitle As String = StatusMessages.Value2

        StatusMessages.StatusText = CStr(Button1.Tag)
        StatusMessages.Show2()
        Button1.Text = StatusMessages.Value2

        Me.Text = sTitle & ": " & OpenedFileName

        Me.WindowState = FormWindowState.Normal

    End Sub

End Class
End Namespace
