Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Normal
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Normal))
        Me.lblFname = New System.Windows.Forms.Label
        Me.PrBar = New System.Windows.Forms.ProgressBar
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblMarkAm = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblMedian = New System.Windows.Forms.Label
        Me.lblOldMM = New System.Windows.Forms.Label
        Me.lblLastM = New System.Windows.Forms.Label
        Me.lblFirstM = New System.Windows.Forms.Label
        Me.lblStLat = New System.Windows.Forms.Label
        Me.lblStLon = New System.Windows.Forms.Label
        Me.lblEndLat = New System.Windows.Forms.Label
        Me.lblEndLon = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.txtMM = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtTr_u = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblPath = New System.Windows.Forms.Label
        Me.lblMinV = New System.Windows.Forms.Label
        Me.info = New System.Windows.Forms.Label
        Me.lblMulSamp = New System.Windows.Forms.Label
        Me.lblNewScan_Unit = New System.Windows.Forms.Label
        Me.lblScan_Unit = New System.Windows.Forms.Label
        Me.lblAmountMarkers = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFname
        '
        Me.lblFname.AutoSize = True
        Me.lblFname.Location = New System.Drawing.Point(12, 10)
        Me.lblFname.Name = "lblFname"
        Me.lblFname.Size = New System.Drawing.Size(22, 13)
        Me.lblFname.TabIndex = 8
        Me.lblFname.Text = "..."
        '
        'PrBar
        '
        Me.PrBar.Location = New System.Drawing.Point(12, 168)
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(134, 12)
        Me.PrBar.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 411)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "..."
        '
        'lblMarkAm
        '
        Me.lblMarkAm.AutoSize = True
        Me.lblMarkAm.Location = New System.Drawing.Point(12, 437)
        Me.lblMarkAm.Name = "lblMarkAm"
        Me.lblMarkAm.Size = New System.Drawing.Size(13, 13)
        Me.lblMarkAm.TabIndex = 17
        Me.lblMarkAm.Text = "..."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(263, 316)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "..."
        '
        'lblMedian
        '
        Me.lblMedian.AutoSize = True
        Me.lblMedian.Location = New System.Drawing.Point(25, 360)
        Me.lblMedian.Name = "lblMedian"
        Me.lblMedian.Size = New System.Drawing.Size(25, 13)
        Me.lblMedian.TabIndex = 19
        Me.lblMedian.Text = "..."
        Me.lblMedian.Visible = False
        '
        'lblOldMM
        '
        Me.lblOldMM.AutoSize = True
        Me.lblOldMM.Location = New System.Drawing.Point(453, 165)
        Me.lblOldMM.Name = "lblOldMM"
        Me.lblOldMM.Size = New System.Drawing.Size(13, 13)
        Me.lblOldMM.TabIndex = 20
        Me.lblOldMM.Text = "..."
        '
        'lblLastM
        '
        Me.lblLastM.AutoSize = True
        Me.lblLastM.Location = New System.Drawing.Point(442, 128)
        Me.lblLastM.Name = "lblLastM"
        Me.lblLastM.Size = New System.Drawing.Size(13, 13)
        Me.lblLastM.TabIndex = 21
        Me.lblLastM.Text = "..."
        '
        'lblFirstM
        '
        Me.lblFirstM.AutoSize = True
        Me.lblFirstM.Location = New System.Drawing.Point(442, 105)
        Me.lblFirstM.Name = "lblFirstM"
        Me.lblFirstM.Size = New System.Drawing.Size(13, 13)
        Me.lblFirstM.TabIndex = 23
        Me.lblFirstM.Text = "..."
        '
        'lblStLat
        '
        Me.lblStLat.AutoSize = True
        Me.lblStLat.Location = New System.Drawing.Point(11, 347)
        Me.lblStLat.Name = "lblStLat"
        Me.lblStLat.Size = New System.Drawing.Size(13, 13)
        Me.lblStLat.TabIndex = 24
        Me.lblStLat.Text = "..."
        '
        'lblStLon
        '
        Me.lblStLon.AutoSize = True
        Me.lblStLon.Location = New System.Drawing.Point(24, 360)
        Me.lblStLon.Name = "lblStLon"
        Me.lblStLon.Size = New System.Drawing.Size(13, 13)
        Me.lblStLon.TabIndex = 25
        Me.lblStLon.Text = "..."
        '
        'lblEndLat
        '
        Me.lblEndLat.AutoSize = True
        Me.lblEndLat.Location = New System.Drawing.Point(11, 360)
        Me.lblEndLat.Name = "lblEndLat"
        Me.lblEndLat.Size = New System.Drawing.Size(13, 13)
        Me.lblEndLat.TabIndex = 26
        Me.lblEndLat.Text = "..."
        '
        'lblEndLon
        '
        Me.lblEndLon.AutoSize = True
        Me.lblEndLon.Location = New System.Drawing.Point(6, 360)
        Me.lblEndLon.Name = "lblEndLon"
        Me.lblEndLon.Size = New System.Drawing.Size(13, 13)
        Me.lblEndLon.TabIndex = 27
        Me.lblEndLon.Text = "..."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(54, 397)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Label5"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(115, 437)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Label6"
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.txtMM)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtTr_u)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 26)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(134, 136)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(30, 99)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(77, 23)
        Me.Button3.TabIndex = 51
        Me.Button3.Tag = "12841_BackAudio1"
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'txtMM
        '
        Me.txtMM.Location = New System.Drawing.Point(30, 73)
        Me.txtMM.Name = "txtMM"
        Me.txtMM.Size = New System.Drawing.Size(77, 20)
        Me.txtMM.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(30, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Tag = "16216_LabelText"
        Me.Label2.Text = "CM"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Tag = "12434_LabelText"
        Me.Label1.Text = "CM"
        '
        'txtTr_u
        '
        Me.txtTr_u.Location = New System.Drawing.Point(30, 32)
        Me.txtTr_u.Name = "txtTr_u"
        Me.txtTr_u.Size = New System.Drawing.Size(77, 20)
        Me.txtTr_u.TabIndex = 18
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(390, 170)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(91, 23)
        Me.Button2.TabIndex = 17
        Me.Button2.Tag = "12841_BackAudio1"
        Me.Button2.Text = "CM"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(40, 435)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Label7"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(147, 366)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 41
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 248)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(19, 13)
        Me.Label8.TabIndex = 42
        Me.Label8.Tag = "23117_LabelText"
        Me.Label8.Text = "CM"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label8.Visible = False
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(70, 503)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(39, 13)
        Me.lblPath.TabIndex = 43
        Me.lblPath.Text = "Label7"
        '
        'lblMinV
        '
        Me.lblMinV.AutoSize = True
        Me.lblMinV.Location = New System.Drawing.Point(21, 306)
        Me.lblMinV.Name = "lblMinV"
        Me.lblMinV.Size = New System.Drawing.Size(13, 13)
        Me.lblMinV.TabIndex = 44
        Me.lblMinV.Text = "..."
        '
        'info
        '
        Me.info.AutoSize = True
        Me.info.Location = New System.Drawing.Point(12, 205)
        Me.info.Name = "info"
        Me.info.Size = New System.Drawing.Size(0, 13)
        Me.info.TabIndex = 45
        '
        'lblMulSamp
        '
        Me.lblMulSamp.AutoSize = True
        Me.lblMulSamp.Location = New System.Drawing.Point(167, 481)
        Me.lblMulSamp.Name = "lblMulSamp"
        Me.lblMulSamp.Size = New System.Drawing.Size(39, 13)
        Me.lblMulSamp.TabIndex = 47
        Me.lblMulSamp.Text = "Label7"
        '
        'lblNewScan_Unit
        '
        Me.lblNewScan_Unit.AutoSize = True
        Me.lblNewScan_Unit.Location = New System.Drawing.Point(378, 482)
        Me.lblNewScan_Unit.Name = "lblNewScan_Unit"
        Me.lblNewScan_Unit.Size = New System.Drawing.Size(13, 13)
        Me.lblNewScan_Unit.TabIndex = 48
        Me.lblNewScan_Unit.Text = "..."
        '
        'lblScan_Unit
        '
        Me.lblScan_Unit.AutoSize = True
        Me.lblScan_Unit.Location = New System.Drawing.Point(378, 450)
        Me.lblScan_Unit.Name = "lblScan_Unit"
        Me.lblScan_Unit.Size = New System.Drawing.Size(13, 13)
        Me.lblScan_Unit.TabIndex = 49
        Me.lblScan_Unit.Text = "..."
        '
        'lblAmountMarkers
        '
        Me.lblAmountMarkers.AutoSize = True
        Me.lblAmountMarkers.Location = New System.Drawing.Point(442, 82)
        Me.lblAmountMarkers.Name = "lblAmountMarkers"
        Me.lblAmountMarkers.Size = New System.Drawing.Size(39, 13)
        Me.lblAmountMarkers.TabIndex = 50
        Me.lblAmountMarkers.Text = "Label7"
        '
        'Normal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(162, 206)
        Me.Controls.Add(Me.lblAmountMarkers)
        Me.Controls.Add(Me.lblScan_Unit)
        Me.Controls.Add(Me.lblNewScan_Unit)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lblMulSamp)
        Me.Controls.Add(Me.info)
        Me.Controls.Add(Me.lblMinV)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblEndLon)
        Me.Controls.Add(Me.lblEndLat)
        Me.Controls.Add(Me.lblStLon)
        Me.Controls.Add(Me.lblStLat)
        Me.Controls.Add(Me.lblFirstM)
        Me.Controls.Add(Me.lblLastM)
        Me.Controls.Add(Me.lblOldMM)
        Me.Controls.Add(Me.lblMedian)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblMarkAm)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PrBar)
        Me.Controls.Add(Me.lblFname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Normal"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFname As System.Windows.Forms.Label
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblMarkAm As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMedian As System.Windows.Forms.Label
    Friend WithEvents lblOldMM As System.Windows.Forms.Label
    Friend WithEvents lblLastM As System.Windows.Forms.Label
    Friend WithEvents lblFirstM As System.Windows.Forms.Label
    Friend WithEvents lblStLat As System.Windows.Forms.Label
    Friend WithEvents lblStLon As System.Windows.Forms.Label
    Friend WithEvents lblEndLat As System.Windows.Forms.Label
    Friend WithEvents lblEndLon As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMM As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTr_u As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents lblMinV As System.Windows.Forms.Label
    Friend WithEvents info As System.Windows.Forms.Label
    Friend WithEvents lblMulSamp As System.Windows.Forms.Label
    Friend WithEvents lblNewScan_Unit As System.Windows.Forms.Label
    Friend WithEvents lblScan_Unit As System.Windows.Forms.Label
    Friend WithEvents lblAmountMarkers As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
End Namespace
