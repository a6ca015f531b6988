Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewNew
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    Friend WithEvents lblScM As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewNew))
        Me.lblScM = New System.Windows.Forms.Label
        Me.txtEnd = New System.Windows.Forms.TextBox
        Me.txtStart = New System.Windows.Forms.TextBox
        Me.rbSamp = New System.Windows.Forms.RadioButton
        Me.rbTime = New System.Windows.Forms.RadioButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblTr = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbDist = New System.Windows.Forms.RadioButton
        Me.rbTraces = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.lblMt = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblScM
        '
        Me.lblScM.AutoSize = True
        Me.lblScM.Location = New System.Drawing.Point(267, 110)
        Me.lblScM.Name = "lblScM"
        Me.lblScM.Size = New System.Drawing.Size(45, 15)
        Me.lblScM.TabIndex = 22
        Me.lblScM.Text = ""
        '
        'txtEnd
        '
        Me.txtEnd.Location = New System.Drawing.Point(3, 92)
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New System.Drawing.Size(59, 21)
        Me.txtEnd.TabIndex = 8
        '
        'txtStart
        '
        Me.txtStart.BackColor = System.Drawing.SystemColors.Window
        Me.txtStart.Location = New System.Drawing.Point(3, 62)
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(59, 21)
        Me.txtStart.TabIndex = 6
        '
        'rbSamp
        '
        Me.rbSamp.AutoSize = True
        Me.rbSamp.Location = New System.Drawing.Point(3, 38)
        Me.rbSamp.Name = "rbSamp"
        Me.rbSamp.Size = New System.Drawing.Size(75, 19)
        Me.rbSamp.TabIndex = 5
        Me.rbSamp.Tag = "Pix"
        Me.rbSamp.Text = "Samples"
        Me.rbSamp.UseVisualStyleBackColor = True
        '
        'rbTime
        '
        Me.rbTime.AutoSize = True
        Me.rbTime.Checked = True
        Me.rbTime.Location = New System.Drawing.Point(3, 20)
        Me.rbTime.Name = "rbTime"
        Me.rbTime.Size = New System.Drawing.Size(78, 19)
        Me.rbTime.TabIndex = 4
        Me.rbTime.TabStop = True
        Me.rbTime.Tag = "ns"
        Me.rbTime.Text = "Time, ns"
        Me.rbTime.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(23, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 15)
        Me.Label11.TabIndex = 7
        Me.Label11.Tag = "Start Trace"
        Me.Label11.Text = "Start"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(21, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 15)
        Me.Label12.TabIndex = 9
        Me.Label12.Tag = "End Trace"
        Me.Label12.Text = "End"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTr
        '
        Me.lblTr.AutoSize = True
        Me.lblTr.Location = New System.Drawing.Point(264, 130)
        Me.lblTr.Name = "lblTr"
        Me.lblTr.Size = New System.Drawing.Size(45, 15)
        Me.lblTr.TabIndex = 21
        Me.lblTr.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtEnd)
        Me.GroupBox2.Controls.Add(Me.txtStart)
        Me.GroupBox2.Controls.Add(Me.rbSamp)
        Me.GroupBox2.Controls.Add(Me.rbTime)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 149)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(168, 125)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "Range Vertical"
        Me.GroupBox2.Text = "YRange in units"
        '
        'rbDist
        '
        Me.rbDist.AutoSize = True
        Me.rbDist.Location = New System.Drawing.Point(3, 42)
        Me.rbDist.Name = "rbDist"
        Me.rbDist.Size = New System.Drawing.Size(74, 19)
        Me.rbDist.TabIndex = 1
        Me.rbDist.Tag = "m"
        Me.rbDist.Text = "Meters"
        Me.rbDist.UseVisualStyleBackColor = True
        '
        'rbTraces
        '
        Me.rbTraces.AutoSize = True
        Me.rbTraces.Checked = True
        Me.rbTraces.Location = New System.Drawing.Point(3, 22)
        Me.rbTraces.Name = "rbTraces"
        Me.rbTraces.Size = New System.Drawing.Size(63, 19)
        Me.rbTraces.TabIndex = 0
        Me.rbTraces.TabStop = True
        Me.rbTraces.Tag = "m"
        Me.rbTraces.Text = "Traces"
        Me.rbTraces.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.rbDist)
        Me.GroupBox1.Controls.Add(Me.rbTraces)
        Me.GroupBox1.Controls.Add(Me.lblMt)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(168, 128)
        Me.GroupBox1.TabIndex = 19
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "Range Horizontal"
        Me.GroupBox1.Text = "XRange in units"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(3, 63)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(59, 21)
        Me.TextBox1.TabIndex = 4
        '
        'lblMt
        '
        Me.lblMt.AutoSize = True
        Me.lblMt.Location = New System.Drawing.Point(66, 68)
        Me.lblMt.Name = "lblMt"
        Me.lblMt.Size = New System.Drawing.Size(52, 15)
        Me.lblMt.TabIndex = 3
        Me.lblMt.Text = ">,"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 293)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 33)
        Me.TableLayoutPanel1.TabIndex = 18
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 27)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(88, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 27)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cansel"
        '
        'ViewNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(196, 330)
        Me.Controls.Add(Me.lblScM)
        Me.Controls.Add(Me.lblTr)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ViewNew"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents rbSamp As System.Windows.Forms.RadioButton
    Friend WithEvents rbTime As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblTr As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDist As System.Windows.Forms.RadioButton
    Friend WithEvents rbTraces As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lblMt As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button

End Class
End Namespace
