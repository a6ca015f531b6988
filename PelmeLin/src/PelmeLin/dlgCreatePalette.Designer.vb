Namespace PelmeLin
Partial Class dlgCreatePalette
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCreatePalette))
        Me.ColorSelector = New System.Windows.Forms.ColorDialog()
        Me.ChannelCheck9 = New System.Windows.Forms.CheckBox()
        Me.PaletteSwatch16 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch15 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch13 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch12 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch14 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch11 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch10 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch9 = New System.Windows.Forms.PictureBox()
        Me.ChannelCheck7 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck6 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck16 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck15 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck14 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck13 = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.picPalette = New System.Windows.Forms.PictureBox()
        Me.cmbTransform = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ChannelCheck12 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck11 = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ChannelCheck10 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck8 = New System.Windows.Forms.CheckBox()
        Me.cmbColorsAm = New System.Windows.Forms.ComboBox()
        Me.picTransform = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ChannelCheck4 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck3 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck2 = New System.Windows.Forms.CheckBox()
        Me.ChannelCheck1 = New System.Windows.Forms.CheckBox()
        Me.PaletteSwatch8 = New System.Windows.Forms.PictureBox()
        Me.ChannelCheck5 = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PaletteSwatch7 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch6 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch5 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch4 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch3 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch2 = New System.Windows.Forms.PictureBox()
        Me.PaletteSwatch1 = New System.Windows.Forms.PictureBox()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.picPen = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Button3 = New System.Windows.Forms.Button()
        CType(Me.PaletteSwatch16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.picPalette, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTransform, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.PaletteSwatch7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PaletteSwatch1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.picPen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ChannelCheck9
        '
        Me.ChannelCheck9.AutoSize = True
        Me.ChannelCheck9.Location = New System.Drawing.Point(205, 36)
        Me.ChannelCheck9.Name = "ch9"
        Me.ChannelCheck9.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck9.TabIndex = 25
        Me.ChannelCheck9.UseVisualStyleBackColor = True
        '
        'PaletteSwatch16
        '
        Me.PaletteSwatch16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch16.Location = New System.Drawing.Point(380, 10)
        Me.PaletteSwatch16.Name = "pal16"
        Me.PaletteSwatch16.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch16.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch16.TabIndex = 24
        Me.PaletteSwatch16.TabStop = False
        '
        'PaletteSwatch15
        '
        Me.PaletteSwatch15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch15.Location = New System.Drawing.Point(355, 10)
        Me.PaletteSwatch15.Name = "pal15"
        Me.PaletteSwatch15.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch15.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch15.TabIndex = 23
        Me.PaletteSwatch15.TabStop = False
        '
        'PaletteSwatch13
        '
        Me.PaletteSwatch13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch13.Location = New System.Drawing.Point(305, 10)
        Me.PaletteSwatch13.Name = "pal13"
        Me.PaletteSwatch13.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch13.TabIndex = 21
        Me.PaletteSwatch13.TabStop = False
        '
        'PaletteSwatch12
        '
        Me.PaletteSwatch12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch12.Location = New System.Drawing.Point(280, 10)
        Me.PaletteSwatch12.Name = "pal12"
        Me.PaletteSwatch12.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch12.TabIndex = 20
        Me.PaletteSwatch12.TabStop = False
        '
        'PaletteSwatch14
        '
        Me.PaletteSwatch14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch14.Location = New System.Drawing.Point(330, 10)
        Me.PaletteSwatch14.Name = "pal14"
        Me.PaletteSwatch14.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch14.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch14.TabIndex = 22
        Me.PaletteSwatch14.TabStop = False
        '
        'PaletteSwatch11
        '
        Me.PaletteSwatch11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch11.Location = New System.Drawing.Point(255, 10)
        Me.PaletteSwatch11.Name = "pal11"
        Me.PaletteSwatch11.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch11.TabIndex = 19
        Me.PaletteSwatch11.TabStop = False
        '
        'PaletteSwatch10
        '
        Me.PaletteSwatch10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch10.Location = New System.Drawing.Point(230, 10)
        Me.PaletteSwatch10.Name = "pal10"
        Me.PaletteSwatch10.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch10.TabIndex = 18
        Me.PaletteSwatch10.TabStop = False
        '
        'PaletteSwatch9
        '
        Me.PaletteSwatch9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch9.Location = New System.Drawing.Point(205, 10)
        Me.PaletteSwatch9.Name = "pal9"
        Me.PaletteSwatch9.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch9.TabIndex = 17
        Me.PaletteSwatch9.TabStop = False
        '
        'ChannelCheck7
        '
        Me.ChannelCheck7.AutoSize = True
        Me.ChannelCheck7.Location = New System.Drawing.Point(160, 36)
        Me.ChannelCheck7.Name = "ch7"
        Me.ChannelCheck7.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck7.TabIndex = 15
        Me.ChannelCheck7.UseVisualStyleBackColor = True
        '
        'ChannelCheck6
        '
        Me.ChannelCheck6.AutoSize = True
        Me.ChannelCheck6.Location = New System.Drawing.Point(135, 36)
        Me.ChannelCheck6.Name = "ch6"
        Me.ChannelCheck6.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck6.TabIndex = 14
        Me.ChannelCheck6.UseVisualStyleBackColor = True
        '
        'ChannelCheck16
        '
        Me.ChannelCheck16.AutoSize = True
        Me.ChannelCheck16.Location = New System.Drawing.Point(596, 63)
        Me.ChannelCheck16.Name = "ch16"
        Me.ChannelCheck16.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck16.TabIndex = 32
        Me.ChannelCheck16.UseVisualStyleBackColor = True
        '
        'ChannelCheck15
        '
        Me.ChannelCheck15.AutoSize = True
        Me.ChannelCheck15.Location = New System.Drawing.Point(553, 63)
        Me.ChannelCheck15.Name = "ch15"
        Me.ChannelCheck15.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck15.TabIndex = 31
        Me.ChannelCheck15.UseVisualStyleBackColor = True
        '
        'ChannelCheck14
        '
        Me.ChannelCheck14.AutoSize = True
        Me.ChannelCheck14.Location = New System.Drawing.Point(503, 48)
        Me.ChannelCheck14.Name = "ch14"
        Me.ChannelCheck14.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck14.TabIndex = 30
        Me.ChannelCheck14.UseVisualStyleBackColor = True
        '
        'ChannelCheck13
        '
        Me.ChannelCheck13.AutoSize = True
        Me.ChannelCheck13.Location = New System.Drawing.Point(463, 48)
        Me.ChannelCheck13.Name = "ch13"
        Me.ChannelCheck13.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck13.TabIndex = 29
        Me.ChannelCheck13.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.picPalette)
        Me.Panel2.Location = New System.Drawing.Point(2, 98)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(408, 31)
        Me.Panel2.TabIndex = 46
        '
        'picPalette
        '
        Me.picPalette.Location = New System.Drawing.Point(9, 5)
        Me.picPalette.Name = "picPalette"
        Me.picPalette.Size = New System.Drawing.Size(391, 20)
        Me.picPalette.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPalette.TabIndex = 21
        Me.picPalette.TabStop = False
        '
        'cmbTransform
        '
        Me.cmbTransform.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransform.FormattingEnabled = True
        Me.cmbTransform.Items.AddRange(New Object() {"4", "5", "6", "7", "8", "9", "10", "11"})
        Me.cmbTransform.Location = New System.Drawing.Point(333, 197)
        Me.cmbTransform.Name = "cmbTransform"
        Me.cmbTransform.Size = New System.Drawing.Size(75, 21)
        Me.cmbTransform.TabIndex = 45
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.Location = New System.Drawing.Point(33, 261)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 44
        Me.Button2.Tag = "LoadBtn"
        Me.Button2.Text = "Save"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ChannelCheck12
        '
        Me.ChannelCheck12.AutoSize = True
        Me.ChannelCheck12.Location = New System.Drawing.Point(276, 36)
        Me.ChannelCheck12.Name = "ch12"
        Me.ChannelCheck12.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck12.TabIndex = 28
        Me.ChannelCheck12.UseVisualStyleBackColor = True
        '
        'ChannelCheck11
        '
        Me.ChannelCheck11.AutoSize = True
        Me.ChannelCheck11.Location = New System.Drawing.Point(255, 36)
        Me.ChannelCheck11.Name = "ch11"
        Me.ChannelCheck11.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck11.TabIndex = 27
        Me.ChannelCheck11.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(336, 181)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 14)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Transform"
        '
        'ChannelCheck10
        '
        Me.ChannelCheck10.AutoSize = True
        Me.ChannelCheck10.Location = New System.Drawing.Point(230, 36)
        Me.ChannelCheck10.Name = "ch10"
        Me.ChannelCheck10.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck10.TabIndex = 26
        Me.ChannelCheck10.UseVisualStyleBackColor = True
        '
        'ChannelCheck8
        '
        Me.ChannelCheck8.AutoSize = True
        Me.ChannelCheck8.Location = New System.Drawing.Point(184, 36)
        Me.ChannelCheck8.Name = "ch8"
        Me.ChannelCheck8.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck8.TabIndex = 16
        Me.ChannelCheck8.UseVisualStyleBackColor = True
        '
        'cmbColorsAm
        '
        Me.cmbColorsAm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbColorsAm.FormattingEnabled = True
        Me.cmbColorsAm.Items.AddRange(New Object() {"4", "8"})
        Me.cmbColorsAm.Location = New System.Drawing.Point(249, 197)
        Me.cmbColorsAm.Name = "cmbColorsAm"
        Me.cmbColorsAm.Size = New System.Drawing.Size(69, 21)
        Me.cmbColorsAm.TabIndex = 50
        Me.cmbColorsAm.Tag = "4"
        '
        'picTransform
        '
        Me.picTransform.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picTransform.BackColor = System.Drawing.Color.White
        Me.picTransform.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picTransform.Location = New System.Drawing.Point(3, 3)
        Me.picTransform.Name = "picTransform"
        Me.picTransform.Size = New System.Drawing.Size(400, 37)
        Me.picTransform.TabIndex = 48
        Me.picTransform.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(324, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 14)
        Me.Label2.TabIndex = 43
        Me.Label2.Tag = "13a:25"
        Me.Label2.Text = "Colours"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 14)
        Me.Label1.TabIndex = 42
        Me.Label1.Tag = "13a:25"
        Me.Label1.Text = "Chart"
        '
        'ChannelCheck4
        '
        Me.ChannelCheck4.AutoSize = True
        Me.ChannelCheck4.Location = New System.Drawing.Point(85, 36)
        Me.ChannelCheck4.Name = "ch4"
        Me.ChannelCheck4.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck4.TabIndex = 12
        Me.ChannelCheck4.UseVisualStyleBackColor = True
        '
        'ChannelCheck3
        '
        Me.ChannelCheck3.AutoSize = True
        Me.ChannelCheck3.Location = New System.Drawing.Point(59, 36)
        Me.ChannelCheck3.Name = "ch3"
        Me.ChannelCheck3.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck3.TabIndex = 11
        Me.ChannelCheck3.UseVisualStyleBackColor = True
        '
        'ChannelCheck2
        '
        Me.ChannelCheck2.AutoSize = True
        Me.ChannelCheck2.Location = New System.Drawing.Point(35, 36)
        Me.ChannelCheck2.Name = "ch2"
        Me.ChannelCheck2.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck2.TabIndex = 10
        Me.ChannelCheck2.UseVisualStyleBackColor = True
        '
        'ChannelCheck1
        '
        Me.ChannelCheck1.AutoSize = True
        Me.ChannelCheck1.Location = New System.Drawing.Point(3, 36)
        Me.ChannelCheck1.Name = "ch1"
        Me.ChannelCheck1.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck1.TabIndex = 9
        Me.ChannelCheck1.UseVisualStyleBackColor = True
        '
        'PaletteSwatch8
        '
        Me.PaletteSwatch8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch8.Location = New System.Drawing.Point(180, 10)
        Me.PaletteSwatch8.Name = "pal8"
        Me.PaletteSwatch8.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch8.TabIndex = 8
        Me.PaletteSwatch8.TabStop = False
        '
        'ChannelCheck5
        '
        Me.ChannelCheck5.AutoSize = True
        Me.ChannelCheck5.Location = New System.Drawing.Point(110, 36)
        Me.ChannelCheck5.Name = "ch5"
        Me.ChannelCheck5.Size = New System.Drawing.Size(15, 14)
        Me.ChannelCheck5.TabIndex = 13
        Me.ChannelCheck5.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.ChannelCheck16)
        Me.Panel1.Controls.Add(Me.ChannelCheck15)
        Me.Panel1.Controls.Add(Me.ChannelCheck14)
        Me.Panel1.Controls.Add(Me.ChannelCheck13)
        Me.Panel1.Controls.Add(Me.ChannelCheck12)
        Me.Panel1.Controls.Add(Me.ChannelCheck11)
        Me.Panel1.Controls.Add(Me.ChannelCheck10)
        Me.Panel1.Controls.Add(Me.ChannelCheck9)
        Me.Panel1.Controls.Add(Me.PaletteSwatch16)
        Me.Panel1.Controls.Add(Me.PaletteSwatch15)
        Me.Panel1.Controls.Add(Me.PaletteSwatch14)
        Me.Panel1.Controls.Add(Me.PaletteSwatch13)
        Me.Panel1.Controls.Add(Me.PaletteSwatch12)
        Me.Panel1.Controls.Add(Me.PaletteSwatch11)
        Me.Panel1.Controls.Add(Me.PaletteSwatch10)
        Me.Panel1.Controls.Add(Me.PaletteSwatch9)
        Me.Panel1.Controls.Add(Me.ChannelCheck8)
        Me.Panel1.Controls.Add(Me.ChannelCheck7)
        Me.Panel1.Controls.Add(Me.ChannelCheck6)
        Me.Panel1.Controls.Add(Me.ChannelCheck5)
        Me.Panel1.Controls.Add(Me.ChannelCheck4)
        Me.Panel1.Controls.Add(Me.ChannelCheck3)
        Me.Panel1.Controls.Add(Me.ChannelCheck2)
        Me.Panel1.Controls.Add(Me.ChannelCheck1)
        Me.Panel1.Controls.Add(Me.PaletteSwatch8)
        Me.Panel1.Controls.Add(Me.PaletteSwatch7)
        Me.Panel1.Controls.Add(Me.PaletteSwatch6)
        Me.Panel1.Controls.Add(Me.PaletteSwatch5)
        Me.Panel1.Controls.Add(Me.PaletteSwatch4)
        Me.Panel1.Controls.Add(Me.PaletteSwatch3)
        Me.Panel1.Controls.Add(Me.PaletteSwatch2)
        Me.Panel1.Controls.Add(Me.PaletteSwatch1)
        Me.Panel1.Location = New System.Drawing.Point(2, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(408, 64)
        Me.Panel1.TabIndex = 41
        '
        'PaletteSwatch7
        '
        Me.PaletteSwatch7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch7.Location = New System.Drawing.Point(155, 10)
        Me.PaletteSwatch7.Name = "pal7"
        Me.PaletteSwatch7.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch7.TabIndex = 7
        Me.PaletteSwatch7.TabStop = False
        '
        'PaletteSwatch6
        '
        Me.PaletteSwatch6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch6.Location = New System.Drawing.Point(130, 10)
        Me.PaletteSwatch6.Name = "pal6"
        Me.PaletteSwatch6.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch6.TabIndex = 6
        Me.PaletteSwatch6.TabStop = False
        '
        'PaletteSwatch5
        '
        Me.PaletteSwatch5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch5.Location = New System.Drawing.Point(105, 10)
        Me.PaletteSwatch5.Name = "pal5"
        Me.PaletteSwatch5.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch5.TabIndex = 5
        Me.PaletteSwatch5.TabStop = False
        '
        'PaletteSwatch4
        '
        Me.PaletteSwatch4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch4.Location = New System.Drawing.Point(80, 10)
        Me.PaletteSwatch4.Name = "pal4"
        Me.PaletteSwatch4.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch4.TabIndex = 4
        Me.PaletteSwatch4.TabStop = False
        '
        'PaletteSwatch3
        '
        Me.PaletteSwatch3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch3.Location = New System.Drawing.Point(55, 10)
        Me.PaletteSwatch3.Name = "pal3"
        Me.PaletteSwatch3.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch3.TabIndex = 3
        Me.PaletteSwatch3.TabStop = False
        '
        'PaletteSwatch2
        '
        Me.PaletteSwatch2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch2.Location = New System.Drawing.Point(30, 10)
        Me.PaletteSwatch2.Name = "pal2"
        Me.PaletteSwatch2.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch2.TabIndex = 2
        Me.PaletteSwatch2.TabStop = False
        '
        'PaletteSwatch1
        '
        Me.PaletteSwatch1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PaletteSwatch1.Cursor = System.Windows.Forms.Cursors.Default
        Me.PaletteSwatch1.Location = New System.Drawing.Point(5, 10)
        Me.PaletteSwatch1.Name = "pal1"
        Me.PaletteSwatch1.Size = New System.Drawing.Size(20, 20)
        Me.PaletteSwatch1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PaletteSwatch1.TabIndex = 1
        Me.PaletteSwatch1.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(214, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 14)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "4"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.picTransform)
        Me.Panel3.Location = New System.Drawing.Point(2, 133)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(408, 45)
        Me.Panel3.TabIndex = 52
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(264, 261)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 55
        Me.btnOK.Tag = "OKBtn"
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.Location = New System.Drawing.Point(341, 261)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 53
        Me.btnCancel.Tag = "CancelBtn"
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(31, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "Label5"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(246, 181)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 14)
        Me.Label6.TabIndex = 57
        Me.Label6.Text = "Colors"
        '
        'picPen
        '
        Me.picPen.Image = Global.App.ImageResources.Color_picker_20x20
        Me.picPen.Location = New System.Drawing.Point(0, 222)
        Me.picPen.Name = "picPen"
        Me.picPen.Size = New System.Drawing.Size(18, 22)
        Me.picPen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPen.TabIndex = 59
        Me.picPen.TabStop = False
        Me.picPen.Visible = False
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(110, 261)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 60
        Me.Button1.Tag = "LoadDDBtn"
        Me.Button1.Text = "Load DD"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button3.Location = New System.Drawing.Point(187, 261)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 61
        Me.Button3.Tag = "LoadClrBtn"
        Me.Button3.Text = "Load Clr"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'dlgCreatePalette
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(420, 305)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.picPen)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.cmbTransform)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbColorsAm)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(500, 344)
        Me.MinimumSize = New System.Drawing.Size(379, 270)
        Me.Name = "dlgCreatePalette"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.PaletteSwatch16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        CType(Me.picPalette, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTransform, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PaletteSwatch7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PaletteSwatch1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.picPen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
