Namespace PelmeLin
Partial Class dlgPDF
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPDF))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.txtFrom = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rbFomTo = New System.Windows.Forms.RadioButton()
        Me.rbCurrent = New System.Windows.Forms.RadioButton()
        Me.rbAll = New System.Windows.Forms.RadioButton()
        Me.rbBanner = New System.Windows.Forms.RadioButton()
        Me.PageProgress = New System.Windows.Forms.ProgressBar()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbRes = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbF = New System.Windows.Forms.ComboBox()
        Me.cmbO = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblGRuller = New System.Windows.Forms.Label()
        Me.lblW_Spn = New System.Windows.Forms.Label()
        Me.lblW_Sck = New System.Windows.Forms.Label()
        Me.lblW_Skp = New System.Windows.Forms.Label()
        Me.lblW_Ch = New System.Windows.Forms.Label()
        Me.WidthUnitLabel = New System.Windows.Forms.Label()
        Me.lblSamp = New System.Windows.Forms.Label()
        Me.lblMaxBy = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblHeder = New System.Windows.Forms.Label()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.lblSaveFile = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPDFName = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lsta_hep = New System.Windows.Forms.ListBox()
        Me.HepTargetList = New System.Windows.Forms.ListBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.DirectoryBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.lblDrawing = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.btnLogo = New System.Windows.Forms.Button()
        Me.picLogoXL = New System.Windows.Forms.PictureBox()
        Me.picRealLogo = New System.Windows.Forms.PictureBox()
        Me.PdfOpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.chShowLogo = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogoXL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRealLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtTo)
        Me.GroupBox1.Controls.Add(Me.txtFrom)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.rbFomTo)
        Me.GroupBox1.Controls.Add(Me.rbCurrent)
        Me.GroupBox1.Controls.Add(Me.rbAll)
        Me.GroupBox1.Controls.Add(Me.rbBanner)
        Me.GroupBox1.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(260, 138)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "Title"
        Me.GroupBox1.Text = "Range"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 109)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(36, 15)
        Me.Label15.TabIndex = 10
        Me.Label15.Tag = "l1"
        Me.Label15.Text = "From"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(113, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 15)
        Me.Label2.TabIndex = 9
        Me.Label2.Tag = "l2"
        Me.Label2.Text = "To"
        '
        'txtTo
        '
        Me.txtTo.Enabled = False
        Me.txtTo.Font = New System.Drawing.Font("Mangal", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTo.Location = New System.Drawing.Point(160, 107)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(60, 20)
        Me.txtTo.TabIndex = 5
        Me.txtTo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtFrom
        '
        Me.txtFrom.Enabled = False
        Me.txtFrom.Font = New System.Drawing.Font("Mangal", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFrom.Location = New System.Drawing.Point(50, 107)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(60, 20)
        Me.txtFrom.TabIndex = 3
        Me.txtFrom.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(94, 127)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 15)
        Me.Label1.TabIndex = 4
        '
        'rbFomTo
        '
        Me.rbFomTo.AutoSize = True
        Me.rbFomTo.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbFomTo.Location = New System.Drawing.Point(11, 59)
        Me.rbFomTo.Name = "rbFomTo"
        Me.rbFomTo.Size = New System.Drawing.Size(40, 19)
        Me.rbFomTo.TabIndex = 2
        Me.rbFomTo.Tag = "l1"
        Me.rbFomTo.Text = "Data"
        Me.rbFomTo.UseVisualStyleBackColor = True
        '
        'rbCurrent
        '
        Me.rbCurrent.AutoSize = True
        Me.rbCurrent.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbCurrent.Location = New System.Drawing.Point(11, 36)
        Me.rbCurrent.Name = "rbCurrent"
        Me.rbCurrent.Size = New System.Drawing.Size(40, 19)
        Me.rbCurrent.TabIndex = 1
        Me.rbCurrent.Tag = "l2"
        Me.rbCurrent.Text = "Data"
        Me.rbCurrent.UseVisualStyleBackColor = True
        '
        'rbAll
        '
        Me.rbAll.AutoSize = True
        Me.rbAll.Checked = True
        Me.rbAll.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbAll.Location = New System.Drawing.Point(11, 13)
        Me.rbAll.Name = "rbAll"
        Me.rbAll.Size = New System.Drawing.Size(38, 19)
        Me.rbAll.TabIndex = 0
        Me.rbAll.TabStop = True
        Me.rbAll.Tag = "All|khYks"
        Me.rbAll.Text = "All"
        Me.rbAll.UseVisualStyleBackColor = True
        '
        'rbBanner
        '
        Me.rbBanner.AutoSize = True
        Me.rbBanner.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbBanner.Location = New System.Drawing.Point(11, 82)
        Me.rbBanner.Name = "rbBanner"
        Me.rbBanner.Size = New System.Drawing.Size(35, 19)
        Me.rbBanner.TabIndex = 8
        Me.rbBanner.Tag = "l3"
        Me.rbBanner.Text = "Title"
        Me.rbBanner.UseVisualStyleBackColor = True
        '
        'PageProgress
        '
        Me.PageProgress.Location = New System.Drawing.Point(9, 586)
        Me.PageProgress.Name = "pb"
        Me.PageProgress.Size = New System.Drawing.Size(261, 10)
        Me.PageProgress.TabIndex = 21
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(18, 444)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(251, 20)
        Me.TextBox4.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(18, 425)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 15)
        Me.Label4.TabIndex = 18
        Me.Label4.Tag = "l8"
        Me.Label4.Text = "Header"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(18, 401)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(251, 20)
        Me.TextBox3.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(18, 382)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 15)
        Me.Label3.TabIndex = 16
        Me.Label3.Tag = "l9"
        Me.Label3.Text = "Foot Note"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbRes)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.cmbF)
        Me.GroupBox2.Controls.Add(Me.cmbO)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(10, 156)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(260, 139)
        Me.GroupBox2.TabIndex = 24
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "Title"
        Me.GroupBox2.Text = "Data"
        '
        'cmbRes
        '
        Me.cmbRes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRes.FormattingEnabled = True
        Me.cmbRes.Items.AddRange(New Object() {"1080", "1440", "1600", "1920", "2000", "2160", "2220", "2640", "3080", "4000"})
        Me.cmbRes.Location = New System.Drawing.Point(160, 46)
        Me.cmbRes.Name = "cmbRes"
        Me.cmbRes.Size = New System.Drawing.Size(70, 23)
        Me.cmbRes.TabIndex = 7
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(160, 28)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(27, 15)
        Me.Label11.TabIndex = 6
        Me.Label11.Tag = "l10"
        Me.Label11.Text = "Res"
        '
        'cmbF
        '
        Me.cmbF.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbF.FormattingEnabled = True
        Me.cmbF.Items.AddRange(New Object() {"1080", "1440", "1600", "1920", "2000", "2160", "2220", "2640", "3080", "4000"})
        Me.cmbF.Location = New System.Drawing.Point(9, 99)
        Me.cmbF.Name = "cmbF"
        Me.cmbF.Size = New System.Drawing.Size(133, 23)
        Me.cmbF.TabIndex = 5
        '
        'cmbO
        '
        Me.cmbO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbO.FormattingEnabled = True
        Me.cmbO.Location = New System.Drawing.Point(9, 46)
        Me.cmbO.Name = "cmbO"
        Me.cmbO.Size = New System.Drawing.Size(133, 23)
        Me.cmbO.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 15)
        Me.Label5.TabIndex = 2
        Me.Label5.Tag = "l11"
        Me.Label5.Text = "Orientation"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 28)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(102, 15)
        Me.Label6.TabIndex = 0
        Me.Label6.Tag = "l12"
        Me.Label6.Text = "Supervelocity"
        '
        'lblGRuller
        '
        Me.lblGRuller.AutoSize = True
        Me.lblGRuller.Font = New System.Drawing.Font("Mangal", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGRuller.Location = New System.Drawing.Point(38, 710)
        Me.lblGRuller.Name = "lblGRuller"
        Me.lblGRuller.Size = New System.Drawing.Size(24, 16)
        Me.lblGRuller.TabIndex = 25
        Me.lblGRuller.Text = "BY:"
        '
        'lblW_Spn
        '
        Me.lblW_Spn.AutoSize = True
        Me.lblW_Spn.Location = New System.Drawing.Point(934, 358)
        Me.lblW_Spn.Name = "lblW_Spn"
        Me.lblW_Spn.Size = New System.Drawing.Size(39, 13)
        Me.lblW_Spn.TabIndex = 27
        Me.lblW_Spn.Text = "Label8"
        '
        'lblW_Sck
        '
        Me.lblW_Sck.AutoSize = True
        Me.lblW_Sck.Location = New System.Drawing.Point(941, 384)
        Me.lblW_Sck.Name = "lblW_Sck"
        Me.lblW_Sck.Size = New System.Drawing.Size(39, 13)
        Me.lblW_Sck.TabIndex = 28
        Me.lblW_Sck.Text = "Label8"
        '
        'lblW_Skp
        '
        Me.lblW_Skp.AutoSize = True
        Me.lblW_Skp.Location = New System.Drawing.Point(941, 410)
        Me.lblW_Skp.Name = "lblW_Skp"
        Me.lblW_Skp.Size = New System.Drawing.Size(39, 13)
        Me.lblW_Skp.TabIndex = 29
        Me.lblW_Skp.Text = "Label8"
        '
        'lblW_Ch
        '
        Me.lblW_Ch.AutoSize = True
        Me.lblW_Ch.Location = New System.Drawing.Point(941, 431)
        Me.lblW_Ch.Name = "lblW_Ch"
        Me.lblW_Ch.Size = New System.Drawing.Size(39, 13)
        Me.lblW_Ch.TabIndex = 30
        Me.lblW_Ch.Text = "Label8"
        '
        'WidthUnitLabel
        '
        Me.WidthUnitLabel.AutoSize = True
        Me.WidthUnitLabel.Location = New System.Drawing.Point(941, 465)
        Me.WidthUnitLabel.Name = "lblW_a"
        Me.WidthUnitLabel.Size = New System.Drawing.Size(39, 13)
        Me.WidthUnitLabel.TabIndex = 31
        Me.WidthUnitLabel.Text = "Label8"
        '
        'lblSamp
        '
        Me.lblSamp.AutoSize = True
        Me.lblSamp.Location = New System.Drawing.Point(946, 487)
        Me.lblSamp.Name = "lblSamp"
        Me.lblSamp.Size = New System.Drawing.Size(39, 13)
        Me.lblSamp.TabIndex = 32
        Me.lblSamp.Text = "Label8"
        '
        'lblMaxBy
        '
        Me.lblMaxBy.AutoSize = True
        Me.lblMaxBy.Location = New System.Drawing.Point(1002, 359)
        Me.lblMaxBy.Name = "lblMaxBy"
        Me.lblMaxBy.Size = New System.Drawing.Size(39, 13)
        Me.lblMaxBy.TabIndex = 33
        Me.lblMaxBy.Text = "Label8"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Mangal", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 677)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 16)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Label7"
        Me.Label7.Visible = False
        '
        'lblHeder
        '
        Me.lblHeder.AutoSize = True
        Me.lblHeder.Font = New System.Drawing.Font("Mangal", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeder.Location = New System.Drawing.Point(12, 642)
        Me.lblHeder.Name = "lblHeder"
        Me.lblHeder.Size = New System.Drawing.Size(72, 22)
        Me.lblHeder.TabIndex = 35
        Me.lblHeder.Text = "Label8"
        Me.lblHeder.Visible = False
        '
        'lblFooter
        '
        Me.lblFooter.AutoSize = True
        Me.lblFooter.Font = New System.Drawing.Font("Mangal", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFooter.Location = New System.Drawing.Point(27, 694)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(51, 16)
        Me.lblFooter.TabIndex = 36
        Me.lblFooter.Text = "Label8"
        '
        'lblSaveFile
        '
        Me.lblSaveFile.AutoSize = True
        Me.lblSaveFile.Location = New System.Drawing.Point(17, 465)
        Me.lblSaveFile.Name = "lblSaveFile"
        Me.lblSaveFile.Size = New System.Drawing.Size(0, 13)
        Me.lblSaveFile.TabIndex = 38
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(17, 438)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(0, 15)
        Me.Label8.TabIndex = 39
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Mangal", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(18, 468)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(81, 15)
        Me.Label9.TabIndex = 40
        Me.Label9.Tag = "l13"
        Me.Label9.Text = "PDF Name:"
        '
        'txtPDFName
        '
        Me.txtPDFName.Location = New System.Drawing.Point(18, 487)
        Me.txtPDFName.Name = "txtPDFName"
        Me.txtPDFName.Size = New System.Drawing.Size(251, 20)
        Me.txtPDFName.TabIndex = 41
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("kartika", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(68, 710)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 13)
        Me.Label10.TabIndex = 43
        Me.Label10.Text = "Label10"
        Me.Label10.Visible = False
        '
        'lsta_hep
        '
        Me.lsta_hep.FormattingEnabled = True
        Me.lsta_hep.Location = New System.Drawing.Point(925, 165)
        Me.lsta_hep.Name = "lsta_hep"
        Me.lsta_hep.Size = New System.Drawing.Size(126, 134)
        Me.lsta_hep.TabIndex = 45
        '
        'HepTargetList
        '
        Me.HepTargetList.FormattingEnabled = True
        Me.HepTargetList.Location = New System.Drawing.Point(925, 25)
        Me.HepTargetList.Name = "lstb_hep"
        Me.HepTargetList.Size = New System.Drawing.Size(126, 134)
        Me.HepTargetList.TabIndex = 46
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(55, 557)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(67, 23)
        Me.Button1.TabIndex = 47
        Me.Button1.Tag = "l3"
        Me.Button1.Text = "Browse"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(18, 511)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Tag = "title"
        Me.Label12.Text = "Path"
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(128, 557)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(65, 23)
        Me.OK_Button.TabIndex = 50
        Me.OK_Button.Tag = "l7"
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(200, 557)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(66, 23)
        Me.Cancel_Button.TabIndex = 51
        Me.Cancel_Button.Tag = "l2"
        Me.Cancel_Button.Text = "Cancel"
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(18, 528)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(251, 20)
        Me.txtPath.TabIndex = 52
        '
        'picImage
        '
        Me.picImage.BackColor = System.Drawing.Color.White
        Me.picImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picImage.Location = New System.Drawing.Point(357, 3)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(1680, 1050)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picImage.TabIndex = 53
        Me.picImage.TabStop = False
        '
        'lblDrawing
        '
        Me.lblDrawing.AutoSize = True
        Me.lblDrawing.Location = New System.Drawing.Point(698, 54)
        Me.lblDrawing.Name = "lblDrawing"
        Me.lblDrawing.Size = New System.Drawing.Size(13, 13)
        Me.lblDrawing.TabIndex = 54
        Me.lblDrawing.Text = "[]"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(18, 298)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(31, 13)
        Me.Label13.TabIndex = 55
        Me.Label13.Tag = "la7"
        Me.Label13.Text = "Logo"
        '
        'btnLogo
        '
        Me.btnLogo.Location = New System.Drawing.Point(18, 355)
        Me.btnLogo.Name = "btnLogo"
        Me.btnLogo.Size = New System.Drawing.Size(69, 23)
        Me.btnLogo.TabIndex = 57
        Me.btnLogo.Tag = "l16"
        Me.btnLogo.Text = "Browse"
        Me.btnLogo.UseVisualStyleBackColor = True
        '
        'picLogoXL
        '
        Me.picLogoXL.Location = New System.Drawing.Point(18, 315)
        Me.picLogoXL.Name = "picLogoXL"
        Me.picLogoXL.Size = New System.Drawing.Size(144, 36)
        Me.picLogoXL.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLogoXL.TabIndex = 60
        Me.picLogoXL.TabStop = False
        '
        'picRealLogo
        '
        Me.picRealLogo.Location = New System.Drawing.Point(7, 799)
        Me.picRealLogo.Name = "picRealLogo"
        Me.picRealLogo.Size = New System.Drawing.Size(118, 42)
        Me.picRealLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRealLogo.TabIndex = 61
        Me.picRealLogo.TabStop = False
        '
        'PdfOpenDialog
        '
        Me.PdfOpenDialog.FileName = "*.Bmp"
        '
        'chShowLogo
        '
        Me.chShowLogo.AutoSize = True
        Me.chShowLogo.Location = New System.Drawing.Point(93, 359)
        Me.chShowLogo.Name = "chShowLogo"
        Me.chShowLogo.Size = New System.Drawing.Size(81, 17)
        Me.chShowLogo.TabIndex = 62
        Me.chShowLogo.Tag = "lat14"
        Me.chShowLogo.Text = "Show Logo"
        Me.chShowLogo.UseVisualStyleBackColor = True
        '
        'dlgPDF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(290, 606)
        Me.Controls.Add(Me.chShowLogo)
        Me.Controls.Add(Me.picRealLogo)
        Me.Controls.Add(Me.picLogoXL)
        Me.Controls.Add(Me.btnLogo)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblDrawing)
        Me.Controls.Add(Me.picImage)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.HepTargetList)
        Me.Controls.Add(Me.lsta_hep)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtPDFName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblSaveFile)
        Me.Controls.Add(Me.lblFooter)
        Me.Controls.Add(Me.lblHeder)
        Me.Controls.Add(Me.lblMaxBy)
        Me.Controls.Add(Me.lblSamp)
        Me.Controls.Add(Me.WidthUnitLabel)
        Me.Controls.Add(Me.lblW_Ch)
        Me.Controls.Add(Me.lblW_Skp)
        Me.Controls.Add(Me.lblW_Sck)
        Me.Controls.Add(Me.lblW_Spn)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblGRuller)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.PageProgress)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPDF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PDF"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogoXL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRealLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
