' Declares the main window's fields, native imports and constants as a designer-generated partial
' Form, so every method of the class reads and writes one shared copy of this state. Sample,
' profile and coordinate data sit in dynamic arrays. Drawing resources sit in Pen, Color, Font,
' StringFormat and Bitmap fields. Map conversion settings sit in GpsToolkit projection, grid and
' datum objects. The gdi32 and user32 imports let the form copy pixels between device contexts,
' create and free its own memory DCs and bitmaps, and inspect or pump the thread's message queue
' directly.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Runtime.InteropServices.Marshal
Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each array declared without bounds is Nothing until a ReDim or an assignment sizes it, so
    ''' reading Length or an element before then throws NullReferenceException. After ReDim x(n) the
    ''' array holds n + 1 elements, indices 0 through n; for example, ReDim x(99) gives 100 samples.
    ''' </summary>
    Private _sampleBufferA() As Double

    Private _sampleBufferB() As Double
    Private _sampleBufferC() As Double
    Private _filterCoefficients() As Double
    Private _pointCounter As Long
    Private _iReturnValue As Integer
    Private _iReturn2Value As Integer
    Private _fileNames() As String
    ''' <summary>
    ''' 13369376 is hexadecimal CC0020, the GDI SRCCOPY raster operation, which makes BitBlt copy
    ''' source pixels unchanged onto the destination.
    ''' </summary>
    Private Const SrcCopyRop As Integer = 13369376
    Private _ascanDirty As Long
    ''' <summary>
    ''' Pen, Font, StringFormat and Bitmap hold GDI or GDI+ handles and implement IDisposable.
    ''' Replacing one of these fields without calling Dispose on the old object keeps its handle
    ''' alive until finalization.
    ''' </summary>
    Private _gridPen As Pen
    Private _isPlaying As Boolean
    Private _currentFilePath As String
    Private _markerX As Single
    Private _markerY2 As Single
    Private _cursor1Position As Single
    Private _scaleX As Single
    Private _cursor2Position As Single
    Private _rangeMin As Single
    Private _rangeMax As Single
    Private _selectedIndex As Integer
    Private _cursor2Index As Integer
    Private _baseRange As Single
    Private _cursor1Placed As Boolean
    Private _cursor2Placed As Boolean
    Private _displayMode As Byte
    Private _headerText As String
    Private _footerText As String
    Private _statusText As String
    Private _depthProfile() As Double
    Private _cursor1Value As Single
    Private _cursor2Value As Single
    Private _amplitudeValues() As Double
    Private _wiggleValue As Single
    Private _captionFirst As String
    Private _captionSecond As String
    Private _firstColor As Color
    Private _cursorPen2 As Pen
    Private _axisPen As Pen
    Private _lastColor As Color
    Private _pixelDensity As Single
    Private _rulerOffset As Single
    Private _leftMargin As Single
    Private _rightMargin As Single
    Private _topMargin As Single
    Private _bottomMargin As Single
    Private _zoomStartX As Single
    Private _zoomEndX As Single
    Private _zoomCenter As Single
    Private _scrollRatio As Single
    Private _velocityProfile() As Double
    Private _scanBuffer() As Single
    Private _traceBuffer() As Single
    Private _cursorPen As Pen
    Private _cursorX As Single
    Private _cursorY As Single
    Private _ascanDisplayMode As Short
    Private _depth1 As Single
    Private _depth2 As Single
    Private _altitudeMeters As Single
    Private _gridColor As Color
    Private _fontRefreshPending As Boolean
    Private _smoothedValues() As Single
    Private _sampleCount2 As Integer
    Private _axisLabel As String
    Private _gainIndex As Short
    Private _rangeIndex As Short
    Private _filterIndex As Short
    Private _markerIndices() As Integer
    Private _negativePeaks() As Integer
    Private _markerRed As Integer
    Private _markerGreen As Integer
    Private _markerBlue As Integer
    Private _traceColor As Color
    Private _markerSize2 As Short
    Private _endIndex2 As Short
    Private _markerCount As Integer
    ' Set when the drawn objects are (re)opened (ReopenObjects); nothing reads them.
    Private CBintGraph As Boolean, CBMessege As Boolean
    Private _layerCount As Integer
    Private _tracePointCount As Integer
    Private _backColor As Color
    Private _dotStyle As Short
    Private _displayUnit As String
    Private _lineWidth As Short
    Private _penWidth As Short
    Private _pendingState As Object
    Private _exportPath As String
    Private _topOffset As Single, _shapeStartY As Single
    Private _leftOffset As Single
    Private _rightOffset As Single
    Private _bottomOffset As Single
    Private _resampledValues() As Single
    Private _rawSamples() As Short
    Private _bitsPerSample2 As Short
    Private _channelCount2 As Short
    Private _scrollMaximum As Long
    Private _sourceFolder As String
    Private _targetFolder As String
    Private _logFilePath As String
    Private _reportTitle As String
    Private _dateFormat As String
    Private _timeFormat As String
    Private _vesselName As String
    Private _operatorName As String
    Private _deviceSerial As String
    Private _exportFileName As String
    Private _isFilterOn As Boolean
    Private _isGridVisible As Boolean
    Private _isMarkerLocked As Boolean
    Private _isTraceHidden As Boolean
    Private _isAutoScale As Boolean
    Private _tempFileName As String
    Private _gpsSentence As String
    Private _nmeaLine As String
    Private _rawHeaderText As String
    Private _recordLabelText As String
    Private _rulerLabelText As String
    Private _gridLabelText As String
    Private _pathLabelText As String
    Private _infoLabelText As String
    Private _markerLabelText As String
    Private _verticalScale As Single
    Private _horizontalCrop As Boolean
    Private _horizontalScale As Single
    Private _depthScale2 As Single
    Private _depthOffset As Single
    Private _traceSpacing As Single
    Private _scanSpacing As Single
    Private _baselineY As Single
    Private _peakValue As Single
    Private _troughValue As Single
    Private _envelopeValue As Single
    Private _thresholdLevel As Single
    Private _noiseFloor As Single
    Private _sensitivityLevel As Single
    Private _contrastLevel As Single
    Private _brightnessLevel As Single
    Private _hueShift As Single
    Private _saturationLevel As Single
    Private _sharpnessLevel As Single
    Private _blurRadius As Single
    Private _edgeStrength As Single
    Private _smoothingFactor As Single
    Private _decayRate As Single
    Private _attackRate As Single
    Private _releaseRate As Single
    Private _isDirty As Boolean
    ''' <summary>
    ''' A ColorPalette applies to indexed pixel formats. Edits to a palette taken from an image's
    ''' Palette property take effect only after the palette is assigned back to that property.
    ''' </summary>
    Private _ascanBitmap As Drawing.Bitmap
    Private _palette As System.Drawing.Imaging.ColorPalette
    ''' <summary>
    ''' This value matches Math.PI to 14 decimal places, so results computed with it can differ from
    ''' Math.PI results in the last bits.
    ''' </summary>
    Private Const _piApprox As Double = 3.14159265358979
    ''' <summary>
    ''' Both lists are declared without New, so each stays Nothing until it is created, and calling
    ''' Add on it before then throws.
    ''' </summary>
    Private _zoomPoints As List(Of Point)
    Private _gpsPoints As List(Of Point)
    Private _dragOffsetX As Single
    Private _dragOffsetY As Single
    Private _rulerStartPoint As Point
    Private _rulerEndPoint As Point
    Private _labelAnchorPoint As Point
    Private _labelOffsetPoint As Point
    Private _scanStep As Short
    Private _markerY As Single

    ''' <summary>
    ''' Two BitBlt declarations coexist as overloads because their parameter types differ. Calls
    ''' passing IntPtr handles bind to this DllImport version, and calls passing Integer handles
    ''' bind to the Declare version below. Both return nonzero or True on success.
    ''' </summary>
    <DllImport("gdi32.dll", EntryPoint:="BitBlt", CharSet:=CharSet.Auto, SetLastError:=True)> _
     Private Shared Function BitBlt(ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    End Function
    ''' <summary>
    ''' ShowCursor adjusts a per-thread display counter and returns the new count. The cursor is
    ''' visible only while the count is zero or more, so hide and show calls must be balanced to
    ''' restore the cursor.
    ''' </summary>
    Private Declare Function ShowCursor Lib "user32" (ByVal bShow As Long) As Long
    ''' <summary>
    ''' With hWnd 0 and both filter bounds 0, PeekMessage looks at messages for every window of the
    ''' calling thread. It returns at once, giving nonzero only when a message was found. wRemoveMsg
    ''' 0 leaves the message queued, and 1 removes it.
    ''' </summary>
    Private Declare Function PeekMessage Lib "user32" Alias "PeekMessageA" (ByRef lpMsg As NativeMessage,
                                                            ByVal hWnd As Integer,
                                                            ByVal wMsgFilterMin As Integer,
                                                            ByVal wMsgFilterMax As Integer,
                                                            ByVal wRemoveMsg As Integer) As Integer
    ''' <summary>
    ''' DispatchMessage hands a message already retrieved into NativeMessage to the window procedure
    ''' of its target window.
    ''' </summary>
    Private Declare Function DispatchMessage Lib "user32" Alias "DispatchMessageA" (ByRef lpMsg As NativeMessage) As Integer
    ''' <summary>
    ''' GetMessage blocks until a message arrives. It returns 0 when the message is WM_QUIT, -1 on
    ''' error and another nonzero value otherwise, so a loop must not treat every nonzero result as
    ''' success.
    ''' </summary>
    Private Declare Function GetMessage Lib "user32" Alias "GetMessageA" (ByRef lpMsg As NativeMessage,
                                                           ByVal hWnd As Integer,
                                                           ByVal wMsgFilterMin As Integer,
                                                           ByVal wMsgFilterMax As Integer) As Integer
    ''' <summary>
    ''' GetQueueStatus returns a packed value. The high word holds the message types currently
    ''' queued and the low word holds the types added since the last call, each masked by fuFlags.
    ''' </summary>
    Private Declare Function GetQueueStatus Lib "user32" (ByVal fuFlags As Integer) As Integer
    'Windows API
    Private Declare Function CreateDC Lib "gdi32" Alias "CreateDCA" (ByVal lpDriverName As String, ByVal lpDeviceName As String, ByVal lpOutput As String, ByVal lpInitData As String) As Integer
    ''' <summary>
    ''' A DC from CreateCompatibleDC or CreateDC must be released with DeleteDC, and a bitmap from
    ''' CreateCompatibleBitmap with DeleteObject. These Integer handles are plain numbers that the
    ''' runtime never frees.
    ''' </summary>
    Private Declare Function CreateCompatibleDC Lib "GDI32" (ByVal hdc As Integer) As Integer
    Private Declare Function CreateCompatibleBitmap Lib "GDI32" (ByVal hdc As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer) As Integer
    ''' <summary>
    ''' SelectObject returns the object previously selected into the DC. That object has to be
    ''' selected back before the new bitmap is passed to DeleteObject, because a bitmap still
    ''' selected into a DC cannot be deleted.
    ''' </summary>
    Private Declare Function SelectObject Lib "GDI32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Private Declare Function BitBlt Lib "GDI32" (ByVal hDestDC As Integer, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hSrcDC As Integer, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal dwRop As Integer) As Integer
    Private Declare Function DeleteObject Lib "GDI32" (ByVal hObject As Integer) As Integer
    Private Declare Function DeleteDC Lib "GDI32" (ByVal hdc As Integer) As Integer

    Private Const _maxTraceLength As Short = 161

    Private Const _defaultGain As Short = 1

    Private Const _zeroIndex As Short = 0
    Private Const _channelSlots As Short = 4
    Private Const _pairCount As Short = 2
    Private Const _headerSize As Short = 32
    Private Const _byteDepth As Short = 8
    Private Const _frameHeaderSize As Short = 16

    Private Const _bufferSize As Short = 128

    Private Const _versionNumber As Short = 1
    ''' <summary>
    ''' Boolean constants are fixed at compile time, so an If that tests one of them always takes
    ''' the same branch.
    ''' </summary>
    Private Const _isDebugMode As Boolean = True
    Private Const _isVerbose As Boolean = True
    Private Const _isSafeMode As Boolean = True
    Private Const _blockSize As Short = 64
    Private Const _isLoggingEnabled As Boolean = True
#Region " DECLARE VARIABLES "

    Private _activeTrackIndex As Integer
    ''' <summary>
    ''' At class level Dim declares a Private field, the same access as the Private declarations
    ''' around it.
    ''' </summary>
    Dim _projection As GpsToolkit.GpsProjection
    ''' <summary>
    ''' In a comma list followed by one As clause, every name gets that type, so both fields here
    ''' are GpsToolkit.GpsGridParameters. The same holds for each multi-name declaration below.
    ''' </summary>
    Private _gridParams, _gridParametersSecondary As GpsToolkit.GpsGridParameters

    Private _datumParams As GpsToolkit.GpsDatumParameters
    Private _fileHandle As Integer
    Private _amplitudeScale As Single

    Private _frameTimestamp As Long
    Private _lastOpenedPath As String
    Private _tempFilePath As String
    Private _lastExportedPath As String

    Private _startTicks As Long
    Private _sampleCount As Long

    Private _bitsPerSample As Short
    Private _lineSpacing, _depthScale As Single

    Private _latitudeDegrees, _longitudeDegrees As Double
    Private _offsetLatitude As Single
    Private _ascanWidth As Single
    Private _ascanHeight, _halfHeight As Single

    ''' <summary>
    ''' The FileStream keeps its operating system file handle open until it is disposed, and other
    ''' opens of the same file may fail while it is held.
    ''' </summary>
    Private _logStream As FileStream
    Private _aspectRatio As Single
    Private _imageWidth As Integer
    Private _fileSizeBytes As Long
    Private _rawBuffer() As Byte, _processedBuffer() As Byte
    Private _pageIndex As Integer
    Private _bitmapWidth As Integer
    Private _chunkIndex As Integer
    Private _previousImage As Image, _previewImage As Image
    ''' <summary>
    ''' This is the only Public field, so code outside the form can read and change the count
    ''' directly.
    ''' </summary>
    Public _indicatorDrawCount As Long
    Private _overlayBitmap As Drawing.Bitmap
    Private _isOverlayVisible As Boolean
    Private _rowCount As Short
    Private _frameByteStride As Integer
    ''' <summary>
    ''' Short fields range from -32768 to 32767. With Visual Basic's default integer overflow
    ''' checking, arithmetic that leaves that range throws OverflowException instead of wrapping.
    ''' </summary>
    Private _startFrame, _endFrame As Short

    Dim _frameStep As Short
    Dim _lowPassCutoff, _highPassCutoff, _bandwidth As Single
    Dim _gainDb, _attenuationDb, _phaseShift As Single

    Dim _filterOrder, _filterGain, _dampingFactor, _resonance As Single
    Dim _bufferStart As Long
    Private _defaultStep As Single
    ' FONT DECLARATION
    Private _labelFont As Font
    Private _altMaxSample As Long
    Private _fontSizeIndex As Short
    Private _altStep As Single
    Private _cacheTicks As Long
    Private _labelHeight, _labelPaddingX, _labelPaddingY, _tickSpacing As Single
    Private _labelFontStyle As FontStyle
    Private _labelFormat As StringFormat
    Private _labelBounds As Rectangle
    Private _drawTicks As Long
    Private _hintX, _hintY, _hintWidth As Single
    Private _boldStyle As FontStyle
    Private _labelBounds2 As Rectangle
    Private _labelFormat2 As StringFormat

    Private _rulerFontStyle As FontStyle
    Private _rulerStringFormat As StringFormat
    Private _labelBounds3 As Rectangle
    Private _palWidth As Short
    Private _paletteStart, _minorTickSpacing, _paletteStep, _paletteGamma, _paletteBias As Single

    Private _scratchBitmap As Drawing.Bitmap
    Private _scratchPalette As System.Drawing.Imaging.ColorPalette
    Private _encodedBytes() As Byte
    Private _exportBitmap As Drawing.Bitmap
    Private _exportPalette As System.Drawing.Imaging.ColorPalette
    Private _checksumBytes As Byte()
    Private _savedLeft As Short
    Private _savedTop As Short
    Private _lastWattefallHeight As Short
    Private PixelScale As Short
    Private _trackGap As Short
    Private _trackWidth As Short
    Private _trackHeight As Short
    Private _trackDepth As Short
    Private _sweepStart, _sweepEnd As Single
    Private _sweepValues() As Single
    Private _isSweeping As Boolean
    Dim _gridColor2 As Color
    ''' <summary>
    ''' The six names share one Integer declaration, and each starts at 0 until it is assigned.
    ''' </summary>
    Private _bufferPosition, _bufferLimit, _bufferCapacity, _bufferHead, _bufferTail, _bufferSpare As Integer
    Private _gradientStartColor As Color
    Private _gradientEndColor As Color, _gridStep As Short, _gridOffset As Short
    Private _gridDivisions As Short, _gridSpacing As Short, _gridLineWidth As Short, _gridMargin As Short

    Dim _isGridLocked As Boolean
    Private _interpolatedA() As Single
    Private _interpolatedB() As Single

    Private _timestampBuffer() As Long
    Private _clickX, _clickY As Single

    Dim _isClicked As Boolean
    Private _rulerColor As Color
    Private _selectionX1, _selectionY1, _selectionX2, _cropSpan, _cropLeft As Single
    Private _cropTop As Single
    Private _startIndex As Long
    Private _currentValue, _lowerRangeBound As Single
    Private _ruleStep, _ruleSpan As Single
    Private _ruleIndexA As Short
    Private _endIndex As Short

    Private _depthCoefficient As Single
    Private _ruleTicks() As Long
    Private _ruleValues() As Single
    Private _ruleMarks() As Long
    Private _ruleOffsets() As Long
    Private _ruleStartTicks As Long
    Private _ruleEndValue As Single
    Private _ruleEndTicks As Long
    Private _sampleIndexA, _sampleIndexB, _sampleIndexC, _sampleIndexD, _sampleIndexE, _sampleIndexF, _sampleIndexG As Integer
    Private _ampScale As Single
    Private _ampOffset, _ampRange As Single
    Private _ampBias As Single
    Private _isAmpLocked As Boolean
    Private _ampMin As Single
    Private _ampMax As Single
    Private _peakColor As Color
    Private _latitudes() As Double
    Private _longitudes() As Double
    Private _elevations() As Double
    Private _auxValuesB() As Double
    Private _auxValuesA() As Double
    Private _channelBuffer() As Short
    Private _channelScale As Single
    Private _channelValues() As Single
    Private _channelLimit As Short
    Private _channelOffset As Single
    Private _channelHead, _channelTail, _channelSpare As Integer
    Private _markerAlpha As Single
    Private _currentValue2 As Integer
    Private _markerSize, _markerOffset, _markerStride As Single
    Private _markerValues() As Short
    Private _markerLimit As Short
    Private _lastLatitude As Double
    Private _lastLongitude As Double
    Private _currentNorthing As Double
    Private _currentEasting As Double
    Private _zoomMidpoint As Double
    Private _zoomPivot As Double
    Private _frameCounter As Integer
    Private _frameLimit As Integer
    Private _frameSpare As Integer
    Private _frameColor As Color
    ''' <summary>
    ''' A Byte holds 0 to 255, the same range Color.FromArgb accepts for alpha, so this field can be
    ''' passed as alpha without a range check.
    ''' </summary>
    Private _frameAlpha As Byte
    Private _frameWidth As Single
    Private _channelWidth As Single
    ''' <summary>
    ''' Class-level Dim makes these three Long fields Private, and all three share the Long type.
    ''' </summary>
    Dim _sampleCount3, _windowSize, _fileReadOffset As Long
    Private _markerWeight, _ngrValue, _scaleMode, _displayMode2, _sliderLimit, _unitMode As Short
    Private MinIndex As Integer
    Private MaxIndex As Integer
    Private _rangeStart, _rangeEnd, _depthOffset2 As Single
    Private _coefficientsA() As Single
    Private _coefficientsB() As Single
    Private _coefficientsC() As Single
    Private _coefficientsD() As Single
    Private _coefficientsE() As Single
    Private _historyIndex, _historyLimit As Integer
    ''' <summary>
    ''' This structure is passed ByRef to PeekMessage, GetMessage and DispatchMessage, which fill it
    ''' with or read from it the retrieved message.
    ''' </summary>
    Private _nativeMessage As NativeMessage
    ''' <summary>
    ''' An IContainer collects components registered with it so they can be disposed together.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets methods attach to these labels' events through Handles clauses. Assigning a
    ''' new Label to one of these fields moves those handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents lblMaxSamplAmount As System.Windows.Forms.Label
    Friend WithEvents lblPRF As System.Windows.Forms.Label
    Friend WithEvents lblSerialN As System.Windows.Forms.Label
    Friend WithEvents lblEnkT As System.Windows.Forms.Label
    Friend WithEvents lblNMEA_tempFile As System.Windows.Forms.Label
    Friend WithEvents lblGoog1 As System.Windows.Forms.Label
    Friend WithEvents lblBAS_ID As System.Windows.Forms.Label
    Friend WithEvents lblBAS_Model As System.Windows.Forms.Label
    Friend WithEvents lblLine1 As System.Windows.Forms.Label
    Friend WithEvents lblLine2 As System.Windows.Forms.Label
    Friend WithEvents lblTracks As System.Windows.Forms.Label
    Friend WithEvents lblWScanB As System.Windows.Forms.Label
#End Region

End Class
End Namespace
