' Stretches each trace record of the binary work file to a new sample count, band-limits it in the
' frequency domain and writes it to a temporary file with the same record layout. ResampleFile3
' makes two passes over the records. The first runs up to twelve leading traces through the
' stretch, FFT filter and inverse FFT to estimate one amplitude gain. The second runs every record
' through the same chain, scales it by that gain and writes it out. Both passes share _realPart2,
' _imagPart, the stretched buffer and the settings in App.SignalBuffers, so those must hold their
' values before the call. Median sorts a numeric array and stores its middle value in _dataOffset.
Option Strict Off
Option Explicit On

Imports MathLibX

Namespace PelmeLin
    Partial Public Class Resampling
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Input records are SampleCount + 4 singles, and only the first SampleCount - 2 of them
        ''' are stretched. Output records are _sampleCount + 4 singles, with three tail values
        ''' carried over and a zero appended.
        ''' </summary>
        Private Sub ResampleFile3()
            ' The output path is kept in FileTitle and Text59, and in the IsCancelled branch at
            ' the end it becomes the work file.
            App.SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()
            Dim outIdx As Integer
            Dim trace, filePos, j As Long
            Dim pointCount As Integer = CInt(App.Globals.SampleCount)
            Dim lastPoint As Long = App.Globals.SampleCount - 1
            ' An upper bound of SampleCount + 3 gives the SampleCount + 4 elements of one record. CShort
            ' limits SampleCount to 32764.
            Dim traceLen As Short = CShort(App.Globals.SampleCount + 4 - 1)
            ' traceBuf has exactly one record's worth of elements, so each FileGet fills one
            ' record.
            Dim traceBuf(traceLen) As Single
            _outputStream = IO.File.OpenWrite(App.SignalBuffers.FileTitle)
            App.Globals.Text59 = App.SignalBuffers.FileTitle
            Dim fileNo As Integer = FreeFile()
            FileOpen(fileNo, App.Globals.WorkFilePath, OpenMode.Binary)
            Dim fileLen As Long = LOF(fileNo)
            ' This is the count of whole records. A file of 20640 bytes with SampleCount 512 holds 10
            ' traces.
            App.Globals.TotalTraceCount = CInt(fileLen / 4 / (App.Globals.SampleCount + 4))
            If Not App.RunFlags.IsInteractive And Not App.RunFlags.IsCancelled Then
                PrBar.Minimum = 0
                PrBar.Maximum = App.Globals.TotalTraceCount
                PrBar.Value = 0
            End If
            Dim pos, k, tailIdx As Long
            Dim sample As Single
            Dim total As Long = 0

            'Новая длина трассы
            If _resampleMode = 0 Then _sampleCount = CInt(App.Globals.SampleCount * _stride)
            ' Mode 0 multiplies the old count by _stride (512 × 2 gives 1024). Mode 1 takes the
            ' count typed in TextBox1, and Val yields 0 for text that does not start with a
            ' number.
            If _resampleMode = 1 Then _sampleCount = CInt(Val(TextBox1.Text))

            'Длина должна быть кратна 4
            If _sampleCount / 4 <> Fix(_sampleCount / 4) Then
                ' The count is raised one at a time until it divides by 4, and any integer gets
                ' there within three steps. Example: 1001 becomes 1004, and with SampleCount 500,
                ' _stride becomes CShort(2.008) = 2. _stride is recomputed only when this rounding
                ' happens.
                For j = 0 To 4
                    _sampleCount = _sampleCount + 1
                    If _sampleCount / 4 = Fix(_sampleCount / 4) Then
                        _stride = CShort(_sampleCount / App.Globals.SampleCount)
                        Exit For
                    End If
                Next
            End If

            ' stretched is sized to _sampleCount + 2 elements and is reused for every trace of
            ' both passes.
            lastPoint = _sampleCount + 1
            Dim remaining As Integer
            Dim stretched(lastPoint) As Single
            AllocateFftBuffers()
            ' The forward transform is called with WindowType directly and the inverse with
            ' _fftLength, so both run at the same length.
            _fftLength = App.SignalBuffers.WindowType
            ' During the probe pass the bar runs from 0 to 11, which is the largest probe index.
            PrBar.Maximum = 11
            PrBar.Minimum = 0
            PrBar.Value = 0
            Dim freq As Single
            Dim stepNo As Long
            Dim angle As Double
            Dim inMax As Long = 0
            Dim outMax As Long = 0
            Dim gain As Short = 1
            ' _indexMap collects one gain per probed trace. Entry 0 starts at 0, so if not even
            ' the first record can be read, the averaged gain is 0.
            ReDim _indexMap(0)
            Dim probeCount As Short
            ' Because the loop bound is inclusive, at most 12 traces (indices 0 to 11) are probed.
            ' With 5 traces in the file, indices 0 to 5 are tried, and index 5 is stopped by the
            ' length check.
            If App.Globals.TotalTraceCount > 11 Then
                probeCount = 11
            Else
                probeCount = CShort(App.Globals.TotalTraceCount)
            End If
            Dim gainSum As Long

            'Первый проход: оценка коэффициента усиления по первым трассам
            For trace = 0 To probeCount
                Application.DoEvents()
                inMax = 0
                outMax = 0
                PrBar.Value = CInt(trace)
                ' Each record is SampleCount + 4 singles of 4 bytes, and FileGet positions are 1-based.
                ' With SampleCount 512 a record is 2064 bytes and trace 2 starts at byte 4129.
                filePos = trace * (App.Globals.SampleCount + 4) * 4 + 1
                ' The whole record must lie inside the file, so a trailing partial record ends the
                ' pass.
                If filePos + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(fileNo) Then
                    Exit For
                End If
                FileGet(fileNo, traceBuf, filePos)

                If _resampleMode = 0 Then
                    outIdx = 0
                    ' Input samples 0 to SampleCount - 3 land at multiples of _stride; with stride
                    ' 2 they go to indices 0, 2, 4 and so on.
                    For j = 0 To App.Globals.SampleCount - 3
                        stretched(outIdx) = traceBuf(j)
                        outIdx = outIdx + _stride
                        ' Samples near both ends and samples above AmplitudeMax are skipped when
                        ' finding the input peak, so edge values and already clipped values do not
                        ' set the gain.
                        If j > 4 And j < App.Globals.SampleCount - 5 Then
                            If Math.Abs(traceBuf(j)) > inMax Then
                                If Math.Abs(traceBuf(j)) <= App.Globals.AmplitudeMax Then
                                    inMax = CLng(Math.Abs(traceBuf(j)))
                                End If
                            End If
                        End If
                    Next
                End If

                If _resampleMode = 1 Then
                    outIdx = 0
                    remaining = CInt(App.Globals.SampleCount)
                    ' Samples are spaced by _stride until the input samples still to come would no
                    ' longer fit before _sampleCount, then they are spaced by 1. With SampleCount
                    ' 10, _sampleCount 16 and stride 2, they land at 0, 2, 4, 6, 8, 10, 12, 13,
                    ' 14.
                    For j = 0 To App.Globals.SampleCount - 3
                        stretched(outIdx) = traceBuf(j)
                        remaining = CInt(App.Globals.SampleCount - j)
                        If remaining + outIdx < _sampleCount Then
                            outIdx = outIdx + _stride
                        Else
                            outIdx = outIdx + 1
                        End If
                        If j > 4 And j < App.Globals.SampleCount - 5 Then
                            If Math.Abs(traceBuf(j)) > inMax Then
                                If Math.Abs(traceBuf(j)) <= App.Globals.AmplitudeMax Then
                                    inMax = CLng(Math.Abs(traceBuf(j)))
                                End If
                            End If
                        End If
                    Next
                End If

                ReDim _realPart2(App.SignalBuffers.WindowType)
                ReDim _imagPart(App.SignalBuffers.WindowType)
                ' The probe pass copies stretched(2 .. _sampleCount - 2) into _realPart2 starting
                ' at index 0, a shift of two samples that the second pass does not make. Because
                ' the arrays are freshly ReDim'd, every other entry is zero.
                For j = 2 To _sampleCount - 2
                    _realPart2(j - 2) = stretched(j)
                    _imagPart(j) = 0
                Next

                pos = _fft.CFFT(_realPart2, _imagPart, App.SignalBuffers.WindowType)

                'Полосовой фильтр
                For j = 0 To App.SignalBuffers.WindowType - 1
                    freq = j * App.SignalBuffers.NoiseFloor
                    If freq <= _lowCutoff Then
                        _realPart2(j) = 0
                        _imagPart(j) = 0
                    End If
                    If freq > App.SignalBuffers.YMax Then
                        _realPart2(j) = 0
                        _imagPart(j) = 0
                    End If
                Next

                stepNo = 0
                ' Bins CursorSample to ZoomFactor get a rising sine taper. The angle starts at
                ' 180°, where the sine is 0, and drops by FirstIndex degrees per bin, so with
                ' FirstIndex 10 the weight reaches 1 at 90° after nine steps.
                For j = App.SignalBuffers.CursorSample To CLng(App.SignalBuffers.ZoomFactor)
                    angle = (180 - App.SignalBuffers.FirstIndex * stepNo) * (Math.PI / 180)
                    _realPart2(j) = Math.Sin(angle) * _realPart2(j)
                    _imagPart(j) = Math.Sin(angle) * _imagPart(j)
                    stepNo = stepNo + 1
                Next

                stepNo = 0
                ' Bins PanOffset to MarkerSample get a falling taper that starts at sin 90° = 1
                ' and drops by LastIndex degrees per bin. With LastIndex 15 the weight reaches 0
                ' after six steps.
                For j = CLng(App.SignalBuffers.PanOffset) To App.SignalBuffers.MarkerSample
                    angle = (90 - App.SignalBuffers.LastIndex * stepNo) * (Math.PI / 180)
                    _realPart2(j) = Math.Sin(angle) * _realPart2(j)
                    _imagPart(j) = _imagPart(j) * Math.Sin(angle)
                    stepNo = stepNo + 1
                Next

                pos = _fft.ICFFT(_realPart2, _imagPart, _fftLength)

                ' The output is clipped to ±AmplitudeMax and stored one index lower in stretched.
                ' Only indices 5 to _sampleCount - 2 feed outMax, mirroring the edge exclusion
                ' used for inMax.
                For pos = 2 To _sampleCount - 1
                    If _realPart2(pos) > App.Globals.AmplitudeMax Then _realPart2(pos) = App.Globals.AmplitudeMax
                    If _realPart2(pos) < -App.Globals.AmplitudeMax Then _realPart2(pos) = -App.Globals.AmplitudeMax
                    stretched(pos - 1) = CSng(_realPart2(pos))
                    If pos > 4 And pos < _sampleCount - 1 Then
                        If Math.Abs(stretched(pos - 1)) > outMax Then outMax = CLng(Math.Abs(stretched(pos - 1)))
                    End If
                Next

                stretched(0) = traceBuf(0)
                ' A zero output peak would make the gain divide by zero, so outMax is raised to at
                ' least 1.
                If outMax = 0 Then outMax = 1
                ' CShort rounds to the nearest whole number, with halves going to even. inMax 800
                ' and outMax 300 give 2.67, stored as 3, and any ratio below 0.5 gives 0.
                gain = CShort(inMax / outMax)
                ReDim Preserve _indexMap(trace)
                _indexMap(trace) = gain
            Next

            'Средний коэффициент усиления
            gainSum = 0
            ' The sum covers entries 0 to UBound - 1 and is divided by UBound. With 12 entries,
            ' entries 0 to 10 are summed and divided by 11.
            For j = 0 To UBound(_indexMap) - 1
                gainSum = gainSum + _indexMap(j)
            Next
            ' With a single probed trace, its own gain is taken, as the median of one entry.
            If UBound(_indexMap) > 0 Then gain = CShort(gainSum / UBound(_indexMap)) Else gain = _indexMap(0)

            ' The bar is rescaled to the total trace count because the second pass steps once per
            ' record.
            PrBar.Maximum = App.Globals.TotalTraceCount
            PrBar.Minimum = 0
            PrBar.Value = 0

            'Второй проход: обработка и запись всех трасс
            For trace = 1 To App.Globals.TotalTraceCount
                Application.DoEvents()
                inMax = 0
                outMax = 0
                PrBar.Value = CInt(trace)
                ' Records are read from trace - 1, so this pass processes records 0 to TotalTraceCount - 1.
                filePos = (trace - 1) * (App.Globals.SampleCount + 4) * 4 + 1
                ' The trace count was rounded by CInt, so a trailing partial record can be
                ' counted. This check stops the pass before reading past the end of the file.
                If filePos + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(fileNo) Then
                    Exit For
                End If
                FileGet(fileNo, traceBuf, filePos)

                If _resampleMode = 0 Then
                    outIdx = 0
                    For j = 0 To App.Globals.SampleCount - 3
                        stretched(outIdx) = traceBuf(j)
                        outIdx = outIdx + _stride
                    Next
                End If

                If _resampleMode = 1 Then
                    outIdx = 0
                    remaining = CInt(App.Globals.SampleCount)
                    For j = 0 To App.Globals.SampleCount - 3
                        stretched(outIdx) = traceBuf(j)
                        remaining = CInt(App.Globals.SampleCount - j)
                        If remaining + outIdx < _sampleCount Then
                            outIdx = outIdx + _stride
                        Else
                            outIdx = outIdx + 1
                        End If
                    Next
                End If

                ReDim _realPart2(App.SignalBuffers.WindowType)
                ReDim _imagPart(App.SignalBuffers.WindowType)
                ' Unlike in the probe pass, samples keep their indices 1 to _sampleCount, and
                ' index 0 of the FFT input stays zero.
                For j = 1 To _sampleCount
                    _realPart2(j) = stretched(j)
                    _imagPart(j) = 0
                Next

                pos = _fft.CFFT(_realPart2, _imagPart, App.SignalBuffers.WindowType)

                For j = 0 To App.SignalBuffers.WindowType - 1
                    freq = j * App.SignalBuffers.NoiseFloor
                    If freq <= _lowCutoff Then
                        _realPart2(j) = 0
                        _imagPart(j) = 0
                    End If
                    If freq > App.SignalBuffers.YMax Then
                        _realPart2(j) = 0
                        _imagPart(j) = 0
                    End If
                Next

                stepNo = 0
                For j = App.SignalBuffers.CursorSample To CLng(App.SignalBuffers.ZoomFactor)
                    angle = (180 - App.SignalBuffers.FirstIndex * stepNo) * (Math.PI / 180)
                    _realPart2(j) = Math.Sin(angle) * _realPart2(j)
                    _imagPart(j) = Math.Sin(angle) * _imagPart(j)
                    stepNo = stepNo + 1
                Next

                stepNo = 0
                For j = CLng(App.SignalBuffers.PanOffset) To App.SignalBuffers.MarkerSample
                    angle = (90 - App.SignalBuffers.LastIndex * stepNo) * (Math.PI / 180)
                    _realPart2(j) = Math.Sin(angle) * _realPart2(j)
                    _imagPart(j) = _imagPart(j) * Math.Sin(angle)
                    stepNo = stepNo + 1
                Next

                pos = _fft.ICFFT(_realPart2, _imagPart, _fftLength)

                ' Clipped values overwrite stretched at the same index. Index 0 is then restored
                ' from the input record.
                For j = 1 To _sampleCount - 1
                    If _realPart2(j) > App.Globals.AmplitudeMax Then _realPart2(j) = App.Globals.AmplitudeMax
                    If _realPart2(j) < -App.Globals.AmplitudeMax Then _realPart2(j) = -App.Globals.AmplitudeMax
                    stretched(j) = CSng(_realPart2(j))
                Next

                stretched(0) = traceBuf(0)

                'Запись данных трассы
                For k = 0 To _sampleCount - 1
                    If k = 0 Then sample = stretched(k)
                    If k > 0 Then sample = stretched(k) * gain
                    If sample > App.Globals.AmplitudeMax Then sample = App.Globals.AmplitudeMax
                    If sample < -App.Globals.AmplitudeMax Then sample = -App.Globals.AmplitudeMax
                    _valueBytes = BitConverter.GetBytes(sample)
                    For _byteIndex = 0 To 3
                        _outputStream.WriteByte(_valueBytes(_byteIndex))
                    Next
                Next

                'Служебные точки в конце трассы
                sample = traceBuf(CInt(App.Globals.SampleCount))
                ' Input elements SampleCount to SampleCount + 2 follow the samples unchanged, and
                ' a zero takes the fourth slot in place of the input's last element. This gives
                ' each output record _sampleCount + 4 singles, the layout the record-size formula
                ' expects.
                _valueBytes = BitConverter.GetBytes(sample)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                Next

                tailIdx = App.Globals.SampleCount + 1
                sample = traceBuf(tailIdx)
                _valueBytes = BitConverter.GetBytes(sample)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                Next

                tailIdx = App.Globals.SampleCount + 2
                sample = traceBuf(tailIdx)
                _valueBytes = BitConverter.GetBytes(sample)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                Next

                sample = 0
                _valueBytes = BitConverter.GetBytes(sample)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                Next
            Next

            ' Both files are closed before the work path is switched, so the temp file is complete
            ' when it becomes the work file.
            _outputStream.Close()
            FileClose(fileNo)

            ' Only when IsCancelled is set does the temp file replace the work file, with its path
            ' shown in dlgBath's label. Otherwise SelectOutputFile is called unless AutoSave is
            ' on.
            If App.RunFlags.IsCancelled Then
                App.Globals.WorkFilePath = App.SignalBuffers.FileTitle
                ' Later reads of the temp file must use the new record length, so SampleCount takes the
                ' resampled count.
                App.Globals.SampleCount = _sampleCount
                My.Forms.dlgBath.Label1.Text = App.Globals.WorkFilePath
            End If
            If Not App.RunFlags.IsCancelled And Not App.AppSettings.AutoSave Then SelectOutputFile()
        End Sub

        ''' <summary>
        ''' Works on the array returned by SortAscending and picks the middle element by position.
        ''' The value found is stored in _dataOffset, and the progress bar is reset.
        ''' </summary>
        Public Function Median(ByVal NumericArray As Object) As Double
            Dim ArrayLen As Long
            Dim TempArray As Object
            Dim HoldNthObject As Double
            Dim AverageOfMiddles As Double
            Dim NthElement As Long
            Dim nPlus1th As Long

            TempArray = SortAscending(NumericArray)
            ' Ensure there is something in the array sent.
            If Not IsArray(TempArray) Then Exit Function

            ' Getting the length of the array
            ArrayLen = UBound(TempArray) - LBound(TempArray) + 1

            ' For a zero-based array of 5 elements (UBound 4), NthElement is 2, the true middle.
            ' For 4 elements (UBound 3), it is Int(1.5) + 1 = 2, and the even branch averages
            ' indices 1 and 2.
            If UBound(TempArray) Mod 2 = 0 Then
                NthElement = UBound(TempArray) / 2 + LBound(TempArray) / 2
            Else
                NthElement = Int(UBound(TempArray) / 2) + Int(LBound(TempArray) / 2) + 1
            End If

            ' Getting the middle value or the average of the
            ' middle values of an even-numbered array.
            If ArrayLen Mod 2 Then
                AverageOfMiddles = TempArray(NthElement)
            Else
                nPlus1th = NthElement + 1
                HoldNthObject = TempArray(NthElement - 1) + TempArray(nPlus1th - 1)
                AverageOfMiddles = HoldNthObject / 2
            End If

            ' CInt rounds the middle value with halves going to even, so a middle of 2.5 is stored
            ' as 2.
            _dataOffset = CInt(AverageOfMiddles)

            PrBar.Value = 0
        End Function

    End Class
End Namespace
