Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgPalette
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPalette))
        Me.OpenPal = New System.Windows.Forms.OpenFileDialog()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Palette8Box = New System.Windows.Forms.PictureBox()
        Me.Palette7Box = New System.Windows.Forms.PictureBox()
        Me.Palette6Box = New System.Windows.Forms.PictureBox()
        Me.Palette5Box = New System.Windows.Forms.PictureBox()
        Me.Palette4Box = New System.Windows.Forms.PictureBox()
        Me.Palette3Box = New System.Windows.Forms.PictureBox()
        Me.Palette2Box = New System.Windows.Forms.PictureBox()
        Me.Palette1Box = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.StatusBar.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Palette8Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Palette7Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Palette6Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Palette5Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Palette4Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Palette3Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Palette2Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Palette1Box, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenPal
        '
        Me.OpenPal.FileName = "OpenFileDialog1"
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 272)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(295, 22)
        Me.StatusBar.TabIndex = 20
        Me.StatusBar.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(0, 17)
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 434)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Label1"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 421)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(198, 165)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(86, 23)
        Me.Button1.TabIndex = 40
        Me.Button1.Tag = "Obnova La_yerset"
        Me.Button1.Text = "Layer_settings"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(198, 107)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(86, 23)
        Me.btnRestore.TabIndex = 39
        Me.btnRestore.Tag = "Obnova_palette"
        Me.btnRestore.Text = "Restore_Palettes"
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Location = New System.Drawing.Point(198, 49)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(86, 23)
        Me.btnEdit.TabIndex = 38
        Me.btnEdit.Tag = "Edit_palette"
        Me.btnEdit.Text = "Edit_palette"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(198, 136)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 23)
        Me.btnOK.TabIndex = 35
        Me.btnOK.Tag = "Vybrat_palette"
        Me.btnOK.Text = "Choose_palette"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(198, 78)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(86, 23)
        Me.btnLoad.TabIndex = 36
        Me.btnLoad.Tag = "Zagruzka_palette"
        Me.btnLoad.Text = "Load_palette"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(198, 20)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(86, 23)
        Me.btnCreate.TabIndex = 37
        Me.btnCreate.Tag = "New_palette"
        Me.btnCreate.Text = "New_palette"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.Palette8Box)
        Me.GroupBox1.Controls.Add(Me.Palette7Box)
        Me.GroupBox1.Controls.Add(Me.Palette6Box)
        Me.GroupBox1.Controls.Add(Me.Palette5Box)
        Me.GroupBox1.Controls.Add(Me.Palette4Box)
        Me.GroupBox1.Controls.Add(Me.Palette3Box)
        Me.GroupBox1.Controls.Add(Me.Palette2Box)
        Me.GroupBox1.Controls.Add(Me.Palette1Box)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(182, 239)
        Me.GroupBox1.TabIndex = 41
        Me.GroupBox1.TabStop = False
        '
        'Palette8Box
        '
        Me.Palette8Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette8Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette8Box.Location = New System.Drawing.Point(19, 202)
        Me.Palette8Box.Name = "Palette8Box"
        Me.Palette8Box.Size = New System.Drawing.Size(142, 19)
        Me.Palette8Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette8Box.TabIndex = 26
        Me.Palette8Box.TabStop = False
        '
        'Palette7Box
        '
        Me.Palette7Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette7Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette7Box.Location = New System.Drawing.Point(19, 176)
        Me.Palette7Box.Name = "Palette7Box"
        Me.Palette7Box.Size = New System.Drawing.Size(142, 20)
        Me.Palette7Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette7Box.TabIndex = 25
        Me.Palette7Box.TabStop = False
        '
        'Palette6Box
        '
        Me.Palette6Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette6Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette6Box.Location = New System.Drawing.Point(18, 150)
        Me.Palette6Box.Name = "Palette6Box"
        Me.Palette6Box.Size = New System.Drawing.Size(142, 20)
        Me.Palette6Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette6Box.TabIndex = 24
        Me.Palette6Box.TabStop = False
        '
        'Palette5Box
        '
        Me.Palette5Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette5Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette5Box.Location = New System.Drawing.Point(19, 124)
        Me.Palette5Box.Name = "Palette5Box"
        Me.Palette5Box.Size = New System.Drawing.Size(142, 20)
        Me.Palette5Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette5Box.TabIndex = 23
        Me.Palette5Box.TabStop = False
        '
        'Palette4Box
        '
        Me.Palette4Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette4Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette4Box.Location = New System.Drawing.Point(19, 98)
        Me.Palette4Box.Name = "Palette4Box"
        Me.Palette4Box.Size = New System.Drawing.Size(142, 20)
        Me.Palette4Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette4Box.TabIndex = 16
        Me.Palette4Box.TabStop = False
        '
        'Palette3Box
        '
        Me.Palette3Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette3Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette3Box.Location = New System.Drawing.Point(19, 72)
        Me.Palette3Box.Name = "Palette3Box"
        Me.Palette3Box.Size = New System.Drawing.Size(142, 20)
        Me.Palette3Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette3Box.TabIndex = 15
        Me.Palette3Box.TabStop = False
        '
        'Palette2Box
        '
        Me.Palette2Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette2Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette2Box.Location = New System.Drawing.Point(19, 46)
        Me.Palette2Box.Name = "Palette2Box"
        Me.Palette2Box.Size = New System.Drawing.Size(142, 20)
        Me.Palette2Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette2Box.TabIndex = 14
        Me.Palette2Box.TabStop = False
        '
        'Palette1Box
        '
        Me.Palette1Box.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Palette1Box.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Palette1Box.Location = New System.Drawing.Point(19, 22)
        Me.Palette1Box.Name = "Palette1Box"
        Me.Palette1Box.Size = New System.Drawing.Size(142, 20)
        Me.Palette1Box.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Palette1Box.TabIndex = 13
        Me.Palette1Box.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Red
        Me.PictureBox1.Location = New System.Drawing.Point(13, 199)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(152, 27)
        Me.PictureBox1.TabIndex = 27
        Me.PictureBox1.TabStop = False
        '
        'dlgPalette
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(295, 294)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.StatusBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPalette"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Palette8Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Palette7Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Palette6Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Palette5Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Palette4Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Palette3Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Palette2Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Palette1Box, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenPal As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Palette8Box As System.Windows.Forms.PictureBox
    Friend WithEvents Palette7Box As System.Windows.Forms.PictureBox
    Friend WithEvents Palette6Box As System.Windows.Forms.PictureBox
    Friend WithEvents Palette5Box As System.Windows.Forms.PictureBox
    Friend WithEvents Palette4Box As System.Windows.Forms.PictureBox
    Friend WithEvents Palette3Box As System.Windows.Forms.PictureBox
    Friend WithEvents Palette2Box As System.Windows.Forms.PictureBox
    Friend WithEvents Palette1Box As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
End Namespace
