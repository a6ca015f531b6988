Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportGPS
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportGPS))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.OpF = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optFirstM = New System.Windows.Forms.RadioButton()
        Me.optTrac = New System.Windows.Forms.RadioButton()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.optEach = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lblSat1 = New System.Windows.Forms.Label()
        Me.lblSat = New System.Windows.Forms.Label()
        Me.txtScSek = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtGPSUp = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(215, 313)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "<Cancel>"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Enabled = False
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(95, 28)
        Me.Button1.TabIndex = 39
        Me.Button1.Tag = ""
        Me.Button1.Text = "Select file ..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'OpF
        '
        Me.OpF.FileName = "OpenFileDialog1"
        Me.OpF.Filter = "GPS-Data|*.gps"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optFirstM)
        Me.GroupBox2.Controls.Add(Me.optTrac)
        Me.GroupBox2.Controls.Add(Me.pb)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 180)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(351, 104)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = ""
        Me.GroupBox2.Text = "GPS positions  and Map coordinates"
        '
        'optFirstM
        '
        Me.optFirstM.AutoSize = True
        Me.optFirstM.Location = New System.Drawing.Point(13, 49)
        Me.optFirstM.Name = "optFirstM"
        Me.optFirstM.Size = New System.Drawing.Size(319, 17)
        Me.optFirstM.TabIndex = 1
        Me.optFirstM.Tag = "Use the first position GPS as start of measurement."
        Me.optFirstM.Text = "Overwrite map coordinates with the first position of each grid line"
        Me.optFirstM.UseVisualStyleBackColor = True
        '
        'optTrac
        '
        Me.optTrac.AutoSize = True
        Me.optTrac.Checked = True
        Me.optTrac.Location = New System.Drawing.Point(13, 26)
        Me.optTrac.Name = "optTrac"
        Me.optTrac.Size = New System.Drawing.Size(159, 17)
        Me.optTrac.TabIndex = 0
        Me.optTrac.TabStop = True
        Me.optTrac.Tag = "All points of measurement (the Map Coordinates)  will be connected with GPS coordi" & _
    "nates"
        Me.optTrac.Text = "Connect Map with GPS by distance"
        Me.optTrac.UseVisualStyleBackColor = True
        '
        'pb
        '
        Me.pb.Location = New System.Drawing.Point(10, 79)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(322, 14)
        Me.pb.TabIndex = 3
        '
        'optEach
        '
        Me.optEach.AutoSize = True
        Me.optEach.Location = New System.Drawing.Point(30, 359)
        Me.optEach.Name = "optEach"
        Me.optEach.Size = New System.Drawing.Size(159, 17)
        Me.optEach.TabIndex = 3
        Me.optEach.Tag = "With this option files with Large GPS-Track can not to be processed fully!"
        Me.optEach.Text = "Connect Map with GPS ever GPS"
        Me.optEach.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(30, 371)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(136, 17)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Tag = "With this option files with  Large GPS-Track can not to be processed!"
        Me.RadioButton3.Text = "Actualise Map ever GPS"
        Me.RadioButton3.UseVisualStyleBackColor = True
        Me.RadioButton3.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 200
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 295)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 4
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lblSat1)
        Me.GroupBox3.Controls.Add(Me.lblSat)
        Me.GroupBox3.Controls.Add(Me.txtScSek)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.txtGPSUp)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 50)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(351, 120)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "General"
        '
        'lblSat1
        '
        Me.lblSat1.AutoSize = True
        Me.lblSat1.Location = New System.Drawing.Point(7, 98)
        Me.lblSat1.Name = "lblSat1"
        Me.lblSat1.Size = New System.Drawing.Size(41, 13)
        Me.lblSat1.TabIndex = 5
        Me.lblSat1.Text = "Label1"
        Me.lblSat1.Visible = False
        '
        'lblSat
        '
        Me.lblSat.AutoSize = True
        Me.lblSat.Location = New System.Drawing.Point(7, 72)
        Me.lblSat.Name = "lblSat"
        Me.lblSat.Size = New System.Drawing.Size(83, 13)
        Me.lblSat.TabIndex = 4
        Me.lblSat.Text = "Satellite count = "
        '
        'txtScSek
        '
        Me.txtScSek.Location = New System.Drawing.Point(128, 43)
        Me.txtScSek.Name = "txtScSek"
        Me.txtScSek.Size = New System.Drawing.Size(45, 20)
        Me.txtScSek.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(114, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Measuring time / sec. ="
        '
        'txtGPSUp
        '
        Me.txtGPSUp.Location = New System.Drawing.Point(126, 19)
        Me.txtGPSUp.Name = "txtGPSUp"
        Me.txtGPSUp.Size = New System.Drawing.Size(46, 20)
        Me.txtGPSUp.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "GPS position update  = "
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 382)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Label5"
        '
        'ImportGPS
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(373, 354)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.optEach)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportGPS"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import GPS data"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents OpF As OpenFileDialog
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents optEach As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents optFirstM As RadioButton
    Friend WithEvents optTrac As RadioButton
    Friend WithEvents pb As ProgressBar
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents txtScSek As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtGPSUp As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents lblSat As Label
    Friend WithEvents lblSat1 As Label
    Friend WithEvents Label5 As Label
End Class
End Namespace
