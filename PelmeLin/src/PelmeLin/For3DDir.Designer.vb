Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class For3DDir
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.DirectoryGroup = New System.Windows.Forms.GroupBox()
        Me.LookForDirectory = New System.Windows.Forms.Button()
        Me.TargetDirectory = New System.Windows.Forms.TextBox()
        Me.DirectoryBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.DirectoryGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(168, 73)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(92, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Tag = "1683"
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(270, 73)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(93, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Tag = "3416"
        Me.Cancel_Button.Text = "Cancel"
        '
        'DirectoryGroup
        '
        Me.DirectoryGroup.Controls.Add(Me.TargetDirectory)
        Me.DirectoryGroup.Location = New System.Drawing.Point(12, 12)
        Me.DirectoryGroup.Name = "DirectoryGroup"
        Me.DirectoryGroup.Size = New System.Drawing.Size(252, 55)
        Me.DirectoryGroup.TabIndex = 36
        Me.DirectoryGroup.TabStop = False
        Me.DirectoryGroup.Tag = "3339"
        Me.DirectoryGroup.Text = "OK"
        '
        'LookForDirectory
        '
        Me.LookForDirectory.Location = New System.Drawing.Point(270, 31)
        Me.LookForDirectory.Name = "LookForDirectory"
        Me.LookForDirectory.Size = New System.Drawing.Size(93, 23)
        Me.LookForDirectory.TabIndex = 12
        Me.LookForDirectory.Tag = "3370"
        Me.LookForDirectory.Text = "OK"
        Me.LookForDirectory.UseVisualStyleBackColor = True
        '
        'TargetDirectory
        '
        Me.TargetDirectory.Location = New System.Drawing.Point(16, 19)
        Me.TargetDirectory.Name = "TargetDirectory"
        Me.TargetDirectory.Size = New System.Drawing.Size(227, 20)
        Me.TargetDirectory.TabIndex = 10
        '
        'For3DDir
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(371, 104)
        Me.Controls.Add(Me.LookForDirectory)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.DirectoryGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "For3DDir"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.DirectoryGroup.ResumeLayout(False)
        Me.DirectoryGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents DirectoryGroup As System.Windows.Forms.GroupBox
    Friend WithEvents LookForDirectory As System.Windows.Forms.Button
    Friend WithEvents TargetDirectory As System.Windows.Forms.TextBox
    Friend WithEvents DirectoryBrowser As System.Windows.Forms.FolderBrowserDialog
End Class
End Namespace
