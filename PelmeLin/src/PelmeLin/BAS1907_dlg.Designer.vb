Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BAS1907_dlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BAS1907_dlg))
        Me.selEncFile = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblPathGSF = New System.Windows.Forms.Label()
        Me.btnSelGSF = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OP_GSF = New System.Windows.Forms.OpenFileDialog()
        Me._lblID = New System.Windows.Forms.Label()
        Me.OP_Enc = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbForw = New System.Windows.Forms.RadioButton()
        Me.rbBack = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'selEncFile
        '
        Me.selEncFile.Location = New System.Drawing.Point(13, 147)
        Me.selEncFile.Name = "selEncFile"
        Me.selEncFile.Size = New System.Drawing.Size(195, 23)
        Me.selEncFile.TabIndex = 14
        Me.selEncFile.Text = "Select New Encoder File"
        Me.selEncFile.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Calibri", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(11, 123)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(202, 24)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Select Encoder File"
        '
        'lblPathGSF
        '
        Me.lblPathGSF.AutoSize = True
        Me.lblPathGSF.Location = New System.Drawing.Point(59, 334)
        Me.lblPathGSF.Name = "lblPathGSF"
        Me.lblPathGSF.Size = New System.Drawing.Size(39, 13)
        Me.lblPathGSF.TabIndex = 12
        Me.lblPathGSF.Text = "Label2"
        '
        'btnSelGSF
        '
        Me.btnSelGSF.Location = New System.Drawing.Point(15, 232)
        Me.btnSelGSF.Name = "btnSelGSF"
        Me.btnSelGSF.Size = New System.Drawing.Size(193, 23)
        Me.btnSelGSF.TabIndex = 11
        Me.btnSelGSF.Text = "Select Encoder File"
        Me.btnSelGSF.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Calibri", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 189)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(178, 24)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Enable after confirm"
        '
        'OP_GSF
        '
        Me.OP_GSF.Filter = "Binary Files|*.GSF"
        '
        '_lblID
        '
        Me._lblID.AutoSize = True
        Me._lblID.Location = New System.Drawing.Point(62, 356)
        Me._lblID.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._lblID.Name = "lblID"
        Me._lblID.Size = New System.Drawing.Size(39, 13)
        Me._lblID.TabIndex = 15
        Me._lblID.Text = "Label2"
        '
        'OP_Enc
        '
        Me.OP_Enc.Filter = "Binary Files|*.Enc"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbForw)
        Me.GroupBox1.Controls.Add(Me.rbBack)
        Me.GroupBox1.Font = New System.Drawing.Font("Calibri", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(213, 110)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Фазы:"
        '
        'rbForw
        '
        Me.rbForw.AutoSize = True
        Me.rbForw.Checked = True
        Me.rbForw.Font = New System.Drawing.Font("Calibri", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbForw.Location = New System.Drawing.Point(5, 59)
        Me.rbForw.Margin = New System.Windows.Forms.Padding(2)
        Me.rbForw.Name = "rbForw"
        Me.rbForw.Size = New System.Drawing.Size(98, 28)
        Me.rbForw.TabIndex = 2
        Me.rbForw.TabStop = True
        Me.rbForw.Text = "вперед"
        Me.rbForw.UseVisualStyleBackColor = True
        '
        'rbBack
        '
        Me.rbBack.AutoSize = True
        Me.rbBack.Font = New System.Drawing.Font("Calibri", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbBack.Location = New System.Drawing.Point(5, 32)
        Me.rbBack.Margin = New System.Windows.Forms.Padding(2)
        Me.rbBack.Name = "rbBack"
        Me.rbBack.Size = New System.Drawing.Size(110, 28)
        Me.rbBack.TabIndex = 1
        Me.rbBack.Text = "назад"
        Me.rbBack.UseVisualStyleBackColor = True
        '
        'BAS1907_dlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(231, 276)
        Me.Controls.Add(Me.selEncFile)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblPathGSF)
        Me.Controls.Add(Me.btnSelGSF)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._lblID)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BAS1907_dlg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ГСФ > GPR Soft"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents selEncFile As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents lblPathGSF As Label
    Friend WithEvents btnSelGSF As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents OP_GSF As OpenFileDialog
    Friend WithEvents _lblID As Label
    Friend WithEvents OP_Enc As OpenFileDialog
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents rbForw As RadioButton
    Friend WithEvents rbBack As RadioButton
End Class
End Namespace
