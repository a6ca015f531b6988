' Cancels the band-pass dialog, and also rewrites the current work file through a frequency-domain
' band-pass filter. OnCancelClick restores the active MainForm's run state and closes the dialog
' with Cancel. ExportSpectrumFile reads fixed-size trace records from EncoderState.WorkFilePath.
' It first filters at most twelve traces to measure how much the filter shrinks peak amplitude,
' then filters every trace, rescales it by the averaged ratio and writes it to a temp file. At the
' end SampleCount and WorkFilePath describe the new file, so later readers use its padded record
' size.
Imports System.IO
Imports MathLibX
Imports App

Namespace PelmeLin
Partial Public Class TopC
    Inherits System.Windows.Forms.Form

    Private Sub OnCancelClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The dialog acts on whichever MDI child is active when Cancel is pressed; when that child
        ' is not a MainForm, only the dialog closes.
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If (TypeOf EncoderState.ActiveScanForm Is MainForm) Then
            Dim m_mainForm As MainForm = DirectCast(EncoderState.ActiveScanForm, MainForm)
            ' Clearing IsLooped and IsPaused, re-enabling both buttons and unchecking tbSurface
            ' return the main form to normal running; the two Invalidate calls make the ruler and
            ' waterfall repaint.
            SignalBuffers.IsLooped = False
            m_mainForm.Ruler_Left.Invalidate()
            m_mainForm.picWattefall.Invalidate()
            OK_Button.Enabled = True
            Button1.Enabled = True
            SignalBuffers.IsPaused = False

            My.Forms.MDIParent1.tbSurface.Checked = False
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ExportSpectrumFile()
        ' The filtered output goes to a new temp file whose path is kept in FileTitle and Text59,
        ' and at the end becomes the work file.
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()
        Dim idx As Integer
        Dim c_fname As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)
        Dim i, offset, k As Long
        Dim MaxScanRange As Integer = CInt(EncoderState.SampleCount)
        Dim j As Long = EncoderState.SampleCount - 1
        ' The buffer holds SampleCount + 4 values (indices 0 to SampleCount + 3), so one FileGet reads one
        ' whole trace record: the samples plus four trailer values.
        Dim ns_c As Short = EncoderState.SampleCount + 4 - 1
        Dim rfft() As Single
        ReDim rfft(ns_c)
        _outputStream = File.OpenWrite(SignalBuffers.FileTitle)
        EncoderState.Text59 = SignalBuffers.FileTitle
        Dim m_chan As Integer = FreeFile()
        FileOpen(m_chan, EncoderState.WorkFilePath, OpenMode.Binary)
        Dim rfft_l As Long = LOF(m_chan)
        ' Trace count is file length divided by the record size. For example, with SampleCount = 512 a
        ' record is 516 singles (2064 bytes), so a 20640-byte file gives 10 traces.
        EncoderState.TotalTraceCount = rfft_l / 4 / (EncoderState.SampleCount + 4)
        If (Not RunFlags.IsInteractive And Not RunFlags.IsCancelled) Then
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount
            PrBar.Value = 0

        End If
        Dim x, t2, nsr As Long
        Dim temp_int As Single
        ' The output trace length is padded up to a multiple of 4, and _channelCount is recomputed
        ' from it. For example, 510 samples times 1 channel gives 510, which grows to 511 and then
        ' 512; at most three increments are ever needed.
        _sampleCount = EncoderState.SampleCount * _channelCount
        If _sampleCount / 4 <> Fix(_sampleCount / 4) Then
            For k = 0 To 4
                _sampleCount = _sampleCount + 1
                If _sampleCount / 4 = Fix(_sampleCount / 4) Then
                    _channelCount = _sampleCount / EncoderState.SampleCount
                    Exit For
                End If
            Next
        End If

        ' ftr has _sampleCount + 2 slots, indices 0 to _sampleCount + 1, which leaves room for the
        ' shifted copies below.
        j = _sampleCount + 1
        Dim ftr(j) As Single
        CalculateDisplayScale()
        _fftDirection = SignalBuffers.WindowType
        PrBar.Maximum = 11
        PrBar.Minimum = 0
        PrBar.Value = 0
        Dim xtr As Single
        Dim alpha As Long
        Dim tonum As Double
        Dim maxs0 As Long = 0
        Dim maxs1 As Long = 0
        Dim ib As Short = 1
        ReDim _bandScales(0)
        Dim MaxSample As Short
        If EncoderState.TotalTraceCount > 11 Then
            MaxSample = 11
        Else
            MaxSample = EncoderState.TotalTraceCount
        End If
        For i = 0 To MaxSample
            System.Windows.Forms.Application.DoEvents()
            maxs0 = 0
            maxs1 = 0
            PrBar.Value = i
            ' FileGet takes 1-based byte positions. For example, with SampleCount = 512, trace 2
            ' starts at 2 * 516 * 4 + 1 = 4129.
            offset = i * (EncoderState.SampleCount + 4) * 4 + 1
            If offset + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(m_chan) Then Exit For

            FileGet(m_chan, rfft, offset)

            ' A fresh buffer for each trace, so the slots between the spread samples keep nothing of
            ' the previous trace.
            ReDim ftr(j)
            '----------------------------------------
            'scan for maximum amplitude
            '----------------------------------------
            idx = 0
            ' Input samples are spread into ftr with stride _channelCount, so with a stride of 2
            ' the odd slots stay zero. The input peak skips the first five and last five positions
            ' and any magnitude above 32768.
            For k = 0 To EncoderState.SampleCount - 3
                ftr(idx) = rfft(k)
                idx = idx + _channelCount
                If (k > 4 And k < EncoderState.SampleCount - 5) Then
                    If (Math.Abs(rfft(k))) > maxs0 Then
                        If (Math.Abs(rfft(k)) <= 32768) Then
                            maxs0 = Math.Abs(rfft(k))
                        End If
                    End If
                End If
            Next
            '----------------------------------------
            ReDim _phases(SignalBuffers.WindowType)
            ReDim _imagPart(SignalBuffers.WindowType)
            ' _phases and _imagPart have WindowType + 1 slots, so this shifted copy needs
            ' WindowType to be at least _sampleCount - 2, or an IndexOutOfRangeException is
            ' raised.
            For k = 2 To _sampleCount - 2
                _phases(k - 2) = ftr(k)
                _imagPart(k) = 0
            Next
            ' The code after this call reads _phases and _imagPart as the spectrum; the value
            ' returned into x is not used.
            x = _fftEngine.CFFT(_phases, _imagPart, SignalBuffers.WindowType)

            ' A bin is zeroed when its index times NoiseFloor is at or below _lowFrequencyCutoff
            ' or above YMax. For example, with NoiseFloor = 2 and a cutoff of 10, bins 0 to 5 are
            ' cleared.
            For k = 0 To SignalBuffers.WindowType - 1
                xtr = k * SignalBuffers.NoiseFloor
                If xtr <= _lowFrequencyCutoff Then
                    _phases(k) = 0
                    _imagPart(k) = 0
                End If
                If xtr > SignalBuffers.YMax Then
                    _phases(k) = 0
                    _imagPart(k) = 0
                End If
            Next
            alpha = 0
            ' A rising sine taper from CursorSample to ZoomFactor. With FirstIndex = 10, the
            ' weight is sin 180° = 0 at the first bin, sin 150° = 0.5 at the fourth and sin 90° =
            ' 1 at the tenth.
            For k = SignalBuffers.CursorSample To SignalBuffers.ZoomFactor
                tonum = (180 - SignalBuffers.FirstIndex * alpha) * (Math.PI / 180)
                _phases(k) = Math.Sin(tonum) * _phases(k)
                _imagPart(k) = Math.Sin(tonum) * _imagPart(k)
                alpha = alpha + 1
            Next
            alpha = 0
            ' A falling taper from PanOffset to MarkerSample. With LastIndex = 10, the weight
            ' starts at sin 90° = 1, is 0.5 at the seventh bin and reaches 0 at the tenth.
            For k = SignalBuffers.PanOffset To SignalBuffers.MarkerSample
                tonum = (90 - SignalBuffers.LastIndex * alpha) * (Math.PI / 180)
                _phases(k) = Math.Sin(tonum) * _phases(k)

                _imagPart(k) = _imagPart(k) * Math.Sin(tonum)
                alpha = alpha + 1

            Next
            x = _fftEngine.ICFFT(_phases, _imagPart, _fftDirection)
            ' Filtered values are moved down one slot into ftr. The output peak covers x from 5 to
            ' _sampleCount - 2.
            For x = 2 To _sampleCount - 1
                ' Filtered samples are clipped to plus or minus AmplitudeMax.
                If (_phases(x) > EncoderState.AmplitudeMax) Then
                    _phases(x) = EncoderState.AmplitudeMax
                End If
                If (_phases(x) < -EncoderState.AmplitudeMax) Then
                    _phases(x) = -EncoderState.AmplitudeMax
                End If
                ftr(x - 1) = _phases(x)
                '----------------------------------------
                'scan for maximum amplitude
                '----------------------------------------
                If (x > 4 And x < _sampleCount - 1) Then
                    If Math.Abs(ftr(x - 1)) > maxs1 Then
                        maxs1 = Math.Abs(ftr(x - 1))
                    End If
                End If
            Next
            ftr(0) = rfft(0)
            ' A filter that silences a trace would otherwise divide by zero. For example, maxs0 =
            ' 3000 and maxs1 = 1000 give a ratio ib of 3.
            If (maxs1 = 0) Then maxs1 = 1
            ib = maxs0 / maxs1
            ' ReDim Preserve grows _bandScales by one slot per trace read, keeping the earlier
            ' ratios.
            ReDim Preserve _bandScales(i)
            _bandScales(i) = ib

        Next
        Dim sumgain As Long = 0
        ' The sum stops at UBound - 1, so the last stored ratio is left out. For example, ratios
        ' 2, 4 and 9 sum to 6, and dividing by UBound 2 gives ib = 3.
        For k = 0 To UBound(_bandScales) - 1
            sumgain = sumgain + _bandScales(k)
        Next
        ' A file of one trace stores a single ratio, which is then taken as it is.
        If UBound(_bandScales) > 0 Then ib = sumgain / UBound(_bandScales) Else ib = _bandScales(0)
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        ' Offsets use i - 1, so this pass reads traces 0 to TotalTraceCount - 1.
        For i = 1 To EncoderState.TotalTraceCount
            System.Windows.Forms.Application.DoEvents()
            maxs0 = 0
            maxs1 = 0
            PrBar.Value = i
            offset = (i - 1) * (EncoderState.SampleCount + 4) * 4 + 1
            If offset + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(m_chan) Then Exit For

            FileGet(m_chan, rfft, offset)

            ReDim ftr(j)
            idx = 0
            For k = 0 To EncoderState.SampleCount - 3
                ftr(idx) = rfft(k)
                idx = idx + _channelCount

            Next
            '----------------------------------------
            ReDim _phases(SignalBuffers.WindowType)
            ReDim _imagPart(SignalBuffers.WindowType)
            ' This pass copies without a shift, so WindowType must be at least _sampleCount.
            For k = 1 To _sampleCount
                _phases(k) = ftr(k)
                _imagPart(k) = 0
            Next
            x = _fftEngine.CFFT(_phases, _imagPart, SignalBuffers.WindowType)
            For k = 0 To SignalBuffers.WindowType - 1
                xtr = k * SignalBuffers.NoiseFloor
                If xtr <= _lowFrequencyCutoff Then
                    _phases(k) = 0
                    _imagPart(k) = 0
                End If
                If xtr > SignalBuffers.YMax Then
                    _phases(k) = 0
                    _imagPart(k) = 0
                End If
            Next
            alpha = 0
            For k = SignalBuffers.CursorSample To SignalBuffers.ZoomFactor
                tonum = (180 - SignalBuffers.FirstIndex * alpha) * (Math.PI / 180)
                _phases(k) = Math.Sin(tonum) * _phases(k)
                _imagPart(k) = Math.Sin(tonum) * _imagPart(k)
                alpha = alpha + 1
            Next
            alpha = 0
            For k = SignalBuffers.PanOffset To SignalBuffers.MarkerSample
                tonum = (90 - SignalBuffers.LastIndex * alpha) * (Math.PI / 180)
                _phases(k) = Math.Sin(tonum) * _phases(k)
                _imagPart(k) = _imagPart(k) * Math.Sin(tonum)
                alpha = alpha + 1

            Next
            x = _fftEngine.ICFFT(_phases, _imagPart, _fftDirection)

            ' The same clipping as the calibration pass, again moving each value down one slot.
            For k = 1 To _sampleCount - 1
                If _phases(k) > EncoderState.AmplitudeMax Then
                    _phases(k) = EncoderState.AmplitudeMax
                End If
                If (_phases(k) < -EncoderState.AmplitudeMax) Then
                    _phases(k) = -EncoderState.AmplitudeMax
                End If

                ftr(k - 1) = _phases(k)


            Next
            ' Slot 0 always takes the raw first sample of the record.
            ftr(0) = rfft(0)
            ' Sample 0 is written unscaled. Every other sample is multiplied by the average gain
            ' ib and clipped to plus or minus AmplitudeMax.
            For t2 = 0 To _sampleCount - 1
                If t2 = 0 Then
                    temp_int = ftr(t2)
                End If
                If t2 > 0 Then
                    temp_int = ftr(t2) * ib
                End If
                If temp_int > EncoderState.AmplitudeMax Then
                    temp_int = EncoderState.AmplitudeMax
                End If
                If temp_int < -EncoderState.AmplitudeMax Then
                    temp_int = -EncoderState.AmplitudeMax
                End If


                ' Each value is written as four bytes from BitConverter, in the machine's byte
                ' order.
                _byteBuffer = System.BitConverter.GetBytes(temp_int)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_byteBuffer(_byteIndex))
                Next
            Next
            ' Three trailer values are copied from the input record and a zero is added as the
            ' fourth. Each output record is therefore _sampleCount + 4 singles, matching the
            ' record-size rule once SampleCount is updated.
            temp_int = rfft(EncoderState.SampleCount)
            _byteBuffer = System.BitConverter.GetBytes(temp_int)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_byteBuffer(_byteIndex))
            Next
            nsr = EncoderState.SampleCount + 1
            temp_int = rfft(nsr)
            _byteBuffer = System.BitConverter.GetBytes(temp_int)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_byteBuffer(_byteIndex))
            Next
            nsr = EncoderState.SampleCount + 2
            temp_int = rfft(nsr)
            _byteBuffer = System.BitConverter.GetBytes(temp_int)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_byteBuffer(_byteIndex))
            Next

            temp_int = 0
            _byteBuffer = System.BitConverter.GetBytes(temp_int)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_byteBuffer(_byteIndex))
            Next

        Next
        ' Both files are closed before the work file path is switched to the new file.
        _outputStream.Close()

        FileClose(m_chan)
        ' SampleCount becomes the padded length, so the next reader of WorkFilePath computes the
        ' right record size and trace count.
        EncoderState.SampleCount = _sampleCount


        EncoderState.WorkFilePath = SignalBuffers.FileTitle
    End Sub

End Class
End Namespace
