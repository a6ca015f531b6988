' This code copies display settings between the form's label controls and the shared EncoderState,
' AppSettings3 and BinaryDataLoader objects, and rebuilds the B-scan view. GetGlobalSettings
' pushes label text into the shared objects. GetValue pulls label text into form fields, measures
' the work file and sizes the page buffer. REDRAW_B and REDRAW_B_Skip resize the raw and processed
' buffers and redraw the palette bitmaps. They then either update the wiggle view, or size
' EncoderState.Factors03 and the horizontal scroll bar by comparing the window size with the trace
' count, before building the B-scan array and rulers. Most assignments rely on implicit conversion
' of label text to numbers, so the labels must be filled before these calls.
Imports System.IO
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinToolTip
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shadows the Form's inherited HorizontalScroll property with a real scroll bar, so every
    ''' reference in this class reaches this control; WithEvents lets handlers bind to it.
    ''' </summary>
    Public Shadows WithEvents HorizontalScroll As System.Windows.Forms.HScrollBar


#Region "NEW IMPLEMENTED PROGRAM"

    Public Sub GetGlobalSettings()
        ' Any label whose text fails to convert raises an error that is skipped, so that one
        ' assignment is lost and the target keeps its previous value while the rest of the method
        ' still runs.
        On Error Resume Next
        'saving settingd in to systemparam file
        EncoderState.TraceFileLength = lblTsize.Text
        EncoderState.OpenedFilePath = lblOpenFile.Text
        EncoderState.WorkFilePath = lblTempF.Text
        EncoderState.LoadedFileLength = lblTempSize.Text
        EncoderState.SampleCount = lblSampl.Text
        EncoderState.SampleBitDepth = lblBits.Text
        EncoderState.TotalTraceCount = lblAmScans.Text

        'Save Filename from the program
        BinaryDataLoader.StatusText = _exportPath
        ' Files at version 5.0 or later show their numeric version; older files show a fixed
        ' decoded string instead.
        If BinaryDataLoader.FileVersion2 >= 5.0F Then
            lblSoftR.Text = CStr(BinaryDataLoader.FileVersion2)
        Else
            lblSoftR.Text = StringTable.DecodeString(12172)
        End If

        'import of Lat Long
        If BinaryDataLoader.FileVersion2 >= 5.6F Then
            ' The length of _sampleBufferA sizes all four target arrays, so the other three
            ' buffers must be at least that long or Array.Copy fails. ReDim(n) creates n+1
            ' elements, so a 100-element source gives 101-element targets with index 100 left at
            ' zero.
            Dim lLenthLati As Long = _sampleBufferA.Length
            If lLenthLati = 0 Then
            Else
                ReDim BinaryDataLoader.Spectrum(lLenthLati)
                ReDim BinaryDataLoader.Longitudes(lLenthLati)
                ReDim BinaryDataLoader.Latitudes(lLenthLati)
                ReDim BinaryDataLoader.NoiseFloor(lLenthLati)

                Array.Copy(_sampleBufferA, BinaryDataLoader.Spectrum, lLenthLati)
                Array.Copy(_sampleBufferB, BinaryDataLoader.Longitudes, lLenthLati)
                Array.Copy(_sampleBufferC, BinaryDataLoader.Latitudes, lLenthLati)
                Array.Copy(_filterCoefficients, BinaryDataLoader.NoiseFloor, lLenthLati)
            End If
        End If

        ' Reads the trace count back from EncoderState after the label text was converted on the
        ' earlier line, so the field holds the numeric value.
        _sampleCount3 = EncoderState.TotalTraceCount


        EncoderState.Factor07 = lblmin_y.Text
        EncoderState.TimeRangeNs = lblRange.Text

        EncoderState.ScansPerMeter = lblScMet.Text

        AppSettings3.ChannelMode = lblNgr.Text

        EncoderState.Long15 = lblScansBscan.Text

        AppSettings3.StartIndex = lbluseRed_MGP.Text
        AppSettings3.EndIndex = lbluseGreen_MGP.Text
        AppSettings3.StepCount = lbluseBlue_MGP.Text

        EncoderState.ReversePolarity = lblRev.Text

        'Asign new colur
        AppSettings3.HighlightColor = Color.FromArgb(_frameCounter, _frameLimit, _frameSpare)

        ' Only a label value of exactly 1 turns recording on; any other numeric value turns it
        ' off.
        If lblDrawGPS_Markers.Text = 1 Then
            AppSettings3.IsRecording = True
        Else
            AppSettings3.IsRecording = False
        End If

        EncoderState.LeftRulerMode = LstLabel.Text
        EncoderState.RightRulerMode = RstLabel.Text
        EncoderState.HorizontalScaleMode = GstLabel.Text
        EncoderState.LengthUnitCode = lblUn_dp.Text


        ' The two checks are independent, so if the label matches neither string, IsReady keeps
        ' whatever value it had before.
        If lblUSEGPS.Text = StringTable.DecodeString(12172) Then
            AppSettings3.IsReady = False
        End If

        If lblUSEGPS.Text = StringTable.DecodeString(9950) Then
            AppSettings3.IsReady = True
        End If


        ' A match sets the factor to -1; every other value sets it to 0, not 1.
        If lblUseAtltit.Text = StringTable.DecodeString(9950) Then
            BinaryDataLoader.InvertFactor = -1
        Else
            BinaryDataLoader.InvertFactor = 0
        End If



    End Sub

    Public Sub GetValue()

        _frameTimestamp = lblTsize.Text
        _lastOpenedPath = lblOpenFile.Text
        _tempFilePath = lblTempF.Text

        Dim lA As Long

        Dim intFile As Integer
        ' The work file is opened in binary mode only to read its byte length with LOF and is
        ' closed immediately; that length then replaces the label's text.
        intFile = FreeFile()
        FileOpen(intFile, _tempFilePath, OpenMode.Binary)
        lA = LOF(intFile)
        FileClose(intFile)

        lblTsize.Text = lA

        _startTicks = lblTempSize.Text
        _sampleCount = lblSampl.Text
        _bitsPerSample = lblBits.Text
        _sampleCount3 = lblAmScans.Text

        _lineSpacing = lblmin_y.Text
        _depthScale = lblRange.Text

        ' Reads the label again after it was overwritten, so _frameTimestamp now holds the
        ' measured work-file size rather than the value read at the top of the method.
        _frameTimestamp = lblTsize.Text 'Temporary filesize

        MinIndex = Val(lblStart.Text)
        MaxIndex = Val(lblEnd.Text)

        _rangeStart = lblRange_start.Text
        _rangeEnd = lblRange_end.Text

        'Set Ascan size
        _imageHeight = _sampleCount

        'Set bscan size
        _chunkIndex = _windowSize

        _bitmapWidth = _sampleCount

        ' One page holds window-size traces of _sampleCount samples each. For example, 300 traces
        ' × 512 samples gives 153600, and Bytes02 gets 153601 elements.
        _pageIndex = _chunkIndex * _bitmapWidth 'Lenght of every Bscan

        ReDim EncoderState.Bytes02(_pageIndex) 'Need this to prevent errors

        SignalBuffers.StartSample = 1

        ' The usable trace range runs from 1 up to two less than the total trace count.
        SignalBuffers.EndSample = _sampleCount3 - 2



        ' The FFT is computed only when PFrLabel reads 0.
        If PFrLabel.Text = 0 Then
            DoFastFFT()
        End If
    End Sub

#End Region

    '*************************************************************************
    '*************************************************************************
    '*************************************************************************
    '*************************************************************************

    Public Sub REDRAW_B_Skip()

        _sampleCount = lblSampl.Text


        ' Both buffers are sized to image width times samples per trace and are cleared by ReDim
        ' on every call.
        _fileSizeBytes = _imageWidth * _sampleCount
        ReDim _rawBuffer(_fileSizeBytes)
        ReDim _processedBuffer(_fileSizeBytes)
        _bitmapWidth = _sampleCount
        _pageIndex = _chunkIndex * _bitmapWidth
        ReDim EncoderState.Bytes02(_pageIndex)
        _indicatorDrawCount = 0


        Dim intFile As Integer
        intFile = FreeFile()

        ' In wiggle mode only the wiggle view is refreshed, and none of the bitmap, array or
        ' scroll sizing below runs.
        If _isDrawing Then
            UppdateWiggle()
        Else

            RedrawPalBMP()
            EncoderState.ActivePaletteFilePath = lblPalette.Text
            GorBMP()
            DrawBMP_Paletter()

            Dim nd As Long
            ' A file longer than the window gets a Factors03 buffer of one window, with 4 extra
            ' values per trace: 512 samples and 300 traces gives 516 × 300 = 154800. A shorter
            ' file gets the whole file instead.
            If _windowSize < _sampleCount3 Then

                'Only if Bscan Array=1 the true than a short array is betet created
                nd = (_sampleCount + 4) * (_windowSize)
                EncoderState.Long17 = _windowSize + 1
                ReDim EncoderState.Factors03(nd)

            End If

            If _windowSize >= _sampleCount3 Then

                Dim n22 As Long
                n22 = (_sampleCount3 * _sampleCount) - 1
                ReDim EncoderState.Factors03(n22)

            End If


            If _windowSize < _sampleCount3 Then

                ' Each trace occupies (samples + 4) values of 4 bytes, so 512 samples gives a
                ' stride of 2064 bytes.
                _frameByteStride = (_sampleCount + 4) * 4

                HorizontalScroll.Minimum = 1
                ' The maximum is the number of trace steps left after one full window. For a
                ' 2,064,000-byte file with stride 2064 and window 300, this is (2064000 − 619200)
                ' / 2064 = 700.
                HorizontalScroll.Maximum = (_frameTimestamp - (_sampleCount + 4) * 4 * _windowSize) / _frameByteStride
                _scrollMaximum = HorizontalScroll.Maximum
                Dim ny As Long
                ny = HorizontalScroll.Value
                ' Keeps the current scroll position while it is still in range; otherwise it
                ' resets to the first position.
                If ny <= HorizontalScroll.Maximum Then
                    HorizontalScroll.Value = ny
                Else
                    HorizontalScroll.Value = 1
                End If

                CreatBscan_Array()

                HorizontalScroll.Enabled = True

            End If

            ' When the whole file fits in the window, the full array is built, and the scroll bar
            ' is disabled and parked at 0 of 100.
            If _windowSize >= _sampleCount3 Then

                CreatBscan_Array_Cort()
                HorizontalScroll.Enabled = False
                HorizontalScroll.Maximum = 100
                _scrollMaximum = HorizontalScroll.Maximum
                HorizontalScroll.Minimum = 0
                HorizontalScroll.Value = 0

            End If


            UpdateRulers()

        End If

    End Sub

    Public Sub REDRAW_B()

        ' Conversion errors from label text are skipped here too, so a bad label leaves that field
        ' unchanged and the redraw continues.
        On Error Resume Next
        _sampleCount3 = lblAmScans.Text

        EncoderState.Factor20 = -10
        EncoderState.WaterfallMouseY = -10
        _sampleCount = lblSampl.Text


        _fileSizeBytes = _imageWidth * _sampleCount

        UppdateLocalSettings()

        ReDim _rawBuffer(_fileSizeBytes)
        ReDim _processedBuffer(_fileSizeBytes)

        'New Settings stored into variables because it is easy to update the parameters and it prevents that mistakes is made*********************
        _rangeStart = lblRange_start.Text
        _rangeEnd = lblRange_end.Text
        MinIndex = Val(lblStart.Text)
        MaxIndex = Val(lblEnd.Text)

        ' Height and width both come from the selected index range. For example, a start of 0 and
        ' an end of 512 gives 512.
        _imageHeight = MaxIndex - MinIndex
        _bitmapWidth = MaxIndex - MinIndex
        _pageIndex = _chunkIndex * _bitmapWidth
        ReDim EncoderState.Bytes02(_pageIndex)


        '************************************************************************************************************************

        _channelLimit = lblShowGrid.Text 'Grid
        _indicatorDrawCount = 0

        _ngrValue = lblNgr.Text

        ' The palette path must be set before RedrawPalBMP and GorBMP run below.
        PrepareRedraw()

        EncoderState.TraceFileLength = lblTsize.Text

        Dim intFile As Integer


        intFile = FreeFile()
        If _isDrawing Then


            ApplyWiggSettings()
            UppdateWiggle()

        Else

            _markerWeight = lblSma.Text
            RedrawPalBMP()

            GorBMP()
            DrawBMP_Paletter()

            ' Display mode 2 draws only the vertical palette and the A-scan, and skips all B-scan
            ' sizing.
            If _displayMode = 2 Then

                GorBMPVertic()

                If EncoderState.ByteCode03 = 1 Then
                    picPalVert.Visible = True
                Else
                    picPalVert.Visible = False
                End If
                picAscan.Refresh()

            Else
                ' The window size is re-read from its label on every redraw, so it overrides any
                ' value set elsewhere.
                _windowSize = lblScansBscan.Text
                Dim nd As Long

                If _windowSize < _sampleCount3 Then

                    nd = (_sampleCount + 4) * (_windowSize)
                    EncoderState.Long17 = _windowSize + 1
                    ReDim EncoderState.Factors03(nd)

                End If

                If _windowSize >= _sampleCount3 Then

                    Dim n22 As Long
                    n22 = (_sampleCount3 * _sampleCount) - 1
                    ReDim EncoderState.Factors03(n22)

                End If

                '************************************************

                If _windowSize < _sampleCount3 Then

                    _frameByteStride = (_sampleCount + 4) * 4

                    HorizontalScroll.Minimum = 1
                    HorizontalScroll.Maximum = (_frameTimestamp - (_sampleCount + 4) * 4 * _windowSize) / _frameByteStride

                    _scrollMaximum = HorizontalScroll.Maximum

                    Dim ny As Long
                    ny = HorizontalScroll.Value
                    If ny <= HorizontalScroll.Maximum Then
                        HorizontalScroll.Value = ny
                    Else
                        HorizontalScroll.Value = 1
                    End If


                    CreatBscan_Array()

                    HorizontalScroll.Enabled = True

                End If


                If _windowSize >= _sampleCount3 Then
                    'Draw the last image when the last image has is viewed
                    CreatBscan_Array_Cort()
                    HorizontalScroll.Enabled = False
                    HorizontalScroll.Maximum = 100

                    _scrollMaximum = HorizontalScroll.Maximum
                    HorizontalScroll.Minimum = 0
                    HorizontalScroll.Value = 0

                End If

                '**************************************************

                If _windowSize < _sampleCount3 Then

                    ' This block runs after the array is built. It resets Minimum to 0, which
                    ' overrides the 1 set above, and recomputes Maximum with the same formula. A
                    ' position at or beyond the maximum returns to 0.
                    Dim tValue As Integer = HorizontalScroll.Value

                    _scrollMaximum = (_frameTimestamp - (_sampleCount + 4) * 4 * _windowSize) / _frameByteStride
                    HorizontalScroll.Maximum = _scrollMaximum
                    HorizontalScroll.Minimum = 0
                    If tValue >= _scrollMaximum Then
                        HorizontalScroll.Value = 0
                    End If
                    HorizontalScroll.Enabled = True
                    HorizontalScroll.Visible = True

                End If


                UpdateRulers()


                ' Each colour component comes from a label and must be in the range 0–255, or
                ' Color.FromArgb raises an error that is skipped and leaves _frameColor unchanged.
                _frameCounter = lbluseRed_MGP.Text
                _frameLimit = lbluseGreen_MGP.Text
                _frameSpare = lbluseBlue_MGP.Text

                _frameColor = Color.FromArgb(_frameCounter, _frameLimit, _frameSpare)

                _markerLimit = lblUpD.Text

                picWattefall.Invalidate()
                My.Forms.MDIParent1.tbSurface.Checked = False

                ' ResizeMe runs only while RuntimeOptions.Closed is true.
                If RuntimeOptions.Closed Then
                    ResizeMe()
                End If

                ' The parent toolbar is enabled only when the file is longer than the window,
                ' which is the same condition that enables scrolling.
                If Not _isDrawing Then

                    If _windowSize < _sampleCount3 Then
                        My.Forms.MDIParent1.ToolStrip1.Enabled = True
                    End If
                    If _windowSize >= _sampleCount3 Then
                        My.Forms.MDIParent1.ToolStrip1.Enabled = False
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the palette file of this view as the one the redraw draws with, as REDRAW_B_Skip does
    ''' before GorBMP.
    ''' </summary>
    Private Sub PrepareRedraw()
        EncoderState.ActivePaletteFilePath = lblPalette.Text
    End Sub


    Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Each time the form receives focus, it calls AktivateMe.
    ''' </summary>
    Private Sub MainForm_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        AktivateMe()
    End Sub

    Private Sub MainForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked

    End Sub


End Class
End Namespace
