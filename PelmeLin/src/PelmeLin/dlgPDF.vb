' Declares the private state of the dlgPDF form, which is a designer-marked partial class deriving
' from Form. The state covers bit-valued Short constants, Boolean switches, page and drawing
' settings, numeric and image buffers, and Win32 declarations for reading the message queue and
' copying bitmaps with BitBlt. Because the class is Partial, each field here is shared by every
' part of dlgPDF. Nothing here assigns the fields, so numbers start at zero, Booleans at False,
' and strings, arrays and object references at Nothing.
Imports System.Drawing.Printing

Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private _pendingCount As Integer
    Private _tag As Object
    Dim _fromPage As Long
    ''' <summary>
    ''' 161 equals FlagOneTwentyEight Or FlagThirtyTwo Or FlagOne (128 + 32 + 1), so this default
    ''' can be built from, or tested against, the single-bit constants below.
    ''' </summary>
    Const DefaultFlags161 As Short = 161
    Const FlagOne As Short = 1
    Const FlagZero As Short = 0
    ''' <summary>
    ''' Each Flag constant from here on is a single power of two, so the constants can be combined
    ''' with Or and tested with And without overlapping.
    ''' </summary>
    Const FlagFour As Short = &H4
    Const FlagTwo As Short = &H2
    Const FlagThirtyTwo As Short = &H20
    Const FlagEight As Short = &H8
    Const FlagSixteen As Short = &H10
    Const FlagOneTwentyEight As Short = &H80
    ''' <summary>
    ''' This has the same value as FlagOne, so a mask built from both still has only bit 1 set.
    ''' </summary>
    Const FlagOneAlt As Short = &H1
    Const EnableBanner As Boolean = True
    Const EnableRange As Boolean = True
    Const EnablePreview As Boolean = True
    Const FlagSixtyFour As Short = &H40
    Const EnableLogo As Boolean = True
    Dim _lineCounter As Integer
    ''' <summary>
    ''' This is the GDI raster-operation code for a plain source copy, and it is meant to be passed
    ''' as the rop argument of the BitBlt declaration at the end.
    ''' </summary>
    Const SrcCopyRop As Integer = &HCC0020
    Dim _fileNameBase As String
    Dim _outputFolder As String
    Dim _imageFormat As System.Drawing.Imaging.ImageFormat
    Dim _bitmapBuffer As Bitmap

    ' Document to print.
    ' Page settings.
    Private _pageSettings As PageSettings

    Private _isBusy As Boolean

    Dim _currentPath As String
    Dim _isCancelled As Boolean
    Dim _zoomFactor As Single
    ''' <summary>
    ''' Undimensioned array fields like this one stay Nothing until they are ReDim'd or assigned, so
    ''' indexing them earlier throws.
    ''' </summary>
    Dim _columnWidths() As Single
    Dim _stringLines() As String
    ''' <summary>
    ''' In VB.NET, the As Long clause applies to both names in this Dim, so _offsetFirst is also a
    ''' Long.
    ''' </summary>
    Dim _offsetFirst, _offsetSecond As Long
    Dim LineCount As Integer
    Dim DataFilePath As String
    Dim Samples() As Single
    Dim FileOffset As Long
    Dim _marginTop As Single
    Dim _copyCount As Short
    Dim _labelFont As Font
    Dim _stringFormat As StringFormat
    Dim _drawRect As Rectangle
    Dim _headerRect As Rectangle
    Dim _footerFormat As StringFormat
    Dim _pageNumberStep As Short
    Dim _leftMargin As Single
    Dim _rightMargin As Single
    Dim _lineSpacing As Short
    Dim _topOffset As Single
    Dim _bottomOffset As Single
    Dim _outputStream As System.IO.FileStream
    Dim DisplayRows As Integer
    Dim DisplayWidth As Integer
    Dim _bitmap As Bitmap
    Dim DisplayHeight As Integer
    Dim ScanCount As Integer
    Dim _previewImage As Image
    Dim _rotatedImage As Image
    Dim PaletteFilePath As String
    Dim _dataSize As Long
    Dim ImageBytes() As Byte
    Dim _byteCount As Integer
    Dim _bitsPerPixel As Integer
    Dim StartLine As Long
    Dim _currentPage As Integer
    Dim _imagePath As String
    Dim _pageImage As Image
    Dim RowTotal As Long
    Dim _isReady As Boolean
    Dim _pageOffsets() As Long
    Dim _pdfDocument As PDFCreatorPilotLib.PDFDocument4
    Dim _exportTitle As String
    Dim _marginLeftPx As Integer
    Dim _marginTopPx As Integer
    Dim _gridStep As Short
    Dim _gridStepY As Short
    Dim _totalTicks As Long
    Dim _multiplier As Long
    Dim _stopTicks As Long
    Dim _frameTicks As Long
    Dim _fontSizeCode As Short
    Dim _bytesWritten As Long
    Dim _channelCount As Short
    Dim _barWidth As Single
    Dim _barHeight As Single
    ''' <summary>
    ''' Shadows makes the name Scale inside this class refer to this Single field, hiding the Scale
    ''' methods that the form inherits from Control.
    ''' </summary>
    Private Shadows Scale As Single
    Dim _xCoords() As Single
    Dim _yCoords() As Single
    Dim _zCoords() As Single
    Dim _scaleFactorF As Single
    Dim _isAscending As Boolean
    Dim _caption As String
    Dim Palette As System.Drawing.Imaging.ColorPalette
    Dim _sampleBuffer() As Single
    Dim _offsetValue As Long
    Dim UpperMarks() As Short
    Dim LowerMarks() As Short
    Dim _lineValues() As Single
    Dim _lineOffsets() As Single
    Dim _doubleValuesA() As Double
    Dim _doubleValuesB() As Double
    Dim _shortBufferC() As Short

    Dim _elapsedTicks As Long
    Dim _statusText As String
    Dim _helpText As String

    Dim _spacingE As Single
    Dim _spacingF As Single
    Dim _spacingG As Single
    Dim _spacingH As Single
    Dim _spacingI As Single
    Dim _spacingJ As Single
    Dim _isHighlighted As Boolean
    Dim _pageOrientationCode As Short
    Dim FirstColumn As Integer
    Dim LastColumn As Integer
    Dim _cellWidth As Single
    Dim _cellHeight As Single
    Dim _cellIndex As Integer
    Dim _cellWidths() As Single
    Dim _cellHeights() As Single
    Dim _gutterWidth As Single
    Dim _gutterHeight As Single
    Dim _rulerValue As Double
    Dim _loadStartTicks As Long
    Dim _loadEndTicks As Long
    Dim _columnSpan As Long
    Dim _ratioC As Single
    Dim _ratioD As Single
    Dim _tickMarkA As Long
    Dim _tickMarkB As Long
    Dim _tickMarkC As Long
    Dim _tickMarkD As Long
    Dim _offsetValue2 As Single
    Dim _pathFolder As String
    Dim _pathFile As String
    Dim _pathTemp As String
    Dim _pathBackup As String
    Dim UseAlternateSource As Boolean
    Dim _colorRed As Byte
    Dim _colorGreen As Byte
    Dim _colorBlue As Byte
    Dim _colorAlpha As Byte
    Dim _colorIndex As Byte
    Dim _colorMode As Byte
    Dim _savedValueOne As String
    Dim _savedValueTwo As String

    ''' <summary>
    ''' This is a class-level message record that PeekMessage and GetMessageA can fill in through
    ''' their ByRef parameter.
    ''' </summary>
    Dim _message As NativeMessage
    Dim _cancelRequested As Boolean
    ''' <summary>
    ''' Plain Declare defaults to ANSI marshalling, which matches the explicit PeekMessageA alias.
    ''' The return value is nonzero when a message was available, and removeFlags decides whether
    ''' that message is taken off the queue.
    ''' </summary>
    Private Declare Function PeekMessage Lib "user32" Alias "PeekMessageA" (ByRef msg As NativeMessage, ByVal hWnd As Integer, ByVal filterMin As Integer, ByVal filterMax As Integer, ByVal removeFlags As Integer) As Integer
    Private Declare Function DispatchMessageA Lib "user32" (ByRef msg As NativeMessage) As Integer
    ''' <summary>
    ''' Unlike PeekMessage, GetMessageA blocks until a message arrives, so calling it on an empty
    ''' queue stalls the form's thread.
    ''' </summary>
    Private Declare Function GetMessageA Lib "user32" (ByRef msg As NativeMessage, ByVal hWnd As Integer, ByVal filterMin As Integer, ByVal filterMax As Integer) As Integer
    ''' <summary>
    ''' This returns queue status bits for the kinds named in flags without removing any message.
    ''' </summary>
    Private Declare Function GetQueueStatus Lib "user32" (ByVal flags As Integer) As Integer
    ''' <summary>
    ''' Auto lets the runtime pick the gdi32 entry point. The call copies a width-by-height block
    ''' between device contexts and returns False on failure.
    ''' </summary>
    Private Declare Auto Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal xDest As Integer, ByVal yDest As Integer, ByVal width As Integer, ByVal height As Integer, ByVal hdcSrc As IntPtr, ByVal xSrc As Integer, ByVal ySrc As Integer, ByVal rop As System.Int32) As Boolean

End Class
End Namespace
