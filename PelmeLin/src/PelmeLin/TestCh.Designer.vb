Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TestCh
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestCh))
        Me.ChangeTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMarkerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrG = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkersStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lblFcol = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.tmROb = New System.Windows.Forms.Timer(Me.components)
        Me.EditText = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrString = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblSelIndex = New System.Windows.Forms.Label()
        Me.lblNewString = New System.Windows.Forms.Label()
        Me.lblString = New System.Windows.Forms.Label()
        Me.txtMd = New System.Windows.Forms.TextBox()
        Me.txtStringD = New System.Windows.Forms.TextBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lblLayerFile = New System.Windows.Forms.Label()
        Me.lblAmWig = New System.Windows.Forms.Label()
        Me.lblLayersPoints = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblDRF = New System.Windows.Forms.Label()
        Me.lblDconst = New System.Windows.Forms.Label()
        Me.MarkersStrip.SuspendLayout()
        Me.EditText.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChangeTypeToolStripMenuItem
        '
        Me.ChangeTypeToolStripMenuItem.Name = "ChangeTypeToolStripMenuItem"
        Me.ChangeTypeToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ChangeTypeToolStripMenuItem.Text = "Change Marker"
        '
        'DeleteMarkerToolStripMenuItem
        '
        Me.DeleteMarkerToolStripMenuItem.Name = "DeleteMarkerToolStripMenuItem"
        Me.DeleteMarkerToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.DeleteMarkerToolStripMenuItem.Text = "Delete Marker"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'tmrG
        '
        Me.tmrG.Interval = 200
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem2.Text = "Point"
        '
        'MarkersStrip
        '
        Me.MarkersStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.DeleteMarkerToolStripMenuItem, Me.ChangeTypeToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.MarkersStrip.Name = "EditText"
        Me.MarkersStrip.Size = New System.Drawing.Size(148, 92)
        '
        'lblFcol
        '
        Me.lblFcol.AutoSize = True
        Me.lblFcol.Location = New System.Drawing.Point(600, -300)
        Me.lblFcol.Name = "lblFcol"
        Me.lblFcol.Size = New System.Drawing.Size(293, 13)
        Me.lblFcol.TabIndex = 370
        Me.lblFcol.Text = "Цветовые точки используемые для интерполяции площадных объектов"
        Me.lblFcol.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(-597, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(167, 13)
        Me.Label8.TabIndex = 369
        Me.Label8.Text = "Размер полного дальнего поля"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(-539, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(234, 13)
        Me.Label6.TabIndex = 368
        Me.Label6.Text = "Задайте размер полного дальнего поля  (n-gain)："
        Me.Label6.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(-550, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(207, 13)
        Me.Label7.TabIndex = 367
        Me.Label7.Text = "Задайте величину шага оцифровки (ns)："
        Me.Label7.Visible = False
        '
        'tmROb
        '
        Me.tmROb.Interval = 200
        '
        'EditText
        '
        Me.EditText.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem5})
        Me.EditText.Name = "EditText"
        Me.EditText.Size = New System.Drawing.Size(119, 48)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItem1.Text = "Hyperbola"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItem5.Text = "Exit"
        '
        'tmrString
        '
        Me.tmrString.Interval = 400
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Resize.ico")
        Me.ImageList1.Images.SetKeyName(1, "RHM.ico")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(326, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(0, 13)
        Me.Label5.TabIndex = 354
        Me.Label5.Visible = False
        '
        'lblSelIndex
        '
        Me.lblSelIndex.AutoSize = True
        Me.lblSelIndex.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelIndex.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSelIndex.Location = New System.Drawing.Point(-487, 4)
        Me.lblSelIndex.Name = "lblSelIndex"
        Me.lblSelIndex.Size = New System.Drawing.Size(16, 18)
        Me.lblSelIndex.TabIndex = 323
        Me.lblSelIndex.Text = "0"
        Me.lblSelIndex.Visible = False
        '
        'lblNewString
        '
        Me.lblNewString.AutoSize = True
        Me.lblNewString.Location = New System.Drawing.Point(-464, -600)
        Me.lblNewString.Name = "lblNewString"
        Me.lblNewString.Size = New System.Drawing.Size(39, 13)
        Me.lblNewString.TabIndex = 314
        Me.lblNewString.Text = "Label7"
        '
        'lblString
        '
        Me.lblString.AutoSize = True
        Me.lblString.Location = New System.Drawing.Point(-2770, 2)
        Me.lblString.Name = "lblString"
        Me.lblString.Size = New System.Drawing.Size(39, 13)
        Me.lblString.TabIndex = 310
        Me.lblString.Text = "Label8"
        '
        'txtMd
        '
        Me.txtMd.Location = New System.Drawing.Point(48, -450)
        Me.txtMd.Name = "txtMd"
        Me.txtMd.Size = New System.Drawing.Size(100, 20)
        Me.txtMd.TabIndex = 301
        '
        'txtStringD
        '
        Me.txtStringD.Location = New System.Drawing.Point(-800, -200)
        Me.txtStringD.Multiline = True
        Me.txtStringD.Name = "txtStringD"
        Me.txtStringD.Size = New System.Drawing.Size(196, 20)
        Me.txtStringD.TabIndex = 293
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblFcol)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label8)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label5)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSelIndex)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblNewString)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblString)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtMd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtStringD)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayerFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAmWig)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayersPoints)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDRF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDconst)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Size = New System.Drawing.Size(810, 703)
        Me.SplitContainer1.SplitterDistance = 659
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 377
        Me.SplitContainer1.TabStop = False
        '
        'lblLayerFile
        '
        Me.lblLayerFile.AutoSize = True
        Me.lblLayerFile.Location = New System.Drawing.Point(295, 10)
        Me.lblLayerFile.Name = "lblLayerFile"
        Me.lblLayerFile.Size = New System.Drawing.Size(0, 13)
        Me.lblLayerFile.TabIndex = 284
        Me.lblLayerFile.Visible = False
        '
        'lblAmWig
        '
        Me.lblAmWig.AutoSize = True
        Me.lblAmWig.Location = New System.Drawing.Point(20, 963)
        Me.lblAmWig.Name = "lblAmWig"
        Me.lblAmWig.Size = New System.Drawing.Size(25, 13)
        Me.lblAmWig.TabIndex = 242
        Me.lblAmWig.Text = "t-84"
        Me.lblAmWig.Visible = False
        '
        'lblLayersPoints
        '
        Me.lblLayersPoints.AutoSize = True
        Me.lblLayersPoints.Location = New System.Drawing.Point(-44, 485)
        Me.lblLayersPoints.Name = "lblLayersPoints"
        Me.lblLayersPoints.Size = New System.Drawing.Size(13, 13)
        Me.lblLayersPoints.TabIndex = 194
        Me.lblLayersPoints.Text = "0"
        Me.lblLayersPoints.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(396, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(0, 13)
        Me.Label4.TabIndex = 188
        Me.Label4.Visible = False
        '
        'lblDRF
        '
        Me.lblDRF.AutoSize = True
        Me.lblDRF.Location = New System.Drawing.Point(-3, 488)
        Me.lblDRF.Name = "lblDRF"
        Me.lblDRF.Size = New System.Drawing.Size(0, 13)
        Me.lblDRF.TabIndex = 115
        Me.lblDRF.Visible = False
        '
        'lblDconst
        '
        Me.lblDconst.AutoSize = True
        Me.lblDconst.Location = New System.Drawing.Point(7, -13)
        Me.lblDconst.Name = "lblDconst"
        Me.lblDconst.Size = New System.Drawing.Size(39, 13)
        Me.lblDconst.TabIndex = 4
        Me.lblDconst.Text = "446"
        Me.lblDconst.Visible = False
        '
        'TestCh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(810, 703)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "TestCh"
        Me.Text = "TestCh"
        Me.MarkersStrip.ResumeLayout(False)
        Me.EditText.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ChangeTypeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMarkerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrG As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkersStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lblFcol As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tmROb As System.Windows.Forms.Timer
    Friend WithEvents EditText As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrString As System.Windows.Forms.Timer
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblSelIndex As System.Windows.Forms.Label
    Friend WithEvents lblNewString As System.Windows.Forms.Label
    Friend WithEvents lblString As System.Windows.Forms.Label
    Friend WithEvents txtMd As System.Windows.Forms.TextBox
    Friend WithEvents txtStringD As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblLayerFile As System.Windows.Forms.Label
    Friend WithEvents lblAmWig As System.Windows.Forms.Label
    Friend WithEvents lblLayersPoints As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblDRF As System.Windows.Forms.Label
    Friend WithEvents lblDconst As System.Windows.Forms.Label
End Class
End Namespace
