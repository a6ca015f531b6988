Namespace PelmeLin
Partial Class GPSPos
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GPSPos))
        Me.lblGPSName = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.IncludeGridCheckBox = New System.Windows.Forms.CheckBox
        Me.cmbDec = New System.Windows.Forms.ComboBox
        Me.lstGridName = New System.Windows.Forms.ComboBox
        Me.cmbData = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.label10 = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbDown = New System.Windows.Forms.RadioButton
        Me.UpDirectionRadio = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.txtMarkersD = New System.Windows.Forms.TextBox
        Me.UseGpsCheckBox = New System.Windows.Forms.CheckBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.UseSmaCheckBox = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmbBoxLL = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.FormatComboBox = New System.Windows.Forms.ComboBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.ColorDialog = New System.Windows.Forms.ColorDialog
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog
        Me.Apply = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.optSW = New System.Windows.Forms.RadioButton
        Me.optGPS = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbDMode = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblMinV = New System.Windows.Forms.Label
        Me.DatumInd = New System.Windows.Forms.ComboBox
        Me.cmbDataIndex = New System.Windows.Forms.ComboBox
        Me.lstGridIndex = New System.Windows.Forms.ListBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblGPS = New System.Windows.Forms.Label
        Me.lblSoftV = New System.Windows.Forms.Label
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblGPSName
        '
        Me.lblGPSName.BackColor = System.Drawing.Color.White
        Me.lblGPSName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGPSName.Location = New System.Drawing.Point(12, 20)
        Me.lblGPSName.Name = "lblGPSName"
        Me.lblGPSName.Size = New System.Drawing.Size(392, 20)
        Me.lblGPSName.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 43)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(392, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Tag = ""
        Me.Button1.Text = "Ανέβασμα στο GPS"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.IncludeGridCheckBox)
        Me.GroupBox4.Controls.Add(Me.cmbDec)
        Me.GroupBox4.Controls.Add(Me.lstGridName)
        Me.GroupBox4.Controls.Add(Me.cmbData)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.label10)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 73)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(187, 160)
        Me.GroupBox4.TabIndex = 48
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Tag = "Συντεταγμένες"
        Me.GroupBox4.Text = " "
        '
        'IncludeGridCheckBox
        '
        Me.IncludeGridCheckBox.AutoSize = True
        Me.IncludeGridCheckBox.Checked = True
        Me.IncludeGridCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeGridCheckBox.Location = New System.Drawing.Point(6, 96)
        Me.IncludeGridCheckBox.Name = "chNgr"
        Me.IncludeGridCheckBox.Size = New System.Drawing.Size(38, 17)
        Me.IncludeGridCheckBox.TabIndex = 80
        Me.IncludeGridCheckBox.Tag = "Ν.Γ.R"
        Me.IncludeGridCheckBox.Text = " "
        Me.IncludeGridCheckBox.UseVisualStyleBackColor = True
        '
        'cmbDec
        '
        Me.cmbDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDec.FormattingEnabled = True
        Me.cmbDec.Location = New System.Drawing.Point(7, 133)
        Me.cmbDec.Name = "cmbDec"
        Me.cmbDec.Size = New System.Drawing.Size(44, 21)
        Me.cmbDec.TabIndex = 14
        '
        'lstGridName
        '
        Me.lstGridName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstGridName.FormattingEnabled = True
        Me.lstGridName.Location = New System.Drawing.Point(6, 66)
        Me.lstGridName.Name = "lstGridName"
        Me.lstGridName.Size = New System.Drawing.Size(166, 21)
        Me.lstGridName.TabIndex = 79
        '
        'cmbData
        '
        Me.cmbData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbData.FormattingEnabled = True
        Me.cmbData.Location = New System.Drawing.Point(6, 29)
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Size = New System.Drawing.Size(166, 21)
        Me.cmbData.TabIndex = 78
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(19, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Tag = "Datum"
        Me.Label4.Text = " "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Tag = "Δεκαδικά"
        Me.Label5.Text = " "
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(6, 50)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(19, 13)
        Me.label10.TabIndex = 10
        Me.label10.Tag = "Συντεταγμένες"
        Me.label10.Text = " "
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(17, 42)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(38, 17)
        Me.CheckBox1.TabIndex = 12
        Me.CheckBox1.Tag = "DGPS"
        Me.CheckBox1.Text = " "
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbDown)
        Me.GroupBox2.Controls.Add(Me.UpDirectionRadio)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.txtMarkersD)
        Me.GroupBox2.Controls.Add(Me.UseGpsCheckBox)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.UseSmaCheckBox)
        Me.GroupBox2.Location = New System.Drawing.Point(205, 73)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(199, 160)
        Me.GroupBox2.TabIndex = 49
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "Ανενεργές Σημεία GPS"
        Me.GroupBox2.Text = "  "
        '
        'rbDown
        '
        Me.rbDown.AutoSize = True
        Me.rbDown.Location = New System.Drawing.Point(127, 137)
        Me.rbDown.Name = "rbDown"
        Me.rbDown.Size = New System.Drawing.Size(53, 17)
        Me.rbDown.TabIndex = 71
        Me.rbDown.TabStop = True
        Me.rbDown.Tag = "Προς τα κάτω"
        Me.rbDown.Text = "Κάτω"
        Me.rbDown.UseVisualStyleBackColor = True
        '
        'UpDirectionRadio
        '
        Me.UpDirectionRadio.AutoSize = True
        Me.UpDirectionRadio.Location = New System.Drawing.Point(69, 137)
        Me.UpDirectionRadio.Name = "rbUp"
        Me.UpDirectionRadio.Size = New System.Drawing.Size(39, 17)
        Me.UpDirectionRadio.TabIndex = 70
        Me.UpDirectionRadio.TabStop = True
        Me.UpDirectionRadio.Tag = "Προς τα πάνω"
        Me.UpDirectionRadio.Text = "Πάνω"
        Me.UpDirectionRadio.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 139)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(23, 13)
        Me.Label6.TabIndex = 69
        Me.Label6.Tag = "Διεύθυνση"
        Me.Label6.Text = "Dir"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(47, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 13)
        Me.Label1.TabIndex = 68
        Me.Label1.Tag = "Επιλέξτε χρώμα"
        Me.Label1.Text = " "
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(17, 113)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(24, 23)
        Me.Button2.TabIndex = 67
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtMarkersD
        '
        Me.txtMarkersD.Location = New System.Drawing.Point(17, 87)
        Me.txtMarkersD.Name = "txtMarkersD"
        Me.txtMarkersD.Size = New System.Drawing.Size(35, 20)
        Me.txtMarkersD.TabIndex = 65
        Me.txtMarkersD.Text = "2"
        '
        'UseGpsCheckBox
        '
        Me.UseGpsCheckBox.AutoSize = True
        Me.UseGpsCheckBox.Checked = True
        Me.UseGpsCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseGpsCheckBox.Location = New System.Drawing.Point(17, 64)
        Me.UseGpsCheckBox.Name = "chSgps"
        Me.UseGpsCheckBox.Size = New System.Drawing.Size(38, 17)
        Me.UseGpsCheckBox.TabIndex = 66
        Me.UseGpsCheckBox.Tag = "Χαρακτηριστικά"
        Me.UseGpsCheckBox.Text = " "
        Me.UseGpsCheckBox.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(53, 90)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(15, 13)
        Me.Label14.TabIndex = 64
        Me.Label14.Tag = "Διάμετρος"
        Me.Label14.Text = "  "
        '
        'UseSmaCheckBox
        '
        Me.UseSmaCheckBox.AutoSize = True
        Me.UseSmaCheckBox.Location = New System.Drawing.Point(17, 19)
        Me.UseSmaCheckBox.Name = "chSUs"
        Me.UseSmaCheckBox.Size = New System.Drawing.Size(38, 17)
        Me.UseSmaCheckBox.TabIndex = 0
        Me.UseSmaCheckBox.Tag = "Εμφανίζονται στο Χάρτη"
        Me.UseSmaCheckBox.Text = " "
        Me.UseSmaCheckBox.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Enabled = False
        Me.CheckBox3.Location = New System.Drawing.Point(6, 89)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(38, 17)
        Me.CheckBox3.TabIndex = 60
        Me.CheckBox3.Tag = "Ανεμος"
        Me.CheckBox3.Text = " "
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmbBoxLL)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.FormatComboBox)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Location = New System.Drawing.Point(205, 239)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(199, 116)
        Me.GroupBox3.TabIndex = 50
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "Συνάρτηση Fill"
        Me.GroupBox3.Text = " "
        '
        'cmbBoxLL
        '
        Me.cmbBoxLL.FormattingEnabled = True
        Me.cmbBoxLL.Location = New System.Drawing.Point(17, 59)
        Me.cmbBoxLL.Name = "cmbBoxLL"
        Me.cmbBoxLL.Size = New System.Drawing.Size(118, 21)
        Me.cmbBoxLL.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(17, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(19, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Tag = "Χρήστης"
        Me.Label7.Text = " "
        '
        'FormatComboBox
        '
        Me.FormatComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FormatComboBox.FormattingEnabled = True
        Me.FormatComboBox.Items.AddRange(New Object() {"Χρήστης", "Αυτόματα", "Κατάλογος"})
        Me.FormatComboBox.Location = New System.Drawing.Point(17, 19)
        Me.FormatComboBox.Name = "cmbFF"
        Me.FormatComboBox.Size = New System.Drawing.Size(116, 21)
        Me.FormatComboBox.TabIndex = 9
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(17, 85)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(116, 23)
        Me.Button3.TabIndex = 1
        Me.Button3.Tag = "Fill φακέλου"
        Me.Button3.Text = " "
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(12, 361)
        Me.ProgressBar.Name = "pb"
        Me.ProgressBar.Size = New System.Drawing.Size(392, 14)
        Me.ProgressBar.TabIndex = 51
        Me.ProgressBar.Visible = False
        '
        'SaveDialog
        '
        Me.SaveDialog.OverwritePrompt = False
        '
        'Apply
        '
        Me.Apply.Location = New System.Drawing.Point(120, 381)
        Me.Apply.Name = "Apply"
        Me.Apply.Size = New System.Drawing.Size(90, 24)
        Me.Apply.TabIndex = 70
        Me.Apply.Tag = "Εφαρμογή"
        Me.Apply.Text = "  "
        Me.Apply.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(217, 381)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(90, 24)
        Me.OK_Button.TabIndex = 71
        Me.OK_Button.Tag = "ΟΚ"
        Me.OK_Button.Text = " "
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(312, 381)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(90, 24)
        Me.Cancel_Button.TabIndex = 72
        Me.Cancel_Button.Tag = "Άκυρο"
        Me.Cancel_Button.Text = " "
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBox3)
        Me.GroupBox5.Controls.Add(Me.optSW)
        Me.GroupBox5.Controls.Add(Me.optGPS)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.cmbDMode)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 239)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(187, 116)
        Me.GroupBox5.TabIndex = 73
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Tag = "Δεδομένα Εισόδου"
        Me.GroupBox5.Text = " "
        '
        'optSW
        '
        Me.optSW.AutoSize = True
        Me.optSW.Location = New System.Drawing.Point(84, 19)
        Me.optSW.Name = "optSW"
        Me.optSW.Size = New System.Drawing.Size(37, 17)
        Me.optSW.TabIndex = 59
        Me.optSW.Tag = "Εργασίας"
        Me.optSW.Text = " "
        Me.optSW.UseVisualStyleBackColor = True
        '
        'optGPS
        '
        Me.optGPS.AutoSize = True
        Me.optGPS.Checked = True
        Me.optGPS.Location = New System.Drawing.Point(6, 19)
        Me.optGPS.Name = "optGPS"
        Me.optGPS.Size = New System.Drawing.Size(37, 17)
        Me.optGPS.TabIndex = 58
        Me.optGPS.TabStop = True
        Me.optGPS.Tag = "GPS"
        Me.optGPS.Text = " "
        Me.optGPS.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(15, 13)
        Me.Label2.TabIndex = 55
        Me.Label2.Tag = "Πηγή"
        Me.Label2.Text = "  "
        '
        'cmbDMode
        '
        Me.cmbDMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDMode.FormattingEnabled = True
        Me.cmbDMode.Location = New System.Drawing.Point(6, 54)
        Me.cmbDMode.Name = "cmbDMode"
        Me.cmbDMode.Size = New System.Drawing.Size(166, 21)
        Me.cmbDMode.TabIndex = 54
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 472)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "Lansania:"
        Me.Label3.Visible = False
        '
        'lblMinV
        '
        Me.lblMinV.AutoSize = True
        Me.lblMinV.Location = New System.Drawing.Point(6, 498)
        Me.lblMinV.Name = "lblMinV"
        Me.lblMinV.Size = New System.Drawing.Size(13, 13)
        Me.lblMinV.TabIndex = 75
        Me.lblMinV.Text = "  "
        Me.lblMinV.Visible = False
        '
        'DatumInd
        '
        Me.DatumInd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatumInd.FormattingEnabled = True
        Me.DatumInd.Location = New System.Drawing.Point(804, 25)
        Me.DatumInd.Name = "DatumInd"
        Me.DatumInd.Size = New System.Drawing.Size(147, 21)
        Me.DatumInd.TabIndex = 76
        '
        'cmbDataIndex
        '
        Me.cmbDataIndex.FormattingEnabled = True
        Me.cmbDataIndex.Location = New System.Drawing.Point(819, 55)
        Me.cmbDataIndex.Name = "cmbDataIndex"
        Me.cmbDataIndex.Size = New System.Drawing.Size(121, 21)
        Me.cmbDataIndex.TabIndex = 77
        '
        'lstGridIndex
        '
        Me.lstGridIndex.FormattingEnabled = True
        Me.lstGridIndex.Location = New System.Drawing.Point(819, 92)
        Me.lstGridIndex.Name = "lstGridIndex"
        Me.lstGridIndex.Size = New System.Drawing.Size(159, 69)
        Me.lstGridIndex.TabIndex = 78
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(978, 176)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 13)
        Me.Label8.TabIndex = 80
        Me.Label8.Text = "Label8"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(760, 198)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 81
        Me.Label9.Text = "Label9"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(570, 391)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(45, 13)
        Me.Label11.TabIndex = 82
        Me.Label11.Text = "Label11"
        Me.Label11.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Red
        Me.Label12.Location = New System.Drawing.Point(12, 411)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(45, 13)
        Me.Label12.TabIndex = 83
        Me.Label12.Text = "Label12"
        '
        'lblGPS
        '
        Me.lblGPS.AutoSize = True
        Me.lblGPS.Location = New System.Drawing.Point(410, 49)
        Me.lblGPS.Name = "lblGPS"
        Me.lblGPS.Size = New System.Drawing.Size(13, 13)
        Me.lblGPS.TabIndex = 84
        Me.lblGPS.Text = "  "
        Me.lblGPS.Visible = False
        '
        'lblSoftV
        '
        Me.lblSoftV.AutoSize = True
        Me.lblSoftV.Location = New System.Drawing.Point(274, 411)
        Me.lblSoftV.Name = "lblSoftV"
        Me.lblSoftV.Size = New System.Drawing.Size(15, 13)
        Me.lblSoftV.TabIndex = 85
        Me.lblSoftV.Text = "  "
        Me.lblSoftV.Visible = False
        '
        'GPSPos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(414, 427)
        Me.Controls.Add(Me.lblSoftV)
        Me.Controls.Add(Me.lblGPS)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lstGridIndex)
        Me.Controls.Add(Me.cmbDataIndex)
        Me.Controls.Add(Me.DatumInd)
        Me.Controls.Add(Me.lblMinV)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Apply)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblGPSName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GPSPos"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
