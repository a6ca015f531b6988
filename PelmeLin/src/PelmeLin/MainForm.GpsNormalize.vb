' Reads per-trace GPS coordinates from a binary work file and projects them to northing/easting.
' It then copies the results and per-trace flags into shared settings and state arrays. NormGPS
' builds the flag array _channelBuffer from RuntimeState.SampleOffsets. It also fills _latitudes,
' _longitudes, _elevations, _auxValuesA and _auxValuesB. GetNormArray, GetGPS, LatLonPrint and
' SaveGPSMarc_DZT read those arrays, so their output reflects the last NormGPS run. Every long
' loop reuses MDIParent1.pbSave as its progress bar and calls Application.DoEvents.
Imports System.Threading.Thread
Imports System.Drawing.Drawing2D
Imports GpsToolkit
Imports MathLibX

Imports App
Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores in RuntimeState.SampleTimes the index of each trace whose flag is 1, and only when
    ''' IsReady and IsRecording are both true. For example, flags 0,1,0,1 give SampleTimes = {1, 3}.
    ''' </summary>
    Public Sub GetNormArray()
        Dim i As Long
        Dim iUBound As Long
        Dim K As Long

        i = 0

        If AppSettings3.IsReady = True Then
            If AppSettings3.IsRecording = True Then
                ' With no flagged traces, SampleTimes is left as a single element holding 0.
                ReDim RuntimeState.SampleTimes(0)
                ' _channelBuffer has upper bound TotalTraceCount, so this range covers traces 0 to TotalTraceCount-1.
                iUBound = UBound(_channelBuffer) - 1
                For K = 0 To iUBound
                    If _channelBuffer(K) = 1 Then
                        ' Each ReDim Preserve copies the existing entries, so the cost grows with
                        ' the number of flagged traces.
                        ReDim Preserve RuntimeState.SampleTimes(i)
                        RuntimeState.SampleTimes(i) = K
                        i = i + 1
                    End If
                Next K
            End If
        End If
    End Sub

    Public Sub GetGPS()
        ' Arrays are reference types, so ShortBuffer and _channelBuffer share one array after this
        ' assignment.
        AppSettings3.ShortBuffer = _channelBuffer
    End Sub
    ''' <summary>
    ''' Runs three passes over the traces: it flags traces, reads the GPS values from the work file,
    ''' and converts each latitude/longitude pair to northing/easting at the precision chosen by
    ''' AppSettings3.Channel.
    ''' </summary>
    Public Sub NormGPS()
        Dim k As Long, Pos As Long
        Dim GPSIndex As Integer

        ' A plain ReDim clears every earlier flag to 0.
        ReDim _channelBuffer(EncoderState.TotalTraceCount)

        Dim iFilee As Integer = FreeFile()

        ' SampleCount must not exceed 32763, or the conversion to Short throws.
        Dim iRow As Short = EncoderState.SampleCount + 4

        ' The buffer holds exactly one trace record, so each FileGet reads SampleCount + 4
        ' Singles.
        Dim StrSTb As Single() = New Single(iRow - 1) {}

        _projection = New GpsToolkit.GpsProjection
        _gridParams = New GpsToolkit.GpsGridParameters
        _gridParametersSecondary = New GpsToolkit.GpsGridParameters

        Dim Uty As New GpsToolkit.GpsUtilities
        Uty.RegistrationCode = "UTY-B3ND-1MQL-Q89P"

        _gridParams.LoadFromId(AppSettings3.DataIndexValue)
        ' The grid parameters loaded from SampleCount serve as the second argument to
        ' TransformGrid.
        _gridParametersSecondary.LoadFromId(AppSettings3.SampleCount)

        EncoderState.WorkFilePath = lblTempF.Text

        MDIParent1.pbSave.Maximum = EncoderState.TotalTraceCount
        MDIParent1.pbSave.Minimum = 0
        MDIParent1.pbSave.Value = 0
        MDIParent1.pbSave.Visible = True

        ' Only flags equal to 1 are copied; every other entry stays 0 from the ReDim.
        For k = 0 To EncoderState.TotalTraceCount - 1
            Application.DoEvents()
            MDIParent1.pbSave.Value = k
            If RuntimeState.SampleOffsets(k) = 1 Then
                _channelBuffer(k) = 1
            End If
        Next

        FileOpen(iFilee, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

        ' Each array gets TotalTraceCount + 1 entries, all starting at 0.
        ReDim _latitudes(EncoderState.TotalTraceCount)
        ReDim _longitudes(EncoderState.TotalTraceCount)
        ReDim _elevations(EncoderState.TotalTraceCount)
        ReDim _auxValuesB(EncoderState.TotalTraceCount)
        ReDim _auxValuesA(EncoderState.TotalTraceCount)

        MDIParent1.pbSave.Maximum = EncoderState.TotalTraceCount
        MDIParent1.pbSave.Minimum = 0
        MDIParent1.pbSave.Value = 0
        MDIParent1.pbSave.Visible = True

        For k = 0 To EncoderState.TotalTraceCount - 1
            Application.DoEvents()
            ' Each trace record is (SampleCount + 4) Singles of 4 bytes, and FileGet positions start at
            ' 1. For example, with SampleCount = 512 a record is 2064 bytes, so trace 2 starts at byte
            ' 4129.
            Pos = k * (EncoderState.SampleCount + 4) * 4 + 1
            MDIParent1.pbSave.Value = k
            ' Stops at the first record that would run past the end of the file, so later traces
            ' keep zero coordinates. With SampleCount = 512 and a 4128-byte file, trace 1 ends at
            ' byte 4128 and is read, while trace 2 would end at byte 6192 and stops the loop.
            If Pos + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(iFilee) Then Exit For
            FileGet(iFilee, StrSTb, Pos)
            ' Only the first three of the four trailing Singles are read; the one at SampleCount +
            ' 3 is ignored.
            GPSIndex = EncoderState.SampleCount
            ' The GPS values follow the SampleCount radar samples in each record.
            _latitudes(k) = CDbl(StrSTb(GPSIndex))

            GPSIndex = EncoderState.SampleCount + 1
            _longitudes(k) = CDbl(StrSTb(GPSIndex))
            GPSIndex = EncoderState.SampleCount + 2
            _elevations(k) = CDbl(StrSTb(GPSIndex))
        Next k
        FileClose(iFilee)

        MDIParent1.pbSave.Maximum = EncoderState.TotalTraceCount
        MDIParent1.pbSave.Minimum = 0
        MDIParent1.pbSave.Value = 0

        MDIParent1.pbSave.Visible = True

        ' converting datum to grid for each individual lat/long
        _datumParams = New GpsToolkit.GpsDatumParameters

        ' _datumParams is loaded only for this pair of settings; otherwise it stays a new,
        ' unloaded instance.
        If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
            _datumParams.LoadFromId(4326)
        End If

        ' For numeric settings, comparing with Nothing compares with 0, so the conversion is
        ' skipped when either setting is zero.
        If AppSettings3.SampleCount <> Nothing And AppSettings3.DataIndexValue <> Nothing Then

            ' The loop covers indices 1 through TotalTraceCount, which the ReDim bounds allow;
            ' trace 0 keeps zero grid values.
            For k = 1 To EncoderState.TotalTraceCount
                Application.DoEvents()
                MDIParent1.pbSave.Value = k
                If AppSettings3.DataIndexValue = 4121 And AppSettings3.SampleCount = 3021 Then
                    ' ConvertToUtm takes no arguments, so the coordinates are handed over through
                    ' these shared fields.
                    _lastLatitude = _latitudes(k)
                    _lastLongitude = _longitudes(k)
                    ConvertToUtm()
                ElseIf AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
                    _projection.Latitude = _latitudes(k)
                    _projection.Longitude = _longitudes(k)

                    _projection.ToUTM(_datumParams)
                Else
                    _projection.Latitude = _latitudes(k)
                    _projection.Longitude = _longitudes(k)

                    _projection.TransformGrid(_gridParams, _gridParametersSecondary)

                End If

                ' ConvertToUtm gives this pair's northing and easting itself; the projection gives the others'.
                If Not (AppSettings3.DataIndexValue = 4121 And AppSettings3.SampleCount = 3021) Then
                    _currentNorthing = _projection.Northing()
                    _currentEasting = _projection.Easting()
                End If

                ' Channel sets the precision. A value of 0 truncates with Fix, and 1, 2 and 3
                ' round to 1, 3 and 5 decimals through Format and CDbl. For example, 5123456.78951
                ' becomes 5123456, 5123456.8, 5123456.790 or 5123456.78951; any other Channel
                ' leaves 0.
                If AppSettings3.Channel = 0 Then
                    _auxValuesA(k) = Fix(_currentNorthing)
                    _auxValuesB(k) = Fix(_currentEasting)
                End If

                If AppSettings3.Channel = 1 Then
                    _auxValuesA(k) = CDbl(Format(_currentNorthing, "##########0.0"))
                    _auxValuesB(k) = CDbl(Format(_currentEasting, "##########0.0"))
                End If

                If AppSettings3.Channel = 2 Then
                    _auxValuesA(k) = CDbl(Format(_currentNorthing, "##########0.000"))
                    _auxValuesB(k) = CDbl(Format(_currentEasting, "##########0.000"))
                End If

                If AppSettings3.Channel = 3 Then
                    _auxValuesA(k) = CDbl(Format(_currentNorthing, "####################0.00000"))
                    _auxValuesB(k) = CDbl(Format(_currentEasting, "####################0.00000"))
                End If
            Next

        End If

        MDIParent1.pbSave.Visible = False

        picWattefall.Refresh()

    End Sub


    ''' <summary>
    ''' Publishes the coordinates as Single, which keeps about seven significant digits. A northing
    ''' near 5123456.79 is therefore stored to the nearest 0.5.
    ''' </summary>
    Public Sub LatLonPrint()
        Dim k As Long
        If AppSettings3.IsReady = True Then
            If AppSettings3.IsRecording = True Then

                MDIParent1.pbSave.Maximum = EncoderState.TotalTraceCount
                MDIParent1.pbSave.Minimum = 0
                MDIParent1.pbSave.Value = 0
                MDIParent1.pbSave.Visible = True

                AppSettings3.ChannelA = New Single(EncoderState.TotalTraceCount) {}
                AppSettings3.ChannelB = New Single(EncoderState.TotalTraceCount) {}

                AppSettings3.ChannelC = New Single(EncoderState.TotalTraceCount) {}
                AppSettings3.ChannelD = New Single(EncoderState.TotalTraceCount) {}

                For k = 0 To EncoderState.TotalTraceCount - 1
                    MDIParent1.pbSave.Value = k
                    Application.DoEvents()
                    AppSettings3.ChannelA(k) = CSng(_latitudes(k))
                    AppSettings3.ChannelB(k) = CSng(_longitudes(k))
                    AppSettings3.ChannelC(k) = CSng(_auxValuesA(k))
                    AppSettings3.ChannelD(k) = CSng(_auxValuesB(k))
                Next

                MDIParent1.pbSave.Value = 0

                ' Timestamps gets 1 at each flagged trace and 0 everywhere else.
                AppSettings3.Timestamps = New Long(EncoderState.TotalTraceCount) {}
                For k = 0 To EncoderState.TotalTraceCount - 1
                    Application.DoEvents()
                    MDIParent1.pbSave.Value = k
                    If _channelBuffer(k) = 1 Then AppSettings3.Timestamps(k) = 1
                Next

                MDIParent1.pbSave.Visible = False
            End If
        End If 'Смотрим только записанные координаты
    End Sub

    '###################################################################################################
    Sub GetRullers()
        ' Copies _coefficientsA into Factors05 and _coefficientsB into Factors06 one element at a
        ' time. Each target ends with the same number of elements as its source.
        Dim i As Integer

        ReDim EncoderState.Factors05(0)
        ReDim EncoderState.Factors06(0)

        For i = 0 To UBound(_coefficientsA)
            ReDim Preserve EncoderState.Factors05(i)
            EncoderState.Factors05(i) = _coefficientsA(i)
        Next

        For i = 0 To UBound(_coefficientsB)
            ReDim Preserve EncoderState.Factors06(i)
            EncoderState.Factors06(i) = _coefficientsB(i)
        Next
    End Sub

    Public Sub SaveGPSMarc_DZT()
        Dim i As Long
        ' SegmentStarts must not have more than TotalTraceCount + 1 elements, which is the size of
        ' _channelBuffer.
        For i = 0 To UBound(SignalBuffers.SegmentStarts)
            ' The size of SegmentStarts is kept as it is; only its existing entries are
            ' overwritten with the trace flags.
            SignalBuffers.SegmentStarts(i) = _channelBuffer(i)
        Next
    End Sub
End Class
End Namespace
