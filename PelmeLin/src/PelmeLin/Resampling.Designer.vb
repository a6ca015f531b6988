Imports MathLibX

Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Resampling
    Inherits System.Windows.Forms.Form

    Dim _sigProc As New MathLibX.SigProcX
    Dim _sampleRatio As Double = 0
    Dim _targetRate As Double
    Dim _fftLength As Long
    Dim _outputStream As System.IO.FileStream
    Dim _byteIndex As Long
    Dim _valueBytes() As Byte
    Dim _bufferSize As Integer
    Dim _inputSamples() As Double
    Dim _outputSamples() As Double
    Dim _isProcessing As Boolean
    Dim _sourcePath As String
    Dim _progressValue As Single
    Dim _sampleIndex As Integer
    Dim _outputIndex As Integer
    Dim _realPart() As Double
    Dim _imagPart2() As Double
    Dim _fftSize As Integer
    Dim _pointCount As Integer
    Dim _blockLength As Integer
    Dim _peakValue As Double
    Dim _scaleFactor As Double
    Dim _sampleCount As Integer
    Dim _stride As Short
    Dim _resampleMode As Short
    Dim _headerBitsPerSample As Short
    Dim _dataOffset As Integer
    Dim _indexMap() As Integer
    Dim _targetLength As Integer
    Dim _lowCutoff As Single
    Private _fft As New FFTX
    Dim _imagPart3() As Double
    Dim _realPart2() As Double
    Dim _imagPart() As Double
    Dim _downLabelText As String
    Dim _outputFileName As String
    Dim _neutralLabelText As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private _components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Resampling))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbLin = New System.Windows.Forms.RadioButton()
        Me.rbDec = New System.Windows.Forms.RadioButton()
        Me.rbDown = New System.Windows.Forms.RadioButton()
        Me.rbUp = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.rbT = New System.Windows.Forms.RadioButton()
        Me.rbF = New System.Windows.Forms.RadioButton()
        Me.PrBar = New System.Windows.Forms.ProgressBar()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.lblSp_Samples = New System.Windows.Forms.Label()
        Me.lblTepmF = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Tag = "OK"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Tag = "CANCEL"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbLin)
        Me.GroupBox1.Controls.Add(Me.rbDec)
        Me.GroupBox1.Controls.Add(Me.rbDown)
        Me.GroupBox1.Controls.Add(Me.rbUp)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'rbLin
        '
        resources.ApplyResources(Me.rbLin, "rbLin")
        Me.rbLin.Name = "rbLin"
        Me.rbLin.TabStop = True
        Me.rbLin.Tag = "Линейное растяжение(-сжатие)"
        Me.rbLin.UseVisualStyleBackColor = True
        '
        'rbDec
        '
        resources.ApplyResources(Me.rbDec, "rbDec")
        Me.rbDec.Name = "rbDec"
        Me.rbDec.Tag = "Прореживание"
        Me.rbDec.UseVisualStyleBackColor = True
        '
        'rbDown
        '
        resources.ApplyResources(Me.rbDown, "rbDown")
        Me.rbDown.Name = "rbDown"
        Me.rbDown.Tag = "Понижение частоты дискретизации"
        Me.rbDown.UseVisualStyleBackColor = True
        '
        'rbUp
        '
        resources.ApplyResources(Me.rbUp, "rbUp")
        Me.rbUp.Checked = True
        Me.rbUp.Name = "rbUp"
        Me.rbUp.TabStop = True
        Me.rbUp.Tag = "Повышение частоты дискретизации"
        Me.rbUp.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.rbT)
        Me.GroupBox2.Controls.Add(Me.rbF)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "Показатель степени"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.Label1.Tag = "α="
        '
        'TextBox1
        '
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        '
        'rbT
        '
        resources.ApplyResources(Me.rbT, "rbT")
        Me.rbT.Name = "rbT"
        Me.rbT.Tag = "Время"
        Me.rbT.UseVisualStyleBackColor = True
        '
        'rbF
        '
        resources.ApplyResources(Me.rbF, "rbF")
        Me.rbF.Checked = True
        Me.rbF.Name = "rbF"
        Me.rbF.TabStop = True
        Me.rbF.Tag = "Частота"
        Me.rbF.UseVisualStyleBackColor = True
        '
        'PrBar
        '
        resources.ApplyResources(Me.PrBar, "PrBar")
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'TextBox2
        '
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        '
        'SF
        '
        resources.ApplyResources(Me.SaveDialog, "SF")
        '
        'lblSp_Samples
        '
        resources.ApplyResources(Me.lblSp_Samples, "lblSp_Samples")
        Me.lblSp_Samples.Name = "lblSp_Samples"
        '
        'lblTepmF
        '
        resources.ApplyResources(Me.lblTepmF, "lblTepmF")
        Me.lblTepmF.Name = "lblTepmF"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.Label4.Tag = "Исходная последовательность"
        '
        'Resampling
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblTepmF)
        Me.Controls.Add(Me.lblSp_Samples)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.PrBar)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Resampling"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDec As System.Windows.Forms.RadioButton
    Friend WithEvents rbDown As System.Windows.Forms.RadioButton
    Friend WithEvents rbUp As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents rbT As System.Windows.Forms.RadioButton
    Friend WithEvents rbF As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PrBar As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents SF As System.Windows.Forms.SaveFileDialog
    Friend WithEvents rbLin As System.Windows.Forms.RadioButton
    Friend WithEvents lblSp_Samples As System.Windows.Forms.Label
    Friend WithEvents lblTepmF As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
End Namespace
