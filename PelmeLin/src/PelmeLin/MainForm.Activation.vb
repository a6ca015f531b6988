' Restores a child window's settings into shared program state and the parent window's controls
' when the window becomes the active one. The settings are held as text in the form's own labels.
' The method reads them into EncoderState, BinaryDataLoader, SampleFileConverter, AppSettings3,
' PlotSettings and the form's private fields, relying on implicit conversion from label text. It
' then resizes shared sample buffers, sets the scroll range, refreshes rulers and plots, and
' writes status-bar texts on MDIParent1. Finally it switches the parent's toolbars to the view or
' tool mode recorded in the labels, and nearly all of this runs only when EncoderState.Flag20 is
' True.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' The five assignments before the Flag20 test always run. Everything after them depends on
    ''' that flag, so with Flag20 False the method only refreshes the trace count, marker counts,
    ''' path and the two display modes.
    ''' </summary>
    Sub AktivateMe()
        ' Any statement that fails, such as label text that cannot convert to the target's type,
        ' is skipped and the next one runs. The target keeps its earlier value: if lblMarkerAm
        ' holds "abc", EncoderState.MarkerCount stays unchanged and the remaining assignments
        ' still run.
        On Error Resume Next
        _sampleCount3 = lblAmScans.Text
        EncoderState.MarkerCount = lblMarkerAm.Text
        DataConverter._spareValueFive = lblUserMarkers.Text
        _lastOpenedPath = lblOpenFile.Text
        ' _displayMode first takes the numeric value of lblWigg, and Val gives 0 for text without
        ' a leading number. Inside the Flag20 branch the comparison further down overwrites it
        ' with 0 or 1.
        _displayMode = Val(lblWigg.Text)
        _ascanDisplayMode = Val(lblShowAscan.Text)
        If EncoderState.Flag20 = True Then
            EncoderState.LastOpenedChildForm = Me
            EncoderState.Short08 = lblIsFile.Text
            ' Short08 selects exactly one of nine flags, Flag07 to Flag15. 0 sets Flag07, 7 sets
            ' Flag08, 1 to 6 set Flag09 to Flag14 in order, and 8 sets Flag15, with each block
            ' clearing the other eight. A value outside 0 to 8 leaves all nine flags as they were;
            ' for example, Short08 = 3 leaves only Flag11 True.
            If EncoderState.Short08 = 0 Then
                EncoderState.Flag07 = True
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 7 Then
                EncoderState.Flag07 = False
                EncoderState.Flag08 = True
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 1 Then
                EncoderState.Flag09 = True
                EncoderState.Flag07 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 2 Then
                EncoderState.Flag10 = True
                EncoderState.Flag07 = False
                EncoderState.Flag09 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 3 Then
                EncoderState.Flag11 = True
                EncoderState.Flag07 = False
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 4 Then
                EncoderState.Flag12 = True
                EncoderState.Flag07 = False
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 5 Then
                EncoderState.Flag13 = True
                EncoderState.Flag07 = False
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag14 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 6 Then
                EncoderState.Flag14 = True
                EncoderState.Flag07 = False
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
            End If
            If EncoderState.Short08 = 8 Then
                EncoderState.Flag14 = False
                EncoderState.Flag07 = False
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = True
            End If
            ' Only an exact match with decoded string 9950 gives mode 1 with _isDrawing set. Any
            ' other text, including a number, gives mode 0.
            If lblWigg.Text = StringTable.DecodeString(9950) Then
                _displayMode = 1
                _isDrawing = True
            Else
                _displayMode = 0
                _isDrawing = False
            End If
            EncoderState.PaletteTransform = lblTrN.Text
            EncoderState.TraceFileLength = lblTsize.Text
            EncoderState.OpenedFilePath = lblOpenFile.Text
            EncoderState.ActivePaletteFilePath = lblPalette.Text
            EncoderState.LoadedFileLength = lblTempSize.Text
            EncoderState.SampleCount = lblSampl.Text
            EncoderState.SampleBitDepth = lblBits.Text
            EncoderState.TotalTraceCount = lblAmScans.Text
            _sampleCount3 = EncoderState.TotalTraceCount
            EncoderState.AmplitudeMax = lblMaxB_y.Text
            _amplitudeScale = lblMaxB_y.Text
            EncoderState.Factor07 = lblmin_y.Text
            EncoderState.TimeRangeNs = lblRange.Text
            _channelWidth = lblRange.Text
            EncoderState.Factor10 = lbldistans.Text
            EncoderState.Short07 = MBiLabel.Text
            EncoderState.Factor14 = lblPos.Text
            EncoderState.ByteCode01 = lblSystem.Text
            BinaryDataLoader.WaveformName = lblSystemU.Text
            If _pendingState <> StringTable.DecodeString(21039) Then
                BinaryDataLoader.Title = CStr(_pendingState)
            Else
                BinaryDataLoader.Title = StringTable.DecodeString(21039)
            End If
            _frameTimestamp = lblTsize.Text
            _lastOpenedPath = lblOpenFile.Text
            _tempFilePath = lblTempF.Text
            EncoderState.WorkFilePath = _tempFilePath
            _lastExportedPath = lblPalette.Text
            _startTicks = lblTempSize.Text
            _sampleCount = lblSampl.Text
            _windowSize = lblScansBscan.Text
            _bitsPerSample = lblBits.Text
            _sampleCount3 = lblAmScans.Text
            _lineSpacing = lblmin_y.Text
            _depthScale = lblRange.Text
            SampleFileConverter.LowerBound = lblMetrMark.Text
            _bufferPosition = lblW_l_c_R.Text
            _bufferLimit = lblW_l_c_G.Text
            _bufferCapacity = lblW_l_c_B.Text
            _bufferHead = ScaleRatioLabel.Text
            _bufferTail = lblW_b_c_G.Text
            _bufferSpare = lblW_b_c_B.Text
            ' The red, green and blue components come from fields that this method does not
            ' reload, so the colour reflects whatever those fields last held.
            _traceColor = Color.FromArgb(_markerRed, _markerGreen, _markerBlue)
            PlotSettings.MinX = _markerCount
            PlotSettings.MaxX = _layerCount
            PlotSettings.MinY = _tracePointCount
            CreatePen_UserMarkers()
            CreateMarkerPen()
            _frameCounter = lbluseRed_MGP.Text
            _frameLimit = lbluseGreen_MGP.Text
            _frameSpare = lbluseBlue_MGP.Text
            ' Color.FromArgb throws for components outside 0 to 255. The error is skipped and
            ' _frameColor keeps its previous colour, so a label holding 300 leaves the old frame
            ' colour in place.
            _frameColor = Color.FromArgb(_frameCounter, _frameLimit, _frameSpare)
            ' IsReady changes only when lblUSEGPS matches one of the two decoded strings; any
            ' other text leaves it unchanged. The same pair of tests runs again after picAscan is
            ' invalidated.
            If lblUSEGPS.Text = StringTable.DecodeString(12172) Then AppSettings3.IsReady = False
            If lblUSEGPS.Text = StringTable.DecodeString(9950) Then AppSettings3.IsReady = True
            ' InvertFactor becomes -1 when lblUseAtltit matches decoded string 9950 and 0 for any
            ' other text.
            If lblUseAtltit.Text = StringTable.DecodeString(9950) Then
                BinaryDataLoader.InvertFactor = -1
            Else
                BinaryDataLoader.InvertFactor = 0
            End If
            _scaleMode = LstLabel.Text
            _displayMode2 = RstLabel.Text
            _sliderLimit = GstLabel.Text
            _unitMode = lblUn_dp.Text
            _ngrValue = lblNgr.Text
            EncoderState.ByteCode02 = GpsLabel.Text
            ' Each trace stride is (_sampleCount + 4) * 4 bytes, so 512 samples give 2064 bytes.
            ' The same formula is applied again a few lines below.
            _frameByteStride = (_sampleCount + 4) * 4

            ' Flag22 is changed only when lblPlayBack holds 0 or 1; other numbers leave it
            ' untouched.
            If lblPlayBack.Text = 0 Then EncoderState.Flag22 = False
            If lblPlayBack.Text = 1 Then EncoderState.Flag22 = True
            _frameByteStride = (_sampleCount + 4) * 4
            ' Factors03 is resized only when the window holds more traces than the file has. Its
            ' upper bound is traces times samples minus one, so 100 traces of 512 samples give
            ' 51200 elements. Otherwise it keeps its existing size and contents.
            If _windowSize > _sampleCount3 Then

                Dim amount As Int64 = _sampleCount3 * _sampleCount - 1
                ReDim EncoderState.Factors03(amount)
            End If
            ' ReDim with upper bound n creates n + 1 default-valued elements and drops the old
            ' contents. Both buffers therefore hold _imageWidth * _sampleCount + 1 fresh elements
            ' after this.
            _fileSizeBytes = _imageWidth * _sampleCount
            ReDim _rawBuffer(_fileSizeBytes)
            ReDim _processedBuffer(_fileSizeBytes)
            _bitmapWidth = _sampleCount
            ' Bytes02 gets upper bound _chunkIndex * _sampleCount, because _bitmapWidth was just
            ' set to _sampleCount.
            _pageIndex = _chunkIndex * _bitmapWidth
            ReDim EncoderState.Bytes02(_pageIndex)
            ReDim EncoderState.Factors02(_sampleCount)

            ' This reads ScansPerMeter before it is reloaded from lblScMet below, so the button state
            ' follows the value from before this activation.
            If EncoderState.ScansPerMeter = 0 Then My.Forms.MDIParent1.ToolStripButton5.Enabled = False Else My.Forms.MDIParent1.ToolStripButton5.Enabled = True

            EncoderState.Long07 = lblScanSec.Text
            EncoderState.ScansPerMeter = lblScMet.Text

            EncoderState.Precision01 = lblSampRate.Text
            EncoderState.FileChannelCount = lblChan.Text
            EncoderState.Factor08 = lblDconst.Text
            EncoderState.RecordedMonth = lblMonth.Text
            EncoderState.CreationYear = lblYear.Text
            EncoderState.RecordedDay = lblDay.Text
            EncoderState.RecordedHour = lblHour.Text
            EncoderState.RecordedMinute = lblMin.Text
            EncoderState.RecordedSecond = lblSec.Text
            EncoderState.Factor03 = PFrLabel.Text
            ' Text24 is cleared first, so a previous window's text never survives when this form's
            ' txtText is empty.
            EncoderState.Text24 = ""
            If txtText.Text <> "" Then EncoderState.Text24 = txtText.Text
            EncoderState.Long11 = lblHPIIR.Text
            EncoderState.Long10 = lblLPIIR.Text
            EncoderState.Factor12 = lblLPFR.Text
            EncoderState.Factor13 = lblHPFR.Text
            EncoderState.Factor11 = lblStack.Text
            EncoderState.Int08 = lblAmountP.Text

            EncoderState.Int09 = lblBackGr.Text
            EncoderState.ReversePolarity = lblRev.Text

            ' TraceValues is rebuilt as a 1-based array. Element 0 stays unused, and elements 1 to
            ' TraceCount take lstGain items 0 to TraceCount - 1; for example, three items fill
            ' TraceValues(1) to TraceValues(3). TraceCount is set to 0 before the label is read,
            ' so a failed conversion leaves a count of 0.
            ReDim SampleFileConverter.TraceValues(0)
            SampleFileConverter.TraceCount = 0
            SampleFileConverter.TraceCount = lblAmountP.Text
            If lblAmountP.Text <> 0 Then
                For jtrace As Short = 1 To SampleFileConverter.TraceCount
                    ReDim Preserve SampleFileConverter.TraceValues(jtrace)
                    SampleFileConverter.TraceValues(jtrace) = lstGain.Items(jtrace - 1)
                Next
            End If
            ' With picWattefall 800 pixels wide, _paletteStart is 80 and _minorTickSpacing is 8.
            ' The two ruler values follow the left ruler's current height and width.
            _palWidth = picWattefall.Width
            _paletteStart = _palWidth / 10
            _minorTickSpacing = _paletteStart / 10
            _fontSizeIndex = Ruler_Left.Height - 10
            _labelPaddingY = Ruler_Left.Width - 1
            ' OnIdle runs only after all the fields above are loaded, so it sees this form's
            ' values.
            OnIdle()
            _clickIndex = lblMarkerAm.Text
            DataConverter._spareValueFive = lblUserMarkers.Text
            If _isDrawing = False Then G_Ruler.Invalidate()
            ' Factor17 comes from lblRange when lblDoZoom matches decoded string 12172, and from
            ' RvLabel otherwise.
            If lblDoZoom.Text = StringTable.DecodeString(12172) Then EncoderState.Factor17 = lblRange.Text Else EncoderState.Factor17 = RvLabel.Text
            ' A later test on the same label against decoded string 12172 assigns IsRecording
            ' again, and that later assignment is the one that remains.
            If lblDrawGPS_Markers.Text = 1 Then AppSettings3.IsRecording = True Else AppSettings3.IsRecording = False
            ' Maximum counts the trace strides left in the file length after one window of traces.
            ' With _frameTimestamp 2064000, stride 2064 and a window of 500, it is (2064000 -
            ' 1032000) / 2064 = 500.
            HorizontalScroll.Maximum = (_frameTimestamp - (_sampleCount + 4) * 4 * _windowSize) / _frameByteStride

            _scrollMaximum = HorizontalScroll.Maximum
            Ruler_Right.Invalidate()
            Ruler_Left.Invalidate()
            ' ElapsedSamples takes the scroll position after the new maximum has been applied.
            SignalBuffers.ElapsedSamples = HorizontalScroll.Value
            _endIndex = lblEnd_Samp.Text
            _ruleIndexA = lblStart_samp.Text
            AppSettings3.Gain = CDbl(lblMaxAltitValue.Text)
            EncoderState.WiggleFillMode = lblChop.Text
            EncoderState.WiggleFillThreshold = ProVLabel.Text
            _tempFilePath = lblTempF.Text

            picAscan.Invalidate()
            If lblUSEGPS.Text = StringTable.DecodeString(12172) Then AppSettings3.IsReady = False
            If lblUSEGPS.Text = StringTable.DecodeString(9950) Then AppSettings3.IsReady = True
            _markerLimit = lblUpD.Text
            _frameCounter = lbluseRed_MGP.Text
            _frameLimit = lbluseGreen_MGP.Text
            _frameSpare = lbluseBlue_MGP.Text
            _frameColor = Color.FromArgb(_frameCounter, _frameLimit, _frameSpare)

            EncoderState.Factor15 = DepthLabel.Text
            _baseRange = DepthLabel.Text

            On Error Resume Next
            EncoderState.OpenedFileName = lblNoPath.Text
            ' _rulerColor is read from the label's background colour rather than its text.
            _rulerColor = lblSelColor.BackColor
            AppSettings3.Offset1 = lblMarkV.Text
            If lblDrawGPS_Markers.Text = StringTable.DecodeString(12172) Then AppSettings3.IsRecording = False Else AppSettings3.IsRecording = True
            If lblSt.Text = StringTable.DecodeString(12172) Then AppSettings3.IsLogging = False Else AppSettings3.IsLogging = True
            AppSettings3.Range = lblUpD.Text

            picWattefall.Refresh()

            Dim tmpMsgW As String = ""

            ' For LengthUnitCode outside 0 to 3, the unit suffix stays empty.
            If EncoderState.LengthUnitCode = 0 Then tmpMsgW = StringTable.DecodeString(17071) & StatusMessages.UnitName0 & StringTable.DecodeString(17291)
            If EncoderState.LengthUnitCode = 1 Then tmpMsgW = StringTable.DecodeString(17071) & StatusMessages.UnitName1 & StringTable.DecodeString(17291)
            If EncoderState.LengthUnitCode = 2 Then tmpMsgW = StringTable.DecodeString(17071) & StatusMessages.UnitName2 & StringTable.DecodeString(17291)
            If EncoderState.LengthUnitCode = 3 Then tmpMsgW = StringTable.DecodeString(17071) & StatusMessages.UnitName3 & StringTable.DecodeString(17291)

            ' Saving is offered only while Flag07 is True. The Short08 block above sets Flag07
            ' only for the value 0.
            If EncoderState.Flag07 = False Then
                My.Forms.MDIParent1.SaveToolStripMenuItem.Enabled = False
            Else
                My.Forms.MDIParent1.SaveToolStripMenuItem.Enabled = True
            End If
            ' Each status-bar entry sets StatusText, calls Show2, then reads Value2 and joins it
            ' with decoded string 3773, all before the next key is set. Keep each of these groups
            ' together when reordering.
            StatusMessages.StatusText = StringTable.DecodeString(21616)
            StatusMessages.Show2()
            My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(_sampleCount3)
            StatusMessages.StatusText = StringTable.DecodeString(22062)
            StatusMessages.Show2()
            My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.MarkerCount)

            StatusMessages.StatusText = StringTable.DecodeString(18729)
            StatusMessages.Show2()
            My.Forms.MDIParent1.tstRange.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.TimeRangeNs)
            StatusMessages.StatusText = StringTable.DecodeString(77740)
            StatusMessages.Show2()
            ' The total-depth entry formats Factor15 with decoded format string 77755 and appends
            ' the unit suffix built above.
            My.Forms.MDIParent1.tstTotDepth.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & Format(EncoderState.Factor15, StringTable.DecodeString(77755)) & StringTable.DecodeString(3768) & tmpMsgW
            StatusMessages.StatusText = StringTable.DecodeString(18714)
            StatusMessages.Show2()
            My.Forms.MDIParent1.tstSamTrace.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.SampleCount)

            ' GetName keeps only the last path component, so the parent shows the file name
            ' without its folder.
            My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(_lastOpenedPath)
            If _displayMode = 2 Then EncoderState.Flag04 = False : My.Forms.MDIParent1.UpdateStatusBar()

            ' picAscan sits 100 pixels from the panel's top, left and bottom and 50 from its
            ' right. The vertical palette goes 5 pixels to its right and is 24 wide, so a
            ' 1000-pixel panel puts picAscan at 100 to 950 and the palette at 955 to 979.
            If _displayMode = 2 Then

                EncoderState.Flag04 = True
                picAscan.Top = 100
                picAscan.Height = (SplitContainer1.Panel2.Height) - 200
                picAscan.Left = 100
                picAscan.Width = (SplitContainer1.Panel2.Width) - 150
                picPalVert.Top = picAscan.Top
                picPalVert.Left = picAscan.Left + picAscan.Width + 5
                picPalVert.Width = 24
                picPalVert.Height = picAscan.Height
                If EncoderState.ByteCode03 = 1 Then picPalVert.Visible = True Else picPalVert.Visible = False
                picPalette.Visible = False
                HSTrace.Left = picAscan.Left
                HSTrace.Width = picAscan.Width

                HSTrace.Top = (SplitContainer1.Panel2.Height - HSTrace.Height) - 10

                ' The cursors scale a sample index to pixels: index 256 of 512 samples on a
                ' 1000-pixel plot gives x = 500.
                _markerX = ((_selectedIndex * picAscan.Width) / _sampleCount)
                _cursor1Position = ((_cursor2Index * picAscan.Width) / _sampleCount)
                My.Forms.MDIParent1.UpdateStatusBar()

            End If
            If _displayMode = 0 Then

                ' The toolbar is enabled only while the window shows fewer traces than the file
                ' holds. A window of 500 of 1200 traces enables it, and 1200 of 1200 disables it.
                If _windowSize < _sampleCount3 Then My.Forms.MDIParent1.ToolStrip1.Enabled = True
                If _windowSize >= _sampleCount3 Then My.Forms.MDIParent1.ToolStrip1.Enabled = False


                My.Forms.MDIParent1.BScanAScan_BScanView()
            End If

            ' All tools are shown, ToolStrip3 is hidden and drawing mode is cleared first. Each
            ' activation thus starts from the same toolbar state, and only the drawing branch
            ' below turns drawing back on.
            My.Forms.MDIParent1.ShowAllTools()
            My.Forms.MDIParent1.ToolStrip3.Visible = False
            DrawState.IsDrawingMode = False
            ' Mode 1 goes straight to the wiggle toolbar. Otherwise the first label matching
            ' decoded string 9950, checked in the order layers, hyperbola, zoom, drawing, picks
            ' the mode, and the later labels are not examined.
            If _displayMode = 1 Then
                My.Forms.MDIParent1.ToolView_Wiggl()

            Else

                If LayerLabel.Text = StringTable.DecodeString(9950) Then

                    My.Forms.MDIParent1.InLayersMode()
                Else

                    If HypLabel.Text = StringTable.DecodeString(9950) Then

                        My.Forms.MDIParent1.InHyperbolaMode()
                    Else

                        If lblZoom.Text = StringTable.DecodeString(9950) Then

                            My.Forms.MDIParent1.EnterZoom()

                        Else

                            If lblDrawing.Text = StringTable.DecodeString(9950) Then

                                DrawState.IsDrawingMode = True


                                My.Forms.MDIParent1.ToolStrip3.Visible = False
                                My.Forms.MDIParent1.InObjectMode()
                                DrawState.IsDrawingMode = True
                                DrawState.UseDrawOnMainForm = True
                                My.Forms.MDIParent1.tsCallShaps.Visible = True
                                My.Forms.MDIParent1.tsCallOutLine.Visible = True
                                My.Forms.MDIParent1.tsCallText.Visible = True
                                My.Forms.MDIParent1.tbnNone.Visible = True



                                ' lblShOut selects one group among decoded strings 12172, 9950,
                                ' 12175 and 12178, each calling the matching parent method below.
                                ' Other text leaves only the object-mode setup above in effect.
                                If lblShOut.Text = StringTable.DecodeString(12172) Then

                                    If lblOutInd.Text = StringTable.DecodeString(12172) Then
                                        My.Forms.MDIParent1.CallCurveOutLIne()
                                    End If


                                    ' CallOutlines runs for every lblOutInd value.
                                    ' CallCurveOutLIne comes before it, and the line, ellipse,
                                    ' rectangle and array calls come after it, each only for its
                                    ' own matching string.
                                    My.Forms.MDIParent1.CallOutlines()


                                    If lblOutInd.Text = StringTable.DecodeString(9950) Then

                                        My.Forms.MDIParent1.CallLineOutline()
                                    End If


                                    If lblOutInd.Text = StringTable.DecodeString(12175) Then
                                        My.Forms.MDIParent1.CallEllipseOutline()
                                    End If


                                    If lblOutInd.Text = StringTable.DecodeString(12181) Then
                                        My.Forms.MDIParent1.CallRectangelOutline()
                                    End If


                                    If lblOutInd.Text = StringTable.DecodeString(12184) Then

                                        My.Forms.MDIParent1.CallArrayObject()
                                    End If
                                End If


                                If lblShOut.Text = StringTable.DecodeString(9950) Then
                                    My.Forms.MDIParent1.CallShaps()


                                    ' Only two lblShapeInd values pick a shape; any other text
                                    ' leaves just the CallShaps setup applied.
                                    If lblShapeInd.Text = StringTable.DecodeString(9950) Then
                                        My.Forms.MDIParent1.CallShapeEllipse()
                                    End If


                                    If lblShapeInd.Text = StringTable.DecodeString(12175) Then
                                        My.Forms.MDIParent1.CallShapeRec()
                                    End If
                                End If


                                If lblShOut.Text = StringTable.DecodeString(12175) Then

                                    My.Forms.MDIParent1.CallText()
                                End If


                                If lblShOut.Text = StringTable.DecodeString(12178) Then
                                    My.Forms.MDIParent1.CallNone()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub
End Class
End Namespace
