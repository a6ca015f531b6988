' Declares the state of a Windows Forms dialog: its picture boxes, radio buttons, buttons, labels
' and print dialog, along with private sample and spectrum buffers, counters, file paths, a file
' stream and a print document. Two MathLibX objects are created together with the form. The
' constructor only runs InitializeComponent, and Dispose releases the component container before
' the base form's cleanup. BitBlt is imported from gdi32 for copying pixel blocks between device
' contexts, and the copy raster operation code is declared beside it.
Imports System.Math
Imports MathLibX

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Component container released by Dispose; it may stay Nothing, which is why Dispose checks it
    ''' first.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses, and Friend
    ''' makes them reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents picVRuller As System.Windows.Forms.PictureBox
    Friend WithEvents picGRuller As System.Windows.Forms.PictureBox
    Friend WithEvents FftPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rb3 As System.Windows.Forms.RadioButton
    Friend WithEvents rb2 As System.Windows.Forms.RadioButton
    Friend WithEvents rb1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents lblMHZ As System.Windows.Forms.Label
    Friend WithEvents lblPRINT As System.Windows.Forms.Label
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog

#Region " Class Variables "
    Private _signalBuffer() As Double
    Private _spectrumValues() As Double
    Private _filterCoefficients() As Double

    Private _outputStream As System.IO.FileStream

    Private _byteIndex As Long
    Private _valueBytes() As Byte

    Private _curvePoints As New List(Of Point)
    Private _secondPointList As List(Of Point)
    Private _thirdPointList As List(Of Point)
    Private _curveTension As Single = 0.0F
    Private _channelIndex As Short
    Private _labelFont As Font
    ''' <summary>
    ''' Assigning Nothing to an enum gives it the value 0, which is FontStyle.Regular.
    ''' </summary>
    Private _labelFontStyle As FontStyle = Nothing
    Private _labelFormat As StringFormat
    Private _labelBounds As Rectangle
    Private _divisionCount As Short
    Private _binFrequencies() As Single
    Private _horizontalMarks() As Single
    Private _markValues() As Single
    Private _cursorX As Single
    Private _cursorPosition As Single
    Private _cursorActive As Boolean
    Private _highPassX As Single
    Private _isDragging As Boolean = False
    Private _lowPassX As Single
    Private _frameCount As Short
    Private _hasError As Boolean
    Private _lowCutoff As Double
    Private _highCutoff As Double
    Private _designStatus As Integer
    Private _designFlag As Integer
    Private _filterOutput As Double
    Private _filterLastOutput As Double
    Private _tapCount As Long
    Private _inputSamples() As Double
    ''' <summary>
    ''' A VB array bound gives the upper index, so this buffer holds 257 elements, indices 0 through
    ''' 256.
    ''' </summary>
    Private _filterBuffer(256) As Double
    Private _decimation As Short
    Private _dataPosition As Long
    Private _pendingBuffer() As Single
    Private _copyBuffer() As Single
    Private _doubleBuffer() As Double
    Private _startTime As Double
    Private _endTime As Double
    Private _centerFrequency As Double
    Private _bandwidth As Double
    Private _highPassValue As Double
    Private _isFilterReady As Boolean = False
    ''' <summary>
    ''' Field initializers like these two run before the constructor body, so both objects exist
    ''' before InitializeComponent is called.
    ''' </summary>
    Private _signalProcessor As New MathLibX.SigProcX
    Private _fourierTransformer As New MathLibX.FFTX
    Private _displayScale As Single
    Private _sampleCount As Long
    Private _lowPassNormalized As Double
    Private _averageValue As Double
    Private _filterCoefficient As Double
    Private _elapsedTicks As Long
    Private _displayValues() As Single
    Private _tempFilePath As String
    Private _tempFileName As String
    Private _outputPath As String
    Private _binCount As Short
    Private _binWidth As Short
    Private _frequencyStep As Long
    ''' <summary>
    ''' Standard GDI copy operation for BitBlt: source pixels are copied unchanged to the
    ''' destination.
    ''' </summary>
    Private Const RasterOperationCopy As Integer = &HCC0020
    Private _exportFileName As String
    Private _pageTitle As String
    Private _horizontalRulerPath As String
    Private _exportImageFormat As System.Drawing.Imaging.ImageFormat
    Private _captureBitmap As Bitmap

    ''' <summary>
    ''' Created along with the form; WithEvents lets its printing events be handled through Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents docToPrint As New System.Drawing.Printing.PrintDocument
    Private _pageSettings As PageSettings
    Private _isPrinting As Boolean
    Private _printerName As String
    Private _hasPrintedPage As Boolean
    Private _plotHeight As Single
    Private _logPositions() As Single
    Private _frequencyLabels() As String
    Private _hideGuides As Boolean = False
    Private _bytesRead As Long
    Private _bytesWritten As Long
    Private _highPassHz As Single
    Private _lowPassHz As Single
#End Region

    ''' <summary>
    ''' With SetLastError set, Marshal.GetLastWin32Error reports the cause when the call returns
    ''' False. CharSet has no effect here because no strings are passed.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="BitBlt", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, so managed components must not
        ' be touched; the Nothing check covers a form whose container was never created.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' Called in every case so the base form still releases its own resources.
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
