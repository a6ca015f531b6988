' Prepares the main form's scan view from the shared state left by the file loader. The Load
' handler resets flags, copies the loaded file's figures into form fields and labels, and measures
' the temp trace file. It then sizes the buffers, lays out the waterfall picture box with its
' rulers and scroll bars, and only at the end hooks the waterfall's Resize event. Later steps read
' fields set earlier in the same handler, so its order matters. ChangeScansBscan re-sizes the raw,
' processed and B-scan arrays from _windowSize and _sampleCount, rebuilds the palette bitmaps and
' recomputes the horizontal scroll range.
Imports System.Math
Imports System.Globalization
Imports ICSharpCode.SharpZipLib.Zip
Imports Infragistics.Win.UltraWinTree
Imports MathLibX
Imports App
Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Many numbers are stored in label Text and read back with CInt or CSng, so labels such as
    ''' lblEnd and lblRange_start/lblRange_end also act as the source for EncoderState.Int04 and
    ''' _rangeStart/_rangeEnd.
    ''' </summary>
    Private Sub InitializeView(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        EncoderState.Flag43 = False
        _dragOffsetX = -1
        _dragOffsetY = -1
        ' Resetting ReadStatus to 0 makes the objects file below be created empty; when
        ' AppState.IsLoaded, ReadStatus keeps whatever value it held before this load.
        If Not AppState.IsLoaded Then
            lblOpenGof.Text = StringTable.DecodeString(12172)
            Globals.ReadStatus = 0
        Else
            lblOpenGof.Text = StringTable.DecodeString(9950)
        End If
        ' The opened file's objects file: the loader of a file with objects has written it; for
        ' a file without any it starts empty.
        Globals.FileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & StringTable.DecodeString(22125)
        ' File.Create truncates an existing file to zero length, and Dispose releases the handle
        ' at once so other code can open the file.
        If Globals.ReadStatus = 0 Then IO.File.Create(Globals.FileName).Dispose()
        Dim chg As New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = chg
        EncoderState.Flag45 = True
        RuntimeOptions.Locked = True
        PlotSettings.IsDirty = False
        EncoderState.Flag02 = False
        ' A zero factor is replaced with 1, so ScansPerMeter is never 0 after this line.
        If EncoderState.ScansPerMeter = 0 Then EncoderState.ScansPerMeter = 1
        EncoderState.Flag20 = False
        EncoderState.Factor20 = -10
        EncoderState.WaterfallMouseY = -10
        UrLabel.Text = 0
        EncoderState.Flag18 = False
        _isAmpLocked = False
        lblMaxAltitValue.Text = 0
        ' Each of these arrays is cut to a single element (index 0), discarding what an earlier
        ' load left in it.
        ReDim _sampleBufferA(0)
        ReDim _sampleBufferB(0)
        ReDim _sampleBufferC(0)
        ReDim _filterCoefficients(0)
        SaveGlobalToMe()
        ' ReDim x(n) gives n + 1 elements, 0 to n. _sampleCount3 is only set from TotalTraceCount further
        ' down.
        ReDim AppSettings3.ShortBuffer(CInt(_sampleCount3))
        _isGridLocked = True
        EncoderState.PlaybackRunning = False
        picAscan.BackColor = EncoderState.Color02
        ' TraceFileLength must be copied before it is overwritten below with the temp file length, so
        ' _frameTimestamp keeps the value from before this load.
        _frameTimestamp = EncoderState.TraceFileLength
        _gridPen2.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot
        _lastOpenedPath = EncoderState.OpenedFilePath
        _startTicks = EncoderState.LoadedFileLength
        _sampleCount = EncoderState.SampleCount
        _bitsPerSample = EncoderState.SampleBitDepth
        _lineSpacing = EncoderState.Factor07
        _depthScale = EncoderState.TimeRangeNs
        _aspectRatio = EncoderState.Factor08
        _windowSize = EncoderState.Long15
        ' Int04 is read back from the label, so it ends up as SampleCount converted by CInt; a
        ' value outside the Integer range makes CInt throw.
        lblEnd.Text = EncoderState.SampleCount
        EncoderState.Int04 = CInt(lblEnd.Text)
        lblStart.Text = 0
        ' `And` does not short-circuit, so both comparisons always run; _exportPath changes only
        ' when the version is at least 6.5 and StatusText differs from string entry 21039,
        ' otherwise it keeps its earlier value.
        If BinaryDataLoader.FileVersion2 >= 6.5 And BinaryDataLoader.StatusText <> StringTable.DecodeString(21039) Then
            _exportPath = BinaryDataLoader.StatusText
        End If
        _pendingState = StringTable.DecodeString(21039)
        If BinaryDataLoader.Title <> StringTable.DecodeString(21039) Then
            _pendingState = BinaryDataLoader.Title
        End If
        ' A Text88 or Text87 that differs from entry 21039 sets Flag41 and fills its matching
        ' label; both may apply in the same load.
        If EncoderState.Text88 <> StringTable.DecodeString(21039) Then
            EncoderState.Flag41 = True
            lblBAS_ID.Text = EncoderState.Text88
            _pendingState = BinaryDataLoader.Title
        End If
        If EncoderState.Text87 <> StringTable.DecodeString(21039) Then
            EncoderState.Flag41 = True
            lblBAS_Model.Text = EncoderState.Text87
        End If
        lblAmScans.Text = EncoderState.TotalTraceCount
        lblRange_start.Text = 0
        lblRange_end.Text = EncoderState.TimeRangeNs
        _rangeStart = CSng(lblRange_start.Text)
        _rangeEnd = CSng(lblRange_end.Text)
        EncoderState.Flag30 = False
        EncoderState.Long16 = _windowSize
        lblScansBscanGSkip.Text = EncoderState.Long16
        Dim startF As Integer
        ' The temp trace file is opened in binary mode only to read its byte length with LOF, and
        ' is closed straight away.
        startF = FreeFile()
        _tempFilePath = lblTempF.Text
        FileOpen(startF, _tempFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
        EncoderState.TraceFileLength = LOF(startF)
        lblTsize.Text = EncoderState.TraceFileLength
        FileClose(startF)
        ' _sampleCount3 gets its value for this load here, so _markerValues below has
        ' TotalTraceCount + 1 elements.
        _sampleCount3 = EncoderState.TotalTraceCount
        StatusMessages.StatusText = StringTable.DecodeString(16123)
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 + StringTable.DecodeString(3773) + CStr(EncoderState.TotalTraceCount)
        lblRecMarker.Text = PlotSettings.LastDrawTicks
        lblRecMarkerUser.Text = PlotSettings.StartTicks
        ' Only the values 0 and 1 are mirrored into lblSma/_markerWeight and lblUserMarker; any
        ' other value leaves those as they were.
        If PlotSettings.LeftMargin = 0 Then
            lblSma.Text = 0
            _markerWeight = 0
        End If
        If PlotSettings.LeftMargin = 1 Then
            PlotSettings.LeftMargin = 1
            lblSma.Text = 1
            _markerWeight = 1
        End If
        If PlotSettings.MarkerSize = 0 Then
            lblUserMarker.Text = 0
        End If
        If PlotSettings.MarkerSize = 1 Then
            lblUserMarker.Text = 1
        End If
        OffsetRedLabel.Text = My.Forms.MDIParent1.RedObjectLabel.Text
        OffsetGreenLabel.Text = My.Forms.MDIParent1.GreenObjectLabel.Text
        ObjectLabel.Text = My.Forms.MDIParent1.BlueObjectLabel.Text
        Save_Wiggle_Settings()
        ReDim _markerValues(CInt(_sampleCount3))
        EncoderState.OpenedFileName = lblNoPath.Text
        picWattefall.Refresh()

        ' Factors02 gets SampleCount + 1 elements, and Flag20, cleared at the start of the
        ' handler, is set only once this buffer exists.
        ReDim EncoderState.Factors02(CInt(_sampleCount))
        EncoderState.Flag20 = True
        _indicatorDrawCount = 0
        ' The three calculations run after the buffers are sized, and lblAmountSteps_Time is
        ' filled afterwards so it shows _altMaxSample as they leave it.
        CalculateDapthValue()
        RecalculateDepth()
        CalculateTimeRange()
        lblAmountSteps_Time.Text = _altMaxSample
        picAscan.Top = picWattefall.Top
        picAscan.Height = picWattefall.Height
        SignalBuffers.LowCutIndex = 1
        SignalBuffers.HighCutIndex = 1
        SignalBuffers.LeftChannel = 0
        SignalBuffers.RightChannel = 0
        lblRange_start.Text = 0
        lblRange_end.Text = EncoderState.TimeRangeNs

        ' The rulers reach 12 px above and 10 px below the waterfall. For example, with a
        ' waterfall 400 px high at Top 100, Ruler_Left is 422 px high at Top 88; picWattefall.Left
        ' becomes 10 + 50 = 60.
        Ruler_Left.Height = picWattefall.Height + 22
        Ruler_Left.Top = picWattefall.Top - 12

        Ruler_Left.Width = 50
        Ruler_Left.Left = 10
        picWattefall.Left = Ruler_Left.Left + Ruler_Left.Width
        HorizontalScroll.Left = picWattefall.Left
        HorizontalScroll.Top = picWattefall.Top + picWattefall.Height + 2
        HorizontalScroll.Width = picWattefall.Width
        HS_Wigg.Top = HorizontalScroll.Top
        HS_Wigg.Left = HorizontalScroll.Left
        HS_Wigg.Width = picWattefall.Width
        HS_Wigg.Visible = False
        Ruler_Right.Height = Ruler_Left.Height
        Ruler_Right.Top = picWattefall.Top - 12
        Ruler_Right.Width = 45
        ' Ruler_Right sits flush against the waterfall's right edge, and G_Ruler overhangs it by
        ' 15 px on each side.
        Ruler_Right.Left = picWattefall.Left + picWattefall.Width
        Ruler_Left.Height = picWattefall.Height + 22
        Ruler_Left.Top = picWattefall.Top - 12
        G_Ruler.Left = picWattefall.Left - 15
        G_Ruler.Width = picWattefall.Width + 30
        ' With the 422 px ruler this gives 412 and _labelPaddingY 49; CShort throws if the ruler
        ' height exceeds 32777.
        _fontSizeIndex = CShort(Ruler_Left.Height - 10)
        _labelPaddingY = Ruler_Left.Width - 1
        ' The captions are read before UpdateRulers, which needs the ruler sizes set above.
        GetCaptions()
        UpdateRulers()

        SplitContainer1.Refresh()

        LoadScanIndex()
        ' Tag gets OpenViewCount before the increment below, so it holds the count from before this load.
        Me.Tag = EncoderState.OpenViewCount
        Me.Refresh()

        ' Each list starts with the single point (10, 0).
        _zoomPoints = New List(Of Point)
        _zoomPoints.Add(New Point(10, 0))
        _gpsPoints = New List(Of Point)
        _gpsPoints.Add(New Point(10, 0))
        SignalBuffers.ElapsedSamples = 1
        _ascanDirty = SignalBuffers.ElapsedSamples
        ' The A-scan is drawn only when _displayMode is 0 and _ascanDisplayMode is 1, with the
        ' palette placed 5 px below picAscan.
        If _displayMode = 0 And _ascanDisplayMode = 1 Then
            _isDrawing = False
            picPalette.Top = picAscan.Top + picAscan.Height + 5
            _ascanVisible = True
            UppdateAscan()
            picAscan.Refresh()
        End If
        ' ElapsedSamples and _ascanDirty are set to 1 again, so they are 1 after this point
        ' whether or not the A-scan was drawn.
        SignalBuffers.ElapsedSamples = 1
        _ascanDirty = SignalBuffers.ElapsedSamples
        _cropEnabled = False
        DesactivateActivateDraw()
        ' Flag02 stays False for the whole setup and turns True only here, just before the view
        ' count grows and ChangeView runs.
        EncoderState.Flag02 = True
        EncoderState.OpenViewCount = EncoderState.OpenViewCount + 1
        ChangeView()
        ' picWattefall's resizes lay its scroll bar and rulers out again from here on; while
        ' InitializeComponent sizes it, the labels this reads hold no numbers yet.
        AddHandler picWattefall.Resize, AddressOf OnWattefallLayoutChanged

    End Sub
    Public Sub ActivateDraw()


    End Sub
    ''' <summary>
    ''' Enables zoom, clears DrawState's Add3D and GoAddIDE, shows string entry 12172 in lblDrawing
    ''' and hides the drawing-tool items of MDIParent1's tool strips.
    ''' </summary>
    Public Sub DesactivateActivateDraw()
        My.Forms.MDIParent1.btZoom.Enabled = True
        DrawState.Add3D = False
        DrawState.GoAddIDE = False
        lblDrawing.Text = StringTable.DecodeString(12172)
        My.Forms.MDIParent1.tsCallShaps.Visible = False
        My.Forms.MDIParent1.tsCallOutLine.Visible = False
        My.Forms.MDIParent1.tsCallText.Visible = False
        My.Forms.MDIParent1.tbnNone.Visible = False

        My.Forms.MDIParent1.tsCallOutLine.Visible = False
        My.Forms.MDIParent1.tsCallShaps.Visible = False
        My.Forms.MDIParent1.tsCallText.Visible = False
        My.Forms.MDIParent1.tbnNone.Visible = False

        My.Forms.MDIParent1.tsObjectsOutlineType.Visible = False
        My.Forms.MDIParent1.ToolStripSeparator15.Visible = False
        My.Forms.MDIParent1.btnObjColor.Visible = False
        My.Forms.MDIParent1.tsLineType.Visible = False
        My.Forms.MDIParent1.btnLineW.Visible = False
        My.Forms.MDIParent1.TransparencyDropDownButton.Visible = False
        My.Forms.MDIParent1.tsTanspProz.Visible = False
        My.Forms.MDIParent1.ToolStripLabel1.Visible = False
        My.Forms.MDIParent1.txtObLW.Visible = False
        My.Forms.MDIParent1.cboFont.Visible = False
        My.Forms.MDIParent1.objRender.Visible = False
        My.Forms.MDIParent1.ToolStripLabel2.Visible = False
        My.Forms.MDIParent1.tsRender.Visible = False
        My.Forms.MDIParent1.txtFSize.Visible = False
        My.Forms.MDIParent1.btnBold.Visible = False
        My.Forms.MDIParent1.btnItalic.Visible = False
        My.Forms.MDIParent1.ToolStrip3.Visible = False
    End Sub
    ''' <summary>
    ''' Copies the wiggle line and background colour parts into labels; the three numeric settings
    ''' go through CInt, which rounds halves to even, so 2.5 shows as 2.
    ''' </summary>
    Public Sub Save_Wiggle_Settings()
        lblW_l_c_R.Text = EncoderState.WiggleLineRed
        lblW_l_c_G.Text = EncoderState.WiggleLineGreen
        lblW_l_c_B.Text = EncoderState.WiggleLineBlue
        ScaleRatioLabel.Text = EncoderState.WiggleBackRed
        lblW_b_c_G.Text = EncoderState.WiggleBackGreen
        lblW_b_c_B.Text = EncoderState.WiggleBackBlue
        WidthLabel.Text = CInt(EncoderState.WiggleAmplitude)
        SpanLabel.Text = CInt(EncoderState.WiggleTraceSpacing)
        ChannelLabel.Text = CInt(EncoderState.WiggleFillMode)
    End Sub
    Public Sub ChangeScansBscan()

        ' With _windowSize 500 and _sampleCount 512, _fileSizeBytes is 256000; the raw and
        ' processed buffers then get 256001 elements, and _pageIndex is 500 × 512 = 256000.
        _imageWidth = CInt(_windowSize)
        _chunkIndex = CInt(_windowSize)
        SaveGlobalToMe()
        _fileSizeBytes = _imageWidth * _sampleCount
        ReDim _rawBuffer(CInt(_fileSizeBytes))
        ReDim _processedBuffer(CInt(_fileSizeBytes))
        _bitmapWidth = CInt(_sampleCount)
        _pageIndex = _chunkIndex * _bitmapWidth
        ReDim EncoderState.Bytes02(_pageIndex)
        _indicatorDrawCount = 0
        RedrawPalBMP()
        GorBMP()
        DrawBMP_Paletter()
        Dim bscanLength As Long
        ' For example, with 512 samples and Long15 500, the size is 516 × 500 = 258000. In the
        ' other branch, 200 traces of 512 samples give 102399, so Factors03 has 102400 elements.
        If _windowSize < _sampleCount3 Then
            bscanLength = (_sampleCount + 4L) * EncoderState.Long15
            EncoderState.Long17 = _windowSize + 1L
            ReDim EncoderState.Factors03(CInt(bscanLength))
        End If
        If _windowSize >= _sampleCount3 Then
            bscanLength = _sampleCount3 * _sampleCount - 1L
            ReDim EncoderState.Factors03(CInt(bscanLength))
        End If

        ' The scroll bar is put back to its minimum before CreatBscan_Array fills the array for a
        ' window smaller than the trace count.
        If _windowSize < _sampleCount3 Then


            HorizontalScroll.Value = HorizontalScroll.Minimum
            CreatBscan_Array()
        End If
        If _windowSize >= _sampleCount3 Then

            CreatBscan_Array_Cort()
        End If
        ' Worked example: with _frameTimestamp 4128000, 512 samples, window 500 and
        ' _frameByteStride 2064, (4128000 − 516 × 4 × 500) / 2064 gives 1500. `/` divides as
        ' Double, so a zero stride leads CInt to throw OverflowException.
        HorizontalScroll.Maximum = CInt((_frameTimestamp - (_sampleCount + 4L) * 4L * _windowSize) / _frameByteStride)
        _scrollMaximum = HorizontalScroll.Maximum
        ' The scroll bar is enabled only when the computed maximum exceeds 1.
        If HorizontalScroll.Maximum > 1 Then
            HorizontalScroll.Enabled = True
            HorizontalScroll.Value = HorizontalScroll.Minimum
        Else
            HorizontalScroll.Enabled = False
        End If
        ' A window strictly larger than the trace count forces the range to 1..10 after Enabled
        ' was already decided; equal sizes keep the computed range.
        If _windowSize > _sampleCount3 Then
            HorizontalScroll.Minimum = 1
            HorizontalScroll.Maximum = 10
            _scrollMaximum = HorizontalScroll.Maximum
        End If

        UpdateRulers()
    End Sub
End Class
End Namespace
