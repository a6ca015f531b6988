' Defines the gain dialog form: designer-declared text boxes GainPoint1 to GainPoint10, labels, a
' combo box, a ruler picture box and status-strip items, plus many fields for curve, ruler and
' A-scan drawing state. CreatAscan_Array reads one trace record from the working binary file into
' _ascanData, sized to hold the record's samples and trailer together. Median returns the middle
' value of a sorted copy of an array, leaving the caller's order untouched. Dispose releases the
' component container before handing off to the base form.
Imports Infragistics.Win

Imports System
Imports System.IO


Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in this class attach to these controls through Handles clauses.
    ''' </summary>
    Friend WithEvents GainPoint8 As System.Windows.Forms.TextBox
    Friend WithEvents GainPoint7 As System.Windows.Forms.TextBox
    Friend WithEvents GainPoint6 As System.Windows.Forms.TextBox
    Friend WithEvents GainPoint5 As System.Windows.Forms.TextBox
    Friend WithEvents GainPoint4 As System.Windows.Forms.TextBox
    Friend WithEvents GainPoint3 As System.Windows.Forms.TextBox
    Friend WithEvents GainPoint2 As System.Windows.Forms.TextBox
    Friend WithEvents GainPoint1 As System.Windows.Forms.TextBox
    Friend WithEvents time As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PrBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents picRRuler As System.Windows.Forms.PictureBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents GainPoint10 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GainPoint9 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblTrace As System.Windows.Forms.Label

    Dim _isInitialized As Boolean = False
    Dim _gainValue As Single
    Dim _rulerDivisions As Short
    Dim _backBuffer As Bitmap
    Dim _ascanData() As Single
    Dim _maxPointIndex As Short
    Dim _isLoading As Boolean = False
    Dim _selectedPoint As Short
    Dim _ascanBackup() As Single
    Dim _isEditing As Boolean
    ''' <summary>
    ''' Starts as an empty list, while _ascanPoints and _rulerPoints stay Nothing until assigned.
    ''' </summary>
    Dim _curvePoints As List(Of Point) = New List(Of Point)
    Dim _ascanPoints As List(Of Point)
    Dim _rulerPoints As List(Of Point)
    Dim _curveTension As Single = 0
    Dim _startGain As Single
    Dim _endGain As Single
    Dim _gainStep As Single
    Dim _dbRange As Single
    Dim _curveOffset As Single
    Dim _curveSlope As Single

    Dim _firstFunctionName As String
    Dim _dacFunctionName As String
    Dim _dacFunctionAltName As String
    Dim _secondFunctionName As String
    Dim _averageModeName As String
    Dim _extraTextOne As String
    Dim _extraTextTwo As String
    Dim _dataFilePath As String
    Dim _extraTextFour As String

    Dim _gainCurve() As Single
    Dim _cancelRequested As Boolean
    Dim _echoWeights() As Single

    Dim _fileLength As Long
    Dim _gainValues() As Single
    Dim _dataStream As FileStream
    Dim _fileOffset As Long
    Dim _readBuffer() As Byte
    Dim _fitCurve() As Single

    Dim _peakLevel As Single
    Dim _noiseFloor As Single
    ''' <summary>
    ''' Nothing converts to the zero enum value, which is FontStyle.Regular.
    ''' </summary>
    Dim _rulerFontStyle As FontStyle = Nothing
    Dim _rulerStringFormat As StringFormat
    Dim _labelBounds As Rectangle
    Dim _rulerMargin As Short = 8
    Dim _pointSpacing As Single
    ''' <summary>
    ''' Declared with upper bound 1, so it holds two Singles at indexes 0 and 1.
    ''' </summary>
    Dim _altPointScreenY(1) As Single
    Dim _amountSteps As Single
    Dim _ascanXPositions() As Single
    Dim _ascanYPositions() As Single
    Dim _ascanHeight As Single

    Dim _upperLimit As Short = 60
    Dim _lowerLimit As Short = -20
    Dim _selectedFunction As Short = 0
    Dim _gainCalculated As Boolean = False
    Dim _gainSamples() As Single
    Dim _sampleBuffer() As Single
    Dim _thresholdLevel As Single
    Dim _averageSelected As Boolean = False
    Dim _peakWindowSize As Integer
    Dim _gainIndex As Short
    Dim _stepValues As Double()
    Dim _frameCount As Integer
    Dim _peakIndices As Integer()

    Dim _startTicks As Long
    Dim _endTicks As Long
    Dim _zoomLevel As Single = 0
    Dim _panOffset As Single
    Dim _dataSeries() As Single
    Dim _averageWindow As Integer
    Dim _visibleCount As Integer
    Dim _sampleTime As Double
    Dim _currentIndex As Integer = 0
    Dim _pointTotal As Integer = 0
    ''' <summary>
    ''' Upper bound 6 gives seven Shorts at indexes 0 through 6.
    ''' </summary>
    Dim _gainTable(6) As Short
    Dim _isPositiveDominant As Boolean = False
    Dim _baselineY As Single
    Dim _dataScale As Single
    Dim _horizontalScale As Single
    Dim _peakIndex As Single
    Dim _currentText As String
    ''' <summary>
    ''' Mean absolute amplitude of each trace up to its first zero crossing, filled by
    ''' LoadScanData.
    ''' </summary>
    Dim _traceAverages() As Single

    ''' <summary>
    ''' Field initializers, such as the empty _curvePoints list, run before InitializeComponent in
    ''' this constructor.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Loads trace Long22 of the working file WorkFilePath into _ascanData for the preview. A record is
    ''' SampleCount samples plus 4 trailer Singles, and FileGet positions are 1-based.
    ''' </summary>
    Private Sub CreatAscan_Array()
        ' FreeFile returns an unused file number, and the FileClose below releases it so later
        ' FreeFile calls can reuse it.
        Dim fileNumber As Integer = FreeFile()
        ' Upper bound SampleCount + 3 gives SampleCount + 4 elements, exactly one record, so a
        ' single FileGet fills the whole array. With SampleCount 100 that is 104 Singles.
        ReDim _ascanData(CInt(App.Globals.SampleCount + 3))
        FileOpen(fileNumber, App.Globals.WorkFilePath, OpenMode.Binary)
        ' The byte position is the record index times the record size in bytes, plus one. With
        ' SampleCount 100 and Long22 2, that is 2 * (104 * 4) + 1 = 833, the first byte of the
        ' third record.
        FileGet(fileNumber, _ascanData, App.Globals.Long22 * ((App.Globals.SampleCount + 4) * 4) + 1)
        FileClose(fileNumber)
    End Sub

    ''' <summary>
    ''' Middle value of the sorted copy; an even count gives the mean of the two middle values.
    ''' </summary>
    Private Function Median(ByVal values() As Single) As Double
        ' Sorting a clone keeps the caller's array in its original order.
        Dim sorted() As Single = CType(values.Clone(), Single())
        Array.Sort(sorted)
        ' Integer division: a length of 5 gives middle 2, the third element, and a length of 4
        ' also gives 2, so the middle pair is at indexes 1 and 2.
        Dim middle As Integer = sorted.Length \ 2
        If sorted.Length Mod 2 = 1 Then Return sorted(middle)
        ' CDbl makes the sum a Double. For example, {3, 1, 2, 5} sorts to {1, 2, 3, 5} and returns
        ' (2 + 3) / 2 = 2.5. An empty array also reaches this line, with middle 0, and index -1
        ' throws IndexOutOfRangeException.
        Return (CDbl(sorted(middle - 1)) + sorted(middle)) / 2
    End Function

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on explicit disposal (disposing True) and only if it was
        ' created.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' The base form's Dispose runs in every case, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
