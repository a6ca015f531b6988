' Reads the report options from this form, checks the divisor typed in TextBox1, and stores the
' results in RuntimeOptions, AppState and App.Globals before calling StartReport. ProgressBar
' first counts setup steps 1 to 8, then counts traces in a coordinate loop. When XY output is
' requested, LoadBinaryData runs first. The loop then turns each trace's PowerValues/PowerSamples
' pair into northing and easting, which are stored in BaseValues and OffsetValues.
Imports GpsToolkit

Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Three early exits each hide the progress bar and skip StartReport: a divisor of zero or
    ''' less, a divisor that is not numeric, or Cancel on the short-range prompt.
    ''' </summary>
    Private Sub GenerateReportClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreateR1.Click
        Dim Nr As Int64
        Dim sX As String
        Dim i As Integer
        Dim strP As String
        Dim sYYY As String

        ' A value of 1 or less is replaced by the file's dielectric before it is stored as Damping.
        If (TextBox4.Text <= 1) Then TextBox4.Text = App.Globals.TraceCount
        ' The comparison above converts the text to a number, so text that is not numeric throws
        ' before Damping is set.
        Dim Vv As String = TextBox4.Text
        RuntimeOptions.Damping = Vv
        ProgressBar.Visible = True
        ' The later step values go up to 8 against this Maximum, so a TotalTraceCount below 8
        ' makes those assignments throw ArgumentOutOfRangeException.
        ProgressBar.Maximum = App.Globals.TotalTraceCount
        ProgressBar.Value = 0

        RuntimeOptions.Muted = False
        ProgressBar.Value = 1
        ' The two checks split the failure cases. A numeric value of zero or less keeps its text
        ' and gets focus. A value that is not numeric is cleared and message 10046 is shown.
        If Option2Radio.Checked = True Then
            If IsNumeric(TextBox1.Text) AndAlso CSng(TextBox1.Text) <= 0 Then
                TextBox1.BackColor = Color.Red
                TextBox1.Focus()
                ProgressBar.Visible = False
                Exit Sub
            End If
            sX = TextBox1.Text
            If IsNumeric(sX) = False Then
                TextBox1.BackColor = Color.Red
                TextBox1.Text = ""
                StatusMessages.StatusText = StringTable.GetString2(10046)
                StatusMessages.Show2()
                Dim Rmsg = MsgBox(StatusMessages.Value2)
                ProgressBar.Visible = False
                Exit Sub
            Else
                RuntimeOptions.MinimumSpanDivisor = TextBox1.Text
            End If
            RuntimeOptions.MinimumSpanDivisor = TextBox1.Text
            ProgressBar.Value = 2
            ' Decay here is the divisor scaled by DistanceFactor, for example divisor 5 and
            ' DistanceFactor 0.02 give Decay 0.1.
            If RadioButton2.Checked Then
                RuntimeOptions.Paused = True
                RuntimeOptions.Armed = True
                RuntimeOptions.Decay = RuntimeOptions.MinimumSpanDivisor * App.Globals.DistanceFactor

                ' Val reads the leading number and gives 0 for text with none. Fix then drops the
                ' fraction toward zero, so "12.7" becomes 12.
                AppState.RangeStart = Fix(Val(txtF.Text))
                AppState.RangeEnd = Fix(Val(txtTo.Text))


                ' The range is clamped to 0 and TotalTraceCount only for this option. The other
                ' options store the typed values unchanged.
                If AppState.RangeStart < 0 Then AppState.RangeStart = 0
                If AppState.RangeEnd > App.Globals.TotalTraceCount Then
                    AppState.RangeEnd = App.Globals.TotalTraceCount
                End If


            End If
            ' The divisor is raised to at least 1 and written back to the box, so "0.5" becomes 1.
            ' Decay then equals the divisor.
            If RadioButton1.Checked Then
                If Val(TextBox1.Text) < 1 Then TextBox1.Text = 1
                RuntimeOptions.MinimumSpanDivisor = TextBox1.Text
                RuntimeOptions.Looping = True
                RuntimeOptions.Armed = False
                RuntimeOptions.Decay = RuntimeOptions.MinimumSpanDivisor
                AppState.RangeStart = Fix(Val(txtF.Text))
                AppState.RangeEnd = Fix(Val(txtTo.Text))
            End If
        End If

        ProgressBar.Value = 3
        ' This option runs after the others and overrides them: Muted is set, and divisor and
        ' Decay become 1. When none of the three options applies, RangeStart and RangeEnd keep
        ' their earlier values.
        If FirstOptionRadio.Checked = True Then
            RuntimeOptions.Muted = True
            RuntimeOptions.MinimumSpanDivisor = 1
            RuntimeOptions.Decay = 1
            AppState.RangeStart = Fix(Val(txtF.Text))
            AppState.RangeEnd = Fix(Val(txtTo.Text))
        End If
        ' The division is floating point. With range 100 to 104 and divisor 2, 4 / 2 = 2 triggers
        ' the OK/Cancel prompt. A range of 5 gives 2.5, which does not.
        Nr = AppState.RangeEnd - AppState.RangeStart         'Number of records
        If Nr / RuntimeOptions.MinimumSpanDivisor <= 2 Then
            Dim qtl As String = StringTable.GetString2(15486)
            If MsgBox(qtl, vbOKCancel, StringTable.GetString2(15571)) = MsgBoxResult.Cancel Then
                ProgressBar.Visible = False
                Exit Sub
            End If
        End If

        ProgressBar.Value = 4
        ' Blank limit boxes get 0.5 and 0.1, which are written back into the boxes before being
        ' stored.
        If CmmCheckBox.Checked Then
            If txtMaxC.Text = "" Then txtMaxC.Text = 0.5
            App.Globals.MaxCmm = txtMaxC.Text
            If txtMinC.Text = "" Then txtMinC.Text = 0.1
            App.Globals.MinCmm = txtMinC.Text
            App.Globals.CmmEnabled = 1
        Else
            App.Globals.CmmEnabled = 0
        End If

        ' Only these two combo entries set ReportFormat. Any other text leaves the previous value.
        If SfasCombo.Text = StringTable.GetString2(15173) Then
            App.Globals.ReportFormat = 0
            ProgressBar.Value = 5
        End If
        If SfasCombo.Text = StringTable.GetString2(15182) Then
            App.Globals.ReportFormat = 1
            ProgressBar.Value = 5
        End If

        App.Globals.Flag37 = True
        sYYY = TargetDirectory.Text
        If XYCheck.Checked Then
            ' Without extended fields, XY output is unchecked here. The ReportIncludeXY flag set further
            ' down then records 0 for it.
            If AppSettings3.HasExtendedFields = False Then
                StatusMessages.StatusText = StringTable.GetString2(14243)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                MsgBox(StatusMessages.SelectedFolderDescription)
                XYCheck.Checked = False
            End If
        End If

        ProgressBar.Value = 6
        strP = TextBox1.Text
        If strP.Contains(StringTable.GetString2(6080)) Then
            strP.Replace(StringTable.GetString2(6080), StringTable.GetString2(4852))
        End If

        ' Each check box becomes a 1/0 flag. XYCheck is read after it may have been unchecked
        ' above.
        If VelocityCheck.Checked = True Then App.Globals.Short82 = 1 Else App.Globals.Short82 = 0
        If AmplitudeCheck.Checked = True Then App.Globals.ReportIncludeAmplitude = 1 Else App.Globals.ReportIncludeAmplitude = 0
        If TwtCheck.Checked = True Then App.Globals.ReportIncludeTravelTime = 1 Else App.Globals.ReportIncludeTravelTime = 0
        If chDepth.Checked Then App.Globals.ReportIncludeDepth = 1 Else App.Globals.ReportIncludeDepth = 0
        If chThick.Checked = True Then App.Globals.ReportIncludeThickness = 1 Else App.Globals.ReportIncludeThickness = 0
        If chTdif.Checked = True Then App.Globals.ReportIncludeTimeInterval = 1 Else App.Globals.ReportIncludeTimeInterval = 0
        If chMax.Checked Then App.Globals.ReportIncludeMinMax = 1 Else App.Globals.ReportIncludeMinMax = 0
        If LatLonCheck.Checked = True Then App.Globals.ReportIncludeLatLon = 1 Else App.Globals.ReportIncludeLatLon = 0
        If XYCheck.Checked = True Then App.Globals.ReportIncludeXY = 1 Else App.Globals.ReportIncludeXY = 0
        If TransCheck.Checked = True Then App.Globals.Short92 = 1 Else App.Globals.Short92 = 0
        If chDist.Checked = True Then App.Globals.ReportIncludeDistance = 1 Else App.Globals.ReportIncludeDistance = 0
        ProgressBar.Value = 7
        ' LoadBinaryData runs before the conversion loop reads PowerValues and PowerSamples.
        If XYCheck.Checked Or LatLonCheck.Checked Then
            LoadBinaryData()
        End If
        If XYCheck.Checked Then
            AppSettings2.TrackName = cbWidth.Text
            ProgressBar.Value = 8
            App.Globals.ReportIncludeXY = 1
            ' ReDim without Preserve discards results from an earlier run, so entries the loop
            ' skips are left at their default values.
            ReDim AppSettings3.BaseValues(0)
            ReDim AppSettings3.OffsetValues(0)


            ' The pair 4326/3031 uses datum parameters with ToUTM. Every other pair loads two grid
            ' parameter sets, including 4124/3021, which the loop converts through
            ' ConvertCoordinates instead.
            If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
                _gpsProjection = New GpsToolkit.GpsProjection
                _datumParameters = New GpsToolkit.GpsDatumParameters()
                _datumParameters.LoadFromId(4326)
            Else
                _gpsProjection = New GpsToolkit.GpsProjection
                _gridParameters = New GpsToolkit.GpsGridParameters()
                _secondGridParameters = New GpsToolkit.GpsGridParameters()
                _gridParameters.LoadFromId(AppSettings3.DataIndexValue)
                _secondGridParameters.LoadFromId(AppSettings3.SampleCount)
            End If


            ' These are the Decay rules from the option blocks above. When Muted is set, Decay
            ' stays 1.
            If RuntimeOptions.Muted = False Then
                If RuntimeOptions.Looping Then
                    RuntimeOptions.Decay = RuntimeOptions.MinimumSpanDivisor
                End If
                If RuntimeOptions.Paused Then
                    If RuntimeOptions.Armed Then
                        RuntimeOptions.Decay = RuntimeOptions.MinimumSpanDivisor * App.Globals.DistanceFactor
                    End If
                End If
            End If

            ' The bar switches from step marker to trace counter, running 0 up to TotalTraceCount
            ' - 1.
            ProgressBar.Maximum = App.Globals.TotalTraceCount
            ProgressBar.Minimum = 0
            ProgressBar.Value = 0
            ProgressBar.Visible = True
            ' ReDim Preserve on arrays just shrunk to one element gives upper bound TotalTraceCount,
            ' so TotalTraceCount + 1 slots. The loop fills only 0 to TotalTraceCount - 1, and the last
            ' slot keeps its default.
            ReDim Preserve AppSettings3.BaseValues(App.Globals.TotalTraceCount)
            ReDim Preserve AppSettings3.OffsetValues(App.Globals.TotalTraceCount)
            ProgressBar.Value = 0

            For i = 0 To App.Globals.TotalTraceCount - 1
                ProgressBar.Value = i
                ' A trace is converted only when both ids are nonzero. Otherwise its BaseValues
                ' and OffsetValues entries stay at their defaults.
                If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                    If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
                        _gpsProjection.Latitude = AppSettings3.PowerValues(i)
                        _gpsProjection.Longitude = AppSettings3.PowerSamples(i)

                        _gpsProjection.ToUTM(_datumParameters)
                        Northing = _gpsProjection.Northing
                        Easting = _gpsProjection.Easting
                    Else
                        ' This pair goes through the form's Latitude and Longitude fields and
                        ' ConvertCoordinates. The loop then reads Northing and Easting as its
                        ' result.
                        If AppSettings3.DataIndexValue = 4124 And AppSettings3.SampleCount = 3021 Then

                            Latitude = AppSettings3.PowerValues(i)
                            Longitude = AppSettings3.PowerSamples(i)
                            ConvertCoordinates()

                        Else
                            _gpsProjection.Latitude = AppSettings3.PowerValues(i)
                            _gpsProjection.Longitude = AppSettings3.PowerSamples(i)
                            _gpsProjection.TransformGrid(_gridParameters, _secondGridParameters)

                            Northing = _gpsProjection.Northing
                            Easting = _gpsProjection.Easting
                        End If
                    End If

                    ' cmbDec.Text is compared as a number to choose the precision. Choice 0
                    ' truncates, so 6543210.87 becomes 6543210. Choices 1 to 4 each use their own
                    ' format string. Any other value leaves the entry unchanged.
                    If cmbDec.Text = 0 Then
                        AppSettings3.BaseValues(i) = Fix(Northing)
                        AppSettings3.OffsetValues(i) = Fix(Easting)
                    End If
                    If cmbDec.Text = 1 Then
                        AppSettings3.BaseValues(i) = Format(Northing, StringTable.GetString2(15813))
                        AppSettings3.OffsetValues(i) = Format(Easting, StringTable.GetString2(15813))
                    End If
                    If cmbDec.Text = 2 Then
                        AppSettings3.BaseValues(i) = Format(Northing, StringTable.GetString2(15822))
                        AppSettings3.OffsetValues(i) = Format(Easting, StringTable.GetString2(15822))
                    End If
                    If cmbDec.Text = 3 Then
                        AppSettings3.BaseValues(i) = Format(Northing, StringTable.GetString2(15833))
                        AppSettings3.OffsetValues(i) = Format(Easting, StringTable.GetString2(15833))
                    End If
                    If cmbDec.Text = 4 Then
                        AppSettings3.BaseValues(i) = Format(Northing, StringTable.GetString2(15846))
                        AppSettings3.OffsetValues(i) = Format(Easting, StringTable.GetString2(15846))
                    End If
                End If
            Next
        End If
        ' Every path that did not exit early reaches StartReport with all globals and coordinate
        ' arrays already set.
        ProgressBar.Visible = True
        StartReport()

    End Sub
End Class
End Namespace
