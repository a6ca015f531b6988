Namespace PelmeLin
Partial Class ViewSettings
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewSettings))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.RadioScanZero = New System.Windows.Forms.CheckBox()
        Me.ColorSelector = New System.Windows.Forms.ColorDialog()
        Me.txtScansBscan = New System.Windows.Forms.TextBox()
        Me.lblScM = New System.Windows.Forms.Label()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmbLang = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox27 = New System.Windows.Forms.GroupBox()
        Me.WidthRadio = New System.Windows.Forms.RadioButton()
        Me.WidthRangeRadio = New System.Windows.Forms.RadioButton()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.rbTr = New System.Windows.Forms.RadioButton()
        Me.rbPad = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.RadioScaleA = New System.Windows.Forms.RadioButton()
        Me.RadioScaleT = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbFE = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.rbFull = New System.Windows.Forms.RadioButton()
        Me.rbFast = New System.Windows.Forms.RadioButton()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.rbAver = New System.Windows.Forms.RadioButton()
        Me.rbPeakH = New System.Windows.Forms.RadioButton()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rbXlog = New System.Windows.Forms.RadioButton()
        Me.rbXLin = New System.Windows.Forms.RadioButton()
        Me.txtUndoRedo = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.SMaUOption = New System.Windows.Forms.CheckBox()
        Me.MarkerComboBox = New System.Windows.Forms.ComboBox()
        Me.pbMarker_color = New System.Windows.Forms.PictureBox()
        Me.MarkerColorButton = New System.Windows.Forms.Button()
        Me.ShowMarkerRangeCheck = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox28 = New System.Windows.Forms.GroupBox()
        Me.rbInten = New System.Windows.Forms.RadioButton()
        Me.rbSolid = New System.Windows.Forms.RadioButton()
        Me.btnLine = New System.Windows.Forms.Button()
        Me.pbLine = New System.Windows.Forms.PictureBox()
        Me.btnTraceBackColor = New System.Windows.Forms.Button()
        Me.BackgroundColorBox = New System.Windows.Forms.PictureBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtW_Separation = New System.Windows.Forms.TextBox()
        Me._previewBox = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtW_Ampl = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnBackWiggColor = New System.Windows.Forms.Button()
        Me.pbW_l = New System.Windows.Forms.PictureBox()
        Me.pbW_b = New System.Windows.Forms.PictureBox()
        Me.btnWl = New System.Windows.Forms.Button()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtPr = New System.Windows.Forms.TextBox()
        Me.cmbChop = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnView4 = New System.Windows.Forms.RadioButton()
        Me.PictureBox13 = New System.Windows.Forms.PictureBox()
        Me.btnView3 = New System.Windows.Forms.RadioButton()
        Me.btnView2 = New System.Windows.Forms.RadioButton()
        Me.btnView1 = New System.Windows.Forms.RadioButton()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ConnectNearestCheck = New System.Windows.Forms.CheckBox()
        Me.ReverseCheck = New System.Windows.Forms.CheckBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.VisibleRangeCheck = New System.Windows.Forms.CheckBox()
        Me.ShowGridCheck = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.rbSamp = New System.Windows.Forms.RadioButton()
        Me.rbTime = New System.Windows.Forms.RadioButton()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rbDist = New System.Windows.Forms.RadioButton()
        Me.rbTraces = New System.Windows.Forms.RadioButton()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.txtGEarth = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtLayerPath = New System.Windows.Forms.TextBox()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.txtPDFPath = New System.Windows.Forms.TextBox()
        Me.txtMacroPath = New System.Windows.Forms.TextBox()
        Me.txtImagePath = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.RadioButton7 = New System.Windows.Forms.RadioButton()
        Me.RadioButton8 = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.RadioButton14 = New System.Windows.Forms.RadioButton()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.GroupBox24 = New System.Windows.Forms.GroupBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox25 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.GroupBox26 = New System.Windows.Forms.GroupBox()
        Me.RadioButton15 = New System.Windows.Forms.RadioButton()
        Me.RadioButton16 = New System.Windows.Forms.RadioButton()
        Me.RadioButton17 = New System.Windows.Forms.RadioButton()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.DirectoryBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.MainTabs.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox27.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.pbMarker_color, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox28.SuspendLayout()
        CType(Me.pbLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BackgroundColorBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me._previewBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbW_l, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbW_b, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox23.SuspendLayout()
        Me.GroupBox24.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox25.SuspendLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox26.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(309, 628)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OK_Button.Name = App.StringTable.DecodeString(6960)
        Me.OK_Button.Size = New System.Drawing.Size(100, 35)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Tag = App.StringTable.DecodeString(3192)
        Me.OK_Button.Text = App.StringTable.DecodeString(6979)
        '
        'RadioScanZero
        '
        Me.RadioScanZero.AutoSize = True
        Me.RadioScanZero.Location = New System.Drawing.Point(27, 806)
        Me.RadioScanZero.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RadioScanZero.Name = App.StringTable.DecodeString(73767)
        Me.RadioScanZero.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.RadioScanZero.Size = New System.Drawing.Size(116, 24)
        Me.RadioScanZero.TabIndex = 10
        Me.RadioScanZero.Text = App.StringTable.DecodeString(26598)
        Me.RadioScanZero.UseVisualStyleBackColor = True
        Me.RadioScanZero.Visible = False
        '
        'txtScansBscan
        '
        Me.txtScansBscan.Location = New System.Drawing.Point(38, 766)
        Me.txtScansBscan.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtScansBscan.Name = App.StringTable.DecodeString(73776)
        Me.txtScansBscan.Size = New System.Drawing.Size(85, 26)
        Me.txtScansBscan.TabIndex = 4
        '
        'lblScM
        '
        Me.lblScM.AutoSize = True
        Me.lblScM.Location = New System.Drawing.Point(168, 818)
        Me.lblScM.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblScM.Name = App.StringTable.DecodeString(73657)
        Me.lblScM.Size = New System.Drawing.Size(18, 20)
        Me.lblScM.TabIndex = 11
        Me.lblScM.Text = App.StringTable.DecodeString(12172)
        '
        'MainTabs
        '
        Me.MainTabs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainTabs.Controls.Add(Me.TabPage1)
        Me.MainTabs.Controls.Add(Me.TabPage2)
        Me.MainTabs.Controls.Add(Me.TabPage3)
        Me.MainTabs.Controls.Add(Me.TabPage7)
        Me.MainTabs.Location = New System.Drawing.Point(2, 5)
        Me.MainTabs.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MainTabs.Name = App.StringTable.DecodeString(73803)
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(540, 608)
        Me.MainTabs.TabIndex = 12
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.cmbLang)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.GroupBox27)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.cmbFE)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.txtUndoRedo)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Location = New System.Drawing.Point(4, 29)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Name = App.StringTable.DecodeString(14394)
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Size = New System.Drawing.Size(532, 575)
        Me.TabPage1.TabIndex = 0
        '
        'cmbLang
        '
        Me.cmbLang.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLang.FormattingEnabled = True
        Me.cmbLang.Location = New System.Drawing.Point(32, 35)
        Me.cmbLang.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbLang.Name = App.StringTable.DecodeString(73808)
        Me.cmbLang.Size = New System.Drawing.Size(298, 28)
        Me.cmbLang.TabIndex = 11
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(27, 11)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = App.StringTable.DecodeString(14641)
        Me.Label19.Size = New System.Drawing.Size(81, 20)
        Me.Label19.TabIndex = 10
        Me.Label19.Tag = App.StringTable.DecodeString(73823)
        Me.Label19.Text = App.StringTable.DecodeString(73838)
        '
        'GroupBox27
        '
        Me.GroupBox27.Controls.Add(Me.WidthRadio)
        Me.GroupBox27.Controls.Add(Me.WidthRangeRadio)
        Me.GroupBox27.Location = New System.Drawing.Point(36, 477)
        Me.GroupBox27.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox27.Name = App.StringTable.DecodeString(73855)
        Me.GroupBox27.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox27.Size = New System.Drawing.Size(460, 80)
        Me.GroupBox27.TabIndex = 9
        Me.GroupBox27.TabStop = False
        Me.GroupBox27.Tag = App.StringTable.DecodeString(35274)
        Me.GroupBox27.Text = App.StringTable.DecodeString(73876)
        '
        'WidthRadio
        '
        Me.WidthRadio.AutoSize = True
        Me.WidthRadio.Location = New System.Drawing.Point(267, 29)
        Me.WidthRadio.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.WidthRadio.Name = App.StringTable.DecodeString(73899)
        Me.WidthRadio.Size = New System.Drawing.Size(101, 24)
        Me.WidthRadio.TabIndex = 1
        Me.WidthRadio.TabStop = True
        Me.WidthRadio.Tag = App.StringTable.DecodeString(73906)
        Me.WidthRadio.Text = App.StringTable.DecodeString(73921)
        Me.WidthRadio.UseVisualStyleBackColor = True
        '
        'WidthRangeRadio
        '
        Me.WidthRangeRadio.AutoSize = True
        Me.WidthRangeRadio.Location = New System.Drawing.Point(20, 29)
        Me.WidthRangeRadio.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.WidthRangeRadio.Name = App.StringTable.DecodeString(73942)
        Me.WidthRangeRadio.Size = New System.Drawing.Size(160, 24)
        Me.WidthRangeRadio.TabIndex = 0
        Me.WidthRangeRadio.TabStop = True
        Me.WidthRangeRadio.Tag = App.StringTable.DecodeString(73951)
        Me.WidthRangeRadio.Text = App.StringTable.DecodeString(73966)
        Me.WidthRangeRadio.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.rbTr)
        Me.GroupBox9.Controls.Add(Me.rbPad)
        Me.GroupBox9.Location = New System.Drawing.Point(288, 343)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox9.Name = App.StringTable.DecodeString(13653)
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox9.Size = New System.Drawing.Size(204, 122)
        Me.GroupBox9.TabIndex = 8
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Tag = App.StringTable.DecodeString(74003)
        Me.GroupBox9.Text = App.StringTable.DecodeString(74018)
        '
        'rbTr
        '
        Me.rbTr.AutoSize = True
        Me.rbTr.Location = New System.Drawing.Point(18, 85)
        Me.rbTr.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbTr.Name = App.StringTable.DecodeString(74041)
        Me.rbTr.Size = New System.Drawing.Size(97, 24)
        Me.rbTr.TabIndex = 1
        Me.rbTr.TabStop = True
        Me.rbTr.Tag = App.StringTable.DecodeString(74050)
        Me.rbTr.Text = App.StringTable.DecodeString(74065)
        Me.rbTr.UseVisualStyleBackColor = True
        '
        'rbPad
        '
        Me.rbPad.AutoSize = True
        Me.rbPad.Location = New System.Drawing.Point(18, 49)
        Me.rbPad.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPad.Name = App.StringTable.DecodeString(74082)
        Me.rbPad.Size = New System.Drawing.Size(58, 24)
        Me.rbPad.TabIndex = 0
        Me.rbPad.TabStop = True
        Me.rbPad.Tag = App.StringTable.DecodeString(74093)
        Me.rbPad.Text = App.StringTable.DecodeString(3342)
        Me.rbPad.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.RadioScaleA)
        Me.GroupBox7.Controls.Add(Me.RadioScaleT)
        Me.GroupBox7.Location = New System.Drawing.Point(288, 188)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox7.Name = App.StringTable.DecodeString(13795)
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox7.Size = New System.Drawing.Size(204, 118)
        Me.GroupBox7.TabIndex = 7
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Tag = App.StringTable.DecodeString(18358)
        Me.GroupBox7.Text = App.StringTable.DecodeString(10208)
        '
        'RadioScaleA
        '
        Me.RadioScaleA.AutoSize = True
        Me.RadioScaleA.Location = New System.Drawing.Point(15, 54)
        Me.RadioScaleA.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RadioScaleA.Name = App.StringTable.DecodeString(74108)
        Me.RadioScaleA.Size = New System.Drawing.Size(106, 24)
        Me.RadioScaleA.TabIndex = 1
        Me.RadioScaleA.TabStop = True
        Me.RadioScaleA.Tag = App.StringTable.DecodeString(74119)
        Me.RadioScaleA.Text = App.StringTable.DecodeString(74134)
        Me.RadioScaleA.UseVisualStyleBackColor = True
        '
        'RadioScaleT
        '
        Me.RadioScaleT.AutoSize = True
        Me.RadioScaleT.Location = New System.Drawing.Point(15, 83)
        Me.RadioScaleT.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RadioScaleT.Name = App.StringTable.DecodeString(74153)
        Me.RadioScaleT.Size = New System.Drawing.Size(103, 24)
        Me.RadioScaleT.TabIndex = 0
        Me.RadioScaleT.TabStop = True
        Me.RadioScaleT.Tag = App.StringTable.DecodeString(74164)
        Me.RadioScaleT.Text = App.StringTable.DecodeString(74179)
        Me.RadioScaleT.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(27, 77)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = App.StringTable.DecodeString(3533)
        Me.Label8.Size = New System.Drawing.Size(133, 20)
        Me.Label8.TabIndex = 6
        Me.Label8.Tag = App.StringTable.DecodeString(74200)
        Me.Label8.Text = App.StringTable.DecodeString(74215)
        '
        'cmbFE
        '
        Me.cmbFE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFE.FormattingEnabled = True
        Me.cmbFE.Location = New System.Drawing.Point(32, 102)
        Me.cmbFE.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbFE.Name = App.StringTable.DecodeString(60890)
        Me.cmbFE.Size = New System.Drawing.Size(298, 28)
        Me.cmbFE.TabIndex = 5
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox8)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Location = New System.Drawing.Point(34, 180)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox4.Name = App.StringTable.DecodeString(10455)
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox4.Size = New System.Drawing.Size(244, 285)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Tag = App.StringTable.DecodeString(38276)
        Me.GroupBox4.Text = App.StringTable.DecodeString(10208)
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.rbFull)
        Me.GroupBox8.Controls.Add(Me.rbFast)
        Me.GroupBox8.Location = New System.Drawing.Point(15, 197)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox8.Name = App.StringTable.DecodeString(14690)
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox8.Size = New System.Drawing.Size(219, 77)
        Me.GroupBox8.TabIndex = 2
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Tag = App.StringTable.DecodeString(20702)
        Me.GroupBox8.Text = App.StringTable.DecodeString(74250)
        '
        'rbFull
        '
        Me.rbFull.AutoSize = True
        Me.rbFull.Location = New System.Drawing.Point(112, 29)
        Me.rbFull.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbFull.Name = App.StringTable.DecodeString(74259)
        Me.rbFull.Size = New System.Drawing.Size(59, 24)
        Me.rbFull.TabIndex = 1
        Me.rbFull.TabStop = True
        Me.rbFull.Tag = App.StringTable.DecodeString(30391)
        Me.rbFull.Text = App.StringTable.DecodeString(29780)
        Me.rbFull.UseVisualStyleBackColor = True
        '
        'rbFast
        '
        Me.rbFast.AutoSize = True
        Me.rbFast.Location = New System.Drawing.Point(9, 29)
        Me.rbFast.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbFast.Name = App.StringTable.DecodeString(74272)
        Me.rbFast.Size = New System.Drawing.Size(66, 24)
        Me.rbFast.TabIndex = 0
        Me.rbFast.TabStop = True
        Me.rbFast.Tag = App.StringTable.DecodeString(74285)
        Me.rbFast.Text = App.StringTable.DecodeString(74300)
        Me.rbFast.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.rbAver)
        Me.GroupBox6.Controls.Add(Me.rbPeakH)
        Me.GroupBox6.Location = New System.Drawing.Point(15, 115)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox6.Name = App.StringTable.DecodeString(13569)
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox6.Size = New System.Drawing.Size(219, 82)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Tag = App.StringTable.DecodeString(74309)
        Me.GroupBox6.Text = App.StringTable.DecodeString(74324)
        '
        'rbAver
        '
        Me.rbAver.AutoSize = True
        Me.rbAver.Location = New System.Drawing.Point(9, 25)
        Me.rbAver.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbAver.Name = App.StringTable.DecodeString(74349)
        Me.rbAver.Size = New System.Drawing.Size(58, 24)
        Me.rbAver.TabIndex = 1
        Me.rbAver.TabStop = True
        Me.rbAver.Tag = App.StringTable.DecodeString(74362)
        Me.rbAver.Text = App.StringTable.DecodeString(3342)
        Me.rbAver.UseVisualStyleBackColor = True
        '
        'rbPeakH
        '
        Me.rbPeakH.AutoSize = True
        Me.rbPeakH.Location = New System.Drawing.Point(9, 54)
        Me.rbPeakH.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbPeakH.Name = App.StringTable.DecodeString(74377)
        Me.rbPeakH.Size = New System.Drawing.Size(105, 24)
        Me.rbPeakH.TabIndex = 0
        Me.rbPeakH.TabStop = True
        Me.rbPeakH.Tag = App.StringTable.DecodeString(74392)
        Me.rbPeakH.Text = App.StringTable.DecodeString(74407)
        Me.rbPeakH.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rbXlog)
        Me.GroupBox5.Controls.Add(Me.rbXLin)
        Me.GroupBox5.Location = New System.Drawing.Point(15, 22)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox5.Name = App.StringTable.DecodeString(13776)
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox5.Size = New System.Drawing.Size(219, 88)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Tag = App.StringTable.DecodeString(74426)
        Me.GroupBox5.Text = App.StringTable.DecodeString(74441)
        '
        'rbXlog
        '
        Me.rbXlog.AutoSize = True
        Me.rbXlog.Location = New System.Drawing.Point(112, 29)
        Me.rbXlog.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbXlog.Name = App.StringTable.DecodeString(74456)
        Me.rbXlog.Size = New System.Drawing.Size(74, 24)
        Me.rbXlog.TabIndex = 1
        Me.rbXlog.TabStop = True
        Me.rbXlog.Tag = App.StringTable.DecodeString(65640)
        Me.rbXlog.Text = App.StringTable.DecodeString(74469)
        Me.rbXlog.UseVisualStyleBackColor = True
        '
        'rbXLin
        '
        Me.rbXLin.AutoSize = True
        Me.rbXLin.Location = New System.Drawing.Point(9, 29)
        Me.rbXLin.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbXLin.Name = App.StringTable.DecodeString(74480)
        Me.rbXLin.Size = New System.Drawing.Size(68, 24)
        Me.rbXLin.TabIndex = 0
        Me.rbXLin.TabStop = True
        Me.rbXLin.Tag = App.StringTable.DecodeString(65662)
        Me.rbXLin.Text = App.StringTable.DecodeString(74493)
        Me.rbXLin.UseVisualStyleBackColor = True
        '
        'txtUndoRedo
        '
        Me.txtUndoRedo.Location = New System.Drawing.Point(273, 143)
        Me.txtUndoRedo.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtUndoRedo.Name = App.StringTable.DecodeString(74504)
        Me.txtUndoRedo.Size = New System.Drawing.Size(56, 26)
        Me.txtUndoRedo.TabIndex = 3
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 148)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = App.StringTable.DecodeString(20769)
        Me.Label7.Size = New System.Drawing.Size(260, 20)
        Me.Label7.TabIndex = 2
        Me.Label7.Tag = App.StringTable.DecodeString(74527)
        Me.Label7.Text = App.StringTable.DecodeString(10208)
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.GroupBox10)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Font = New System.Drawing.Font(App.StringTable.DecodeString(3078), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 29)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage2.Name = App.StringTable.DecodeString(57790)
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage2.Size = New System.Drawing.Size(532, 575)
        Me.TabPage2.TabIndex = 1
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.SMaUOption)
        Me.GroupBox10.Controls.Add(Me.MarkerComboBox)
        Me.GroupBox10.Controls.Add(Me.pbMarker_color)
        Me.GroupBox10.Controls.Add(Me.MarkerColorButton)
        Me.GroupBox10.Controls.Add(Me.ShowMarkerRangeCheck)
        Me.GroupBox10.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox10.Location = New System.Drawing.Point(4, 403)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox10.Name = App.StringTable.DecodeString(59291)
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox10.Size = New System.Drawing.Size(218, 160)
        Me.GroupBox10.TabIndex = 17
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Tag = App.StringTable.DecodeString(26632)
        Me.GroupBox10.Text = App.StringTable.DecodeString(58082)
        '
        'SMaUOption
        '
        Me.SMaUOption.AutoSize = True
        Me.SMaUOption.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SMaUOption.Location = New System.Drawing.Point(12, 58)
        Me.SMaUOption.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SMaUOption.Name = App.StringTable.DecodeString(74542)
        Me.SMaUOption.Size = New System.Drawing.Size(159, 24)
        Me.SMaUOption.TabIndex = 19
        Me.SMaUOption.Tag = App.StringTable.DecodeString(10076)
        Me.SMaUOption.Text = App.StringTable.DecodeString(74555)
        Me.SMaUOption.UseVisualStyleBackColor = True
        '
        'MarkerComboBox
        '
        Me.MarkerComboBox.FormattingEnabled = True
        Me.MarkerComboBox.Items.AddRange(New Object() {App.StringTable.DecodeString(29780), App.StringTable.DecodeString(29789), App.StringTable.DecodeString(29798), App.StringTable.DecodeString(29813)})
        Me.MarkerComboBox.Location = New System.Drawing.Point(12, 85)
        Me.MarkerComboBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MarkerComboBox.Name = App.StringTable.DecodeString(59312)
        Me.MarkerComboBox.Size = New System.Drawing.Size(154, 28)
        Me.MarkerComboBox.TabIndex = 18
        '
        'pbMarker_color
        '
        Me.pbMarker_color.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbMarker_color.Location = New System.Drawing.Point(117, 129)
        Me.pbMarker_color.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pbMarker_color.Name = App.StringTable.DecodeString(59323)
        Me.pbMarker_color.Size = New System.Drawing.Size(20, 20)
        Me.pbMarker_color.TabIndex = 17
        Me.pbMarker_color.TabStop = False
        '
        'MarkerColorButton
        '
        Me.MarkerColorButton.Location = New System.Drawing.Point(12, 123)
        Me.MarkerColorButton.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MarkerColorButton.Name = App.StringTable.DecodeString(59352)
        Me.MarkerColorButton.Size = New System.Drawing.Size(96, 34)
        Me.MarkerColorButton.TabIndex = 16
        Me.MarkerColorButton.Tag = App.StringTable.DecodeString(44818)
        Me.MarkerColorButton.Text = App.StringTable.DecodeString(58139)
        Me.MarkerColorButton.UseVisualStyleBackColor = True
        '
        'ShowMarkerRangeCheck
        '
        Me.ShowMarkerRangeCheck.AutoSize = True
        Me.ShowMarkerRangeCheck.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowMarkerRangeCheck.Location = New System.Drawing.Point(12, 29)
        Me.ShowMarkerRangeCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ShowMarkerRangeCheck.Name = App.StringTable.DecodeString(74584)
        Me.ShowMarkerRangeCheck.Size = New System.Drawing.Size(201, 24)
        Me.ShowMarkerRangeCheck.TabIndex = 15
        Me.ShowMarkerRangeCheck.Tag = App.StringTable.DecodeString(29705)
        Me.ShowMarkerRangeCheck.Text = App.StringTable.DecodeString(74597)
        Me.ShowMarkerRangeCheck.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox28)
        Me.GroupBox2.Controls.Add(Me.btnTraceBackColor)
        Me.GroupBox2.Controls.Add(Me.BackgroundColorBox)
        Me.GroupBox2.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(3, 191)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Name = App.StringTable.DecodeString(10674)
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(219, 208)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = App.StringTable.DecodeString(74636)
        Me.GroupBox2.Text = App.StringTable.DecodeString(58175)
        '
        'GroupBox28
        '
        Me.GroupBox28.Controls.Add(Me.rbInten)
        Me.GroupBox28.Controls.Add(Me.rbSolid)
        Me.GroupBox28.Controls.Add(Me.btnLine)
        Me.GroupBox28.Controls.Add(Me.pbLine)
        Me.GroupBox28.Location = New System.Drawing.Point(8, 68)
        Me.GroupBox28.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox28.Name = App.StringTable.DecodeString(74651)
        Me.GroupBox28.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox28.Size = New System.Drawing.Size(172, 135)
        Me.GroupBox28.TabIndex = 12
        Me.GroupBox28.TabStop = False
        Me.GroupBox28.Tag = App.StringTable.DecodeString(44217)
        Me.GroupBox28.Text = App.StringTable.DecodeString(74651)
        '
        'rbInten
        '
        Me.rbInten.BackColor = System.Drawing.Color.Transparent
        Me.rbInten.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbInten.Location = New System.Drawing.Point(4, 98)
        Me.rbInten.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbInten.Name = App.StringTable.DecodeString(74672)
        Me.rbInten.Size = New System.Drawing.Size(153, 37)
        Me.rbInten.TabIndex = 11
        Me.rbInten.TabStop = True
        Me.rbInten.Tag = App.StringTable.DecodeString(74687)
        Me.rbInten.Text = App.StringTable.DecodeString(74702)
        Me.rbInten.UseVisualStyleBackColor = False
        '
        'rbSolid
        '
        Me.rbSolid.BackColor = System.Drawing.Color.Transparent
        Me.rbSolid.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbSolid.Location = New System.Drawing.Point(4, 71)
        Me.rbSolid.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbSolid.Name = App.StringTable.DecodeString(74729)
        Me.rbSolid.Size = New System.Drawing.Size(153, 37)
        Me.rbSolid.TabIndex = 10
        Me.rbSolid.TabStop = True
        Me.rbSolid.Tag = App.StringTable.DecodeString(74744)
        Me.rbSolid.Text = App.StringTable.DecodeString(74759)
        Me.rbSolid.UseVisualStyleBackColor = False
        '
        'btnLine
        '
        Me.btnLine.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLine.Location = New System.Drawing.Point(6, 29)
        Me.btnLine.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnLine.Name = App.StringTable.DecodeString(59420)
        Me.btnLine.Size = New System.Drawing.Size(122, 40)
        Me.btnLine.TabIndex = 8
        Me.btnLine.Tag = App.StringTable.DecodeString(24877)
        Me.btnLine.Text = App.StringTable.DecodeString(1404)
        Me.btnLine.UseVisualStyleBackColor = True
        '
        'pbLine
        '
        Me.pbLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbLine.Location = New System.Drawing.Point(136, 38)
        Me.pbLine.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pbLine.Name = App.StringTable.DecodeString(59407)
        Me.pbLine.Size = New System.Drawing.Size(20, 20)
        Me.pbLine.TabIndex = 9
        Me.pbLine.TabStop = False
        '
        'btnTraceBackColor
        '
        Me.btnTraceBackColor.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTraceBackColor.Location = New System.Drawing.Point(14, 28)
        Me.btnTraceBackColor.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnTraceBackColor.Name = App.StringTable.DecodeString(59372)
        Me.btnTraceBackColor.Size = New System.Drawing.Size(122, 40)
        Me.btnTraceBackColor.TabIndex = 11
        Me.btnTraceBackColor.Tag = App.StringTable.DecodeString(74786)
        Me.btnTraceBackColor.Text = App.StringTable.DecodeString(57903)
        Me.btnTraceBackColor.UseVisualStyleBackColor = True
        '
        'BackgroundColorBox
        '
        Me.BackgroundColorBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.BackgroundColorBox.Location = New System.Drawing.Point(144, 37)
        Me.BackgroundColorBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.BackgroundColorBox.Name = App.StringTable.DecodeString(59435)
        Me.BackgroundColorBox.Size = New System.Drawing.Size(20, 20)
        Me.BackgroundColorBox.TabIndex = 7
        Me.BackgroundColorBox.TabStop = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtW_Separation)
        Me.GroupBox3.Controls.Add(Me._previewBox)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txtW_Ampl)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.btnBackWiggColor)
        Me.GroupBox3.Controls.Add(Me.pbW_l)
        Me.GroupBox3.Controls.Add(Me.pbW_b)
        Me.GroupBox3.Controls.Add(Me.btnWl)
        Me.GroupBox3.Controls.Add(Me.GroupBox11)
        Me.GroupBox3.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(231, 11)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Name = App.StringTable.DecodeString(10640)
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox3.Size = New System.Drawing.Size(288, 531)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Tag = App.StringTable.DecodeString(35549)
        Me.GroupBox3.Text = App.StringTable.DecodeString(57807)
        '
        'txtW_Separation
        '
        Me.txtW_Separation.Location = New System.Drawing.Point(140, 178)
        Me.txtW_Separation.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtW_Separation.Name = App.StringTable.DecodeString(59130)
        Me.txtW_Separation.Size = New System.Drawing.Size(44, 26)
        Me.txtW_Separation.TabIndex = 20
        '
        '_previewBox
        '
        Me._previewBox.BackColor = System.Drawing.Color.White
        Me._previewBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._previewBox.Location = New System.Drawing.Point(213, 31)
        Me._previewBox.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me._previewBox.Name = App.StringTable.DecodeString(59161)
        Me._previewBox.Size = New System.Drawing.Size(70, 471)
        Me._previewBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me._previewBox.TabIndex = 16
        Me._previewBox.TabStop = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(14, 180)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = App.StringTable.DecodeString(3351)
        Me.Label3.Size = New System.Drawing.Size(117, 23)
        Me.Label3.TabIndex = 19
        Me.Label3.Tag = App.StringTable.DecodeString(74801)
        Me.Label3.Text = App.StringTable.DecodeString(57859)
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtW_Ampl
        '
        Me.txtW_Ampl.Location = New System.Drawing.Point(140, 135)
        Me.txtW_Ampl.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtW_Ampl.Name = App.StringTable.DecodeString(59174)
        Me.txtW_Ampl.Size = New System.Drawing.Size(44, 26)
        Me.txtW_Ampl.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 140)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = App.StringTable.DecodeString(3394)
        Me.Label2.Size = New System.Drawing.Size(122, 23)
        Me.Label2.TabIndex = 17
        Me.Label2.Tag = App.StringTable.DecodeString(65488)
        Me.Label2.Text = App.StringTable.DecodeString(57882)
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnBackWiggColor
        '
        Me.btnBackWiggColor.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackWiggColor.Location = New System.Drawing.Point(12, 29)
        Me.btnBackWiggColor.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnBackWiggColor.Name = App.StringTable.DecodeString(59193)
        Me.btnBackWiggColor.Size = New System.Drawing.Size(162, 40)
        Me.btnBackWiggColor.TabIndex = 14
        Me.btnBackWiggColor.Tag = App.StringTable.DecodeString(74786)
        Me.btnBackWiggColor.Text = App.StringTable.DecodeString(57903)
        Me.btnBackWiggColor.UseVisualStyleBackColor = True
        '
        'pbW_l
        '
        Me.pbW_l.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbW_l.Location = New System.Drawing.Point(183, 92)
        Me.pbW_l.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pbW_l.Name = App.StringTable.DecodeString(59226)
        Me.pbW_l.Size = New System.Drawing.Size(20, 20)
        Me.pbW_l.TabIndex = 13
        Me.pbW_l.TabStop = False
        '
        'pbW_b
        '
        Me.pbW_b.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbW_b.Location = New System.Drawing.Point(183, 34)
        Me.pbW_b.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.pbW_b.Name = App.StringTable.DecodeString(59237)
        Me.pbW_b.Size = New System.Drawing.Size(20, 20)
        Me.pbW_b.TabIndex = 12
        Me.pbW_b.TabStop = False
        '
        'btnWl
        '
        Me.btnWl.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWl.Location = New System.Drawing.Point(12, 86)
        Me.btnWl.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnWl.Name = App.StringTable.DecodeString(59248)
        Me.btnWl.Size = New System.Drawing.Size(162, 40)
        Me.btnWl.TabIndex = 11
        Me.btnWl.Tag = App.StringTable.DecodeString(44217)
        Me.btnWl.Text = App.StringTable.DecodeString(1404)
        Me.btnWl.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label9)
        Me.GroupBox11.Controls.Add(Me.Label6)
        Me.GroupBox11.Controls.Add(Me.Button1)
        Me.GroupBox11.Controls.Add(Me.txtPr)
        Me.GroupBox11.Controls.Add(Me.cmbChop)
        Me.GroupBox11.Location = New System.Drawing.Point(12, 246)
        Me.GroupBox11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox11.Name = App.StringTable.DecodeString(59259)
        Me.GroupBox11.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox11.Size = New System.Drawing.Size(192, 257)
        Me.GroupBox11.TabIndex = 27
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Tag = App.StringTable.DecodeString(74816)
        Me.GroupBox11.Text = App.StringTable.DecodeString(57974)
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(18, 111)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = App.StringTable.DecodeString(13104)
        Me.Label9.Size = New System.Drawing.Size(126, 20)
        Me.Label9.TabIndex = 21
        Me.Label9.Tag = App.StringTable.DecodeString(74831)
        Me.Label9.Text = App.StringTable.DecodeString(57983)
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 38)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = App.StringTable.DecodeString(3546)
        Me.Label6.Size = New System.Drawing.Size(77, 20)
        Me.Label6.TabIndex = 20
        Me.Label6.Tag = App.StringTable.DecodeString(74846)
        Me.Label6.Text = App.StringTable.DecodeString(58016)
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(18, 178)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button1.Name = App.StringTable.DecodeString(3578)
        Me.Button1.Size = New System.Drawing.Size(158, 46)
        Me.Button1.TabIndex = 4
        Me.Button1.Tag = App.StringTable.DecodeString(12625)
        Me.Button1.Text = App.StringTable.DecodeString(12640)
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtPr
        '
        Me.txtPr.Location = New System.Drawing.Point(18, 138)
        Me.txtPr.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPr.Name = App.StringTable.DecodeString(59280)
        Me.txtPr.Size = New System.Drawing.Size(157, 26)
        Me.txtPr.TabIndex = 3
        Me.txtPr.Text = App.StringTable.DecodeString(16250)
        '
        'cmbChop
        '
        Me.cmbChop.FormattingEnabled = True
        Me.cmbChop.Items.AddRange(New Object() {App.StringTable.DecodeString(58054), App.StringTable.DecodeString(26230), App.StringTable.DecodeString(26247)})
        Me.cmbChop.Location = New System.Drawing.Point(20, 66)
        Me.cmbChop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cmbChop.Name = App.StringTable.DecodeString(26264)
        Me.cmbChop.Size = New System.Drawing.Size(157, 28)
        Me.cmbChop.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnView4)
        Me.GroupBox1.Controls.Add(Me.PictureBox13)
        Me.GroupBox1.Controls.Add(Me.btnView3)
        Me.GroupBox1.Controls.Add(Me.btnView2)
        Me.GroupBox1.Controls.Add(Me.btnView1)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Font = New System.Drawing.Font(App.StringTable.DecodeString(4248), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Name = App.StringTable.DecodeString(4521)
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(210, 177)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = App.StringTable.DecodeString(46217)
        Me.GroupBox1.Text = App.StringTable.DecodeString(58250)
        '
        'btnView4
        '
        Me.btnView4.AutoSize = True
        Me.btnView4.Location = New System.Drawing.Point(106, 95)
        Me.btnView4.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnView4.Name = App.StringTable.DecodeString(74861)
        Me.btnView4.Size = New System.Drawing.Size(21, 20)
        Me.btnView4.TabIndex = 7
        Me.btnView4.TabStop = True
        Me.btnView4.UseVisualStyleBackColor = True
        '
        'PictureBox13
        '
        Me.PictureBox13.Image = App.ImageResources.Trace_Curve
        Me.PictureBox13.Location = New System.Drawing.Point(93, 120)
        Me.PictureBox13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PictureBox13.Name = App.StringTable.DecodeString(74878)
        Me.PictureBox13.Size = New System.Drawing.Size(48, 42)
        Me.PictureBox13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox13.TabIndex = 6
        Me.PictureBox13.TabStop = False
        '
        'btnView3
        '
        Me.btnView3.AutoSize = True
        Me.btnView3.Location = New System.Drawing.Point(26, 95)
        Me.btnView3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnView3.Name = App.StringTable.DecodeString(59444)
        Me.btnView3.Size = New System.Drawing.Size(21, 20)
        Me.btnView3.TabIndex = 5
        Me.btnView3.TabStop = True
        Me.btnView3.UseVisualStyleBackColor = True
        '
        'btnView2
        '
        Me.btnView2.AutoSize = True
        Me.btnView2.Location = New System.Drawing.Point(24, 26)
        Me.btnView2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnView2.Name = App.StringTable.DecodeString(59461)
        Me.btnView2.Size = New System.Drawing.Size(21, 20)
        Me.btnView2.TabIndex = 4
        Me.btnView2.TabStop = True
        Me.btnView2.UseVisualStyleBackColor = True
        '
        'btnView1
        '
        Me.btnView1.AutoSize = True
        Me.btnView1.Location = New System.Drawing.Point(108, 25)
        Me.btnView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnView1.Name = App.StringTable.DecodeString(59478)
        Me.btnView1.Size = New System.Drawing.Size(21, 20)
        Me.btnView1.TabIndex = 3
        Me.btnView1.TabStop = True
        Me.btnView1.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = App.ImageResources.Wiggle_view
        Me.PictureBox3.Location = New System.Drawing.Point(9, 120)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PictureBox3.Name = App.StringTable.DecodeString(45899)
        Me.PictureBox3.Size = New System.Drawing.Size(48, 42)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = App.ImageResources.Ascan_off1
        Me.PictureBox2.Location = New System.Drawing.Point(9, 51)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PictureBox2.Name = App.StringTable.DecodeString(59495)
        Me.PictureBox2.Size = New System.Drawing.Size(48, 42)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = App.ImageResources.Ascan_on1
        Me.PictureBox1.Location = New System.Drawing.Point(93, 49)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PictureBox1.Name = App.StringTable.DecodeString(3510)
        Me.PictureBox1.Size = New System.Drawing.Size(48, 42)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.ConnectNearestCheck)
        Me.TabPage3.Controls.Add(Me.ReverseCheck)
        Me.TabPage3.Controls.Add(Me.Button8)
        Me.TabPage3.Controls.Add(Me.VisibleRangeCheck)
        Me.TabPage3.Controls.Add(Me.ShowGridCheck)
        Me.TabPage3.Controls.Add(Me.GroupBox13)
        Me.TabPage3.Controls.Add(Me.GroupBox12)
        Me.TabPage3.Location = New System.Drawing.Point(4, 29)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage3.Name = App.StringTable.DecodeString(15000)
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage3.Size = New System.Drawing.Size(532, 575)
        Me.TabPage3.TabIndex = 2
        '
        'ConnectNearestCheck
        '
        Me.ConnectNearestCheck.AutoSize = True
        Me.ConnectNearestCheck.Location = New System.Drawing.Point(56, 415)
        Me.ConnectNearestCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ConnectNearestCheck.Name = App.StringTable.DecodeString(74903)
        Me.ConnectNearestCheck.Size = New System.Drawing.Size(129, 24)
        Me.ConnectNearestCheck.TabIndex = 17
        Me.ConnectNearestCheck.Tag = App.StringTable.DecodeString(74914)
        Me.ConnectNearestCheck.Text = App.StringTable.DecodeString(74929)
        Me.ConnectNearestCheck.UseVisualStyleBackColor = True
        '
        'ReverseCheck
        '
        Me.ReverseCheck.AutoSize = True
        Me.ReverseCheck.Location = New System.Drawing.Point(56, 515)
        Me.ReverseCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ReverseCheck.Name = App.StringTable.DecodeString(57407)
        Me.ReverseCheck.Size = New System.Drawing.Size(146, 24)
        Me.ReverseCheck.TabIndex = 16
        Me.ReverseCheck.Tag = App.StringTable.DecodeString(74954)
        Me.ReverseCheck.Text = App.StringTable.DecodeString(57418)
        Me.ReverseCheck.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(326, 468)
        Me.Button8.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button8.Name = App.StringTable.DecodeString(30136)
        Me.Button8.Size = New System.Drawing.Size(186, 40)
        Me.Button8.TabIndex = 10
        Me.Button8.Tag = App.StringTable.DecodeString(74971)
        Me.Button8.Text = App.StringTable.DecodeString(57374)
        Me.Button8.UseVisualStyleBackColor = True
        '
        'VisibleRangeCheck
        '
        Me.VisibleRangeCheck.AutoSize = True
        Me.VisibleRangeCheck.Location = New System.Drawing.Point(56, 483)
        Me.VisibleRangeCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.VisibleRangeCheck.Name = App.StringTable.DecodeString(57449)
        Me.VisibleRangeCheck.Size = New System.Drawing.Size(165, 24)
        Me.VisibleRangeCheck.TabIndex = 15
        Me.VisibleRangeCheck.Tag = App.StringTable.DecodeString(74986)
        Me.VisibleRangeCheck.Text = App.StringTable.DecodeString(57458)
        Me.VisibleRangeCheck.UseVisualStyleBackColor = True
        '
        'ShowGridCheck
        '
        Me.ShowGridCheck.AutoSize = True
        Me.ShowGridCheck.Location = New System.Drawing.Point(56, 451)
        Me.ShowGridCheck.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ShowGridCheck.Name = App.StringTable.DecodeString(57493)
        Me.ShowGridCheck.Size = New System.Drawing.Size(105, 24)
        Me.ShowGridCheck.TabIndex = 14
        Me.ShowGridCheck.Tag = App.StringTable.DecodeString(75001)
        Me.ShowGridCheck.Text = App.StringTable.DecodeString(57504)
        Me.ShowGridCheck.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label12)
        Me.GroupBox13.Controls.Add(Me.txtEnd)
        Me.GroupBox13.Controls.Add(Me.Label11)
        Me.GroupBox13.Controls.Add(Me.txtStart)
        Me.GroupBox13.Controls.Add(Me.rbSamp)
        Me.GroupBox13.Controls.Add(Me.rbTime)
        Me.GroupBox13.Location = New System.Drawing.Point(28, 223)
        Me.GroupBox13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox13.Name = App.StringTable.DecodeString(57521)
        Me.GroupBox13.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox13.Size = New System.Drawing.Size(484, 180)
        Me.GroupBox13.TabIndex = 3
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Tag = App.StringTable.DecodeString(73681)
        Me.GroupBox13.Text = App.StringTable.DecodeString(57542)
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(189, 126)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = App.StringTable.DecodeString(14441)
        Me.Label12.Size = New System.Drawing.Size(104, 20)
        Me.Label12.TabIndex = 9
        Me.Label12.Tag = App.StringTable.DecodeString(26049)
        Me.Label12.Text = App.StringTable.DecodeString(26064)
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(297, 122)
        Me.txtEnd.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtEnd.Name = App.StringTable.DecodeString(26071)
        Me.txtEnd.Size = New System.Drawing.Size(74, 26)
        Me.txtEnd.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(-8, 126)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = App.StringTable.DecodeString(14561)
        Me.Label11.Size = New System.Drawing.Size(98, 20)
        Me.Label11.TabIndex = 7
        Me.Label11.Tag = App.StringTable.DecodeString(16410)
        Me.Label11.Text = App.StringTable.DecodeString(16425)
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtStart
        '
        Me.txtStart.BackColor = System.Drawing.SystemColors.Window
        Me.txtStart.Location = New System.Drawing.Point(93, 122)
        Me.txtStart.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtStart.Name = App.StringTable.DecodeString(26084)
        Me.txtStart.Size = New System.Drawing.Size(74, 26)
        Me.txtStart.TabIndex = 6
        '
        'rbSamp
        '
        Me.rbSamp.AutoSize = True
        Me.rbSamp.Location = New System.Drawing.Point(93, 86)
        Me.rbSamp.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbSamp.Name = App.StringTable.DecodeString(26101)
        Me.rbSamp.Size = New System.Drawing.Size(96, 24)
        Me.rbSamp.TabIndex = 5
        Me.rbSamp.Tag = App.StringTable.DecodeString(26114)
        Me.rbSamp.Text = App.StringTable.DecodeString(26129)
        Me.rbSamp.UseVisualStyleBackColor = True
        '
        'rbTime
        '
        Me.rbTime.AutoSize = True
        Me.rbTime.Checked = True
        Me.rbTime.Location = New System.Drawing.Point(93, 51)
        Me.rbTime.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbTime.Name = App.StringTable.DecodeString(26144)
        Me.rbTime.Size = New System.Drawing.Size(99, 24)
        Me.rbTime.TabIndex = 4
        Me.rbTime.TabStop = True
        Me.rbTime.Tag = App.StringTable.DecodeString(26157)
        Me.rbTime.Text = App.StringTable.DecodeString(26172)
        Me.rbTime.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.TextBox1)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.rbDist)
        Me.GroupBox12.Controls.Add(Me.rbTraces)
        Me.GroupBox12.Location = New System.Drawing.Point(28, 43)
        Me.GroupBox12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox12.Name = App.StringTable.DecodeString(57569)
        Me.GroupBox12.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox12.Size = New System.Drawing.Size(483, 171)
        Me.GroupBox12.TabIndex = 13
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Tag = App.StringTable.DecodeString(73696)
        Me.GroupBox12.Text = App.StringTable.DecodeString(57590)
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(87, 122)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TextBox1.Name = App.StringTable.DecodeString(6943)
        Me.TextBox1.Size = New System.Drawing.Size(80, 26)
        Me.TextBox1.TabIndex = 4
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(178, 132)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = App.StringTable.DecodeString(57725)
        Me.Label10.Size = New System.Drawing.Size(66, 20)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = App.StringTable.DecodeString(57725)
        '
        'rbDist
        '
        Me.rbDist.AutoSize = True
        Me.rbDist.Location = New System.Drawing.Point(93, 82)
        Me.rbDist.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbDist.Name = App.StringTable.DecodeString(57638)
        Me.rbDist.Size = New System.Drawing.Size(97, 24)
        Me.rbDist.TabIndex = 1
        Me.rbDist.Tag = App.StringTable.DecodeString(13200)
        Me.rbDist.Text = App.StringTable.DecodeString(57651)
        Me.rbDist.UseVisualStyleBackColor = True
        '
        'rbTraces
        '
        Me.rbTraces.AutoSize = True
        Me.rbTraces.Checked = True
        Me.rbTraces.Location = New System.Drawing.Point(93, 45)
        Me.rbTraces.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.rbTraces.Name = App.StringTable.DecodeString(57668)
        Me.rbTraces.Size = New System.Drawing.Size(82, 24)
        Me.rbTraces.TabIndex = 0
        Me.rbTraces.TabStop = True
        Me.rbTraces.Tag = App.StringTable.DecodeString(9918)
        Me.rbTraces.Text = App.StringTable.DecodeString(57685)
        Me.rbTraces.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Controls.Add(Me.Button15)
        Me.TabPage7.Controls.Add(Me.txtGEarth)
        Me.TabPage7.Controls.Add(Me.Label24)
        Me.TabPage7.Controls.Add(Me.Button14)
        Me.TabPage7.Controls.Add(Me.Label23)
        Me.TabPage7.Controls.Add(Me.txtLayerPath)
        Me.TabPage7.Controls.Add(Me.Button13)
        Me.TabPage7.Controls.Add(Me.Button12)
        Me.TabPage7.Controls.Add(Me.Button11)
        Me.TabPage7.Controls.Add(Me.txtPDFPath)
        Me.TabPage7.Controls.Add(Me.txtMacroPath)
        Me.TabPage7.Controls.Add(Me.txtImagePath)
        Me.TabPage7.Controls.Add(Me.Label22)
        Me.TabPage7.Controls.Add(Me.Label21)
        Me.TabPage7.Controls.Add(Me.Label20)
        Me.TabPage7.Location = New System.Drawing.Point(4, 29)
        Me.TabPage7.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage7.Name = App.StringTable.DecodeString(75016)
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage7.Size = New System.Drawing.Size(532, 575)
        Me.TabPage7.TabIndex = 3
        Me.TabPage7.Text = App.StringTable.DecodeString(61930)
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(406, 492)
        Me.Button15.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button15.Name = App.StringTable.DecodeString(75033)
        Me.Button15.Size = New System.Drawing.Size(100, 35)
        Me.Button15.TabIndex = 56
        Me.Button15.Tag = App.StringTable.DecodeString(10323)
        Me.Button15.Text = App.StringTable.DecodeString(16451)
        '
        'txtGEarth
        '
        Me.txtGEarth.Location = New System.Drawing.Point(24, 452)
        Me.txtGEarth.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtGEarth.Name = App.StringTable.DecodeString(75050)
        Me.txtGEarth.Size = New System.Drawing.Size(481, 26)
        Me.txtGEarth.TabIndex = 55
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(24, 423)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = App.StringTable.DecodeString(75069)
        Me.Label24.Size = New System.Drawing.Size(141, 20)
        Me.Label24.TabIndex = 54
        Me.Label24.Text = App.StringTable.DecodeString(75084)
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(411, 389)
        Me.Button14.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button14.Name = App.StringTable.DecodeString(75121)
        Me.Button14.Size = New System.Drawing.Size(100, 35)
        Me.Button14.TabIndex = 53
        Me.Button14.Tag = App.StringTable.DecodeString(10323)
        Me.Button14.Text = App.StringTable.DecodeString(16451)
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(24, 326)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = App.StringTable.DecodeString(75138)
        Me.Label23.Size = New System.Drawing.Size(97, 20)
        Me.Label23.TabIndex = 52
        Me.Label23.Text = App.StringTable.DecodeString(75153)
        '
        'txtLayerPath
        '
        Me.txtLayerPath.Location = New System.Drawing.Point(24, 355)
        Me.txtLayerPath.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtLayerPath.Name = App.StringTable.DecodeString(75180)
        Me.txtLayerPath.Size = New System.Drawing.Size(481, 26)
        Me.txtLayerPath.TabIndex = 51
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(406, 294)
        Me.Button13.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button13.Name = App.StringTable.DecodeString(75205)
        Me.Button13.Size = New System.Drawing.Size(100, 35)
        Me.Button13.TabIndex = 50
        Me.Button13.Tag = App.StringTable.DecodeString(10323)
        Me.Button13.Text = App.StringTable.DecodeString(16451)
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(406, 197)
        Me.Button12.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button12.Name = App.StringTable.DecodeString(75222)
        Me.Button12.Size = New System.Drawing.Size(100, 35)
        Me.Button12.TabIndex = 49
        Me.Button12.Tag = App.StringTable.DecodeString(10323)
        Me.Button12.Text = App.StringTable.DecodeString(16451)
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(406, 108)
        Me.Button11.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button11.Name = App.StringTable.DecodeString(75239)
        Me.Button11.Size = New System.Drawing.Size(100, 35)
        Me.Button11.TabIndex = 48
        Me.Button11.Tag = App.StringTable.DecodeString(10323)
        Me.Button11.Text = App.StringTable.DecodeString(16451)
        '
        'txtPDFPath
        '
        Me.txtPDFPath.Location = New System.Drawing.Point(24, 258)
        Me.txtPDFPath.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtPDFPath.Name = App.StringTable.DecodeString(75256)
        Me.txtPDFPath.Size = New System.Drawing.Size(481, 26)
        Me.txtPDFPath.TabIndex = 5
        '
        'txtMacroPath
        '
        Me.txtMacroPath.Location = New System.Drawing.Point(24, 162)
        Me.txtMacroPath.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtMacroPath.Name = App.StringTable.DecodeString(75277)
        Me.txtMacroPath.Size = New System.Drawing.Size(481, 26)
        Me.txtMacroPath.TabIndex = 4
        '
        'txtImagePath
        '
        Me.txtImagePath.Location = New System.Drawing.Point(24, 65)
        Me.txtImagePath.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtImagePath.Name = App.StringTable.DecodeString(75302)
        Me.txtImagePath.Size = New System.Drawing.Size(481, 26)
        Me.txtImagePath.TabIndex = 3
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(24, 229)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = App.StringTable.DecodeString(75327)
        Me.Label22.Size = New System.Drawing.Size(82, 20)
        Me.Label22.TabIndex = 2
        Me.Label22.Text = App.StringTable.DecodeString(75342)
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(24, 132)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = App.StringTable.DecodeString(65363)
        Me.Label21.Size = New System.Drawing.Size(94, 20)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = App.StringTable.DecodeString(75363)
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(24, 35)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = App.StringTable.DecodeString(65144)
        Me.Label20.Size = New System.Drawing.Size(95, 20)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = App.StringTable.DecodeString(75388)
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox14)
        Me.TabPage4.Controls.Add(Me.GroupBox15)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = App.StringTable.DecodeString(59041)
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(350, 369)
        Me.TabPage4.TabIndex = 2
        Me.TabPage4.Text = App.StringTable.DecodeString(35597)
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.TextBox2)
        Me.GroupBox14.Controls.Add(Me.Label1)
        Me.GroupBox14.Controls.Add(Me.RadioButton1)
        Me.GroupBox14.Controls.Add(Me.RadioButton2)
        Me.GroupBox14.Location = New System.Drawing.Point(9, 31)
        Me.GroupBox14.Name = App.StringTable.DecodeString(58346)
        Me.GroupBox14.Size = New System.Drawing.Size(322, 142)
        Me.GroupBox14.TabIndex = 4
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = App.StringTable.DecodeString(57590)
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(58, 79)
        Me.TextBox2.Name = App.StringTable.DecodeString(13912)
        Me.TextBox2.Size = New System.Drawing.Size(55, 26)
        Me.TextBox2.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(119, 79)
        Me.Label1.Name = App.StringTable.DecodeString(3162)
        Me.Label1.Size = New System.Drawing.Size(57, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = App.StringTable.DecodeString(3162)
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(62, 53)
        Me.RadioButton1.Name = App.StringTable.DecodeString(14734)
        Me.RadioButton1.Size = New System.Drawing.Size(97, 24)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.Text = App.StringTable.DecodeString(57651)
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Checked = True
        Me.RadioButton2.Location = New System.Drawing.Point(62, 29)
        Me.RadioButton2.Name = App.StringTable.DecodeString(14709)
        Me.RadioButton2.Size = New System.Drawing.Size(82, 24)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = App.StringTable.DecodeString(57685)
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label4)
        Me.GroupBox15.Controls.Add(Me.TextBox3)
        Me.GroupBox15.Controls.Add(Me.Label5)
        Me.GroupBox15.Controls.Add(Me.TextBox4)
        Me.GroupBox15.Controls.Add(Me.RadioButton3)
        Me.GroupBox15.Controls.Add(Me.RadioButton4)
        Me.GroupBox15.Location = New System.Drawing.Point(8, 189)
        Me.GroupBox15.Name = App.StringTable.DecodeString(58445)
        Me.GroupBox15.Size = New System.Drawing.Size(323, 150)
        Me.GroupBox15.TabIndex = 3
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = App.StringTable.DecodeString(57542)
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(140, 110)
        Me.Label4.Name = App.StringTable.DecodeString(3314)
        Me.Label4.Size = New System.Drawing.Size(38, 20)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = App.StringTable.DecodeString(26064)
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(172, 107)
        Me.TextBox3.Name = App.StringTable.DecodeString(58037)
        Me.TextBox3.Size = New System.Drawing.Size(51, 26)
        Me.TextBox3.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(37, 110)
        Me.Label5.Name = App.StringTable.DecodeString(3286)
        Me.Label5.Size = New System.Drawing.Size(44, 20)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = App.StringTable.DecodeString(16425)
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox4.Location = New System.Drawing.Point(73, 107)
        Me.TextBox4.Name = App.StringTable.DecodeString(13163)
        Me.TextBox4.Size = New System.Drawing.Size(51, 26)
        Me.TextBox4.TabIndex = 6
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(72, 56)
        Me.RadioButton3.Name = App.StringTable.DecodeString(24000)
        Me.RadioButton3.Size = New System.Drawing.Size(96, 24)
        Me.RadioButton3.TabIndex = 5
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = App.StringTable.DecodeString(26129)
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(72, 33)
        Me.RadioButton4.Name = App.StringTable.DecodeString(75413)
        Me.RadioButton4.Size = New System.Drawing.Size(99, 24)
        Me.RadioButton4.TabIndex = 4
        Me.RadioButton4.Text = App.StringTable.DecodeString(26172)
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox16)
        Me.TabPage5.Controls.Add(Me.GroupBox17)
        Me.TabPage5.Controls.Add(Me.Label13)
        Me.TabPage5.Controls.Add(Me.ComboBox1)
        Me.TabPage5.Controls.Add(Me.GroupBox18)
        Me.TabPage5.Controls.Add(Me.TextBox5)
        Me.TabPage5.Controls.Add(Me.Label14)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = App.StringTable.DecodeString(75438)
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(350, 369)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = App.StringTable.DecodeString(14411)
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.RadioButton5)
        Me.GroupBox16.Controls.Add(Me.RadioButton6)
        Me.GroupBox16.Location = New System.Drawing.Point(192, 258)
        Me.GroupBox16.Name = App.StringTable.DecodeString(58823)
        Me.GroupBox16.Size = New System.Drawing.Size(136, 93)
        Me.GroupBox16.TabIndex = 8
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = App.StringTable.DecodeString(74018)
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(7, 63)
        Me.RadioButton5.Name = App.StringTable.DecodeString(75455)
        Me.RadioButton5.Size = New System.Drawing.Size(97, 24)
        Me.RadioButton5.TabIndex = 1
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = App.StringTable.DecodeString(74065)
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(7, 31)
        Me.RadioButton6.Name = App.StringTable.DecodeString(75480)
        Me.RadioButton6.Size = New System.Drawing.Size(92, 24)
        Me.RadioButton6.TabIndex = 0
        Me.RadioButton6.TabStop = True
        Me.RadioButton6.Text = App.StringTable.DecodeString(75505)
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.RadioButton7)
        Me.GroupBox17.Controls.Add(Me.RadioButton8)
        Me.GroupBox17.Location = New System.Drawing.Point(192, 135)
        Me.GroupBox17.Name = App.StringTable.DecodeString(58947)
        Me.GroupBox17.Size = New System.Drawing.Size(136, 90)
        Me.GroupBox17.TabIndex = 7
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = App.StringTable.DecodeString(75520)
        '
        'RadioButton7
        '
        Me.RadioButton7.AutoSize = True
        Me.RadioButton7.Location = New System.Drawing.Point(11, 30)
        Me.RadioButton7.Name = App.StringTable.DecodeString(75555)
        Me.RadioButton7.Size = New System.Drawing.Size(106, 24)
        Me.RadioButton7.TabIndex = 1
        Me.RadioButton7.TabStop = True
        Me.RadioButton7.Text = App.StringTable.DecodeString(74134)
        Me.RadioButton7.UseVisualStyleBackColor = True
        '
        'RadioButton8
        '
        Me.RadioButton8.AutoSize = True
        Me.RadioButton8.Location = New System.Drawing.Point(11, 63)
        Me.RadioButton8.Name = App.StringTable.DecodeString(75580)
        Me.RadioButton8.Size = New System.Drawing.Size(103, 24)
        Me.RadioButton8.TabIndex = 0
        Me.RadioButton8.TabStop = True
        Me.RadioButton8.Text = App.StringTable.DecodeString(74179)
        Me.RadioButton8.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(21, 25)
        Me.Label13.Name = App.StringTable.DecodeString(13215)
        Me.Label13.Size = New System.Drawing.Size(133, 20)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = App.StringTable.DecodeString(74215)
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(128, 22)
        Me.ComboBox1.Name = App.StringTable.DecodeString(58097)
        Me.ComboBox1.Size = New System.Drawing.Size(200, 28)
        Me.ComboBox1.TabIndex = 5
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.GroupBox19)
        Me.GroupBox18.Controls.Add(Me.GroupBox20)
        Me.GroupBox18.Controls.Add(Me.GroupBox21)
        Me.GroupBox18.Location = New System.Drawing.Point(21, 135)
        Me.GroupBox18.Name = App.StringTable.DecodeString(58540)
        Me.GroupBox18.Size = New System.Drawing.Size(163, 216)
        Me.GroupBox18.TabIndex = 4
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = App.StringTable.DecodeString(75605)
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.RadioButton9)
        Me.GroupBox19.Controls.Add(Me.RadioButton10)
        Me.GroupBox19.Location = New System.Drawing.Point(7, 154)
        Me.GroupBox19.Name = App.StringTable.DecodeString(59058)
        Me.GroupBox19.Size = New System.Drawing.Size(146, 50)
        Me.GroupBox19.TabIndex = 2
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = App.StringTable.DecodeString(74250)
        '
        'RadioButton9
        '
        Me.RadioButton9.AutoSize = True
        Me.RadioButton9.Location = New System.Drawing.Point(75, 19)
        Me.RadioButton9.Name = App.StringTable.DecodeString(75612)
        Me.RadioButton9.Size = New System.Drawing.Size(59, 24)
        Me.RadioButton9.TabIndex = 1
        Me.RadioButton9.TabStop = True
        Me.RadioButton9.Text = App.StringTable.DecodeString(29780)
        Me.RadioButton9.UseVisualStyleBackColor = True
        '
        'RadioButton10
        '
        Me.RadioButton10.AutoSize = True
        Me.RadioButton10.Location = New System.Drawing.Point(6, 19)
        Me.RadioButton10.Name = App.StringTable.DecodeString(75637)
        Me.RadioButton10.Size = New System.Drawing.Size(66, 24)
        Me.RadioButton10.TabIndex = 0
        Me.RadioButton10.TabStop = True
        Me.RadioButton10.Text = App.StringTable.DecodeString(74300)
        Me.RadioButton10.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.RadioButton11)
        Me.GroupBox20.Controls.Add(Me.RadioButton12)
        Me.GroupBox20.Location = New System.Drawing.Point(6, 96)
        Me.GroupBox20.Name = App.StringTable.DecodeString(58367)
        Me.GroupBox20.Size = New System.Drawing.Size(146, 49)
        Me.GroupBox20.TabIndex = 1
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = App.StringTable.DecodeString(74324)
        '
        'RadioButton11
        '
        Me.RadioButton11.AutoSize = True
        Me.RadioButton11.Location = New System.Drawing.Point(7, 19)
        Me.RadioButton11.Name = App.StringTable.DecodeString(75664)
        Me.RadioButton11.Size = New System.Drawing.Size(93, 24)
        Me.RadioButton11.TabIndex = 1
        Me.RadioButton11.TabStop = True
        Me.RadioButton11.Text = App.StringTable.DecodeString(75691)
        Me.RadioButton11.UseVisualStyleBackColor = True
        '
        'RadioButton12
        '
        Me.RadioButton12.AutoSize = True
        Me.RadioButton12.Location = New System.Drawing.Point(74, 19)
        Me.RadioButton12.Name = App.StringTable.DecodeString(75706)
        Me.RadioButton12.Size = New System.Drawing.Size(105, 24)
        Me.RadioButton12.TabIndex = 0
        Me.RadioButton12.TabStop = True
        Me.RadioButton12.Text = App.StringTable.DecodeString(74407)
        Me.RadioButton12.UseVisualStyleBackColor = True
        '
        'GroupBox21
        '
        Me.GroupBox21.Controls.Add(Me.RadioButton13)
        Me.GroupBox21.Controls.Add(Me.RadioButton14)
        Me.GroupBox21.Location = New System.Drawing.Point(7, 30)
        Me.GroupBox21.Name = App.StringTable.DecodeString(75733)
        Me.GroupBox21.Size = New System.Drawing.Size(146, 57)
        Me.GroupBox21.TabIndex = 0
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = App.StringTable.DecodeString(74441)
        '
        'RadioButton13
        '
        Me.RadioButton13.AutoSize = True
        Me.RadioButton13.Location = New System.Drawing.Point(75, 19)
        Me.RadioButton13.Name = App.StringTable.DecodeString(75754)
        Me.RadioButton13.Size = New System.Drawing.Size(74, 24)
        Me.RadioButton13.TabIndex = 1
        Me.RadioButton13.TabStop = True
        Me.RadioButton13.Text = App.StringTable.DecodeString(74469)
        Me.RadioButton13.UseVisualStyleBackColor = True
        '
        'RadioButton14
        '
        Me.RadioButton14.AutoSize = True
        Me.RadioButton14.Location = New System.Drawing.Point(6, 19)
        Me.RadioButton14.Name = App.StringTable.DecodeString(75781)
        Me.RadioButton14.Size = New System.Drawing.Size(68, 24)
        Me.RadioButton14.TabIndex = 0
        Me.RadioButton14.TabStop = True
        Me.RadioButton14.Text = App.StringTable.DecodeString(74493)
        Me.RadioButton14.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(128, 62)
        Me.TextBox5.Name = App.StringTable.DecodeString(57621)
        Me.TextBox5.Size = New System.Drawing.Size(39, 26)
        Me.TextBox5.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(31, 65)
        Me.Label14.Name = App.StringTable.DecodeString(14192)
        Me.Label14.Size = New System.Drawing.Size(125, 20)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = App.StringTable.DecodeString(75808)
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox22)
        Me.TabPage6.Controls.Add(Me.GroupBox24)
        Me.TabPage6.Controls.Add(Me.GroupBox25)
        Me.TabPage6.Controls.Add(Me.GroupBox26)
        Me.TabPage6.Font = New System.Drawing.Font(App.StringTable.DecodeString(3078), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = App.StringTable.DecodeString(75835)
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(350, 369)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = App.StringTable.DecodeString(73921)
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.TextBox6)
        Me.GroupBox22.Controls.Add(Me.PictureBox4)
        Me.GroupBox22.Controls.Add(Me.Label15)
        Me.GroupBox22.Controls.Add(Me.TextBox7)
        Me.GroupBox22.Controls.Add(Me.Label16)
        Me.GroupBox22.Controls.Add(Me.Button2)
        Me.GroupBox22.Controls.Add(Me.PictureBox5)
        Me.GroupBox22.Controls.Add(Me.PictureBox6)
        Me.GroupBox22.Controls.Add(Me.Button3)
        Me.GroupBox22.Controls.Add(Me.GroupBox23)
        Me.GroupBox22.Location = New System.Drawing.Point(138, 7)
        Me.GroupBox22.Name = App.StringTable.DecodeString(75852)
        Me.GroupBox22.Size = New System.Drawing.Size(198, 345)
        Me.GroupBox22.TabIndex = 10
        Me.GroupBox22.TabStop = False
        Me.GroupBox22.Text = App.StringTable.DecodeString(57807)
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(93, 116)
        Me.TextBox6.Name = App.StringTable.DecodeString(75873)
        Me.TextBox6.Size = New System.Drawing.Size(31, 28)
        Me.TextBox6.TabIndex = 20
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.White
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Location = New System.Drawing.Point(142, 20)
        Me.PictureBox4.Name = App.StringTable.DecodeString(58116)
        Me.PictureBox4.Size = New System.Drawing.Size(47, 307)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox4.TabIndex = 16
        Me.PictureBox4.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(17, 117)
        Me.Label15.Name = App.StringTable.DecodeString(14970)
        Me.Label15.Size = New System.Drawing.Size(102, 21)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = App.StringTable.DecodeString(57859)
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(93, 88)
        Me.TextBox7.Name = App.StringTable.DecodeString(75890)
        Me.TextBox7.Size = New System.Drawing.Size(31, 28)
        Me.TextBox7.TabIndex = 18
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(22, 91)
        Me.Label16.Name = App.StringTable.DecodeString(14097)
        Me.Label16.Size = New System.Drawing.Size(93, 21)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = App.StringTable.DecodeString(57882)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(8, 19)
        Me.Button2.Name = App.StringTable.DecodeString(10106)
        Me.Button2.Size = New System.Drawing.Size(94, 26)
        Me.Button2.TabIndex = 14
        Me.Button2.Text = App.StringTable.DecodeString(57903)
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox5
        '
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox5.Location = New System.Drawing.Point(108, 61)
        Me.PictureBox5.Name = App.StringTable.DecodeString(58204)
        Me.PictureBox5.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox5.TabIndex = 13
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox6.Location = New System.Drawing.Point(108, 23)
        Me.PictureBox6.Name = App.StringTable.DecodeString(58227)
        Me.PictureBox6.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox6.TabIndex = 12
        Me.PictureBox6.TabStop = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 56)
        Me.Button3.Name = App.StringTable.DecodeString(10425)
        Me.Button3.Size = New System.Drawing.Size(94, 26)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = App.StringTable.DecodeString(1404)
        Me.Button3.UseVisualStyleBackColor = True
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.Label17)
        Me.GroupBox23.Controls.Add(Me.Label18)
        Me.GroupBox23.Controls.Add(Me.Button4)
        Me.GroupBox23.Controls.Add(Me.TextBox8)
        Me.GroupBox23.Controls.Add(Me.ComboBox2)
        Me.GroupBox23.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox23.Name = App.StringTable.DecodeString(75907)
        Me.GroupBox23.Size = New System.Drawing.Size(128, 167)
        Me.GroupBox23.TabIndex = 27
        Me.GroupBox23.TabStop = False
        Me.GroupBox23.Text = App.StringTable.DecodeString(57974)
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 72)
        Me.Label17.Name = App.StringTable.DecodeString(14050)
        Me.Label17.Size = New System.Drawing.Size(135, 21)
        Me.Label17.TabIndex = 21
        Me.Label17.Text = App.StringTable.DecodeString(57983)
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 25)
        Me.Label18.Name = App.StringTable.DecodeString(65348)
        Me.Label18.Size = New System.Drawing.Size(83, 21)
        Me.Label18.TabIndex = 20
        Me.Label18.Text = App.StringTable.DecodeString(58016)
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 116)
        Me.Button4.Name = App.StringTable.DecodeString(10215)
        Me.Button4.Size = New System.Drawing.Size(105, 30)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = App.StringTable.DecodeString(12640)
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(12, 90)
        Me.TextBox8.Name = App.StringTable.DecodeString(75928)
        Me.TextBox8.Size = New System.Drawing.Size(106, 28)
        Me.TextBox8.TabIndex = 3
        Me.TextBox8.Text = App.StringTable.DecodeString(16250)
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {App.StringTable.DecodeString(58054), App.StringTable.DecodeString(26230), App.StringTable.DecodeString(26247)})
        Me.ComboBox2.Location = New System.Drawing.Point(13, 43)
        Me.ComboBox2.Name = App.StringTable.DecodeString(58063)
        Me.ComboBox2.Size = New System.Drawing.Size(106, 28)
        Me.ComboBox2.TabIndex = 0
        '
        'GroupBox24
        '
        Me.GroupBox24.Controls.Add(Me.ComboBox3)
        Me.GroupBox24.Controls.Add(Me.PictureBox7)
        Me.GroupBox24.Controls.Add(Me.Button5)
        Me.GroupBox24.Controls.Add(Me.CheckBox1)
        Me.GroupBox24.Location = New System.Drawing.Point(8, 231)
        Me.GroupBox24.Name = App.StringTable.DecodeString(75945)
        Me.GroupBox24.Size = New System.Drawing.Size(124, 121)
        Me.GroupBox24.TabIndex = 15
        Me.GroupBox24.TabStop = False
        Me.GroupBox24.Text = App.StringTable.DecodeString(58082)
        '
        'ComboBox3
        '
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {App.StringTable.DecodeString(29780), App.StringTable.DecodeString(29789), App.StringTable.DecodeString(29798)})
        Me.ComboBox3.Location = New System.Drawing.Point(8, 57)
        Me.ComboBox3.Name = App.StringTable.DecodeString(58521)
        Me.ComboBox3.Size = New System.Drawing.Size(104, 28)
        Me.ComboBox3.TabIndex = 18
        '
        'PictureBox7
        '
        Me.PictureBox7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox7.Location = New System.Drawing.Point(76, 95)
        Me.PictureBox7.Name = App.StringTable.DecodeString(58277)
        Me.PictureBox7.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox7.TabIndex = 17
        Me.PictureBox7.TabStop = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(6, 89)
        Me.Button5.Name = App.StringTable.DecodeString(10800)
        Me.Button5.Size = New System.Drawing.Size(64, 26)
        Me.Button5.TabIndex = 16
        Me.Button5.Text = App.StringTable.DecodeString(58139)
        Me.Button5.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(8, 26)
        Me.CheckBox1.Name = App.StringTable.DecodeString(26598)
        Me.CheckBox1.Size = New System.Drawing.Size(151, 25)
        Me.CheckBox1.TabIndex = 15
        Me.CheckBox1.Text = App.StringTable.DecodeString(58150)
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox25
        '
        Me.GroupBox25.Controls.Add(Me.Button6)
        Me.GroupBox25.Controls.Add(Me.PictureBox8)
        Me.GroupBox25.Controls.Add(Me.Button7)
        Me.GroupBox25.Controls.Add(Me.PictureBox9)
        Me.GroupBox25.Location = New System.Drawing.Point(8, 135)
        Me.GroupBox25.Name = App.StringTable.DecodeString(75966)
        Me.GroupBox25.Size = New System.Drawing.Size(124, 93)
        Me.GroupBox25.TabIndex = 2
        Me.GroupBox25.TabStop = False
        Me.GroupBox25.Text = App.StringTable.DecodeString(58175)
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 20)
        Me.Button6.Name = App.StringTable.DecodeString(30181)
        Me.Button6.Size = New System.Drawing.Size(81, 26)
        Me.Button6.TabIndex = 11
        Me.Button6.Text = App.StringTable.DecodeString(57903)
        Me.Button6.UseVisualStyleBackColor = True
        '
        'PictureBox8
        '
        Me.PictureBox8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox8.Location = New System.Drawing.Point(95, 58)
        Me.PictureBox8.Name = App.StringTable.DecodeString(58300)
        Me.PictureBox8.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox8.TabIndex = 9
        Me.PictureBox8.TabStop = False
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(8, 52)
        Me.Button7.Name = App.StringTable.DecodeString(14426)
        Me.Button7.Size = New System.Drawing.Size(81, 27)
        Me.Button7.TabIndex = 8
        Me.Button7.Text = App.StringTable.DecodeString(1404)
        Me.Button7.UseVisualStyleBackColor = True
        '
        'PictureBox9
        '
        Me.PictureBox9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox9.Location = New System.Drawing.Point(95, 26)
        Me.PictureBox9.Name = App.StringTable.DecodeString(58323)
        Me.PictureBox9.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox9.TabIndex = 7
        Me.PictureBox9.TabStop = False
        '
        'GroupBox26
        '
        Me.GroupBox26.Controls.Add(Me.RadioButton15)
        Me.GroupBox26.Controls.Add(Me.RadioButton16)
        Me.GroupBox26.Controls.Add(Me.RadioButton17)
        Me.GroupBox26.Controls.Add(Me.PictureBox10)
        Me.GroupBox26.Controls.Add(Me.PictureBox11)
        Me.GroupBox26.Controls.Add(Me.PictureBox12)
        Me.GroupBox26.Font = New System.Drawing.Font(App.StringTable.DecodeString(3078), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox26.ForeColor = System.Drawing.Color.Black
        Me.GroupBox26.Location = New System.Drawing.Point(29, 7)
        Me.GroupBox26.Name = App.StringTable.DecodeString(75987)
        Me.GroupBox26.Size = New System.Drawing.Size(91, 123)
        Me.GroupBox26.TabIndex = 1
        Me.GroupBox26.TabStop = False
        Me.GroupBox26.Text = App.StringTable.DecodeString(58250)
        '
        'RadioButton15
        '
        Me.RadioButton15.AutoSize = True
        Me.RadioButton15.Location = New System.Drawing.Point(6, 93)
        Me.RadioButton15.Name = App.StringTable.DecodeString(76008)
        Me.RadioButton15.Size = New System.Drawing.Size(21, 20)
        Me.RadioButton15.TabIndex = 5
        Me.RadioButton15.TabStop = True
        Me.RadioButton15.UseVisualStyleBackColor = True
        '
        'RadioButton16
        '
        Me.RadioButton16.AutoSize = True
        Me.RadioButton16.Location = New System.Drawing.Point(6, 58)
        Me.RadioButton16.Name = App.StringTable.DecodeString(76035)
        Me.RadioButton16.Size = New System.Drawing.Size(21, 20)
        Me.RadioButton16.TabIndex = 4
        Me.RadioButton16.TabStop = True
        Me.RadioButton16.UseVisualStyleBackColor = True
        '
        'RadioButton17
        '
        Me.RadioButton17.AutoSize = True
        Me.RadioButton17.Location = New System.Drawing.Point(6, 23)
        Me.RadioButton17.Name = App.StringTable.DecodeString(76062)
        Me.RadioButton17.Size = New System.Drawing.Size(21, 20)
        Me.RadioButton17.TabIndex = 3
        Me.RadioButton17.TabStop = True
        Me.RadioButton17.UseVisualStyleBackColor = True
        '
        'PictureBox10
        '
        Me.PictureBox10.Image = App.ImageResources.Wiggle_view
        Me.PictureBox10.Location = New System.Drawing.Point(22, 88)
        Me.PictureBox10.Name = App.StringTable.DecodeString(57834)
        Me.PictureBox10.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox10.TabIndex = 2
        Me.PictureBox10.TabStop = False
        '
        'PictureBox11
        '
        Me.PictureBox11.Image = App.ImageResources.Ascan_off
        Me.PictureBox11.Location = New System.Drawing.Point(22, 53)
        Me.PictureBox11.Name = App.StringTable.DecodeString(57924)
        Me.PictureBox11.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox11.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox11.TabIndex = 1
        Me.PictureBox11.TabStop = False
        '
        'PictureBox12
        '
        Me.PictureBox12.Image = App.ImageResources.Ascan_on
        Me.PictureBox12.Location = New System.Drawing.Point(22, 17)
        Me.PictureBox12.Name = App.StringTable.DecodeString(57949)
        Me.PictureBox12.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox12.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox12.TabIndex = 0
        Me.PictureBox12.TabStop = False
        '
        'Button9
        '
        Me.Button9.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button9.Location = New System.Drawing.Point(200, 628)
        Me.Button9.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button9.Name = App.StringTable.DecodeString(30196)
        Me.Button9.Size = New System.Drawing.Size(100, 35)
        Me.Button9.TabIndex = 13
        Me.Button9.Tag = App.StringTable.DecodeString(12625)
        Me.Button9.Text = App.StringTable.DecodeString(12640)
        '
        'Button10
        '
        Me.Button10.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button10.Location = New System.Drawing.Point(418, 628)
        Me.Button10.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button10.Name = App.StringTable.DecodeString(76089)
        Me.Button10.Size = New System.Drawing.Size(100, 35)
        Me.Button10.TabIndex = 14
        Me.Button10.Tag = App.StringTable.DecodeString(10230)
        Me.Button10.Text = App.StringTable.DecodeString(7011)
        '
        'ViewSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(538, 682)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.MainTabs)
        Me.Controls.Add(Me.lblScM)
        Me.Controls.Add(Me.txtScansBscan)
        Me.Controls.Add(Me.RadioScanZero)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(App.StringTable.DecodeString(3624)), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = App.StringTable.DecodeString(76106)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = App.StringTable.DecodeString(76131)
        Me.MainTabs.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox27.ResumeLayout(False)
        Me.GroupBox27.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.pbMarker_color, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox28.ResumeLayout(False)
        CType(Me.pbLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BackgroundColorBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me._previewBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbW_l, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbW_b, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox21.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox23.PerformLayout()
        Me.GroupBox24.ResumeLayout(False)
        Me.GroupBox24.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox25.ResumeLayout(False)
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox26.ResumeLayout(False)
        Me.GroupBox26.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
