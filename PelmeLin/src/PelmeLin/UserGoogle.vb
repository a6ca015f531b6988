' The field half of a Windows Forms dialog. It declares references to its controls: OK and Cancel
' buttons, numbered sets of text boxes, combo boxes and check boxes, radio buttons, a progress
' bar, and file, folder and color dialogs. It also holds private working values and a SigProcX
' instance owned by each form. The constructor builds the controls, and Dispose releases the
' component container before the base form's own cleanup.
Imports MathLibX

Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UserGoogle
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These fields are WithEvents, so any handler declared with a Handles clause on one of them is
    ''' attached to whatever control is assigned to it. Dropping WithEvents would break those
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents fileName As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The txtD, txtL, cb, ChannelCheck and CorrectionBox controls each come in a set numbered 1 to
    ''' 5. A change to one set should keep the other sets matching.
    ''' </summary>
    Friend WithEvents txtD5 As System.Windows.Forms.TextBox
    Friend WithEvents txtD4 As System.Windows.Forms.TextBox
    Friend WithEvents txtD3 As System.Windows.Forms.TextBox
    Friend WithEvents txtD2 As System.Windows.Forms.TextBox
    Friend WithEvents txtD1 As System.Windows.Forms.TextBox
    Friend WithEvents ProgressIndicator As System.Windows.Forms.ProgressBar
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtL5 As System.Windows.Forms.TextBox
    Friend WithEvents txtL4 As System.Windows.Forms.TextBox
    Friend WithEvents txtL3 As System.Windows.Forms.TextBox
    Friend WithEvents txtL2 As System.Windows.Forms.TextBox
    Friend WithEvents ChannelCheck5 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck4 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck1 As System.Windows.Forms.CheckBox
    Friend WithEvents cb5 As System.Windows.Forms.ComboBox
    Friend WithEvents cb4 As System.Windows.Forms.ComboBox
    Friend WithEvents cb3 As System.Windows.Forms.ComboBox
    Friend WithEvents cb2 As System.Windows.Forms.ComboBox
    Friend WithEvents cb1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtL1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMD As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CD As System.Windows.Forms.ColorDialog
    Friend WithEvents lblTrace As System.Windows.Forms.Label
    Friend WithEvents CorrectionBox5 As System.Windows.Forms.TextBox
    Friend WithEvents CorrectionBox4 As System.Windows.Forms.TextBox
    Friend WithEvents CorrectionBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CorrectionBox2 As System.Windows.Forms.TextBox
    Friend WithEvents CorrectionBox1 As System.Windows.Forms.TextBox
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents DirectoryBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents txtTrash As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents TransmitRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents rbGDist As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents rbGcstep As System.Windows.Forms.RadioButton
    Friend WithEvents rbGall As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbWidth As System.Windows.Forms.ComboBox
    Friend WithEvents FolderBrowserDialog2 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TargetDirectory As System.Windows.Forms.TextBox

    ''' <summary>
    ''' This field initializer runs after the base Form constructor and before the body of New. Each
    ''' form therefore gets its own SigProcX before InitializeComponent runs.
    ''' </summary>
    Dim _signalProcessor As New SigProcX()
    Dim _shortSetting As Short
    Dim _longSetting As Long
    Dim _longBuffer() As Long
    ''' <summary>
    ''' Only this working value has an explicit initial value. The other numeric fields start at
    ''' zero, and the array and the untyped field start as Nothing.
    ''' </summary>
    Dim _selectionIndex As Short = 0
    Dim _intSetting As Integer
    ''' <summary>
    ''' Without an As clause this field is typed Object, so any member access on it is late-bound.
    ''' </summary>
    Dim _objectState
    Dim _floatSetting As Single

    ''' <summary>
    ''' InitializeComponent must run here before any control field is used, because until then every
    ''' control reference is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base Form cleanup still runs if disposing the container
        ' throws.
        Try
            ' The container is released only when disposing is True, and only if it was ever
            ' created. When disposing is False, managed objects are left alone.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
