Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RulersSettings
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RulersSettings))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ShowLeb = New System.Windows.Forms.CheckBox()
        Me.cmbMetrik = New System.Windows.Forms.ComboBox()
        Me.btnChangeColor = New System.Windows.Forms.Button()
        Me.cmbImperial = New System.Windows.Forms.ComboBox()
        Me.cmbUnits = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.L_show = New System.Windows.Forms.CheckBox()
        Me.cmbL_mode = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.R_show = New System.Windows.Forms.CheckBox()
        Me.cmbR_mode = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.G_Show = New System.Windows.Forms.CheckBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApplay = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.ColorSelector = New System.Windows.Forms.ColorDialog()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.ShowLeb)
        Me.GroupBox1.Controls.Add(Me.cmbMetrik)
        Me.GroupBox1.Controls.Add(Me.btnChangeColor)
        Me.GroupBox1.Controls.Add(Me.cmbImperial)
        Me.GroupBox1.Controls.Add(Me.cmbUnits)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(31, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(199, 121)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "l"
        Me.GroupBox1.Text = "Chart Settings"
        '
        'ShowLeb
        '
        Me.ShowLeb.AutoSize = True
        Me.ShowLeb.Location = New System.Drawing.Point(8, 96)
        Me.ShowLeb.Name = "ShowLeb"
        Me.ShowLeb.Size = New System.Drawing.Size(94, 19)
        Me.ShowLeb.TabIndex = 33
        Me.ShowLeb.Tag = "retextcaptions"
        Me.ShowLeb.Text = "Show Ñaptions"
        Me.ShowLeb.UseVisualStyleBackColor = True
        '
        'cmbMetrik
        '
        Me.cmbMetrik.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMetrik.FormattingEnabled = True
        Me.cmbMetrik.Items.AddRange(New Object() {"Metric", "Nautical"})
        Me.cmbMetrik.Location = New System.Drawing.Point(102, 35)
        Me.cmbMetrik.Name = "cmbMetrik"
        Me.cmbMetrik.Size = New System.Drawing.Size(72, 23)
        Me.cmbMetrik.TabIndex = 31
        '
        'btnChangeColor
        '
        Me.btnChangeColor.Location = New System.Drawing.Point(8, 64)
        Me.btnChangeColor.Name = "btnChangeColor"
        Me.btnChangeColor.Size = New System.Drawing.Size(88, 23)
        Me.btnChangeColor.TabIndex = 30
        Me.btnChangeColor.Tag = "bapplysel"
        Me.btnChangeColor.Text = "Select color"
        Me.btnChangeColor.UseVisualStyleBackColor = True
        '
        'cmbImperial
        '
        Me.cmbImperial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImperial.FormattingEnabled = True
        Me.cmbImperial.Items.AddRange(New Object() {"US", "UK"})
        Me.cmbImperial.Location = New System.Drawing.Point(102, 35)
        Me.cmbImperial.Name = "cmbImperial"
        Me.cmbImperial.Size = New System.Drawing.Size(72, 23)
        Me.cmbImperial.TabIndex = 29
        '
        'cmbUnits
        '
        Me.cmbUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnits.FormattingEnabled = True
        Me.cmbUnits.Items.AddRange(New Object() {"Metric", "Imperial"})
        Me.cmbUnits.Location = New System.Drawing.Point(8, 35)
        Me.cmbUnits.Name = "cmbUnits"
        Me.cmbUnits.Size = New System.Drawing.Size(88, 23)
        Me.cmbUnits.TabIndex = 28
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 15)
        Me.Label4.TabIndex = 27
        Me.Label4.Tag = "lunits"
        Me.Label4.Text = "Units"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.L_show)
        Me.GroupBox2.Controls.Add(Me.cmbL_mode)
        Me.GroupBox2.Location = New System.Drawing.Point(31, 249)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(174, 52)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "l"
        Me.GroupBox2.Text = "Left Scale"
        '
        'L_show
        '
        Me.L_show.AutoSize = True
        Me.L_show.Location = New System.Drawing.Point(102, 16)
        Me.L_show.Name = "L_show"
        Me.L_show.Size = New System.Drawing.Size(57, 19)
        Me.L_show.TabIndex = 2
        Me.L_show.Tag = "shownml"
        Me.L_show.Text = "Show"
        Me.L_show.UseVisualStyleBackColor = True
        '
        'cmbL_mode
        '
        Me.cmbL_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbL_mode.FormattingEnabled = True
        Me.cmbL_mode.Location = New System.Drawing.Point(8, 16)
        Me.cmbL_mode.Name = "cmbL_mode"
        Me.cmbL_mode.Size = New System.Drawing.Size(88, 23)
        Me.cmbL_mode.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.R_show)
        Me.GroupBox3.Controls.Add(Me.cmbR_mode)
        Me.GroupBox3.Location = New System.Drawing.Point(31, 196)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(174, 47)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "r"
        Me.GroupBox3.Text = "Right Scale"
        '
        'R_show
        '
        Me.R_show.AutoSize = True
        Me.R_show.Location = New System.Drawing.Point(102, 16)
        Me.R_show.Name = "R_show"
        Me.R_show.Size = New System.Drawing.Size(57, 19)
        Me.R_show.TabIndex = 3
        Me.R_show.Tag = "shownml"
        Me.R_show.Text = "Show"
        Me.R_show.UseVisualStyleBackColor = True
        '
        'cmbR_mode
        '
        Me.cmbR_mode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbR_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbR_mode.FormattingEnabled = True
        Me.cmbR_mode.Location = New System.Drawing.Point(8, 16)
        Me.cmbR_mode.Name = "cmbR_mode"
        Me.cmbR_mode.Size = New System.Drawing.Size(88, 23)
        Me.cmbR_mode.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.G_Show)
        Me.GroupBox4.Controls.Add(Me.ComboBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(31, 139)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(174, 51)
        Me.GroupBox4.TabIndex = 30
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Tag = "g"
        Me.GroupBox4.Text = "Grid"
        '
        'G_Show
        '
        Me.G_Show.AutoSize = True
        Me.G_Show.Location = New System.Drawing.Point(102, 16)
        Me.G_Show.Name = "G_Show"
        Me.G_Show.Size = New System.Drawing.Size(60, 19)
        Me.G_Show.TabIndex = 4
        Me.G_Show.Tag = "shownml"
        Me.G_Show.Text = "Online"
        Me.G_Show.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(8, 16)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(88, 23)
        Me.ComboBox1.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(160, 307)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(65, 23)
        Me.btnCancel.TabIndex = 31
        Me.btnCancel.Tag = "bcancel"
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApplay
        '
        Me.btnApplay.Location = New System.Drawing.Point(86, 307)
        Me.btnApplay.Name = "btnApplay"
        Me.btnApplay.Size = New System.Drawing.Size(65, 23)
        Me.btnApplay.TabIndex = 32
        Me.btnApplay.Tag = "bapply"
        Me.btnApplay.Text = "Apply"
        Me.btnApplay.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 307)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(65, 23)
        Me.btnOK.TabIndex = 33
        Me.btnOK.Tag = "bok"
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(103, 67)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(70, 19)
        Me.PictureBox1.TabIndex = 34
        Me.PictureBox1.TabStop = False
        '
        'RulersSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(242, 347)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnApplay)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RulersSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wiggle Detection Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnChangeColor As System.Windows.Forms.Button
    Friend WithEvents cmbImperial As System.Windows.Forms.ComboBox
    Friend WithEvents cmbUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbL_mode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbR_mode As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMetrik As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApplay As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ColorSelector As System.Windows.Forms.ColorDialog
    Friend WithEvents L_show As System.Windows.Forms.CheckBox
    Friend WithEvents R_show As System.Windows.Forms.CheckBox
    Friend WithEvents ShowLeb As System.Windows.Forms.CheckBox
    Friend WithEvents G_Show As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
End Namespace
