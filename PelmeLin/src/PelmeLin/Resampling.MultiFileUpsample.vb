' Upsamples every trace of a binary work file, applies a frequency-domain band filter, and writes
' the results to a new temporary file. Each input record holds SampleCount 4-byte singles plus
' four trailer values. The code first reads up to twelve traces as a calibration pass, recording
' for each the ratio of its raw peak to its filtered peak in _indexMap. A second pass runs the
' same spread, filter and inverse transform on every trace and scales the samples by mun. It
' writes records of _sampleCount samples plus the trailer, then points EncoderState at the new
' file and calls ResampleToTargetLength.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class Resampling
    Inherits System.Windows.Forms.Form

    ' Declaration


    ' Resample
    Private Sub ResampleRecording()
        ' Create files to store data
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()

        Dim nt% = EncoderState.SampleCount, no As Long, lop As Long, max As Long = EncoderState.SampleCount - 1, trc As Long
        ' tr runs from 0 to SampleCount + 3, so one FileGet fills exactly one whole record, trailer
        ' included.
        Dim x As Long, y As Integer, idx As Long, sample As Short = EncoderState.SampleCount + 4 - 1
        Dim tr() As Single = New Single(sample) {}
        'Create a file to hold the resampled data:
        _outputStream = File.OpenWrite(SignalBuffers.FileTitle)

        EncoderState.Text59 = SignalBuffers.FileTitle
        'Open the input file
        Dim fhin As Integer = FreeFile()
        ' Binary mode makes FileGet positions 1-based byte offsets, so record trc starts at trc *
        ' (SampleCount + 4) * 4 + 1.
        FileOpen(fhin, EncoderState.WorkFilePath, OpenMode.Binary)
        'Determine the number of traces to be processed
        Dim lenghtX As Long = LOF(fhin)
        ' Each record holds SampleCount samples plus four trailer values, all 4-byte singles. For
        ' example, with SampleCount = 512, a file of 206400 bytes gives 206400 / 4 / 516 = 100 traces.
        EncoderState.TotalTraceCount = lenghtX / 4 / (EncoderState.SampleCount + 4)

        'Setup the progress bar
        If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then
            ' The bar is set up here only for a non-interactive run that has not been cancelled,
            ' but it is reset without that condition before each pass below.
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount
            PrBar.Value = 0
        End If

        Dim ns As Long, vv As Long, S1 As Single
        Dim MaxAmp As Long = 0

        ' The stride is how far apart the original samples are placed in the upsampled buffer. It
        ' keeps the settings value unless the requested length has to be rounded below.
        _stride = AppSettings.NumHorSmth

        _sampleCount = TextBox1.Text

        ' A requested length that is not a multiple of 4 is raised to the next one, and the stride
        ' is then recomputed from it. For example, 1001 becomes 1004, and the stride becomes 1004
        ' / SampleCount.
        If _sampleCount / 4 <> Fix(_sampleCount / 4) Then
            For lop = 0 To 4
                _sampleCount = _sampleCount + 1
                If _sampleCount / 4 = Fix(_sampleCount / 4) Then
                    _stride = _sampleCount / EncoderState.SampleCount
                    Exit For
                End If
            Next lop
        End If

        max = _sampleCount + 1
        ' ab holds _sampleCount + 2 values. Slots between the spread samples are not cleared
        ' between traces.
        Dim ab(max) As Single
        'Parameters for the Fast Fourier Transform:
        Call AllocateFftBuffers()

        'Number of points for the FFT
        _fftLength = SignalBuffers.WindowType

        'set up progress meter
        PrBar.Maximum = 11
        PrBar.Minimum = 0
        PrBar.Value = 0
        Dim freq As Single, Ang As Double
        Dim n1 As Long = 0
        Dim n2 As Long = 0
        Dim mun As Short = 1
        ReDim _indexMap(0)
        ' The loop runs from 0, so when there are more than 11 traces it reads 12 of them,
        ' matching the progress bar maximum of 11.
        Dim MaxAmplifier As Short = If(EncoderState.TotalTraceCount > 11, 11, EncoderState.TotalTraceCount)
        For trc = 0 To MaxAmplifier
            Application.DoEvents()
            n1 = 0 : n2 = 0
            ' Set the progress bar
            PrBar.Value = trc
            'Compute the pointer for the loc:
            no = (trc * (EncoderState.SampleCount + 4) * 4) + 1
            'setup buffer for trace and load:
            If (no + (EncoderState.SampleCount + 4) * 4) - 1 > LOF(fhin) Then
                ' A record that would run past the end of the file stops the pass instead of
                ' reading a short buffer.
                Exit For
            End If
            FileGet(fhin, tr, no)
            y = 0
            ' Input samples 0 to SampleCount - 3 go to ab every _stride slots, which spreads them
            ' over the upsampled length.
            For lop = 0 To EncoderState.SampleCount - 3
                ab(y) = tr(lop)
                y = y + _stride
                If lop > 4 And lop < (EncoderState.SampleCount - 5) Then
                    ' The raw peak ignores the first five samples, the last few samples, and any
                    ' value above AmplitudeMax, so saturated samples do not inflate the gain.
                    If Math.Abs(tr(lop)) > n1 Then
                        If Math.Abs(tr(lop)) <= EncoderState.AmplitudeMax Then
                            n1 = Math.Abs(tr(lop))
                        End If
                    End If
                End If
            Next lop
            ' set up data for FFT:
            ReDim _realPart2(SignalBuffers.WindowType)
            ReDim _imagPart(SignalBuffers.WindowType)
            ' In this pass the copy starts at ab(2) and is shifted down by two into _realPart2.
            ' The main pass copies ab(1) onward with no shift.
            For lop = 2 To _sampleCount - 2
                _realPart2(lop - 2) = ab(lop)
                _imagPart(lop) = 0.0
            Next lop
            ns = _fft.CFFT(_realPart2, _imagPart, SignalBuffers.WindowType)
            ' Bin lop stands for frequency lop * NoiseFloor. Bins at or below _lowCutoff, or above
            ' YMax, are zeroed in both parts.
            For lop = 0 To (SignalBuffers.WindowType - 1)
                freq = lop * SignalBuffers.NoiseFloor
                If freq <= _lowCutoff Then
                    _realPart2(lop) = 0.0
                    _imagPart(lop) = 0.0
                End If
                If freq > SignalBuffers.YMax Then
                    _realPart2(lop) = 0.0
                    _imagPart(lop) = 0.0
                End If
            Next lop

            vv = 0
            ' The factor is sin(180 - FirstIndex * vv degrees), which equals sin(FirstIndex * vv),
            ' so it rises from 0. With FirstIndex = 30 the bins are scaled by 0, 0.5, 0.866 and 1.
            For lop = SignalBuffers.CursorSample To SignalBuffers.ZoomFactor
                Ang = (180 - SignalBuffers.FirstIndex * vv) * (Math.PI / 180.0)
                _realPart2(lop) = Math.Sin(Ang) * _realPart2(lop)
                _imagPart(lop) = Math.Sin(Ang) * _imagPart(lop)
                vv = vv + 1
            Next lop

            vv = 0
            ' The factor is sin(90 - LastIndex * vv) = cos(LastIndex * vv), so it falls from 1.
            ' With LastIndex = 30 the bins are scaled by 1, 0.866, 0.5 and 0.
            For lop = SignalBuffers.PanOffset To SignalBuffers.MarkerSample
                Ang = (90 - SignalBuffers.LastIndex * vv) * (Math.PI / 180.0)
                _realPart2(lop) = Math.Sin(Ang) * _realPart2(lop)
                _imagPart(lop) = _imagPart(lop) * Math.Sin(Ang)
                vv = vv + 1
            Next lop

            'Reconstruct the time series:
            ns = _fft.ICFFT(_realPart2, _imagPart, _fftLength)
            'Clip the reconstructed series and find its peak
            For ns = 2 To (_sampleCount - 1)
                ' The output is clipped to plus or minus AmplitudeMax and shifted down one slot
                ' into ab.
                If _realPart2(ns) > EncoderState.AmplitudeMax Then _realPart2(ns) = EncoderState.AmplitudeMax
                If _realPart2(ns) < -EncoderState.AmplitudeMax Then _realPart2(ns) = -EncoderState.AmplitudeMax
                ab(ns - 1) = _realPart2(ns)
                ' The filtered peak uses the same sample window as the raw peak, so the two can be
                ' compared.
                If ns > 4 And ns < (EncoderState.SampleCount - 5) Then
                    If Math.Abs(ab(ns - 1)) > n2 Then n2 = Math.Abs(ab(ns - 1))
                End If
            Next ns
            ab(0) = tr(0)
            ' A trace that filters to all zeros would otherwise divide by zero.
            If n2 = 0 Then n2 = 1
            ' mun is a Short, so the ratio is rounded: n1 = 3000 and n2 = 1200 give 2.5, which
            ' rounds to 2.
            mun = n1 / n2
            ' The array grows by one slot per trace that is read, so it ends with one ratio for
            ' each trace processed.
            ReDim Preserve _indexMap(trc)
            _indexMap(trc) = mun
        Next trc

        Dim FTime As Double = Median(_indexMap)
        ' The gain applied in the main pass is taken from _dataOffset.
        mun = _dataOffset

        ' Set up the progress bar
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        ' Go onto FFT stuff
        For trc = 1 To EncoderState.TotalTraceCount
            Application.DoEvents()
            'Initialise
            n1 = 0 : n2 = 0
            ' Set the progress bar
            PrBar.Value = trc
            'Compute the pointer for the loc:
            no = ((trc - 1) * (EncoderState.SampleCount + 4) * 4) + 1
            'setup buffer for trace and load:
            If (no + (EncoderState.SampleCount + 4) * 4) - 1 > LOF(fhin) Then
                Exit For
            End If
            FileGet(fhin, tr, no)
            y = 0
            For lop = 0 To EncoderState.SampleCount - 3
                ab(y) = tr(lop)
                y = y + _stride
            Next lop
            ' set up data for FFT:
            ReDim _realPart2(SignalBuffers.WindowType)
            ReDim _imagPart(SignalBuffers.WindowType)
            ' Unlike the calibration pass, the buffer is copied without a shift, starting at index
            ' 1.
            For lop = 1 To _sampleCount
                _realPart2(lop) = ab(lop)
                _imagPart(lop) = 0.0
            Next lop

            ' The filtering and both tapers are the same as in the calibration pass, so both
            ' passes shape the spectrum the same way.
            ns = _fft.CFFT(_realPart2, _imagPart, SignalBuffers.WindowType)
            For lop = 0 To (SignalBuffers.WindowType - 1)
                freq = lop * SignalBuffers.NoiseFloor
                If freq <= _lowCutoff Then
                    _realPart2(lop) = 0.0
                    _imagPart(lop) = 0.0
                End If
                If freq > SignalBuffers.YMax Then
                    _realPart2(lop) = 0.0
                    _imagPart(lop) = 0.0
                End If
            Next lop

            vv = 0
            For lop = SignalBuffers.CursorSample To SignalBuffers.ZoomFactor
                Ang = (180 - SignalBuffers.FirstIndex * vv) * (Math.PI / 180.0)
                _realPart2(lop) = Math.Sin(Ang) * _realPart2(lop)
                _imagPart(lop) = Math.Sin(Ang) * _imagPart(lop)
                vv = vv + 1
            Next lop

            vv = 0
            For lop = SignalBuffers.PanOffset To SignalBuffers.MarkerSample
                Ang = (90 - SignalBuffers.LastIndex * vv) * (Math.PI / 180.0)
                _realPart2(lop) = Math.Sin(Ang) * _realPart2(lop)
                _imagPart(lop) = _imagPart(lop) * Math.Sin(Ang)
                vv = vv + 1
            Next lop

            'Reconstruct the time series:
            ns = _fft.ICFFT(_realPart2, _imagPart, _fftLength)
            'Save the reconstructed series to the data file
            For lop = 1 To (_sampleCount - 1)
                ' Sample lop of the output lands in ab(lop - 1). ab(0) is then overwritten with
                ' the original first sample.
                If _realPart2(lop) > EncoderState.AmplitudeMax Then _realPart2(lop) = EncoderState.AmplitudeMax
                If _realPart2(lop) < -EncoderState.AmplitudeMax Then _realPart2(lop) = -EncoderState.AmplitudeMax
                ab(lop - 1) = _realPart2(lop)
            Next lop
            ab(0) = tr(0)
            ' The first sample is written unscaled. Every later sample is multiplied by mun and
            ' clipped again, because the gain can push it past AmplitudeMax.
            For x = 0 To _sampleCount - 1
                If x = 0 Then S1 = ab(x)
                If x > 0 Then S1 = ab(x) * mun
                If S1 > EncoderState.AmplitudeMax Then S1 = EncoderState.AmplitudeMax
                If S1 < -EncoderState.AmplitudeMax Then S1 = -EncoderState.AmplitudeMax
                ' Each single is written as its four BitConverter bytes, in the platform's byte
                ' order, one byte at a time.
                _valueBytes = BitConverter.GetBytes(S1)
                _byteIndex = 0
                Do
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                    _byteIndex = _byteIndex + 1
                Loop Until _byteIndex > 3
            Next x

            ' The first three trailer values are copied unchanged from input positions SampleCount
            ' to SampleCount + 2.
            S1 = tr(EncoderState.SampleCount)
            _valueBytes = BitConverter.GetBytes(S1)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop Until _byteIndex > 3

            idx = EncoderState.SampleCount + 1
            S1 = tr(idx)
            _valueBytes = BitConverter.GetBytes(S1)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop Until _byteIndex > 3

            idx = EncoderState.SampleCount + 2
            S1 = tr(idx)
            _valueBytes = BitConverter.GetBytes(S1)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop Until _byteIndex > 3

            ' The fourth trailer slot is always written as 0, which keeps each record at
            ' _sampleCount + 4 singles.
            S1 = 0
            _valueBytes = BitConverter.GetBytes(S1)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop Until _byteIndex > 3
        Next trc
        ' Both files must be closed before the work path is switched to the new file.
        _outputStream.Close()
        FileClose(fhin)

        ' Later steps read the resampled file. SampleCount must match its new record length, or every
        ' record position above would be wrong.
        EncoderState.WorkFilePath = SignalBuffers.FileTitle
        EncoderState.SampleCount = _sampleCount
        EncoderState.SampleCount = _sampleCount

        ' The next step runs on the resampled file with the updated sample count.
        Call ResampleToTargetLength()
    End Sub

End Class
End Namespace
