Namespace PelmeLin
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class PrintB
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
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
        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintB))
            Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.TextBox3 = New System.Windows.Forms.TextBox()
            Me.Label4 = New System.Windows.Forms.Label()
            Me.TextBox4 = New System.Windows.Forms.TextBox()
            Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
            Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
            Me.btnPrint = New System.Windows.Forms.Button()
            Me.lblHeader = New System.Windows.Forms.Label()
            Me.lblLabel = New System.Windows.Forms.Label()
            Me.Button1 = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'PrintDialog1
            '
            Me.PrintDialog1.UseEXDialog = True
            '
            'Label3
            '
            Me.Label3.AutoSize = True
            Me.Label3.Font = New System.Drawing.Font(StringTable.DecodeString(3078), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label3.Location = New System.Drawing.Point(16, 8)
            Me.Label3.Name = StringTable.DecodeString(3351)
            Me.Label3.Size = New System.Drawing.Size(56, 15)
            Me.Label3.TabIndex = 3
            Me.Label3.Tag = ""
            Me.Label3.Text = StringTable.DecodeString(61412)
            '
            'TextBox3
            '
            Me.TextBox3.Location = New System.Drawing.Point(12, 26)
            Me.TextBox3.Name = StringTable.DecodeString(58037)
            Me.TextBox3.Size = New System.Drawing.Size(289, 20)
            Me.TextBox3.TabIndex = 4
            '
            'Label4
            '
            Me.Label4.AutoSize = True
            Me.Label4.Font = New System.Drawing.Font(StringTable.DecodeString(3078), 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label4.Location = New System.Drawing.Point(16, 49)
            Me.Label4.Name = StringTable.DecodeString(3314)
            Me.Label4.Size = New System.Drawing.Size(45, 15)
            Me.Label4.TabIndex = 5
            Me.Label4.Tag = StringTable.DecodeString(61382)
            Me.Label4.Text = StringTable.DecodeString(61397)
            '
            'TextBox4
            '
            Me.TextBox4.Location = New System.Drawing.Point(12, 67)
            Me.TextBox4.Name = StringTable.DecodeString(13163)
            Me.TextBox4.Size = New System.Drawing.Size(289, 20)
            Me.TextBox4.TabIndex = 6
            '
            'PrintPreviewDialog1
            '
            Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
            Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
            Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
            Me.PrintPreviewDialog1.Enabled = True
            Me.PrintPreviewDialog1.Icon = CType(resources.GetObject(StringTable.DecodeString(63033)), System.Drawing.Icon)
            Me.PrintPreviewDialog1.Name = StringTable.DecodeString(63082)
            Me.PrintPreviewDialog1.Visible = False
            '
            'btnPrint
            '
            Me.btnPrint.Location = New System.Drawing.Point(117, 93)
            Me.btnPrint.Name = StringTable.DecodeString(63121)
            Me.btnPrint.Size = New System.Drawing.Size(88, 23)
            Me.btnPrint.TabIndex = 13
            Me.btnPrint.Tag = StringTable.DecodeString(63138)
            Me.btnPrint.Text = StringTable.DecodeString(63153)
            Me.btnPrint.UseVisualStyleBackColor = True
            '
            'lblHeader
            '
            Me.lblHeader.AutoSize = True
            Me.lblHeader.Font = New System.Drawing.Font(StringTable.DecodeString(3078), 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblHeader.Location = New System.Drawing.Point(31, 162)
            Me.lblHeader.Name = StringTable.DecodeString(63164)
            Me.lblHeader.Size = New System.Drawing.Size(56, 18)
            Me.lblHeader.TabIndex = 16
            Me.lblHeader.Text = StringTable.DecodeString(3286)
            Me.lblHeader.Visible = False
            '
            'lblLabel
            '
            Me.lblLabel.AutoSize = True
            Me.lblLabel.Location = New System.Drawing.Point(93, 162)
            Me.lblLabel.Name = StringTable.DecodeString(63183)
            Me.lblLabel.Size = New System.Drawing.Size(39, 13)
            Me.lblLabel.TabIndex = 15
            Me.lblLabel.Text = StringTable.DecodeString(3286)
            Me.lblLabel.Visible = False
            '
            'Button1
            '
            Me.Button1.Location = New System.Drawing.Point(213, 93)
            Me.Button1.Name = StringTable.DecodeString(3578)
            Me.Button1.Size = New System.Drawing.Size(88, 23)
            Me.Button1.TabIndex = 17
            Me.Button1.Tag = StringTable.DecodeString(16436)
            Me.Button1.Text = StringTable.DecodeString(10815)
            Me.Button1.UseVisualStyleBackColor = True
            '
            'PrintB
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(316, 125)
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.lblHeader)
            Me.Controls.Add(Me.lblLabel)
            Me.Controls.Add(Me.btnPrint)
            Me.Controls.Add(Me.TextBox4)
            Me.Controls.Add(Me.Label4)
            Me.Controls.Add(Me.TextBox3)
            Me.Controls.Add(Me.Label3)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.Icon = CType(resources.GetObject(StringTable.DecodeString(3624)), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = StringTable.DecodeString(63200)
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.Text = StringTable.DecodeString(63153)
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
        Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
        Friend WithEvents PageSetupDialog1 As System.Windows.Forms.PageSetupDialog
        Friend WithEvents btnPrint As System.Windows.Forms.Button
        Friend WithEvents lblHeader As System.Windows.Forms.Label
        Friend WithEvents lblLabel As System.Windows.Forms.Label
        Friend WithEvents Button1 As System.Windows.Forms.Button
    End Class
End Namespace
