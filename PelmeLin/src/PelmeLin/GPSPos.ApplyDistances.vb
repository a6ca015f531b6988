' Recomputes the distance covered by a loaded scan from its per-trace coordinates. It then pushes
' the resulting scans-per-distance scale and the dialog's choices onto the active MainForm. A
' click on Apply first checks that the panel has GPS, then BeginApply disables both buttons and
' runs RecalculateGpsDistances, which re-enables them on its early exits, at its normal end and in
' its error handler. State is shared through App.AppSettings3, App.Globals and labels on the
' MainForm. DistanceModeChanged keeps ModeCode in step with the combo, so the loop knows whether
' to sum projected grid distances or GpsUtilities distances.
Namespace PelmeLin
Partial Public Class GPSPos
    Inherits System.Windows.Forms.Form

    Private Sub RecalculateGpsDistances()
        Dim r As Boolean, f As Long, f2 As Long, FN As Integer
        Dim D1 As Double, D2 As Double
        FN = FreeFile()

        ' Through the grid loads below, any runtime error is swallowed and execution continues with the next
        ' statement, so a failed conversion or call leaves earlier values in place.
        On Error Resume Next
        Dim Dist As Single = 0
        ' Fresh projection and grid objects are built on every run, loaded from the ids held in
        ' DataIndexValue and SampleCount, which later checks require to be nonzero.
        _projection = New GpsToolkit.GpsProjection
        _gridParameters = New GpsToolkit.GpsGridParameters
        _secondGridParameters = New GpsToolkit.GpsGridParameters
        Dim GPSU As New GpsToolkit.GpsUtilities
        GPSU.RegistrationCode = "YOUR-REGISTRATION-CODE"
        _gridParameters.LoadFromId(App.AppSettings3.DataIndexValue)
        _secondGridParameters.LoadFromId(App.AppSettings3.SampleCount)
        ' Past them, an error stops the Apply and is shown, instead of pushing stale values on.
        On Error GoTo ApplyFailed
        ' ScaleFactor is the accumulator for the summed distance; resetting it keeps a repeated
        ' Apply from adding onto the previous total.
        App.AppSettings3.ScaleFactor = 0
        Dim D3 As Double, D4 As Double
        Dim WF As MainForm
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            WF = CType(App.Globals.ActiveScanForm, MainForm)
            ' With a zero minimum, FindMin_stepDist is tried first, and if the marker label still
            ' reads 0 the run stops here with both buttons re-enabled.
            If CDbl(lblMinV.Text) = 0 Then
                WF.FindMin_stepDist()
                If (CDbl(WF.lblDrawGPS_Markers.Text) = 0) Then Apply.Enabled = True : OK_Button.Enabled = True : Exit Sub
            End If
            ' Each StatusText and Show2 pair produces a Value2, which is copied into its own field
            ' before the next pair overwrites it.
            App.StatusMessages.StatusText = "Found setings"
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = "Latitude0"
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = " Longitude = "
            App.StatusMessages.Show2()
            App.StatusMessages.Code = App.StatusMessages.Value2
            ' Checked gives 0 and unchecked gives 1, written to LeftMargin, StatusCode and lblSma;
            ' the same mapping is repeated further down.
            If UseSmaCheckBox.Checked = True Then
                App.PlotSettings.LeftMargin = 0
                WF.lblSma.Text = CStr(0)
                App.AppSettings3.StatusCode = 0
            Else
                App.PlotSettings.LeftMargin = 1
                App.AppSettings3.StatusCode = 1
                WF.lblSma.Text = CStr(1)
            End If
        End If
        ' Without the grid option, ModeCode is forced to 1 and the combo text is replaced by the
        ' status message result.
        If IncludeGridCheckBox.Checked = False Then
            App.StatusMessages.StatusText = "NO"
            App.StatusMessages.Show2()
            cmbDMode.Text = App.StatusMessages.Value2
            App.AppSettings3.ChannelMode = 0 : App.AppSettings3.ModeCode = 1
        End If
        ' If either grid id is 0, the grid option is switched off and both modes are reset to 0,
        ' whatever the user chose.
        If App.AppSettings3.SampleCount = 0 Or App.AppSettings3.DataIndexValue = 0 Then IncludeGridCheckBox.Checked = False : App.AppSettings3.ChannelMode = 0 : App.AppSettings3.ModeCode = 0
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            WF = CType(App.Globals.ActiveScanForm, MainForm)
            If UpDirectionRadio.Checked = True Then
                App.AppSettings3.Range = 0
            Else
                App.AppSettings3.Range = 1
            End If
            WF.lblUpD.Text = CStr(App.AppSettings3.Range)
            App.Globals.WorkFilePath = WF.lblTempF.Text
            If IncludeGridCheckBox.Checked = False Then App.AppSettings3.ChannelMode = 0 Else App.AppSettings3.ChannelMode = 1
            If UseSmaCheckBox.Checked = True Then
                App.PlotSettings.LeftMargin = 0
                WF.lblSma.Text = CStr(0)
                App.AppSettings3.StatusCode = 0
            Else
                App.PlotSettings.LeftMargin = 1
                App.AppSettings3.StatusCode = 1
                WF.lblSma.Text = CStr(1)
            End If

            If UseGpsCheckBox.Checked = True Then App.AppSettings3.IsLogging = True : WF.lblSt.Text = SS(MY_Strings(142)) Else App.AppSettings3.IsLogging = False : WF.lblSt.Text = SS(MY_Strings(30))
            ' Only the first two combo items map to a ModeCode (1 and 2); any other text leaves
            ' the earlier value in place.
            If cmbDMode.Text = cmbDMode.Items(0) Then App.AppSettings3.ModeCode = 1
            If cmbDMode.Text = cmbDMode.Items(1) Then App.AppSettings3.ModeCode = 2
            WF.lblDMo.Text = CStr(App.AppSettings3.ModeCode)
            WF.lblNgr.Text = CStr(App.AppSettings3.ChannelMode)
            If App.Globals.Flag07 = True Then
                ' Mode 2 requires both grid ids to be set, otherwise a message is shown and the
                ' run ends with the buttons usable again.
                If App.AppSettings3.ModeCode = 2 Then
                    If App.AppSettings3.DataIndexValue = 0 Then
                        App.StatusMessages.StatusText = "Not Left GPS in Map"
                        App.StatusMessages.Show2()
                        MsgBox(App.StatusMessages.Value2)
                        Apply.Enabled = True : OK_Button.Enabled = True : Exit Sub
                    End If
                    If App.AppSettings3.SampleCount = 0 Then
                        App.StatusMessages.StatusText = "Not Right GPS in Map"
                        App.StatusMessages.Show2()
                        MsgBox(App.StatusMessages.Value2)
                        Apply.Enabled = True : OK_Button.Enabled = True : Exit Sub
                    End If
                End If

                LoadBinaryData()
                ProgressBar.Maximum = App.Globals.TotalTraceCount : ProgressBar.Minimum = 0 : ProgressBar.Value = 0 : ProgressBar.Visible = True
                Dim Rg As Double = 6371
                ' Distances are summed only when ChannelMode is 1 (grid box checked); otherwise
                ' ScaleFactor stays 0 and the fallbacks below decide ScansPerMeter.
                If App.AppSettings3.ChannelMode = 1 Then
                    ' Each step pairs trace f with f+1, and the loop stops early once f+1 would
                    ' pass one below the upper bound of PowerValues.
                    For f = 1 To App.Globals.TotalTraceCount - 2
                        ProgressBar.Value = CInt(f) : f2 = f + 1 : If f2 > UBound(App.AppSettings3.PowerValues) - 1 Then Exit For
                        ' Format then CDbl rounds each coordinate to six decimals, e.g. 12.3456789
                        ' becomes 12.345679.
                        _semiMajorAxis = CDbl(Format(App.AppSettings3.PowerValues(CInt(f)), "0.000000")) : _falseEasting = CDbl(Format(App.AppSettings3.PowerSamples(CInt(f)), "0.000000"))
                        _endLatitude = CDbl(Format(App.AppSettings3.PowerValues(CInt(f2)), "0.000000")) : _endLongitude = CDbl(Format(App.AppSettings3.PowerSamples(CInt(f2)), "0.000000"))
                        If App.AppSettings3.PowerValues(CInt(f)) > 0 Then r = True
                        If App.AppSettings3.ModeCode = 1 Then
                            ' A pair is skipped when any of its four coordinates is zero or when
                            ' both points are identical, so gaps and stationary traces add no
                            ' distance.
                            If Not (App.AppSettings3.PowerValues(CInt(f)) = 0) And Not (App.AppSettings3.PowerValues(CInt(f2)) = 0) Then
                                If Not (App.AppSettings3.PowerSamples(CInt(f)) = 0) And Not (App.AppSettings3.PowerSamples(CInt(f2)) = 0) Then
                                    If Not (App.AppSettings3.PowerValues(CInt(f)) = App.AppSettings3.PowerValues(CInt(f2))) Or Not (App.AppSettings3.PowerSamples(CInt(f)) = App.AppSettings3.PowerSamples(CInt(f2))) Then
                                        r = True
                                        ' Northing and Easting are read straight after each
                                        ' TransformGrid call because the second call reuses the
                                        ' same projection object.
                                        _projection.Latitude = _semiMajorAxis : _projection.Longitude = _falseEasting : _projection.TransformGrid(_gridParameters, _secondGridParameters) : D1 = _projection.Northing : D2 = _projection.Easting
                                        _projection.Latitude = _endLatitude : _projection.Longitude = _endLongitude : _projection.TransformGrid(_gridParameters, _secondGridParameters) : D3 = _projection.Northing : D4 = _projection.Easting

                                        ' Straight-line distance in grid units, e.g. (100,200) to
                                        ' (103,204) gives the square root of 9+16, which is 5.
                                        Dist = CSng(Math.Pow((D3 - D1) ^ 2 + (D4 - D2) ^ 2, 0.5))

                                        App.AppSettings3.ScaleFactor = App.AppSettings3.ScaleFactor + Dist
                                    End If
                                End If
                            End If
                        End If
                        If App.AppSettings3.ModeCode = 2 Then
                            If Not (App.AppSettings3.PowerValues(CInt(f)) = 0) And Not (App.AppSettings3.PowerValues(CInt(f2)) = 0) Then
                                If Not (App.AppSettings3.PowerSamples(CInt(f)) = 0) And Not (App.AppSettings3.PowerSamples(CInt(f2)) = 0) Then
                                    If Not (App.AppSettings3.PowerValues(CInt(f)) = App.AppSettings3.PowerValues(CInt(f2))) Or Not (App.AppSettings3.PowerSamples(CInt(f)) = App.AppSettings3.PowerSamples(CInt(f2))) Then
                                        r = True
                                        D1 = _semiMajorAxis : D3 = _endLatitude : D2 = _falseEasting : D4 = _endLongitude
                                        ' GpsUtilities measures directly on the rounded latitude
                                        ' and longitude, end point passed first, with no grid
                                        ' transform.
                                        Dist = CSng(GPSU.CalculateDistance(D3, D4, D1, D2))
                                        App.AppSettings3.ScaleFactor = App.AppSettings3.ScaleFactor + Dist
                                    End If
                                End If
                            End If
                        End If
                    Next f
                End If
                ' LineWidth becomes traces per unit of distance, e.g. 1000 traces over a total of
                ' 250 gives 4; a zero total is skipped to avoid dividing by it.
                If App.AppSettings3.ScaleFactor <> 0 Then
                    App.AppSettings3.LineWidth = App.Globals.TotalTraceCount / App.AppSettings3.ScaleFactor
                End If
                If optGPS.Checked = True Then
                    ' With no usable distance, the scale falls back to the value already shown in
                    ' lblScMet.
                    If App.AppSettings3.ScaleFactor = 0 Then
                        App.Globals.ScansPerMeter = CSng(WF.lblScMet.Text) : App.AppSettings3.LineWidth = App.Globals.ScansPerMeter : WF.lblScMet.Text = CStr(App.Globals.ScansPerMeter)
                    End If
                    If App.AppSettings3.ScaleFactor <> 0 Then
                        ' The label shows the value rounded up, e.g. 4.2 shows as 5, while
                        ' ScansPerMeter keeps the unrounded value.
                        App.Globals.ScansPerMeter = App.AppSettings3.LineWidth : WF.lblScMet.Text = CStr(Math.Ceiling(App.AppSettings3.LineWidth))
                    End If
                End If
                ' The optSW choice overrides any GPS-derived scale with the value from
                ' lblScanM_clon.
                If optSW.Checked = True Then
                    App.Globals.ScansPerMeter = CSng(WF.lblScanM_clon.Text) : WF.lblScMet.Text = CStr(App.Globals.ScansPerMeter)
                End If
                WF.lbluseRed_MGP.Text = CStr(App.AppSettings3.StartIndex)
                WF.lbluseGreen_MGP.Text = CStr(App.AppSettings3.EndIndex)
                WF.lbluseBlue_MGP.Text = CStr(App.AppSettings3.StepCount)
                WF.lblNgr.Text = CStr(App.AppSettings3.ChannelMode)
                WF.lblDrawGPS_Markers.Text = SS(MY_Strings(142))
                ' An empty or negative marker distance is replaced by 2 before it is copied
                ' anywhere.
                If txtMarkersD.Text = "" OrElse CDbl(txtMarkersD.Text) < 0 Then txtMarkersD.Text = CStr(2)
                WF.lblGPSDist.Text = txtMarkersD.Text
                ' CStr may write a comma decimal under the current culture, and Val stops at a
                ' comma, so swapping it for a dot keeps the fraction, e.g. "2,5" becomes "2.5" and
                ' stays 2.5 rather than 2.
                Dim sValue As String = CStr(Val(txtMarkersD.Text))
                Dim sIdString As String = sValue.Replace(",", ".")
                App.AppSettings3.Offset1 = Val(sIdString)
                WF.lblMarkV.Text = CStr(App.AppSettings3.Offset1)
                WF.SampleIntervalLabel.Text = CStr(Val(txtMarkersD.Text))
                WF.lblPathName.Text = SS(MY_Strings(658))
                WF.lblShowFed.Text = CStr(App.AppSettings3.StatusCode)
                ProgressBar.Value = 0
                ' The MainForm's own settings update runs only after all its labels above have
                ' been written.
                WF.UppdateLocalSettings()
                ProgressBar.Visible = False
            End If
            ' This overwrites the lblUSEGPS text that the click handler set just before
            ' BeginApply.
            WF.lblUSEGPS.Text = CStr(1)
            WF.LocalGPS()
            WF.lblMarkV.Text = CStr(App.AppSettings3.Offset1)
            ' Marks that an Apply has completed, for code elsewhere in the class that reads this
            ' flag.
            _applyPending = True
            Apply.Enabled = True
            OK_Button.Enabled = True
        End If
        Exit Sub
' Reached only for errors raised after the grid loads; it hides the progress bar and gives the
' user the buttons back.
ApplyFailed:
        ProgressBar.Visible = False
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        Apply.Enabled = True : OK_Button.Enabled = True
    End Sub
    ''' <summary>
    ''' Disabling both buttons before the recalculation stops a second Apply from starting while one
    ''' is running.
    ''' </summary>
    Private Sub BeginApply()
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim WF As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            Apply.Enabled = False
            OK_Button.Enabled = False
            RecalculateGpsDistances()
        End If
    End Sub
    ''' <summary>
    ''' Handles Apply.Click and refuses to run when lblGPS shows the no-GPS text, re-enabling the
    ''' buttons so the user can retry.
    ''' </summary>
    Private Sub OnOkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Apply.Click
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim WF As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            If lblGPS.Text = SS(MY_Strings(30)) Then
                App.StatusMessages.StatusText = "No GPS in Panel, please repeat.."
                App.StatusMessages.Show2()
                Dim result As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Apply.Enabled = True
                OK_Button.Enabled = True
                Exit Sub
            End If
            WF.lblUSEGPS.Text = SS(MY_Strings(142))
            BeginApply()
            ' The picture and rulers are redrawn after BeginApply returns, so they use the new
            ' ScansPerMeter and marker settings.
            WF.picWattefall.Refresh()
            WF.UpdateRulers()
        End If
    End Sub
    Private Sub DistanceModeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDMode.SelectedIndexChanged
        ' Combo index 0 gives ModeCode 1 (projected grid distance) and index 1 gives 2
        ' (GpsUtilities distance); no selection (index -1) gives 0, which neither summing branch
        ' handles.
        App.AppSettings3.ModeCode = cmbDMode.SelectedIndex + 1
    End Sub
End Class
End Namespace
