' Draws a scrolling waterfall image, loads its color palette, and computes a magnitude spectrum
' from trace data. AdvanceWaterfall and RewindWaterfall wrap the byte rows in App.Globals.Bytes02
' as a paletted bitmap, rotate the rows into columns, shift the picture box's current image by
' PlaybackStep pixels, and draw the new strip at the freed edge. RedrawPalBMP builds _palette from
' the file named in lblPalette, so it has to run before either waterfall method colors its strip.
' GetFFT_Data uses flags in App.SignalBuffers to choose between ComputeSpectrum and DoFastFFT.
' ComputeSpectrum reads fixed-size records from a temporary file, transforms each one through
' App.EoFFTNative, and stores decibel figures back into App.SignalBuffers.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Imports System.Drawing.Imaging
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinExplorerBar
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.VBMath
Imports ICSharpCode
Imports Infragistics.Win.Misc
Imports System.Math


Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

#End Region


#Region "Code"
    ''' <summary>
    ''' Builds a new _imageWidth by _imageHeight frame from the picture box's current image plus the
    ''' new strip at the left edge; picWattefall.Image must already hold an image, since DrawImage
    ''' rejects Nothing.
    ''' </summary>
    Private Sub AdvanceWaterfall()

        Dim bm As New Bitmap(_imageWidth, _imageHeight)
        Dim g As Graphics = Graphics.FromImage(bm)

        Dim hBuffer As IntPtr

        ' The Bitmap constructor used below needs a pointer to pixel data, so the managed bytes
        ' are copied to unmanaged memory; SizeOf(Byte) is 1, so the size is just Bytes02.Length.
        hBuffer = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * App.Globals.Bytes02.Length)
        Marshal.Copy(App.Globals.Bytes02, 0, hBuffer, App.Globals.Bytes02.Length)

        ' Each row of Bytes02 is _bitmapWidth bytes, because the stride equals _bitmapWidth, and
        ' there are PlaybackStep rows. GDI+ requires the stride to be a multiple of four. The bitmap
        ' reads hBuffer directly, so the buffer must stay allocated until both DrawImage calls
        ' finish.
        _overlayBitmap = New Bitmap(_bitmapWidth, CInt(App.Globals.PlaybackStep), _bitmapWidth, _pixelFormat, hBuffer)
        ' The buffer holds palette indexes, and they are turned into colors through the palette
        ' RedrawPalBMP built.
        _overlayBitmap.Palette = _palette

        ' Rotating turns each buffered row into a column, so the PlaybackStep new traces become
        ' vertical strips. The rotated image is PlaybackStep wide and _bitmapWidth tall.
        _overlayBitmap.RotateFlip(RotateFlipType.Rotate90FlipX)
        _previewImage = _overlayBitmap

        _previousImage = picWattefall.Image

        ' The old image shifts right by PlaybackStep pixels, freeing the left edge for the new strip.
        g.DrawImage(_previousImage, CInt(App.Globals.PlaybackStep), 0)
        ' The strip is drawn one pixel above the shifted image, so its first rotated row falls
        ' outside the frame.
        g.DrawImage(_previewImage, 0, -1)

        picWattefall.Image = bm
        picWattefall.Refresh()

        ' The buffer is freed only after both draws, and _overlayBitmap is cleared because it
        ' still points at this freed memory.
        Marshal.DestroyStructure(hBuffer, GetType(Byte))
        Marshal.FreeHGlobal(hBuffer)
        hBuffer = 0
        _previousImage = Nothing
        _previewImage = Nothing
        _overlayBitmap = Nothing
        bm = Nothing
        g.Dispose()


    End Sub

    ''' <summary>
    ''' Mirrors AdvanceWaterfall in the other direction: old content moves left and the new strip
    ''' fills the right edge.
    ''' </summary>
    Private Sub RewindWaterfall()

        Dim bm As New Bitmap(_imageWidth, _imageHeight)
        Dim g As Graphics = Graphics.FromImage(bm)
        Dim hBuffer As IntPtr
        hBuffer = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * App.Globals.Bytes02.Length)
        Marshal.Copy(App.Globals.Bytes02, 0, hBuffer, App.Globals.Bytes02.Length)

        _overlayBitmap = New Bitmap(_bitmapWidth, CInt(App.Globals.PlaybackStep), _bitmapWidth, _pixelFormat, hBuffer)
        _overlayBitmap.Palette = _palette


        _overlayBitmap.RotateFlip(RotateFlipType.Rotate90FlipX)
        _previewImage = _overlayBitmap

        _previousImage = picWattefall.Image

        ' The old image shifts left by PlaybackStep pixels. The new strip is drawn flush against the
        ' right edge at _imageWidth - PlaybackStep.
        g.DrawImage(_previousImage, CInt(-App.Globals.PlaybackStep), 0)
        ' For example, with _imageWidth 800 and PlaybackStep 10, the rotated strip, which is 10
        ' pixels wide, covers x 790 to 799.
        g.DrawImage(_previewImage, _imageWidth - App.Globals.PlaybackStep, 0)

        picWattefall.Image = bm
        picWattefall.Refresh()

        Marshal.DestroyStructure(hBuffer, GetType(Byte))
        Marshal.FreeHGlobal(hBuffer)
        hBuffer = 0
        _previousImage = Nothing
        _previewImage = Nothing
        _overlayBitmap = Nothing
        bm = Nothing
        g.Dispose()


    End Sub

    ''' <summary>
    ''' Reads the palette from the file in lblPalette as 4-byte groups that start at byte position
    ''' 25 (FileGet positions are 1-based); the first, second and third bytes of each group become
    ''' red, green and blue.
    ''' </summary>
    Public Sub RedrawPalBMP()

        Dim i As Short
        Dim j As Short
        Dim TmpCol As Byte
        Dim StartColor As Short
        Dim i1 As Short, i2 As Short, i3 As Short
        Dim npel As Integer
        Dim FileNum As Integer
        Dim lowColor As Color


        _lastExportedPath = lblPalette.Text
        FileNum = FreeFile()
        StartColor = 25
        j = 0

        FileOpen(FileNum, _lastExportedPath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1)
        ' Group n is read from positions 25 + 4n, 26 + 4n and 27 + 4n, so entry 1 comes from bytes
        ' 29, 30 and 31; the loop below needs 256 entries in each buffer.
        For i = StartColor To LOF(FileNum) Step 4
            FileGet(FileNum, TmpCol, i)
            _bufferA(j) = TmpCol
            j += 1
        Next

        j = 0
        For i = StartColor + 1 To LOF(FileNum) Step 4
            FileGet(FileNum, TmpCol, i)
            _bufferB(j) = TmpCol
            j += 1
        Next

        j = 0
        For i = StartColor + 2 To LOF(FileNum) Step 4
            FileGet(FileNum, TmpCol, i)
            _blueValues(j) = TmpCol
            j += 1
        Next

        FileClose(FileNum)
        ' The cursor pen and _firstColor take entry 0, while _lastColor takes entry 254.
        lowColor = Color.FromArgb(_bufferA(0), _bufferB(0), _blueValues(0))

        _cursorPen = New Pen(lowColor, 2.0!)
        _lastColor = Color.FromArgb(_bufferA(254), _bufferB(254), _blueValues(254))
        _firstColor = Color.FromArgb(_bufferA(0), _bufferB(0), _blueValues(0))
        Dim Back_Bmp As Bitmap
        ' ColorPalette has no public constructor, so a one-pixel bitmap in _pixelFormat supplies a
        ' palette object of the right size.
        Back_Bmp = New Bitmap(1, 1, _pixelFormat)
        Dim ColorPal As System.Drawing.Imaging.ColorPalette

        ' The Palette getter returns a copy, so the entries are edited on this copy and then
        ' stored in _palette, which the waterfall methods assign back onto their bitmaps.
        ColorPal = Back_Bmp.Palette
        Back_Bmp.Dispose()

        For npel = 0 To 255
            i1 = CShort(_bufferA(npel))
            i2 = CShort(_bufferB(npel))
            i3 = CShort(_blueValues(npel))
            ' Each entry is made fully opaque.
            ColorPal.Entries(npel) = Color.FromArgb(255, i1, i2, i3)
        Next
        _palette = ColorPal
        _isOverlayVisible = True

    End Sub

    Private Sub HandleGiveFeedback2(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.GiveFeedbackEventArgs)
    End Sub

    ''' <summary>
    ''' Each record in the temp file is _sampleCount + 4 Singles, which is 4 bytes each. Every
    ''' record is transformed, and the last one read is turned into peak, minimum and scale figures
    ''' in App.SignalBuffers.
    ''' </summary>
    Private Sub ComputeSpectrum()
        Dim i As Long
        Dim j As Long
        Dim TempNum As Long
        Dim iCounter As Short = _sampleCount - 1
        Dim pFFT As Long
        Dim ReadData(iCounter) As Single
        Dim MaxValue As Single
        Dim MinValue As Single
        Dim FFTRes As Double
        Dim Expon As Long
        Dim Freq As Double
        Dim Smax As Long
        Dim KTotal As Double
        Dim FFTTempPath As String
        Dim TmpFileNum As Integer
        Dim TmpFFTNum As Integer
        Dim Result As Integer
        Dim ApexFFT As Long
        Dim FFTHandle As Integer
        Dim FFTHandle2 As Integer
        Dim FFTExpon As Integer
        Dim FFTExpon2 As Integer

        ' Any runtime error below skips to the next statement, so the routine continues past bad
        ' input instead of stopping.
        On Error Resume Next
        MaxValue = -App.Globals.AmplitudeMax
        MinValue = App.Globals.AmplitudeMax

        If App.SignalBuffers.StartSample <= 0 Then App.SignalBuffers.StartSample = 1
        If App.SignalBuffers.EndSample <= 0 Then App.SignalBuffers.EndSample = App.Globals.TotalTraceCount - 2
        App.SignalBuffers.BlockSize = App.SignalBuffers.EndSample - App.SignalBuffers.StartSample
        App.SignalBuffers.WindowType = 0
        i = 2
        Do

            ' If _sampleCount is a power of two from 4 to 65536, WindowType comes from SampleCount.
            ' Otherwise the next loop picks the next power of two above it, e.g. 500 samples gives
            ' 512.
            TempNum = 2 ^ i

            'Criteria to select the number of FFT samples related to the number of sample per scan
            If TempNum = _sampleCount Then
                App.SignalBuffers.WindowType = CInt(App.Globals.SampleCount)
                Exit Do
            End If
            i += 1
        Loop Until i > 16

        ' A _sampleCount below 4, or of 131072 or more, matches neither search and leaves
        ' WindowType at 0.
        If App.SignalBuffers.WindowType = 0 Then
            i = 2
            Do
                TempNum = 2 ^ i
                Expon = 2 ^ (i + 1)

                If _sampleCount > TempNum And _sampleCount < Expon Then
                    App.SignalBuffers.WindowType = Expon
                    Exit Do
                End If
                i += 1
            Loop Until i > 16
        End If

        ' OverlapCount is half the window, the number of spectrum bins; the bin arrays get
        ' OverlapCount + 1 slots.
        App.SignalBuffers.OverlapCount = CInt(App.SignalBuffers.WindowType / 2)
        Dim TmpFFTData(App.SignalBuffers.OverlapCount) As Single
        Dim TempFFT(App.SignalBuffers.OverlapCount) As Single
        ReDim App.SignalBuffers.DecibelValues(App.SignalBuffers.OverlapCount)
        ReDim App.SignalBuffers.FilterCoefficients(App.SignalBuffers.OverlapCount)
        ReDim App.SignalBuffers.SmoothedValues(App.SignalBuffers.OverlapCount)
        App.SignalBuffers.SourceFileName = My.Computer.FileSystem.GetTempFileName()
        FFTTempPath = My.Computer.FileSystem.GetName(App.SignalBuffers.SourceFileName)

        ' If a window message is waiting, DoEvents lets the UI process it before the long loop
        ' starts.
        Result = PeekMessage(_nativeMessage, 0, 0, 0, 0)
        If Result Then Application.DoEvents()
        ReDim App.SignalBuffers.InputSamples(App.SignalBuffers.WindowType)
        ReDim App.SignalBuffers.OutputReal(App.SignalBuffers.WindowType)
        FftProgressBar.Left = HorizontalScroll.Left
        FftProgressBar.Width = HorizontalScroll.Width
        FftProgressBar.Top = HorizontalScroll.Top
        FftProgressBar.Height = HorizontalScroll.Height + 3
        FftProgressBar.Visible = True
        FftProgressBar.Maximum = CInt(_sampleCount3 + 5)
        FftProgressBar.Minimum = 0
        FftProgressBar.Value = 0
        _tempFilePath = lblTempF.Text
        TmpFileNum = FreeFile()
        FileOpen(TmpFileNum, _tempFilePath, OpenMode.Binary)
        TmpFFTNum = FreeFile()
        FileOpen(TmpFFTNum, App.SignalBuffers.SourceFileName, OpenMode.Binary)

        For i = 1 To _sampleCount3 - 1
            Application.DoEvents()
            ' For example, with _sampleCount 512 a record is 2064 bytes, so record 2 starts at
            ' position 2065. FileGet fills only ReadData's _sampleCount Singles, and the loop
            ' stops before a record would run past the end of the file.
            pFFT = ((i - 1) * (_sampleCount + 4) * 4) + 1
            If (pFFT + (_sampleCount + 4) * 4) - 1 > LOF(TmpFileNum) Then Exit For
            FileGet(TmpFileNum, ReadData, pFFT)

            ' Only indexes MinIndex through MaxIndex - 1 are copied; other slots keep values from
            ' the previous record.
            For j = MinIndex To MaxIndex - 1
                App.SignalBuffers.InputSamples(j) = ReadData(j)

            Next

            ' A transform handle is opened and closed for each record. Element 1 is passed, so the
            ' transform sees both arrays starting at index 1.
            FFTHandle = App.EoFFTNative.Initialize(2, App.SignalBuffers.WindowType, 1, 0, 0, 1, 130, FFTRes, Freq, FFTExpon)
            App.EoFFTNative.EoFFT(FFTHandle, App.SignalBuffers.InputSamples(1), App.SignalBuffers.OutputReal(1))

            Smax = CLng(App.SignalBuffers.WindowType / 2)

            For j = 1 To Smax

                ' Bin j's two components are combined as twice their hypotenuse, e.g. 3 and 4 give
                ' 10. Each record overwrites these bins, so after the loop they hold the last
                ' record read.
                App.SignalBuffers.DecibelValues(j - 1) = CSng((((App.SignalBuffers.InputSamples(j) ^ 2) + (App.SignalBuffers.OutputReal(j) ^ 2)) ^ 0.5) * 2)
            Next

            App.EoFFTNative.EoFFTClose(FFTHandle)
        Next
        FFTHandle = 0
        FftProgressBar.Visible = False

        If App.SignalBuffers.PeakIndex = 1 Then

            For i = 2 To CLng(App.SignalBuffers.WindowType / 2 - 1)
                App.SignalBuffers.DecibelValues(i) = TempFFT(i)
            Next
        End If

        ' While bins are converted to decibels, the loop tracks the largest bin; its index is kept
        ' in SampleRate for the figures below.
        For i = 2 To CLng(App.SignalBuffers.WindowType / 2)

            KTotal = App.SignalBuffers.DecibelValues(i - 1) / App.Globals.AmplitudeMax
            ' This gives decibels relative to AmplitudeMax. A value of AmplitudeMax/10 gives -20, and a
            ' zero value gives negative infinity.
            App.SignalBuffers.SmoothedValues(i - 1) = CSng(20 * Math.Log10(KTotal))

            If App.SignalBuffers.DecibelValues(i - 1) > MaxValue Then
                MaxValue = App.SignalBuffers.DecibelValues(i - 1)
                App.SignalBuffers.SampleRate = (i - 1)
            End If
            App.SignalBuffers.FilterCoefficients(i) = CSng(Math.Log10(CDbl(i)))
            FftProgressBar.Value = i

        Next i

        ' Finds the smallest nonzero bin; ApexFFT stays 0 if every bin is zero.
        For i = 2 To CLng(App.SignalBuffers.WindowType / 2 - 1)

            If App.SignalBuffers.DecibelValues(i) < MinValue And App.SignalBuffers.DecibelValues(i) <> 0 Then
                MinValue = App.SignalBuffers.DecibelValues(i)
                ApexFFT = i
            End If
        Next
        ' GainDb, HighCutHz and MaxValue all take the decibel level of the peak bin found above.
        KTotal = App.SignalBuffers.DecibelValues(CInt(App.SignalBuffers.SampleRate)) / App.Globals.AmplitudeMax
        App.SignalBuffers.GainDb = CSng(20 * Log10(KTotal))
        FileClose(TmpFileNum)
        FileClose(TmpFFTNum)

        'Apex Amplitude
        KTotal = App.SignalBuffers.DecibelValues(CInt(App.SignalBuffers.SampleRate)) / App.Globals.AmplitudeMax
        App.SignalBuffers.HighCutHz = CSng(20 * Log10(KTotal))

        'Lower Amplitude
        KTotal = App.SignalBuffers.DecibelValues(ApexFFT) / App.Globals.AmplitudeMax
        App.SignalBuffers.LowCutHz = CSng(20 * Log10(KTotal))

        'Calculate Spectral separation

        App.SignalBuffers.FilterOrder = CInt((App.SignalBuffers.LowCutHz * -1) - (App.SignalBuffers.HighCutHz * -1) + 5)
        'Calculate Amplitude Ratio

        KTotal = App.SignalBuffers.DecibelValues(CInt(App.SignalBuffers.SampleRate)) / App.Globals.AmplitudeMax
        App.SignalBuffers.MaxValue = CSng(20 * Math.Log10(KTotal))

        ' For example, _depthScale 0.5 gives an Offset of 2e9; with _sampleCount 512, MeanValue is
        ' 256 * 2e9 * 1e-6 = 512000.
        App.SignalBuffers.Offset = CSng(1 / ((_depthScale * (10 ^ -9))))
        App.SignalBuffers.MeanValue = CSng(((_sampleCount / 2) * App.SignalBuffers.Offset) * (10 ^ -6))
        ' The peak bin index scales MeanValue over OverlapCount - 1 bins; a peak at bin 10 with
        ' OverlapCount 256 gives 10 * 512000 / 255, about 20078.4.
        App.SignalBuffers.RmsValue = App.SignalBuffers.SampleRate * App.SignalBuffers.MeanValue / (App.SignalBuffers.OverlapCount - 1)

        FFTHandle2 = App.EoFFTNative.Initialize(2, App.SignalBuffers.WindowType, -1, 0, 0, 10, 130, 0, 0, FFTExpon2)

        App.SignalBuffers.IsInverted = True
        ' With IsNormalized left False, a later GetFFT_Data call with ScaleShift 1 runs
        ' ComputeSpectrum again.
        App.SignalBuffers.IsNormalized = False
        picWattefall.Invalidate()

        Cursor = Cursors.Default

        App.EoFFTNative.EoFFTClose(FFTHandle)
        App.EoFFTNative.EoFFTClose(FFTHandle2)
        FFTHandle = 0
        FFTHandle2 = 0
        ' The large buffers are reduced to one element so their memory can be reclaimed between
        ' runs.
        ReDim App.SignalBuffers.InputSamples(0)
        ReDim App.SignalBuffers.OutputReal(0)
        ReDim TmpFFTData(0)
        ReDim TempFFT(0)
        FFTExpon = 0
        FFTExpon2 = 0
        ReDim ReadData(0)
        GC.WaitForPendingFinalizers()

    End Sub

    ''' <summary>
    ''' ComputeSpectrum runs only when ScaleShift is 1 and IsNormalized is False; every other
    ''' combination goes to DoFastFFT.
    ''' </summary>
    Public Sub GetFFT_Data()

        If App.SignalBuffers.ScaleShift = 1 Then
            If App.SignalBuffers.IsNormalized = False Then
                ComputeSpectrum()
                Exit Sub
            End If
        End If
        DoFastFFT()
    End Sub

#End Region


End Class

End Namespace
