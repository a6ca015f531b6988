' Holds the main form's shared state: interaction flags and indexes, point lists for cursors and
' curves, helper objects for transforms, signal processing and sorting, byte buffers, pixel
' formats and sizes, and a rubber-band helper bound to the form. Field initializers run before the
' constructor body, so these objects exist before InitializeComponent builds the controls. The one
' method copies a screen rectangle into a managed Bitmap through GDI device contexts, and it
' releases each handle it creates.
Imports MathLibX
Imports System.Collections.Generic
Imports System.Drawing.Bitmap
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports Infragistics.Shared
Imports System.Drawing.Font
Imports System.Drawing.Imaging
Imports PelmeLin


Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

#Region "Declarations"

    Private Property iReturn As Int32
    Private Property iReturn2 As Int32
    Private Property ValuesArray As String()

#End Region

#Region "Declaration"

    Private _ascanVisible As Boolean = False
    Private _isDrawing As Boolean = False
    Private _cropEnabled As Boolean = False
    Private _isPanning As Boolean = False
    Private _scanIndex As Int32 = 0
    Private _hoverIndex As Int32 = -1

    Private _cursorPoints As List(Of Point) = New List(Of Point)
    Private _curvePoints2 As List(Of Point) = New List(Of Point)

    Private _lastMousePoint As Point = New Point(10, 0)
    Private _dragStartPoint As Point = New Point(10, 0)

#End Region
#Region "Refresh Reports"

    Private _fftProcessor As FFTX = New FFTX
    ''' <summary>
    ''' The upper bound is 0, so the array starts with a single element.
    ''' </summary>
    Private _sampleBuffer(0) As Int16
    Private _isRecording As Boolean = False
    Private _firstIndex As Int64 = 0
    Private _lastIndex As Int64 = 0
    Private _signalProcessor As SigProcX = New SigProcX
    Private _sorter As SortX = New SortX
    Private _gridPen2 As Pen = New Pen(_gridColor2, 1)

    Private _frameSize As Int64 = 256
    Private _lastLoadTicks As Int64 = 50

    Private _curveTension As Single = 0

    Private _pixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format8bppIndexed

#Region "Nextels Vars"
    Private _imageHeight As Int32 = CInt(App.Globals.SampleCount)
    Private _channelCount As Int32 = App.Globals.Short97
    Private _clientHeight As Int32 = App.Globals.Short97
    Private _offsetValue As Int64 = 0
#End Region
#Region "DepthChart"
    ''' <summary>
    ''' The number is the upper bound, so each buffer has 257 bytes, indexes 0 through 256. The same
    ''' holds for the buffers declared below.
    ''' </summary>
    Private _bufferA(256) As Byte, _bufferB(256) As Byte, _blueValues(256) As Byte
    Private _fontSize As Single = 12

    Private _overlayPixelFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format8bppIndexed
    Private _bufferD(256) As Byte, _bufferE(256) As Byte, _bufferF(256) As Byte
    Private _frameSizeAlt As Int64 = 256
    Private _nextPixelOffset As Int64 = 50
#End Region
#Region "Volume Contours"
    Private _bufferG(256) As Byte, _bufferH(256) As Byte, _bufferI(256) As Byte
    Private _binWidth As Int64 = 24
    Private _binCount As Int64 = 256
#End Region

#End Region
#Region "ColorMap"
    ''' <summary>
    ''' The upper bound is the sample count, so a count of 512 gives 513 entries.
    ''' </summary>
    Private _spectrumValues(CInt(_sampleCount)) As Single
    Private _isInterpolated As Boolean = False
    Private _clickIndex As Int16 = 0
#End Region
#Region "RubberBand declaration of instance"
    ''' <summary>
    ''' Me is passed while the fields are being initialized, so this is built before
    ''' InitializeComponent runs.
    ''' </summary>
    Private _rubberBand As RubberBand = New RubberBand(Me, RubberBand.RubberBandStyle.DashedLine, Color.Gray)
#End Region

    Private _appTitle As String = App.StringTable.DecodeString(89842)
    Private _labelArray(99) As Label

    Private _curvePoints As List(Of Point) = New List(Of Point)
    Private _curveSmoothPoints As List(Of Point) = New List(Of Point)
    Private _curveSourcePoints As List(Of Point) = New List(Of Point)

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns a width-by-height Bitmap copied from the device area starting at x,y. It returns
    ''' Nothing if the source context, the memory context or the bitmap cannot be created.
    ''' </summary>
    Private Function CaptureRegion(ByVal x As Int32, ByVal y As Int32, ByVal width As Int32, ByVal height As Int32) As Bitmap


        Dim memoryImage As Bitmap = Nothing

        Dim hSDC As Int32
        Dim hMDC As Int32, hBMP As Int32, hBMPOld As Int32

        Dim DriverName As String = App.StringTable.DecodeString(77725)
        Dim DeviceName As String = ""
        Dim Port As String = ""
        Dim DevMode As String = ""

        hSDC = CreateDC(DriverName, DeviceName, Port, DevMode)

        If hSDC <> 0 Then

            hMDC = CreateCompatibleDC(hSDC)

            If hMDC <> 0 Then

                hBMP = CreateCompatibleBitmap(hSDC, width, height)

                If hBMP <> 0 Then

                    ' The bitmap must be selected into the memory context so BitBlt can draw into
                    ' it. The previous object is kept so it can be restored.
                    hBMPOld = SelectObject(hMDC, hBMP)

                    BitBlt(hMDC, 0, 0, width, height, hSDC, x, y, SrcCopyRop)

                    memoryImage = Image.FromHbitmap(New IntPtr(hBMP))

                    ' SelectObject returns the bitmap it replaces, so restoring the old object
                    ' deselects hBMP and passes it to DeleteObject. A bitmap still selected into a
                    ' context cannot be deleted.
                    DeleteObject(SelectObject(hMDC, hBMPOld))
                End If

                DeleteDC(hMDC)
            End If

            ' The source context is freed last, after the memory context that was made from it.
            DeleteDC(hSDC)
        End If

        Return memoryImage

    End Function

End Class
End Namespace
