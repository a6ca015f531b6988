Imports GpsToolkit

Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    Private Sub GenerateReportClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCreateR1.Click
        Dim Nr As Int64
        Dim sX As String
        Dim i As Integer
        Dim strP As String
        Dim sYYY As String

        ' A value of 1 or less is replaced by the trace count before it is stored as Damping.
        If (TextBox4.Text <= 1) Then TextBox4.Text = AppState.AppSettings.TraceCount
        Dim Vv As String = TextBox4.Text
        AppState.DisplaySettings.Damping = Vv
        Progress.Visible = True
        Progress.Maximum = AppState.AppSettings.RecordCount
        Progress.Value = 0

        AppState.DisplaySettings.Muted = False
        Progress.Value = 1
        If Option2Radio.Checked = True Then
            If CSng(TextBox1.Text) <= 0 Then
                TextBox1.BackColor = Color.Red
                TextBox1.Focus()
                Progress.Visible = False
                Exit Sub
            End If
            sX = TextBox1.Text
            If IsNumeric(sX) = False Then
                TextBox1.BackColor = Color.Red
                TextBox1.Text = ""
                AppState.FolderNames.StatusText = AppState.ResourceStrings.GetString2(10046)
                AppState.FolderNames.Show2()
                Dim Rmsg = MsgBox(AppState.FolderNames.Value2)
                Progress.Visible = False
                Exit Sub
            Else
                AppState.DisplaySettings.MinimumSpanDivisor = TextBox1.Text
            End If
            AppState.DisplaySettings.MinimumSpanDivisor = TextBox1.Text
            Progress.Value = 2
            If RadioButton2.Checked Then
                AppState.DisplaySettings.Paused = True
                AppState.DisplaySettings.Armed = True
                ' The step is scaled by DistanceFactor, for example divisor 5 and factor 0.1 give
                ' a Decay of 0.5.
                AppState.DisplaySettings.Decay = AppState.DisplaySettings.MinimumSpanDivisor * AppState.AppSettings.DistanceFactor

                ' Val reads the leading number and gives 0 for text with none. Fix truncates
                ' toward zero, so "12.7" becomes 12.
                AppState.ProjectState.RangeStart = Fix(Val(txtF.Text))
                AppState.ProjectState.RangeEnd = Fix(Val(txtTo.Text))


                ' The range is clamped to 0 and RecordCount only for this option. The other
                ' options store the typed values unchanged.
                If AppState.ProjectState.RangeStart < 0 Then AppState.ProjectState.RangeStart = 0
                If AppState.ProjectState.RangeEnd > AppState.AppSettings.RecordCount Then
                    AppState.ProjectState.RangeEnd = AppState.AppSettings.RecordCount
                End If


            End If
            If RadioButton1.Checked Then
                ' Values below 1 are raised to 1, so the divisor used at the span check is never
                ' below 1 for this option.
                If Val(TextBox1.Text) < 1 Then TextBox1.Text = 1
                AppState.DisplaySettings.MinimumSpanDivisor = TextBox1.Text
                AppState.DisplaySettings.Looping = True
                AppState.DisplaySettings.Armed = False
                AppState.DisplaySettings.Decay = AppState.DisplaySettings.MinimumSpanDivisor
                AppState.ProjectState.RangeStart = Fix(Val(txtF.Text))
                AppState.ProjectState.RangeEnd = Fix(Val(txtTo.Text))
            End If
        End If

        Progress.Value = 3
        If FirstOptionRadio.Checked = True Then
            AppState.DisplaySettings.Muted = True
            AppState.DisplaySettings.MinimumSpanDivisor = 1
            AppState.DisplaySettings.Decay = 1
            AppState.ProjectState.RangeStart = Fix(Val(txtF.Text))
            AppState.ProjectState.RangeEnd = Fix(Val(txtTo.Text))
        End If
        Nr = AppState.ProjectState.RangeEnd - AppState.ProjectState.RangeStart         'Number of records
        ' Warns when the range covers two steps or fewer, for example records 100 to 104 with
        ' divisor 2 gives 4 / 2 = 2. Cancel hides the progress bar and stops before any settings
        ' below are written.
        If Nr / AppState.DisplaySettings.MinimumSpanDivisor <= 2 Then
            Dim qtl As String = AppState.ResourceStrings.GetString2(15486)
            If MsgBox(qtl, vbOKCancel, AppState.ResourceStrings.GetString2(15571)) = MsgBoxResult.Cancel Then
                Progress.Visible = False
                Exit Sub
            End If
        End If

        Progress.Value = 4
        If CmmCheckBox.Checked Then
            ' Empty fields fall back to 0.5 for the maximum and 0.1 for the minimum.
            If txtMaxC.Text = "" Then txtMaxC.Text = 0.5
            AppState.AppSettings.MaxCmm = txtMaxC.Text
            If txtMinC.Text = "" Then txtMinC.Text = 0.1
            AppState.AppSettings.MinCmm = txtMinC.Text
            AppState.AppSettings.CmmEnabled = 1
        Else
            AppState.AppSettings.CmmEnabled = 0
        End If

        ' Only these two combo entries set Int30. Any other text leaves the previous value.
        If SfasCombo.Text = AppState.ResourceStrings.GetString2(15173) Then
            AppState.AppSettings.Int30 = 0
            Progress.Value = 5
        End If
        If SfasCombo.Text = AppState.ResourceStrings.GetString2(15182) Then
            AppState.AppSettings.Int30 = 1
            Progress.Value = 5
        End If

        AppState.AppSettings.Flag37 = True
        sYYY = TargetDirectory.Text
        If XYCheck.Checked Then
            ' Without extended fields, XY output is unchecked here. The Short91 flag set further
            ' down then records 0 for it.
            If AppState.AppSettings3.HasExtendedFields = False Then
                AppState.FolderNames.StatusText = AppState.ResourceStrings.GetString2(14243)
                AppState.FolderNames.Show2()
                AppState.FolderNames.SelectedFolderDescription = AppState.FolderNames.Value2
                MsgBox(AppState.FolderNames.SelectedFolderDescription)
                XYCheck.Checked = False
            End If
        End If

        Progress.Value = 6
        strP = TextBox1.Text
        If strP.Contains(AppState.ResourceStrings.GetString2(6080)) Then
            strP.Replace(AppState.ResourceStrings.GetString2(6080), AppState.ResourceStrings.GetString2(4852))
        End If

        ' Each output checkbox maps to a 0 or 1 flag.
        If AmplitudeCheck.Checked = True Then AppState.AppSettings.Short83 = 1 Else AppState.AppSettings.Short83 = 0
        If TwtCheck.Checked = True Then AppState.AppSettings.Short84 = 1 Else AppState.AppSettings.Short84 = 0
        If chDepth.Checked Then AppState.AppSettings.Short85 = 1 Else AppState.AppSettings.Short85 = 0
        If chThick.Checked = True Then AppState.AppSettings.Short86 = 1 Else AppState.AppSettings.Short86 = 0
        If chTdif.Checked = True Then AppState.AppSettings.Short88 = 1 Else AppState.AppSettings.Short88 = 0
        If chMax.Checked Then AppState.AppSettings.Short89 = 1 Else AppState.AppSettings.Short89 = 0
        If LatLonCheck.Checked = True Then AppState.AppSettings.Short90 = 1 Else AppState.AppSettings.Short90 = 0
        If XYCheck.Checked = True Then AppState.AppSettings.Short91 = 1 Else AppState.AppSettings.Short91 = 0
        If TransCheck.Checked = True Then AppState.AppSettings.Short92 = 1 Else AppState.AppSettings.Short92 = 0
        If chDist.Checked = True Then AppState.AppSettings.Short93 = 1 Else AppState.AppSettings.Short93 = 0
        Progress.Value = 7
        If XYCheck.Checked Or LatLonCheck.Checked Then
            ' Binary data is loaded only when XY or latitude and longitude output is chosen,
            ' before the projection loop.
            LoadBinaryData()
        End If
        If XYCheck.Checked Then
            AppState.AppSettings2.TrackName = cbWidth.Text
            Progress.Value = 8
            AppState.AppSettings.Short91 = 1
            ' Shrinking without Preserve drops the values from an earlier run before the arrays
            ' are regrown below.
            ReDim AppState.AppSettings3.BaseValues(0)
            ReDim AppState.AppSettings3.OffsetValues(0)


            ' Only this pair uses datum parameters with ToUTM. Every other pair loads a primary
            ' and a secondary grid definition by id.
            If AppState.AppSettings3.PrimaryGridId = 4326 And AppState.AppSettings3.SecondaryGridId = 3031 Then
                _gpsProjection = New GpsToolkit.GpsProjection
                _datumParameters = New GpsToolkit.GpsDatumParameters()
                _datumParameters.LoadFromId(4326)
            Else
                _gpsProjection = New GpsToolkit.GpsProjection
                _gridParameters = New GpsToolkit.GpsGridParameters()
                _secondGridParameters = New GpsToolkit.GpsGridParameters()
                _gridParameters.LoadFromId(AppState.AppSettings3.PrimaryGridId)
                _secondGridParameters.LoadFromId(AppState.AppSettings3.SecondaryGridId)
            End If


            ' Decay is recomputed from the flags set above. If Looping and Paused with Armed are
            ' both set, the Paused branch runs last and its value stands. When Muted is set, Decay
            ' keeps the 1 chosen for the first option.
            If AppState.DisplaySettings.Muted = False Then
                If AppState.DisplaySettings.Looping Then
                    AppState.DisplaySettings.Decay = AppState.DisplaySettings.MinimumSpanDivisor
                End If
                If AppState.DisplaySettings.Paused Then
                    If AppState.DisplaySettings.Armed Then
                        AppState.DisplaySettings.Decay = AppState.DisplaySettings.MinimumSpanDivisor * AppState.AppSettings.DistanceFactor
                    End If
                End If
            End If

            Progress.Maximum = AppState.AppSettings.RecordCount
            Progress.Minimum = 0
            Progress.Value = 0
            Progress.Visible = True
            ' ReDim Preserve on arrays just shrunk to one element gives upper bound RecordCount,
            ' so RecordCount + 1 slots. The loop fills only 0 to RecordCount - 1, and the last
            ' slot keeps its default.
            ReDim Preserve AppState.AppSettings3.BaseValues(AppState.AppSettings.RecordCount)
            ReDim Preserve AppState.AppSettings3.OffsetValues(AppState.AppSettings.RecordCount)
            Progress.Value = 0

            For i = 0 To AppState.AppSettings.RecordCount - 1
                Progress.Value = i
                ' Records are projected only when both grid ids are nonzero. Otherwise their slots
                ' keep the default value.
                If AppState.AppSettings3.SecondaryGridId <> 0 And AppState.AppSettings3.PrimaryGridId <> 0 Then
                    If AppState.AppSettings3.PrimaryGridId = 4326 And AppState.AppSettings3.SecondaryGridId = 3031 Then
                        _gpsProjection.Latitude = AppState.AppSettings3.Latitudes(i)
                        _gpsProjection.Longitude = AppState.AppSettings3.Longitudes(i)

                        _gpsProjection.ToUTM(_datumParameters)
                        Northing = _gpsProjection.Northing
                        Easting = _gpsProjection.Easting
                    Else
                        ' This pair does not use _gpsProjection. It passes the form's Latitude and
                        ' Longitude fields to ConvertCoordinates. The grid parameters loaded in
                        ' the Else branch above are still created for it.
                        If AppState.AppSettings3.PrimaryGridId = 4124 And AppState.AppSettings3.SecondaryGridId = 3021 Then

                            Latitude = AppState.AppSettings3.Latitudes(i)
                            Longitude = AppState.AppSettings3.Longitudes(i)
                            ConvertCoordinates()

                        Else
                            _gpsProjection.Latitude = AppState.AppSettings3.Latitudes(i)
                            _gpsProjection.Longitude = AppState.AppSettings3.Longitudes(i)
                            _gpsProjection.TransformGrid(_gridParameters, _secondGridParameters)

                            Northing = _gpsProjection.Northing
                            Easting = _gpsProjection.Easting
                        End If
                    End If

                    ' 0 truncates to whole units. 1 to 4 format with the matching resource format
                    ' string. Any other text leaves the slots at their default.
                    If cmbDec.Text = 0 Then
                        AppState.AppSettings3.BaseValues(i) = Fix(Northing)
                        AppState.AppSettings3.OffsetValues(i) = Fix(Easting)
                    End If
                    If cmbDec.Text = 1 Then
                        AppState.AppSettings3.BaseValues(i) = Format(Northing, AppState.ResourceStrings.GetString2(15813))
                        AppState.AppSettings3.OffsetValues(i) = Format(Easting, AppState.ResourceStrings.GetString2(15813))
                    End If
                    If cmbDec.Text = 2 Then
                        AppState.AppSettings3.BaseValues(i) = Format(Northing, AppState.ResourceStrings.GetString2(15822))
                        AppState.AppSettings3.OffsetValues(i) = Format(Easting, AppState.ResourceStrings.GetString2(15822))
                    End If
                    If cmbDec.Text = 3 Then
                        AppState.AppSettings3.BaseValues(i) = Format(Northing, AppState.ResourceStrings.GetString2(15833))
                        AppState.AppSettings3.OffsetValues(i) = Format(Easting, AppState.ResourceStrings.GetString2(15833))
                    End If
                    If cmbDec.Text = 4 Then
                        AppState.AppSettings3.BaseValues(i) = Format(Northing, AppState.ResourceStrings.GetString2(15846))
                        AppState.AppSettings3.OffsetValues(i) = Format(Easting, AppState.ResourceStrings.GetString2(15846))
                    End If
                End If
            Next
        End If
        Progress.Visible = True
        StartReport()

    End Sub
End Class
End Namespace
