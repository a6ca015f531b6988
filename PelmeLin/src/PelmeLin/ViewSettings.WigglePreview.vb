' Handles the settings dialog for the wiggle-trace display. The colour buttons store RGB
' components in shared fields and show swatches. ApplyWiggleSettings checks the text fields,
' stores fill mode, threshold, amplitude and spacing, and invalidates the preview; its Paint
' handler redraws the preview from those shared values. The range handlers convert the start and
' end boxes between samples and time, and TextBox1 between a trace count and a distance.
' SaveSettingsFile writes colour entries into binary file number 55 and leaves _cropLeft at 28,
' the value that Colors_Wiggle then starts from.
Imports App

Namespace PelmeLin
Partial Public Class ViewSettings
    Inherits System.Windows.Forms.Form

    Private Sub OnSettingsLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The settings are applied first, then the parent writes its INI file, and the dialog closes
    ''' last.
    ''' </summary>
    Private Sub OnSaveAndCloseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ApplySettings()
        My.Forms.MDIParent1.SaveToINI()
        Me.Close()

    End Sub


    ''' <summary>
    ''' Acts only when the active MDI child is a MainForm. ScanViewMode = 1 redraws the wiggle view;
    ''' ScanViewMode = 0 redraws the A-scan only when AscanVisible = 1.
    ''' </summary>
    Private Sub RefreshActiveMainForm()
        ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If TypeOf (ActiveScanForm) Is MainForm Then
            Dim MF As MainForm = CType(ActiveScanForm, MainForm)
            If ScanViewMode = 0 And AscanVisible = 1 Then
                MF.UppdateAscan()
            End If
            If ScanViewMode = 1 Then
                MF.UppdateWiggle()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lays out 257 four-byte entries at bytes 25 to 1052. Entry n starts at 25 + 4n, so the last
    ''' one starts at 1049. Each entry holds WiggleLineRed, WiggleLineGreen and WiggleLineBlue, then a zero byte. Bytes before
    ''' 25 are never written.
    ''' </summary>
    Private Sub SaveSettingsFile()


        ' File number 55 is shared with Colors_Wiggle. In Binary mode the third argument of
        ' FilePut is a 1-based byte position.
        FileOpen(55, Text57, OpenMode.Binary)

        ' _cropLeft marks the first entry here and is advanced three times below, so it ends at
        ' 28.
        _cropLeft = 25

        Dim bin8Bit As Byte
        Dim counter As Short

        ' Each loop starts one byte later on the same 4-byte stride. Red lands on 25, 29, …, 1049
        ' and green on 26, …, 1050.
        For counter = 25 To 1052 Step 4
            bin8Bit = WiggleLineRed
            FilePut(55, bin8Bit, counter)
        Next
        For counter = 26 To 1052 Step 4
            bin8Bit = WiggleLineGreen
            FilePut(55, bin8Bit, counter)
        Next
        For counter = 27 To 1052 Step 4
            bin8Bit = WiggleLineBlue
            FilePut(55, bin8Bit, counter)
        Next

        ' The fourth byte of every entry, from 28 to 1052, is zeroed.
        For counter = 28 To 1052 Step 4
            bin8Bit = 0
            FilePut(55, bin8Bit, counter)
        Next

        ' The first entry is written after the loops, so WiggleBackRed to WiggleBackBlue replace the line colour in
        ' that entry only.
        bin8Bit = WiggleBackRed
        FilePut(55, bin8Bit, _cropLeft)
        _cropLeft = _cropLeft + 1
        bin8Bit = WiggleBackGreen
        FilePut(55, bin8Bit, _cropLeft)
        _cropLeft = _cropLeft + 1
        bin8Bit = WiggleBackBlue
        FilePut(55, bin8Bit, _cropLeft)
        _cropLeft = _cropLeft + 1

        ' After the file is closed, _cropLeft is left at 28.
        FileClose(55)

    End Sub

    ''' <summary>
    ''' Writes the three PaletteCodec bytes on a 4-byte stride through file number 55, so that file
    ''' must be open when this runs. Start positions come from _cropLeft, and no byte is written
    ''' past 1049.
    ''' </summary>
    Public Sub Colors_Wiggle()
        Dim counter As Short
        Dim bin8Bit As Byte


        ' With _cropLeft = 25 the three loops end at 1049, 1046 and 1047. With _cropLeft = 28 they
        ' start at 28, 29 and 30.
        For counter = _cropLeft To 1049 Step 4
            bin8Bit = PaletteCodec.PrimaryTarget
            FilePut(55, bin8Bit, counter)
        Next

        For counter = _cropLeft + 1 To 1049 Step 4
            bin8Bit = PaletteCodec.SecondaryTarget
            FilePut(55, bin8Bit, counter)
        Next
        For counter = _cropLeft + 2 To 1049 Step 4
            bin8Bit = PaletteCodec.TertiaryTarget
            FilePut(55, bin8Bit, counter)
        Next


    End Sub


    Private Sub ScaleRangeFromTime(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTime.CheckedChanged

        ' Any conversion error jumps to WW and leaves both boxes as they were, for example with
        ' non-numeric text or a value too large for Integer.
        On Error GoTo WW
        If rbTime.Checked = True Then
            Dim F1 As Integer
            Dim F2 As Integer
            ' CInt rounds to the nearest whole number, so "12.7" is read as sample 13.
            F1 = CInt(txtStart.Text)
            F2 = CInt(txtEnd.Text)
            Dim F1A As Single
            Dim F2A As Single

            ' Converts samples to time. With TimeRangeNs = 50 and SampleCount = 512, sample 256 becomes
            ' 25.
            F1A = F1 * TimeRangeNs / Globals.SampleCount
            F2A = F2 * TimeRangeNs / Globals.SampleCount

            Me.txtStart.Text = Format(F1A, StringTable.DecodeString(20970))
            Me.txtEnd.Text = Format(F2A, StringTable.DecodeString(20970))

        End If
WW:
    End Sub


    Private Sub ScaleRangeFromSamples(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSamp.CheckedChanged

        On Error GoTo WW

        If rbSamp.Checked = True Then
            Dim F1 As Single
            Dim F2 As Single
            Dim F1A As Single
            Dim F2A As Single

            ' The reverse of ScaleRangeFromTime. With TimeRangeNs = 50 and SampleCount = 512, a
            ' time of 10 becomes 102.4, which CInt rounds to 102.
            F1 = CSng(txtStart.Text)
            F2 = CSng(txtEnd.Text)

            F1A = CInt(F1 * Globals.SampleCount / TimeRangeNs)
            F2A = CInt(F2 * Globals.SampleCount / TimeRangeNs)
            ' F1A already holds a whole number after CInt, so the boxes show integer sample
            ' indices.
            txtStart.Text = Fix(F1A)
            txtEnd.Text = Fix(F2A)
        End If
WW:
    End Sub


    Private Sub OnTracesChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTraces.CheckedChanged
        If rbTraces.Checked = True Then
            Label10.Text = _notesText
            Me.TextBox1.Text = Me.txtScansBscan.Text
        End If
    End Sub


    Private Sub OnDistanceChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDist.CheckedChanged
        If rbDist.Checked = True Then
            Me.Label10.Text = _titleText
            ' Converts the trace count to a distance by dividing it by the number shown in lblScM.
            ' For example, 500 traces with a label of 50 gives 10.
            Dim VV As Single = Me.txtScansBscan.Text / Val(lblScM.Text)
            Me.TextBox1.Text = Format(VV, StringTable.DecodeString(20970))
        End If
    End Sub

    Private Sub _previewBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _previewBox.Click

    End Sub

    Private Sub DrawWaveformPreview(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _previewBox.Paint
        Dim g As Graphics = e.Graphics
        ' Any drawing error jumps to eeww, so the pen and brush are still disposed.
        On Error GoTo eeww
        ' WiggleFillMode = 0 draws the line only. 1 fills the part above the threshold, and 2 fills the
        ' part below its negative.
        If cmbChop.Text = _dateText Then
            WiggleFillMode = 0
        End If
        If cmbChop.Text = _unitLabel Then
            WiggleFillMode = 1
        End If
        If cmbChop.Text = _depthLabel Then
            WiggleFillMode = 2
        End If
        Color06 = Color.FromArgb(WiggleLineRed, WiggleLineGreen, WiggleLineBlue)

        Color05 = Color.FromArgb(WiggleBackRed, WiggleBackGreen, WiggleBackBlue)
        Me._previewBox.BackColor = Color05
        Dim i As Int16
        Dim p1, p2 As Integer
        ' Amplitudes in ±32767 map to ±wdc about the centre. With a width of 200, wdc is 100, and
        ' an amplitude of 32767 lands at x = 200.
        Dim wdc As Single = Me._previewBox.Width / 2
        Dim FReconFactor As Single = wdc / 32767
        ' The 512 samples run down the full height, and sample i sits at y = HFK * i.
        Dim HFK As Single = Me._previewBox.Height / 512
        Dim pnWiggleLine As New Pen(Color06, 1)
        Dim myBrush As New SolidBrush(Color06)
        Dim curvePoints(511) As Point
        ' curvePoints(0) is overwritten at i = 0 when a fill mode is set, and the polygon is only
        ' drawn in those modes.
        curvePoints(0) = New Point(wdc, 0)
        Dim iCounter As Int16 = 0
        Dim ptsx As Single
        ' _pickedPoints is cleared on every paint so that points from earlier repaints do not
        ' build up.
        _pickedPoints.Clear()

        ' The threshold is WiggleFillThreshold percent below full scale. WiggleFillThreshold = 20 gives 26213.6.
        Dim MAt As Single = 32767 * (100 - WiggleFillThreshold) / 100
        For i = 0 To 511
            ' p1 and p2 are Integer, so the Single results are rounded to whole pixels.
            p1 = wdc + _amplitudeValues(i) * FReconFactor
            p2 = HFK * i
            ' In fill mode 1 each polygon point sits on the threshold line unless the sample goes
            ' past it. With width 200 and WiggleFillThreshold = 20, the line is at 100 + 26213.6 *
            ' 100 / 32767 = 180.
            If WiggleFillMode = 1 Then
                ptsx = wdc + MAt * FReconFactor
                curvePoints(iCounter) = New Point(ptsx, p2)
                If _amplitudeValues(i) > MAt Then
                    curvePoints(iCounter) = New Point(p1, p2)
                End If


            End If
            ' This mirrors mode 1 on the negative side. With the same numbers, the line is at x =
            ' 20 and only samples below -26213.6 move the point.
            If WiggleFillMode = 2 Then
                ptsx = wdc + MAt * -1 * FReconFactor
                curvePoints(iCounter) = New Point(ptsx, p2)
                If _amplitudeValues(i) < -MAt Then
                    curvePoints(iCounter) = New Point(p1, p2)
                End If
            End If
            _pickedPoints.Add(New Point(p1, p2))
            iCounter = iCounter + 1

        Next

        ' _offset is passed as the curve tension. The fill is painted after the curve, so it
        ' covers the line wherever the two overlap.
        g.DrawCurve(pnWiggleLine, _pickedPoints.ToArray(), _offset)
        If WiggleFillMode > 0 Then
            g.FillPolygon(myBrush, curvePoints, System.Drawing.Drawing2D.FillMode.Alternate)
        End If


eeww:
        ' VB locals start as Nothing, so these checks also hold when an error jumps here before
        ' the pen or brush is created.
        If pnWiggleLine IsNot Nothing Then pnWiggleLine.Dispose()
        If myBrush IsNot Nothing Then myBrush.Dispose()
        g = Nothing
    End Sub

    Private Sub PickWBColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackWiggColor.Click
        ' Only the RGB components are kept, and the swatch shows the colour at once. The preview
        ' picks up the new colour on its next paint.
        If ColorSelector.ShowDialog() = Windows.Forms.DialogResult.OK Then
            WiggleBackRed = ColorSelector.Color.R
            WiggleBackGreen = ColorSelector.Color.G
            WiggleBackBlue = ColorSelector.Color.B
            Dim ColorW As Color = Color.FromArgb(WiggleBackRed, WiggleBackGreen, WiggleBackBlue)
            pbW_b.BackColor = ColorW
        End If

    End Sub

    Private Sub btnView1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView1.CheckedChanged


    End Sub



    Private Sub PickWLineColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWl.Click

        If ColorSelector.ShowDialog() = Windows.Forms.DialogResult.OK Then
            WiggleLineRed = ColorSelector.Color.R
            WiggleLineGreen = ColorSelector.Color.G
            WiggleLineBlue = ColorSelector.Color.B
            Dim ColorW As Color = Color.FromArgb(WiggleLineRed, WiggleLineGreen, WiggleLineBlue)
            pbW_l.BackColor = ColorW
        End If
    End Sub

    Private Sub cmbChop_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbChop.SelectedIndexChanged

    End Sub

    Private Sub ApplyWiggleSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If cmbChop.Text = _dateText Then
            WiggleFillMode = 0
        End If
        If cmbChop.Text = _unitLabel Then
            WiggleFillMode = 1
        End If
        If cmbChop.Text = _depthLabel Then
            WiggleFillMode = 2
        End If
        Dim dva As String
        dva = txtPr.Text
        ' Each field is checked and stored in turn, and a failure exits at once. A bad amplitude
        ' therefore leaves the new threshold stored, but spacing unchanged and no redraw.
        If IsNumeric(dva) = False Then
            StatusMessages.StatusText = StringTable.DecodeString(76437)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2) : Exit Sub
        End If
        ' Out-of-range values are rewritten in the box itself. For example, 150 becomes 100 and -5
        ' becomes 0.
        If CDbl(txtPr.Text) < 0 Then
            txtPr.Text = 0
        End If
        If CDbl(txtPr.Text) > 100 Then
            txtPr.Text = 100
        End If

        ' Val reads the clamped text, and CShort rounds it, so 12.6 is stored as 13.
        WiggleFillThreshold = CShort(Val(txtPr.Text))

        dva = txtW_Ampl.Text
        If IsNumeric(dva) = False Then
            StatusMessages.StatusText = StringTable.DecodeString(76407)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2) : Exit Sub
        End If
        WiggleAmplitude = CShort(txtW_Ampl.Text)
        dva = txtW_Separation.Text
        If IsNumeric(dva) = False Then
            StatusMessages.StatusText = StringTable.DecodeString(76422)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2) : Exit Sub
        End If
        WiggleTraceSpacing = CShort(txtW_Separation.Text)


        ' Invalidating the preview triggers DrawWaveformPreview with the values just stored.
        _previewBox.Invalidate()


    End Sub

    Private Sub PickMarkerColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MarkerColorButton.Click
        If ColorSelector.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The R, G and B components are kept in these three PlotSettings fields and combined
            ' into AxisColor.
            PlotSettings.PlotWidth = ColorSelector.Color.R
            PlotSettings.PlotHeight = ColorSelector.Color.G
            PlotSettings.GridCount = ColorSelector.Color.B
            PlotSettings.AxisColor = Color.FromArgb(PlotSettings.PlotWidth, PlotSettings.PlotHeight, PlotSettings.GridCount)
            pbMarker_color.BackColor = PlotSettings.AxisColor
        End If
    End Sub

    Private Sub PickLineColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLine.Click
        If ColorSelector.ShowDialog() = Windows.Forms.DialogResult.OK Then
            AverageLineRed = ColorSelector.Color.R
            AverageLineGreen = ColorSelector.Color.G
            AverageLineBlue = ColorSelector.Color.B
            Dim ColorAvrageL As Color = Color.FromArgb(AverageLineRed, AverageLineGreen, AverageLineBlue)
            pbLine.BackColor = ColorAvrageL
        End If
    End Sub

    Private Sub PickBackgroundColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraceBackColor.Click
        If ColorSelector.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TraceBackRed = ColorSelector.Color.R
            TraceBackGreen = ColorSelector.Color.G
            TraceBackBlue = ColorSelector.Color.B
            Dim ColorBackGroundC As Color = Color.FromArgb(TraceBackRed, TraceBackGreen, TraceBackBlue)
            BackgroundColorBox.BackColor = ColorBackGroundC
        End If
    End Sub

    Private Sub RadioScaleA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioScaleA.CheckedChanged

    End Sub

    Private Sub RadioScaleA_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioScaleA.DragLeave

    End Sub

    Private Sub UpdateRangeFields(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' This sets _isNormalized, which ComputeScaleFactor clears again. The selected mode's
        ' boxes are reset to the full range.
        _isNormalized = True
        If rbTime.Checked = True Then
            txtStart.Text = 0
            txtEnd.Text = TimeRangeNs
        End If
        If rbSamp.Checked = True Then
            txtStart.Text = 0
            txtEnd.Text = Globals.SampleCount
        End If
        If rbTraces.Checked = True Then
            TextBox1.Text = _fileOffset
        End If
        If rbDist.Checked = True Then
            ' Uses the same division as OnDistanceChecked, but on _fileOffset and with a different
            ' format. For example, 1000 with a label of 50 gives 20.
            Dim VV As Single = _fileOffset / Val(lblScM.Text)
            TextBox1.Text = Format(VV, StringTable.DecodeString(18673))

        End If

    End Sub

    Private Sub MarkMainFormDirty(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If TypeOf (ActiveScanForm) Is MainForm Then
            Dim MF As MainForm = CType(ActiveScanForm, MainForm)


            ' Nothing changes unless the active MDI child is a MainForm.
            _hasLoadedData = True
            ApplySettings()

        End If

    End Sub


    Private Sub btnView2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView2.CheckedChanged

    End Sub

    Private Sub btnView4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView4.CheckedChanged

    End Sub

    Private Sub btnView3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView3.CheckedChanged

    End Sub

    Private Sub rbPeakH_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPeakH.CheckedChanged

    End Sub

    Private Sub ShowGridCheck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowGridCheck.CheckedChanged

    End Sub

    Private Sub ComputeScaleFactor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        _isNormalized = False
        _isCalibrated = True
        ' Gives the TextBox1 value per unit of range. For example, 20 over 0 to 512 gives
        ' 0.0390625. Val returns Double, so equal start and end give an infinite or NaN factor
        ' rather than an exception.
        _scaleFactor = Val(TextBox1.Text) / (Val(txtEnd.Text) - Val(txtStart.Text))
    End Sub

End Class
End Namespace
