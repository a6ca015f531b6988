Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Migration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Migration))
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.rbSamp = New System.Windows.Forms.RadioButton()
        Me.rbTime = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.txtGain = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtApert = New System.Windows.Forms.TextBox()
        Me.PrBar = New System.Windows.Forms.ProgressBar()
        Me.lblFName = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 53)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(19, 13)
        Me.Label12.TabIndex = 15
        Me.Label12.Tag = "1579"
        Me.Label12.Text = "до"
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(6, 70)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(36, 20)
        Me.txtEnd.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 14)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(19, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Tag = "1091"
        Me.Label11.Text = "от"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(11, 71)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(72, 20)
        Me.TextBox1.TabIndex = 18
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 55)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Tag = "1572"
        Me.Label1.Text = "За:"
        '
        'txtStart
        '
        Me.txtStart.BackColor = System.Drawing.SystemColors.Window
        Me.txtStart.Location = New System.Drawing.Point(6, 31)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(36, 20)
        Me.txtStart.TabIndex = 12
        '
        'rbSamp
        '
        Me.rbSamp.AutoSize = True
        Me.rbSamp.Checked = True
        Me.rbSamp.Location = New System.Drawing.Point(6, 93)
        Me.rbSamp.Name = "rbSamp"
        Me.rbSamp.Size = New System.Drawing.Size(37, 17)
        Me.rbSamp.TabIndex = 11
        Me.rbSamp.TabStop = True
        Me.rbSamp.Tag = "1582"
        Me.rbSamp.Text = "по"
        Me.rbSamp.UseVisualStyleBackColor = True
        '
        'rbTime
        '
        Me.rbTime.AutoSize = True
        Me.rbTime.Location = New System.Drawing.Point(6, 116)
        Me.rbTime.Name = "rbTime"
        Me.rbTime.Size = New System.Drawing.Size(37, 17)
        Me.rbTime.TabIndex = 10
        Me.rbTime.Tag = "1582"
        Me.rbTime.Text = "по"
        Me.rbTime.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtEnd)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtStart)
        Me.GroupBox2.Controls.Add(Me.rbSamp)
        Me.GroupBox2.Controls.Add(Me.rbTime)
        Me.GroupBox2.Location = New System.Drawing.Point(168, 29)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(127, 143)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Tag = "1572"
        Me.Label2.Text = "От:"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(107, 207)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(88, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Tag = "1084"
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(202, 207)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(88, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Tag = "1008"
        Me.Cancel_Button.Text = "Отказ"
        '
        'txtGain
        '
        Me.txtGain.Location = New System.Drawing.Point(11, 110)
        Me.txtGain.Name = "txtGain"
        Me.txtGain.Size = New System.Drawing.Size(70, 20)
        Me.txtGain.TabIndex = 22
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtGain)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtApert)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(150, 144)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 17)
        Me.Label3.TabIndex = 21
        Me.Label3.Tag = "1606"
        Me.Label3.Text = "F:"
        Me.Label3.UseCompatibleTextRendering = True
        '
        'txtApert
        '
        Me.txtApert.Location = New System.Drawing.Point(11, 32)
        Me.txtApert.Name = "txtApert"
        Me.txtApert.Size = New System.Drawing.Size(74, 20)
        Me.txtApert.TabIndex = 20
        '
        'PrBar
        '
        Me.PrBar.Location = New System.Drawing.Point(12, 178)
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(283, 15)
        Me.PrBar.TabIndex = 20
        '
        'lblFName
        '
        Me.lblFName.AutoSize = True
        Me.lblFName.BackColor = System.Drawing.Color.Transparent
        Me.lblFName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFName.Location = New System.Drawing.Point(12, 10)
        Me.lblFName.Name = "lblFName"
        Me.lblFName.Size = New System.Drawing.Size(0, 15)
        Me.lblFName.TabIndex = 21
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 207)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 23)
        Me.Button1.TabIndex = 24
        Me.Button1.Tag = "1090"
        Me.Button1.Text = "Бутон 1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Migration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(309, 242)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PrBar)
        Me.Controls.Add(Me.lblFName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Migration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents rbSamp As System.Windows.Forms.RadioButton
    Friend WithEvents rbTime As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtGain As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtApert As System.Windows.Forms.TextBox
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFName As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
End Namespace
