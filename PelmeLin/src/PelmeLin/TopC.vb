Imports System.IO

Namespace PelmeLin
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TopC
    Inherits System.Windows.Forms.Form

    'Windows Form designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Filled on load with the cleaned file name followed by the message key text, so it is the
    ''' suggested output name.
    ''' </summary>
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The runtime Name is "rbR", not the field name, so lookups by control name must use "rbR".
    ''' </summary>
    Friend WithEvents RawModeRadio As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Shows Factor15 as text once the form loads.
    ''' </summary>
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SmallModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Its runtime Name is "cmbInt". As a DropDownList it shows only its own items, and the load
    ''' handler fills it with the three message texts and picks one by Short74.
    ''' </summary>
    Friend WithEvents IntervalCombo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Starts hidden, so the export's status text is set on it but not shown.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Its DialogResult is Cancel, so a click closes a modal dialog without any handler code.
    ''' </summary>
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    ''' <summary>
    ''' Shows a backslash followed by the file name of the opened file.
    ''' </summary>
    Friend WithEvents lblFName As System.Windows.Forms.Label
    ''' <summary>
    ''' It sets no DialogResult, so a click does not close the form by itself.
    ''' </summary>
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Starts disabled, so difference data cannot be chosen until code enables it.
    ''' </summary>
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Starts checked, so OK_Button is disabled on load unless RadioButton2 gets checked, which
    ''' unchecks this one since both sit directly on the form.
    ''' </summary>
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents AsciiLabel As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' During export its value is the current trace number, counting from 1.
    ''' </summary>
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    Private _signalProcessor As New MathLibX.SigProcX
    ''' <summary>
    ''' Their difference is the elevation difference that lengthens every exported trace and is
    ''' checked against Factor15.
    ''' </summary>
    Private _currentLevel As Double = 0, _minAltitude As Double
    ''' <summary>
    ''' Opened on a temporary file by the export and closed before it returns after a failure or at
    ''' the end.
    ''' </summary>
    Private _outputStream As FileStream
    Private _byteIndex As Long
    ''' <summary>
    ''' Holds the four bytes of one Single, written one at a time with _byteIndex.
    ''' </summary>
    Private _byteBuffer() As Byte
    Private _bufferCount As Integer
    ''' <summary>
    ''' Read with the trace number from 1 to TotalTraceCount, so index 0 is not used by the export.
    ''' </summary>
    Private _levelValues() As Double
    Private _imagSamples() As Double
    Private _isRunning As Boolean
    Private _defaultFileName As String
    Private _currentTime As Single
    Private _lowFrequencyCutoff As Single
    ''' <summary>
    ''' Trace length after lengthening, always rounded up to a multiple of 4, for example 592 for
    ''' 512 input samples.
    ''' </summary>
    Private _sampleCount As Integer
    ''' <summary>
    ''' Set on load, for example 5 for Factor15 = 20 and 512 samples.
    ''' </summary>
    Private _channelCount As Short
    Private _frameSize As Integer
    Private _bandScales() As Integer
    Private _maxAltitude As Single = 0
    Private _fftEngine As New MathLibX.FFTX
    Private _magnitudes() As Double
    Private _phases() As Double
    Private _imagPart() As Double
    Private _fftDirection As Long
    Private _zoomFactor As Single
    Private _inputFileName As String
    Private _optionTwo As String
    Private _optionThree As String
    Private _isInitialized As Boolean = True
    Private _spectrumValues() As Double
    Private _powerValues() As Double
    Private _sampleOffsets() As Long
    ''' <summary>
    ''' VB array bounds are upper bounds, so this holds App.Globals.TotalTraceCount + 1 elements.
    ''' </summary>
    Private _dataSeries() As Double = New Double(App.Globals.TotalTraceCount) {}
    Private _dataValid As Boolean = False

    ''' <summary>
    ''' Field initializers such as _dataSeries run before InitializeComponent, when the form is
    ''' constructed.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form dispose even if disposing the components throws.
        Try
            ' When disposing is False the call comes from the finalizer, so other managed objects
            ' must not be touched.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TopC))
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.RawModeRadio = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SmallModeRadio = New System.Windows.Forms.RadioButton()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.IntervalCombo = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.lblFName = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.AsciiLabel = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PrBar = New System.Windows.Forms.ProgressBar()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(24, 276)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(185, 20)
        Me.TextBox2.TabIndex = 34
        '
        'RawModeRadio
        '
        Me.RawModeRadio.AutoSize = True
        Me.RawModeRadio.Location = New System.Drawing.Point(10, 42)
        Me.RawModeRadio.Name = "rbR"
        Me.RawModeRadio.Size = New System.Drawing.Size(57, 17)
        Me.RawModeRadio.TabIndex = 1
        Me.RawModeRadio.Tag = "spectralindex"
        Me.RawModeRadio.Text = "Ratio"
        Me.RawModeRadio.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(358, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Label2"
        '
        'SmallModeRadio
        '
        Me.SmallModeRadio.AutoSize = True
        Me.SmallModeRadio.Checked = True
        Me.SmallModeRadio.Location = New System.Drawing.Point(10, 19)
        Me.SmallModeRadio.Name = "rbSm"
        Me.SmallModeRadio.Size = New System.Drawing.Size(61, 17)
        Me.SmallModeRadio.TabIndex = 0
        Me.SmallModeRadio.TabStop = True
        Me.SmallModeRadio.Tag = "spectralindex"
        Me.SmallModeRadio.Text = "Scalar"
        Me.SmallModeRadio.UseVisualStyleBackColor = True
        '
        'SaveDialog
        '
        Me.SaveDialog.Filter = "Spectral Library *.sli | *.sli"
        '
        'IntervalCombo
        '
        Me.IntervalCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IntervalCombo.FormattingEnabled = True
        Me.IntervalCombo.Location = New System.Drawing.Point(6, 55)
        Me.IntervalCombo.Name = "cmbInt"
        Me.IntervalCombo.Size = New System.Drawing.Size(154, 21)
        Me.IntervalCombo.TabIndex = 31
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RawModeRadio)
        Me.GroupBox1.Controls.Add(Me.SmallModeRadio)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 175)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(186, 82)
        Me.GroupBox1.TabIndex = 30
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "general.spectral_index"
        Me.GroupBox1.Text = "Spectral index"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 346)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "0"
        Me.Label1.Visible = False
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(147, 320)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(55, 23)
        Me.Cancel_Button.TabIndex = 21
        Me.Cancel_Button.Tag = "CANCEL"
        Me.Cancel_Button.Text = "Exit"
        '
        'lblFName
        '
        Me.lblFName.AutoSize = True
        Me.lblFName.Location = New System.Drawing.Point(21, 7)
        Me.lblFName.Name = "lblFName"
        Me.lblFName.Size = New System.Drawing.Size(0, 13)
        Me.lblFName.TabIndex = 28
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(86, 320)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(55, 23)
        Me.OK_Button.TabIndex = 20
        Me.OK_Button.Tag = "OK"
        Me.OK_Button.Text = "Save"
        '
        'OpenDialog
        '
        Me.OpenDialog.FileName = "OpenFileDialog1"
        Me.OpenDialog.Filter = "Spectral Library files (*.sli)|*.sli"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Enabled = False
        Me.RadioButton2.Location = New System.Drawing.Point(24, 55)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(182, 17)
        Me.RadioButton2.TabIndex = 27
        Me.RadioButton2.Tag = "general.type.difference"
        Me.RadioButton2.Text = "Metric data (difference of 2 points)"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(24, 32)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(128, 17)
        Me.RadioButton1.TabIndex = 26
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Tag = "general.type.absolute"
        Me.RadioButton1.Text = "Raw data (reflectance)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'AsciiLabel
        '
        Me.AsciiLabel.AutoSize = True
        Me.AsciiLabel.Location = New System.Drawing.Point(25, 62)
        Me.AsciiLabel.Name = "lblASCII"
        Me.AsciiLabel.Size = New System.Drawing.Size(0, 13)
        Me.AsciiLabel.TabIndex = 25
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(6, 19)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(76, 17)
        Me.CheckBox1.TabIndex = 24
        Me.CheckBox1.Tag = "gprform.xaxis2"
        Me.CheckBox1.Text = "Separated"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(24, 320)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 23)
        Me.Button1.TabIndex = 23
        Me.Button1.Tag = "ADDTO"
        Me.Button1.Text = "Add to"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PrBar
        '
        Me.PrBar.Location = New System.Drawing.Point(24, 302)
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(185, 12)
        Me.PrBar.TabIndex = 22
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.IntervalCombo)
        Me.GroupBox2.Controls.Add(Me.CheckBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(24, 78)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(185, 91)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "general.xaxis"
        Me.GroupBox2.Text = "Abscissa"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Tag = "gprform.xaxis1"
        Me.Label3.Text = "Interval"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 260)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Tag = "linetext"
        Me.Label4.Text = "Line/Sample"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = App.ImageResources.Help
        Me.PictureBox1.InitialImage = App.ImageResources.Help
        Me.PictureBox1.Location = New System.Drawing.Point(158, 27)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(22, 22)
        Me.PictureBox1.TabIndex = 37
        Me.PictureBox1.TabStop = False
        '
        'TopC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(236, 368)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.lblFName)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.AsciiLabel)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PrBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TopC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Conversion to ASCII"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
