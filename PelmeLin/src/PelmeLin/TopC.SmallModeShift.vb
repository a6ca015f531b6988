Option Strict Off
Option Explicit On

Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class TopC
    Inherits System.Windows.Forms.Form


    ' ***********************************************************************************************
    Private Sub ExportWaveform2()

        ' With Resume Next, a failing statement is skipped and the next one runs; a failed open,
        ' read or copy is checked for and stops the export.
        On Error Resume Next

        _defaultFileName = My.Computer.FileSystem.GetTempFileName()

        Dim marginSng As Single
        Dim deltaSng As Single
        Dim j As Integer
        Dim td As Double
        Dim delayInSnapshotsDbl As Double
        Dim newNN As Long
        Dim buffSngArr() As Single
        Dim ll As Long
        Dim posLng As Long
        Dim offsetHzInt As Integer
        Dim lastIndexInt As Integer
        Dim buffUpperShort As Short
        Dim saveBuffSngArr() As Single
        Dim k As Integer
        Dim idxInt As Integer
        Dim xSng As Single
        Dim fileNumberInt As Integer
        Dim FN As Integer
        Dim levelDbl As Double
        Dim valueSng As Single
        Dim actionStr As String

        td = _currentLevel - _minAltitude

        If td > EncoderState.Factor15 Then

            valueSng = CSng(Format(td / EncoderState.Factor15, StringTable.DecodeString(18673)))

            StatusMessages.StatusText = StringTable.DecodeString(69554)
            Call StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2

            StatusMessages.StatusText = StringTable.DecodeString(69569)
            Call StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2

            StatusMessages.StatusText = StringTable.DecodeString(29642)
            Call StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2

            actionStr = StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + CStr(valueSng) + StringTable.DecodeString(11990) + StatusMessages.LastMessage + StringTable.DecodeString(11990) + StatusMessages.Code

            If MsgBox(actionStr, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then


                Close()

                Exit Sub

            End If

        End If

        delayInSnapshotsDbl = td * EncoderState.TimeRangeNs / (EncoderState.Factor15 * 100)

        _currentTime = EncoderState.TimeRangeNs + delayInSnapshotsDbl

        ' Stretches the record length by the level range, e.g. SampleCount=512, td=25, Factor15=100
        ' gives 640 samples.
        _sampleCount = CInt(EncoderState.SampleCount + EncoderState.SampleCount * td / EncoderState.Factor15)

        ' Rounds _sampleCount up to a multiple of 4, e.g. 641 becomes 644; at most three steps are
        ' needed, so the loop always exits early.
        If Fix(_sampleCount / 4) <> _sampleCount / 4 Then

            For j = 0 To 20

                _sampleCount = _sampleCount + 1

                If _sampleCount / 4 = Fix(_sampleCount / 4) Then Exit For

            Next

        End If

        marginSng = 0.3 * _currentTime / 2

        newNN = _sampleCount + 10

        ' When levelDbl is at least _minAltitude, RepeatCount + SampleCount stays within _sampleCount,
        ' and the 10 spare slots absorb rounding.
        ReDim buffSngArr(newNN)

        offsetHzInt = CInt(EncoderState.SampleCount)

        lastIndexInt = CInt(EncoderState.SampleCount - 1)

        ' A record holds SampleCount samples followed by 4 trailing floats, so it is (SampleCount + 4) * 4
        ' bytes long.
        buffUpperShort = CShort(EncoderState.SampleCount + 4 - 1)

        ReDim saveBuffSngArr(buffUpperShort)

        _outputStream = File.OpenWrite(_defaultFileName)

        EncoderState.Text59 = _defaultFileName


        PrBar.Minimum = 0 'the minimum value of the progress bar
        PrBar.Maximum = EncoderState.TotalTraceCount 'the maximum value of the progress bar
        PrBar.Value = 0 'the starting value of the progress bar (this setting control the progress of bar).

        StatusMessages.StatusText = StringTable.DecodeString(69584)
        Call StatusMessages.Show2()
        Label1.Text = StatusMessages.Value2

        ' *****************************************

        fileNumberInt = FreeFile()
        Err.Clear()
        If File.Exists(EncoderState.WorkFilePath) Then FileOpen(fileNumberInt, EncoderState.WorkFilePath, OpenMode.Binary) Else Err.Raise(53)
        ' A missing or unreadable input file stops the export: the error is shown and nothing is
        ' saved.
        If Err.Number <> 0 Then
            _outputStream.Close()
            MsgBox(Err.Description)
            Exit Sub
        End If
        EncoderState.TraceFileLength = LOF(fileNumberInt)   ' СКОЛЬКО ВСЕГО

        FN = CInt(EncoderState.SampleCount - 5)

        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Minimum = 0
        PrBar.Value = 0
        PrBar.Visible = True

        ' *****************************************

        For ll = 1 To EncoderState.TotalTraceCount
            If Err.Number <> 0 Then Exit For

            Application.DoEvents() 'дает выполниться другим потокам в Windows 

            ' Redimensioning zeroes the buffer, so the slots in front of the shift stay 0 for
            ' every trace.
            ReDim buffSngArr(newNN)


            PrBar.Value = CInt(ll)

            ' FileGet positions are 1-based bytes, e.g. with SampleCount=512 record 2 starts at byte
            ' 2065.
            posLng = (ll - 1) * (EncoderState.SampleCount + 4) * 4 + 1

            ' Stops before a record that would run past the end of the file, so no partial record
            ' is read.
            If posLng + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fileNumberInt) Then Exit For
            FileGet(fileNumberInt, saveBuffSngArr, posLng)

            ' *****************************************

            levelDbl = _levelValues(CInt(ll))
            PrBar.Value = CInt(ll)

            deltaSng = _currentLevel - levelDbl

            ' Shift in samples, e.g. deltaSng=10, SampleCount=512, Factor15=100 gives 51.
            SignalBuffers.RepeatCount = CInt(deltaSng * offsetHzInt / EncoderState.Factor15)

            FN = _sampleCount - SignalBuffers.RepeatCount

            ' Record samples from index 1 are placed at the shift position; only the first SampleCount
            ' buffer slots are written below, so samples pushed past them are dropped.
            Array.Copy(saveBuffSngArr, 1, buffSngArr, SignalBuffers.RepeatCount, offsetHzInt)
            ' Element 0 keeps its original value rather than being shifted.
            buffSngArr(0) = saveBuffSngArr(0)

            For k = 0 To offsetHzInt - 1

                xSng = buffSngArr(k)
                'если мы хот записать число с плавющею точкой удлинной 4 

                _byteBuffer = System.BitConverter.GetBytes(xSng) 'Конвертируем число в масив 
                For _byteIndex = 0 To 3
                    'Записываем каждый байт масива
                    _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
                Next

            Next


            ' The first three trailing floats are copied unchanged, so each output record keeps
            ' the input record size.
            xSng = saveBuffSngArr(CInt(EncoderState.SampleCount))


            'если хот записать число с плавющею точкой удлинной 4 
            _byteBuffer = BitConverter.GetBytes(xSng) 'Конвертируем число в масив 
            For _byteIndex = 0 To 3
                'Записываем каждый байт масива
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
            Next

            idxInt = CInt(EncoderState.SampleCount + 1)
            xSng = saveBuffSngArr(idxInt)

            'если хот записать число с плавющею точкой удлинной 4 

            _byteBuffer = BitConverter.GetBytes(xSng) 'Конвертируем число в масив 
            For _byteIndex = 0 To 3
                'Записываем каждый байт масива
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
            Next

            idxInt = CInt(EncoderState.SampleCount + 2)
            xSng = saveBuffSngArr(idxInt)

            'если хот записать число с плавющею точкой удлинной 4 

            _byteBuffer = System.BitConverter.GetBytes(xSng) 'Конвертируем число в масив 
            For _byteIndex = 0 To 3
                'Записываем каждый байт масива
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
            Next

            ' The fourth trailing float is always written as 0.
            xSng = 0

            'если хот записать число с плавющею точкой удлинной 4 

            _byteBuffer = System.BitConverter.GetBytes(xSng) 'Конвертируем число в масив 
            For _byteIndex = 0 To 3
                'Записываем каждый байт масива
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
            Next

        Next
        ' A trace that fails, such as one whose shift is out of range, stops the export: the error
        ' is shown and nothing is saved.
        If Err.Number <> 0 Then
            _outputStream.Close()
            FileClose(fileNumberInt)
            MsgBox(Err.Description)
            Exit Sub
        End If

        _outputStream.Close()
        ' **********************

        FileClose(fileNumberInt)

        ' Each written trace holds SampleCount samples, so _sampleCount is set back to that before
        ' SaveResults.
        _sampleCount = offsetHzInt

        SaveResults()

    End Sub
    ' ***********************************************************************************************
    Private Sub CalculateDisplayScale()

        ' TimeRangeNs is scaled by 1e-9, e.g. TimeRangeNs=0.5 gives 2e9.
        SignalBuffers.Offset = CSng(1 / (EncoderState.TimeRangeNs * 0.000000001))
        SignalBuffers.WindowType = 0

        Dim stepNsDbl As Single
        Dim threshSng As Single
        Dim stepHzSng As Single
        Dim xMinSng As Single
        Dim i As Long
        Dim sngHz1 As Long
        Dim sngHz As Long

        ' WindowType becomes SampleCount when it is a power of two from 4 to 65536, otherwise the next
        ' power up, e.g. 500 gives 512; below 4 or above 131072 it stays 0.
        For i = 2 To 16
            sngHz = CLng(2 ^ i)

            If sngHz = EncoderState.SampleCount Then
                SignalBuffers.WindowType = CInt(EncoderState.SampleCount)
                Exit For
            End If
        Next i

        If SignalBuffers.WindowType = 0 Then
            For i = 2 To 16
                sngHz = CLng(2 ^ i)
                sngHz1 = CLng(2 ^ (i + 1))

                If EncoderState.SampleCount > sngHz And EncoderState.SampleCount < sngHz1 Then
                    SignalBuffers.WindowType = CInt(sngHz1)
                    Exit For
                End If
            Next i
        End If

        SignalBuffers.OverlapCount = CInt(SignalBuffers.WindowType / 2)
        ' Half the window times Offset, scaled by 1e-6, e.g. 512 and 2e9 give 512000.
        SignalBuffers.MeanValue = CSng(SignalBuffers.WindowType / 2 * SignalBuffers.Offset * 0.000001)
        stepNsDbl = 1

        If Val(stepNsDbl) > 0 Then stepHzSng = CSng(stepNsDbl * 1000000.0)

        ' Below 10 channels the threshold drops 10% per channel (3 gives 0.7 × MeanValue), from 10
        ' on it drops 1% per channel.
        If _channelCount < 10 Then threshSng = CSng(SignalBuffers.MeanValue * (1 - _channelCount * 0.1))
        If Not (_channelCount < 10) Then threshSng = CSng(SignalBuffers.MeanValue * (1 - _channelCount * 0.01))

        xMinSng = CSng(threshSng * 1000000.0)

        If xMinSng > SignalBuffers.MeanValue * 1000000.0 Then
            xMinSng = CSng(SignalBuffers.MeanValue * 1000000.0)
        End If

        Dim factorSng As Single = 1.05F

        ' stepHzSng is always 1e6 here, so the cutoff is about 952381.
        If stepHzSng / factorSng > 0 Then _lowFrequencyCutoff = stepHzSng / factorSng
        If stepHzSng / factorSng <= 0 Then _lowFrequencyCutoff = 1

        ' YMax sits 5% above xMinSng but never exceeds MeanValue × 1e6.
        If xMinSng * factorSng < SignalBuffers.MeanValue * 1000000.0 Then SignalBuffers.YMax = xMinSng * factorSng
        If xMinSng * factorSng >= SignalBuffers.MeanValue * 1000000.0 Then SignalBuffers.YMax = CSng(SignalBuffers.MeanValue * 1000000.0) 'if not then set the default value

        SignalBuffers.NoiseFloor = SignalBuffers.Offset

        SignalBuffers.ZoomFactor = stepHzSng / SignalBuffers.NoiseFloor
        SignalBuffers.PanOffset = xMinSng / SignalBuffers.NoiseFloor
        SignalBuffers.CursorSample = CLng(Fix(_lowFrequencyCutoff / SignalBuffers.NoiseFloor))

        SignalBuffers.MarkerSample = CLng(Fix(SignalBuffers.YMax / SignalBuffers.NoiseFloor))

        Dim spanSng As Single = SignalBuffers.ZoomFactor - SignalBuffers.CursorSample

        ' Keeps the division below from hitting zero.
        If spanSng = 0 Then spanSng = 0.001F

        SignalBuffers.FirstIndex = CLng(90 / spanSng)

        spanSng = SignalBuffers.MarkerSample - SignalBuffers.PanOffset

        If spanSng = 0 Then spanSng = 0.001F

        SignalBuffers.LastIndex = CLng(90 / spanSng)

        SignalBuffers.WindowType = 0

        ' Same power-of-two rounding as above, applied to _sampleCount.
        For i = 2 To 16
            sngHz = CLng(2 ^ i)

            If sngHz = _sampleCount Then
                SignalBuffers.WindowType = _sampleCount
                Exit For
            End If
        Next i

        If SignalBuffers.WindowType = 0 Then
            For i = 2 To 16
                sngHz = CLng(2 ^ i)
                sngHz1 = CLng(2 ^ (i + 1))

                If _sampleCount > sngHz And _sampleCount < sngHz1 Then
                    SignalBuffers.WindowType = CInt(sngHz1)
                    Exit For
                End If
            Next i
        End If

        ' The upper bound is WindowType, so each array has WindowType + 1 elements, or one when
        ' WindowType is 0.
        ReDim SignalBuffers.InputSamples(SignalBuffers.WindowType)
        ReDim SignalBuffers.OutputReal(SignalBuffers.WindowType)

    End Sub

End Class
End Namespace
