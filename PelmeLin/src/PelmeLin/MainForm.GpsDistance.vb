' Finds where the GPS positions stored with each trace of the work file lie along the survey line
' and marks the traces to draw as GPS markers. FindMin_stepDist reads the latitude, longitude and
' elevation of each trace into _latitudes, _longitudes and _elevations. It also measures the path
' in steps of at least 2 distance units and shows the last full step, rounded up, as the minimum
' value. FindGPS relies on those arrays. It marks each trace whose fix is at least Offset1 from
' the previous marker and fills the AppSettings3 tables at those indexes. The G_Ruler mouse
' handlers set the arrow cursor unless lblShowGain shows one string-table text.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    '''Determine GPS Markers
    ''' </summary>
    Sub FindGPS()
        ' Any runtime error, such as a COM or index failure, is skipped and the next statement
        ' runs, so failures here never reach the caller.
        On Error Resume Next
        Dim F As Long
        Dim CurrentDistance As Double

        Dim ivertBLK As Single = Val(SampleIntervalLabel.Text)

        Dim iGPSAm As Long = 0

        My.Forms.MDIParent1.pbSave.Value = 0
        StatusMessages.StatusText = StringTable.DecodeString(78250)
        StatusMessages.Show2()
        My.Forms.MDIParent1.lblPS.Text = StatusMessages.Value2
        System.Windows.Forms.Application.DoEvents()

        _projection = New GpsToolkit.GpsProjection()
        _gridParams = New GpsToolkit.GpsGridParameters()
        _gridParametersSecondary = New GpsToolkit.GpsGridParameters()

        ' The distance utilities are created by COM from a string-table name and given a
        ' registration code before CalculateDistance is used.
        Dim GPSUtilities As GpsToolkit.GpsUtilities = CreateObject(StringTable.DecodeString(15089))
        GPSUtilities.RegistrationCode = StringTable.DecodeString(15140)

        _gridParams.LoadFromId(AppSettings3.DataIndexValue)
        _gridParametersSecondary.LoadFromId(AppSettings3.SampleCount)

        Dim Lat1 As Double
        Dim Lon1 As Double
        Dim Lat2 As Double
        Dim Lon2 As Double
        Dim EarthRadius As Double
        Dim DistanceInMeters As Double

        ' Specify radius of the earth
        EarthRadius = 6371
        ' ReDim without Preserve zeroes the buffer, so only markers set in this run hold 1.
        ReDim _channelBuffer(EncoderState.TotalTraceCount)
        Lat1 = _latitudes(_startIndex)
        Lon1 = _longitudes(_startIndex)
        ' Index 0 and the last index are never checked; the first trace with both coordinates
        ' nonzero becomes the first marker and the measuring origin, even if it lies before
        ' _startIndex.
        For F = 1 To EncoderState.TotalTraceCount - 1
            ' A zero latitude or zero longitude counts as a trace without a fix.
            If (Not _latitudes(F) = 0) And (Not _longitudes(F) = 0) Then
                Lat1 = _latitudes(F)
                Lon1 = _longitudes(F)

                _channelBuffer(F) = 1
                SignalBuffers.SegmentStarts(F) = 1

                AppSettings3.GridXValues(F) = _latitudes(F)
                AppSettings3.GridYValues(F) = _longitudes(F)
                AppSettings3.TimeValues(F) = _elevations(F)

                iGPSAm = iGPSAm + 1

                Exit For
            End If
        Next

        DistanceInMeters = 0
        For F = _startIndex To EncoderState.TotalTraceCount - 1

            If (Not _latitudes(F) = 0) And (Not _longitudes(F) = 0) Then

                My.Forms.MDIParent1.pbSave.Value = F

                Lat2 = _latitudes(F)
                Lon2 = _longitudes(F)

                ' The distance is measured from the last marker, not summed over the traces
                ' between.
                DistanceInMeters = GPSUtilities.CalculateDistance(Lat1, Lon1, Lat2, Lon2)

                ' Example with Offset1 = 5: if the marker is at trace 10, trace 11 at 3 is skipped
                ' and trace 12 at 6 becomes the next marker.
                If DistanceInMeters >= AppSettings3.Offset1 Then

                    Lat1 = _latitudes(F)
                    Lon1 = _longitudes(F)

                    If _firstIndex = 0 Then
                        _firstIndex = F
                    End If

                    _channelBuffer(F) = 1
                    SignalBuffers.SegmentStarts(F) = 1

                    AppSettings3.GridXValues(F) = _latitudes(F)
                    AppSettings3.GridYValues(F) = _longitudes(F)
                    AppSettings3.TimeValues(F) = _elevations(F)

                    ' The auxiliary values are copied only when both the SampleCount and
                    ' DataIndexValue settings are nonzero.
                    If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                        AppSettings3.SpectrumValues(F) = _auxValuesA(F)
                        AppSettings3.WindowValues(F) = _auxValuesB(F)
                    End If

                    ' ResultValues holds the gap to the previous marker at each marker index.
                    AppSettings3.ResultValues(F) = DistanceInMeters
                    iGPSAm = iGPSAm + 1

                    CurrentDistance = 0
                    _lastIndex = F
                End If
            End If

        Next F

        lblGPSAm.Text = CStr(iGPSAm)

        My.Forms.MDIParent1.lblPS.Visible = False
        My.Forms.MDIParent1.pbSave.Visible = False
    End Sub

    Sub FindMin_stepDist()
        On Error Resume Next
        Dim F As Long
        Dim Dist As Double
        Dim StepDist As Single, StepDistM As Double
        Dim Lat1 As Double
        Dim Lon1 As Double
        Dim Lat2 As Double
        Dim Lon2 As Double
        Dim EarthRadius As Double
        Dim lastDistInMeters As Double

        Dim iToMM As Long
        Dim iStep As Long
        Dim bDistMax As Short

        Dim SX As Double
        Dim SY As Double
        Dim LSX As Double
        Dim LSY As Double
        Dim CalcDist As Double

        _projection = New GpsToolkit.GpsProjection()
        _gridParams = New GpsToolkit.GpsGridParameters()
        _gridParametersSecondary = New GpsToolkit.GpsGridParameters()

        Dim GPSUtilities As GpsToolkit.GpsUtilities = CreateObject(StringTable.DecodeString(15089))
        GPSUtilities.RegistrationCode = StringTable.DecodeString(15140)

        _gridParams.LoadFromId(AppSettings3.DataIndexValue)
        _gridParametersSecondary.LoadFromId(AppSettings3.SampleCount)

        ' Indexes run 0 to TotalTraceCount, one more than the trace count if TotalTraceCount is the count.
        ReDim _latitudes(EncoderState.TotalTraceCount)
        ReDim _longitudes(EncoderState.TotalTraceCount)
        ReDim _elevations(EncoderState.TotalTraceCount)
        StepDistM = 1000
        StepDist = 2

        My.Forms.MDIParent1.pbSave.Maximum = EncoderState.TotalTraceCount
        My.Forms.MDIParent1.pbSave.Minimum = 0

        My.Forms.MDIParent1.pbSave.Value = 0
        My.Forms.MDIParent1.pbSave.Visible = True


        iStep = 4

        ' Each trace record holds _sampleCount sample values plus 4 extra Single slots; the total
        ' has to fit a Short.
        bDistMax = _sampleCount + iStep

        Dim FResult As Single() = New Single(bDistMax - 1) {}

        Dim FPos As Integer = FreeFile()
        Dim RecPosD As Long 'задаем позицию чтения
        Dim RecPos As Integer 'задаем позицию читаемого числа в пределах трассы
        Dim TempVal As Double 'temp
        'получаем данные с файла в массив FResult
        lastDistInMeters = 0
        FileOpen(FPos, EncoderState.WorkFilePath, OpenMode.Binary) 'чтение бинарное
        For F = 0 To EncoderState.TotalTraceCount
            ' FileGet positions start at 1. Example with _sampleCount = 512: a record is 516 × 4 =
            ' 2064 bytes, so trace 2 starts at byte 4129.
            RecPosD = (F * (_sampleCount + iStep) * 4) + 1

            My.Forms.MDIParent1.pbSave.Value = F

            'чтение из файла
            If (RecPosD + ((_sampleCount + iStep) * 4)) - 1 > LOF(FPos) Then
                ' The loop stops at the first record that would run past the end of the file. The
                ' remaining slots keep 0, which the later loops treat as no fix.
                Exit For
            End If

            ' The array is passed as fixed-size, so no length header is read and exactly bDistMax
            ' Singles are filled.
            FileGet(FPos, FResult, RecPosD, False)

            ' The three slots after the samples are latitude, longitude and elevation; the fourth
            ' slot is not read.
            RecPos = _sampleCount
            TempVal = FResult(RecPos)

            _latitudes(F) = TempVal
            RecPos = _sampleCount + 1
            TempVal = FResult(RecPos)

            _longitudes(F) = TempVal
            RecPos = _sampleCount + 2
            TempVal = FResult(RecPos)

            _elevations(F) = TempVal

        Next

        FileClose(FPos)

        iToMM = 0

        My.Forms.MDIParent1.pbSave.Value = 0
        System.Windows.Forms.Application.DoEvents()

        LSX = _latitudes(1)
        LSY = _longitudes(1)

        SX = 0
        SY = 0

        ' Trace 1 is the starting point, so measuring begins at trace 2.
        Lat1 = _latitudes(1)
        Lon1 = _longitudes(1)

        EarthRadius = 6371
        CalcDist = 0

        For F = 2 To EncoderState.TotalTraceCount - 1

            ' A trace counts only when both its latitude and longitude differ from the last
            ' counted point, so repeated positions add nothing.
            If (Not Lat1 = _latitudes(F) And Not Lon1 = _longitudes(F)) Then

                If (Not _latitudes(F) = 0) And (Not _longitudes(F) = 0) Then

                    My.Forms.MDIParent1.pbSave.Value = F

                    ' If trace 1 had no fix, the first valid fix becomes the start and adds a
                    ' distance of 0.
                    If Lat1 = 0 Then
                        Lat1 = _latitudes(F)
                        Lon1 = _longitudes(F)
                    End If

                    Lat2 = _latitudes(F)
                    Lon2 = _longitudes(F)

                    Dist = GPSUtilities.CalculateDistance(Lat2, Lon2, Lat1, Lon1)

                    CalcDist += Dist
                    Lat1 = Lat2
                    Lon1 = Lon2

                    ' The step distance adds up hop by hop. For example, hops of 0.8, 0.9 and 0.7
                    ' give 2.4, which ends a step. A single hop of 10000 or more blocks the step,
                    ' though its length stays in CalcDist.
                    If (CalcDist >= StepDist) And (Dist < 10000) Then
                        lastDistInMeters = CalcDist


                        Lat1 = _latitudes(F)
                        Lon1 = _longitudes(F)

                        If _firstIndex = 0 Then
                            _firstIndex = F
                        End If

                        iToMM = iToMM + 1

                        _lastIndex = F
                        CalcDist = 0

                    End If
                End If
                ' The label shows the last full step rounded up, for example 2.4 shows as 3.
                lblMinVal.Text = Math.Ceiling(lastDistInMeters)

            End If

        Next F

        ' The threshold is the label value formatted by a string-table format and then copied to
        ' the GPSPos form.
        AppSettings3.Threshold = Format(CSng(lblMinVal.Text), StringTable.DecodeString(21229))

        My.Forms.GPSPos.lblMinV.Text = AppSettings3.Threshold

        lblDrawGPS_Markers.Text = 1

        My.Forms.MDIParent1.lblPS.Visible = False
        My.Forms.MDIParent1.pbSave.Visible = False

        ' A rounded value of 0 means no step ever reached StepDist, so recording is switched off
        ' and the marker flag set above is cleared.
        If Math.Ceiling(lastDistInMeters) = 0 Then
            MsgBox(StringTable.DecodeString(78265))
            AppSettings3.IsRecording = False
            lblDrawGPS_Markers.Text = 0

        End If

    End Sub

    Private Sub HandleDragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles G_Ruler.DragEnter

    End Sub


    Private Sub ResetArrowCursor(ByVal sender As Object, ByVal e As System.EventArgs) Handles G_Ruler.MouseHover
        ' While lblShowGain shows this string-table text, the cursor is left as it is.
        If lblShowGain.Text = (StringTable.DecodeString(9950)) Then
        Else
            Me.Cursor = Cursors.Arrow
        End If
    End Sub


    Private Sub G_Ruler_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles G_Ruler.MouseLeave

    End Sub


    Private Sub HandleMouseMoveCursor(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles G_Ruler.MouseMove

        If lblShowGain.Text = (StringTable.DecodeString(9950)) Then
        Else
            Me.Cursor = Cursors.Arrow
        End If

    End Sub

End Class
End Namespace
