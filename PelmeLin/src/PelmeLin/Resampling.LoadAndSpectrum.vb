' Prepares a resampling dialog when it loads and computes a combined amplitude spectrum over the
' traces of a profile. The load handler hides the form, shows a status window and sets the default
' thread culture. It then fills the progress bar and labels from EncoderState and builds an output
' name from the opened file's name. The radio-button handlers keep Label1 on the same three texts
' the load handler picks from. DoFastFFT copies a thinned set of traces from the work file into a
' temporary file, transforms each with _fft.CFFT and merges the magnitudes, storing dB levels, the
' peak bin and frequency scaling in SignalBuffers and EncoderState.Factor03.
Imports App

Namespace PelmeLin
Partial Public Class Resampling
    Inherits System.Windows.Forms.Form

    Private Sub ProcessSelectedFile(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The form stays hidden while its controls are filled, and the last step of this handler
        ' shows it again.
        Me.Visible = False
        StatusMessages.StatusText = StringTable.DecodeString(60321)
        StatusMessages.Show2()

        ' The caption is read from StatusMessages.Value2 after Show2 has been called.
        Me.Text = StatusMessages.Value2
        Dim CustomCulture As New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
        ' This sets the default culture for threads in the application domain rather than
        ' assigning the current thread's culture directly.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = CustomCulture
        ApplyTagTexts()
        OK_Button.Enabled = True
        ' The bar runs from 0 to TotalTraceCount and starts empty.
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        lblTepmF.Text = EncoderState.WorkFilePath
        ' rbF with rbDown gives the down text, rbF alone gives _outputFileName, and anything else
        ' gives the neutral text; UpdateLabelText applies the same rule.
        If rbF.Checked Then
            If rbDown.Checked Then
                Label1.Text = _downLabelText
            Else
                Label1.Text = _outputFileName
            End If
        Else
            Label1.Text = _neutralLabelText
        End If
        ' GetName keeps only the file name, without its directory.
        Dim c_nam As String = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        ' c_nam1 stays empty if no marker matches, so the name becomes the suffix alone. Each test
        ' replaces within the unchanged c_nam and overwrites c_nam1, so when two markers both
        ' occur, only the one tested later is removed and the other stays in the result.
        Dim c_nam1 As String = ""
        If c_nam.Contains(StringTable.DecodeString(11735)) Then
            c_nam1 = c_nam.Replace(StringTable.DecodeString(11735), "")
            ' Only the first two marker tests set Flag07.
            EncoderState.Flag07 = True
        End If
        If c_nam.Contains(StringTable.DecodeString(60336)) Then
            c_nam1 = c_nam.Replace(StringTable.DecodeString(60336), "")
            EncoderState.Flag07 = True
        End If

        If c_nam.Contains(StringTable.DecodeString(11753)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11753), "")
        If c_nam.Contains(StringTable.DecodeString(60345)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60345), "")

        If c_nam.Contains(StringTable.DecodeString(11762)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11762), "")
        If c_nam.Contains(StringTable.DecodeString(60354)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60354), "")

        If c_nam.Contains(StringTable.DecodeString(11771)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11771), "")
        If c_nam.Contains(StringTable.DecodeString(60363)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60363), "")

        If c_nam.Contains(StringTable.DecodeString(11780)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11780), "")
        If c_nam.Contains(StringTable.DecodeString(60372)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60372), "")

        If c_nam.Contains(StringTable.DecodeString(11791)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11791), "")
        If c_nam.Contains(StringTable.DecodeString(60383)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60383), "")

        If c_nam.Contains(StringTable.DecodeString(11800)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11800), "")
        If c_nam.Contains(StringTable.DecodeString(60392)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60392), "")

        If c_nam.Contains(StringTable.DecodeString(11809)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11809), "")
        If c_nam.Contains(StringTable.DecodeString(60401)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60401), "")

        If c_nam.Contains(StringTable.DecodeString(11816)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(11816), "")
        If c_nam.Contains(StringTable.DecodeString(60408)) Then c_nam1 = c_nam.Replace(StringTable.DecodeString(60408), "")


        EncoderState.Flag07 = True
        ' The suffix is appended whether or not any marker was removed.
        c_nam = c_nam1 + StringTable.DecodeString(60417)

        TextBox2.Text = c_nam
        Me.Visible = True
    End Sub
    ''' <summary>
    ''' Fires when rbF is checked or unchecked.
    ''' </summary>
    Private Sub UpdateLabelText(sender As Object, e As EventArgs) Handles rbF.CheckedChanged
        If rbF.Checked Then
            If rbDown.Checked Then
                Label1.Text = _downLabelText
            Else
                Label1.Text = _outputFileName
            End If
        Else
            Label1.Text = _neutralLabelText
        End If
    End Sub

    Private Sub rbT_CheckedChanged(sender As Object, e As EventArgs) Handles rbT.CheckedChanged

    End Sub


    Private Sub OnDownChecked(sender As Object, e As EventArgs) Handles rbDown.CheckedChanged
        ' Acts only when rbDown becomes checked and does not look at rbF, so it can show the down
        ' text while rbF is unchecked.
        If rbDown.Checked Then
            Label1.Text = _downLabelText
        End If
    End Sub

    Private Sub OnUpChecked(sender As Object, e As EventArgs) Handles rbUp.CheckedChanged
        ' Acts only when rbUp becomes checked; unchecking it leaves Label1 unchanged.
        If rbUp.Checked Then
            Label1.Text = _outputFileName
        End If

    End Sub

    Private Sub rbDec_CheckedChanged(sender As Object, e As EventArgs) Handles rbDec.CheckedChanged

    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles GroupBox1.Enter

    End Sub

    Public Sub DoFastFFT()
        Dim i, pos, j, k As Long
        Dim writePos As Long = 1
        ' CShort throws an OverflowException when SampleCount - 1 is above 32767.
        Dim upperIdx As Short = CShort(EncoderState.SampleCount - 1)
        Dim minIdx As Long
        Dim maxVal, minVal As Single
        Dim trace(upperIdx) As Single
        ' maxVal starts at -AmplitudeMax, so the first bin with a non-negative magnitude becomes
        ' the peak. minVal starts at AmplitudeMax, so only bins below that can become the minimum.
        maxVal = -EncoderState.AmplitudeMax
        minVal = EncoderState.AmplitudeMax
        Dim ratio As Double
        ' Unset bounds default to the whole profile: sample 1 through TotalTraceCount - 2.
        If SignalBuffers.StartSample <= 0 Then SignalBuffers.StartSample = 1
        If SignalBuffers.EndSample <= 0 Then SignalBuffers.EndSample = EncoderState.TotalTraceCount - 2
        SignalBuffers.BlockSize = SignalBuffers.EndSample - SignalBuffers.StartSample
        SignalBuffers.WindowType = 0
        ' WindowType becomes SampleCount when it is a power of two from 4 to 65536, otherwise the next
        ' power of two above it, so 500 gives 512. Other counts leave it at 0.
        For i = 2 To 16
            j = CLng(2 ^ i)
            If j = EncoderState.SampleCount Then
                SignalBuffers.WindowType = CInt(EncoderState.SampleCount)
                Exit For
            End If
        Next
        If SignalBuffers.WindowType = 0 Then
            For i = 2 To 16
                j = CLng(2 ^ i)
                pos = CLng(2 ^ (i + 1))
                If EncoderState.SampleCount > j And EncoderState.SampleCount < pos Then
                    SignalBuffers.WindowType = CInt(pos)
                    Exit For
                End If
            Next
        End If
        ' OverlapCount is half the FFT length, so the usable bins run from 0 to OverlapCount.
        SignalBuffers.OverlapCount = CInt(SignalBuffers.WindowType / 2)
        ReDim SignalBuffers.DecibelValues(SignalBuffers.OverlapCount)
        Dim maxSpec(SignalBuffers.OverlapCount) As Single
        Dim avgSpec(SignalBuffers.OverlapCount) As Single
        ReDim SignalBuffers.SmoothedValues(SignalBuffers.OverlapCount)
        ReDim SignalBuffers.FilterCoefficients(SignalBuffers.OverlapCount)
        ' GetTempFileName creates an empty file and returns its path; the copied traces are
        ' written into it.
        SignalBuffers.SourceFileName = My.Computer.FileSystem.GetTempFileName()
        Dim srcFile As Integer = FreeFile()
        FileOpen(srcFile, EncoderState.WorkFilePath, OpenMode.Binary)
        Dim tmpFile As Integer = FreeFile()
        FileOpen(tmpFile, SignalBuffers.SourceFileName, OpenMode.Binary)
        Dim stepSize, fftLen As Long
        ' Traces are copied only when ScaleShift is 0 and IsNormalized is False. Otherwise
        ' TotalSamples keeps its earlier value and the temp file stays empty, so the transform
        ' loop stops at its first length check.
        If SignalBuffers.ScaleShift = 0 Then
            If Not SignalBuffers.IsNormalized Then
                SignalBuffers.TotalSamples = 0
                ' With 1500 traces the step is Fix(2.5) + 1 = 3, so every third trace is used.
                ' With 600 or fewer traces, every trace is used.
                If EncoderState.TotalTraceCount > 600 Then
                    stepSize = CLng(Fix(EncoderState.TotalTraceCount / 600) + 1)
                Else
                    stepSize = 1
                End If
                For i = SignalBuffers.StartSample To SignalBuffers.EndSample Step stepSize
                    ' Each trace record is SampleCount + 4 four-byte values and positions are 1-based.
                    ' With SampleCount = 512 a record is 2064 bytes and record 3 starts at 4129. Only
                    ' the first SampleCount values are read into trace; the stride skips the other
                    ' four.
                    pos = (i - 1) * (EncoderState.SampleCount + 4) * 4 + 1
                    ' A record that would run past the end of the work file ends the copy.
                    If pos + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(srcFile) Then
                        Exit For
                    End If
                    FileGet(srcFile, trace, pos)
                    ' The temp file keeps the work file's record stride, so copied trace j starts
                    ' at (j - 1) × stride + 1, which is what the transform loop reads.
                    FilePut(tmpFile, trace, writePos)
                    writePos = writePos + (EncoderState.SampleCount + 4) * 4
                    SignalBuffers.TotalSamples = SignalBuffers.TotalSamples + 1
                Next
            End If
        End If
        FileClose(srcFile)
        fftLen = SignalBuffers.WindowType
        ReDim _realPart2(CInt(fftLen))
        ReDim _imagPart3(CInt(fftLen))
        ReDim SignalBuffers.DecibelValues(CInt(fftLen))
        SignalBuffers.OverlapCount = CInt(SignalBuffers.WindowType / 2)
        For j = 1 To SignalBuffers.TotalSamples
            ' DoEvents handles pending window messages, so UI events can run in the middle of the
            ' computation.
            Application.DoEvents()
            pos = (j - 1) * (EncoderState.SampleCount + 4) * 4 + 1
            If pos + EncoderState.SampleCount * 4 - 1 > LOF(tmpFile) Then
                Exit For
            End If
            FileGet(tmpFile, trace, pos)
            ' Reallocating zeroes both arrays for each trace, so indices beyond the copied samples
            ' act as zero padding. With SampleCount 500 and fftLen 512, indices 0 to 496 hold
            ' samples and 497 to 512 stay zero.
            ReDim _realPart2(CInt(fftLen))
            ReDim _imagPart3(CInt(fftLen))
            ' Samples 2 to SampleCount - 2 are shifted down by two to start at index 0.
            For k = 2 To EncoderState.SampleCount - 2
                _realPart2(k - 2) = trace(k)
                _imagPart3(k) = 0
            Next
            ' CFFT's results are read back from _realPart2 and _imagPart3.
            k = _fft.CFFT(_realPart2, _imagPart3, SignalBuffers.WindowType)
            For i = 0 To CLng(fftLen / 2)
                ' This takes the magnitude of bins 0 to fftLen / 2, so re 3 and im 4 give 5.
                SignalBuffers.DecibelValues(i) = CSng((_realPart2(i) ^ 2 + _imagPart3(i) ^ 2) ^ 0.5)
            Next
            ' With PeakIndex 1 each new trace carries half the weight: after traces a, b and c, a
            ' bin holds a/4 + b/4 + c/2.
            If SignalBuffers.PeakIndex = 1 Then
                If j = 1 Then
                    For k = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                        avgSpec(k) = avgSpec(k) + SignalBuffers.DecibelValues(k)
                    Next
                End If
                If j > 1 Then
                    For k = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                        avgSpec(k) = (avgSpec(k) + SignalBuffers.DecibelValues(k)) / 2
                    Next
                End If
            End If
            ' With PeakIndex 0, bins 2 to WindowType / 2 - 1 hold the running maximum over all
            ' traces. Any other PeakIndex leaves the last trace's spectrum.
            If SignalBuffers.PeakIndex = 0 Then
                For k = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                    If SignalBuffers.DecibelValues(k) > maxSpec(k) Then
                        maxSpec(k) = SignalBuffers.DecibelValues(k)
                    End If
                Next
                For k = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                    SignalBuffers.DecibelValues(k) = maxSpec(k)
                Next
            End If
        Next
        ' Only bins 2 to WindowType / 2 - 1 are replaced by the average; the other bins keep the
        ' last trace's magnitudes.
        If SignalBuffers.PeakIndex = 1 Then
            For k = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                SignalBuffers.DecibelValues(k) = avgSpec(k)
            Next
        End If
        ' The peak search covers bins 1 to WindowType / 2 - 1, and the strict comparison keeps the
        ' first of equal maxima in SampleRate. FilterCoefficients(i) is log10(i), so i = 100 gives
        ' 2.
        For i = 2 To CLng(SignalBuffers.WindowType / 2)
            Application.DoEvents()
            ' Decibels relative to AmplitudeMax, so a magnitude of AmplitudeMax / 10 gives -20 dB. A zero
            ' magnitude gives negative infinity.
            ratio = SignalBuffers.DecibelValues(i - 1) / EncoderState.AmplitudeMax
            SignalBuffers.SmoothedValues(i - 1) = CSng(20 * Math.Log10(ratio))
            If SignalBuffers.DecibelValues(i - 1) > maxVal Then
                maxVal = SignalBuffers.DecibelValues(i - 1)
                SignalBuffers.SampleRate = i - 1
            End If
            SignalBuffers.FilterCoefficients(i) = CSng(Math.Log10(i))
        Next
        ' minIdx stays 0 when no bin falls below AmplitudeMax.
        For i = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
            If SignalBuffers.DecibelValues(i) < minVal Then
                minVal = SignalBuffers.DecibelValues(i)
                minIdx = i
            End If
        Next
        ' GainDb, HighCutHz and MaxValue all receive the dB level of the peak bin; LowCutHz
        ' receives that of the minimum bin.
        ratio = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
        SignalBuffers.GainDb = CSng(20 * Math.Log10(ratio))
        FileClose(tmpFile)
        ratio = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
        SignalBuffers.HighCutHz = CSng(20 * Math.Log10(ratio))
        ratio = SignalBuffers.DecibelValues(minIdx) / EncoderState.AmplitudeMax
        SignalBuffers.LowCutHz = CSng(20 * Math.Log10(ratio))
        ' FilterOrder equals HighCutHz - LowCutHz + 5, rounded by CInt, so a peak of -10 dB and a
        ' minimum of -40 dB give 35.
        SignalBuffers.FilterOrder = CInt(SignalBuffers.LowCutHz * -1 - SignalBuffers.HighCutHz * -1 + 5)
        ratio = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
        SignalBuffers.MaxValue = CSng(20 * Math.Log10(ratio))
        ' Offset = 1 / (TimeRangeNs × 1e-9) and MeanValue = SampleCount / 2 × Offset × 1e-6. With TimeRangeNs
        ' = 0.5 and SampleCount = 512, Offset is 2e9 and MeanValue is 512000; RmsValue then scales the
        ' peak bin by MeanValue / (OverlapCount - 1), so bin 10 of 256 gives about 20078.
        SignalBuffers.Offset = CSng(1 / (EncoderState.TimeRangeNs * 0.000000001))
        SignalBuffers.MeanValue = CSng(EncoderState.SampleCount / 2 * SignalBuffers.Offset * 0.000001)
        SignalBuffers.RmsValue = SignalBuffers.SampleRate * SignalBuffers.MeanValue / (SignalBuffers.OverlapCount - 1)
        ' Clearing IsNormalized lets the next call copy traces again when ScaleShift is 0.
        SignalBuffers.IsInverted = True
        SignalBuffers.IsNormalized = False
        ' Shrinking these arrays to one element releases their previous contents.
        ReDim SignalBuffers.InputSamples(0)
        ReDim SignalBuffers.OutputReal(0)
        ReDim maxSpec(0)
        ReDim avgSpec(0)
        ReDim trace(0)
        ' Factor03 receives the scaled frequency of the peak bin.
        EncoderState.Factor03 = SignalBuffers.RmsValue
        ' This blocks until the finalizers already queued have run; it does not start a collection
        ' itself.
        Global.System.GC.WaitForPendingFinalizers()
    End Sub
End Class
End Namespace
