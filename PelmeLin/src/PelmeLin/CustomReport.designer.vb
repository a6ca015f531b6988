Namespace PelmeLin
Partial Class CustomReport
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomReport))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.chMax = New System.Windows.Forms.CheckBox()
        Me.LengthCombo = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbWidth = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbDataIndex = New System.Windows.Forms.ComboBox()
        Me.DatumInd = New System.Windows.Forms.ComboBox()
        Me.lstGridIndex = New System.Windows.Forms.ListBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lstColor = New System.Windows.Forms.ListBox()
        Me.XYCheck = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.chDist = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TransCheck = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.LatLonCheck = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chTdif = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chThick = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.chDepth = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.TwtCheck = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.AmplitudeCheck = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.VelocityCheck = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.rbDepth = New System.Windows.Forms.RadioButton()
        Me.rbThik = New System.Windows.Forms.RadioButton()
        Me.rbGPoint = New System.Windows.Forms.RadioButton()
        Me.rbGLine = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.TrackRadio = New System.Windows.Forms.RadioButton()
        Me.rbGDist = New System.Windows.Forms.RadioButton()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.rbGcstep = New System.Windows.Forms.RadioButton()
        Me.rbGall = New System.Windows.Forms.RadioButton()
        Me.txtMaxC = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtMinC = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CmmCheckBox = New System.Windows.Forms.CheckBox()
        Me.txtGoogDesc = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.lblNoGPS = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.TargetDirectory = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.txtF = New System.Windows.Forms.TextBox()
        Me.Report = New System.Windows.Forms.TabPage()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ReportLevelComboBox = New System.Windows.Forms.ComboBox()
        Me.btnCreateR1 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.FirstOptionRadio = New System.Windows.Forms.RadioButton()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Option2Radio = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.NgrCheck = New System.Windows.Forms.CheckBox()
        Me.cmbDec = New System.Windows.Forms.ComboBox()
        Me.lstGridName = New System.Windows.Forms.ComboBox()
        Me.cmbData = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.label10 = New System.Windows.Forms.Label()
        Me.SfasCombo = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.cmbBoxLL = New System.Windows.Forms.ComboBox()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.XYCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chDist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TransCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LatLonCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chTdif, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chThick, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chDepth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TwtCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AmplitudeCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VelocityCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Report.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(269, 629)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'chMax
        '
        Me.chMax.AutoSize = True
        Me.chMax.Location = New System.Drawing.Point(24, 190)
        Me.chMax.Name = "chMax"
        Me.chMax.Size = New System.Drawing.Size(50, 17)
        Me.chMax.TabIndex = 41
        Me.chMax.Tag = "chMax"
        Me.chMax.Text = "Max"
        Me.chMax.UseVisualStyleBackColor = True
        '
        'LengthCombo
        '
        Me.LengthCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LengthCombo.Enabled = False
        Me.LengthCombo.FormattingEnabled = True
        Me.LengthCombo.Location = New System.Drawing.Point(15, 22)
        Me.LengthCombo.Name = "cmbL"
        Me.LengthCombo.Size = New System.Drawing.Size(176, 21)
        Me.LengthCombo.TabIndex = 43
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 123)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(58, 13)
        Me.Label6.TabIndex = 89
        Me.Label6.Tag = "CBRcustomReportStyle"
        Me.Label6.Text = "Curve width"
        '
        'cbWidth
        '
        Me.cbWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWidth.FormattingEnabled = True
        Me.cbWidth.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.cbWidth.Location = New System.Drawing.Point(16, 139)
        Me.cbWidth.Name = "cbWidth"
        Me.cbWidth.Size = New System.Drawing.Size(42, 21)
        Me.cbWidth.TabIndex = 88
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(163, 78)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 13)
        Me.Label3.TabIndex = 87
        Me.Label3.Text = "End"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 86
        Me.Label2.Text = "Step"
        '
        'cmbDataIndex
        '
        Me.cmbDataIndex.FormattingEnabled = True
        Me.cmbDataIndex.Location = New System.Drawing.Point(1088, 170)
        Me.cmbDataIndex.Name = "cmbDataIndex"
        Me.cmbDataIndex.Size = New System.Drawing.Size(121, 21)
        Me.cmbDataIndex.TabIndex = 79
        '
        'DatumInd
        '
        Me.DatumInd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DatumInd.FormattingEnabled = True
        Me.DatumInd.Location = New System.Drawing.Point(1073, 140)
        Me.DatumInd.Name = "DatumInd"
        Me.DatumInd.Size = New System.Drawing.Size(147, 21)
        Me.DatumInd.TabIndex = 78
        '
        'lstGridIndex
        '
        Me.lstGridIndex.FormattingEnabled = True
        Me.lstGridIndex.Location = New System.Drawing.Point(1073, 209)
        Me.lstGridIndex.Name = "lstGridIndex"
        Me.lstGridIndex.Size = New System.Drawing.Size(159, 69)
        Me.lstGridIndex.TabIndex = 80
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(1053, 309)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(39, 13)
        Me.Label8.TabIndex = 81
        Me.Label8.Text = "Label6"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(1084, 347)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 82
        Me.Label9.Text = "Label6"
        '
        'lstColor
        '
        Me.lstColor.BackColor = System.Drawing.Color.White
        Me.lstColor.Location = New System.Drawing.Point(64, 354)
        Me.lstColor.Name = "lstColor"
        Me.lstColor.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.lstColor.Size = New System.Drawing.Size(57, 17)
        Me.lstColor.TabIndex = 84
        Me.lstColor.Visible = False
        '
        'XYCheck
        '
        Me.XYCheck.AutoSize = True
        Me.XYCheck.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.XYCheck.Location = New System.Drawing.Point(192, 49)
        Me.XYCheck.Name = "chXY"
        Me.XYCheck.Size = New System.Drawing.Size(36, 17)
        Me.XYCheck.TabIndex = 52
        Me.XYCheck.Tag = "chXY"
        Me.XYCheck.Text = "X-Y"
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(192, 150)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(56, 20)
        Me.TextBox4.TabIndex = 164
        Me.TextBox4.Text = "dist"
        '
        'chDist
        '
        Me.chDist.AutoSize = True
        Me.chDist.Checked = True
        Me.chDist.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chDist.Location = New System.Drawing.Point(192, 106)
        Me.chDist.Name = "chDist"
        Me.chDist.Size = New System.Drawing.Size(43, 17)
        Me.chDist.TabIndex = 51
        Me.chDist.Tag = "chDist"
        Me.chDist.Text = "dist"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(189, 134)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(27, 13)
        Me.Label13.TabIndex = 163
        Me.Label13.Tag = "CBRcustomReportDecimals"
        Me.Label13.Text = "dist"
        '
        'TransCheck
        '
        Me.TransCheck.AutoSize = True
        Me.TransCheck.Checked = True
        Me.TransCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TransCheck.Location = New System.Drawing.Point(192, 78)
        Me.TransCheck.Name = "chTrn"
        Me.TransCheck.Size = New System.Drawing.Size(43, 17)
        Me.TransCheck.TabIndex = 50
        Me.TransCheck.Tag = "chTrn"
        Me.TransCheck.Text = "dist"
        '
        'LatLonCheck
        '
        Me.LatLonCheck.AutoSize = True
        Me.LatLonCheck.Location = New System.Drawing.Point(192, 18)
        Me.LatLonCheck.Name = "chLL"
        Me.LatLonCheck.Size = New System.Drawing.Size(106, 17)
        Me.LatLonCheck.TabIndex = 49
        Me.LatLonCheck.Tag = ""
        Me.LatLonCheck.Text = "geog.coordinates"
        '
        'chTdif
        '
        Me.chTdif.AutoSize = True
        Me.chTdif.Checked = True
        Me.chTdif.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chTdif.Location = New System.Drawing.Point(24, 162)
        Me.chTdif.Name = "chTdif"
        Me.chTdif.Size = New System.Drawing.Size(121, 17)
        Me.chTdif.TabIndex = 48
        Me.chTdif.Tag = "chTdif"
        Me.chTdif.Text = "Time interval (ns)"
        '
        'chThick
        '
        Me.chThick.AutoSize = True
        Me.chThick.Checked = True
        Me.chThick.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chThick.Location = New System.Drawing.Point(24, 134)
        Me.chThick.Name = "chThick"
        Me.chThick.Size = New System.Drawing.Size(72, 17)
        Me.chThick.TabIndex = 47
        Me.chThick.Tag = "chThick"
        Me.chThick.Text = "Thickness"
        '
        'chDepth
        '
        Me.chDepth.AutoSize = True
        Me.chDepth.Checked = True
        Me.chDepth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chDepth.Location = New System.Drawing.Point(24, 106)
        Me.chDepth.Name = "chDepth"
        Me.chDepth.Size = New System.Drawing.Size(51, 17)
        Me.chDepth.TabIndex = 46
        Me.chDepth.Tag = "chDepth"
        Me.chDepth.Text = "Depth"
        '
        'TwtCheck
        '
        Me.TwtCheck.AutoSize = True
        Me.TwtCheck.Checked = True
        Me.TwtCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TwtCheck.Location = New System.Drawing.Point(24, 78)
        Me.TwtCheck.Name = "chTWT"
        Me.TwtCheck.Size = New System.Drawing.Size(65, 17)
        Me.TwtCheck.TabIndex = 45
        Me.TwtCheck.Tag = "chTWT"
        Me.TwtCheck.Text = "TravTime"
        '
        'AmplitudeCheck
        '
        Me.AmplitudeCheck.Checked = True
        Me.AmplitudeCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AmplitudeCheck.Location = New System.Drawing.Point(24, 47)
        Me.AmplitudeCheck.Name = "chAmp"
        Me.AmplitudeCheck.Size = New System.Drawing.Size(130, 20)
        Me.AmplitudeCheck.TabIndex = 44
        Me.AmplitudeCheck.Tag = "chAmp"
        Me.AmplitudeCheck.Text = "Amplitudes"
        '
        'VelocityCheck
        '
        Me.VelocityCheck.Checked = True
        Me.VelocityCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VelocityCheck.Location = New System.Drawing.Point(24, 16)
        Me.VelocityCheck.Name = "chVel"
        Me.VelocityCheck.Size = New System.Drawing.Size(130, 20)
        Me.VelocityCheck.TabIndex = 43
        Me.VelocityCheck.Tag = "chVel"
        Me.VelocityCheck.Text = "Velocity"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.GroupBox9)
        Me.GroupBox6.Controls.Add(Me.rbGPoint)
        Me.GroupBox6.Controls.Add(Me.rbGLine)
        Me.GroupBox6.Controls.Add(Me.GroupBox5)
        Me.GroupBox6.Controls.Add(Me.txtMaxC)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.txtMinC)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Controls.Add(Me.CmmCheckBox)
        Me.GroupBox6.Controls.Add(Me.txtGoogDesc)
        Me.GroupBox6.Controls.Add(Me.Label14)
        Me.GroupBox6.Controls.Add(Me.Button4)
        Me.GroupBox6.Controls.Add(Me.PictureBox1)
        Me.GroupBox6.Controls.Add(Me.Label6)
        Me.GroupBox6.Controls.Add(Me.cbWidth)
        Me.GroupBox6.Controls.Add(Me.LengthCombo)
        Me.GroupBox6.Controls.Add(Me.Label3)
        Me.GroupBox6.Controls.Add(Me.Label2)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 25)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(342, 378)
        Me.GroupBox6.TabIndex = 90
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Google Earth"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.rbDepth)
        Me.GroupBox9.Controls.Add(Me.rbThik)
        Me.GroupBox9.Location = New System.Drawing.Point(205, 14)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(128, 64)
        Me.GroupBox9.TabIndex = 172
        Me.GroupBox9.TabStop = False
        '
        'rbDepth
        '
        Me.rbDepth.AutoSize = True
        Me.rbDepth.Location = New System.Drawing.Point(7, 35)
        Me.rbDepth.Name = "rbDepth"
        Me.rbDepth.Size = New System.Drawing.Size(54, 17)
        Me.rbDepth.TabIndex = 1
        Me.rbDepth.Text = "Depth"
        Me.rbDepth.UseVisualStyleBackColor = True
        '
        'rbThik
        '
        Me.rbThik.AutoSize = True
        Me.rbThik.Checked = True
        Me.rbThik.Location = New System.Drawing.Point(7, 11)
        Me.rbThik.Name = "rbThik"
        Me.rbThik.Size = New System.Drawing.Size(74, 17)
        Me.rbThik.TabIndex = 0
        Me.rbThik.TabStop = True
        Me.rbThik.Text = "Thickness"
        Me.rbThik.UseVisualStyleBackColor = True
        '
        'rbGPoint
        '
        Me.rbGPoint.AutoSize = True
        Me.rbGPoint.Checked = True
        Me.rbGPoint.Location = New System.Drawing.Point(137, 377)
        Me.rbGPoint.Name = "rbGPoint"
        Me.rbGPoint.Size = New System.Drawing.Size(77, 17)
        Me.rbGPoint.TabIndex = 171
        Me.rbGPoint.TabStop = True
        Me.rbGPoint.Text = "Points only"
        Me.rbGPoint.UseVisualStyleBackColor = True
        '
        'rbGLine
        '
        Me.rbGLine.AutoSize = True
        Me.rbGLine.Location = New System.Drawing.Point(21, 377)
        Me.rbGLine.Name = "rbGLine"
        Me.rbGLine.Size = New System.Drawing.Size(85, 17)
        Me.rbGLine.TabIndex = 170
        Me.rbGLine.Text = "Lines and text"
        Me.rbGLine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbGLine.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.GroupBox7)
        Me.GroupBox5.Controls.Add(Me.TextBox2)
        Me.GroupBox5.Controls.Add(Me.rbGcstep)
        Me.GroupBox5.Controls.Add(Me.rbGall)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 286)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(295, 85)
        Me.GroupBox5.TabIndex = 169
        Me.GroupBox5.TabStop = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.TrackRadio)
        Me.GroupBox7.Controls.Add(Me.rbGDist)
        Me.GroupBox7.Location = New System.Drawing.Point(116, 17)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(173, 50)
        Me.GroupBox7.TabIndex = 172
        Me.GroupBox7.TabStop = False
        '
        'TrackRadio
        '
        Me.TrackRadio.AutoSize = True
        Me.TrackRadio.Checked = True
        Me.TrackRadio.Location = New System.Drawing.Point(6, 9)
        Me.TrackRadio.Name = "rbGTr"
        Me.TrackRadio.Size = New System.Drawing.Size(68, 17)
        Me.TrackRadio.TabIndex = 0
        Me.TrackRadio.TabStop = True
        Me.TrackRadio.Tag = "rbGTr"
        Me.TrackRadio.Text = "dist"
        Me.TrackRadio.UseVisualStyleBackColor = True
        '
        'rbGDist
        '
        Me.rbGDist.AutoSize = True
        Me.rbGDist.Location = New System.Drawing.Point(6, 28)
        Me.rbGDist.Name = "rbGDist"
        Me.rbGDist.Size = New System.Drawing.Size(79, 17)
        Me.rbGDist.TabIndex = 1
        Me.rbGDist.Tag = "rbGDist"
        Me.rbGDist.Text = "Dist trace"
        Me.rbGDist.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(9, 31)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(85, 20)
        Me.TextBox2.TabIndex = 43
        '
        'rbGcstep
        '
        Me.rbGcstep.AutoSize = True
        Me.rbGcstep.Checked = True
        Me.rbGcstep.Location = New System.Drawing.Point(7, 8)
        Me.rbGcstep.Name = "rbGcstep"
        Me.rbGcstep.Size = New System.Drawing.Size(85, 17)
        Me.rbGcstep.TabIndex = 39
        Me.rbGcstep.TabStop = True
        Me.rbGcstep.Tag = "rbGcstep"
        Me.rbGcstep.Text = "closes steps"
        Me.rbGcstep.UseVisualStyleBackColor = True
        '
        'rbGall
        '
        Me.rbGall.AutoSize = True
        Me.rbGall.Location = New System.Drawing.Point(7, 59)
        Me.rbGall.Name = "rbGall"
        Me.rbGall.Size = New System.Drawing.Size(79, 17)
        Me.rbGall.TabIndex = 38
        Me.rbGall.Tag = "rbGall"
        Me.rbGall.Text = "All points"
        Me.rbGall.UseVisualStyleBackColor = True
        '
        'txtMaxC
        '
        Me.txtMaxC.Location = New System.Drawing.Point(95, 260)
        Me.txtMaxC.Name = "txtMaxC"
        Me.txtMaxC.Size = New System.Drawing.Size(71, 20)
        Me.txtMaxC.TabIndex = 98
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(105, 244)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(47, 13)
        Me.Label17.TabIndex = 97
        Me.Label17.Text = "Max (m)"
        '
        'txtMinC
        '
        Me.txtMinC.Location = New System.Drawing.Point(18, 260)
        Me.txtMinC.Name = "txtMinC"
        Me.txtMinC.Size = New System.Drawing.Size(71, 20)
        Me.txtMinC.TabIndex = 96
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(18, 244)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 13)
        Me.Label16.TabIndex = 95
        Me.Label16.Text = "Min (m)"
        '
        'CmmCheckBox
        '
        Me.CmmCheckBox.AutoSize = True
        Me.CmmCheckBox.Location = New System.Drawing.Point(18, 223)
        Me.CmmCheckBox.Name = "chCMM"
        Me.CmmCheckBox.Size = New System.Drawing.Size(106, 17)
        Me.CmmCheckBox.TabIndex = 94
        Me.CmmCheckBox.Text = "Color depending"
        Me.CmmCheckBox.UseVisualStyleBackColor = True
        '
        'txtGoogDesc
        '
        Me.txtGoogDesc.Location = New System.Drawing.Point(15, 197)
        Me.txtGoogDesc.MaxLength = 100
        Me.txtGoogDesc.Name = "txtGoogDesc"
        Me.txtGoogDesc.Size = New System.Drawing.Size(176, 20)
        Me.txtGoogDesc.TabIndex = 93
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 180)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 13)
        Me.Label14.TabIndex = 92
        Me.Label14.Text = "Legender"
        '
        'Button4
        '
        Me.Button4.Image = Global.App.ImageResources.Palette
        Me.Button4.Location = New System.Drawing.Point(148, 122)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(43, 38)
        Me.Button4.TabIndex = 91
        Me.Button4.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(15, 94)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(177, 23)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 90
        Me.PictureBox1.TabStop = False
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(-524, 401)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(160, 56)
        Me.ListBox2.TabIndex = 162
        Me.ListBox2.Visible = False
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button3.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button3.Location = New System.Drawing.Point(285, 518)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(67, 23)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "Cancel"
        '
        'lblNoGPS
        '
        Me.lblNoGPS.AutoSize = True
        Me.lblNoGPS.ForeColor = System.Drawing.Color.Red
        Me.lblNoGPS.Location = New System.Drawing.Point(6, 3)
        Me.lblNoGPS.Name = "lblNoGPS"
        Me.lblNoGPS.Size = New System.Drawing.Size(262, 13)
        Me.lblNoGPS.TabIndex = 166
        Me.lblNoGPS.Tag = "NoGPS"
        Me.lblNoGPS.Text = "No GPS coordinates are determined! Customization report is selected!"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.Report)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(-3, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(365, 506)
        Me.TabControl1.TabIndex = 168
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.Controls.Add(Me.TargetDirectory)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.lstColor)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(357, 480)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Settings"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(25, 209)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(123, 23)
        Me.Button7.TabIndex = 99
        Me.Button7.Tag = "CBR.BrowseButton"
        Me.Button7.Text = "Browse"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'TargetDirectory
        '
        Me.TargetDirectory.Location = New System.Drawing.Point(25, 183)
        Me.TargetDirectory.Name = "TargetDirectory"
        Me.TargetDirectory.Size = New System.Drawing.Size(323, 20)
        Me.TargetDirectory.TabIndex = 97
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(22, 167)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(27, 13)
        Me.Label12.TabIndex = 98
        Me.Label12.Tag = "CBRcustomReportDecimals"
        Me.Label12.Text = "dist"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(345, 146)
        Me.GroupBox1.TabIndex = 86
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "CBRcustomReportTemplate"
        Me.GroupBox1.Text = "Color range"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txtTo)
        Me.GroupBox3.Controls.Add(Me.txtF)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 19)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(253, 108)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Range by color bar"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(9, 63)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(140, 23)
        Me.Button1.TabIndex = 16
        Me.Button1.Tag = "CBR.updateColorScale"
        Me.Button1.Text = "Update color bar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(71, 31)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(16, 13)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "to"
        '
        'txtTo
        '
        Me.txtTo.Location = New System.Drawing.Point(93, 28)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(56, 20)
        Me.txtTo.TabIndex = 14
        '
        'txtF
        '
        Me.txtF.Location = New System.Drawing.Point(9, 28)
        Me.txtF.Name = "txtF"
        Me.txtF.Size = New System.Drawing.Size(56, 20)
        Me.txtF.TabIndex = 13
        '
        'Report
        '
        Me.Report.Controls.Add(Me.txtReportName)
        Me.Report.Controls.Add(Me.Label19)
        Me.Report.Controls.Add(Me.ReportLevelComboBox)
        Me.Report.Controls.Add(Me.btnCreateR1)
        Me.Report.Controls.Add(Me.GroupBox2)
        Me.Report.Controls.Add(Me.GroupBox4)
        Me.Report.Controls.Add(Me.SfasCombo)
        Me.Report.Controls.Add(Me.Label15)
        Me.Report.Controls.Add(Me.TextBox4)
        Me.Report.Controls.Add(Me.XYCheck)
        Me.Report.Controls.Add(Me.Label13)
        Me.Report.Controls.Add(Me.VelocityCheck)
        Me.Report.Controls.Add(Me.chDist)
        Me.Report.Controls.Add(Me.AmplitudeCheck)
        Me.Report.Controls.Add(Me.TwtCheck)
        Me.Report.Controls.Add(Me.TransCheck)
        Me.Report.Controls.Add(Me.chDepth)
        Me.Report.Controls.Add(Me.chThick)
        Me.Report.Controls.Add(Me.LatLonCheck)
        Me.Report.Controls.Add(Me.chMax)
        Me.Report.Controls.Add(Me.chTdif)
        Me.Report.Location = New System.Drawing.Point(4, 22)
        Me.Report.Name = "Report"
        Me.Report.Padding = New System.Windows.Forms.Padding(3)
        Me.Report.Size = New System.Drawing.Size(357, 480)
        Me.Report.TabIndex = 1
        Me.Report.Text = "Report"
        Me.Report.UseVisualStyleBackColor = True
        '
        'txtReportName
        '
        Me.txtReportName.Location = New System.Drawing.Point(32, 451)
        Me.txtReportName.MaxLength = 100
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.Size = New System.Drawing.Size(176, 20)
        Me.txtReportName.TabIndex = 172
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(29, 433)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(52, 13)
        Me.Label19.TabIndex = 171
        Me.Label19.Text = "Legender"
        '
        'ReportLevelComboBox
        '
        Me.ReportLevelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReportLevelComboBox.FormattingEnabled = True
        Me.ReportLevelComboBox.Location = New System.Drawing.Point(32, 410)
        Me.ReportLevelComboBox.Name = "cmbRL"
        Me.ReportLevelComboBox.Size = New System.Drawing.Size(176, 21)
        Me.ReportLevelComboBox.TabIndex = 170
        '
        'btnCreateR1
        '
        Me.btnCreateR1.Location = New System.Drawing.Point(284, 449)
        Me.btnCreateR1.Name = "btnCreateR1"
        Me.btnCreateR1.Size = New System.Drawing.Size(67, 23)
        Me.btnCreateR1.TabIndex = 169
        Me.btnCreateR1.Text = "Create"
        Me.btnCreateR1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox8)
        Me.GroupBox2.Controls.Add(Me.FirstOptionRadio)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.Option2Radio)
        Me.GroupBox2.Location = New System.Drawing.Point(17, 223)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(317, 75)
        Me.GroupBox2.TabIndex = 168
        Me.GroupBox2.TabStop = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.RadioButton2)
        Me.GroupBox8.Controls.Add(Me.RadioButton1)
        Me.GroupBox8.Location = New System.Drawing.Point(128, 11)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(183, 58)
        Me.GroupBox8.TabIndex = 44
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.UseCompatibleTextRendering = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(6, 13)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(79, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Tag = "rbGDist"
        Me.RadioButton2.Text = "Dist trace"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 36)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(68, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "rbGTr"
        Me.RadioButton1.Text = "dist"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'FirstOptionRadio
        '
        Me.FirstOptionRadio.AutoSize = True
        Me.FirstOptionRadio.Location = New System.Drawing.Point(10, 52)
        Me.FirstOptionRadio.Name = "r1"
        Me.FirstOptionRadio.Size = New System.Drawing.Size(79, 17)
        Me.FirstOptionRadio.TabIndex = 38
        Me.FirstOptionRadio.Tag = "rbGall"
        Me.FirstOptionRadio.Text = "All points"
        Me.FirstOptionRadio.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(10, 30)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(85, 20)
        Me.TextBox1.TabIndex = 43
        '
        'Option2Radio
        '
        Me.Option2Radio.AutoSize = True
        Me.Option2Radio.Checked = True
        Me.Option2Radio.Location = New System.Drawing.Point(9, 11)
        Me.Option2Radio.Name = "r2"
        Me.Option2Radio.Size = New System.Drawing.Size(107, 17)
        Me.Option2Radio.TabIndex = 39
        Me.Option2Radio.TabStop = True
        Me.Option2Radio.Tag = "rbGcstep"
        Me.Option2Radio.Text = "closes steps dist"
        Me.Option2Radio.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.NgrCheck)
        Me.GroupBox4.Controls.Add(Me.cmbDec)
        Me.GroupBox4.Controls.Add(Me.lstGridName)
        Me.GroupBox4.Controls.Add(Me.cmbData)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.label10)
        Me.GroupBox4.Location = New System.Drawing.Point(17, 302)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(317, 105)
        Me.GroupBox4.TabIndex = 167
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Tag = "CBRcustomReportGeoData"
        Me.GroupBox4.Text = "Grid"
        '
        'NgrCheck
        '
        Me.NgrCheck.AutoSize = True
        Me.NgrCheck.Checked = True
        Me.NgrCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.NgrCheck.Location = New System.Drawing.Point(15, 88)
        Me.NgrCheck.Name = "chNgr"
        Me.NgrCheck.Size = New System.Drawing.Size(38, 17)
        Me.NgrCheck.TabIndex = 80
        Me.NgrCheck.Tag = "chNgr"
        Me.NgrCheck.Text = "Grid"
        Me.NgrCheck.UseVisualStyleBackColor = True
        '
        'cmbDec
        '
        Me.cmbDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDec.FormattingEnabled = True
        Me.cmbDec.Location = New System.Drawing.Point(231, 64)
        Me.cmbDec.Name = "cmbDec"
        Me.cmbDec.Size = New System.Drawing.Size(44, 21)
        Me.cmbDec.TabIndex = 14
        '
        'lstGridName
        '
        Me.lstGridName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstGridName.FormattingEnabled = True
        Me.lstGridName.Location = New System.Drawing.Point(15, 64)
        Me.lstGridName.Name = "lstGridName"
        Me.lstGridName.Size = New System.Drawing.Size(177, 21)
        Me.lstGridName.TabIndex = 79
        '
        'cmbData
        '
        Me.cmbData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbData.FormattingEnabled = True
        Me.cmbData.Location = New System.Drawing.Point(15, 25)
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Size = New System.Drawing.Size(177, 21)
        Me.cmbData.TabIndex = 78
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(19, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Tag = "CBRcustomReportGrid"
        Me.Label4.Text = "Grid"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(228, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Tag = "CBRcustomReportDesimals"
        Me.Label5.Text = "Grid"
        '
        'label10
        '
        Me.label10.AutoSize = True
        Me.label10.Location = New System.Drawing.Point(15, 52)
        Me.label10.Name = "label10"
        Me.label10.Size = New System.Drawing.Size(19, 13)
        Me.label10.TabIndex = 10
        Me.label10.Tag = "CBRcustomReportGeoData"
        Me.label10.Text = "Grid"
        '
        'SfasCombo
        '
        Me.SfasCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SfasCombo.FormattingEnabled = True
        Me.SfasCombo.Items.AddRange(New Object() {"separate file", "one file"})
        Me.SfasCombo.Location = New System.Drawing.Point(192, 199)
        Me.SfasCombo.Name = "cmbSFas"
        Me.SfasCombo.Size = New System.Drawing.Size(112, 21)
        Me.SfasCombo.TabIndex = 166
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(189, 173)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(45, 13)
        Me.Label15.TabIndex = 165
        Me.Label15.Tag = "CBRcustomReportSaveAs"
        Me.Label15.Text = "Label15"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button5)
        Me.TabPage3.Controls.Add(Me.GroupBox6)
        Me.TabPage3.Controls.Add(Me.lblNoGPS)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(357, 480)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Google earth"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(284, 451)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(67, 23)
        Me.Button5.TabIndex = 91
        Me.Button5.Text = "Create"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'cmbBoxLL
        '
        Me.cmbBoxLL.FormattingEnabled = True
        Me.cmbBoxLL.Location = New System.Drawing.Point(119, 594)
        Me.cmbBoxLL.Name = "cmbBoxLL"
        Me.cmbBoxLL.Size = New System.Drawing.Size(126, 21)
        Me.cmbBoxLL.TabIndex = 90
        Me.cmbBoxLL.Visible = False
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(7, 523)
        Me.ProgressBar.Name = "pb"
        Me.ProgressBar.Size = New System.Drawing.Size(272, 10)
        Me.ProgressBar.TabIndex = 169
        Me.ProgressBar.Visible = False
        '
        'CustomReport
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(360, 545)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.cmbBoxLL)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lstGridIndex)
        Me.Controls.Add(Me.cmbDataIndex)
        Me.Controls.Add(Me.DatumInd)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "CustomReport"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.XYCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chDist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TransCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LatLonCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chTdif, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chThick, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chDepth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TwtCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AmplitudeCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VelocityCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Report.ResumeLayout(False)
        Me.Report.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
