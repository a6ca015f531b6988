' Computes amplitude spectra of traces stored as fixed-stride records of Single samples in binary
' files, using the file-number I/O of Microsoft.VisualBasic. Both methods size the transform to
' the sample count rounded up to a power of two and keep half of it in SignalBuffers as the number
' of output bins. DoFastFFTZ transforms up to ten leading traces with _fftProcessor.CFFT, and
' DecibelValues ends up holding the spectrum of the last one read. DoFastFFT first copies selected
' traces, band-blanked or decimated, into a new temp file and transforms each through EoFFTNative.
' It then combines the spectra by averaging or peak hold and writes dB levels, the strongest and
' weakest bins and scale values into SignalBuffers, EncoderState and the form's labels.
Imports System.IO
Imports System.Array
Imports System.Math
Imports MathLibX
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Fields & Properties "

#End Region

#Region " FFT for GPR 'main signal filter' Method "

    'FFT for GPR 'main signal filter'

#End Region

#Region " Temporary Objects "

#End Region

#Region " Methods "

    ''' <summary>
    ''' Each trace writes over the same bins, so the results belong to the last trace read.
    ''' </summary>
    Public Sub DoFastFFTZ()
        Dim iPow As Long
        Dim iSamples As Long

        'initializing input and output arrays
        SignalBuffers.WindowType = 0
        ' Exact powers of two from 4 to 65536 become the window size unchanged, e.g. 512 samples
        ' give 512.
        For iPow = 2 To 16
            iSamples = CType(2 ^ iPow, Long)
            If iSamples = _sampleCount Then
                SignalBuffers.WindowType = CType(_sampleCount, Integer)
                Exit For
            End If
        Next iPow

        Dim P2 As Long
        If SignalBuffers.WindowType = 0 Then
            ' Otherwise the next power of two above the count is used: 500 samples lie between 256
            ' and 512, so 512. Counts below 4 or from 131072 up leave WindowType at 0.
            For iPow = 2 To 16
                iSamples = CType(2 ^ iPow, Long)
                P2 = CType(2 ^ (iPow + 1), Long)
                If _sampleCount > iSamples And _sampleCount < P2 Then
                    SignalBuffers.WindowType = CType(P2, Integer)
                    Exit For
                End If
            Next iPow
        End If
        Dim lLen As Long
        lLen = SignalBuffers.WindowType
        ' ReDim(lLen) gives lLen + 1 elements, indices 0 to lLen.
        ReDim _amplitudeValues(lLen)
        ReDim _depthProfile(lLen)
        ReDim SignalBuffers.DecibelValues(lLen)
        ' The / operator divides as Double and CType rounds; the result is exact here because the
        ' window is a power of two.
        SignalBuffers.OverlapCount = CType(SignalBuffers.WindowType / 2, Integer)
        Dim fsource As Integer
        fsource = FreeFile()
        FileOpen(fsource, _tempFilePath, OpenMode.Binary)

        Dim h As Long
        Dim iEndOfPar As Long

        Dim iNumChan As Short
        ' CType to Short throws OverflowException when the sample count exceeds 32768.
        iNumChan = CType(_sampleCount - 1, Short)
        Dim fTempBuffer(0 To iNumChan) As Single

        For h = 1 To 10
            ' Each record is _sampleCount + 4 Singles of 4 bytes and FileGet positions are
            ' 1-based: with n = 500, trace 2 starts at byte 2017.
            iEndOfPar = CType((h - 1) * (_sampleCount + 4) * 4 + 1, Long)
            ' Stops before a record that would run past the end of the file, so short files yield
            ' fewer than ten traces.
            If iEndOfPar + (_sampleCount + 4) * 4 - 1 > LOF(fsource) Then Exit For
            'if raw data file, this code works because size of trace is the same for all
            FileGet(fsource, fTempBuffer, iEndOfPar)
            ' ReDim without Preserve zero-fills, so the imaginary input and any unfilled real
            ' entries start at zero for every trace.
            ReDim _amplitudeValues(lLen)
            ReDim _depthProfile(lLen)
            Dim pp As Long
            ' Samples 2 to n - 2 are shifted down by two into the real input; the first two
            ' samples and the last one are not transformed.
            For pp = 2 To _sampleCount - 2
                _amplitudeValues(pp - 2) = fTempBuffer(pp)
                _depthProfile(pp) = 0.0
            Next pp
            ' CFFT receives both arrays and the bin count; the loop below reads its output back
            ' from them as real and imaginary parts.
            pp = _fftProcessor.CFFT(_amplitudeValues, _depthProfile, SignalBuffers.OverlapCount)
            Dim uuu As Long
            ' Compacts in place: bin uuu takes the real value at index 2 * uuu, scaled by 2 /
            ' lLen. Since 2 * uuu is never below uuu, no entry is read after it has been
            ' overwritten.
            For uuu = 0 To CType(lLen / 2, Long)
                _amplitudeValues(uuu) = _amplitudeValues(uuu * 2) * 2 / lLen
                SignalBuffers.DecibelValues(uuu) = CType((((_amplitudeValues(uuu) ^ 2) + (_depthProfile(uuu) ^ 2)) ^ 0.5) * 2, Single)
            Next uuu
        Next h
        FileClose(fsource)

    End Sub

    Public Sub DoFastFFT()
        Dim minGain As Single, ss As Single
        Dim PPS As Long
        Dim A As Single
        Dim iPow As Long
        Dim fsource As Integer
        Dim j As Long
        Dim result As Double
        Dim result2 As Double
        Dim db_f As Double
        Dim k As Long
        Dim iNumChan As Short
        Dim freq As Long
        Dim fTempBuffer() As Single
        Dim x1 As Integer
        Dim y1 As Integer
        Dim iSamples As Long
        Dim iSam As Long
        Dim ST8 As Long
        Dim uuu As Long
        Dim l As Long
        Dim m As Long
        Dim y As Long

        Dim d As Long
        Dim fReadFrom As Single

        iNumChan = CType(_sampleCount - 1, Short)
        ReDim fTempBuffer(0 To iNumChan)

        fsource = FreeFile()
        FileOpen(fsource, EncoderState.WorkFilePath, OpenMode.Binary)

        ' The file is opened only to record its length in TraceFileLength.
        EncoderState.TraceFileLength = LOF(fsource)
        FileClose(fsource)

        ' Any magnitude above -AmplitudeMax or below AmplitudeMax replaces these seeds in the
        ' searches for the strongest and weakest bins.
        minGain = -EncoderState.AmplitudeMax
        ss = EncoderState.AmplitudeMax

        ' Non-positive bounds default to trace 1 through TotalTraceCount - 2.
        If SignalBuffers.StartSample <= 0 Then SignalBuffers.StartSample = 1
        If SignalBuffers.EndSample <= 0 Then SignalBuffers.EndSample = EncoderState.TotalTraceCount - 2
        SignalBuffers.BlockSize = SignalBuffers.EndSample - SignalBuffers.StartSample
        ' A non-numeric lblSampl.Text makes this conversion throw InvalidCastException.
        _sampleCount = CType(lblSampl.Text, Long)
        iNumChan = CType(_sampleCount - 1, Short)
        ReDim fTempBuffer(0 To iNumChan)

        'initializing input and output arrays
        SignalBuffers.WindowType = 0
        For iPow = 2 To 16
            iSamples = CType(2 ^ iPow, Long)
            If iSamples = _sampleCount Then
                SignalBuffers.WindowType = CType(_sampleCount, Integer)
                Exit For
            End If
        Next iPow
        ' Same window rule as DoFastFFTZ: 1000 samples give 1024, and so 512 bins.
        If SignalBuffers.WindowType = 0 Then
            For iPow = 2 To 16
                iSam = CType(2 ^ (iPow + 1), Long)
                iSamples = CType(2 ^ iPow, Long)
                If _sampleCount > iSamples And _sampleCount < iSam Then
                    SignalBuffers.WindowType = CType(iSam, Integer)
                    Exit For
                End If
            Next iPow
        End If
        SignalBuffers.OverlapCount = CType(SignalBuffers.WindowType / 2, Integer)
        ' The spectrum arrays hold OverlapCount + 1 entries, one per bin from 0 to WindowType / 2.
        ReDim SignalBuffers.DecibelValues(SignalBuffers.OverlapCount)
        Dim arrPeakHold(SignalBuffers.OverlapCount) As Single
        Dim arrDataPeriodogramm(SignalBuffers.OverlapCount) As Single
        ReDim SignalBuffers.SmoothedValues(SignalBuffers.OverlapCount)
        ReDim SignalBuffers.FilterCoefficients(SignalBuffers.OverlapCount)
        ReDim SignalBuffers.WindowCoefficients(SignalBuffers.OverlapCount)
        ' PPS is the 1-based write position in the copy and advances by the source record stride,
        ' so record j of the copy starts where the transform loop reads it.
        PPS = 1

        ' GetTempFileName creates an empty file with a unique name; the chosen traces are copied
        ' into it so the transform loop reads them from record 1 on.
        SignalBuffers.SourceFileName = My.Computer.FileSystem.GetTempFileName()
        _tempFilePath = lblTempF.Text
        'open file to the disk
        Dim f As Integer
        f = FreeFile()
        Dim fDest2 As Integer
        fDest2 = FreeFile()
        FileOpen(fDest2, _tempFilePath, OpenMode.Binary)
        Dim secondDest As Integer
        secondDest = FreeFile()
        FileOpen(secondDest, SignalBuffers.SourceFileName, OpenMode.Binary)

        Dim iSkipFact As Long
        ' Every trace in the range is copied, with samples below LowCutIndex and from HighCutIndex
        ' + 1 to MaxIndex - 1 set to zero. MaxIndex must not exceed _sampleCount, or the buffer
        ' index runs out of range.
        If SignalBuffers.IsNormalized Then
            For j = SignalBuffers.StartSample To SignalBuffers.EndSample
                d = ((j - 1) * (_sampleCount + 4) * 4) + 1
                If d + (_sampleCount + 4) * 4 - 1 > LOF(fDest2) Then Exit For

                FileGet(fDest2, fTempBuffer, d)

                For k = 0 To SignalBuffers.LowCutIndex - 1
                    fTempBuffer(k) = 0
                Next

                For k = SignalBuffers.HighCutIndex + 1 To MaxIndex - 1
                    fTempBuffer(k) = 0
                Next
                FilePut(secondDest, fTempBuffer, PPS)
                PPS = PPS + (_sampleCount + 4) * 4
                freq = freq + 1
                SignalBuffers.TotalSamples = freq
            Next j
        End If
        Dim lCurrentTrPos As Long
        ' Traces are copied unchanged but thinned to about 600: _sampleCount3 = 1500 gives
        ' Fix(2.5) + 1 = 3, so every third trace. With ScaleShift nonzero and no normalization,
        ' nothing is copied and TotalSamples keeps its earlier value.
        If SignalBuffers.ScaleShift = 0 Then
            If SignalBuffers.IsNormalized = False Then
                SignalBuffers.TotalSamples = 0
                If _sampleCount3 <= 600 Then
                    iSkipFact = 1
                Else
                    iSkipFact = CType(Fix(_sampleCount3 / 600) + 1, Long)
                End If
                For j = SignalBuffers.StartSample To SignalBuffers.EndSample Step iSkipFact
                    lCurrentTrPos = CType((j - 1) * (_sampleCount + 4) * 4 + 1, Long)
                    If lCurrentTrPos + (_sampleCount + 4) * 4 - 1 > LOF(fDest2) Then Exit For
                    FileGet(fDest2, fTempBuffer, lCurrentTrPos)
                    FilePut(secondDest, fTempBuffer, PPS)
                    PPS = PPS + (_sampleCount + 4) * 4
                    SignalBuffers.TotalSamples = SignalBuffers.TotalSamples + 1
                Next j
            End If
        End If
        FileClose(fDest2)
        ' The transform buffers are filled from index 1 up to WindowType.
        ReDim SignalBuffers.InputSamples(SignalBuffers.WindowType)
        ReDim SignalBuffers.OutputReal(SignalBuffers.WindowType)
        FftProgressBar.Maximum = CType(SignalBuffers.TotalSamples + 1, Integer)
        FftProgressBar.Minimum = 0
        FftProgressBar.Value = 0

        For j = 1 To SignalBuffers.TotalSamples
            ' DoEvents lets the form repaint and the progress bar advance while traces are
            ' processed.
            Application.DoEvents()
            lCurrentTrPos = CType((j - 1) * (_sampleCount + 4) * 4 + 1, Long)
            ' Only n * 4 bytes are required because the last record written ends right after its
            ' samples.
            If lCurrentTrPos + _sampleCount * 4 - 1 > LOF(secondDest) Then Exit For
            FileGet(secondDest, fTempBuffer, lCurrentTrPos)
            k = 1
            ' Only samples MinIndex to MaxIndex - 1 enter the transform, packed from index 1.
            For d = MinIndex To MaxIndex - 1
                fReadFrom = fTempBuffer(d)
                ' MaxIndex - MinIndex must not exceed WindowType, or k runs past the end of the
                ' buffer.
                SignalBuffers.InputSamples(k) = fReadFrom
                SignalBuffers.OutputReal(k) = 0.0
                k = k + 1
            Next d
            Dim iChekCalcuError As Integer
            ' The value returned here is passed as the first argument to EoFFT and EoFFTClose, so
            ' each trace opens and closes its own transform.
            iChekCalcuError = EoFFTNative.Initialize(2, SignalBuffers.WindowType, 1, 0, 0, 1, 130, result, result2, iReturn)
            Dim iBins As Integer
            iBins = EoFFTNative.EoFFT(iChekCalcuError, SignalBuffers.InputSamples(1), SignalBuffers.OutputReal(1))
            Dim Deff2 As Long
            Deff2 = CType(SignalBuffers.WindowType / 2, Long)
            ' The doubled magnitude read back from InputSamples and OutputReal is stored one index
            ' lower, so element 1 lands in DecibelValues(0). WindowCoefficients keeps the same
            ' values as Double.
            For y = 1 To Deff2
                SignalBuffers.DecibelValues(y - 1) = CType((((SignalBuffers.InputSamples(y) ^ 2) + (SignalBuffers.OutputReal(y) ^ 2)) ^ 0.5) * 2, Single)
                SignalBuffers.WindowCoefficients(y - 1) = (((SignalBuffers.InputSamples(y) ^ 2) + (SignalBuffers.OutputReal(y) ^ 2)) ^ 0.5) * 2
            Next y
            EoFFTNative.EoFFTClose(iChekCalcuError)

            ' A running average in which each new trace weighs one half: spectra 4, 8, 2 in one
            ' bin give 4, 6, 4.
            If SignalBuffers.PeakIndex = 1 Then
                If j = 1 Then
                    For uuu = 2 To CType(SignalBuffers.WindowType / 2 - 1, Long)
                        arrDataPeriodogramm(uuu) = arrDataPeriodogramm(uuu) + SignalBuffers.DecibelValues(uuu)
                    Next uuu
                End If
                If j > 1 Then
                    For uuu = 2 To CType(SignalBuffers.WindowType / 2 - 1, Long)
                        arrDataPeriodogramm(uuu) = (arrDataPeriodogramm(uuu) + SignalBuffers.DecibelValues(uuu)) / 2
                    Next uuu
                End If
            End If
            ' Holds the per-bin maximum over all traces and writes it back after each trace;
            ' magnitudes are never negative, so the zero start never wins over real data.
            If SignalBuffers.PeakIndex = 0 Then
                For uuu = 2 To CType(SignalBuffers.WindowType / 2 - 1, Long)
                    If SignalBuffers.DecibelValues(uuu) > arrPeakHold(uuu) Then
                        arrPeakHold(uuu) = SignalBuffers.DecibelValues(uuu)
                    End If
                Next uuu
                For uuu = 2 To CType(SignalBuffers.WindowType / 2 - 1, Long)
                    SignalBuffers.DecibelValues(uuu) = arrPeakHold(uuu)
                Next uuu
            End If
            FftProgressBar.Value = FftProgressBar.Value + 1
        Next j
        ' Bins 0 and 1 keep the last trace's values, as do all bins when PeakIndex is neither 0
        ' nor 1.
        If SignalBuffers.PeakIndex = 1 Then
            For l = 2 To CType(SignalBuffers.WindowType / 2 - 1, Long)
                SignalBuffers.DecibelValues(l) = arrDataPeriodogramm(l)
            Next l
        End If

        FftProgressBar.Maximum = CType(SignalBuffers.WindowType / 2, Integer)
        FftProgressBar.Minimum = 0
        FftProgressBar.Value = 0

        ' Because m starts at 2, m - 1 covers bins 1 to WindowType / 2 - 1, and bin 0 gets no dB
        ' value.
        For m = 2 To CType(SignalBuffers.WindowType / 2, Long)
            Application.DoEvents()
            db_f = SignalBuffers.DecibelValues(m - 1) / EncoderState.AmplitudeMax
            ' This is the level in dB relative to AmplitudeMax. A magnitude ten times AmplitudeMax gives
            ' 20 dB, and a zero magnitude gives negative infinity.
            SignalBuffers.SmoothedValues(m - 1) = CType(20 * Math.Log10(db_f), Single)

            ' minGain starts at -AmplitudeMax and tracks the largest magnitude. SampleRate receives
            ' the index of the first bin that holds it.
            If SignalBuffers.DecibelValues(m - 1) > minGain Then
                minGain = SignalBuffers.DecibelValues(m - 1)
                SignalBuffers.SampleRate = m - 1
            End If
            ' Holds log10 of m, a logarithmic axis starting near 0.301.
            SignalBuffers.FilterCoefficients(m) = CType(Math.Log10(m), Single)
            FftProgressBar.Value = CType(m, Integer)
        Next m
        FftProgressBar.Visible = False
        For uuu = 2 To CType(SignalBuffers.WindowType / 2 - 1, Long)
            ' Zero bins are skipped so blanked bins are never taken as the weakest. If no bin is
            ' below AmplitudeMax, ST8 stays 0 and bin 0 is read below.
            If (SignalBuffers.DecibelValues(uuu) < ss) And (SignalBuffers.DecibelValues(uuu) <> 0) Then
                ss = SignalBuffers.DecibelValues(uuu)
                ST8 = uuu
            End If
        Next uuu
        ' GainDb, HighCutHz and MaxValue all receive the dB level of the strongest bin; LowCutHz
        ' receives that of the weakest.
        db_f = SignalBuffers.DecibelValues(CType(SignalBuffers.SampleRate, Integer)) / EncoderState.AmplitudeMax
        SignalBuffers.GainDb = CType(20 * Math.Log10(db_f), Single)
        FileClose(secondDest)
        db_f = SignalBuffers.DecibelValues(CType(SignalBuffers.SampleRate, Integer)) / EncoderState.AmplitudeMax
        SignalBuffers.HighCutHz = CType(20 * Math.Log10(db_f), Single)
        db_f = SignalBuffers.DecibelValues(CType(ST8, Integer)) / EncoderState.AmplitudeMax
        SignalBuffers.LowCutHz = CType(20 * Math.Log10(db_f), Single)
        ' FilterOrder is the spread between strongest and weakest level plus 5, rounded: -10 dB
        ' and -50 dB give 40 + 5 = 45.
        SignalBuffers.FilterOrder = CType(SignalBuffers.LowCutHz * -1.0F - SignalBuffers.HighCutHz * -1.0F + 5, Integer)
        db_f = SignalBuffers.DecibelValues(CType(SignalBuffers.SampleRate, Integer)) / EncoderState.AmplitudeMax
        SignalBuffers.MaxValue = CType(20 * Math.Log10(db_f), Single)
        A = CType(_depthScale * 0.000000001, Single)
        ' _depthScale 0.1 gives 1e10; a zero _depthScale gives infinity, since Double division
        ' does not throw.
        SignalBuffers.Offset = CType(1 / (_depthScale * 0.000000001), Single)
        ' With a span of 512 and Offset 1e10 this is 256 * 1e10 * 1e-6 = 2.56e6.
        SignalBuffers.MeanValue = CType(((MaxIndex - MinIndex) / 2) * SignalBuffers.Offset * 0.000001, Single)
        ' Maps the strongest bin index linearly onto 0 to MeanValue over OverlapCount - 1 steps:
        ' bin 128 of 512 gives about 641,250.
        SignalBuffers.RmsValue = SignalBuffers.SampleRate * SignalBuffers.MeanValue / (SignalBuffers.OverlapCount - 1)
        SignalBuffers.IsInverted = True
        ' Clearing IsNormalized sends the next run down the plain copy path unless it is set
        ' again; Invalidate queues a repaint of picWattefall.
        SignalBuffers.IsNormalized = False
        picWattefall.Invalidate()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        x1 = 0
        y1 = 0
        ' The working arrays shrink to one element once the results are stored.
        ReDim SignalBuffers.InputSamples(0)
        ReDim SignalBuffers.OutputReal(0)
        ReDim arrPeakHold(0)
        ReDim arrDataPeriodogramm(0)
        iReturn = 0
        iReturn2 = 0
        ReDim fTempBuffer(0)

        PFrLabel.Text = CType(SignalBuffers.RmsValue, String)
        EncoderState.Factor03 = SignalBuffers.RmsValue
        System.GC.WaitForPendingFinalizers()
    End Sub

#End Region

End Class
End Namespace
