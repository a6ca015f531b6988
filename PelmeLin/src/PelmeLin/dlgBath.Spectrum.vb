' Builds a frequency spectrum from the traces in the encoder work file and derives summary levels
' from it. DoFastFFT copies a sampled subset of trace records into a temporary file. It then reads
' each record back, runs it through the native EoFFT routines and turns the output into per-bin
' magnitudes. Depending on SignalBuffers.PeakIndex, those magnitudes are peak-held or
' running-averaged across traces. The final spectrum, its dB curve, and the levels and indices of
' its strongest and weakest bins are left in SignalBuffers, and the temporary file is deleted.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class dlgBath
  Inherits System.Windows.Forms.Form


#Region "Functions"

#Region "FFT"

  ''' <summary>
  ''' Fast FFT
  ''' </summary>
  Public Sub DoFastFFT()
    Dim i, j, k, m As Long
    Dim lngPosition As Long = 1
    Dim n As Short = EncoderState.SampleCount - 1
    Dim m_FftScanEndIndex As Long
    Dim srcffdata(0 To n) As Single
    Dim maxValue, minValue As Single
    Dim FFTResult As Integer

    ' When a runtime error occurs below, that statement is skipped and execution continues, so a
    ' failed file or native call leaves earlier values in place instead of stopping the method.
    On Error Resume Next
    ' With fewer than 12 traces, a message from the string table is shown and the method returns
    ' before any buffer or file is touched.
    If EncoderState.TotalTraceCount < 12 Then
      StatusMessages.StatusText = StringTable.DecodeString(18408)
      StatusMessages.Show2()
      StatusMessages.SelectedFolderDescription = StatusMessages.Value2
      MsgBox(StatusMessages.SelectedFolderDescription)
      Exit Sub
    End If
    ' Only bins within ±AmplitudeMax can replace these start values. If none can, SampleRate and
    ' m_FftScanEndIndex keep their earlier values.
    maxValue = -EncoderState.AmplitudeMax
    minValue = EncoderState.AmplitudeMax

    ' A start or end of zero or less counts as unset, so the start becomes trace 1 and the end
    ' becomes TotalTraceCount - 2.
    If SignalBuffers.StartSample <= 0 Then
      SignalBuffers.StartSample = 1
    End If
    If SignalBuffers.EndSample <= 0 Then
      SignalBuffers.EndSample = EncoderState.TotalTraceCount - 2
    End If

    SignalBuffers.BlockSize = SignalBuffers.EndSample - SignalBuffers.StartSample

    SignalBuffers.WindowType = 0
    ' WindowType is SampleCount when SampleCount is a power of two from 4 to 65536. Otherwise it is the next
    ' power up, so 500 becomes 512. Outside that range it stays 0.
    For i = 2 To 16
      k = 2 ^ i
      If k = EncoderState.SampleCount Then
        SignalBuffers.WindowType = EncoderState.SampleCount
        Exit For
      End If
    Next i

    If SignalBuffers.WindowType = 0 Then
      For i = 2 To 16
        k = 2 ^ i
        m = 2 ^ (i + 1)
        If EncoderState.SampleCount > k And EncoderState.SampleCount < m Then
          SignalBuffers.WindowType = m
          Exit For
        End If
      Next i
    End If
    ' Bins cover half the window, so a 512-point window gives 256 bins. Each array below is sized
    ' OverlapCount + 1 because VB upper bounds are inclusive.
    SignalBuffers.OverlapCount = SignalBuffers.WindowType / 2
    ReDim SignalBuffers.DecibelValues(SignalBuffers.OverlapCount)
    Dim m_FftAmpPeak(SignalBuffers.OverlapCount) As Single
    Dim m_FftAmpAverage(SignalBuffers.OverlapCount) As Single
    ReDim SignalBuffers.SmoothedValues(SignalBuffers.OverlapCount)
    ReDim SignalBuffers.FilterCoefficients(SignalBuffers.OverlapCount)
    Dim y As Integer
    Dim srcValue_i, srcValue_q, DbmonRefImp As Double
    Dim Index, Index1 As Integer
    ' Sampled traces are staged in a temporary file that is opened alongside the work file.
    SignalBuffers.SourceFileName = My.Computer.FileSystem.GetTempFileName
    Dim nTempFileNum As Integer
    nTempFileNum = FreeFile()
    FileOpen(nTempFileNum, EncoderState.WorkFilePath,
             OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

    Dim nTempFile1Num As Integer
    nTempFile1Num = FreeFile()
    FileOpen(nTempFile1Num, SignalBuffers.SourceFileName, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

    SignalBuffers.TotalSamples = 0

    Dim FFTStep As Long
    If EncoderState.TotalTraceCount <= 600 Then
      FFTStep = 1
    Else
      ' This limits the transform to about 600 traces. With TotalTraceCount = 1500 the step is Fix(2.5) + 1
      ' = 3, which takes every third trace, about 500 in all.
      FFTStep = Fix(EncoderState.TotalTraceCount / 600) + 1
    End If

    '    Start record
    For i = SignalBuffers.StartSample To SignalBuffers.EndSample Step FFTStep
      ' Each trace is stored as SampleCount + 4 four-byte values, and offsets are 1-based. With SampleCount
      ' = 512 a record is 2064 bytes, so trace 3 starts at byte 4129. Only the first SampleCount
      ' singles are read.
      m = (((i - 1) * (EncoderState.SampleCount + 4)) * 4) + 1
      ' Copying stops at the first record that would run past the end of the work file, so
      ' TotalSamples counts only whole records.
      If m + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(nTempFileNum) Then Exit For
      FileGet(nTempFileNum, srcffdata, m, False, False)
      FilePut(nTempFile1Num, srcffdata, lngPosition, False, False)
      ' The write position advances by a full record although only SampleCount singles are
      ' written. This keeps the work file's record stride, so the read loop below reuses the same
      ' offset formula.
      lngPosition = lngPosition + ((EncoderState.SampleCount + 4) * 4)
      SignalBuffers.TotalSamples = SignalBuffers.TotalSamples + 1
    Next i
    FileClose(nTempFileNum)
    ReDim SignalBuffers.InputSamples(SignalBuffers.WindowType)
    ReDim SignalBuffers.OutputReal(SignalBuffers.WindowType)
    'END COUNTING RECORDS
    'Start FFT
    For k = 1 To SignalBuffers.TotalSamples - 1
      System.Windows.Forms.Application.DoEvents()
      m = (((k - 1) * (EncoderState.SampleCount + 4)) * 4) + 1
      If m + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(nTempFile1Num) Then Exit For

      FileGet(nTempFile1Num, srcffdata, m, False, False)

      For i = 0 To EncoderState.SampleCount - 1
        SignalBuffers.InputSamples(i) = srcffdata(i)
      Next i
      ' A native handle is opened for each trace, closed right after the transform and then reset
      ' to 0.
      FFTResult = EoFFTNative.Initialize(2, SignalBuffers.WindowType, 1, 0, 0, 1, 130, srcValue_q, DbmonRefImp, Index)
      EoFFTNative.EoFFT(FFTResult, SignalBuffers.InputSamples(1), SignalBuffers.OutputReal(1))
      For i = 1 To SignalBuffers.WindowType / 2
        ' Each bin's value is the magnitude of the InputSamples and OutputReal values at the same
        ' index, doubled. Bin i-1 reads index i because the native call was given element 1 as its
        ' start.
        SignalBuffers.DecibelValues(i - 1) = ((((SignalBuffers.InputSamples(i)) ^ 2 + (SignalBuffers.OutputReal(i)) ^ 2) ^ 0.5) * 2)
      Next i
      EoFFTNative.EoFFTClose(FFTResult)
      FFTResult = 0
      If SignalBuffers.PeakIndex = 1 Then
        If k = 1 Then
          ' Each new trace halves the weight of the old average, so readings of 4, 8 and 2 give 4,
          ' then 6, then 4. Only bins 2 to OverlapCount - 1 are averaged or peak-held, so bins 0
          ' and 1 keep the last trace's values.
          For j = 2 To (SignalBuffers.WindowType / 2) - 1
            m_FftAmpAverage(j) = m_FftAmpAverage(j) + SignalBuffers.DecibelValues(j)
          Next j
        End If
        If k > 1 Then
          For j = 2 To (SignalBuffers.WindowType / 2) - 1
            m_FftAmpAverage(j) = (m_FftAmpAverage(j) + SignalBuffers.DecibelValues(j)) / 2
          Next j
        End If
      End If


      If SignalBuffers.PeakIndex = 0 Then
        ' In peak-hold mode each bin keeps the largest magnitude seen so far and writes it back to
        ' DecibelValues, so after the loop DecibelValues holds the peak spectrum.
        For j = 2 To (SignalBuffers.WindowType / 2) - 1
          If SignalBuffers.DecibelValues(j) > m_FftAmpPeak(j) Then
            m_FftAmpPeak(j) = SignalBuffers.DecibelValues(j)
          End If
        Next j
        For j = 2 To (SignalBuffers.WindowType / 2) - 1
          SignalBuffers.DecibelValues(j) = m_FftAmpPeak(j)
        Next j
      End If

    Next k

    ' In averaging mode the averages replace the last trace's spectrum. A PeakIndex other than 0
    ' or 1 leaves the last trace's spectrum as the result.
    If SignalBuffers.PeakIndex = 1 Then
      For j = 2 To (SignalBuffers.WindowType / 2) - 1
        SignalBuffers.DecibelValues(j) = m_FftAmpAverage(j)
      Next j
    End If
    For i = 2 To SignalBuffers.WindowType / 2
      System.Windows.Forms.Application.DoEvents()
      ' This is the level relative to AmplitudeMax. Ten times AmplitudeMax gives 20 dB, and a zero bin
      ' gives negative infinity.
      srcValue_i = SignalBuffers.DecibelValues(i - 2) / EncoderState.AmplitudeMax
      SignalBuffers.SmoothedValues(i - 2) = 20 * Math.Log10(srcValue_i)

      ' The peak search covers bins 1 to OverlapCount - 1 and keeps the first of equal values.
      ' SampleRate holds the index of the peak bin.
      If SignalBuffers.DecibelValues(i - 1) > maxValue Then
        maxValue = SignalBuffers.DecibelValues(i - 1)
        SignalBuffers.SampleRate = i - 1
      End If

      ' FilterCoefficients gets log10 of indices 2 to OverlapCount, and entries 0 and 1 stay zero.
      SignalBuffers.FilterCoefficients(i) = System.Math.Log10(i)
    Next i
    ' The weakest bin is searched from 2 to OverlapCount - 1 and keeps the first of equal values.
    For i = 2 To SignalBuffers.WindowType / 2 - 1
      If SignalBuffers.DecibelValues(i) < minValue Then
        minValue = SignalBuffers.DecibelValues(i)
        m_FftScanEndIndex = i
      End If
    Next i
    srcValue_i = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
    SignalBuffers.GainDb = 20 * System.Math.Log10(srcValue_i)

    FileClose(nTempFile1Num)

    srcValue_i = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
    ' GainDb, HighCutHz and MaxValue all get the dB level of the strongest bin, and LowCutHz gets
    ' that of the weakest bin.
    SignalBuffers.HighCutHz = 20 * System.Math.Log10(srcValue_i)
    srcValue_i = SignalBuffers.DecibelValues(m_FftScanEndIndex) / EncoderState.AmplitudeMax
    SignalBuffers.LowCutHz = 20 * System.Math.Log10(srcValue_i)

    ' FilterOrder is the span between those two levels plus 5, so HighCutHz = -6 and LowCutHz =
    ' -46 give 46 - 6 + 5 = 45.
    SignalBuffers.FilterOrder = (SignalBuffers.LowCutHz * -1 - SignalBuffers.HighCutHz * -1) + 5
    srcValue_i = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
    SignalBuffers.MaxValue = 20 * System.Math.Log10(srcValue_i)
    SignalBuffers.Offset = (1 / (EncoderState.TimeRangeNs * 0.000000001))
    ' With TimeRangeNs = 0.2 and SampleCount = 512, Offset is 5e9 and MeanValue is 1,280,000.
    SignalBuffers.MeanValue = (EncoderState.SampleCount / 2 * SignalBuffers.Offset * 0.000001)

    ' The bin index is scaled linearly so that bin OverlapCount - 1 maps to MeanValue. With
    ' OverlapCount = 256, MeanValue = 1,280,000 and the peak at bin 51, RmsValue is 256,000.
    SignalBuffers.RmsValue = SignalBuffers.SampleRate * SignalBuffers.MeanValue / (SignalBuffers.OverlapCount - 1)

    ' A second handle, with -1 as its third argument, is opened and closed at once without running
    ' a transform.
    y = EoFFTNative.Initialize(2, SignalBuffers.WindowType, -1, 0, 0, 10, 130, 0, 0, Index1)
    EoFFTNative.EoFFTClose(y)
    EoFFTNative.EoFFTClose(FFTResult)
    Me.Cursor = System.Windows.Forms.Cursors.Default
    FFTResult = 0
    y = 0
    ' The working buffers are released, while DecibelValues, SmoothedValues and FilterCoefficients
    ' remain as results.
    ReDim SignalBuffers.InputSamples(0)
    ReDim SignalBuffers.OutputReal(0)
    ReDim m_FftAmpPeak(0)
    ReDim m_FftAmpAverage(0)
    Index = 0
    Index1 = 0
    ReDim srcffdata(0)
    If File.Exists(SignalBuffers.SourceFileName) Then
      Kill(SignalBuffers.SourceFileName)
    End If
    Global.System.GC.WaitForPendingFinalizers()
  End Sub
#End Region
#End Region
  End Class
End Namespace
