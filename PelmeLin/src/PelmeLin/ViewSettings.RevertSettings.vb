' The code keeps a start box, an end box and a length box (TextBox1) in step while a visible range
' is enabled, and on Button10 it copies staged fields into EncoderState, PlotSettings and
' SignalBuffers. Entering either range box clears both mode flags and takes _scaleFactor as length
' ÷ (end − start), which later edits rely on. With _isCalibrated False, editing start or end
' rewrites the length as scale × span. A length edit moves the end only when _isCalibrated is
' True, so each edit triggers at most one follow-on update. ApplySettings then refreshes the
' active MainForm and closes the dialog.
Option Strict Off
Option Explicit On

Imports App

Namespace PelmeLin
Partial Public Class ViewSettings
    Inherits System.Windows.Forms.Form

    Private Sub ResetScaleOnChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStart.GotFocus
        _isNormalized = False
        _isCalibrated = False
        ' The scale is taken on entry, before any edit, so later span changes convert at the old
        ' ratio. For example, length 200 with start 10 and end 60 gives 200 / 50 = 4. If end
        ' equals start, the Double quotient is infinite or NaN rather than an error.
        _scaleFactor = (Val(TextBox1.Text) / (Val(txtEnd.Text) - Val(txtStart.Text)))

    End Sub

    ''' <summary>
    ''' This does the same reset as the start box, so the scale is fresh whichever range box the
    ''' user enters first.
    ''' </summary>
    Private Sub ResetScaleOnSubmit(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEnd.GotFocus
        _isNormalized = False
        _isCalibrated = False
        _scaleFactor = (Val(TextBox1.Text) / (Val(txtEnd.Text) - Val(txtStart.Text)))

    End Sub

    Private Sub ConvertPixelsToEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' Both focus handlers clear _isNormalized, so this guard only blocks updates after other
        ' code sets it.
        If _isNormalized = True Then
            Exit Sub
        End If

        If VisibleRangeCheck.Checked = True Then

            ' Writing TextBox1 from the start or end handlers raises this event, but those
            ' handlers run only when not calibrated, so this branch stays idle and cannot feed
            ' back into them.
            If _isCalibrated = True Then

                Dim CalcTemp As Single
                ' The end is start plus length ÷ scale. For example, length 300, scale 4 and start
                ' 10 give 10 + 75 = 85.
                CalcTemp = (Val(TextBox1.Text) / _scaleFactor) + Val(txtStart.Text)
                If Me.rbTime.Checked = True Then 'Calc in time
                    txtEnd.Text = Format(CalcTemp, "##0.00")
                    ' Time mode keeps two decimals and caps the end at EncoderState.TimeRangeNs;
                    ' trace mode below truncates and caps at EncoderState.SampleCount.
                    If CDbl(txtEnd.Text) > EncoderState.TimeRangeNs Then
                        txtEnd.Text = CStr(EncoderState.TimeRangeNs)
                    End If
                Else
                    ' Fix truncates toward zero, so trace counts are whole numbers; 85.9 becomes
                    ' 85, which is then capped at SampleCount.
                    txtEnd.Text = CStr(Fix(CalcTemp))
                    If CDbl(txtEnd.Text) > EncoderState.SampleCount Then
                        txtEnd.Text = CStr(EncoderState.SampleCount)
                    End If
                End If

            End If
        End If

    End Sub

    Private Sub ConvertEndToPixels(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtStart.TextChanged
        If _isNormalized = True Then
            Exit Sub
        End If

        If VisibleRangeCheck.Checked = True Then
            If _isCalibrated = False Then

                Dim CalcTemp As Single
                ' The length is scale × span. With scale 4, start 10 and end 85 this is 4 × 75 =
                ' 300, shown as "300" in trace mode or "300.00" otherwise.
                CalcTemp = _scaleFactor * (Val(txtEnd.Text) - Val(txtStart.Text))
                If rbTraces.Checked = True Then 'Calc in traces
                    TextBox1.Text = CStr(Fix(CalcTemp))
                Else
                    TextBox1.Text = Format(CalcTemp, "##0.00")
                End If

            End If
        End If
    End Sub

    Private Sub ConvertRangeToPixels(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEnd.TextChanged
        If _isNormalized = True Then
            Exit Sub
        End If

        If VisibleRangeCheck.Checked = True Then
            If _isCalibrated = False Then

                Dim CalcTemp As Single
                ' This mirrors the start-box handler, so a change to either bound recomputes the
                ' length the same way.
                CalcTemp = _scaleFactor * (Val(txtEnd.Text) - Val(txtStart.Text))
                If rbTraces.Checked = True Then 'Calc in traces
                    TextBox1.Text = CStr(Fix(CalcTemp))
                Else

                    TextBox1.Text = Format(CalcTemp, "##0.00")
                End If

            End If
        End If

    End Sub


    ''' <summary>
    ''' Nothing is stored unless _hasLoadedData is True, but the dialog closes either way.
    ''' </summary>
    Private Sub ApplySettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        If _hasLoadedData = True Then

            ' Color.FromArgb throws ArgumentException if any component is outside 0–255, so every
            ' staged field used as a component here must already lie in that range.
            EncoderState.TraceBackRed = _firstRed
            EncoderState.TraceBackGreen = _firstGreen
            EncoderState.TraceBackBlue = _firstBlue
            EncoderState.Color02 = Color.FromArgb(EncoderState.TraceBackRed, EncoderState.TraceBackGreen, EncoderState.TraceBackBlue)
            EncoderState.Color02 = Color.FromArgb(EncoderState.TraceBackRed, EncoderState.TraceBackGreen, EncoderState.TraceBackBlue)

            EncoderState.AverageLineRed = _secondRed
            EncoderState.AverageLineGreen = _endSample
            EncoderState.AverageLineBlue = _pageIndex
            EncoderState.Color03 = Color.FromArgb(EncoderState.AverageLineRed, EncoderState.AverageLineGreen, EncoderState.AverageLineBlue)
            EncoderState.Color03 = Color.FromArgb(EncoderState.AverageLineRed, EncoderState.AverageLineGreen, EncoderState.AverageLineBlue)

            EncoderState.WiggleBackRed = _widthPixels
            EncoderState.WiggleBackGreen = _heightPixels
            EncoderState.WiggleBackBlue = _offsetX
            EncoderState.Color05 = Color.FromArgb(EncoderState.WiggleBackRed, EncoderState.WiggleBackGreen, EncoderState.WiggleBackBlue)

            EncoderState.WiggleLineRed = _fourthRed
            EncoderState.WiggleLineGreen = _fourthGreen
            EncoderState.WiggleLineBlue = _fourthBlue
            EncoderState.Color06 = Color.FromArgb(EncoderState.WiggleLineRed, EncoderState.WiggleLineGreen, EncoderState.WiggleLineBlue)

            ' The save runs after the four colour groups are stored and before the plot, buffer
            ' and wiggle values below are assigned.
            SaveSettingsFile()

            PlotSettings.PlotWidth = _fifthRed
            PlotSettings.PlotHeight = _fifthGreen
            PlotSettings.GridCount = _fifthBlue
            ' PlotWidth, PlotHeight and GridCount become the red, green and blue of AxisColor, so
            ' each must also be 0–255 or FromArgb throws.
            PlotSettings.AxisColor = Color.FromArgb(PlotSettings.PlotWidth, PlotSettings.PlotHeight, PlotSettings.GridCount)

            EncoderState.Short33 = _cursorStyle
            EncoderState.Short34 = _lineWidth
            EncoderState.Short70 = _sliceStart
            EncoderState.Short71 = _sliceEnd

            SignalBuffers.ChannelCount = _endDepth
            SignalBuffers.IsInverted = _invertColors
            SignalBuffers.IsInverted = _invertColors
            SignalBuffers.PeakIndex = _lineStep
            SignalBuffers.ScaleShift = _startLine
            SignalBuffers.ColorIndex = _endLine
            SignalBuffers.SegmentIndex = _pixelScale

            EncoderState.Short51 = _markerWidth
            EncoderState.AscanVisible = _ascanEnabled
            EncoderState.ScanViewMode = _gridSpacing
            PlotSettings.LeftMargin = _smaValue
            PlotSettings.TopMargin = _labelSpacing
            EncoderState.WiggleFillThreshold = _gstValue
            EncoderState.WiggleFillMode = _chopValue
            EncoderState.WiggleAmplitude = _bscanValue
            EncoderState.WiggleTraceSpacing = _gskipValue
            EncoderState.ReversePolarity = _exportHeight
            EncoderState.Int03 = _exportDpi
            EncoderState.Short75 = _lineBase
            EncoderState.ByteCode03 = _headerFlags
            EncoderState.Long15 = _exportPosition

            ' If no MDI child is active, or the active one is not a MainForm, the TypeOf test
            ' fails and none of the label refresh below runs.
            EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim activeChild As MainForm = DirectCast(EncoderState.ActiveScanForm, MainForm)
                activeChild.lblShowGrid.Text = CStr(_exportWidth)
                activeChild.GstLabel.Text = CStr(EncoderState.HorizontalScaleMode)
                activeChild.lblScansBscanGSkip.Text = CStr(EncoderState.Long15)
                activeChild.lblScansBscan.Text = CStr(EncoderState.Long15)
                activeChild.ProVLabel.Text = CStr(EncoderState.WiggleFillThreshold)
                activeChild.UppdateMarkerInformation()

                ' Whatever was written first, the grid label ends as 1 only when _exportWidth is
                ' 1, and 0 otherwise.
                If _exportWidth = 1 Then
                    activeChild.lblShowGrid.Text = CStr(1)
                Else
                    activeChild.lblShowGrid.Text = CStr(0)
                End If

                activeChild.lblChop.Text = CStr(EncoderState.WiggleFillMode)
                activeChild.lblSma.Text = CStr(PlotSettings.LeftMargin)
                activeChild.lblStart.Text = CStr(_previewWidth)
                activeChild.lblEnd.Text = CStr(_endIndex)
                ' The row and column counts are kept equal to the start and end values just shown
                ' on the child form.
                _rowCount = _previewWidth
                _columnCount = _endIndex
                activeChild.lblRange_start.Text = CStr(_rangeStart)
                activeChild.lblRange_end.Text = CStr(_rangeEnd)
                activeChild.lblRev.Text = CStr(EncoderState.ReversePolarity)
                activeChild.lblWigg.Text = CStr(EncoderState.ScanViewMode)
                activeChild.UppdateLocalSettings()

                If EncoderState.ScanViewMode = 0 Then
                    ' The size is samples × scans; 512 × 100 gives 51200. Without Preserve, ReDim
                    ' discards the old contents and allocates indexes 0 through 51200.
                    Dim percen As Long = EncoderState.SampleCount * EncoderState.Long15
                    ReDim EncoderState.Factors03(percen)
                    activeChild.lblWigg.Text = "Wait..."
                    If EncoderState.AscanVisible = 1 Then
                        activeChild.UppdateAscan()
                    End If
                End If

                ' View mode 1 saves the wiggle settings and changes the view before redrawing, so
                ' the wiggle redraw follows the view change.
                If EncoderState.ScanViewMode = 1 Then
                    activeChild.Save_Wiggle_Settings()
                    activeChild.lblWigg.Text = "Done..."
                    activeChild.ChangeView()
                    activeChild.UppdateWiggle()
                End If

                ' The language reloads only when the chosen file differs, and the MDI parent
                ' switches before the child.
                If StatusMessages.LanguageFile <> _fileName Then
                    StatusMessages.LanguageFile = _fileName
                    StatusMessages.LanguageIndex = _cropTop
                    My.Forms.MDIParent1.ChangeLanguage()
                    activeChild.ChangeLanguage()
                End If
                ' This runs for every view mode, so mode 1 changes the view twice.
                activeChild.ChangeView()
            End If
            ' Clearing the flag makes any later call on this instance do nothing until data is
            ' marked as loaded again.
            _hasLoadedData = False
        End If
        Me.Close()
    End Sub


    Private Sub txtUndoRedo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUndoRedo.TextChanged

    End Sub

    Private Sub rbXLin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbXLin.CheckedChanged

    End Sub

    Private Sub rbAver_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAver.CheckedChanged

    End Sub
End Class
End Namespace
