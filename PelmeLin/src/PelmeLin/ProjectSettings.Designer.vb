Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProjectSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.chRev = New System.Windows.Forms.CheckBox()
        Me.chVR = New System.Windows.Forms.CheckBox()
        Me.chSGr = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.rbSamp = New System.Windows.Forms.RadioButton()
        Me.rbTime = New System.Windows.Forms.RadioButton()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.rbDist = New System.Windows.Forms.RadioButton()
        Me.rbTraces = New System.Windows.Forms.RadioButton()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.PictureBox10 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.PictureBox11 = New System.Windows.Forms.PictureBox()
        Me.PictureBox12 = New System.Windows.Forms.PictureBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox9 = New System.Windows.Forms.PictureBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.pal5P = New System.Windows.Forms.PictureBox()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.G_Show = New System.Windows.Forms.CheckBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.ShowLeb = New System.Windows.Forms.CheckBox()
        Me.cmbMetrik = New System.Windows.Forms.ComboBox()
        Me.PictureBox14 = New System.Windows.Forms.PictureBox()
        Me.btnChangeColor = New System.Windows.Forms.Button()
        Me.cmbImperial = New System.Windows.Forms.ComboBox()
        Me.cmbUnits = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.R_show = New System.Windows.Forms.CheckBox()
        Me.cmbR_mode = New System.Windows.Forms.ComboBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.L_show = New System.Windows.Forms.CheckBox()
        Me.cmbL_mode = New System.Windows.Forms.ComboBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtW_Separation = New System.Windows.Forms.TextBox()
        Me.picWWW = New System.Windows.Forms.PictureBox()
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
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.cmbMC = New System.Windows.Forms.ComboBox()
        Me.pbMarker_color = New System.Windows.Forms.PictureBox()
        Me.btMC = New System.Windows.Forms.Button()
        Me.rbSMa = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnTraceBackColor = New System.Windows.Forms.Button()
        Me.pbLine = New System.Windows.Forms.PictureBox()
        Me.btnLine = New System.Windows.Forms.Button()
        Me.pbBG = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnView3 = New System.Windows.Forms.RadioButton()
        Me.btnView2 = New System.Windows.Forms.RadioButton()
        Me.btnView1 = New System.Windows.Forms.RadioButton()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        CType(Me.pal5P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.picWWW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbW_l, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbW_b, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.pbMarker_color, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.pbLine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbBG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(232, 416)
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
        Me.Cancel_Button.Text = "Отмена"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(12, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(369, 399)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Controls.Add(Me.TextBox4)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Button8)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(361, 373)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Button9)
        Me.GroupBox9.Controls.Add(Me.chRev)
        Me.GroupBox9.Controls.Add(Me.chVR)
        Me.GroupBox9.Controls.Add(Me.chSGr)
        Me.GroupBox9.Controls.Add(Me.GroupBox13)
        Me.GroupBox9.Controls.Add(Me.GroupBox12)
        Me.GroupBox9.Location = New System.Drawing.Point(15, 141)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(334, 193)
        Me.GroupBox9.TabIndex = 20
        Me.GroupBox9.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(173, 128)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(153, 26)
        Me.Button9.TabIndex = 25
        Me.Button9.Text = "Стиль отображения"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'chRev
        '
        Me.chRev.AutoSize = True
        Me.chRev.Location = New System.Drawing.Point(6, 166)
        Me.chRev.Name = "chRev"
        Me.chRev.Size = New System.Drawing.Size(100, 17)
        Me.chRev.TabIndex = 24
        Me.chRev.Text = "Реверс данных"
        Me.chRev.UseVisualStyleBackColor = True
        '
        'chVR
        '
        Me.chVR.AutoSize = True
        Me.chVR.Location = New System.Drawing.Point(6, 145)
        Me.chVR.Name = "chVR"
        Me.chVR.Size = New System.Drawing.Size(114, 17)
        Me.chVR.TabIndex = 23
        Me.chVR.Text = "Верт. растяжение"
        Me.chVR.UseVisualStyleBackColor = True
        '
        'chSGr
        '
        Me.chSGr.AutoSize = True
        Me.chSGr.Location = New System.Drawing.Point(6, 124)
        Me.chSGr.Name = "chSGr"
        Me.chSGr.Size = New System.Drawing.Size(72, 17)
        Me.chSGr.TabIndex = 22
        Me.chSGr.Text = "С.градац."
        Me.chSGr.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label12)
        Me.GroupBox13.Controls.Add(Me.txtEnd)
        Me.GroupBox13.Controls.Add(Me.Label13)
        Me.GroupBox13.Controls.Add(Me.txtStart)
        Me.GroupBox13.Controls.Add(Me.rbSamp)
        Me.GroupBox13.Controls.Add(Me.rbTime)
        Me.GroupBox13.Location = New System.Drawing.Point(173, 11)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(155, 111)
        Me.GroupBox13.TabIndex = 20
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Время"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(84, 61)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 13)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "нс.."
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(87, 77)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(51, 20)
        Me.txtEnd.TabIndex = 8
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "нач."
        '
        'txtStart
        '
        Me.txtStart.BackColor = System.Drawing.SystemColors.Window
        Me.txtStart.Location = New System.Drawing.Point(18, 77)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(51, 20)
        Me.txtStart.TabIndex = 6
        '
        'rbSamp
        '
        Me.rbSamp.AutoSize = True
        Me.rbSamp.Checked = True
        Me.rbSamp.Location = New System.Drawing.Point(18, 41)
        Me.rbSamp.Name = "rbSamp"
        Me.rbSamp.Size = New System.Drawing.Size(65, 17)
        Me.rbSamp.TabIndex = 5
        Me.rbSamp.TabStop = True
        Me.rbSamp.Text = "Отсчеты"
        Me.rbSamp.UseVisualStyleBackColor = True
        '
        'rbTime
        '
        Me.rbTime.AutoSize = True
        Me.rbTime.Location = New System.Drawing.Point(18, 18)
        Me.rbTime.Name = "rbTime"
        Me.rbTime.Size = New System.Drawing.Size(68, 17)
        Me.rbTime.TabIndex = 4
        Me.rbTime.Text = "Расчет %"
        Me.rbTime.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.TextBox5)
        Me.GroupBox12.Controls.Add(Me.Label14)
        Me.GroupBox12.Controls.Add(Me.rbDist)
        Me.GroupBox12.Controls.Add(Me.rbTraces)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 11)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(152, 111)
        Me.GroupBox12.TabIndex = 21
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Ед. измерения"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(13, 65)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(55, 20)
        Me.TextBox5.TabIndex = 4
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(74, 68)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(45, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Label14"
        '
        'rbDist
        '
        Me.rbDist.AutoSize = True
        Me.rbDist.Location = New System.Drawing.Point(13, 42)
        Me.rbDist.Name = "rbDist"
        Me.rbDist.Size = New System.Drawing.Size(67, 17)
        Me.rbDist.TabIndex = 1
        Me.rbDist.Text = "Расстоян."
        Me.rbDist.UseVisualStyleBackColor = True
        '
        'rbTraces
        '
        Me.rbTraces.AutoSize = True
        Me.rbTraces.Checked = True
        Me.rbTraces.Location = New System.Drawing.Point(13, 19)
        Me.rbTraces.Name = "rbTraces"
        Me.rbTraces.Size = New System.Drawing.Size(58, 17)
        Me.rbTraces.TabIndex = 0
        Me.rbTraces.TabStop = True
        Me.rbTraces.Text = "Трассы"
        Me.rbTraces.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(18, 109)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(331, 20)
        Me.TextBox4.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(15, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Местоположение"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label10.Location = New System.Drawing.Point(15, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(334, 23)
        Me.Label10.TabIndex = 3
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(274, 65)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(75, 23)
        Me.Button8.TabIndex = 2
        Me.Button8.Text = "Загрузить"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Заголовок трассы"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox7)
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.GroupBox6)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(361, 373)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.TextBox1)
        Me.GroupBox7.Controls.Add(Me.PictureBox10)
        Me.GroupBox7.Controls.Add(Me.Label1)
        Me.GroupBox7.Controls.Add(Me.TextBox2)
        Me.GroupBox7.Controls.Add(Me.Label4)
        Me.GroupBox7.Controls.Add(Me.Button5)
        Me.GroupBox7.Controls.Add(Me.PictureBox11)
        Me.GroupBox7.Controls.Add(Me.PictureBox12)
        Me.GroupBox7.Controls.Add(Me.Button6)
        Me.GroupBox7.Controls.Add(Me.GroupBox8)
        Me.GroupBox7.Location = New System.Drawing.Point(154, 13)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(198, 345)
        Me.GroupBox7.TabIndex = 23
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Настройки обработки"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(93, 116)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(31, 20)
        Me.TextBox1.TabIndex = 20
        '
        'PictureBox10
        '
        Me.PictureBox10.BackColor = System.Drawing.Color.White
        Me.PictureBox10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox10.Location = New System.Drawing.Point(142, 20)
        Me.PictureBox10.Name = "PictureBox10"
        Me.PictureBox10.Size = New System.Drawing.Size(47, 307)
        Me.PictureBox10.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox10.TabIndex = 16
        Me.PictureBox10.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Спред ват."
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(93, 88)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(31, 20)
        Me.TextBox2.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(22, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "% улучш."
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(8, 19)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(94, 26)
        Me.Button5.TabIndex = 14
        Me.Button5.Text = "Сохр. как дефолт"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'PictureBox11
        '
        Me.PictureBox11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox11.Location = New System.Drawing.Point(108, 61)
        Me.PictureBox11.Name = "PictureBox11"
        Me.PictureBox11.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox11.TabIndex = 13
        Me.PictureBox11.TabStop = False
        '
        'PictureBox12
        '
        Me.PictureBox12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox12.Location = New System.Drawing.Point(108, 23)
        Me.PictureBox12.Name = "PictureBox12"
        Me.PictureBox12.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox12.TabIndex = 12
        Me.PictureBox12.TabStop = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 56)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(94, 26)
        Me.Button6.TabIndex = 11
        Me.Button6.Text = "По-умолчанию"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label5)
        Me.GroupBox8.Controls.Add(Me.Label7)
        Me.GroupBox8.Controls.Add(Me.Button7)
        Me.GroupBox8.Controls.Add(Me.TextBox3)
        Me.GroupBox8.Controls.Add(Me.ComboBox2)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(128, 167)
        Me.GroupBox8.TabIndex = 27
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Детекция"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Уровень шума"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Обертка"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 116)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(105, 30)
        Me.Button7.TabIndex = 4
        Me.Button7.Text = "Сохранение"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(12, 90)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(106, 20)
        Me.TextBox3.TabIndex = 3
        Me.TextBox3.Text = "10"
        '
        'ComboBox2
        '
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"Верхняя", "Балансная", "Нижняя"})
        Me.ComboBox2.Location = New System.Drawing.Point(13, 43)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(106, 21)
        Me.ComboBox2.TabIndex = 0
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ComboBox1)
        Me.GroupBox4.Controls.Add(Me.PictureBox4)
        Me.GroupBox4.Controls.Add(Me.Button2)
        Me.GroupBox4.Controls.Add(Me.CheckBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(11, 237)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(124, 121)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Отображение"
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Items.AddRange(New Object() {"|", "O", "^", ">"})
        Me.ComboBox1.Location = New System.Drawing.Point(8, 57)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(104, 21)
        Me.ComboBox1.TabIndex = 18
        '
        'PictureBox4
        '
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Location = New System.Drawing.Point(76, 95)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox4.TabIndex = 17
        Me.PictureBox4.TabStop = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(6, 89)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 26)
        Me.Button2.TabIndex = 16
        Me.Button2.Text = "Элемент"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(8, 26)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(94, 17)
        Me.CheckBox1.TabIndex = 15
        Me.CheckBox1.Text = "Символ марк."
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Button3)
        Me.GroupBox5.Controls.Add(Me.PictureBox5)
        Me.GroupBox5.Controls.Add(Me.Button4)
        Me.GroupBox5.Controls.Add(Me.PictureBox6)
        Me.GroupBox5.Location = New System.Drawing.Point(11, 141)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(124, 93)
        Me.GroupBox5.TabIndex = 21
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Основные цвета"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(9, 20)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(81, 26)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = "Сохр. как дефолт"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PictureBox5
        '
        Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox5.Location = New System.Drawing.Point(95, 58)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox5.TabIndex = 9
        Me.PictureBox5.TabStop = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 52)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(81, 27)
        Me.Button4.TabIndex = 8
        Me.Button4.Text = "По-умолчанию"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'PictureBox6
        '
        Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox6.Location = New System.Drawing.Point(95, 26)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox6.TabIndex = 7
        Me.PictureBox6.TabStop = False
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RadioButton1)
        Me.GroupBox6.Controls.Add(Me.RadioButton2)
        Me.GroupBox6.Controls.Add(Me.RadioButton3)
        Me.GroupBox6.Controls.Add(Me.PictureBox7)
        Me.GroupBox6.Controls.Add(Me.PictureBox8)
        Me.GroupBox6.Controls.Add(Me.PictureBox9)
        Me.GroupBox6.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.ForeColor = System.Drawing.Color.Black
        Me.GroupBox6.Location = New System.Drawing.Point(32, 13)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(91, 123)
        Me.GroupBox6.TabIndex = 20
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Режим отображения"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 93)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton1.TabIndex = 5
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(6, 58)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton2.TabIndex = 4
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(6, 23)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton3.TabIndex = 3
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'PictureBox7
        '
        Me.PictureBox7.Image = CType(App.ImageResources.Wiggle_view, System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(22, 88)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox7.TabIndex = 2
        Me.PictureBox7.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Image = CType(App.ImageResources.Ascan_off, System.Drawing.Image)
        Me.PictureBox8.Location = New System.Drawing.Point(22, 53)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox8.TabIndex = 1
        Me.PictureBox8.TabStop = False
        '
        'PictureBox9
        '
        Me.PictureBox9.Image = CType(App.ImageResources.Ascan_on, System.Drawing.Image)
        Me.PictureBox9.Location = New System.Drawing.Point(22, 17)
        Me.PictureBox9.Name = "PictureBox9"
        Me.PictureBox9.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox9.TabIndex = 0
        Me.PictureBox9.TabStop = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox14)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(361, 373)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.BackColor = System.Drawing.Color.White
        Me.GroupBox14.Controls.Add(Me.GroupBox20)
        Me.GroupBox14.Controls.Add(Me.GroupBox15)
        Me.GroupBox14.Controls.Add(Me.GroupBox18)
        Me.GroupBox14.Controls.Add(Me.GroupBox16)
        Me.GroupBox14.Controls.Add(Me.GroupBox17)
        Me.GroupBox14.Location = New System.Drawing.Point(6, 13)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(349, 354)
        Me.GroupBox14.TabIndex = 32
        Me.GroupBox14.TabStop = False
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.pal5P)
        Me.GroupBox20.Controls.Add(Me.btnLoad)
        Me.GroupBox20.Controls.Add(Me.btnRestore)
        Me.GroupBox20.Location = New System.Drawing.Point(19, 13)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(312, 66)
        Me.GroupBox20.TabIndex = 39
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Палитра"
        '
        'pal5P
        '
        Me.pal5P.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pal5P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pal5P.Location = New System.Drawing.Point(7, 25)
        Me.pal5P.Name = "pal5P"
        Me.pal5P.Size = New System.Drawing.Size(129, 17)
        Me.pal5P.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pal5P.TabIndex = 23
        Me.pal5P.TabStop = False
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(148, 19)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnLoad.TabIndex = 28
        Me.btnLoad.Text = "Загрузить"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(229, 19)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(75, 23)
        Me.btnRestore.TabIndex = 34
        Me.btnRestore.Text = "Востановить"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.G_Show)
        Me.GroupBox15.Controls.Add(Me.ComboBox3)
        Me.GroupBox15.Location = New System.Drawing.Point(19, 232)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(162, 69)
        Me.GroupBox15.TabIndex = 38
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Градиенты"
        '
        'G_Show
        '
        Me.G_Show.AutoSize = True
        Me.G_Show.Location = New System.Drawing.Point(6, 48)
        Me.G_Show.Name = "G_Show"
        Me.G_Show.Size = New System.Drawing.Size(53, 17)
        Me.G_Show.TabIndex = 4
        Me.G_Show.Text = "Show"
        Me.G_Show.UseVisualStyleBackColor = True
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"Расстоян.", "Трассы"})
        Me.ComboBox3.Location = New System.Drawing.Point(6, 21)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(95, 21)
        Me.ComboBox3.TabIndex = 0
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.ShowLeb)
        Me.GroupBox18.Controls.Add(Me.cmbMetrik)
        Me.GroupBox18.Controls.Add(Me.PictureBox14)
        Me.GroupBox18.Controls.Add(Me.btnChangeColor)
        Me.GroupBox18.Controls.Add(Me.cmbImperial)
        Me.GroupBox18.Controls.Add(Me.cmbUnits)
        Me.GroupBox18.Controls.Add(Me.Label15)
        Me.GroupBox18.Location = New System.Drawing.Point(19, 91)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(162, 141)
        Me.GroupBox18.TabIndex = 35
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Шкала"
        '
        'ShowLeb
        '
        Me.ShowLeb.AutoSize = True
        Me.ShowLeb.Location = New System.Drawing.Point(6, 111)
        Me.ShowLeb.Name = "ShowLeb"
        Me.ShowLeb.Size = New System.Drawing.Size(83, 17)
        Me.ShowLeb.TabIndex = 33
        Me.ShowLeb.Text = "Отображать"
        Me.ShowLeb.UseVisualStyleBackColor = True
        '
        'cmbMetrik
        '
        Me.cmbMetrik.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMetrik.FormattingEnabled = True
        Me.cmbMetrik.Items.AddRange(New Object() {"метры", "размерения"})
        Me.cmbMetrik.Location = New System.Drawing.Point(85, 56)
        Me.cmbMetrik.Name = "cmbMetrik"
        Me.cmbMetrik.Size = New System.Drawing.Size(64, 21)
        Me.cmbMetrik.TabIndex = 31
        '
        'PictureBox14
        '
        Me.PictureBox14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox14.Location = New System.Drawing.Point(85, 82)
        Me.PictureBox14.Name = "PictureBox14"
        Me.PictureBox14.Size = New System.Drawing.Size(29, 23)
        Me.PictureBox14.TabIndex = 31
        Me.PictureBox14.TabStop = False
        '
        'btnChangeColor
        '
        Me.btnChangeColor.Location = New System.Drawing.Point(6, 82)
        Me.btnChangeColor.Name = "btnChangeColor"
        Me.btnChangeColor.Size = New System.Drawing.Size(73, 23)
        Me.btnChangeColor.TabIndex = 30
        Me.btnChangeColor.Text = "Шрифт"
        Me.btnChangeColor.UseVisualStyleBackColor = True
        '
        'cmbImperial
        '
        Me.cmbImperial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImperial.FormattingEnabled = True
        Me.cmbImperial.Items.AddRange(New Object() {"размерения", "в.вст"})
        Me.cmbImperial.Location = New System.Drawing.Point(85, 56)
        Me.cmbImperial.Name = "cmbImperial"
        Me.cmbImperial.Size = New System.Drawing.Size(64, 21)
        Me.cmbImperial.TabIndex = 29
        '
        'cmbUnits
        '
        Me.cmbUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUnits.FormattingEnabled = True
        Me.cmbUnits.Items.AddRange(New Object() {"выбор", "сигнатура"})
        Me.cmbUnits.Location = New System.Drawing.Point(51, 29)
        Me.cmbUnits.Name = "cmbUnits"
        Me.cmbUnits.Size = New System.Drawing.Size(98, 21)
        Me.cmbUnits.TabIndex = 28
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(9, 32)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(36, 15)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "Поля"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.R_show)
        Me.GroupBox16.Controls.Add(Me.cmbR_mode)
        Me.GroupBox16.Location = New System.Drawing.Point(197, 91)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(134, 76)
        Me.GroupBox16.TabIndex = 37
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Аппертура"
        '
        'R_show
        '
        Me.R_show.AutoSize = True
        Me.R_show.Location = New System.Drawing.Point(8, 55)
        Me.R_show.Name = "R_show"
        Me.R_show.Size = New System.Drawing.Size(81, 17)
        Me.R_show.TabIndex = 3
        Me.R_show.Text = "Отображать"
        Me.R_show.UseVisualStyleBackColor = True
        '
        'cmbR_mode
        '
        Me.cmbR_mode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbR_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbR_mode.FormattingEnabled = True
        Me.cmbR_mode.Items.AddRange(New Object() {"цвет", "палитра"})
        Me.cmbR_mode.Location = New System.Drawing.Point(7, 28)
        Me.cmbR_mode.Name = "cmbR_mode"
        Me.cmbR_mode.Size = New System.Drawing.Size(119, 21)
        Me.cmbR_mode.TabIndex = 0
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.L_show)
        Me.GroupBox17.Controls.Add(Me.cmbL_mode)
        Me.GroupBox17.Location = New System.Drawing.Point(197, 173)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(134, 76)
        Me.GroupBox17.TabIndex = 36
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Аперть"
        '
        'L_show
        '
        Me.L_show.AutoSize = True
        Me.L_show.Location = New System.Drawing.Point(6, 56)
        Me.L_show.Name = "L_show"
        Me.L_show.Size = New System.Drawing.Size(81, 17)
        Me.L_show.TabIndex = 2
        Me.L_show.Text = "Отображать"
        Me.L_show.UseVisualStyleBackColor = True
        '
        'cmbL_mode
        '
        Me.cmbL_mode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbL_mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbL_mode.FormattingEnabled = True
        Me.cmbL_mode.Items.AddRange(New Object() {"цвет", "палитра"})
        Me.cmbL_mode.Location = New System.Drawing.Point(6, 29)
        Me.cmbL_mode.Name = "cmbL_mode"
        Me.cmbL_mode.Size = New System.Drawing.Size(122, 21)
        Me.cmbL_mode.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox19)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(361, 373)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.ListBox1)
        Me.GroupBox19.Controls.Add(Me.Label17)
        Me.GroupBox19.Controls.Add(Me.CheckBox2)
        Me.GroupBox19.Controls.Add(Me.Label16)
        Me.GroupBox19.Location = New System.Drawing.Point(12, 13)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(334, 344)
        Me.GroupBox19.TabIndex = 42
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Аномалии"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(11, 78)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(306, 134)
        Me.ListBox1.TabIndex = 42
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(54, 52)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(45, 13)
        Me.Label17.TabIndex = 41
        Me.Label17.Text = "Label17"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(11, 19)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(78, 17)
        Me.CheckBox2.TabIndex = 39
        Me.CheckBox2.Text = "Показывать"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(8, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(40, 13)
        Me.Label16.TabIndex = 40
        Me.Label16.Text = "Список"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtW_Separation)
        Me.GroupBox3.Controls.Add(Me.picWWW)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.txtW_Ampl)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.btnBackWiggColor)
        Me.GroupBox3.Controls.Add(Me.pbW_l)
        Me.GroupBox3.Controls.Add(Me.pbW_b)
        Me.GroupBox3.Controls.Add(Me.btnWl)
        Me.GroupBox3.Controls.Add(Me.GroupBox11)
        Me.GroupBox3.Location = New System.Drawing.Point(138, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(198, 345)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Настройки обработки"
        '
        'txtW_Separation
        '
        Me.txtW_Separation.Location = New System.Drawing.Point(93, 116)
        Me.txtW_Separation.Name = "txtW_Separation"
        Me.txtW_Separation.Size = New System.Drawing.Size(31, 20)
        Me.txtW_Separation.TabIndex = 20
        '
        'picWWW
        '
        Me.picWWW.BackColor = System.Drawing.Color.White
        Me.picWWW.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picWWW.Location = New System.Drawing.Point(142, 20)
        Me.picWWW.Name = "picWWW"
        Me.picWWW.Size = New System.Drawing.Size(47, 307)
        Me.picWWW.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picWWW.TabIndex = 16
        Me.picWWW.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Спред ват."
        '
        'txtW_Ampl
        '
        Me.txtW_Ampl.Location = New System.Drawing.Point(93, 88)
        Me.txtW_Ampl.Name = "txtW_Ampl"
        Me.txtW_Ampl.Size = New System.Drawing.Size(31, 20)
        Me.txtW_Ampl.TabIndex = 18
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "% улучш."
        '
        'btnBackWiggColor
        '
        Me.btnBackWiggColor.Location = New System.Drawing.Point(8, 19)
        Me.btnBackWiggColor.Name = "btnBackWiggColor"
        Me.btnBackWiggColor.Size = New System.Drawing.Size(94, 26)
        Me.btnBackWiggColor.TabIndex = 14
        Me.btnBackWiggColor.Text = "Сохр. как дефолт"
        Me.btnBackWiggColor.UseVisualStyleBackColor = True
        '
        'pbW_l
        '
        Me.pbW_l.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbW_l.Location = New System.Drawing.Point(108, 61)
        Me.pbW_l.Name = "pbW_l"
        Me.pbW_l.Size = New System.Drawing.Size(14, 14)
        Me.pbW_l.TabIndex = 13
        Me.pbW_l.TabStop = False
        '
        'pbW_b
        '
        Me.pbW_b.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbW_b.Location = New System.Drawing.Point(108, 23)
        Me.pbW_b.Name = "pbW_b"
        Me.pbW_b.Size = New System.Drawing.Size(14, 14)
        Me.pbW_b.TabIndex = 12
        Me.pbW_b.TabStop = False
        '
        'btnWl
        '
        Me.btnWl.Location = New System.Drawing.Point(8, 56)
        Me.btnWl.Name = "btnWl"
        Me.btnWl.Size = New System.Drawing.Size(94, 26)
        Me.btnWl.TabIndex = 11
        Me.btnWl.Text = "По-умолчанию"
        Me.btnWl.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label9)
        Me.GroupBox11.Controls.Add(Me.Label6)
        Me.GroupBox11.Controls.Add(Me.Button1)
        Me.GroupBox11.Controls.Add(Me.txtPr)
        Me.GroupBox11.Controls.Add(Me.cmbChop)
        Me.GroupBox11.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(128, 167)
        Me.GroupBox11.TabIndex = 27
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Детекция"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 13)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Уровень шума"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Обертка"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 116)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(105, 30)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Сохранение"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtPr
        '
        Me.txtPr.Location = New System.Drawing.Point(12, 90)
        Me.txtPr.Name = "txtPr"
        Me.txtPr.Size = New System.Drawing.Size(106, 20)
        Me.txtPr.TabIndex = 3
        Me.txtPr.Text = "10"
        '
        'cmbChop
        '
        Me.cmbChop.FormattingEnabled = True
        Me.cmbChop.Items.AddRange(New Object() {"Верхняя", "Балансная", "Нижняя"})
        Me.cmbChop.Location = New System.Drawing.Point(13, 43)
        Me.cmbChop.Name = "cmbChop"
        Me.cmbChop.Size = New System.Drawing.Size(106, 21)
        Me.cmbChop.TabIndex = 0
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.cmbMC)
        Me.GroupBox10.Controls.Add(Me.pbMarker_color)
        Me.GroupBox10.Controls.Add(Me.btMC)
        Me.GroupBox10.Controls.Add(Me.rbSMa)
        Me.GroupBox10.Location = New System.Drawing.Point(8, 231)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(124, 121)
        Me.GroupBox10.TabIndex = 15
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Отображение"
        '
        'cmbMC
        '
        Me.cmbMC.FormattingEnabled = True
        Me.cmbMC.Items.AddRange(New Object() {"|", "O", "^", ">"})
        Me.cmbMC.Location = New System.Drawing.Point(8, 57)
        Me.cmbMC.Name = "cmbMC"
        Me.cmbMC.Size = New System.Drawing.Size(104, 21)
        Me.cmbMC.TabIndex = 18
        '
        'pbMarker_color
        '
        Me.pbMarker_color.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbMarker_color.Location = New System.Drawing.Point(76, 95)
        Me.pbMarker_color.Name = "pbMarker_color"
        Me.pbMarker_color.Size = New System.Drawing.Size(14, 14)
        Me.pbMarker_color.TabIndex = 17
        Me.pbMarker_color.TabStop = False
        '
        'btMC
        '
        Me.btMC.Location = New System.Drawing.Point(6, 89)
        Me.btMC.Name = "btMC"
        Me.btMC.Size = New System.Drawing.Size(64, 26)
        Me.btMC.TabIndex = 16
        Me.btMC.Text = "Элемент"
        Me.btMC.UseVisualStyleBackColor = True
        '
        'rbSMa
        '
        Me.rbSMa.AutoSize = True
        Me.rbSMa.Location = New System.Drawing.Point(8, 26)
        Me.rbSMa.Name = "rbSMa"
        Me.rbSMa.Size = New System.Drawing.Size(94, 17)
        Me.rbSMa.TabIndex = 15
        Me.rbSMa.Text = "Символ марк."
        Me.rbSMa.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnTraceBackColor)
        Me.GroupBox2.Controls.Add(Me.pbLine)
        Me.GroupBox2.Controls.Add(Me.btnLine)
        Me.GroupBox2.Controls.Add(Me.pbBG)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 135)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(124, 93)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Основные цвета"
        '
        'btnTraceBackColor
        '
        Me.btnTraceBackColor.Location = New System.Drawing.Point(8, 20)
        Me.btnTraceBackColor.Name = "btnTraceBackColor"
        Me.btnTraceBackColor.Size = New System.Drawing.Size(81, 26)
        Me.btnTraceBackColor.TabIndex = 11
        Me.btnTraceBackColor.Text = "Сохр. как дефолт"
        Me.btnTraceBackColor.UseVisualStyleBackColor = True
        '
        'pbLine
        '
        Me.pbLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbLine.Location = New System.Drawing.Point(95, 58)
        Me.pbLine.Name = "pbLine"
        Me.pbLine.Size = New System.Drawing.Size(14, 14)
        Me.pbLine.TabIndex = 9
        Me.pbLine.TabStop = False
        '
        'btnLine
        '
        Me.btnLine.Location = New System.Drawing.Point(8, 52)
        Me.btnLine.Name = "btnLine"
        Me.btnLine.Size = New System.Drawing.Size(81, 27)
        Me.btnLine.TabIndex = 8
        Me.btnLine.Text = "По-умолчанию"
        Me.btnLine.UseVisualStyleBackColor = True
        '
        'pbBG
        '
        Me.pbBG.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbBG.Location = New System.Drawing.Point(95, 26)
        Me.pbBG.Name = "pbBG"
        Me.pbBG.Size = New System.Drawing.Size(14, 14)
        Me.pbBG.TabIndex = 7
        Me.pbBG.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnView3)
        Me.GroupBox1.Controls.Add(Me.btnView2)
        Me.GroupBox1.Controls.Add(Me.btnView1)
        Me.GroupBox1.Controls.Add(Me.PictureBox3)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(29, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(91, 123)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Режим отображения"
        '
        'btnView3
        '
        Me.btnView3.AutoSize = True
        Me.btnView3.Location = New System.Drawing.Point(6, 93)
        Me.btnView3.Name = "btnView3"
        Me.btnView3.Size = New System.Drawing.Size(14, 13)
        Me.btnView3.TabIndex = 5
        Me.btnView3.TabStop = True
        Me.btnView3.UseVisualStyleBackColor = True
        '
        'btnView2
        '
        Me.btnView2.AutoSize = True
        Me.btnView2.Location = New System.Drawing.Point(6, 58)
        Me.btnView2.Name = "btnView2"
        Me.btnView2.Size = New System.Drawing.Size(14, 13)
        Me.btnView2.TabIndex = 4
        Me.btnView2.TabStop = True
        Me.btnView2.UseVisualStyleBackColor = True
        '
        'btnView1
        '
        Me.btnView1.AutoSize = True
        Me.btnView1.Location = New System.Drawing.Point(6, 23)
        Me.btnView1.Name = "btnView1"
        Me.btnView1.Size = New System.Drawing.Size(14, 13)
        Me.btnView1.TabIndex = 3
        Me.btnView1.TabStop = True
        Me.btnView1.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(App.ImageResources.Wiggle_view, System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(22, 88)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(App.ImageResources.Ascan_off, System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(22, 53)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(App.ImageResources.Ascan_on, System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(22, 17)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(41, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ProjectSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(390, 457)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProjectSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ProjectSettings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox20.ResumeLayout(False)
        CType(Me.pal5P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.picWWW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbW_l, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbW_b, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.pbMarker_color, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.pbLine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbBG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txtW_Separation As TextBox
    Friend WithEvents picWWW As PictureBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtW_Ampl As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnBackWiggColor As Button
    Friend WithEvents pbW_l As PictureBox
    Friend WithEvents pbW_b As PictureBox
    Friend WithEvents btnWl As Button
    Friend WithEvents GroupBox11 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents txtPr As TextBox
    Friend WithEvents cmbChop As ComboBox
    Friend WithEvents GroupBox10 As GroupBox
    Friend WithEvents cmbMC As ComboBox
    Friend WithEvents pbMarker_color As PictureBox
    Friend WithEvents btMC As Button
    Friend WithEvents rbSMa As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnTraceBackColor As Button
    Friend WithEvents pbLine As PictureBox
    Friend WithEvents btnLine As Button
    Friend WithEvents pbBG As PictureBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents btnView3 As RadioButton
    Friend WithEvents btnView2 As RadioButton
    Friend WithEvents btnView1 As RadioButton
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents PictureBox10 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Button5 As Button
    Friend WithEvents PictureBox11 As PictureBox
    Friend WithEvents PictureBox12 As PictureBox
    Friend WithEvents Button6 As Button
    Friend WithEvents GroupBox8 As GroupBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Button7 As Button
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents Button2 As Button
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Button3 As Button
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents Button4 As Button
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents PictureBox7 As PictureBox
    Friend WithEvents PictureBox8 As PictureBox
    Friend WithEvents PictureBox9 As PictureBox
    Friend WithEvents Button8 As Button
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents GroupBox9 As GroupBox
    Friend WithEvents chRev As CheckBox
    Friend WithEvents chVR As CheckBox
    Friend WithEvents chSGr As CheckBox
    Friend WithEvents GroupBox13 As GroupBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txtEnd As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents txtStart As TextBox
    Friend WithEvents rbSamp As RadioButton
    Friend WithEvents rbTime As RadioButton
    Friend WithEvents GroupBox12 As GroupBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents rbDist As RadioButton
    Friend WithEvents rbTraces As RadioButton
    Friend WithEvents Button9 As Button
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents GroupBox14 As GroupBox
    Friend WithEvents pal5P As PictureBox
    Friend WithEvents btnLoad As Button
    Friend WithEvents btnRestore As Button
    Friend WithEvents GroupBox15 As GroupBox
    Friend WithEvents G_Show As CheckBox
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents GroupBox16 As GroupBox
    Friend WithEvents R_show As CheckBox
    Friend WithEvents cmbR_mode As ComboBox
    Friend WithEvents GroupBox17 As GroupBox
    Friend WithEvents L_show As CheckBox
    Friend WithEvents cmbL_mode As ComboBox
    Friend WithEvents GroupBox18 As GroupBox
    Friend WithEvents ShowLeb As CheckBox
    Friend WithEvents cmbMetrik As ComboBox
    Friend WithEvents PictureBox14 As PictureBox
    Friend WithEvents btnChangeColor As Button
    Friend WithEvents cmbImperial As ComboBox
    Friend WithEvents cmbUnits As ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents GroupBox19 As GroupBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents Label16 As Label
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents Label17 As Label
    Friend WithEvents GroupBox20 As GroupBox
End Class
End Namespace
