' Resamples every trace of a binary trace file to a new sample count, filters each trace in the
' frequency domain and writes the result to a fresh temporary file. Each input record is
' SampleCount singles followed by four trailer values. A first pass over at most twelve traces
' spreads samples out, filters them and compares input and output peaks to derive one integer
' gain. A second pass linearly interpolates every trace, filters it the same way, applies that
' gain, and writes the record with three original trailer values and a zero. The two passes share
' Tr2, the FFT buffers and the gain IF2, so the gain pass must finish before any output is
' written.
Imports MathLibX
Imports System.IO

Namespace PelmeLin
Partial Public Class Resampling
    Inherits System.Windows.Forms.Form

#Region "Private Members"

    'FFT Interputation

#End Region

#Region "Private Sub"


    ''' <summary>
    ''' Reads _resampleMode, _stride, _lowCutoff and _fft from form state, and the filter bands from
    ''' App.SignalBuffers; _sampleCount and possibly _stride are rewritten here.
    ''' </summary>
    Private Sub ResampleFile()
        Dim x0 As Long
        Dim Scale As Single
        Dim n_freep2 As Integer
        Dim CData() As Single
        Dim M2 As Integer
        'intialisation du fichier temporaire servant
        'pour travailler sur les Traces sans modifier le fichier mmap
        App.SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName
        Dim sFileName As String = My.Computer.FileSystem.GetName(App.SignalBuffers.FileTitle)
        Dim Ii, I_Tracep2, I As Long
        Dim NSPU As Integer = CInt(App.Globals.SampleCount)
        Dim ds2 As Long = App.Globals.SampleCount - 1
        Dim ALD As Short = CShort((App.Globals.SampleCount + 4) - 1)
        ReDim CData(ALD)
        ' The output goes to the new temp file, so the source work file is only read.
        _outputStream = File.OpenWrite(App.SignalBuffers.FileTitle)
        App.Globals.Text59 = App.SignalBuffers.FileTitle
        n_freep2 = FreeFile()
        FileOpen(n_freep2, App.Globals.WorkFilePath, OpenMode.Binary)
        Dim nloft As Long = LOF(n_freep2)
        ' Each record holds SampleCount samples plus 4 trailing values, all 4-byte singles, so a
        ' 2064-byte record means SampleCount = 512.
        App.Globals.TotalTraceCount = CInt(nloft / 4 / (App.Globals.SampleCount + 4))
        ' Mode 0 multiplies the input count by the stride; mode 1 takes the target count typed in
        ' TextBox1.
        If _resampleMode = 0 Then _sampleCount = CInt(App.Globals.SampleCount * _stride)
        If _resampleMode = 1 Then _sampleCount = CInt(Val(TextBox1.Text))
        ' Rounds the target up to a multiple of four. With SampleCount 512 and 1030 typed, it
        ' becomes 1032, and _stride is recomputed as CShort(1032/512) = 2. When no rounding is
        ' needed, _stride is left as it was.
        If (_sampleCount / 4) <> Fix((_sampleCount / 4)) Then
            For I = 0 To 4
                _sampleCount = _sampleCount + 1
                If _sampleCount / 4 = Fix(_sampleCount / 4) Then
                    _stride = CShort(_sampleCount / App.Globals.SampleCount)
                    Exit For
                End If
            Next
        End If
        ds2 = _sampleCount + 1
        Dim Tr2() As Single
        ' Sized to _sampleCount + 2 slots so the interpolation writes past the last sample stay in
        ' bounds.
        ReDim Tr2(CInt(ds2))
        AllocateFftBuffers()
        ' The inverse FFT uses this length and the forward FFT uses WindowType directly, so both
        ' transforms have the same size.
        _fftLength = App.SignalBuffers.WindowType
        Dim ALPHA As Double
        Dim Pcord As Long
        Dim FF As Single
        Dim CTL As Long
        Dim Mbv As Long = 0
        Dim Mbm As Long = 0
        Dim IF2 As Short = 1
        PrBar.Maximum = App.Globals.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        'Tableau contenant les valeurs de suppression de spikes
        ReDim _indexMap(0)
        Dim NST0, NST1 As Single
        Dim IniT As Integer
        Dim M1 As Single
        Dim NbTest As Short
        ' The loop runs from 0 to NbTest inclusive, so up to twelve traces feed the gain estimate.
        If App.Globals.TotalTraceCount > 11 Then NbTest = 11 Else NbTest = CShort(App.Globals.TotalTraceCount)
        For Ii = 0 To NbTest
            System.Windows.Forms.Application.DoEvents()
            Mbv = 0
            Mbm = 0
            PrBar.Value = CInt(Ii)
            ' FileGet positions are 1-based. With SampleCount = 512 a record is 2064 bytes, so trace 2
            ' starts at byte 4129.
            I_Tracep2 = ((Ii * (App.Globals.SampleCount + 4) * 4) + 1)
            ' Stops as soon as a whole record would run past the end of the file.
            If I_Tracep2 + ((App.Globals.SampleCount + 4) * 4) - 1 > LOF(n_freep2) Then Exit For
            FileGet(n_freep2, CData, I_Tracep2)
            If _resampleMode = 0 Then
                M2 = 0
                ' Stops at SampleCount-3 so that CData(u2+1), used in the main pass, stays inside the
                ' sample block.
                For u2 = 0 To App.Globals.SampleCount - 3
                    ' In this pass each sample lands only on every _stride-th slot; the slots
                    ' between are not written.
                    Tr2(M2) = CData(u2)
                    M2 = M2 + _stride
                    ' The peak skips samples near both trace ends, so only u2 from 5 to SampleCount-6
                    ' counts.
                    If u2 > 4 And u2 < (App.Globals.SampleCount - 5) Then If Math.Abs(CData(u2)) > Mbv Then Mbv = CLng(Math.Abs(CData(u2)))
                Next u2
            End If
            If _resampleMode = 1 Then
                M2 = 0
                Dim iTI As Integer = CInt(App.Globals.SampleCount)
                For ui = 0 To App.Globals.SampleCount - 3
                    Tr2(M2) = CData(ui)
                    iTI = CInt(App.Globals.SampleCount - ui)
                    ' Samples are spread out by _stride only while the input still left plus the
                    ' current position stays below the target. After that, each sample takes a
                    ' single slot, so the trace ends near _sampleCount.
                    If (iTI + M2) < _sampleCount Then
                        M2 = M2 + _stride
                    Else : M2 = M2 + 1
                    End If
                    If ui > 4 And ui < (App.Globals.SampleCount - 5) Then If Math.Abs(CData(ui)) > Mbv Then Mbv = CLng(Math.Abs(CData(ui)))
                Next ui
            End If
            ReDim _realPart2(App.SignalBuffers.WindowType), _imagPart(App.SignalBuffers.WindowType)
            ' Here the samples move two slots earlier; the main pass copies them without a shift.
            For Ip = 2 To _sampleCount - 2
                _realPart2(Ip - 2) = Tr2(Ip)
                _imagPart(Ip) = 0
            Next Ip
            Pcord = _fft.CFFT(_realPart2, _imagPart, App.SignalBuffers.WindowType)
            For C = 0 To App.SignalBuffers.WindowType - 1
                ' The bin index times NoiseFloor gives the bin frequency. With NoiseFloor 2,
                ' _lowCutoff 10 and YMax 200, bins 0 to 5 and every bin above 100 are zeroed.
                FF = C * App.SignalBuffers.NoiseFloor
                If FF <= _lowCutoff Then _realPart2(C) = 0 : _imagPart(C) = 0
                If FF > App.SignalBuffers.YMax Then _realPart2(C) = 0 : _imagPart(C) = 0
            Next
            CTL = 0
            For St = App.SignalBuffers.CursorSample To CLng(App.SignalBuffers.ZoomFactor)
                ' Tapers bins CursorSample to ZoomFactor by sin(180° − FirstIndex·k). With
                ' FirstIndex 10, the factors are 0, 0.17, 0.34 and so on, rising from zero.
                ALPHA = (180 - App.SignalBuffers.FirstIndex * CTL) * (Math.PI / 180)
                _realPart2(St) = Math.Sin(ALPHA) * _realPart2(St)
                _imagPart(St) = Math.Sin(ALPHA) * _imagPart(St)
                CTL = CTL + 1
            Next
            CTL = 0
            For St = CLng(App.SignalBuffers.PanOffset) To App.SignalBuffers.MarkerSample
                ' Tapers bins PanOffset to MarkerSample by sin(90° − LastIndex·k). With LastIndex
                ' 10, the factors are 1, 0.98, 0.94 and so on, falling from one.
                ALPHA = (90 - App.SignalBuffers.LastIndex * CTL) * (Math.PI / 180)
                _realPart2(St) = Math.Sin(ALPHA) * _realPart2(St)
                _imagPart(St) = _imagPart(St) * Math.Sin(ALPHA)
                CTL = CTL + 1
            Next
            Pcord = _fft.ICFFT(_realPart2, _imagPart, _fftLength)
            ' Clipping to ±AmplitudeMax happens before the shift down by one slot.
            For u3 = 2 To _sampleCount - 1
                If _realPart2(u3) > App.Globals.AmplitudeMax Then _realPart2(u3) = App.Globals.AmplitudeMax
                If _realPart2(u3) < (-App.Globals.AmplitudeMax) Then _realPart2(u3) = (-App.Globals.AmplitudeMax)
                Tr2(u3 - 1) = CSng(_realPart2(u3))
                ' The output peak skips the first few and last slots, just as the input peak skips
                ' the trace ends.
                If u3 > 4 And u3 < (_sampleCount - 1) Then If Math.Abs(Tr2(u3 - 1)) > Mbm Then Mbm = CLng(Math.Abs(Tr2(u3 - 1)))
            Next u3
            Tr2(0) = CData(0)
            ' Guards the division below when the filtered trace is all zero.
            If Mbm = 0 Then Mbm = 1
            ' The gain is the input peak over the filtered peak, rounded to a Short. For example,
            ' peaks 900 and 300 give 3.
            IF2 = CShort(Mbv / Mbm)
            ReDim Preserve _indexMap(CInt(Ii))
            _indexMap(CInt(Ii)) = IF2
        Next Ii
        ' The gain list is passed to Median before it is averaged.
        Median(_indexMap)
        Dim msv As Long = 0
        For j = 0 To UBound(_indexMap) - 1
            msv = msv + _indexMap(j)
        Next
        ' The average covers every entry but the last and divides by UBound. With only one
        ' calibration trace, UBound is 0 and that trace's own gain is taken.
        If UBound(_indexMap) > 0 Then IF2 = CShort(msv / UBound(_indexMap)) Else IF2 = _indexMap(0)
        PrBar.Maximum = App.Globals.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        For Ii = 1 To App.Globals.TotalTraceCount
            System.Windows.Forms.Application.DoEvents()
            PrBar.Value = CInt(Ii)
            ' Trace numbers here are 1-based, so Ii − 1 gives the same byte offset as the first
            ' pass.
            I_Tracep2 = ((Ii - 1) * (App.Globals.SampleCount + 4) * 4) + 1
            If I_Tracep2 + ((App.Globals.SampleCount + 4) * 4) - 1 > LOF(n_freep2) Then Exit For
            FileGet(n_freep2, CData, I_Tracep2)
            If _resampleMode = 0 Then
                M2 = 0
                For u2 = 0 To App.Globals.SampleCount - 3
                    Tr2(M2) = CData(u2)
                    M1 = Tr2(M2)
                    ' The step is the rounded difference to the next sample divided by _stride.
                    ' With stride 4 and samples 10 then 30, the step is 5. The slots hold 10, 10,
                    ' 15, 20, then 25, which the next sample overwrites with 30. A difference
                    ' below 0.5 rounds to 0 and gives a flat run.
                    IniT = CInt(CData(u2 + 1) - CData(u2))
                    NST0 = CSng(IniT / _stride)
                    For u1 = 0 To _stride - 1
                        NST1 = u1 * NST0
                        M2 = M2 + 1
                        Tr2(M2) = M1 + NST1
                    Next u1
                Next u2
            End If
            If _resampleMode = 1 Then
                M2 = 0
                Dim iTI As Integer = CInt(App.Globals.SampleCount)
                For ui = 0 To App.Globals.SampleCount - 3
                    Tr2(M2) = CData(ui)
                    iTI = CInt(App.Globals.SampleCount - ui)
                    ' Uses the same room test as the first pass. Once it fails, the slot is
                    ' skipped without interpolation, and the next sample is written there.
                    If (iTI + M2) < _sampleCount Then
                        IniT = CInt(CData(ui + 1) - CData(ui))
                        NST0 = CSng(IniT / _stride)
                        For u1 = 0 To _stride - 1
                            NST1 = u1 * NST0
                            M2 = M2 + 1
                            Tr2(M2) = CData(ui) + NST1
                        Next u1
                    Else : M2 = M2 + 1
                    End If
                Next ui
            End If
            ReDim _realPart2(App.SignalBuffers.WindowType), _imagPart(App.SignalBuffers.WindowType)
            ' Slots 1 to _sampleCount go in without a shift, unlike the gain pass.
            For Ip = 1 To _sampleCount
                _realPart2(Ip) = Tr2(Ip)
                _imagPart(Ip) = 0
            Next Ip
            Pcord = _fft.CFFT(_realPart2, _imagPart, App.SignalBuffers.WindowType)
            For C = 0 To App.SignalBuffers.WindowType - 1
                FF = C * App.SignalBuffers.NoiseFloor
                If FF <= _lowCutoff Then _realPart2(C) = 0 : _imagPart(C) = 0
                If FF > App.SignalBuffers.YMax Then _realPart2(C) = 0 : _imagPart(C) = 0
            Next

            CTL = 0
            For St = App.SignalBuffers.CursorSample To CLng(App.SignalBuffers.ZoomFactor)
                ALPHA = (180 - App.SignalBuffers.FirstIndex * CTL) * (Math.PI / 180)
                _realPart2(St) = Math.Sin(ALPHA) * _realPart2(St)
                _imagPart(St) = Math.Sin(ALPHA) * _imagPart(St)
                CTL = CTL + 1
            Next
            CTL = 0
            For St = CLng(App.SignalBuffers.PanOffset) To App.SignalBuffers.MarkerSample
                ALPHA = (90 - App.SignalBuffers.LastIndex * CTL) * (Math.PI / 180)
                _realPart2(St) = Math.Sin(ALPHA) * _realPart2(St)
                _imagPart(St) = _imagPart(St) * Math.Sin(ALPHA)
                CTL = CTL + 1
            Next

            Pcord = _fft.ICFFT(_realPart2, _imagPart, _fftLength)
            ' Shifts the filtered result down one slot after clipping, so slot 0 is then replaced
            ' by the raw first sample.
            For u3 = 1 To _sampleCount - 1
                If _realPart2(u3) > App.Globals.AmplitudeMax Then _realPart2(u3) = App.Globals.AmplitudeMax
                If _realPart2(u3) < (-App.Globals.AmplitudeMax) Then _realPart2(u3) = (-App.Globals.AmplitudeMax)
                Tr2(u3 - 1) = CSng(_realPart2(u3))
            Next u3
            Tr2(0) = CData(0)
            For u3 = 0 To _sampleCount - 1
                ' Slot 0 is written unscaled. Every other slot is multiplied by the gain and
                ' clipped again, because the gain can push values past AmplitudeMax.
                If u3 = 0 Then Scale = Tr2(u3)
                If u3 > 0 Then Scale = Tr2(u3) * IF2
                If Scale > App.Globals.AmplitudeMax Then Scale = App.Globals.AmplitudeMax
                If Scale < (-App.Globals.AmplitudeMax) Then Scale = (-App.Globals.AmplitudeMax)
                ' Each Single becomes four bytes in BitConverter's platform byte order, written
                ' one at a time.
                _valueBytes = BitConverter.GetBytes(Scale)
                _byteIndex = 0
                Do
                    _outputStream.WriteByte(_valueBytes(CInt(_byteIndex)))
                    _byteIndex += 1
                Loop Until _byteIndex > 3
            Next u3
            ' The first three trailer values are copied from the input record. The fourth is
            ' written as zero, so output records are _sampleCount + 4 singles.
            Scale = CData(CInt(App.Globals.SampleCount))
            _valueBytes = BitConverter.GetBytes(Scale)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(CInt(_byteIndex)))
                _byteIndex += 1
            Loop Until _byteIndex > 3
            x0 = App.Globals.SampleCount + 1
            Scale = CData(CInt(x0))
            _valueBytes = BitConverter.GetBytes(Scale)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(CInt(_byteIndex)))
                _byteIndex += 1
            Loop Until _byteIndex > 3
            x0 = App.Globals.SampleCount + 2
            Scale = CData(CInt(x0))
            _valueBytes = BitConverter.GetBytes(Scale)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(CInt(_byteIndex)))
                _byteIndex += 1
            Loop Until _byteIndex > 3
            Scale = 0
            _valueBytes = BitConverter.GetBytes(Scale)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(CInt(_byteIndex)))
                _byteIndex += 1
            Loop Until _byteIndex > 3
        Next Ii
        ' Both files are closed before the work path can be switched to the new file below.
        _outputStream.Close()
        FileClose(n_freep2)


        'Writing INFO  File settings for output TEMP File 
        If App.RunFlags.IsCancelled Then

            ' When IsCancelled is set, the temp file becomes the work file.
            App.Globals.WorkFilePath = App.SignalBuffers.FileTitle
            ' SampleCount must follow the file switch, since record size is derived from it.
            App.Globals.SampleCount = _sampleCount
            My.Forms.dlgBath.Label1.Text = App.Globals.WorkFilePath

        End If


        ' SelectOutputFile runs only when neither IsCancelled nor IsActive is set.
        If Not App.RunFlags.IsCancelled And Not App.AppSettings.IsActive Then SelectOutputFile()

    End Sub
#End Region
End Class
End Namespace
