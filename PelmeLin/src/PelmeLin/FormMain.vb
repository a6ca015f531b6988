Namespace PelmeLin
''' <summary>
''' Stand-in for the 3D project window that For3DDir opens once a project folder is chosen. The 3D
''' viewer itself is a separate renderer and is not rebuilt here: this window only lists the data
''' files of the chosen folder (PathSettings.DataFolder).
''' </summary>
Public Class FormMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstFiles As New System.Windows.Forms.ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        Controls.Add(lstFiles)
    End Sub

    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Text = PathSettings.DataFolder
        lstFiles.Items.Clear()
        If System.IO.Directory.Exists(PathSettings.DataFolder) Then
            lstFiles.Items.AddRange(System.IO.Directory.GetFiles(PathSettings.DataFolder))
        End If
    End Sub
End Class
End Namespace
