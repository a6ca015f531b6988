Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgTimeDist
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.txtUM = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDist = New System.Windows.Forms.TextBox()
        Me.PrBar = New System.Windows.Forms.ProgressBar()
        Me.lblFname = New System.Windows.Forms.Label()
        Me.SF = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.txtUM)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtDist)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 23)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(134, 136)
        Me.GroupBox1.TabIndex = 40
        Me.GroupBox1.TabStop = false
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(30, 99)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(77, 23)
        Me.Button3.TabIndex = 51
        Me.Button3.Tag = "OK"
        Me.Button3.Text = "OK"
        Me.Button3.UseVisualStyleBackColor = true
        '
        'txtUM
        '
        Me.txtUM.Location = New System.Drawing.Point(30, 73)
        Me.txtUM.Name = "txtUM"
        Me.txtUM.Size = New System.Drawing.Size(77, 20)
        Me.txtUM.TabIndex = 21
        Me.txtUM.Text = "0.1"
        Me.txtUM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(30, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(19, 13)
        Me.Label2.TabIndex = 20
        Me.Label2.Tag = "Impostare <name> tempo="
        Me.Label2.Text = "<>"
        '
        'Label1
        '
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(27, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 13)
        Me.Label1.TabIndex = 19
        Me.Label1.Tag = "Impostare <name> distanza="
        Me.Label1.Text = "<>"
        '
        'txtDist
        '
        Me.txtDist.Location = New System.Drawing.Point(30, 32)
        Me.txtDist.Name = "txtDist"
        Me.txtDist.Size = New System.Drawing.Size(77, 20)
        Me.txtDist.TabIndex = 18
        Me.txtDist.Text = "1.0"
        Me.txtDist.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'PrBar
        '
        Me.PrBar.Location = New System.Drawing.Point(12, 165)
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(134, 12)
        Me.PrBar.TabIndex = 39
        '
        'lblFname
        '
        Me.lblFname.AutoSize = true
        Me.lblFname.Location = New System.Drawing.Point(12, 7)
        Me.lblFname.Name = "lblFname"
        Me.lblFname.Size = New System.Drawing.Size(22, 13)
        Me.lblFname.TabIndex = 38
        Me.lblFname.Text = "???"
        '
        'dlgTimeDist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(158, 196)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PrBar)
        Me.Controls.Add(Me.lblFname)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "dlgTimeDist"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Impostare nuovo parametro di Distanza o Tempo"
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents txtUM As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDist As System.Windows.Forms.TextBox
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFname As System.Windows.Forms.Label
    Friend WithEvents SF As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
