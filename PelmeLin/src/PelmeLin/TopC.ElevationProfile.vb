' Rebuilds an elevation profile, one value per trace index, when the OK button is clicked, then
' works out its height range and passes the result to the export routines. Elevations come either
' from the level array already held in memory or from one slot of each fixed-size record in the
' binary work file. Runs of repeated elevations can be collapsed so that only change points stay
' as nodes. The gaps between nodes are then filled by a linear ramp, a spline or plain
' interpolation, chosen by the interval combo's text. The in-memory path stores the highest level
' and the lowest positive level in the shared settings as gain and bias and marks them ready, and
' the file path will not run until that flag is set.
Imports System
Imports System.Math
Imports System.Drawing
Imports System.IO
Imports System.IO.Path
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports QlmLicenseLib        ' QLM Component Object
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinTree
Imports ICSharpCode.SharpZipLib.Core
Namespace PelmeLin
Partial Public Class TopC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one of two paths. When RadioButton1 is checked, it reprocesses _levelValues in memory,
    ''' and only when _isInitialized is set; otherwise the click does nothing. In every other case
    ''' it reads the elevations from the work file first.
    ''' </summary>
    Private Sub ProcessSelectedData(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' With this in place, a statement that fails, such as an index past an array bound, is
        ' skipped and the next one runs, so the handler never raises an error to its caller.
        On Error Resume Next
        Dim I, K, J, Nor, NewVal, Res1 As Long
        Dim Valu, Earlier, Lines As Double
        Dim ff As Integer
        Dim Bytes As Short
        Dim Gdata() As Single

        Dim Xa As Long
        Dim NodCount As Long
        Dim dum As Long
        Dim Da1 As Integer
        Dim Difference, Dx1, TempVal As Double
        Dim Cum, Cut1, Cut2 As Long


        ' RadioButton2 depends on settings that an earlier run has marked ready; without them the
        ' user sees a message and nothing is changed.
        If RadioButton2.Checked = True Then
            If App.AppSettings3.IsReady = False Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(27165)
                Call App.StatusMessages.Show2()
                MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If

        If RadioButton1.Checked = True Then   'surface length
            If _isInitialized Then

                ' The flag set here decides which of the two waveform exports runs at the end.
                If SmallModeRadio.Checked = True Then
                    _isRunning = True
                Else
                    _isRunning = False
                End If

                ' The minimum starts high so that any positive level lowers it, and the maximum
                ' starts at 0 so that only positive levels raise it.
                _minAltitude = 1000000
                _currentLevel = 0

                App.StatusMessages.StatusText = App.StringTable.DecodeString(69397)
                Call App.StatusMessages.Show2()
                Label1.Text = App.StatusMessages.Value2
                ' DoEvents lets the label repaint before the long loops below take over the UI
                ' thread.
                System.Windows.Forms.Application.DoEvents()

                ' The offset list always starts with trace 1, so each later pair of neighbouring
                ' offsets bounds one segment to fill.
                NewVal = 0
                ' First node must be defined
                ReDim Preserve _sampleOffsets(0 To NewVal)
                _sampleOffsets(NewVal) = 1
                NewVal = NewVal + 1


                Earlier = _levelValues(1)   'save the first elevation

                ' Change-point detection. A level equal to the last kept level is set to 0 and
                ' skipped. For example, levels 5,5,7,7 at traces 1 to 4 zero traces 2 and 4 and
                ' record offset 3. Because the zeros are written into _levelValues, the node
                ' collection below also skips those traces.
                If CheckBox1.Checked Then
                    For J = 2 To App.Globals.TotalTraceCount
                        If _levelValues(J) = Earlier Then    'Starting from the second node, check whether the elevation of
                            'current node is the same as previous one
                            Earlier = _levelValues(J)
                            _levelValues(J) = 0
                        End If
                        ' Zero levels, whether just cleared or zero to begin with, add no offset
                        ' and leave Earlier unchanged.
                        If _levelValues(J) = 0 Then GoTo skip
                        Earlier = _levelValues(J)

                        'Found a change

                        ReDim Preserve _sampleOffsets(0 To NewVal)
                        _sampleOffsets(NewVal) = J
                        NewVal = NewVal + 1

                        'New nodes found
skip:
                        PrBar.Value = J
                    Next
                End If

                ' Without the checkbox, every trace from 2 onward becomes an offset.
                If Not CheckBox1.Checked Then
                    For J = 2 To App.Globals.TotalTraceCount
                        Earlier = _levelValues(J)
                        ReDim Preserve _sampleOffsets(0 To NewVal)
                        _sampleOffsets(NewVal) = J
                        NewVal = NewVal + 1
                        PrBar.Value = J
                    Next
                End If

                ' The closing offset is always TotalTraceCount. It can repeat the previous offset,
                ' which gives a segment of zero width below.
                ReDim Preserve _sampleOffsets(0 To NewVal)
                _sampleOffsets(NewVal) = App.Globals.TotalTraceCount

                ' Linear ramp between offsets in _dataSeries. For example, offsets 10 and 14 with
                ' values 100 and 120 give Dx1 = 5, and traces 10 to 14 become 100, 105, 110, 115,
                ' 120.
                If IntervalCombo.Text = _inputFileName Then  'none
                    App.Globals.Short74 = 0
                    PrBar.Value = 0
                    Cut1 = 0
                    Cut2 = 0
                    PrBar.Minimum = 0
                    PrBar.Maximum = UBound(_sampleOffsets)
                    PrBar.Value = 0
                    ' A zero at the first offset borrows the value at the second offset, so the
                    ' first ramp does not start from 0.
                    If _dataSeries(_sampleOffsets(0)) = 0 Then _dataSeries(_sampleOffsets(0)) = _dataSeries(_sampleOffsets(1))
                    For J = 1 To UBound(_sampleOffsets)   'Find out the number of nodes between a non-zero node (say 1000) and the next
                        'non zero node (say 500) in absolute value
                        If _dataSeries(_sampleOffsets(J)) = 0 Then _dataSeries(_sampleOffsets(J)) = _dataSeries(_sampleOffsets(J - 1))
                        Da1 = _sampleOffsets(J) - _sampleOffsets(J - 1)
                        Difference = _dataSeries(_sampleOffsets(J)) - _dataSeries(_sampleOffsets(J - 1))
                        ' A zero-width segment gets a slope of 0, so its single index keeps its
                        ' value.
                        If Da1 = 0 Then Dx1 = 0 Else Dx1 = Difference / Da1
                        Cum = 0
                        ' The loop covers both endpoints, so each shared offset is written twice,
                        ' with the same value each time.
                        For I = _sampleOffsets(J - 1) To _sampleOffsets(J)
                            TempVal = _dataSeries(_sampleOffsets(J - 1)) + Cum * Dx1
                            _dataSeries(I) = TempVal
                            Cum = Cum + 1
                        Next
                        PrBar.Value = J
                    Next
                    ' Index 0 comes before the first offset, 1, so it copies index 1.
                    If _dataSeries(0) = 0 Then _dataSeries(0) = _dataSeries(1)
                End If

                Nor = 0
                NodCount = 0
                PrBar.Maximum = App.Globals.TotalTraceCount '1st node makes the rest
                PrBar.Minimum = 0
                PrBar.Value = 0

                ' Collects the nonzero levels as interpolation nodes, with the trace index as x
                ' and the level as y. Afterwards Xa holds the last nonzero index, Lines the last
                ' nonzero level and NodCount the first nonzero index.
                For J = 0 To App.Globals.TotalTraceCount - 1
                    If _levelValues(J) = 0 Then GoTo skip1
                    ReDim Preserve _spectrumValues(0 To Nor)
                    ReDim Preserve _powerValues(0 To Nor)
                    _spectrumValues(Nor) = J
                    Xa = J
                    If NodCount = 0 Then NodCount = J
                    _powerValues(Nor) = _levelValues(J)
                    Lines = _levelValues(J)
                    Nor = Nor + 1
skip1:
                    PrBar.Value = J
                Next


                ' Pins a final node at TotalTraceCount so that interpolation reaches the end. It
                ' uses the level stored there if that is nonzero, otherwise the last nonzero level
                ' found.
                If Xa < App.Globals.TotalTraceCount Then
                    ReDim Preserve _spectrumValues(0 To Nor)
                    ReDim Preserve _powerValues(0 To Nor)
                    _spectrumValues(Nor) = App.Globals.TotalTraceCount
                    Xa = App.Globals.TotalTraceCount
                    If _levelValues(Xa) <> 0 Then Lines = _levelValues(Xa)
                    _powerValues(Nor) = Lines
                    Nor = Nor + 1

                End If


                PrBar.Minimum = 0
                PrBar.Maximum = Xa
                PrBar.Value = 0

                ' dum is the index of the last node, and both interpolators receive it as their
                ' node bound.
                dum = Nor - 1

                ' The interpolated samples cover indexes 0 to Xa. Index 0 is never computed, so it
                ' is never copied back.
                ReDim _imagSamples(0 To Xa)

                ' Short74 records the fill method: 0 for the linear ramp, 1 for the spline and 2
                ' for plain interpolation. Only the interior points 1 to Xa-1 are computed, and
                ' the last point takes the value of the final node exactly.
                If IntervalCombo.Text = _optionTwo Then ' Smart Spline
                    App.Globals.Short74 = 1
                    For I = 1 To Xa - 1
                        Valu = _signalProcessor.Spline_interpolate(True, dum, _spectrumValues, _powerValues, I)
                        _imagSamples(I) = Valu

                        If Valu > _currentLevel Then
                            _currentLevel = Valu
                        End If
                        If Valu > 0 Then
                            If Valu < _minAltitude Then _minAltitude = Valu
                        End If

                        PrBar.Value = I
                    Next
                    _imagSamples(Xa) = _powerValues(dum)
                    ' Copying back replaces levels 1 to Xa, including the ones zeroed during
                    ' change detection, with interpolated values.
                    For J = 1 To Xa
                        _levelValues(J) = _imagSamples(J)
                    Next
                End If

                ' Follows the same steps as the spline branch, but uses the plain interpolator.
                If IntervalCombo.Text = _optionThree Then 'Smart
                    App.Globals.Short74 = 2
                    For I = 1 To Xa - 1
                        Valu = _signalProcessor.interpolate(dum, _spectrumValues, _powerValues, I)
                        _imagSamples(I) = Valu

                        If Valu > _currentLevel Then
                            _currentLevel = Valu
                        End If
                        If Valu > 0 Then
                            If Valu < _minAltitude Then _minAltitude = Valu
                        End If
                        PrBar.Value = I
                    Next
                    _imagSamples(Xa) = _powerValues(dum)
                    For J = 1 To Xa
                        _levelValues(J) = _imagSamples(J)
                    Next
                End If

                ' Copies the filled series over the whole range 0 to TotalTraceCount and rebuilds the height
                ' range from it.
                If IntervalCombo.Text = _inputFileName Then  'None
                    For J = 0 To App.Globals.TotalTraceCount
                        _levelValues(J) = _dataSeries(J)
                        If _levelValues(J) > _currentLevel Then
                            _currentLevel = _levelValues(J)
                        End If
                        If _levelValues(J) > 0 Then
                            If _levelValues(J) < _minAltitude Then _minAltitude = _levelValues(J)
                        End If
                    Next
                End If

                ' Marks the settings ready, which both RadioButton2 and the file-reading path
                ' check before they run.
                App.AppSettings3.IsReady = True

                ' The maximum becomes the gain and the lowest positive level becomes the bias.
                _maxAltitude = _currentLevel
                App.AppSettings3.Gain = _currentLevel
                App.AppSettings3.Bias = _minAltitude


                ' Nothing is exported if no branch raised the maximum above 0. That happens when
                ' every level is zero or negative, or when the combo text matches none of the
                ' three options.
                If _currentLevel > 0 Then
                    ExportSpectrumFile()
                    If _isRunning = True Then ExportWaveform2()
                    If _isRunning = False Then ExportWaveform()
                    Exit Sub
                End If

            End If

        Else

            ' The file-reading path also requires ready settings, so the in-memory path has to
            ' have run at least once.
            If App.AppSettings3.IsReady = False Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(27165)
                Call App.StatusMessages.Show2()
                MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If


            'read from the disk file
            If App.BinaryDataLoader.InvertFactor = 0! Then
                ' A zero invert factor stops the read with a message, before any array is reset.
                App.StatusMessages.StatusText = App.StringTable.DecodeString(69412)
                Call App.StatusMessages.Show2()
                MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If

            ' Disabled so that a click handled during DoEvents cannot start a second run. The
            ' buttons are enabled again only when the code reaches the end of this path.
            OK_Button.Enabled = False
            Button1.Enabled = False

            If SmallModeRadio.Checked = True Then
                _isRunning = True
            Else
                _isRunning = False
            End If

            ' Starts a fresh, zeroed profile with one slot per trace index from 0 to TotalTraceCount; the
            ' node arrays restart with one element.
            ReDim _levelValues(0 To App.Globals.TotalTraceCount)
            ReDim _spectrumValues(0 To 0)
            ReDim _powerValues(0 To 0)
            ReDim _sampleOffsets(0 To 0)


            App.StatusMessages.StatusText = App.StringTable.DecodeString(69427)
            Call App.StatusMessages.Show2()
            Label1.Text = App.StatusMessages.Value2
            System.Windows.Forms.Application.DoEvents()

            ' FreeFile supplies an unused file number, which is closed only after all processing
            ' below.
            ff = FreeFile()
            ' Each trace record holds SampleCount + 4 Singles of 4 bytes each, and that count must fit
            ' in a Short.
            Bytes = App.Globals.SampleCount + 4
            ' FileGet fills the whole array, so its length sets how many Singles each read takes
            ' from the file.
            ReDim Gdata(0 To Bytes - 1)
            FileOpen(ff, App.Globals.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
            _minAltitude = 1000000
            _currentLevel = 0

            PrBar.Minimum = 0
            PrBar.Maximum = App.Globals.TotalTraceCount
            PrBar.Value = 0

            For J = 1 To App.Globals.TotalTraceCount
                ' FileGet positions start at 1 and J starts at 1, so the first record in the file
                ' is never read. Example: SampleCount = 508 gives 512 Singles, or 2048 bytes per
                ' record, and trace 1 starts at byte 2049.
                K = ((J * (App.Globals.SampleCount + 4) * 4) + 1)
                ' Stops when a record would run past the end of the file. The traces not read keep
                ' the zeros from the ReDim above.
                If K - 1 + ((App.Globals.SampleCount + 4) * 4) > LOF(ff) Then Exit For
                FileGet(ff, Gdata, K)
                ' The elevation is the Single at index SampleCount + 2, one of the four values
                ' that follow the samples in each record.
                Res1 = App.Globals.SampleCount + 2 'the elevation
                Valu = Gdata(Res1)
                ' Record J is stored at index J-1, so index TotalTraceCount stays 0 unless a later
                ' step fills it.
                _dataSeries(J - 1) = Valu
                ' Lines keeps the last nonzero elevation read, which later becomes the value of
                ' the closing node.
                If Valu <> 0 Then Lines = Valu
                _levelValues(J - 1) = Valu
                If Valu > _currentLevel Then
                    _currentLevel = Valu
                End If
                If Valu > 0 Then
                    If Valu < _minAltitude Then _minAltitude = Valu
                End If
                PrBar.Value = J
            Next

            ' Without the checkbox, the raw elevations read from the file are the profile as they
            ' stand: no change detection, ramp or interpolation runs.
            If CheckBox1.Checked = True Then ' To skip long traverses to be bypassed
                PrBar.Value = 0
                K = 0
                ReDim Preserve _sampleOffsets(0 To K)
                _sampleOffsets(K) = 1 'First node
                K = K + 1
                Label1.Text = App.StringTable.DecodeString(69442)

                System.Windows.Forms.Application.DoEvents()
                ' First Node must be defined
                Earlier = _levelValues(1)   'save the first elevation


                For J = 2 To App.Globals.TotalTraceCount
                    If _levelValues(J) = Earlier Then
                        Earlier = _levelValues(J)
                        _levelValues(J) = 0
                    End If
                    If _levelValues(J) = 0 Then GoTo skip2
                    Earlier = _levelValues(J)

                    'Found a change

                    ReDim Preserve _sampleOffsets(0 To K)
                    _sampleOffsets(K) = J
                    K = K + 1

                    'New nodes found
skip2:
                    PrBar.Value = J
                Next

                ' As in the in-memory path, the closing offset is TotalTraceCount.
                ReDim Preserve _sampleOffsets(0 To K)
                _sampleOffsets(K) = App.Globals.TotalTraceCount 'last line
                ' The same linear ramp between neighbouring offsets, applied to the values read
                ' from the file.
                If IntervalCombo.Text = _inputFileName Then
                    App.Globals.Short74 = 0
                    PrBar.Value = 0
                    Cut1 = 0
                    Cut2 = 0

                    For J = 1 To UBound(_sampleOffsets)
                        'Find out the number of nodes between a non-zero 
                        'node (say 1000) and the next
                        'non zero node (say 500) in absolute value
                        If _dataSeries(_sampleOffsets(J)) = 0 Then _dataSeries(_sampleOffsets(J)) = _dataSeries(_sampleOffsets(J - 1))
                        Da1 = _sampleOffsets(J) - _sampleOffsets(J - 1)
                        Difference = _dataSeries(_sampleOffsets(J)) - _dataSeries(_sampleOffsets(J - 1))
                        Dx1 = Difference / Da1
                        Cum = 0
                        For I = _sampleOffsets(J - 1) To _sampleOffsets(J)
                            TempVal = _dataSeries(_sampleOffsets(J - 1)) + Cum * Dx1
                            _dataSeries(I) = TempVal
                            Cum = Cum + 1
                        Next
                        PrBar.Value = J
                    Next
                End If

                Nor = 0
                NodCount = 0
                PrBar.Value = 0


                ' Node collection as in the in-memory path: nonzero levels become nodes at their
                ' trace index.
                For J = 0 To App.Globals.TotalTraceCount - 1
                    If _levelValues(J) = 0 Then GoTo skip3
                    ReDim Preserve _spectrumValues(0 To Nor)
                    ReDim Preserve _powerValues(0 To Nor)
                    _spectrumValues(Nor) = J
                    Xa = J
                    If NodCount = 0 Then NodCount = J
                    _powerValues(Nor) = _levelValues(J)
                    Nor = Nor + 1
skip3:
                    PrBar.Value = J
                Next
                ' The closing node takes Lines, the last nonzero elevation read from the file,
                ' whatever is stored at TotalTraceCount.
                If Xa < App.Globals.TotalTraceCount Then
                    ReDim Preserve _spectrumValues(0 To Nor)
                    ReDim Preserve _powerValues(0 To Nor)
                    _spectrumValues(Nor) = App.Globals.TotalTraceCount
                    Xa = App.Globals.TotalTraceCount
                    _powerValues(Nor) = Lines
                    Nor = Nor + 1
                End If
                PrBar.Minimum = 0

                PrBar.Maximum = Xa
                PrBar.Value = 0

                dum = Nor - 1

                ReDim _imagSamples(0 To Xa)

                If IntervalCombo.Text = _optionTwo Then ' Smart Spline
                    App.Globals.Short74 = 1

                    For I = 1 To Xa - 1        'so no change at start point

                        Valu = _signalProcessor.Spline_interpolate(True, dum, _spectrumValues, _powerValues, I)
                        _imagSamples(I) = Valu

                        If Valu > _currentLevel Then
                            _currentLevel = Valu
                        End If
                        If Valu > 0 Then
                            If Valu < _minAltitude Then _minAltitude = Valu
                        End If

                        PrBar.Value = I


                    Next
                    _imagSamples(Xa) = _powerValues(dum)
                    For J = 1 To Xa
                        _levelValues(J) = _imagSamples(J)
                    Next
                End If



                If IntervalCombo.Text = _optionThree Then 'Smart
                    App.Globals.Short74 = 2

                    For I = 1 To Xa - 1    'so no change at start point
                        Valu = _signalProcessor.interpolate(dum, _spectrumValues, _powerValues, I)
                        _imagSamples(I) = Valu

                        If Valu > _currentLevel Then
                            _currentLevel = Valu
                        End If
                        If Valu > 0 Then
                            If Valu < _minAltitude Then _minAltitude = Valu
                        End If
                        PrBar.Value = I


                    Next
                    _imagSamples(Xa) = _powerValues(dum)
                    For J = 1 To Xa
                        _levelValues(J) = _imagSamples(J)
                    Next
                End If


                ' Copies the ramped series over the whole range. The range from the read loop is
                ' kept, since the ramp values lie between the segment endpoints.
                If IntervalCombo.Text = _inputFileName Then  'None
                    For J = 0 To App.Globals.TotalTraceCount
                        _levelValues(J) = _dataSeries(J)
                    Next
                End If
            End If


            ' Unlike the in-memory path, this path leaves the settings' gain, bias and ready flag
            ' unchanged.
            FileClose(ff)
            ' As in the in-memory path, export runs only when the read or interpolated levels
            ' reached above 0.
            If _currentLevel > 0 Then
                ExportSpectrumFile()
                If _isRunning = True Then ExportWaveform2()
                If _isRunning = False Then ExportWaveform()
            End If

            OK_Button.Enabled = True
            Button1.Enabled = True

        End If

    End Sub


End Class
    End Namespace
