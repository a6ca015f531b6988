Namespace PelmeLin
Partial Class dlgGain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgGain))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbGainPoints = New System.Windows.Forms.ComboBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.lblFName = New System.Windows.Forms.Label()
        Me.cmbFunction = New System.Windows.Forms.ComboBox()
        Me.lblGRuller = New System.Windows.Forms.Label()
        Me.picGRuller = New System.Windows.Forms.PictureBox()
        Me.picLRuler = New System.Windows.Forms.PictureBox()
        Me.picAscan = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.txtMindB = New System.Windows.Forms.TextBox()
        Me.TxtMaxDb = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.txtWS = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GainPoint10 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GainPoint9 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.GainPoint8 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GainPoint7 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GainPoint6 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GainPoint5 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GainPoint4 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GainPoint3 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GainPoint2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GainPoint1 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.fileName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusTime = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PrBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.picRRuler = New System.Windows.Forms.PictureBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblTrace = New System.Windows.Forms.Label()
        CType(Me.picGRuller, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLRuler, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAscan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.picRRuler, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(660, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(23, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Tag = "D629D18BF9"
        Me.Label3.Text = "min"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(784, 274)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(68, 25)
        Me.Button1.TabIndex = 11
        Me.Button1.Tag = "1079"
        Me.Button1.Text = "Ok"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(710, 274)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(68, 25)
        Me.Button2.TabIndex = 10
        Me.Button2.Tag = "763"
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(786, 26)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(19, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Tag = "D629D23A4F"
        Me.Label4.Text = "в"
        '
        'cmbGainPoints
        '
        Me.cmbGainPoints.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGainPoints.FormattingEnabled = True
        Me.cmbGainPoints.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.cmbGainPoints.Location = New System.Drawing.Point(789, 42)
        Me.cmbGainPoints.Name = "cmbGainPoints"
        Me.cmbGainPoints.Size = New System.Drawing.Size(37, 21)
        Me.cmbGainPoints.TabIndex = 1
        Me.cmbGainPoints.TabStop = False
        '
        'Button5
        '
        Me.Button5.Enabled = False
        Me.Button5.Location = New System.Drawing.Point(636, 274)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(68, 25)
        Me.Button5.TabIndex = 12
        Me.Button5.Tag = "5156"
        Me.Button5.Text = "Apply"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'lblFName
        '
        Me.lblFName.AutoSize = True
        Me.lblFName.Location = New System.Drawing.Point(183, 542)
        Me.lblFName.Name = "lblFName"
        Me.lblFName.Size = New System.Drawing.Size(66, 13)
        Me.lblFName.TabIndex = 14
        Me.lblFName.Text = "Label1111111"
        '
        'cmbFunction
        '
        Me.cmbFunction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFunction.FormattingEnabled = True
        Me.cmbFunction.Location = New System.Drawing.Point(660, 42)
        Me.cmbFunction.Name = "cmbFunction"
        Me.cmbFunction.Size = New System.Drawing.Size(123, 21)
        Me.cmbFunction.TabIndex = 0
        '
        'lblGRuller
        '
        Me.lblGRuller.AutoSize = True
        Me.lblGRuller.Location = New System.Drawing.Point(39, 537)
        Me.lblGRuller.Name = "lblGRuller"
        Me.lblGRuller.Size = New System.Drawing.Size(13, 13)
        Me.lblGRuller.TabIndex = 45
        Me.lblGRuller.Text = "0"
        '
        'picGRuller
        '
        Me.picGRuller.BackColor = System.Drawing.Color.Transparent
        Me.picGRuller.Location = New System.Drawing.Point(60, 11)
        Me.picGRuller.Name = "picGRuller"
        Me.picGRuller.Size = New System.Drawing.Size(521, 52)
        Me.picGRuller.TabIndex = 49
        Me.picGRuller.TabStop = False
        '
        'picLRuler
        '
        Me.picLRuler.BackColor = System.Drawing.Color.Transparent
        Me.picLRuler.Location = New System.Drawing.Point(7, 69)
        Me.picLRuler.Name = "picLRuler"
        Me.picLRuler.Size = New System.Drawing.Size(46, 213)
        Me.picLRuler.TabIndex = 48
        Me.picLRuler.TabStop = False
        '
        'picAscan
        '
        Me.picAscan.BackColor = System.Drawing.Color.White
        Me.picAscan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picAscan.Location = New System.Drawing.Point(60, 69)
        Me.picAscan.Name = "picAscan"
        Me.picAscan.Size = New System.Drawing.Size(521, 213)
        Me.picAscan.TabIndex = 47
        Me.picAscan.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.txtMindB)
        Me.GroupBox1.Controls.Add(Me.TxtMaxDb)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(138, 592)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(146, 78)
        Me.GroupBox1.TabIndex = 60
        Me.GroupBox1.TabStop = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(47, 49)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(53, 23)
        Me.Button3.TabIndex = 64
        Me.Button3.TabStop = False
        Me.Button3.Text = "Apply"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'txtMindB
        '
        Me.txtMindB.Location = New System.Drawing.Point(100, 29)
        Me.txtMindB.Name = "txtMindB"
        Me.txtMindB.Size = New System.Drawing.Size(35, 20)
        Me.txtMindB.TabIndex = 63
        Me.txtMindB.TabStop = False
        '
        'TxtMaxDb
        '
        Me.TxtMaxDb.Location = New System.Drawing.Point(6, 29)
        Me.TxtMaxDb.Name = "txtMaxdB"
        Me.TxtMaxDb.Size = New System.Drawing.Size(35, 20)
        Me.TxtMaxDb.TabIndex = 62
        Me.TxtMaxDb.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(97, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 61
        Me.Label2.Text = "ЭПЛ,dВ"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "Диапазон"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(639, 222)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(205, 13)
        Me.Label6.TabIndex = 69
        Me.Label6.Tag = "D629D42CCD"
        Me.Label6.Text = "в"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.txtWS)
        Me.GroupBox2.Location = New System.Drawing.Point(576, 396)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(146, 110)
        Me.GroupBox2.TabIndex = 70
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "D629D23A08"
        Me.GroupBox2.Text = "Apply"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(40, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(23, 13)
        Me.Label5.TabIndex = 70
        Me.Label5.Text = "min"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(34, 71)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(75, 25)
        Me.Button7.TabIndex = 69
        Me.Button7.Text = "Apply"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'txtWS
        '
        Me.txtWS.Location = New System.Drawing.Point(45, 45)
        Me.txtWS.Name = "txtWS"
        Me.txtWS.Size = New System.Drawing.Size(53, 20)
        Me.txtWS.TabIndex = 68
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GainPoint10)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.GainPoint9)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.GainPoint8)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.GainPoint7)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.GainPoint6)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.GainPoint5)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Controls.Add(Me.GainPoint4)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.GainPoint3)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.GainPoint2)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.GainPoint1)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(660, 69)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(166, 150)
        Me.GroupBox3.TabIndex = 71
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "29145"
        Me.GroupBox3.Text = "min"
        '
        'GainPoint10
        '
        Me.GainPoint10.Location = New System.Drawing.Point(102, 119)
        Me.GainPoint10.Name = "P10"
        Me.GainPoint10.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint10.TabIndex = 16
        Me.GainPoint10.Text = "0"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(83, 122)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(19, 13)
        Me.Label19.TabIndex = 18
        Me.Label19.Text = "10"
        '
        'GainPoint9
        '
        Me.GainPoint9.Location = New System.Drawing.Point(102, 93)
        Me.GainPoint9.Name = "P9"
        Me.GainPoint9.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint9.TabIndex = 15
        Me.GainPoint9.Text = "0"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(83, 96)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(13, 13)
        Me.Label20.TabIndex = 17
        Me.Label20.Text = "9"
        '
        'GainPoint8
        '
        Me.GainPoint8.Location = New System.Drawing.Point(102, 67)
        Me.GainPoint8.Name = "P8"
        Me.GainPoint8.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint8.TabIndex = 9
        Me.GainPoint8.Text = "0"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(83, 70)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 13)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "8"
        '
        'GainPoint7
        '
        Me.GainPoint7.Location = New System.Drawing.Point(102, 41)
        Me.GainPoint7.Name = "P7"
        Me.GainPoint7.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint7.TabIndex = 8
        Me.GainPoint7.Text = "0"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(83, 44)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(13, 13)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "7"
        '
        'GainPoint6
        '
        Me.GainPoint6.Location = New System.Drawing.Point(102, 15)
        Me.GainPoint6.Name = "P6"
        Me.GainPoint6.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint6.TabIndex = 7
        Me.GainPoint6.Text = "0"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(83, 18)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(13, 13)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "6"
        '
        'GainPoint5
        '
        Me.GainPoint5.Location = New System.Drawing.Point(25, 123)
        Me.GainPoint5.Name = "P5"
        Me.GainPoint5.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint5.TabIndex = 6
        Me.GainPoint5.Text = "0"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 126)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(13, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "5"
        '
        'GainPoint4
        '
        Me.GainPoint4.Location = New System.Drawing.Point(25, 97)
        Me.GainPoint4.Name = "P4"
        Me.GainPoint4.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint4.TabIndex = 5
        Me.GainPoint4.Text = "0"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 100)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(13, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "4"
        '
        'GainPoint3
        '
        Me.GainPoint3.Location = New System.Drawing.Point(25, 71)
        Me.GainPoint3.Name = "P3"
        Me.GainPoint3.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint3.TabIndex = 4
        Me.GainPoint3.Text = "0"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(13, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "3"
        '
        'GainPoint2
        '
        Me.GainPoint2.Location = New System.Drawing.Point(25, 45)
        Me.GainPoint2.Name = "P2"
        Me.GainPoint2.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint2.TabIndex = 3
        Me.GainPoint2.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(13, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "2"
        '
        'GainPoint1
        '
        Me.GainPoint1.Location = New System.Drawing.Point(25, 19)
        Me.GainPoint1.Name = "P1"
        Me.GainPoint1.Size = New System.Drawing.Size(38, 20)
        Me.GainPoint1.TabIndex = 2
        Me.GainPoint1.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(13, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "1"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.Location = New System.Drawing.Point(784, 245)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(31, 23)
        Me.Button6.TabIndex = 14
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(673, 245)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(31, 23)
        Me.Button4.TabIndex = 13
        Me.Button4.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileName, Me.ToolStripStatusLabel1, Me.StatusTime, Me.PrBar, Me.ToolStripStatusLabel2})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 321)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.Size = New System.Drawing.Size(865, 22)
        Me.StatusStrip1.TabIndex = 76
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'fileName
        '
        Me.fileName.Name = "fileName"
        Me.fileName.Size = New System.Drawing.Size(56, 17)
        Me.fileName.Text = "fileName"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(10, 17)
        Me.ToolStripStatusLabel1.Text = "/"
        '
        'StatusTime
        '
        Me.StatusTime.Name = "time"
        Me.StatusTime.Size = New System.Drawing.Size(0, 17)
        '
        'PrBar
        '
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(200, 16)
        Me.PrBar.Visible = False
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(444, 290)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 13)
        Me.Label8.TabIndex = 77
        Me.Label8.Tag = "D629CF8C82"
        Me.Label8.Text = "min"
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"5", "10", "16", "20", "27", "32", "38", "ЭПЛ", "71", "26", "50"})
        Me.ComboBox1.Location = New System.Drawing.Point(527, 287)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(54, 21)
        Me.ComboBox1.TabIndex = 80
        '
        'picRRuler
        '
        Me.picRRuler.BackColor = System.Drawing.Color.Transparent
        Me.picRRuler.Location = New System.Drawing.Point(587, 69)
        Me.picRRuler.Name = "picRRuler"
        Me.picRRuler.Size = New System.Drawing.Size(46, 213)
        Me.picRRuler.TabIndex = 81
        Me.picRRuler.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(57, 295)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(45, 13)
        Me.Label16.TabIndex = 82
        Me.Label16.Text = "Label16"
        Me.Label16.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(39, 438)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 13)
        Me.Label17.TabIndex = 83
        Me.Label17.Text = "Label17"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(57, 524)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(45, 13)
        Me.Label18.TabIndex = 85
        Me.Label18.Text = "Label18"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(140, 296)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(13, 13)
        Me.Label21.TabIndex = 86
        Me.Label21.Text = "0"
        Me.Label21.Visible = False
        '
        'lblTrace
        '
        Me.lblTrace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTrace.Location = New System.Drawing.Point(710, 245)
        Me.lblTrace.Name = "lblTrace"
        Me.lblTrace.Size = New System.Drawing.Size(68, 23)
        Me.lblTrace.TabIndex = 87
        Me.lblTrace.Text = "1"
        Me.lblTrace.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dlgGain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(865, 343)
        Me.Controls.Add(Me.lblTrace)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.picRRuler)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.picGRuller)
        Me.Controls.Add(Me.picLRuler)
        Me.Controls.Add(Me.picAscan)
        Me.Controls.Add(Me.lblGRuller)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbGainPoints)
        Me.Controls.Add(Me.cmbFunction)
        Me.Controls.Add(Me.lblFName)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(2000, 900)
        Me.MinimizeBox = False
        Me.Name = "dlgGain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "36828"
        CType(Me.picGRuller, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLRuler, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAscan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.picRRuler, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
