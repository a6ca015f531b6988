Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgBath
    Inherits System.Windows.Forms.Form

    Private _currentFilePath As String
    Private _fileNumber As Integer
    Private _mode As Short
    Private _counters() As Integer
    Private _byteBuffer() As Byte
    Private _fileTicks() As Long
    Private _indexList() As Integer
    Private _maximums() As Long
    Private _levels() As Single
    Private _frameCounts() As Integer
    Private _counts() As Integer
    Private _lowLevels() As Single
    Private _midLevels() As Single
    Private _highLevels() As Single
    Private _codeA() As Short
    Private _currentIndex As Integer
    Private _gains() As Single
    Private _codes() As Short
    Private _matrix(0, 0) As Single
    Private _maxItems As Integer = 10
    Private _channelA As Short = 0
    Private _channelB As Short = 0
    Private _channelC As Short = 0
    Private _fileName As String
    Private _channelD As Short = 0
    Private _currentLine As String
    Private _startIndex As Short
    Private _endIndex As Short
    Private _channelG As Short
    Private _channelH As Short
    Private _channelI As Short
    Private _listMode As Boolean = True
    Private _fftEngine As MathLibX.FFTX = New MathLibX.FFTX()
    Private _realPart() As Double
    Private _imagPart() As Double
    Private _spectrum() As Double
    Private _hasOutput As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgBath))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DirectoryBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.OP = New System.Windows.Forms.OpenFileDialog()
        Me.lstMacro = New System.Windows.Forms.ListBox()
        Me.lstMacro2 = New System.Windows.Forms.ListBox()
        Me.lstTempP = New System.Windows.Forms.ListBox()
        Me.pbFunction = New System.Windows.Forms.ProgressBar()
        Me.FunctionLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblFileN = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstFilePathReal = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(280, 482)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(95, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Tag = "bShowCheckLa1"
        Me.OK_Button.Text = "Rich lesen"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(381, 482)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(95, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Tag = ""
        Me.Cancel_Button.Text = "Beenden"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(102, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Tag = "open_ini"
        Me.Button1.Text = "Pfad festlegen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(12, 41)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(464, 20)
        Me.txtPath.TabIndex = 2
        '
        'lstFiles
        '
        Me.lstFiles.FormattingEnabled = True
        Me.lstFiles.Location = New System.Drawing.Point(12, 95)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(464, 108)
        Me.lstFiles.TabIndex = 3
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 67)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 4
        Me.Button2.Tag = "siIncompleteNum6"
        Me.Button2.Text = "ÖFFNEN Pfad"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'OP
        '
        Me.OP.FileName = "TDM_File"
        '
        'lstMacro
        '
        Me.lstMacro.FormattingEnabled = True
        Me.lstMacro.Location = New System.Drawing.Point(12, 209)
        Me.lstMacro.Name = "lstMacro"
        Me.lstMacro.Size = New System.Drawing.Size(464, 95)
        Me.lstMacro.TabIndex = 6
        '
        'lstMacro2
        '
        Me.lstMacro2.FormattingEnabled = True
        Me.lstMacro2.Location = New System.Drawing.Point(12, 310)
        Me.lstMacro2.Name = "lstMacro2"
        Me.lstMacro2.Size = New System.Drawing.Size(464, 121)
        Me.lstMacro2.TabIndex = 7
        '
        'lstTempP
        '
        Me.lstTempP.FormattingEnabled = True
        Me.lstTempP.Location = New System.Drawing.Point(528, 50)
        Me.lstTempP.Name = "lstTempP"
        Me.lstTempP.Size = New System.Drawing.Size(348, 69)
        Me.lstTempP.TabIndex = 9
        '
        'pbFunction
        '
        Me.pbFunction.Location = New System.Drawing.Point(12, 455)
        Me.pbFunction.Name = "pbFunction"
        Me.pbFunction.Size = New System.Drawing.Size(261, 10)
        Me.pbFunction.TabIndex = 22
        '
        'FunctionLabel
        '
        Me.FunctionLabel.AutoSize = True
        Me.FunctionLabel.Location = New System.Drawing.Point(12, 468)
        Me.FunctionLabel.Name = "lblFun"
        Me.FunctionLabel.Size = New System.Drawing.Size(45, 13)
        Me.FunctionLabel.TabIndex = 23
        Me.FunctionLabel.Text = "Label25"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(695, 203)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(695, 190)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Label2"
        '
        'lblFileN
        '
        Me.lblFileN.AutoSize = True
        Me.lblFileN.Location = New System.Drawing.Point(12, 436)
        Me.lblFileN.Name = "lblFileN"
        Me.lblFileN.Size = New System.Drawing.Size(49, 13)
        Me.lblFileN.TabIndex = 27
        Me.lblFileN.Text = "Label25"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(93, 67)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 28
        Me.Button3.Tag = "StandardQ"
        Me.Button3.Text = "ÖFFNEN File"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ListBox2
        '
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(528, 125)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(206, 82)
        Me.ListBox2.TabIndex = 29
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.Location = New System.Drawing.Point(528, 226)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(348, 108)
        Me.ListBox1.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(174, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 31
        '
        'lstFilePathReal
        '
        Me.lstFilePathReal.FormattingEnabled = True
        Me.lstFilePathReal.Location = New System.Drawing.Point(528, 340)
        Me.lstFilePathReal.Name = "lstFilePathReal"
        Me.lstFilePathReal.Size = New System.Drawing.Size(262, 95)
        Me.lstFilePathReal.TabIndex = 34
        '
        'dlgBath
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(491, 514)
        Me.Controls.Add(Me.lstFilePathReal)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.ListBox2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.lblFileN)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FunctionLabel)
        Me.Controls.Add(Me.pbFunction)
        Me.Controls.Add(Me.lstTempP)
        Me.Controls.Add(Me.lstMacro2)
        Me.Controls.Add(Me.lstMacro)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgBath"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bath_Dialog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DirectoryBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents OP As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lstMacro As System.Windows.Forms.ListBox
    Friend WithEvents lstMacro2 As System.Windows.Forms.ListBox
    Friend WithEvents lstTempP As System.Windows.Forms.ListBox
    Friend WithEvents pbFunction As System.Windows.Forms.ProgressBar
    Friend WithEvents FunctionLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblFileN As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lstFilePathReal As System.Windows.Forms.ListBox

End Class
End Namespace
