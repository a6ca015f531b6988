Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class dlgPointInfo
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgPointInfo))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblTrace = New System.Windows.Forms.Label()
        Me.lblSamp = New System.Windows.Forms.Label()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.lblDepth = New System.Windows.Forms.Label()
        Me.lblLat = New System.Windows.Forms.Label()
        Me.lblLon = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblAmpl = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblDist = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(1, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(125, 18)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "номер трассы"
        Me.Label1.Text = "№ трассы"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 18)
        Me.Label2.TabIndex = 2
        Me.Label2.Tag = "номер отсчета на трассе"
        Me.Label2.Text = "№ отсчета"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(4, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 15)
        Me.Label3.TabIndex = 3
        Me.Label3.Tag = "абс. время отсчета мсек."
        Me.Label3.Text = "Время (нс)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(4, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(122, 15)
        Me.Label4.TabIndex = 4
        Me.Label4.Tag = "абс. глубина до объекта"
        Me.Label4.Text = "Глубина (м)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(7, 154)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 15)
        Me.Label5.TabIndex = 5
        Me.Label5.Tag = "широта"
        Me.Label5.Text = "Широта"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(4, 178)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(122, 15)
        Me.Label6.TabIndex = 6
        Me.Label6.Tag = "долгота"
        Me.Label6.Text = "Долгота"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTrace
        '
        Me.lblTrace.BackColor = System.Drawing.Color.White
        Me.lblTrace.Location = New System.Drawing.Point(132, 9)
        Me.lblTrace.Name = "lblTrace"
        Me.lblTrace.Size = New System.Drawing.Size(65, 17)
        Me.lblTrace.TabIndex = 7
        Me.lblTrace.Text = "0"
        '
        'lblSamp
        '
        Me.lblSamp.BackColor = System.Drawing.Color.White
        Me.lblSamp.Location = New System.Drawing.Point(132, 33)
        Me.lblSamp.Name = "lblSamp"
        Me.lblSamp.Size = New System.Drawing.Size(65, 17)
        Me.lblSamp.TabIndex = 8
        Me.lblSamp.Text = "0"
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.Color.White
        Me.lblTime.Location = New System.Drawing.Point(132, 81)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(65, 17)
        Me.lblTime.TabIndex = 9
        Me.lblTime.Text = "0"
        '
        'lblDepth
        '
        Me.lblDepth.BackColor = System.Drawing.Color.White
        Me.lblDepth.Location = New System.Drawing.Point(132, 105)
        Me.lblDepth.Name = "lblDepth"
        Me.lblDepth.Size = New System.Drawing.Size(65, 17)
        Me.lblDepth.TabIndex = 10
        Me.lblDepth.Text = "0"
        '
        'lblLat
        '
        Me.lblLat.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.lblLat.BackColor = System.Drawing.Color.White
        Me.lblLat.Location = New System.Drawing.Point(132, 156)
        Me.lblLat.Name = "lblLat"
        Me.lblLat.Size = New System.Drawing.Size(65, 17)
        Me.lblLat.TabIndex = 11
        Me.lblLat.Text = "0"
        '
        'lblLon
        '
        Me.lblLon.BackColor = System.Drawing.Color.White
        Me.lblLon.Location = New System.Drawing.Point(132, 178)
        Me.lblLon.Name = "lblLon"
        Me.lblLon.Size = New System.Drawing.Size(65, 17)
        Me.lblLon.TabIndex = 12
        Me.lblLon.Text = "0"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(4, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(122, 18)
        Me.Label7.TabIndex = 13
        Me.Label7.Tag = "амплитуда"
        Me.Label7.Text = "Амплитуда"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAmpl
        '
        Me.lblAmpl.BackColor = System.Drawing.Color.White
        Me.lblAmpl.Location = New System.Drawing.Point(132, 57)
        Me.lblAmpl.Name = "lblAmpl"
        Me.lblAmpl.Size = New System.Drawing.Size(65, 17)
        Me.lblAmpl.TabIndex = 14
        Me.lblAmpl.Text = "0"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(4, 130)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(122, 15)
        Me.Label8.TabIndex = 15
        Me.Label8.Tag = "расстояние"
        Me.Label8.Text = "Расстояние (м)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDist
        '
        Me.lblDist.BackColor = System.Drawing.Color.White
        Me.lblDist.Location = New System.Drawing.Point(132, 130)
        Me.lblDist.Name = "lblDist"
        Me.lblDist.Size = New System.Drawing.Size(65, 17)
        Me.lblDist.TabIndex = 16
        Me.lblDist.Text = "0"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(-2, 205)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(128, 15)
        Me.Label9.TabIndex = 17
        Me.Label9.Tag = "профиль электропроводности"
        Me.Label9.Text = "Проводимость (См/м)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(132, 205)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 17)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "0"
        '
        'dlgPointInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(218, 226)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblDist)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblAmpl)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblLon)
        Me.Controls.Add(Me.lblLat)
        Me.Controls.Add(Me.lblDepth)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.lblSamp)
        Me.Controls.Add(Me.lblTrace)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgPointInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Информация о точке"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblTrace As System.Windows.Forms.Label
    Friend WithEvents lblSamp As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblDepth As System.Windows.Forms.Label
    Friend WithEvents lblLat As System.Windows.Forms.Label
    Friend WithEvents lblLon As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblAmpl As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblDist As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
End Namespace
