' Turns a binary trace file into display bytes for B-scan, waterfall and A-scan views. Each trace
' is _sampleCount + 4 four-byte words, and file offsets are 1-based byte positions.
' CreatBscan_Array_Cort loads the whole file and sets the trace count _sampleCount3.
' CreatBscan_Array reads one scroll window (or one trace in mode 2). The Small_Fram/Small_Back
' pair pages EncoderState.Long17 forward or back by PlaybackStep traces and falls back to EndFile
' or a restart at trace 0. All paths share _channelValues or EncoderState.Factors03 as raw input,
' EncoderState.Bytes02 as output, and _markerIndices/_negativePeaks as per-trace flags.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the traces under the current scroll position and maps samples MinIndex to MaxIndex-1
    ''' of each to bytes. Mode 2 reads a single trace for the A-scan and captures picAscan into
    ''' _ascanBitmap; other modes fill Bytes02 with _windowSize rows and redraw the waterfall and
    ''' ruler.
    ''' </summary>
    Public Sub CreatBscan_Array()
        Dim I2 As Long
        Dim II As Long
        Dim il As Long
        Dim Y As Double
        Dim yy As Long
        Dim skipp1 As Long

        Dim Bytes As Double

        Dim st_1 As Integer = FreeFile()
        On Error Resume Next
        GeneralSettings.AutoSave = False
        ' Shrinks the shared buffers so a failed read leaves nothing from the previous window.
        ReDim _markerIndices(0)
        ReDim _negativePeaks(0)
        ReDim EncoderState.Bytes02(0)
        _fileReadOffset = 0
        If lblDrawGPS_Markers.Text = 1 Then
            AppSettings3.IsRecording = True
        Else
            AppSettings3.IsRecording = False
        End If
        MinIndex = Val(lblStart.Text)
        MaxIndex = Val(lblEnd.Text)
        _imageHeight = MaxIndex - MinIndex
        _bitmapWidth = MaxIndex - MinIndex
        _tempFilePath = lblTempF.Text
        _sampleCount = lblSampl.Text

        ' Offset is the 1-based byte of the trace before the scroll value, e.g. value 3 with 512
        ' samples gives (3-1)*516*4+1 = 4129. Mode 2 keeps HSTrace at 2 or more.
        If _displayMode = 2 Then
            If HSTrace.Value < 2 Then HSTrace.Value = 2
            _fileReadOffset = (HSTrace.Value - 1) * (_sampleCount + 4) * 4 + 1
        Else
            _fileReadOffset = (HorizontalScroll.Value - 1) * (_sampleCount + 4) * 4 + 1
        End If

        ' A scroll value of 0 would give a negative offset, so it is clamped to the first byte.
        If _fileReadOffset <= 0 Then
            _fileReadOffset = 1
        End If
        FileOpen(st_1, _tempFilePath, OpenMode.Binary)
        _windowSize = lblScansBscan.Text
        If _displayMode = 2 Then
            Bytes = _sampleCount + 4 - 1
            ReDim _channelValues(Bytes)
            Bytes = MaxIndex - MinIndex - 1
            ReDim EncoderState.Bytes02(Bytes)
            FileGet(st_1, _channelValues, _fileReadOffset, , False)
        Else
            ' The window holds _windowSize whole traces, and Bytes02 holds one byte per kept
            ' sample per trace.
            Bytes = _windowSize * (_sampleCount + 4) - 1
            ReDim _channelValues(Bytes)
            Bytes = _windowSize * (MaxIndex - MinIndex) - 1
            ReDim EncoderState.Bytes02(Bytes)
            FileGet(st_1, _channelValues, _fileReadOffset, , False)
        End If
        If _displayMode = 2 Then
            ReDim EncoderState.Bytes02(Bytes)
            skipp1 = 0
            For I2 = MinIndex To MaxIndex - 1
                il = I2
                ' Maps amplitude to a byte: with _amplitudeScale 100, -100 gives 0, 0 gives 127,
                ' 100 gives 254 and 150 gives 317.5, clamped to 255.
                Y = (_channelValues(il) + _amplitudeScale) / _amplitudeScale * 127
                If Y > 255 Then Y = 255
                If Y < 0 Then Y = 0
                EncoderState.Bytes02(skipp1) = Y
                skipp1 += 1
            Next
        End If

        I2 = 0
        FileClose(st_1)
        st_1 = 0
        skipp1 = 0
        If EncoderState.MarkerCount > 0 Then
            ' Flag arrays are indexed by row within the window, so they must have at least
            ' _windowSize entries.
            ReDim _markerIndices(_sampleCount3)
            ReDim _negativePeaks(_sampleCount3)
        End If

        If _displayMode <> 2 Then
            For yy = 0 To _windowSize - 1
                For II = MinIndex To MaxIndex - 1
                    ' Row yy starts at word yy*(_sampleCount+4), and II picks the sample inside
                    ' it, so Bytes02 is filled row by row.
                    il = yy * (_sampleCount + 4) + II

                    If EncoderState.ReversePolarity = 1 Then
                        ' The first word of each trace keeps its sign, so the marker comparison
                        ' below still matches AmplitudeMax or its negation.
                        If II <> 0 Then
                            _channelValues(il) = _channelValues(il) * -1
                        End If
                    End If
                    Y = (_channelValues(il) + _amplitudeScale) / _amplitudeScale * 127
                    If Y > 255 Then Y = 255
                    If Y < 0 Then Y = 0
                    EncoderState.Bytes02(skipp1) = Y
                    skipp1 += 1

                Next

                ' A trace is flagged when its first word equals +AmplitudeMax (marker) or -AmplitudeMax
                ' (negative peak).
                If EncoderState.MarkerCount > 0 Then
                    I2 = yy * (_sampleCount + 4)
                    If _channelValues(I2) = EncoderState.AmplitudeMax Then _markerIndices(yy) = 1
                    If _channelValues(I2) = EncoderState.AmplitudeMax * -1 Then _negativePeaks(yy) = 1
                End If

            Next
            ' Converts the absolute tick position into a row of this window, e.g. 500 ticks at
            ' scroll 480 gives row 21.
            If PlotSettings.ElapsedTicks <> 0 Then
                _scanIndex = PlotSettings.ElapsedTicks - HorizontalScroll.Value + 1
            End If

            If RuntimeOptions.Locked Then
                Call BeginDraw()
            Else
                picWattefall.Image = SourcePicture.Image
            End If
            picWattefall.Invalidate()
            G_Ruler.Refresh()
        End If

        picAscan.Refresh()

        ' Bytes02 is released once the views have been refreshed from it.
        ReDim EncoderState.Bytes02(0)
        If _displayMode = 2 Then
            On Error GoTo L0
            If _ascanBitmap IsNot Nothing Then _ascanBitmap.Dispose()
            _ascanBitmap = New Bitmap(picAscan.Width, picAscan.Height)

            Bytes = _ascanBitmap.Height
            Dim size1 As Int16 = _ascanBitmap.Width
            ' Trims the height down to a multiple of 4 in at most 21 steps, e.g. 202 becomes 200.
            If Bytes / 4 <> Fix(Bytes / 4) Then
                For II = 0 To 20
                    Bytes -= 1
                    If Bytes / 4 = Fix(Bytes / 4) Then
                        Exit For
                    End If
                Next
            End If
            picAscan.DrawToBitmap(_ascanBitmap, New Rectangle(0, 0, size1, Bytes))
            picAscan.DrawToBitmap(_ascanBitmap, New Rectangle(0, 0, _ascanBitmap.Width, _ascanBitmap.Height))
        End If
L0:
    End Sub
    Private Sub ReadFrameToBytes()
        Dim ILL As Long
        Dim ValL As Single
        ' Sizes the buffer for every trace from Long17 to the end, at _sampleCount words per
        ' trace.
        Dim ArrSize As Long = ((_sampleCount3 - EncoderState.Long17) * _sampleCount - 1)
        ReDim EncoderState.Factors03(ArrSize)
        Dim iutilSt As Integer = FreeFile()
        FileOpen(iutilSt, _tempFilePath, OpenMode.Binary)
        ' Reads from the byte where trace Long17 starts, using _frameByteStride per trace.
        FileGet(iutilSt, EncoderState.Factors03, EncoderState.Long17 * _frameByteStride + 1, , False)
        FileClose(iutilSt)
        ArrSize = UBound(EncoderState.Factors03)
        For ILL = 0 To ArrSize
            ValL = (EncoderState.Factors03(ILL) + _amplitudeScale) / _amplitudeScale * 127
            If ValL > 255 Then ValL = 255
            If ValL < 0 Then ValL = 0
            ' Writes into Bytes02 without resizing it, so the caller must already have sized it to
            ' the Factors03 length.
            EncoderState.Bytes02(ILL) = ValL
        Next
        Call UpdateWaterfall()
    End Sub
    ''' <summary>
    ''' Loads the entire temp file, derives the trace count, and converts every trace into Bytes02
    ''' for the full waterfall, flagging marker traces along the way.
    ''' </summary>
    Public Sub CreatBscan_Array_Cort()
        Dim upperBound As Long
        Dim I2 As Long
        Dim II As Long
        Dim il As Long
        Dim Y As Single
        Dim yy As Long
        Dim skipp1 As Long

        On Error Resume Next
        Dim st_1 As Integer = FreeFile()
        _scrollMaximum = -1
        GeneralSettings.AutoSave = True
        _tempFilePath = lblTempF.Text
        FileOpen(st_1, _tempFilePath, OpenMode.Binary)
        Dim fsize As Long = LOF(st_1)
        ' The file is read as 4-byte words, so 4000 bytes give upper bound 999.
        upperBound = (fsize / 4) - 1
        ReDim _channelValues(upperBound)
        FileGet(st_1, _channelValues, 1, , False)
        FileClose(st_1)

        ' Trace count from file length, e.g. 206400 bytes with 512 samples is 51600 words / 516 =
        ' 100 traces.
        _sampleCount3 = fsize / 4 / (_sampleCount + 4)

        lblAmScans.Text = _sampleCount3

        upperBound = _sampleCount3 * (MaxIndex - MinIndex)
        ReDim EncoderState.Bytes02(upperBound)

        _imageHeight = MaxIndex - MinIndex

        _bitmapWidth = MaxIndex - MinIndex

        ReDim _markerIndices(_sampleCount3)
        ReDim _negativePeaks(_sampleCount3)
        skipp1 = 0

        For yy = 0 To _sampleCount3 - 1
            For II = MinIndex To MaxIndex - 1
                il = yy * (_sampleCount + 4) + II
                ' A short final trace stops this trace's conversion instead of indexing past the
                ' loaded words.
                If il > UBound(_channelValues, 1) - 1 Then
                    Exit For
                End If
                If EncoderState.ReversePolarity = 1 Then
                    If II <> 0 Then
                        _channelValues(il) = _channelValues(il) * -1
                    End If
                End If
                Y = (_channelValues(il) + _amplitudeScale) / _amplitudeScale * 127
                If Y > 255 Then Y = 255
                If Y < 0 Then Y = 0
                EncoderState.Bytes02(skipp1) = Y
                skipp1 += 1
            Next
        Next

        ' The marker scan stops two traces before the end, so the last two traces are never
        ' flagged.
        For yy = 0 To _sampleCount3 - 3
            If EncoderState.MarkerCount > 0 Then
                I2 = yy * (_sampleCount + 4)
                If _channelValues(I2) = EncoderState.AmplitudeMax Then _markerIndices(yy) = 1
                If _channelValues(I2) = EncoderState.AmplitudeMax * -1 Then _negativePeaks(yy) = 1
            End If
        Next
        If PlotSettings.ElapsedTicks <> 0 Then
            _scanIndex = PlotSettings.ElapsedTicks
        End If

        If RuntimeOptions.Locked Then
            Call UpdateWaterfall()
        Else
            picWattefall.Image = SourcePicture.Image
        End If
        SignalBuffers.ElapsedSamples = 1
    End Sub
    ''' <summary>
    ''' Jumps to the last window. Long17 is set to the trace count, playback is stopped, Factors03
    ''' is sized for one window, and CreatBscan_Array rereads from the maximum scroll value.
    ''' </summary>
    Public Sub EndFile()
        _tempFilePath = lblTempF.Text
        HorizontalScroll.Value = HorizontalScroll.Maximum
        EncoderState.Flag22 = False
        EncoderState.Long17 = _sampleCount3
        EncoderState.PlaybackStopRequested = True
        _pageIndex = (_sampleCount + 4) * _windowSize
        ReDim EncoderState.Factors03(_pageIndex)
        CreatBscan_Array()
    End Sub
    ''' <summary>
    ''' Pages forward by EncoderState.PlaybackStep traces. When too few bytes remain, it shows the end of
    ''' the file instead.
    ''' </summary>
    Public Sub CreatBscan_Array_Small_Fram()
        Dim I2 As Long
        Dim il As Long
        Dim Y As Single

        On Error GoTo L0
        Dim st_1 As Integer = FreeFile()
        EncoderState.Flag22 = False
        ' Long17 is the first trace of the next page, turned into a 1-based byte offset.
        _fileReadOffset = EncoderState.Long17 * _frameByteStride + 1
        ' TraceFileLength minus the next read offset must cover Int11 Singles (4 bytes each).
        If (EncoderState.TraceFileLength - (_fileReadOffset + (EncoderState.Int11 * 4))) < 0 Then
            Call EndFile()
            Exit Sub
        End If
        FileOpen(st_1, _tempFilePath, OpenMode.Binary)
        ' Reads as many words as Factors03 already holds, so its size set by earlier calls fixes
        ' the page length.
        FileGet(st_1, EncoderState.Factors03, _fileReadOffset, , False)
        FileClose(st_1)
        Dim isE As Integer = -1

        If EncoderState.MarkerCount > 0 Then
            ReDim _markerIndices(_sampleCount3)
            ReDim _negativePeaks(_sampleCount3)

            For I2 = 0 To EncoderState.PlaybackStep - 1
                ' Flags are checked at the first word of each of PlaybackStep traces, with a
                ' stride of EncoderState.SampleCount words.
                il = I2 * EncoderState.SampleCount
                If EncoderState.Factors03(il) = EncoderState.AmplitudeMax Then _markerIndices(I2) = 1
                If EncoderState.Factors03(il) = EncoderState.AmplitudeMax * -1 Then _negativePeaks(I2) = 1
            Next
        End If

        Dim dwC As Long = UBound(EncoderState.Factors03)
        ' Bytes02 only grows here, so a larger buffer left by an earlier call keeps its tail
        ' bytes.
        If UBound(EncoderState.Bytes02) < dwC Then ReDim EncoderState.Bytes02(dwC)
        For I2 = 0 To dwC
            Y = (EncoderState.Factors03(I2) + _amplitudeScale) / _amplitudeScale * 127
            If Y > 255 Then Y = 255
            If Y < 0 Then Y = 0
            EncoderState.Bytes02(I2) = Y
        Next
        ' Long17 and the scroll bar advance together so the next call reads the following page.
        EncoderState.Long17 = EncoderState.Long17 + EncoderState.PlaybackStep
        HorizontalScroll.Value = HorizontalScroll.Value + EncoderState.PlaybackStep

        Call RewindWaterfall()
' Errors jump here, so the file handle is closed on both the normal and failing paths.
L0:
        FileClose(st_1)
    End Sub
    ''' <summary>
    ''' Pages backward by EncoderState.PlaybackStep traces.
    ''' </summary>
    Public Sub CreatBscan_Array_Small_Back()
        On Error GoTo L0

        Dim I2 As Long
        Dim il As Long
        Dim Y As Single
        Dim st_1 As Integer = FreeFile()
        EncoderState.Flag22 = True
        ' Steps back before reading, so the page read starts PlaybackStep traces earlier than the
        ' last one.
        EncoderState.Long17 = EncoderState.Long17 - EncoderState.PlaybackStep
        HorizontalScroll.Value = Math.Max(HorizontalScroll.Minimum, HorizontalScroll.Value - EncoderState.PlaybackStep)
        _fileReadOffset = EncoderState.Long17 * _frameByteStride + 1
        ' When there is no full step left, or the scroll bar is at its minimum, playback stops and
        ' the view restarts from trace 0 with a one-window Factors03.
        If EncoderState.Long17 < EncoderState.PlaybackStep Or HorizontalScroll.Value <= HorizontalScroll.Minimum Then
            EncoderState.PlaybackStopRequested = True
            HorizontalScroll.Value = 1
            Dim SS1 As Long = ((_sampleCount + 4) * _windowSize)
            EncoderState.Long17 = 0
            ReDim EncoderState.Factors03(SS1)
            Call CreatBscan_Array()
            Exit Sub
        End If
        FileOpen(st_1, _tempFilePath, OpenMode.Binary)
        FileGet(st_1, EncoderState.Factors03, _fileReadOffset, , False)
        FileClose(st_1)
        Dim isE As Integer = -1
        If EncoderState.MarkerCount > 0 Then
            ReDim _markerIndices(_sampleCount3)
            ReDim _negativePeaks(_sampleCount3)

            For I2 = 0 To EncoderState.PlaybackStep - 1
                il = I2 * EncoderState.SampleCount
                If EncoderState.Factors03(il) = EncoderState.AmplitudeMax Then _markerIndices(I2) = 1
                If EncoderState.Factors03(il) = EncoderState.AmplitudeMax * -1 Then _negativePeaks(I2) = 1
            Next
        End If

        Dim dwC As Long = UBound(EncoderState.Factors03)
        ' Same grow-only sizing and byte mapping as the forward pager. The backward pager then
        ' redraws through AdvanceWaterfall.
        If UBound(EncoderState.Bytes02) < dwC Then ReDim EncoderState.Bytes02(dwC)
        For I2 = 0 To dwC
            Y = (EncoderState.Factors03(I2) + _amplitudeScale) / _amplitudeScale * 127
            If Y > 255 Then Y = 255
            If Y < 0 Then Y = 0
            EncoderState.Bytes02(I2) = Y
        Next
        Call AdvanceWaterfall()
L0:
        FileClose(st_1)
    End Sub
End Class
End Namespace
