Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Infragistics
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinExplorerBar
Imports App
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form
    Public Sub DoEnvelope()
        'This perfroms an FFT and Enevelope analysis on the file
        Dim i As Long
        Dim cntr As Long
        Dim PtrIn As Long
        Dim MyFFTLen As Long
        Dim FFTLen As Long
        Dim MyFFT As Integer
        Dim ArrayPtr As Integer
        Dim Er As Integer
        Dim StartFrom As Integer
        Dim FFTMag As Double
        Dim ImagData As Double
        Dim filenum, filenum1, filenum3, filenum4 As Integer
        Dim Pt As Long
        Dim Pt1 As Long = 1
        ' BufferSize is a Short, so a SampleCount above 32768 overflows CShort. bufy then holds SampleCount
        ' Singles, which is the samples of a record without its 4 trailing values.
        Dim BufferSize As Short = CShort(EncoderState.SampleCount - 1)
        Dim FFTStartPt As Long
        Dim MaxAmp As Single
        Dim MinAmp As Single
        Dim bufy(BufferSize) As Single
        Dim Y1() As Double
        Dim dblBuffer(256) As Double
        Dim Y2() As Double
        Dim BuffQty As Long
        Dim tempa As Double
        Dim tmpa As Single
        Dim banner As Single
        Dim CalibPhaseIndex As Integer
        Dim fcBPF As Single
        Dim FSBPFNew As Double
        Dim B0 As Double
        Dim B1 As Double
        Dim StopBand1 As Double
        Dim StopBand2 As Double
        Dim dt As Double
        Dim dblAmp1 As Double
        Dim dblAmp2 As Double
        Dim dblAmp As Double
        Dim UWLen As Short
        Dim mBuffer() As Single
        Dim countbyte As Long
        Dim Amp As Single
        Dim BPFilter As Long

        Me.Cursor = Cursors.WaitCursor

        ' MaxAmp starts at minus full scale and MinAmp at full scale. A peak or floor is only
        ' recorded for bins strictly inside that range, and otherwise SampleRate and FFTStartPt
        ' keep their earlier values.
        MaxAmp = -1 * EncoderState.AmplitudeMax
        MinAmp = EncoderState.AmplitudeMax

        ' With fewer than 12 sweeps nothing is processed and WorkFilePath is left unchanged.
        If EncoderState.TotalTraceCount < 12 Then
            StatusMessages.StatusText = StringTable.DecodeString(18408)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
        Else
            PtrIn = 0
            'This procedure processes the file from the cycle selected
            'to the max cycles. Find max cycles first.
            If SignalBuffers.StartSample <= 0 Then
                SignalBuffers.StartSample = 1
            End If
            If SignalBuffers.EndSample <= 0 Then
                ' EndSample defaults to two sweeps before TotalTraceCount.
                SignalBuffers.EndSample = EncoderState.TotalTraceCount - 2
            End If
            SignalBuffers.BlockSize = SignalBuffers.EndSample - SignalBuffers.StartSample
            SignalBuffers.WindowType = 0
            ' The window length is SampleCount when SampleCount is a power of two from 4 to 65536. Otherwise
            ' the next loop rounds it up, so 500 samples give 512. Outside that span WindowType
            ' stays 0.
            For cntr = 2 To 16
                MyFFTLen = CLng(2 ^ cntr)
                If MyFFTLen = EncoderState.SampleCount Then
                    'intitialize the FFT length since it is found in the sweep array
                    SignalBuffers.WindowType = CInt(EncoderState.SampleCount)
                    Exit For
                End If
            Next
            If SignalBuffers.WindowType = 0 Then
                'Since the Number of samples is not in the Sweep array,
                'find out which i is between
                For cntr = 2 To 16
                    MyFFTLen = CLng(2 ^ cntr)
                    FFTLen = CLng(2 ^ (cntr + 1))
                    'If the number of samples is not in the sweep array, go
                    'find the iteration of 2 that is the lower limit greater
                    'than the length of the Samples
                    If EncoderState.SampleCount > MyFFTLen And EncoderState.SampleCount < FFTLen Then
                        SignalBuffers.WindowType = CInt(FFTLen)
                        Exit For
                    End If
                Next
            End If
            'Now we have the cycles required.
            SignalBuffers.OverlapCount = CInt(SignalBuffers.WindowType / 2)
            '
            ReDim SignalBuffers.DecibelValues(SignalBuffers.OverlapCount)
            Dim EnvFFtMagFinal(SignalBuffers.OverlapCount) As Single
            Dim EnvFFtMagFinal1(SignalBuffers.OverlapCount) As Single
            ReDim SignalBuffers.SmoothedValues(SignalBuffers.OverlapCount)
            ReDim SignalBuffers.FilterCoefficients(SignalBuffers.OverlapCount)
            PathSettings.LogFolder = My.Computer.FileSystem.GetTempFileName()
            filenum4 = FreeFile()
            filenum = FreeFile()
            FileOpen(filenum, EncoderState.WorkFilePath, OpenMode.Binary)
            filenum1 = FreeFile()
            FileOpen(filenum1, PathSettings.LogFolder, OpenMode.Binary)
            SignalBuffers.TotalSamples = 0

            ' This decimates so that about 600 sweeps at most are averaged. For example, 1500
            ' sweeps give Fix(2.5) + 1 = 3, so every third sweep is copied.
            If EncoderState.TotalTraceCount > 600 Then
                BuffQty = CLng(VB.Fix(EncoderState.TotalTraceCount / 600) + 1)
            Else : BuffQty = 1
            End If

            For cntr = SignalBuffers.StartSample To SignalBuffers.EndSample Step BuffQty
                ' Each record is SampleCount + 4 Singles of 4 bytes each, and FileGet positions are
                ' 1-based. With SampleCount = 512 a record is 2064 bytes, so sweep 3 starts at byte
                ' 4129.
                Pt = ((cntr - 1) * (EncoderState.SampleCount + 4) * 4 + 1)
                ' This stops before a record that would run past the end of the file.
                If (Pt + (EncoderState.SampleCount + 4) * 4) - 1 > LOF(filenum) Then
                    Exit For
                End If
                FileGet(filenum, bufy, Pt)
                ' Copied sweeps are packed from byte 1 at the same stride, so the read loop below
                ' can use the same position formula with its own counter.
                FilePut(filenum1, bufy, Pt1)
                Pt1 += ((EncoderState.SampleCount + 4) * 4)
                SignalBuffers.TotalSamples += 1
            Next
            FileClose(filenum)

            ReDim SignalBuffers.InputSamples(SignalBuffers.WindowType)
            ReDim SignalBuffers.OutputReal(SignalBuffers.WindowType)
            'This finds the FFT mag for each data block
            For cntr = 1 To SignalBuffers.TotalSamples - 1 Step 1
                System.Windows.Forms.Application.DoEvents()
                Pt = ((cntr - 1) * (EncoderState.SampleCount + 4) * 4 + 1)
                If Pt + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(filenum1) Then
                    Exit For
                End If
                FileGet(filenum1, bufy, Pt)
                'Find the FFT
                For i = 3 To EncoderState.SampleCount - 1
                    SignalBuffers.InputSamples(i) = bufy(i)
                Next
                MyFFT = EoFFTNative.Initialize(2, SignalBuffers.WindowType, 1, 0, 0, 1, 130, FFTMag, ImagData, ArrayPtr)
                Call EoFFTNative.EoFFT(MyFFT, SignalBuffers.InputSamples(1), SignalBuffers.OutputReal(1))
                'Now Start Averaging all the MaxFFT len's for each cntr value
                For i = 1 To SignalBuffers.WindowType / 2
                    ' Each bin's magnitude is the length of the pair (InputSamples, OutputReal),
                    ' doubled as for a one-sided spectrum.
                    SignalBuffers.DecibelValues(i - 1) = ((((SignalBuffers.InputSamples(i) ^ 2) + _
                                            (SignalBuffers.OutputReal(i) ^ 2)) ^ 0.5) * 2)
                Next i
                Call EoFFTNative.EoFFTClose(MyFFT)
                If cntr = 1 Then
                    For i = 2 To (SignalBuffers.WindowType / 2) - 1
                        EnvFFtMagFinal1(i) = EnvFFtMagFinal1(i) + SignalBuffers.DecibelValues(i)
                    Next i
                End If

                ' This is a running halving, not a plain mean. Blocks a, b and c give a/4 + b/4 +
                ' c/2, so later sweeps weigh more.
                If cntr > 1 Then
                    For i = 2 To (SignalBuffers.WindowType / 2) - 1
                        EnvFFtMagFinal1(i) = (EnvFFtMagFinal1(i) + SignalBuffers.DecibelValues(i)) / 2
                    Next i
                End If
            Next cntr
            ' Only bins 2 to half-1 are averaged. Bins 0, 1 and the top bin keep the last sweep's
            ' values.
            For i = 2 To (SignalBuffers.WindowType / 2) - 1

                SignalBuffers.DecibelValues(i) = EnvFFtMagFinal1(i)
            Next i
            For i = 2 To SignalBuffers.WindowType / 2
                System.Windows.Forms.Application.DoEvents()
                tempa = SignalBuffers.DecibelValues(i - 1) / EncoderState.AmplitudeMax
                ' This is dB relative to AmplitudeMax as full scale. A zero magnitude gives negative
                ' infinity.
                SignalBuffers.SmoothedValues(i - 1) = 20 * Log10(tempa)
                If SignalBuffers.DecibelValues(i - 1) > MaxAmp Then
                    MaxAmp = SignalBuffers.DecibelValues(i - 1)
                    SignalBuffers.SampleRate = i - 1
                End If
            Next
            For i = 2 To (SignalBuffers.WindowType / 2 - 1)
                If SignalBuffers.DecibelValues(i) < MinAmp Then
                    MinAmp = SignalBuffers.DecibelValues(i)
                    FFTStartPt = i
                End If
            Next i
            tempa = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
            SignalBuffers.GainDb = 20 * Log10(tempa)
            FileClose(filenum1)


            tempa = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
            SignalBuffers.HighCutHz = 20 * Log10(tempa)

            tempa = SignalBuffers.DecibelValues(FFTStartPt) / EncoderState.AmplitudeMax
            SignalBuffers.LowCutHz = 20 * Log10(tempa)

            ' This is the peak-to-floor span in dB plus 5. A peak at -6 dB over a floor at -66 dB
            ' gives 65.
            SignalBuffers.FilterOrder = CInt(SignalBuffers.LowCutHz * -1 - SignalBuffers.HighCutHz * -1 + 5)
            tempa = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
            SignalBuffers.MaxValue = 20 * Log10(tempa)

            ' For example, TimeRangeNs = 100 gives an Offset of 1e7.
            SignalBuffers.Offset = 1 / (EncoderState.TimeRangeNs * 1.0E-9)
            SignalBuffers.RmsValue = SignalBuffers.SampleRate * SignalBuffers.Offset * 1.0E-6

            SignalBuffers.MeanValue = (EncoderState.SampleCount - 3) / 2 * SignalBuffers.Offset * 1.0E-6
            ' This scales the peak bin so that bin OverlapCount - 1 maps to MeanValue. SampleCount =
            ' 512 and TimeRangeNs = 100 give a MeanValue of 2545, and a peak at bin 51 then gives
            ' 509.
            SignalBuffers.RmsValue = SignalBuffers.SampleRate * SignalBuffers.MeanValue / (SignalBuffers.OverlapCount - 1)
            Call EoFFTNative.EoFFTClose(Er)
            Call EoFFTNative.EoFFTClose(MyFFT)
            SignalBuffers.IsInverted = True
            SignalBuffers.IsNormalized = False
            Me.Cursor = Cursors.Default
            MyFFT = 0
            Er = 0
            ReDim SignalBuffers.InputSamples(0)
            ReDim SignalBuffers.OutputReal(0)
            ReDim EnvFFtMagFinal(0)
            ReDim EnvFFtMagFinal1(0)
            ArrayPtr = 0
            StartFrom = 0
            ReDim bufy(0)
            EncoderState.Factor03 = SignalBuffers.RmsValue

            For i = 1 To UBound(SignalBuffers.SmoothedValues)
                banner = Abs(SignalBuffers.SmoothedValues(i) - SignalBuffers.GainDb)
            Next

            ' The first pass takes the first bin within 10 dB of the peak. Later passes take the
            ' first bin from 3 onward that is at least 20 dB away. If no bin matches,
            ' CalibPhaseIndex stays 0 and so does fcBPF.
            If _envelopePass = False Then
                For i = 1 To UBound(SignalBuffers.SmoothedValues)
                    banner = Abs(SignalBuffers.SmoothedValues(i) - SignalBuffers.GainDb)
                    If banner <= 10 Then
                        CalibPhaseIndex = CInt(i)
                        Exit For
                    End If
                Next
            Else
                For i = 3 To UBound(SignalBuffers.SmoothedValues)
                    banner = Abs(SignalBuffers.SmoothedValues(i) - SignalBuffers.GainDb)
                    If banner >= 20 Then
                        CalibPhaseIndex = CInt(i)
                        Exit For
                    End If
                Next
            End If

            ' This uses the same bin-to-frequency scaling as RmsValue.
            fcBPF = CalibPhaseIndex * SignalBuffers.MeanValue / (SignalBuffers.OverlapCount - 1)

            System.GC.WaitForPendingFinalizers()

            ReDim Y1(SignalBuffers.WindowType)
            ReDim Y2(SignalBuffers.WindowType)
            ' This is SampleCount divided by TimeRangeNs scaled by 1e-9, so 512 and 100 give 5.12e9.
            FSBPFNew = EncoderState.SampleCount / (EncoderState.TimeRangeNs * 1.0E-9)

            filenum3 = FreeFile()
            FileOpen(filenum3, EncoderState.WorkFilePath, OpenMode.Binary)
            _outputStream = System.IO.File.OpenWrite(PathSettings.LogFolder)
            ' Unlike bufy above, the full record of SampleCount + 4 Singles is read here, so SampleCount + 3
            ' must fit in a Short.
            UWLen = CShort(EncoderState.SampleCount + 4 - 1)

            ReDim bufy(UWLen)
            ReDim mBuffer(UWLen)
            Pt1 = 0
            StopBand1 = fcBPF
            StopBand2 = 0
            dt = StopBand1 * EncoderState.TimeRangeNs / 1024 * 0.001
            dblAmp1 = StopBand2 * EncoderState.TimeRangeNs / 1024 * 0.001
            ' The first filter pass gets fcBPF times 1e6. The second pass gets StopBand2 times
            ' 1e6, which is 0 here.
            dblAmp2 = StopBand1 * 1000000.0
            dblAmp = StopBand2 * 1000000.0

            Me.Cursor = Cursors.Default
            ' Filtering covers every sweep of the source file up to TotalTraceCount - 1, not only the
            ' decimated sweeps or the StartSample to EndSample range.
            For cntr = 1 To (EncoderState.TotalTraceCount - 1)
                System.Windows.Forms.Application.DoEvents()
                Pt = ((cntr - 1) * (EncoderState.SampleCount + 4) * 4 + 1)
                If Pt + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(filenum3) Then
                    Exit For
                End If
                FileGet(filenum3, mBuffer, Pt)
                ' This rectifies with a one-value shift. Y1(i) takes mBuffer(i + 1), and Y1(0) is
                ' never written, so it stays 0.
                For i = 1 To EncoderState.SampleCount - 1
                    tmpa = mBuffer(i + 1)
                    If tmpa < 0 Then tmpa *= -1
                    Y1(i) = tmpa
                Next
                For i = 0 To EncoderState.SampleCount - 1
                    ' True is passed only at index 0 of each sweep.
                    If i = 0 Then
                        BPFilter = _signalProcessor.IIR_Filter(True, Y1(i), dblAmp2, FSBPFNew, B0, B1)
                    Else
                        BPFilter = _signalProcessor.IIR_Filter(False, Y1(i), dblAmp2, FSBPFNew, B0, B1)
                    End If
                    Y2(i) = B0
                Next
                For i = 0 To EncoderState.SampleCount - 1
                    If i = 0 Then
                        BPFilter = _signalProcessor.IIR_Filter(True, Y2(i), dblAmp, FSBPFNew, B0, B1)
                    Else
                        BPFilter = _signalProcessor.IIR_Filter(False, Y2(i), dblAmp, FSBPFNew, B0, B1)
                    End If
                    ' The output is clamped to plus or minus AmplitudeMax, the same full scale that
                    ' the dB values use.
                    Amp = B1 * 1.41
                    If Amp > EncoderState.AmplitudeMax Then Amp = EncoderState.AmplitudeMax
                    If Amp < -1 * EncoderState.AmplitudeMax Then Amp = -1 * EncoderState.AmplitudeMax
                    bufy(i) = Amp

                    ' Slot 0 of each output record holds the unfiltered first value of the input
                    ' record.
                    bufy(0) = mBuffer(0)
                Next
                Dim FtsAmp As Single

                ' Each record is rewritten as SampleCount values, then three of the input's four
                ' trailing values, then a zero. This keeps the SampleCount + 4 stride that the reads
                ' above assume.
                For countbyte = 0 To EncoderState.SampleCount - 1
                    FtsAmp = bufy(countbyte)
                    _floatBytes = BitConverter.GetBytes(FtsAmp)
                    _byteIndex = 0
                    Do
                        _outputStream.WriteByte(_floatBytes(_byteIndex))
                        _byteIndex = _byteIndex + 1
                    Loop Until _byteIndex > 3
                Next
                FtsAmp = mBuffer(EncoderState.SampleCount)
                _floatBytes = BitConverter.GetBytes(FtsAmp)
                _byteIndex = 0
                Do
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                    _byteIndex = _byteIndex + 1
                Loop Until _byteIndex > 3
                i = EncoderState.SampleCount + 1
                FtsAmp = mBuffer(i)
                _floatBytes = BitConverter.GetBytes(FtsAmp)
                _byteIndex = 0
                Do
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                    _byteIndex = _byteIndex + 1
                Loop Until _byteIndex > 3
                i = EncoderState.SampleCount + 2
                FtsAmp = mBuffer(i)
                _floatBytes = BitConverter.GetBytes(FtsAmp)
                _byteIndex = 0
                Do
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                    _byteIndex = _byteIndex + 1
                Loop Until _byteIndex > 3
                FtsAmp = 0
                _floatBytes = BitConverter.GetBytes(FtsAmp)
                _byteIndex = 0
                Do
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                    _byteIndex = _byteIndex + 1
                Loop Until _byteIndex > 3
            Next
            FileClose(filenum3)
            _outputStream.Close()
            filenum3 = FreeFile()
            ' From here WorkFilePath names the filtered temp file, so later processing reads the
            ' filtered sweeps.
            EncoderState.WorkFilePath = PathSettings.LogFolder
        End If
    End Sub
End Class
End Namespace
