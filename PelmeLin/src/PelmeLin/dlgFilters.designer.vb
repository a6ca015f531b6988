Namespace PelmeLin
Partial Class dlgFilters
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgFilters))
        Me._lowPassRadio = New System.Windows.Forms.RadioButton()
        Me._highPassRadio = New System.Windows.Forms.RadioButton()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PrBar = New System.Windows.Forms.ProgressBar()
        Me.txtLP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHP = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblX = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblFreq = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rb3 = New System.Windows.Forms.RadioButton()
        Me.rb2 = New System.Windows.Forms.RadioButton()
        Me.rb1 = New System.Windows.Forms.RadioButton()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.lblMHZ = New System.Windows.Forms.Label()
        Me.lblPRINT = New System.Windows.Forms.Label()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.picGRuller = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.picVRuller = New System.Windows.Forms.PictureBox()
        Me.FftPictureBox = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picGRuller, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picVRuller, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FftPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_lowPassRadio
        '
        Me._lowPassRadio.AutoSize = True
        Me._lowPassRadio.Location = New System.Drawing.Point(275, 444)
        Me._lowPassRadio.Name = "rbLP"
        Me._lowPassRadio.Size = New System.Drawing.Size(14, 13)
        Me._lowPassRadio.TabIndex = 55
        Me._lowPassRadio.UseVisualStyleBackColor = True
        '
        '_highPassRadio
        '
        Me._highPassRadio.AutoSize = True
        Me._highPassRadio.Checked = True
        Me._highPassRadio.Location = New System.Drawing.Point(182, 444)
        Me._highPassRadio.Name = "rbHP"
        Me._highPassRadio.Size = New System.Drawing.Size(14, 13)
        Me._highPassRadio.TabIndex = 54
        Me._highPassRadio.TabStop = True
        Me._highPassRadio.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Location = New System.Drawing.Point(371, 390)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(91, 25)
        Me.Button3.TabIndex = 53
        Me.Button3.Tag = "APPLY"
        Me.Button3.Text = "Apply"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PrBar
        '
        Me.PrBar.Location = New System.Drawing.Point(57, 475)
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(529, 11)
        Me.PrBar.TabIndex = 52
        '
        'txtLP
        '
        Me.txtLP.Location = New System.Drawing.Point(295, 440)
        Me.txtLP.Name = "txtLP"
        Me.txtLP.Size = New System.Drawing.Size(70, 20)
        Me.txtLP.TabIndex = 51
        Me.txtLP.Text = "2"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(292, 422)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 50
        Me.Label2.Tag = "MED3D_CHART_LOC"
        Me.Label2.Text = "LP"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(200, 422)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(19, 13)
        Me.Label3.TabIndex = 49
        Me.Label3.Tag = "MED3D_CHART_AMP"
        Me.Label3.Text = "LP"
        '
        'txtHP
        '
        Me.txtHP.Location = New System.Drawing.Point(203, 440)
        Me.txtHP.Name = "txtHP"
        Me.txtHP.Size = New System.Drawing.Size(66, 20)
        Me.txtHP.TabIndex = 48
        Me.txtHP.Text = "2"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 348)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 47
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(6, 493)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(39, 13)
        Me.lblX.TabIndex = 46
        Me.lblX.Text = "Label1"
        Me.lblX.Visible = False
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(468, 440)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(91, 25)
        Me.OK_Button.TabIndex = 45
        Me.OK_Button.Tag = "OK"
        Me.OK_Button.Text = "Ok"
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(45, 8)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(39, 13)
        Me.lblMax.TabIndex = 44
        Me.lblMax.Text = "Label2"
        '
        'lblFreq
        '
        Me.lblFreq.AutoSize = True
        Me.lblFreq.Location = New System.Drawing.Point(530, 9)
        Me.lblFreq.Name = "lblFreq"
        Me.lblFreq.Size = New System.Drawing.Size(39, 13)
        Me.lblFreq.TabIndex = 43
        Me.lblFreq.Text = "Label2"
        Me.lblFreq.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(199, 390)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 25)
        Me.Button2.TabIndex = 42
        Me.Button2.Tag = "MED3D_REDO"
        Me.Button2.Text = "Reset"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(291, 390)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 25)
        Me.Button1.TabIndex = 41
        Me.Button1.Tag = "GEN_PRINT"
        Me.Button1.Text = "Print"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb3)
        Me.GroupBox1.Controls.Add(Me.rb2)
        Me.GroupBox1.Controls.Add(Me.rb1)
        Me.GroupBox1.Location = New System.Drawing.Point(66, 383)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(104, 86)
        Me.GroupBox1.TabIndex = 56
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "GEN_FILTER_TYPES"
        Me.GroupBox1.Text = "LP"
        '
        'rb3
        '
        Me.rb3.AutoSize = True
        Me.rb3.Location = New System.Drawing.Point(7, 37)
        Me.rb3.Name = "rb3"
        Me.rb3.Size = New System.Drawing.Size(37, 17)
        Me.rb3.TabIndex = 2
        Me.rb3.Tag = "FIR"
        Me.rb3.Text = "LP"
        Me.rb3.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Checked = True
        Me.rb2.Location = New System.Drawing.Point(7, 15)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(37, 17)
        Me.rb2.TabIndex = 1
        Me.rb2.TabStop = True
        Me.rb2.Tag = "BUTTERWORTH"
        Me.rb2.Text = "LP"
        Me.rb2.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Location = New System.Drawing.Point(7, 59)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(37, 17)
        Me.rb1.TabIndex = 0
        Me.rb1.Tag = "BANDPASS"
        Me.rb1.Text = "LP"
        Me.rb1.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(371, 440)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(92, 25)
        Me.Button4.TabIndex = 59
        Me.Button4.Tag = "SCRIPT_DOCS/MED3D_APP_SPECTRALFILTER.htm"
        Me.Button4.Text = "LP"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(468, 390)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(91, 25)
        Me.btnStop.TabIndex = 60
        Me.btnStop.Tag = "GEN_STOP"
        Me.btnStop.Text = "LP"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'lblMHZ
        '
        Me.lblMHZ.AutoSize = True
        Me.lblMHZ.BackColor = System.Drawing.Color.Transparent
        Me.lblMHZ.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMHZ.Location = New System.Drawing.Point(288, 372)
        Me.lblMHZ.Name = "lblMHZ"
        Me.lblMHZ.Size = New System.Drawing.Size(19, 14)
        Me.lblMHZ.TabIndex = 61
        Me.lblMHZ.Tag = "MED3D_CHART_VELOCITY"
        Me.lblMHZ.Text = "LP"
        '
        'lblPRINT
        '
        Me.lblPRINT.AutoSize = True
        Me.lblPRINT.Location = New System.Drawing.Point(6, 473)
        Me.lblPRINT.Name = "lblPRINT"
        Me.lblPRINT.Size = New System.Drawing.Size(39, 13)
        Me.lblPRINT.TabIndex = 62
        Me.lblPRINT.Text = "Label2"
        Me.lblPRINT.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'picGRuller
        '
        Me.picGRuller.BackColor = System.Drawing.Color.Transparent
        Me.picGRuller.Location = New System.Drawing.Point(41, 349)
        Me.picGRuller.Name = "picGRuller"
        Me.picGRuller.Size = New System.Drawing.Size(528, 20)
        Me.picGRuller.TabIndex = 39
        Me.picGRuller.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(293, 464)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(68, 8)
        Me.PictureBox2.TabIndex = 58
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.DarkGreen
        Me.PictureBox1.Location = New System.Drawing.Point(204, 465)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 8)
        Me.PictureBox1.TabIndex = 57
        Me.PictureBox1.TabStop = False
        '
        'picVRuller
        '
        Me.picVRuller.Location = New System.Drawing.Point(9, 25)
        Me.picVRuller.Name = "picVRuller"
        Me.picVRuller.Size = New System.Drawing.Size(32, 345)
        Me.picVRuller.TabIndex = 40
        Me.picVRuller.TabStop = False
        '
        'FftPictureBox
        '
        Me.FftPictureBox.BackColor = System.Drawing.Color.White
        Me.FftPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FftPictureBox.Location = New System.Drawing.Point(47, 25)
        Me.FftPictureBox.Name = "picFFT"
        Me.FftPictureBox.Size = New System.Drawing.Size(529, 322)
        Me.FftPictureBox.TabIndex = 38
        Me.FftPictureBox.TabStop = False
        '
        'dlgFilters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(598, 493)
        Me.Controls.Add(Me.lblPRINT)
        Me.Controls.Add(Me.picGRuller)
        Me.Controls.Add(Me.lblMHZ)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me._lowPassRadio)
        Me.Controls.Add(Me._highPassRadio)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.PrBar)
        Me.Controls.Add(Me.txtLP)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtHP)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.lblFreq)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.picVRuller)
        Me.Controls.Add(Me.FftPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgFilters"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picGRuller, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picVRuller, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FftPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents _lowPassRadio As System.Windows.Forms.RadioButton
    Friend WithEvents _highPassRadio As System.Windows.Forms.RadioButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents txtLP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHP As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblFreq As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
End Namespace
