' Loads the settings form from shared program state when it opens. The form is hidden while one
' Load handler fills it and is shown at the end. Most display strings follow the same pattern:
' StatusText is set, Show2 is called, and Value2 is read back. Values come from EncoderState,
' SignalBuffers, PlotSettings, StatusMessages and RunFlags, plus the labels of the active MDI
' child when that child is a MainForm. Beside most controls, the value that set it is also kept in
' a private field.
Option Explicit On
Imports App
Namespace PelmeLin
Partial Public Class ViewSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on each Load of the form. The form stays invisible until the final step, so the many
    ''' control changes are not shown one by one. An exception before that step leaves the form
    ''' hidden.
    ''' </summary>
    Private Sub RestoreViewState(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        Dim selectedCutlureLang As String = "en-US"
        ' Sets en-US as the application domain's default thread culture. Culture-sensitive calls
        ' such as CSng, CDbl and Format use it on threads that take the default.
        Dim selectedCulture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(selectedCutlureLang)
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = selectedCulture


        ' Every StatusMessages lookup here takes three steps: assign StatusText, call Show2, then
        ' read Value2. The steps must run in that order, because Value2 is read right after Show2.
        StatusMessages.StatusText = "Налаштування "
        Call StatusMessages.Show2()

        ' Any "..." is removed from the result, so a Value2 of "abc..." becomes the caption "abc".
        Me.Text = StatusMessages.Value2.Replace("...", "")


        ' Records the active MDI child in EncoderState. It is captured again further down, just
        ' before the MainForm-specific block.
        EncoderState.ActiveScanForm = MDIParent1.ActiveMdiChild

        StatusMessages.StatusText = StringTable.DecodeString(76164)
        Call StatusMessages.Show2()
        ' MainTabs needs at least three pages, or TabPages(2) throws ArgumentOutOfRangeException.
        MainTabs.TabPages(0).Text = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(73906)
        Call StatusMessages.Show2()
        MainTabs.TabPages(1).Text = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(41537)
        Call StatusMessages.Show2()
        MainTabs.TabPages(2).Text = StatusMessages.Value2

        Call RefreshTaggedControls()
        _hasLoadedData = False

        TabPage1.Focus()

        ' The list is emptied first, so loading the form again does not duplicate the language
        ' entries.
        cmbLang.Items.Clear()



        _scanFolder = StringTable.DecodeString(76179)
        ' These two Show2 calls come between field assignments, and their Value2 is not read in
        ' this method.
        StatusMessages.StatusText = StringTable.DecodeString(76194)
        Call StatusMessages.Show2()
        _layerFile = StringTable.DecodeString(76209)
        StatusMessages.StatusText = StringTable.DecodeString(76224)
        Call StatusMessages.Show2()
        _imageFile = StringTable.DecodeString(76239)
        _pdfFile = StringTable.DecodeString(76252)
        _lastSavedPath = StringTable.DecodeString(76267)
        _colorSchemeName = StringTable.DecodeString(76282)
        _languageName = StringTable.DecodeString(76299)
        _colorName = StringTable.DecodeString(76312)


        ' The entries are selected below by setting Text, not by index, so their order here is
        ' independent of LanguageIndex.
        cmbLang.Items.Add(_scanFolder)
        cmbLang.Items.Add(_layerFile)
        cmbLang.Items.Add(_pdfFile)
        cmbLang.Items.Add(_lastSavedPath)
        cmbLang.Items.Add(_imageFile)
        cmbLang.Items.Add(_colorSchemeName)
        cmbLang.Items.Add(_languageName)


        ' LanguageIndex values 0 to 8 each pick one text. Any other value sets no text.
        If StatusMessages.LanguageIndex = 0 Then
            cmbLang.Text = _scanFolder
        End If
        If StatusMessages.LanguageIndex = 1 Then
            cmbLang.Text = _macroFile
        End If
        If StatusMessages.LanguageIndex = 2 Then
            cmbLang.Text = _layerFile
        End If

        If StatusMessages.LanguageIndex = 3 Then
            cmbLang.Text = _imageFile
        End If
        If StatusMessages.LanguageIndex = 4 Then
            cmbLang.Text = _lastSavedPath
        End If
        If StatusMessages.LanguageIndex = 5 Then
            cmbLang.Text = _pdfFile
        End If
        If StatusMessages.LanguageIndex = 6 Then
            cmbLang.Text = _colorSchemeName

        End If
        If StatusMessages.LanguageIndex = 7 Then
            cmbLang.Text = _colorName
        End If
        If StatusMessages.LanguageIndex = 8 Then
            cmbLang.Text = _languageName
        End If

        '---------------Формат vb------------------------------------
        With cmbFE.Items
            ' The format list gets nine fixed entries. The current choice is then set by text
            ' rather than by index.
            .Clear()
            .Add(StringTable.DecodeString(16998))
            .Add(StringTable.DecodeString(10991))
            .Add(StringTable.DecodeString(64457))
            .Add(StringTable.DecodeString(11242))
            .Add(StringTable.DecodeString(76327))
            .Add(StringTable.DecodeString(11148))
            .Add(StringTable.DecodeString(11193))
            .Add(StringTable.DecodeString(11542))
            .Add(StringTable.DecodeString(11495))

        End With


        ' Int03 codes 0, 1, 2, 5, 6, 7, 8, 10 and 12 each select a text. Any other code leaves
        ' cmbFE.Text as it was.
        If EncoderState.Int03 = 10 Then cmbFE.Text = StringTable.DecodeString(11542)
        If EncoderState.Int03 = 0 Then cmbFE.Text = StringTable.DecodeString(16998)
        If EncoderState.Int03 = 1 Then cmbFE.Text = StringTable.DecodeString(10991)
        If EncoderState.Int03 = 2 Then cmbFE.Text = StringTable.DecodeString(64457)
        If EncoderState.Int03 = 5 Then cmbFE.Text = StringTable.DecodeString(11085)
        If EncoderState.Int03 = 6 Then cmbFE.Text = StringTable.DecodeString(11148)
        If EncoderState.Int03 = 7 Then cmbFE.Text = StringTable.DecodeString(11193)
        If EncoderState.Int03 = 8 Then cmbFE.Text = StringTable.DecodeString(11242)
        If EncoderState.Int03 = 12 Then cmbFE.Text = StringTable.DecodeString(11495)


        ' CShort throws OverflowException if Int03 is outside -32768 to 32767.
        _exportDpi = CShort(EncoderState.Int03)


        BackgroundColorBox.BackColor = EncoderState.Color02
        pbLine.BackColor = EncoderState.Color03
        pbW_l.BackColor = EncoderState.Color06
        pbW_b.BackColor = EncoderState.Color05

        ' Only a Short33 of exactly zero checks RadioScanZero. The same value is kept in
        ' _cursorStyle further down.
        If EncoderState.Short33 = 0 Then RadioScanZero.Checked = True Else RadioScanZero.Checked = False

        txtW_Ampl.Text = EncoderState.WiggleAmplitude
        txtW_Separation.Text = EncoderState.WiggleTraceSpacing


        ' The two wiggle values are stored twice, here and again in _maxGain and _gainStep.
        _bscanValue = EncoderState.WiggleAmplitude
        _gskipValue = EncoderState.WiggleTraceSpacing

        ' Each field takes one colour component, in order: trace background, average line, wiggle
        ' background, wiggle line. The field names do not follow that grouping, so go by the
        ' right-hand side.
        _firstRed = EncoderState.TraceBackRed
        _firstGreen = EncoderState.TraceBackGreen
        _firstBlue = EncoderState.TraceBackBlue
        _secondRed = EncoderState.AverageLineRed
        _endSample = EncoderState.AverageLineGreen

        _pageIndex = EncoderState.AverageLineBlue

        _widthPixels = EncoderState.WiggleBackRed
        _heightPixels = EncoderState.WiggleBackGreen
        _offsetX = EncoderState.WiggleBackBlue
        _fourthRed = EncoderState.WiggleLineRed
        _fourthGreen = EncoderState.WiggleLineGreen
        _fourthBlue = EncoderState.WiggleLineBlue

        _lineBase = EncoderState.Short75
        _cursorStyle = EncoderState.Short33

        ' _startLine gets the same ScaleShift value again further down.
        _startLine = SignalBuffers.ScaleShift

        pbMarker_color.BackColor = PlotSettings.AxisColor


        _maxGain = EncoderState.WiggleAmplitude
        _gainStep = EncoderState.WiggleTraceSpacing

        _lowerCutoff = EncoderState.WiggleFillMode
        _headerFlags = EncoderState.ByteCode03

        txtUndoRedo.Text = CType(SignalBuffers.ChannelCount, String)
        _endDepth = SignalBuffers.ChannelCount

        ' Long15 is copied into txtScansBscan. In the MainForm block, TextBox1 copies that text
        ' and CLng parses it back into _exportPosition.
        _fileOffset = EncoderState.Long15
        txtScansBscan.Text = CType(EncoderState.Long15, String)

        _sliceStart = EncoderState.Short70
        _sliceEnd = EncoderState.Short71

        ' IsInverted is checked against True and then False, so exactly one of rbXLin and rbXlog
        ' is checked, and _invertColors mirrors it.
        If SignalBuffers.IsInverted = True Then
            rbXLin.Checked = True

            _invertColors = True
        End If
        If SignalBuffers.IsInverted = False Then
            rbXlog.Checked = True

            _invertColors = False
        End If

        _lineStep = SignalBuffers.PeakIndex


        ' Zero selects rbPeakH. Any non-zero PeakIndex selects rbAver.
        If SignalBuffers.PeakIndex = 0 Then
            rbPeakH.Checked = True
        Else
            rbAver.Checked = True
        End If

        If SignalBuffers.ScaleShift = 0 Then
            rbFast.Checked = True
        Else
            rbFull.Checked = True
        End If
        _startLine = SignalBuffers.ScaleShift

        ' These one-line tests follow the zero-versus-non-zero rule: zero checks the first button,
        ' anything else checks the second.
        If SignalBuffers.ColorIndex = 0 Then RadioScaleA.Checked = True Else RadioScaleT.Checked = True

        _endLine = SignalBuffers.ColorIndex

        If SignalBuffers.SegmentIndex = 0 Then rbPad.Checked = True Else rbTr.Checked = True

        _pixelScale = SignalBuffers.SegmentIndex

        ' Any non-zero MarkerSize turns the check on. Precision, by contrast, must be exactly 1.
        If PlotSettings.MarkerSize = 0 Then
            ShowMarkerRangeCheck.Checked = False
        Else
            ShowMarkerRangeCheck.Checked = True
        End If
        If PlotSettings.Precision = 1 Then
            SMaUOption.Checked = True
        Else
            SMaUOption.Checked = False
        End If

        _smaValue = PlotSettings.LeftMargin

        _fifthRed = PlotSettings.PlotWidth
        _fifthGreen = PlotSettings.PlotHeight
        _fifthBlue = PlotSettings.GridCount

        ' Four lookups give the texts for MarkerComboBox. TopMargin 0 to 3 picks one of them, and
        ' other values leave the text unchanged.
        StatusMessages.StatusText = StringTable.DecodeString(30391)
        Call StatusMessages.Show2()
        _fontName = StatusMessages.Value2

        StatusMessages.StatusText = StringTable.DecodeString(30406)
        Call StatusMessages.Show2()
        _exportFormat = StatusMessages.Value2

        StatusMessages.StatusText = StringTable.DecodeString(30421)
        Call StatusMessages.Show2()
        _exportFileName = StatusMessages.Value2

        StatusMessages.StatusText = StringTable.DecodeString(30436)
        Call StatusMessages.Show2()
        _traceLabel = StatusMessages.Value2

        If PlotSettings.TopMargin = 0 Then MarkerComboBox.Text = _fontName
        If PlotSettings.TopMargin = 1 Then MarkerComboBox.Text = _exportFormat
        If PlotSettings.TopMargin = 2 Then MarkerComboBox.Text = _exportFileName
        If PlotSettings.TopMargin = 3 Then MarkerComboBox.Text = _traceLabel

        _labelSpacing = PlotSettings.TopMargin



        ' ScanViewMode = 1 gives view 3 and ScanViewMode = 2 gives view 4. Only ScanViewMode = 0 uses AscanVisible: 1
        ' gives view 1 and 0 gives view 2. Any other combination checks no view button.
        If EncoderState.ScanViewMode = 1 Then btnView3.Checked = True


        If EncoderState.ScanViewMode = 0 And EncoderState.AscanVisible = 1 Then btnView1.Checked = True


        If EncoderState.ScanViewMode = 0 And EncoderState.AscanVisible = 0 Then btnView2.Checked = True


        If EncoderState.ScanViewMode = 2 Then btnView4.Checked = True
        ' The raw ScanViewMode and AscanVisible values are kept, whichever view button ended up
        ' checked.
        _gridSpacing = EncoderState.ScanViewMode
        _ascanEnabled = EncoderState.AscanVisible


        ' WiggleFillMode 0 selects the third of these texts, 1 the first and 2 the second.
        StatusMessages.StatusText = StringTable.DecodeString(26452)
        Call StatusMessages.Show2()
        _unitLabel = StatusMessages.Value2

        StatusMessages.StatusText = StringTable.DecodeString(26467)
        Call StatusMessages.Show2()
        _depthLabel = StatusMessages.Value2

        StatusMessages.StatusText = StringTable.DecodeString(76392)
        Call StatusMessages.Show2()
        _dateText = StatusMessages.Value2

        If EncoderState.WiggleFillMode = 0 Then cmbChop.Text = _dateText
        If EncoderState.WiggleFillMode = 1 Then cmbChop.Text = _unitLabel
        If EncoderState.WiggleFillMode = 2 Then cmbChop.Text = _depthLabel

        _chopValue = EncoderState.WiggleFillMode

        ' File number 99 must not already be open elsewhere, or FileOpen raises an error. FileGet
        ' reads from byte position 1, and the amount read follows the declared type of
        ' _amplitudeValues. The file is closed at once, so number 99 is free again.
        FileOpen(99, EncoderState.Text41, OpenMode.Binary)

        FileGet(99, _amplitudeValues, 1)

        FileClose(99)

        txtPr.Text = CType(EncoderState.WiggleFillThreshold, String)

        _gstValue = EncoderState.WiggleFillThreshold

        ' The preview is invalidated and the gradient and palette bitmaps are built only after the
        ' binary read.
        _previewBox.Invalidate()
        BuildGradientBitmap()
        DrawBMP_Paletter()


        ' The rest of the MainForm block runs only if the active child is a MainForm. Otherwise
        ' the fields set there keep their earlier values.
        EncoderState.ActiveScanForm = MDIParent1.ActiveMdiChild
        StatusMessages.StatusText = StringTable.DecodeString(73737)
        Call StatusMessages.Show2()
        _notesText = StatusMessages.Value2

        StatusMessages.StatusText = StringTable.DecodeString(73752)
        Call StatusMessages.Show2()
        _titleText = StatusMessages.Value2


        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim MFf As MainForm = EncoderState.ActiveScanForm


            ' CDbl throws InvalidCastException if lblScMet holds non-numeric text. Only a positive
            ' value enables rbDist.
            If CDbl(MFf.lblScMet.Text) > 0 Then
                rbDist.Enabled = True

                lblScM.Text = MFf.lblScMet.Text

            Else
                rbDist.Enabled = False
                lblScM.Text = " --- "
            End If


            ' Val reads a leading number with "." and ignores any trailing text; for example,
            ' Val("12.5ns") gives 12.5. The CSng calls further down convert the same labels again
            ' by culture, throw on such text, and overwrite these results.
            _minValue = CSng(Val(MFf.lblRange_start.Text))
            _maxValue = CSng(Val(MFf.lblRange_end.Text))


            ' These writes go back into the shared EncoderState, so opening this form updates
            ' SampleCount and TimeRangeNs from the main form.
            EncoderState.SampleCount = CLng(MFf.lblSampl.Text)
            EncoderState.TimeRangeNs = CSng(MFf.lblRange.Text)
            Label10.Text = _notesText
            TextBox1.Text = txtScansBscan.Text
            rbTraces.Checked = True

            _exportPosition = CLng(txtScansBscan.Text)

            _rowCount = CInt(Val(MFf.lblStart.Text))
            _columnCount = CInt(Val(MFf.lblEnd.Text))
            ' CShort throws OverflowException if the start or end label parses above 32767.
            _previewWidth = CShort(_rowCount)
            _endIndex = CShort(_columnCount)

            _minValue = CSng(MFf.lblRange_start.Text)
            _maxValue = CSng(MFf.lblRange_end.Text)

            _distanceStep = CInt(Val(MFf.lblStart.Text))

            _distanceCount = CInt(Val(MFf.lblEnd.Text))

            _rangeStart = CSng(MFf.lblRange_start.Text)
            _rangeEnd = CSng(MFf.lblRange_end.Text)

            ' This method never sets rbTime or rbSamp, so their state comes from the designer or
            ' from earlier use of the form. With rbTime checked, 12.5 shows as "12.5000".
            If rbTime.Checked = True Then
                txtStart.Text = Format(_minValue, "0.0000")
                txtEnd.Text = Format(_maxValue, "0.0000")

            End If

            If rbSamp.Checked = True Then
                txtStart.Text = CStr(_rowCount)
                txtEnd.Text = CStr(_columnCount)

            End If

            ' An exact "Trajectory" label disables both groups. The Int01 test near the end can
            ' disable GroupBox13 again.
            If MFf.HypLabel.Text = "Trajectory" Then
                GroupBox12.Enabled = False
                GroupBox13.Enabled = False
            Else
                GroupBox12.Enabled = True
                GroupBox13.Enabled = True
            End If

            If CDbl(MFf.GstLabel.Text) = 1 Then
                rbTraces.Checked = True
                If EncoderState.ScanViewMode = 1 Then

                    Dim ScansBscan_VB As Object = EncoderState.Long15
                    TextBox1.Text = Format(ScansBscan_VB, "0.00000")
                End If

                ' When ScanViewMode is 1, this replaces the formatted value set just above. TextBox1
                ' therefore ends up holding txtScansBscan.Text in either case.
                If EncoderState.ScanViewMode = 1 Then TextBox1.Text = txtScansBscan.Text

            End If

            ' Distance mode divides Long15 by the lblScMet scale. For example, 100 / 40 gives 2.5,
            ' shown as "2.50".
            If CDbl(MFf.GstLabel.Text) = 0 Then
                If CDbl(MFf.lblScMet.Text) <> 0 Then
                    If CDbl(MFf.GstLabel.Text) = 0 Then
                        rbDist.Checked = True
                        Dim Dim_Dim As Single = CSng(EncoderState.Long15 / CDbl(MFf.lblScMet.Text))

                        TextBox1.Text = Format(Dim_Dim, "0.00")
                    End If

                End If
            End If


            ' Only a value of exactly 1 checks ShowGridCheck. CShort then keeps the raw label
            ' value.
            If CDbl(MFf.lblShowGrid.Text) = 1 Then ShowGridCheck.Checked = True Else ShowGridCheck.Checked = False


            _exportWidth = CShort(MFf.lblShowGrid.Text)

        End If

        ' Any non-zero ReversePolarity checks ReverseCheck.
        If EncoderState.ReversePolarity = 0 Then ReverseCheck.Checked = False Else ReverseCheck.Checked = True


        _exportHeight = EncoderState.ReversePolarity


        If EncoderState.Short51 = 0 Then WidthRangeRadio.Checked = True Else WidthRadio.Checked = True

        _markerWidth = EncoderState.Short51

        ' Only a Short75 of 1 checks ConnectNearestCheck, while any non-zero ByteCode03 selects
        ' rbInten.
        If EncoderState.Short75 = 1 Then ConnectNearestCheck.Checked = True Else ConnectNearestCheck.Checked = False

        If EncoderState.ByteCode03 = 0 Then rbSolid.Checked = True Else rbInten.Checked = True

        ' The current language index and file are kept beside the combo text chosen earlier.
        _cropTop = StatusMessages.LanguageIndex
        _fileName = StatusMessages.LanguageFile


        ' The folder boxes show the stored paths as they are, with no existence check here.
        txtMacroPath.Text = RunFlags.MacroPath
        txtPDFPath.Text = EncoderState.PdfOutputFolder

        txtLayerPath.Text = EncoderState.LayerFolder
        txtImagePath.Text = EncoderState.ImageSaveFolder
        txtGEarth.Text = EncoderState.GoogleEarthFolder


        ' This runs after the view buttons were set from ScanViewMode, so it overrides that choice.
        ' With ScanViewMode at 1 or 2, no view button remains checked.
        If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
            ' An Int01 of 1 or 32 hides the view 3 and 4 controls and disables the listed groups
            ' and options. This happens after they were filled, so their values are still loaded.
            PictureBox13.Visible = False
            PictureBox3.Visible = False
            btnView3.Visible = False


            btnView4.Visible = False

            btnView3.Checked = False

            btnView4.Checked = False

            GroupBox3.Enabled = False
            GroupBox13.Enabled = False
            ConnectNearestCheck.Enabled = False
            ShowGridCheck.Enabled = False
            VisibleRangeCheck.Enabled = False
            ReverseCheck.Enabled = False
            Button8.Enabled = False

        End If

        ' The form is shown only after every control and field has been filled.
        Me.Visible = True

    End Sub
End Class
End Namespace
