Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GoogPalette_dl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GoogPalette_dl))
        Me.pal6P = New System.Windows.Forms.PictureBox
        Me.pal5P = New System.Windows.Forms.PictureBox
        Me.pal4P = New System.Windows.Forms.PictureBox
        Me.pal3P = New System.Windows.Forms.PictureBox
        Me.pal2P = New System.Windows.Forms.PictureBox
        Me.pal1P = New System.Windows.Forms.PictureBox
        Me.txtFockus = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnRestore = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.OpenPal = New System.Windows.Forms.OpenFileDialog
        Me.btnLoad = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.rb1 = New System.Windows.Forms.RadioButton
        Me.rb2 = New System.Windows.Forms.RadioButton
        Me.rb3 = New System.Windows.Forms.RadioButton
        Me.rb4 = New System.Windows.Forms.RadioButton
        Me.rb5 = New System.Windows.Forms.RadioButton
        Me.rb6 = New System.Windows.Forms.RadioButton
        Me.Button3 = New System.Windows.Forms.Button
        CType(Me.pal6P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pal5P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pal4P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pal3P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pal2P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pal1P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pal6P
        '
        Me.pal6P.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pal6P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pal6P.Location = New System.Drawing.Point(12, 101)
        Me.pal6P.Name = "pal6P"
        Me.pal6P.Size = New System.Drawing.Size(142, 10)
        Me.pal6P.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pal6P.TabIndex = 54
        Me.pal6P.TabStop = False
        Me.pal6P.Tag = "left"
        '
        'pal5P
        '
        Me.pal5P.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pal5P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pal5P.Location = New System.Drawing.Point(12, 85)
        Me.pal5P.Name = "pal5P"
        Me.pal5P.Size = New System.Drawing.Size(142, 10)
        Me.pal5P.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pal5P.TabIndex = 53
        Me.pal5P.TabStop = False
        Me.pal5P.Tag = "left"
        '
        'pal4P
        '
        Me.pal4P.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pal4P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pal4P.Location = New System.Drawing.Point(12, 69)
        Me.pal4P.Name = "pal4P"
        Me.pal4P.Size = New System.Drawing.Size(142, 10)
        Me.pal4P.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pal4P.TabIndex = 52
        Me.pal4P.TabStop = False
        Me.pal4P.Tag = "left"
        '
        'pal3P
        '
        Me.pal3P.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pal3P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pal3P.Location = New System.Drawing.Point(12, 53)
        Me.pal3P.Name = "pal3P"
        Me.pal3P.Size = New System.Drawing.Size(142, 10)
        Me.pal3P.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pal3P.TabIndex = 51
        Me.pal3P.TabStop = False
        Me.pal3P.Tag = "left"
        '
        'pal2P
        '
        Me.pal2P.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pal2P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pal2P.Location = New System.Drawing.Point(12, 37)
        Me.pal2P.Name = "pal2P"
        Me.pal2P.Size = New System.Drawing.Size(142, 10)
        Me.pal2P.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pal2P.TabIndex = 50
        Me.pal2P.TabStop = False
        Me.pal2P.Tag = "left"
        '
        'pal1P
        '
        Me.pal1P.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.pal1P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pal1P.Location = New System.Drawing.Point(12, 23)
        Me.pal1P.Name = "pal1P"
        Me.pal1P.Size = New System.Drawing.Size(142, 10)
        Me.pal1P.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pal1P.TabIndex = 49
        Me.pal1P.TabStop = False
        Me.pal1P.Tag = "left"
        '
        'txtFockus
        '
        Me.txtFockus.Location = New System.Drawing.Point(18, 244)
        Me.txtFockus.Name = "txtFockus"
        Me.txtFockus.Size = New System.Drawing.Size(55, 20)
        Me.txtFockus.TabIndex = 45
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(93, 195)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(61, 35)
        Me.Button1.TabIndex = 48
        Me.Button1.TabStop = False
        Me.Button1.Tag = "ESC"
        Me.Button1.Text = "Cancel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(359, 37)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(86, 23)
        Me.btnRestore.TabIndex = 46
        Me.btnRestore.TabStop = False
        Me.btnRestore.Tag = "ALT+Z"
        Me.btnRestore.Text = "  Restore"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 195)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(61, 35)
        Me.btnOK.TabIndex = 47
        Me.btnOK.TabStop = False
        Me.btnOK.Tag = "Enter"
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'OpenPal
        '
        Me.OpenPal.FileName = ""
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(359, 8)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(86, 23)
        Me.btnLoad.TabIndex = 56
        Me.btnLoad.TabStop = False
        Me.btnLoad.Tag = "ALT+L"
        Me.btnLoad.Text = "Load"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Red
        Me.PictureBox1.Location = New System.Drawing.Point(24, 262)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(152, 27)
        Me.PictureBox1.TabIndex = 55
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "low"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(131, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "high"
        '
        'Button2
        '
        Me.Button2.Image = Global.App.ImageResources.Palette
        Me.Button2.Location = New System.Drawing.Point(12, 117)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(145, 36)
        Me.Button2.TabIndex = 59
        Me.Button2.Text = "Import Adobe Palette"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button2.UseVisualStyleBackColor = True
        '
        'rb1
        '
        Me.rb1.AutoSize = True
        Me.rb1.Location = New System.Drawing.Point(160, 20)
        Me.rb1.Name = "rb1"
        Me.rb1.Size = New System.Drawing.Size(14, 13)
        Me.rb1.TabIndex = 60
        Me.rb1.TabStop = True
        Me.rb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rb1.UseVisualStyleBackColor = True
        '
        'rb2
        '
        Me.rb2.AutoSize = True
        Me.rb2.Location = New System.Drawing.Point(160, 36)
        Me.rb2.Name = "rb2"
        Me.rb2.Size = New System.Drawing.Size(14, 13)
        Me.rb2.TabIndex = 61
        Me.rb2.TabStop = True
        Me.rb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rb2.UseVisualStyleBackColor = True
        '
        'rb3
        '
        Me.rb3.AutoSize = True
        Me.rb3.Location = New System.Drawing.Point(160, 52)
        Me.rb3.Name = "rb3"
        Me.rb3.Size = New System.Drawing.Size(14, 13)
        Me.rb3.TabIndex = 62
        Me.rb3.TabStop = True
        Me.rb3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rb3.UseVisualStyleBackColor = True
        '
        'rb4
        '
        Me.rb4.AutoSize = True
        Me.rb4.Location = New System.Drawing.Point(160, 68)
        Me.rb4.Name = "rb4"
        Me.rb4.Size = New System.Drawing.Size(14, 13)
        Me.rb4.TabIndex = 63
        Me.rb4.TabStop = True
        Me.rb4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rb4.UseVisualStyleBackColor = True
        '
        'rb5
        '
        Me.rb5.AutoSize = True
        Me.rb5.Location = New System.Drawing.Point(160, 84)
        Me.rb5.Name = "rb5"
        Me.rb5.Size = New System.Drawing.Size(14, 13)
        Me.rb5.TabIndex = 64
        Me.rb5.TabStop = True
        Me.rb5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rb5.UseVisualStyleBackColor = True
        '
        'rb6
        '
        Me.rb6.AutoSize = True
        Me.rb6.Location = New System.Drawing.Point(160, 100)
        Me.rb6.Name = "rb6"
        Me.rb6.Size = New System.Drawing.Size(14, 13)
        Me.rb6.TabIndex = 65
        Me.rb6.TabStop = True
        Me.rb6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rb6.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Image = Global.App.ImageResources.File_reverse
        Me.Button3.Location = New System.Drawing.Point(12, 153)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(145, 36)
        Me.Button3.TabIndex = 66
        Me.Button3.Text = "Export Adobe Palette"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button3.UseVisualStyleBackColor = True
        '
        'GoogPalette_dl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(185, 237)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.rb6)
        Me.Controls.Add(Me.rb5)
        Me.Controls.Add(Me.rb4)
        Me.Controls.Add(Me.rb3)
        Me.Controls.Add(Me.rb2)
        Me.Controls.Add(Me.rb1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pal6P)
        Me.Controls.Add(Me.pal5P)
        Me.Controls.Add(Me.pal4P)
        Me.Controls.Add(Me.pal3P)
        Me.Controls.Add(Me.pal2P)
        Me.Controls.Add(Me.pal1P)
        Me.Controls.Add(Me.txtFockus)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GoogPalette_dl"
        Me.Text = "Palette"
        CType(Me.pal6P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pal5P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pal4P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pal3P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pal2P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pal1P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pal6P As System.Windows.Forms.PictureBox
    Friend WithEvents pal5P As System.Windows.Forms.PictureBox
    Friend WithEvents pal4P As System.Windows.Forms.PictureBox
    Friend WithEvents pal3P As System.Windows.Forms.PictureBox
    Friend WithEvents pal2P As System.Windows.Forms.PictureBox
    Friend WithEvents pal1P As System.Windows.Forms.PictureBox
    Friend WithEvents txtFockus As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents OpenPal As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb3 As System.Windows.Forms.RadioButton
    Friend WithEvents rb4 As System.Windows.Forms.RadioButton
    Friend WithEvents rb5 As System.Windows.Forms.RadioButton
    Friend WithEvents rb6 As System.Windows.Forms.RadioButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
End Namespace
