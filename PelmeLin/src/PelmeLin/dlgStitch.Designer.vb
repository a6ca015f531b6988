Imports System.ComponentModel
Imports App
Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgStitch
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgStitch))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SpinnerImages = New System.Windows.Forms.ImageList(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Order21Radio = New System.Windows.Forms.RadioButton()
        Me.Order12Radio = New System.Windows.Forms.RadioButton()
        Me.PrBar = New System.Windows.Forms.ProgressBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Enabled = False
        Me.OK_Button.Location = New System.Drawing.Point(109, 254)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(85, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Tag = StringTable.DecodeString(3192)
        Me.OK_Button.Text = StringTable.DecodeString(10208)
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(200, 254)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(85, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Tag = StringTable.DecodeString(16436)
        Me.Cancel_Button.Text = StringTable.DecodeString(10208)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(187, 106)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(87, 21)
        Me.Button2.TabIndex = 2
        Me.Button2.Tag = StringTable.DecodeString(64053)
        Me.Button2.Text = StringTable.DecodeString(10208)
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(15, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(259, 21)
        Me.Label1.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Location = New System.Drawing.Point(15, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(259, 21)
        Me.Label2.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font(StringTable.DecodeString(3078), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 15)
        Me.Label3.TabIndex = 7
        Me.Label3.Tag = StringTable.DecodeString(64068)
        Me.Label3.Text = StringTable.DecodeString(25927)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(StringTable.DecodeString(3078), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 65)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Tag = StringTable.DecodeString(64053)
        Me.Label4.Text = StringTable.DecodeString(25927)
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'SpinnerImages
        '
        Me.SpinnerImages.ImageStream = CType(resources.GetObject("SpinnerImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SpinnerImages.TransparentColor = System.Drawing.Color.Transparent
        Me.SpinnerImages.Images.SetKeyName(0, StringTable.DecodeString(64114))
        Me.SpinnerImages.Images.SetKeyName(1, StringTable.DecodeString(64137))
        Me.SpinnerImages.Images.SetKeyName(2, StringTable.DecodeString(64160))
        Me.SpinnerImages.Images.SetKeyName(3, StringTable.DecodeString(64183))
        Me.SpinnerImages.Images.SetKeyName(4, StringTable.DecodeString(64206))
        Me.SpinnerImages.Images.SetKeyName(5, StringTable.DecodeString(64229))
        Me.SpinnerImages.Images.SetKeyName(6, StringTable.DecodeString(64252))
        Me.SpinnerImages.Images.SetKeyName(7, StringTable.DecodeString(64275))
        Me.SpinnerImages.Images.SetKeyName(8, StringTable.DecodeString(64298))
        Me.SpinnerImages.Images.SetKeyName(9, StringTable.DecodeString(64321))
        Me.SpinnerImages.Images.SetKeyName(10, StringTable.DecodeString(64344))
        Me.SpinnerImages.Images.SetKeyName(11, StringTable.DecodeString(64367))
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(5, 310)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(128, 128)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Order21Radio)
        Me.GroupBox1.Controls.Add(Me.Order12Radio)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(259, 75)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'Order21Radio
        '
        Me.Order21Radio.AutoSize = True
        Me.Order21Radio.Location = New System.Drawing.Point(69, 42)
        Me.Order21Radio.Name = "Order21Radio"
        Me.Order21Radio.Size = New System.Drawing.Size(41, 17)
        Me.Order21Radio.TabIndex = 1
        Me.Order21Radio.Tag = StringTable.DecodeString(64399)
        Me.Order21Radio.Text = StringTable.DecodeString(3342)
        Me.Order21Radio.UseVisualStyleBackColor = True
        '
        'Order12Radio
        '
        Me.Order12Radio.AutoSize = True
        Me.Order12Radio.Checked = True
        Me.Order12Radio.Location = New System.Drawing.Point(69, 19)
        Me.Order12Radio.Name = "Order12Radio"
        Me.Order12Radio.Size = New System.Drawing.Size(45, 17)
        Me.Order12Radio.TabIndex = 0
        Me.Order12Radio.TabStop = True
        Me.Order12Radio.Tag = StringTable.DecodeString(64423)
        Me.Order12Radio.Text = StringTable.DecodeString(3207)
        Me.Order12Radio.UseVisualStyleBackColor = True
        '
        'PrBar
        '
        Me.PrBar.Location = New System.Drawing.Point(5, 91)
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(257, 15)
        Me.PrBar.TabIndex = 6
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PrBar)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Location = New System.Drawing.Point(13, 133)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(272, 115)
        Me.Panel1.TabIndex = 11
        '
        'dlgStitch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(297, 300)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgStitch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = StringTable.DecodeString(1164)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents SpinnerImages As ImageList
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Order21Radio As RadioButton
    Friend WithEvents Order12Radio As RadioButton
    Friend WithEvents PrBar As ProgressBar
    Friend WithEvents Panel1 As Panel
End Class
End Namespace
