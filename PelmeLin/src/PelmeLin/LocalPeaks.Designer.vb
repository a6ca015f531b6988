Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocalPeaks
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
        Me.cmbTr = New System.Windows.Forms.ComboBox()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.lblFName = New System.Windows.Forms.Label()
        Me.PrBar = New System.Windows.Forms.ProgressBar()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtW = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtInt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtEnd = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtStart = New System.Windows.Forms.TextBox()
        Me.rbSamp = New System.Windows.Forms.RadioButton()
        Me.rbTime = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbChop = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbTr
        '
        Me.cmbTr.FormattingEnabled = True
        Me.cmbTr.Items.AddRange(New Object() {"1", "5", "10", "20", "30", "40"})
        Me.cmbTr.Location = New System.Drawing.Point(10, 117)
        Me.cmbTr.Name = "cmbTr"
        Me.cmbTr.Size = New System.Drawing.Size(54, 21)
        Me.cmbTr.TabIndex = 4
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(181, 209)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 23)
        Me.Cancel_Button.TabIndex = 18
        Me.Cancel_Button.Tag = "089"
        Me.Cancel_Button.Text = "Скасувати"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(96, 209)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(80, 23)
        Me.OK_Button.TabIndex = 17
        Me.OK_Button.Tag = "009"
        Me.OK_Button.Text = "Ок"
        '
        'lblFName
        '
        Me.lblFName.AutoSize = True
        Me.lblFName.Location = New System.Drawing.Point(19, 11)
        Me.lblFName.Name = "lblFName"
        Me.lblFName.Size = New System.Drawing.Size(15, 13)
        Me.lblFName.TabIndex = 16
        Me.lblFName.Text = "_"
        '
        'PrBar
        '
        Me.PrBar.Location = New System.Drawing.Point(12, 189)
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(249, 14)
        Me.PrBar.TabIndex = 15
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbTr)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtW)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtInt)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(152, 28)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(109, 155)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 101)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Tag = "785"
        Me.Label4.Text = "Тр.шт (Sc)"
        '
        'txtW
        '
        Me.txtW.Location = New System.Drawing.Point(10, 78)
        Me.txtW.Name = "txtW"
        Me.txtW.Size = New System.Drawing.Size(56, 20)
        Me.txtW.TabIndex = 3
        Me.txtW.Text = "10"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Tag = "786"
        Me.Label3.Text = "Ширина(Sc)"
        '
        'txtInt
        '
        Me.txtInt.Location = New System.Drawing.Point(10, 32)
        Me.txtInt.Name = "txtInt"
        Me.txtInt.Size = New System.Drawing.Size(56, 20)
        Me.txtInt.TabIndex = 1
        Me.txtInt.Text = "10"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Tag = "787"
        Me.Label2.Text = "Інтервал(Sc)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.txtEnd)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtStart)
        Me.GroupBox1.Controls.Add(Me.rbSamp)
        Me.GroupBox1.Controls.Add(Me.rbTime)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cmbChop)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 27)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(135, 156)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(54, 62)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(26, 13)
        Me.Label12.TabIndex = 15
        Me.Label12.Tag = "788"
        Me.Label12.Text = "por."
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(57, 79)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(36, 20)
        Me.txtEnd.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 62)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Tag = "731"
        Me.Label11.Text = "З:_"
        '
        'txtStart
        '
        Me.txtStart.BackColor = System.Drawing.SystemColors.Window
        Me.txtStart.Location = New System.Drawing.Point(10, 79)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(36, 20)
        Me.txtStart.TabIndex = 12
        '
        'rbSamp
        '
        Me.rbSamp.AutoSize = True
        Me.rbSamp.Checked = True
        Me.rbSamp.Location = New System.Drawing.Point(10, 105)
        Me.rbSamp.Name = "rbSamp"
        Me.rbSamp.Size = New System.Drawing.Size(65, 17)
        Me.rbSamp.TabIndex = 11
        Me.rbSamp.TabStop = True
        Me.rbSamp.Tag = "789"
        Me.rbSamp.Text = "sample"
        Me.rbSamp.UseVisualStyleBackColor = True
        '
        'rbTime
        '
        Me.rbTime.AutoSize = True
        Me.rbTime.Location = New System.Drawing.Point(10, 128)
        Me.rbTime.Name = "rbTime"
        Me.rbTime.Size = New System.Drawing.Size(68, 17)
        Me.rbTime.TabIndex = 10
        Me.rbTime.Tag = "790"
        Me.rbTime.Text = "time (Sc)"
        Me.rbTime.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "791"
        Me.Label1.Text = "Роздїл"
        '
        'cmbChop
        '
        Me.cmbChop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbChop.FormattingEnabled = True
        Me.cmbChop.Items.AddRange(New Object() {"Макс.", "Мін.", "Амп."})
        Me.cmbChop.Location = New System.Drawing.Point(10, 32)
        Me.cmbChop.Name = "cmbChop"
        Me.cmbChop.Size = New System.Drawing.Size(106, 21)
        Me.cmbChop.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Location = New System.Drawing.Point(11, 209)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 23)
        Me.Button1.TabIndex = 19
        Me.Button1.Tag = "309"
        Me.Button1.Text = "Апарат"
        '
        'LocalPeaks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(273, 242)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lblFName)
        Me.Controls.Add(Me.PrBar)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LocalPeaks"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Локальні макс.мін"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbTr As System.Windows.Forms.ComboBox
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents lblFName As System.Windows.Forms.Label
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtW As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtInt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents rbSamp As System.Windows.Forms.RadioButton
    Friend WithEvents rbTime As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbChop As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
End Namespace
