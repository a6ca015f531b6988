Namespace PelmeLin
Partial Class UserGoogle
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        _components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserGoogle))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.fileName = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnColor = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.cbWidth = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CorrectionBox5 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CorrectionBox4 = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.txtL5 = New System.Windows.Forms.TextBox()
        Me.CorrectionBox3 = New System.Windows.Forms.TextBox()
        Me.txtL4 = New System.Windows.Forms.TextBox()
        Me.txtL3 = New System.Windows.Forms.TextBox()
        Me.CorrectionBox2 = New System.Windows.Forms.TextBox()
        Me.txtL2 = New System.Windows.Forms.TextBox()
        Me.ChannelCheck5 = New System.Windows.Forms.CheckBox()
        Me.CorrectionBox1 = New System.Windows.Forms.TextBox()
        Me.ChannelCheck4 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck3 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck2 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck1 = New System.Windows.Forms.CheckBox()
        Me.cb5 = New System.Windows.Forms.ComboBox()
        Me.cb4 = New System.Windows.Forms.ComboBox()
        Me.cb3 = New System.Windows.Forms.ComboBox()
        Me.cb2 = New System.Windows.Forms.ComboBox()
        Me.cb1 = New System.Windows.Forms.ComboBox()
        Me.txtL1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblMD = New System.Windows.Forms.Label()
        Me.txtD5 = New System.Windows.Forms.TextBox()
        Me.txtD4 = New System.Windows.Forms.TextBox()
        Me.txtD3 = New System.Windows.Forms.TextBox()
        Me.txtD2 = New System.Windows.Forms.TextBox()
        Me.txtD1 = New System.Windows.Forms.TextBox()
        Me.ProgressIndicator = New System.Windows.Forms.ProgressBar()
        Me.ImageList1 = New System.Windows.Forms.ImageList(_components)
        Me.CD = New System.Windows.Forms.ColorDialog()
        Me.lblTrace = New System.Windows.Forms.Label()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.DirectoryBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtTrash = New System.Windows.Forms.TextBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.TransmitRadioButton = New System.Windows.Forms.RadioButton()
        Me.rbGDist = New System.Windows.Forms.RadioButton()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.rbGcstep = New System.Windows.Forms.RadioButton()
        Me.rbGall = New System.Windows.Forms.RadioButton()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TargetDirectory = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Dim C1 = Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Dim C2 = Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(383, 325)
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
        Me.OK_Button.Tag = "okbtn"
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
        Me.Cancel_Button.Tag = "cancelbtn"
        Me.Cancel_Button.Text = "Cancel"
        '
        'fileName
        '
        Me.fileName.AutoSize = True
        Me.fileName.Location = New System.Drawing.Point(17, 8)
        Me.fileName.Name = "fileName"
        Me.fileName.Size = New System.Drawing.Size(57, 13)
        Me.fileName.TabIndex = 1
        Me.fileName.Text = "File Name"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnColor)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Controls.Add(Me.cbWidth)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 19)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(340, 80)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "txtgc2"
        Me.GroupBox2.Text = "Data para Elevação"
        '
        'btnColor
        '
        Me.btnColor.Location = New System.Drawing.Point(6, 31)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(152, 21)
        Me.btnColor.TabIndex = 4
        Me.btnColor.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Tag = "txtgc4"
        Me.Label2.Text = "Cor "
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(6, 57)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(70, 17)
        Me.CheckBox1.TabIndex = 5
        Me.CheckBox1.Tag = "txtgc3"
        Me.CheckBox1.Text = "Etiquetas"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'cbWidth
        '
        Me.cbWidth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWidth.FormattingEnabled = True
        Me.cbWidth.Items.AddRange(New Object() {"1", "2", "3", "4"})
        Me.cbWidth.Location = New System.Drawing.Point(164, 32)
        Me.cbWidth.Name = "cbWidth"
        Me.cbWidth.Size = New System.Drawing.Size(42, 21)
        Me.cbWidth.TabIndex = 175
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(161, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 176
        Me.Label1.Tag = "txtgc5"
        Me.Label1.Text = "Espessura"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CorrectionBox5)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.CorrectionBox4)
        Me.GroupBox3.Controls.Add(Me.CheckBox2)
        Me.GroupBox3.Controls.Add(Me.txtL5)
        Me.GroupBox3.Controls.Add(Me.CorrectionBox3)
        Me.GroupBox3.Controls.Add(Me.txtL4)
        Me.GroupBox3.Controls.Add(Me.txtL3)
        Me.GroupBox3.Controls.Add(Me.CorrectionBox2)
        Me.GroupBox3.Controls.Add(Me.txtL2)
        Me.GroupBox3.Controls.Add(Me.ChannelCheck5)
        Me.GroupBox3.Controls.Add(Me.CorrectionBox1)
        Me.GroupBox3.Controls.Add(Me.ChannelCheck4)
        Me.GroupBox3.Controls.Add(Me.ChannelCheck3)
        Me.GroupBox3.Controls.Add(Me.ChannelCheck2)
        Me.GroupBox3.Controls.Add(Me.ChannelCheck1)
        Me.GroupBox3.Controls.Add(Me.cb5)
        Me.GroupBox3.Controls.Add(Me.cb4)
        Me.GroupBox3.Controls.Add(Me.cb3)
        Me.GroupBox3.Controls.Add(Me.cb2)
        Me.GroupBox3.Controls.Add(Me.cb1)
        Me.GroupBox3.Controls.Add(Me.txtL1)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.lblMD)
        Me.GroupBox3.Controls.Add(Me.txtD5)
        Me.GroupBox3.Controls.Add(Me.txtD4)
        Me.GroupBox3.Controls.Add(Me.txtD3)
        Me.GroupBox3.Controls.Add(Me.txtD2)
        Me.GroupBox3.Controls.Add(Me.txtD1)
        Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox3.Location = New System.Drawing.Point(6, 105)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(340, 204)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = "txtgc6"
        Me.GroupBox3.Text = "Pallets"
        '
        'CorrectionBox5
        '
        Me.CorrectionBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CorrectionBox5.Location = New System.Drawing.Point(275, 148)
        Me.CorrectionBox5.Name = "txtDc5"
        Me.CorrectionBox5.Size = New System.Drawing.Size(45, 20)
        Me.CorrectionBox5.TabIndex = 39
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(210, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 17)
        Me.Label7.TabIndex = 34
        Me.Label7.Tag = "txtgc11"
        Me.Label7.Text = "Label7"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(161, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 33
        Me.Label6.Tag = "txtgc10"
        Me.Label6.Text = "Cor "
        '
        'CorrectionBox4
        '
        Me.CorrectionBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CorrectionBox4.Location = New System.Drawing.Point(275, 122)
        Me.CorrectionBox4.Name = "txtDc4"
        Me.CorrectionBox4.Size = New System.Drawing.Size(45, 20)
        Me.CorrectionBox4.TabIndex = 38
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(6, 172)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(91, 17)
        Me.CheckBox2.TabIndex = 6
        Me.CheckBox2.Tag = "txtgc12"
        Me.CheckBox2.Text = "Etiquetas D."
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'txtL5
        '
        Me.txtL5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL5.Location = New System.Drawing.Point(275, 148)
        Me.txtL5.Name = "txtL5"
        Me.txtL5.Size = New System.Drawing.Size(44, 20)
        Me.txtL5.TabIndex = 32
        '
        'CorrectionBox3
        '
        Me.CorrectionBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CorrectionBox3.Location = New System.Drawing.Point(275, 94)
        Me.CorrectionBox3.Name = "txtDc3"
        Me.CorrectionBox3.Size = New System.Drawing.Size(45, 20)
        Me.CorrectionBox3.TabIndex = 37
        '
        'txtL4
        '
        Me.txtL4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL4.Location = New System.Drawing.Point(275, 122)
        Me.txtL4.Name = "txtL4"
        Me.txtL4.Size = New System.Drawing.Size(44, 20)
        Me.txtL4.TabIndex = 31
        '
        'txtL3
        '
        Me.txtL3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL3.Location = New System.Drawing.Point(275, 94)
        Me.txtL3.Name = "txtL3"
        Me.txtL3.Size = New System.Drawing.Size(44, 20)
        Me.txtL3.TabIndex = 30
        '
        'CorrectionBox2
        '
        Me.CorrectionBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CorrectionBox2.Location = New System.Drawing.Point(275, 68)
        Me.CorrectionBox2.Name = "txtDc2"
        Me.CorrectionBox2.Size = New System.Drawing.Size(45, 20)
        Me.CorrectionBox2.TabIndex = 36
        '
        'txtL2
        '
        Me.txtL2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL2.Location = New System.Drawing.Point(275, 68)
        Me.txtL2.Name = "txtL2"
        Me.txtL2.Size = New System.Drawing.Size(44, 20)
        Me.txtL2.TabIndex = 29
        '
        'ChannelCheck5
        '
        Me.ChannelCheck5.AutoSize = True
        Me.ChannelCheck5.Location = New System.Drawing.Point(234, 149)
        Me.ChannelCheck5.Name = "ch5"
        Me.ChannelCheck5.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck5.TabIndex = 27
        Me.ChannelCheck5.UseVisualStyleBackColor = True
        '
        'CorrectionBox1
        '
        Me.CorrectionBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CorrectionBox1.Location = New System.Drawing.Point(275, 42)
        Me.CorrectionBox1.Name = "txtDc1"
        Me.CorrectionBox1.Size = New System.Drawing.Size(45, 20)
        Me.CorrectionBox1.TabIndex = 35
        '
        'ChannelCheck4
        '
        Me.ChannelCheck4.AutoSize = True
        Me.ChannelCheck4.Location = New System.Drawing.Point(234, 123)
        Me.ChannelCheck4.Name = "ch4"
        Me.ChannelCheck4.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck4.TabIndex = 26
        Me.ChannelCheck4.UseVisualStyleBackColor = True
        '
        'ChannelCheck3
        '
        Me.ChannelCheck3.AutoSize = True
        Me.ChannelCheck3.Location = New System.Drawing.Point(234, 97)
        Me.ChannelCheck3.Name = "ch3"
        Me.ChannelCheck3.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck3.TabIndex = 25
        Me.ChannelCheck3.UseVisualStyleBackColor = True
        '
        'ChannelCheck2
        '
        Me.ChannelCheck2.AutoSize = True
        Me.ChannelCheck2.Location = New System.Drawing.Point(234, 71)
        Me.ChannelCheck2.Name = "ch2"
        Me.ChannelCheck2.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck2.TabIndex = 24
        Me.ChannelCheck2.UseVisualStyleBackColor = True
        '
        'ChannelCheck1
        '
        Me.ChannelCheck1.AutoSize = True
        Me.ChannelCheck1.Location = New System.Drawing.Point(234, 45)
        Me.ChannelCheck1.Name = "ch1"
        Me.ChannelCheck1.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck1.TabIndex = 23
        Me.ChannelCheck1.UseVisualStyleBackColor = True
        '
        'cb5
        '
        Me.cb5.FormattingEnabled = True
        Me.cb5.Location = New System.Drawing.Point(164, 148)
        Me.cb5.Name = "cb5"
        Me.cb5.Size = New System.Drawing.Size(43, 21)
        Me.cb5.TabIndex = 22
        '
        'cb4
        '
        Me.cb4.FormattingEnabled = True
        Me.cb4.Location = New System.Drawing.Point(164, 121)
        Me.cb4.Name = "cb4"
        Me.cb4.Size = New System.Drawing.Size(43, 21)
        Me.cb4.TabIndex = 21
        '
        'cb3
        '
        Me.cb3.FormattingEnabled = True
        Me.cb3.Location = New System.Drawing.Point(164, 96)
        Me.cb3.Name = "cb3"
        Me.cb3.Size = New System.Drawing.Size(43, 21)
        Me.cb3.TabIndex = 20
        '
        'cb2
        '
        Me.cb2.FormattingEnabled = True
        Me.cb2.Location = New System.Drawing.Point(164, 69)
        Me.cb2.Name = "cb2"
        Me.cb2.Size = New System.Drawing.Size(43, 21)
        Me.cb2.TabIndex = 19
        '
        'cb1
        '
        Me.cb1.FormattingEnabled = True
        Me.cb1.Location = New System.Drawing.Point(164, 42)
        Me.cb1.Name = "cb1"
        Me.cb1.Size = New System.Drawing.Size(43, 21)
        Me.cb1.TabIndex = 18
        '
        'txtL1
        '
        Me.txtL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtL1.Location = New System.Drawing.Point(275, 42)
        Me.txtL1.Name = "txtL1"
        Me.txtL1.Size = New System.Drawing.Size(45, 20)
        Me.txtL1.TabIndex = 16
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(272, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Tag = "txtgc8"
        Me.Label4.Text = "Largura"
        '
        'lblMD
        '
        Me.lblMD.AutoSize = True
        Me.lblMD.Location = New System.Drawing.Point(6, 21)
        Me.lblMD.Name = "lblMD"
        Me.lblMD.Size = New System.Drawing.Size(60, 13)
        Me.lblMD.TabIndex = 14
        Me.lblMD.Tag = "txtgc7"
        Me.lblMD.Text = "Densidade"
        '
        'txtD5
        '
        Me.txtD5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtD5.Location = New System.Drawing.Point(6, 148)
        Me.txtD5.Name = "txtD5"
        Me.txtD5.Size = New System.Drawing.Size(152, 20)
        Me.txtD5.TabIndex = 12
        '
        'txtD4
        '
        Me.txtD4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtD4.Location = New System.Drawing.Point(6, 122)
        Me.txtD4.Name = "txtD4"
        Me.txtD4.Size = New System.Drawing.Size(152, 20)
        Me.txtD4.TabIndex = 10
        '
        'txtD3
        '
        Me.txtD3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtD3.Location = New System.Drawing.Point(6, 94)
        Me.txtD3.Name = "txtD3"
        Me.txtD3.Size = New System.Drawing.Size(152, 20)
        Me.txtD3.TabIndex = 8
        '
        'txtD2
        '
        Me.txtD2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtD2.Location = New System.Drawing.Point(6, 68)
        Me.txtD2.Name = "txtD2"
        Me.txtD2.Size = New System.Drawing.Size(152, 20)
        Me.txtD2.TabIndex = 6
        '
        'txtD1
        '
        Me.txtD1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtD1.Location = New System.Drawing.Point(6, 42)
        Me.txtD1.Name = "txtD1"
        Me.txtD1.Size = New System.Drawing.Size(152, 20)
        Me.txtD1.TabIndex = 4
        '
        'ProgressIndicator
        '
        Me.ProgressIndicator.Location = New System.Drawing.Point(0, 309)
        Me.ProgressIndicator.Name = "PRB"
        Me.ProgressIndicator.Size = New System.Drawing.Size(352, 10)
        Me.ProgressIndicator.TabIndex = 7
        Me.ProgressIndicator.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Path")
        Me.ImageList1.Images.SetKeyName(1, "Circle")
        Me.ImageList1.Images.SetKeyName(2, "square")
        Me.ImageList1.Images.SetKeyName(3, "triangle")
        Me.ImageList1.Images.SetKeyName(4, "Text")
        '
        'lblTrace
        '
        Me.lblTrace.AutoSize = True
        Me.lblTrace.Location = New System.Drawing.Point(46, -271)
        Me.lblTrace.Name = "lblTrace"
        Me.lblTrace.Size = New System.Drawing.Size(13, 13)
        Me.lblTrace.TabIndex = 9
        Me.lblTrace.Text = "x"
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.txtTrash)
        Me.GroupBox4.Controls.Add(Me.CheckBox5)
        Me.GroupBox4.Controls.Add(Me.CheckBox3)
        Me.GroupBox4.Location = New System.Drawing.Point(364, 207)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(160, 98)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Tag = "txtgc13"
        Me.GroupBox4.Text = "Opções Texto"
        '
        'txtTrash
        '
        Me.txtTrash.Enabled = False
        Me.txtTrash.Location = New System.Drawing.Point(8, 69)
        Me.txtTrash.Name = "txtTrash"
        Me.txtTrash.Size = New System.Drawing.Size(46, 20)
        Me.txtTrash.TabIndex = 11
        Me.txtTrash.Text = "Python"
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Location = New System.Drawing.Point(8, 46)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(95, 17)
        Me.CheckBox5.TabIndex = 10
        Me.CheckBox5.Tag = "txtgc14"
        Me.CheckBox5.Text = "Etiquetas para:"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(8, 22)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox3.TabIndex = 7
        Me.CheckBox3.Tag = "CheckBox3"
        Me.CheckBox3.Text = "CheckBox3"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.GroupBox2)
        Me.GroupBox5.Controls.Add(Me.GroupBox3)
        Me.GroupBox5.Controls.Add(Me.ProgressIndicator)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 37)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(352, 319)
        Me.GroupBox5.TabIndex = 13
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Tag = "txtgc1"
        Me.GroupBox5.Text = "GroupBox5"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.GroupBox7)
        Me.GroupBox6.Controls.Add(Me.TextBox2)
        Me.GroupBox6.Controls.Add(Me.rbGcstep)
        Me.GroupBox6.Controls.Add(Me.rbGall)
        Me.GroupBox6.Location = New System.Drawing.Point(364, 37)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(160, 162)
        Me.GroupBox6.TabIndex = 172
        Me.GroupBox6.TabStop = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.TransmitRadioButton)
        Me.GroupBox7.Controls.Add(Me.rbGDist)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 84)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(134, 59)
        Me.GroupBox7.TabIndex = 172
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Modelos"
        '
        'TransmitRadioButton
        '
        Me.TransmitRadioButton.AutoSize = True
        Me.TransmitRadioButton.Checked = True
        Me.TransmitRadioButton.Location = New System.Drawing.Point(6, 13)
        Me.TransmitRadioButton.Name = "rbGTr"
        Me.TransmitRadioButton.Size = New System.Drawing.Size(68, 17)
        Me.TransmitRadioButton.TabIndex = 0
        Me.TransmitRadioButton.TabStop = True
        Me.TransmitRadioButton.Tag = "txtgc16"
        Me.TransmitRadioButton.Text = "Tráfegos"
        Me.TransmitRadioButton.UseVisualStyleBackColor = True
        '
        'rbGDist
        '
        Me.rbGDist.AutoSize = True
        Me.rbGDist.Location = New System.Drawing.Point(6, 32)
        Me.rbGDist.Name = "rbGDist"
        Me.rbGDist.Size = New System.Drawing.Size(79, 17)
        Me.rbGDist.TabIndex = 1
        Me.rbGDist.Tag = "txtgc17"
        Me.rbGDist.Text = "Distâncias"
        Me.rbGDist.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(9, 31)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(85, 20)
        Me.TextBox2.TabIndex = 43
        Me.TextBox2.Text = "Toneladas"
        '
        'rbGcstep
        '
        Me.rbGcstep.AutoSize = True
        Me.rbGcstep.Location = New System.Drawing.Point(7, 8)
        Me.rbGcstep.Name = "rbGcstep"
        Me.rbGcstep.Size = New System.Drawing.Size(85, 17)
        Me.rbGcstep.TabIndex = 39
        Me.rbGcstep.Tag = "txtgc14"
        Me.rbGcstep.Text = "Adicionar a:"
        Me.rbGcstep.UseVisualStyleBackColor = True
        '
        'rbGall
        '
        Me.rbGall.AutoSize = True
        Me.rbGall.Checked = True
        Me.rbGall.Location = New System.Drawing.Point(12, 57)
        Me.rbGall.Name = "rbGall"
        Me.rbGall.Size = New System.Drawing.Size(79, 17)
        Me.rbGall.TabIndex = 38
        Me.rbGall.TabStop = True
        Me.rbGall.Tag = "txtgc15"
        Me.rbGall.Text = "Geral todas"
        Me.rbGall.UseVisualStyleBackColor = True
        '
        'TargetDirectory
        '
        Me.TargetDirectory.Location = New System.Drawing.Point(6, 439)
        Me.TargetDirectory.Name = "TargetDirectory"
        Me.TargetDirectory.Size = New System.Drawing.Size(21, 20)
        Me.TargetDirectory.TabIndex = 177
        Me.TargetDirectory.Visible = False
        '
        'UserGoogle
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(534, 364)
        Me.Controls.Add(Me.TargetDirectory)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.lblTrace)
        Me.Controls.Add(Me.fileName)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserGoogle"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "UserGoogle"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
