' Declares part of the state held by a multi-document parent window form, with no logic of its own
' in this part. That state covers an import of a Windows shell call, MathLibX signal-processing
' objects, arrays of file names and colours, buffers of single-precision values, an output file
' stream with a byte index, and flags and values for velocity lines and drawing tools.
Imports System.Data.OleDb

Imports System.IO
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Shared
Imports MathLibX
Imports ICSharpCode.SharpZipLib.Zip
Imports System.ComponentModel
Imports System.Threading

Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds the ANSI ShellExecute entry point of shell32.dll, which asks the Windows shell to
    ''' apply the verb in lpOperation to lpFile; nShowCmd sets the window state, and a result above
    ''' 32 means success.
    ''' </summary>
    Private Declare Function ShellExecuteA Lib "shell32.dll" (ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Private _currentIndex As Integer
    ''' <summary>
    ''' Created with the form, whereas _fft below stays Nothing until something assigns it.
    ''' </summary>
    Private _signalProcessor As New MathLibX.SigProcX
    Private _fft As MathLibX.FFTX

    ''' <summary>
    ''' Both arrays start as Nothing, so they must be allocated before indexing.
    ''' </summary>
    Private _fileNames() As String
    Private _traceColors() As Color

    Private _textA As String
    Private _statusText As String
    Private _selectedFileName As String
    Private _confirmOverwrite As Boolean
    Private _currentAction As String
    Private _textE As String
    Private _isFftEnabled As Boolean
    Private _projectFilePath As String
    Private _errorSuffix As String
    Private _counterA As Integer
    Private _floatsA() As Single
    Private _floatsB() As Single
    Private _textH As String
    Private SpeedColumn As String
    Private FlowColumn As String
    Private DcColumn As String
    Private RadiusColumn As String
    Private VelocityColumn As String
    Private _textN As String
    Private _floatsC() As Single
    Private _floatsD() As Single
    Private _counterB As Integer
    Private _envelopePass As Boolean
    Private _bufferLength As Integer
    Private _documentsPath As String
    Private _currentPath As String
    Private _outputFilePath As String
    Private _sizeA As Long
    Private _textS As String
    Private _counterD As Integer
    ''' <summary>
    ''' Starts as Nothing and is not opened by any code in this part.
    ''' </summary>
    Private _outputStream As System.IO.FileStream
    Private _byteIndex As Long
    Private _floatBytes() As Byte
    Private _selectedGroupText As String
    Private _amplitudeScale As Single
    Private _speedValue As Single
    Private _halfWidth As Double
    Private _isDrawReady As Boolean
    Private _textU As String

    ' Velocity-line and drawing-tool state used only by this window.
    Private EndsAreSelected As Boolean
    Private t0 As Single
    ''' <summary>
    ''' Starts at 1 while t0 starts at 0.
    ''' </summary>
    Private t2 As Single = 1
    Private T0_hep() As Single
    Private v_hepZ As Single
    Private v_hepY As Single
    Private r_dyn As Double
    Private DT_O As Boolean
    Private TransByHandOff As Boolean
    Private bNONE As Boolean
    Private DT_Selected_Index As Integer
    Private ParLayer As String = "Layer "
    Private smChangeText As String
    ''' <summary>
    ''' Holds "0.0000", a pattern that as a .NET numeric format would render 1.5 as 1.5000.
    ''' </summary>
    Private ParFramat As String = "0.0000"
    Private ProjectName As String
    Private EnvePage As Boolean

End Class
End Namespace
