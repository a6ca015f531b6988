Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgFFT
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgFFT))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lblX = New System.Windows.Forms.Label()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.picFFT = New System.Windows.Forms.PictureBox()
        Me.picGRuller = New System.Windows.Forms.PictureBox()
        Me.picVRuller = New System.Windows.Forms.PictureBox()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMHZ = New System.Windows.Forms.Label()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.lblPRINT = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.SF = New System.Windows.Forms.SaveFileDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblFreq = New System.Windows.Forms.Label()
        CType(Me.picFFT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picGRuller, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picVRuller, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(59, 347)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(50, 25)
        Me.Button1.TabIndex = 7
        Me.Button1.Tag = "65662"
        Me.Button1.Text = "Zoom +"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(127, 347)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(50, 25)
        Me.Button2.TabIndex = 8
        Me.Button2.Tag = "65640"
        Me.Button2.Text = "Zoom -"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(399, 347)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(68, 25)
        Me.OK_Button.TabIndex = 26
        Me.OK_Button.Tag = "16436"
        Me.OK_Button.Text = "오류파"
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblX.Location = New System.Drawing.Point(658, 35)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(39, 13)
        Me.lblX.TabIndex = 27
        Me.lblX.Text = "Label1"
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(325, 347)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(68, 25)
        Me.btnPrint.TabIndex = 29
        Me.btnPrint.Tag = "35168"
        Me.btnPrint.Text = "인쇄"
        '
        'picFFT
        '
        Me.picFFT.BackColor = System.Drawing.Color.White
        Me.picFFT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFFT.Location = New System.Drawing.Point(59, 24)
        Me.picFFT.Name = "picFFT"
        Me.picFFT.Size = New System.Drawing.Size(428, 264)
        Me.picFFT.TabIndex = 1
        Me.picFFT.TabStop = False
        '
        'picGRuller
        '
        Me.picGRuller.BackColor = System.Drawing.Color.Transparent
        Me.picGRuller.Location = New System.Drawing.Point(59, 286)
        Me.picGRuller.Name = "picGRuller"
        Me.picGRuller.Size = New System.Drawing.Size(428, 25)
        Me.picGRuller.TabIndex = 2
        Me.picGRuller.TabStop = False
        '
        'picVRuller
        '
        Me.picVRuller.BackColor = System.Drawing.Color.Transparent
        Me.picVRuller.Location = New System.Drawing.Point(25, 24)
        Me.picVRuller.Name = "picVRuller"
        Me.picVRuller.Size = New System.Drawing.Size(33, 285)
        Me.picVRuller.TabIndex = 3
        Me.picVRuller.TabStop = False
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(56, 8)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(39, 13)
        Me.lblMax.TabIndex = 20
        Me.lblMax.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 311)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 28
        '
        'lblMHZ
        '
        Me.lblMHZ.AutoSize = True
        Me.lblMHZ.Location = New System.Drawing.Point(241, 326)
        Me.lblMHZ.Name = "lblMHZ"
        Me.lblMHZ.Size = New System.Drawing.Size(19, 13)
        Me.lblMHZ.TabIndex = 30
        Me.lblMHZ.Tag = "17886"
        Me.lblMHZ.Text = "인쇄"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'lblPRINT
        '
        Me.lblPRINT.AutoSize = True
        Me.lblPRINT.Location = New System.Drawing.Point(12, 383)
        Me.lblPRINT.Name = "lblPRINT"
        Me.lblPRINT.Size = New System.Drawing.Size(39, 13)
        Me.lblPRINT.TabIndex = 31
        Me.lblPRINT.Text = "Label1"
        Me.lblPRINT.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(236, 347)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(83, 25)
        Me.Button3.TabIndex = 32
        Me.Button3.Tag = "35274"
        Me.Button3.Text = "데이타"
        '
        'Timer1
        '
        Me.Timer1.Interval = 300
        '
        'lblFreq
        '
        Me.lblFreq.AutoSize = True
        Me.lblFreq.Location = New System.Drawing.Point(480, 8)
        Me.lblFreq.Name = "lblFreq"
        Me.lblFreq.Size = New System.Drawing.Size(0, 13)
        Me.lblFreq.TabIndex = 33
        Me.lblFreq.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dlgFFT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(492, 380)
        Me.Controls.Add(Me.lblFreq)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.lblPRINT)
        Me.Controls.Add(Me.lblMHZ)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblX)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.picVRuller)
        Me.Controls.Add(Me.picGRuller)
        Me.Controls.Add(Me.picFFT)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgFFT"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.picFFT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picGRuller, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picVRuller, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents picFFT As System.Windows.Forms.PictureBox
    Friend WithEvents picGRuller As System.Windows.Forms.PictureBox
    Friend WithEvents picVRuller As System.Windows.Forms.PictureBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblMHZ As System.Windows.Forms.Label
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents lblPRINT As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents SF As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblFreq As System.Windows.Forms.Label

End Class
End Namespace
