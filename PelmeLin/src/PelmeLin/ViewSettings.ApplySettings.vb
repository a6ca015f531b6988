' Reads the settings dialog's controls, checks and clamps their text, and writes the results into
' the shared state held on EncoderState, SignalBuffers, PlotSettings and StatusMessages.
' Everything after the amplitude and separation checks depends on both being numeric; if either
' fails, only a message is shown. When the chosen language file differs from the last one applied,
' the language is reloaded and the parent window, this dialog's title and its tabs are relabelled.
' If the active MDI child is a MainForm, its labels get the new values, the sample range is
' recomputed and aligned, the chosen layout is shown and the form is redrawn.
Imports App

Namespace PelmeLin
Partial Public Class ViewSettings
    Inherits Form

    ''' <summary>
    ''' Settings are applied in a fixed order, because later steps read values set earlier, such as
    ''' Long15, WiggleTraceSpacing and the language file name.
    ''' </summary>
    Private Sub ApplySettings()
        Dim StrFind As String
        Dim StartInt As Int64

        Dim Update_Scans_Bscan As Boolean = False
        Dim i As Integer

        ' Val returns the leading number of the text, so text that starts with no digits counts as
        ' 0 and is replaced with 3 here, before the numeric check below runs.
        If (Val(txtW_Separation.Text) < 3) Then
            txtW_Separation.Text = 3
        End If

        If WidthRangeRadio.Checked = True Then
            EncoderState.Short51 = 0
        Else
            EncoderState.Short51 = 1
        End If
        StrFind = txtW_Ampl.Text
        ' If the amplitude is not numeric, the message is the only effect, since all remaining
        ' work sits in the Else branch.
        If Not IsNumeric(StrFind) Then
            StatusMessages.MessageText = StringTable.DecodeString(76407)
            StatusMessages.PrepareMessage()
            MsgBox(StatusMessages.DisplayText)
        Else
            EncoderState.WiggleAmplitude = txtW_Ampl.Text
            StrFind = txtW_Separation.Text
            If Not IsNumeric(StrFind) Then
                StatusMessages.MessageText = StringTable.DecodeString(76422)
                StatusMessages.PrepareMessage()
                Dim Result As MsgBoxResult = MsgBox(StatusMessages.DisplayText)
            Else
                EncoderState.WiggleTraceSpacing = txtW_Separation.Text
                ' A spacing at or below zero is forced to 1, and the box is updated so it shows
                ' the value actually used.
                If EncoderState.WiggleTraceSpacing <= 0 Then
                    EncoderState.WiggleTraceSpacing = 1
                    txtW_Separation.Text = 1
                End If

                If EncoderState.WiggleAmplitude <= 0 Then
                    EncoderState.WiggleAmplitude = 1
                    txtW_Ampl.Text = 1
                End If
                ' The four colours are built from the stored red, green and blue parts;
                ' Color.FromArgb throws ArgumentException if any part falls outside 0 to 255.
                EncoderState.Color02 = Color.FromArgb(EncoderState.TraceBackRed, EncoderState.TraceBackGreen, EncoderState.TraceBackBlue)
                EncoderState.Color03 = Color.FromArgb(EncoderState.AverageLineRed, EncoderState.AverageLineGreen, EncoderState.AverageLineBlue)
                EncoderState.Color05 = Color.FromArgb(EncoderState.WiggleBackRed, EncoderState.WiggleBackGreen, EncoderState.WiggleBackBlue)
                EncoderState.Color06 = Color.FromArgb(EncoderState.WiggleLineRed, EncoderState.WiggleLineGreen, EncoderState.WiggleLineBlue)

                ' The settings file is written at this point, after the checks and colours and
                ' before the controls below are read.
                SaveSettingsFile()
                ' Non-numeric text is cut back to its leading number, so "12ab" becomes 12; Fix
                ' then drops any fraction, so "7.9" gives 7, and the result is never below 2.
                If Not IsNumeric(Me.txtUndoRedo.Text) Then Me.txtUndoRedo.Text = Val(Me.txtUndoRedo.Text)
                SignalBuffers.ChannelCount = Fix(Me.txtUndoRedo.Text)
                If SignalBuffers.ChannelCount <= 2 Then SignalBuffers.ChannelCount = 2

                ' Values of 20 or less, including text with no leading number, are raised to 20.
                If Val(txtScansBscan.Text) <= 20 Then
                    txtScansBscan.Text = 20
                End If
                ' The flag is compared with the truncated box value before Long15 is overwritten;
                ' Long15 may be replaced again further down by the distance or trace count.
                If EncoderState.Long15 <> Fix(Me.txtScansBscan.Text) Then
                    Update_Scans_Bscan = True
                End If
                EncoderState.Long15 = Fix(Me.txtScansBscan.Text)


                ' Each radio pair is tested with two separate Ifs, so if neither button is checked
                ' the stored value stays as it was.
                If rbXlog.Checked = True Then SignalBuffers.IsInverted = False
                If rbXLin.Checked = True Then SignalBuffers.IsInverted = True

                ' PeakIndex is 0 only for the rbPeakH button; any other state gives 1.
                If rbPeakH.Checked = True Then
                    SignalBuffers.PeakIndex = 0
                Else
                    SignalBuffers.PeakIndex = 1
                End If


                If rbFast.Checked = True Then SignalBuffers.ScaleShift = 0
                If rbFull.Checked = True Then SignalBuffers.ScaleShift = 1

                If RadioScaleA.Checked = True Then SignalBuffers.ColorIndex = 0
                If RadioScaleT.Checked = True Then SignalBuffers.ColorIndex = 1

                If rbPad.Checked = True Then SignalBuffers.SegmentIndex = 0
                If rbTr.Checked = True Then SignalBuffers.SegmentIndex = 1


                If rbSolid.Checked = True Then
                    EncoderState.ByteCode03 = 0
                Else
                    EncoderState.ByteCode03 = 1
                End If

                ' TopMargin becomes the position of the selected text among the first four items;
                ' other text leaves it unchanged. Items(3) throws if the list holds fewer than
                ' four entries.
                If MarkerComboBox.Text = MarkerComboBox.Items(0) Then
                    PlotSettings.TopMargin = 0
                End If

                If MarkerComboBox.Text = MarkerComboBox.Items(1) Then
                    PlotSettings.TopMargin = 1
                End If

                If MarkerComboBox.Text = MarkerComboBox.Items(2) Then
                    PlotSettings.TopMargin = 2
                End If

                If MarkerComboBox.Text = MarkerComboBox.Items(3) Then
                    PlotSettings.TopMargin = 3
                End If

                ' Int03 is chosen by matching the text against decoded strings, giving 10, 0, 1,
                ' 2, 5, 6, 7, 8 or 12; text that matches none keeps the previous value.
                If cmbFE.Text = StringTable.DecodeString(11542) Then EncoderState.Int03 = 10
                If cmbFE.Text = StringTable.DecodeString(16998) Then EncoderState.Int03 = 0
                If cmbFE.Text = StringTable.DecodeString(10991) Then EncoderState.Int03 = 1
                If cmbFE.Text = StringTable.DecodeString(64457) Then EncoderState.Int03 = 2
                If cmbFE.Text = StringTable.DecodeString(11085) Then EncoderState.Int03 = 5
                If cmbFE.Text = StringTable.DecodeString(11148) Then EncoderState.Int03 = 6
                If cmbFE.Text = StringTable.DecodeString(11193) Then EncoderState.Int03 = 7
                If cmbFE.Text = StringTable.DecodeString(11242) Then EncoderState.Int03 = 8
                If cmbFE.Text = StringTable.DecodeString(11495) Then EncoderState.Int03 = 12

                If ConnectNearestCheck.Checked = True Then EncoderState.Short75 = 1 Else EncoderState.Short75 = 0

                ' The language index and file name are built from the InstallFolder prefix. Unmatched
                ' text keeps the current language.
                If cmbLang.Text = _scanFolder Then
                    StatusMessages.LanguageIndex = 0
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49701)
                End If

                If cmbLang.Text = _macroFile Then
                    StatusMessages.LanguageIndex = 1
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49744)
                End If

                If cmbLang.Text = _layerFile Then
                    StatusMessages.LanguageIndex = 2
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49787)
                End If

                If cmbLang.Text = _imageFile Then
                    StatusMessages.LanguageIndex = 3
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49830)
                End If

                If cmbLang.Text = _lastSavedPath Then
                    StatusMessages.LanguageIndex = 4
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49871)
                End If

                If cmbLang.Text = _pdfFile Then
                    StatusMessages.LanguageIndex = 5
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49914)
                End If

                If cmbLang.Text = _colorSchemeName Then
                    StatusMessages.LanguageIndex = 6
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49957)
                End If

                If cmbLang.Text = _colorName Then
                    StatusMessages.LanguageIndex = 7
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50000)
                End If

                If cmbLang.Text = _languageName Then
                    StatusMessages.LanguageIndex = 8
                    StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50043)
                End If

                ' _fileName holds the language file last applied, so the reload below runs once
                ' per change and is skipped when the choice is the same.
                If StatusMessages.LanguageFile = _fileName Then
                Else
                    ' The language is loaded before the parent window and this dialog are
                    ' relabelled, so the messages prepared below come from the new language.
                    StatusMessages.LoadLanguage()
                    My.Forms.MDIParent1.ChangeLanguage()
                    My.Forms.MDIParent1.Update()
                    StatusMessages.MessageText = StringTable.DecodeString(35310)
                    StatusMessages.PrepareMessage()
                    ' The dialog title is the prepared message with one decoded substring removed.
                    StrFind = StatusMessages.DisplayText.Replace(StringTable.DecodeString(15333), "")
                    Me.Text = StrFind

                    EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
                    StatusMessages.MessageText = StringTable.DecodeString(76164)
                    StatusMessages.PrepareMessage()
                    MainTabs.TabPages(0).Text = StatusMessages.DisplayText
                    StatusMessages.MessageText = StringTable.DecodeString(73906)
                    StatusMessages.PrepareMessage()

                    MainTabs.TabPages(1).Text = StatusMessages.DisplayText
                    StatusMessages.MessageText = StringTable.DecodeString(41537)
                    StatusMessages.PrepareMessage()
                    MainTabs.TabPages(2).Text = StatusMessages.DisplayText
                    ' _fileName is updated only after every caption has been refreshed.
                    RefreshTaggedControls()
                    _fileName = StatusMessages.LanguageFile
                End If
                ' The active MDI child is read again, and all view work below runs only if it is a
                ' MainForm; any other child, or none, skips straight to setting _hasLoadedData.
                EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild

                If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then ' Check Window type
                    Dim MainForm1 As MainForm = DirectCast(EncoderState.ActiveScanForm, MainForm)

                    Dim StrBig As String
                    Dim StrFind2 As String

                    ' WiggleFillMode is 0, 1 or 2 by exact text match, unchanged on no match, and
                    ' is copied into lblChop below.
                    If cmbChop.Text = _dateText Then EncoderState.WiggleFillMode = 0
                    If cmbChop.Text = _unitLabel Then EncoderState.WiggleFillMode = 1
                    If cmbChop.Text = _depthLabel Then EncoderState.WiggleFillMode = 2

                    If ShowMarkerRangeCheck.Checked = True Then
                        PlotSettings.MarkerSize = 1
                    Else
                        PlotSettings.MarkerSize = 0
                    End If
                    If SMaUOption.Checked = True Then
                        PlotSettings.Precision = 1
                    Else
                        PlotSettings.Precision = 0
                    End If
                    ' Both options hold only 0 or 1, so these two tests cover every case:
                    ' LeftMargin and lblSma are 1 if either option is set and 0 only when both are
                    ' clear.
                    If PlotSettings.Precision = 1 Or PlotSettings.MarkerSize = 1 Then
                        MainForm1.lblSma.Text = 1
                        PlotSettings.LeftMargin = 1
                    End If
                    If PlotSettings.Precision = 0 And PlotSettings.MarkerSize = 0 Then
                        MainForm1.lblSma.Text = 0
                        PlotSettings.LeftMargin = 0
                    End If
                    MainForm1.lblChop.Text = EncoderState.WiggleFillMode

                    ' txtPr is read here but checked further down, after the plot labels and
                    ' marker information have been updated.
                    StrFind = Me.txtPr.Text
                    MainForm1.RightRedLabel.Text = PlotSettings.PlotWidth
                    MainForm1.RightGreenLabel.Text = PlotSettings.PlotHeight
                    MainForm1.SecondRedLabel.Text = PlotSettings.GridCount

                    MainForm1.UppdateMarkerInformation()
                    If ShowGridCheck.Checked = True Then
                        MainForm1.lblShowGrid.Text = 1
                    Else
                        MainForm1.lblShowGrid.Text = 0
                    End If


                    ' A non-numeric percentage ends the method here, after the labels above are
                    ' set but before the threshold, range, polarity and view are applied, and
                    ' without setting _hasLoadedData.
                    If Not IsNumeric(StrFind) Then
                        StatusMessages.MessageText = StringTable.DecodeString(76437)
                        StatusMessages.PrepareMessage()
                        Dim PrResult As MsgBoxResult = MsgBox(StatusMessages.DisplayText)
                        Return
                    End If
                    ' The percentage is clamped to 0 through 100, so 150 becomes 100 and -5
                    ' becomes 0.
                    If CDbl(txtPr.Text) < 0 Then
                        txtPr.Text = 0
                    End If
                    If CDbl(txtPr.Text) > 100 Then
                        txtPr.Text = 100
                    End If

                    EncoderState.WiggleFillThreshold = Val(txtPr.Text)
                    MainForm1.ProVLabel.Text = EncoderState.WiggleFillThreshold

                    If rbDist.Checked = True Then


                        ' In distance mode, one decoded character in TextBox1 is replaced by
                        ' another, and the box is rewritten so it shows the replaced text.
                        StrBig = TextBox1.Text
                        ' replace characters
                        If StrBig.Contains(StringTable.DecodeString(6080)) = True Then
                            StrFind2 = StrBig.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                        Else
                            StrFind2 = TextBox1.Text
                        End If
                        TextBox1.Text = StrFind2

                        ' The scan count is the box value times the value in lblScM; for example 5
                        ' and 20 give 100, and a fractional product is rounded when stored.
                        EncoderState.Long15 = Val(TextBox1.Text) * (Val(lblScM.Text))
                        EncoderState.HorizontalScaleMode = 0
                        MainForm1.GstLabel.Text = EncoderState.HorizontalScaleMode
                    End If
                    If rbTraces.Checked Then
                        ' In trace mode the box value is used as the scan count directly.
                        EncoderState.Long15 = Val(TextBox1.Text)
                        EncoderState.HorizontalScaleMode = 1
                        MainForm1.GstLabel.Text = EncoderState.HorizontalScaleMode
                    End If
                    ' A box that gives no scans (empty or 0) keeps the value taken from txtScansBscan.
                    If EncoderState.Long15 <= 0 Then EncoderState.Long15 = Fix(Me.txtScansBscan.Text)
                    ' In wiggle mode (ScanViewMode = 1), when the separation still equals _gainStep, it
                    ' is recomputed as the picture width divided by the scan count. For example,
                    ' 800 / 100 gives 8.
                    If EncoderState.ScanViewMode = 1 And EncoderState.WiggleTraceSpacing = _gainStep Then

                        Dim KWsepF As Single = MainForm1.picWattefall.Width / EncoderState.Long15
                        ' The box shows the spacing in a decoded format, and the spacing is read
                        ' back from that text, so the stored value carries the same rounding.
                        txtW_Separation.Text = Format(KWsepF, StringTable.DecodeString(12845))
                        EncoderState.WiggleTraceSpacing = txtW_Separation.Text
                    End If
                    ' Both scan labels receive the final Long15, after the distance, trace and
                    ' fallback rules above have run.
                    MainForm1.lblScansBscanGSkip.Text = EncoderState.Long15
                    MainForm1.lblScansBscan.Text = EncoderState.Long15

                    ' The range is recomputed only when the start or end text differs from
                    ' _distanceStep or _distanceCount, or when _isNormalized is set.
                    If (_distanceStep <> Val(txtStart.Text)) Or (_distanceCount <> Val(txtEnd.Text)) Or _isNormalized = True Then
                        Dim KStart As Integer
                        ' Assigning Val's Double to an Integer rounds to the nearest whole number,
                        ' with halves going to the even one, so "10.5" gives 10.
                        KStart = Val(txtStart.Text)
                        If rbTime.Checked = True Then

                            ' In time mode the typed start and end are scaled to sample indices by
                            ' SampleCount / TimeRangeNs. With SampleCount = 512 and TimeRangeNs = 50, a start of
                            ' 10 gives 102.4. The end is taken one sample lower.
                            _rowCount = (KStart * EncoderState.SampleCount) / EncoderState.TimeRangeNs
                            ' With SampleCount = 512 and TimeRangeNs = 50, an end of 50 gives 512
                            ' - 1 = 511. If neither rbTime nor rbSamp is checked, both fields keep
                            ' their previous values.
                            _columnCount = (Val(txtEnd.Text) * EncoderState.SampleCount) / EncoderState.TimeRangeNs - 1
                            ' A start at or below 0, or at or beyond SampleCount, resets to 0. A bad
                            ' end resets to the full SampleCount samples, and its box shows TimeRangeNs.
                            If _rowCount <= 0 Or _rowCount >= EncoderState.SampleCount Then
                                _rowCount = 0
                                txtStart.Text = 0
                            End If
                            If _columnCount >= EncoderState.SampleCount Or _columnCount <= 0 Then
                                _columnCount = EncoderState.SampleCount
                                txtEnd.Text = EncoderState.TimeRangeNs
                            End If
                        End If

                        If rbSamp.Checked = True Then
                            ' Sample mode takes 1-based numbers, so both ends move down by one. A
                            ' bad end is clamped to the last index, SampleCount - 1.
                            _rowCount = KStart - 1
                            _columnCount = Val(txtEnd.Text) - 1


                            ' A start of 1 maps to index 0, which this test also resets to 0, so
                            ' the result is the same.
                            If _rowCount <= 0 Or _rowCount >= EncoderState.SampleCount Then

                                _rowCount = 0
                                txtStart.Text = 0
                            End If
                            If _columnCount >= EncoderState.SampleCount Or _columnCount <= 0 Then

                                _columnCount = EncoderState.SampleCount - 1
                                txtEnd.Text = EncoderState.SampleCount - 1
                            End If
                        End If

                        ' The span from first to last sample must be a multiple of 4. The end is
                        ' pushed up one sample at a time, at most 11 times, and once it reaches
                        ' SampleCount the start moves down instead. Example: 0 to 101 becomes 0 to 104.
                        Dim Detla As Integer = _columnCount - _rowCount
                        ' Detla / 4 is floating-point division, so it equals its truncated value
                        ' only when Detla is an exact multiple of 4.
                        If Detla / 4 = Fix(Detla / 4) Then
                        Else
                            ' Each pass widens the span by one, either by moving the end up or,
                            ' once the end is held at SampleCount, by moving the start down. A
                            ' multiple of 4 is therefore reached within three passes. Example with
                            ' SampleCount = 512: start 10 and end 511 give 10 to 512, then 9 to
                            ' 512, then 8 to 512, a span of 504.
                            For i = 0 To 10
                                _columnCount = _columnCount + 1
                                If _columnCount > EncoderState.SampleCount Then
                                    _columnCount = EncoderState.SampleCount
                                    _rowCount = _rowCount - 1
                                End If
                                Detla = _columnCount - _rowCount
                                If Detla / 4 = Fix(Detla / 4) Then
                                    Exit For
                                End If

                            Next i
                        End If


                        ' Whenever the range is recomputed, the zoom label is set to a decoded
                        ' string and the zoom picture is hidden.
                        MainForm1.lblDoZoom.Text = StringTable.DecodeString(12172)
                        MainForm1.picBscan_Zoom.Visible = False

                        Dim StarRangetF, EndRangetf As Single
                        ' The indices are turned back into times for display; for example 104 × 50
                        ' / 512 gives about 10.16.
                        StarRangetF = _rowCount * EncoderState.TimeRangeNs / EncoderState.SampleCount
                        EndRangetf = _columnCount * EncoderState.TimeRangeNs / EncoderState.SampleCount

                        MainForm1.lblStart.Text = _rowCount
                        MainForm1.lblEnd.Text = _columnCount

                        MainForm1.lblRange_start.Text = StarRangetF
                        MainForm1.lblRange_end.Text = EndRangetf

                    End If


                    ' ReversePolarity is 0 or 1, and lblRev gets the matching decoded string.
                    If ReverseCheck.Checked = False Then
                        EncoderState.ReversePolarity = 0
                        MainForm1.lblRev.Text = StringTable.DecodeString(12172)
                    End If
                    If ReverseCheck.Checked = True Then
                        EncoderState.ReversePolarity = 1
                        MainForm1.lblRev.Text = StringTable.DecodeString(9950)
                    End If
                    ' ScanViewMode and AscanVisible encode the layout: wiggle is 1/any, B+A scans is 0/1,
                    ' B-scan only is 0/0. The trace-only view leaves both unchanged.
                    If btnView4.Checked = True Then
                        My.Forms.MDIParent1.ShowTraceViewOnly()
                    End If
                    If btnView3.Checked = True Then
                        EncoderState.ScanViewMode = 1
                        ' The wiggle settings are saved on the form before the parent switches to
                        ' the wiggle layout.
                        MainForm1.Save_Wiggle_Settings()
                        My.Forms.MDIParent1.ShowWiggle()

                    End If
                    If btnView1.Checked = True Then

                        EncoderState.ScanViewMode = 0
                        EncoderState.AscanVisible = 1
                        My.Forms.MDIParent1.ShowB_AScans()
                    End If
                    ' Local settings are pushed here, after the trace, wiggle and B+A branches,
                    ' and again near the end, after the B-scan-only branch has changed the view
                    ' state.
                    MainForm1.UppdateLocalSettings()


                    If btnView2.Checked = True Then
                        StartInt = EncoderState.SampleCount * EncoderState.Long15


                        EncoderState.ScanViewMode = 0
                        EncoderState.AscanVisible = 0
                        My.Forms.MDIParent1.ShowOnlyBscan()
                    End If

                    ' In the B+A layout, the waterfall is repainted before the A-scan is updated.
                    If EncoderState.ScanViewMode = 0 And EncoderState.AscanVisible = 1 Then
                        StartInt = EncoderState.SampleCount * EncoderState.Long15
                        MainForm1.picWattefall.Refresh()
                        MainForm1.UppdateAscan()
                    End If
                    If _fileName = StatusMessages.LanguageFile Then
                    Else
                        MainForm1.ChangeLanguage()
                    End If
                    ' The closing sequence pushes local settings, applies the view, refreshes the
                    ' marker information, then redraws the waterfall with the final state.
                    MainForm1.UppdateLocalSettings()
                    MainForm1.ChangeView()
                    MainForm1.UppdateMarkerInformation()

                    MainForm1.picWattefall.Refresh()

                    ' The trace-only view also repaints the second panel of the split container.
                    If btnView4.Checked = True Then MainForm1.SplitContainer1.Panel2.Refresh()

                End If
                ' The flag is set once both numeric checks have passed and the percentage check
                ' did not return, whether or not a MainForm was active.
                _hasLoadedData = True
            End If
        End If
    End Sub

End Class
End Namespace
