Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgStack
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgStack))
    Me.lblFName = New System.Windows.Forms.Label()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.OK_Button = New System.Windows.Forms.Button()
    Me.Cancel_Button = New System.Windows.Forms.Button()
    Me.PrBar = New System.Windows.Forms.ProgressBar()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.txtIndex = New System.Windows.Forms.TextBox()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'lblFName
    '
    Me.lblFName.AutoSize = True
    Me.lblFName.Location = New System.Drawing.Point(9, 4)
    Me.lblFName.Name = "lblFName"
    Me.lblFName.Size = New System.Drawing.Size(0, 13)
    Me.lblFName.TabIndex = 20
    '
    'Button1
    '
    Me.Button1.BackColor = System.Drawing.SystemColors.Control
    Me.Button1.Location = New System.Drawing.Point(12, 87)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(67, 23)
    Me.Button1.TabIndex = 19
    Me.Button1.Tag = "Stop"
    Me.Button1.Text = "&Stop"
    Me.Button1.UseVisualStyleBackColor = False
    '
    'OK_Button
    '
    Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.OK_Button.BackColor = System.Drawing.SystemColors.Control
    Me.OK_Button.Location = New System.Drawing.Point(83, 87)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(67, 23)
    Me.OK_Button.TabIndex = 16
    Me.OK_Button.Tag = "OK"
    Me.OK_Button.Text = "OK"
    Me.OK_Button.UseVisualStyleBackColor = False
    '
    'Cancel_Button
    '
    Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
    Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel_Button.Location = New System.Drawing.Point(156, 87)
    Me.Cancel_Button.Name = "Cancel_Button"
    Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
    Me.Cancel_Button.TabIndex = 17
    Me.Cancel_Button.Tag = "Cancel"
    Me.Cancel_Button.Text = "Cancel"
    Me.Cancel_Button.UseVisualStyleBackColor = False
    '
    'PrBar
    '
    Me.PrBar.Location = New System.Drawing.Point(11, 66)
    Me.PrBar.Name = "PrBar"
    Me.PrBar.Size = New System.Drawing.Size(214, 16)
    Me.PrBar.TabIndex = 14
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(12, 24)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(92, 13)
    Me.Label1.TabIndex = 13
    Me.Label1.Tag = "dlgSee_label1"
    Me.Label1.Text = "Stack scans only:"
    '
    'txtIndex
    '
    Me.txtIndex.Location = New System.Drawing.Point(15, 42)
    Me.txtIndex.Name = "txtIndex"
    Me.txtIndex.Size = New System.Drawing.Size(46, 20)
    Me.txtIndex.TabIndex = 12
    Me.txtIndex.Text = "1"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(12, 123)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(0, 13)
    Me.Label2.TabIndex = 21
    '
    'dlgStack
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.SystemColors.Control
    Me.ClientSize = New System.Drawing.Size(235, 128)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.lblFName)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.OK_Button)
    Me.Controls.Add(Me.Cancel_Button)
    Me.Controls.Add(Me.PrBar)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.txtIndex)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "dlgStack"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Stack"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

    Friend WithEvents lblFName As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtIndex As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
End Namespace
