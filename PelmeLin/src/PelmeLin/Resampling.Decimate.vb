' Decimates a binary file of fixed-length float records into a shorter file in the temp area,
' writing one output record per input record. ResampleFile2 picks the output sample count and
' stride from _resampleMode and builds 0/1 coefficients from the stride. It runs each record
' through _sigProc.FIR_Filter with clamping, then keeps every stride-th filtered value. Each
' output record is _sampleCount values, then three values copied from the input record's tail,
' then a zero. App.SignalBuffers.FileTitle and App.Globals.ProcessedFile both end up naming the
' new file.
Namespace PelmeLin
Partial Public Class Resampling
    Inherits System.Windows.Forms.Form

    Private Sub ResampleFile2()
        ' A temporary file is made first so its unique name can be reused for the file moved into
        ' the GPR_temp folder.
        App.SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()
        Dim outIndex As Integer
        Dim tempName As String = My.Computer.FileSystem.GetName(App.SignalBuffers.FileTitle)
        Dim targetPath As String = GPR_temp & App.StringTable.DecodeString(11907) & tempName
        ' FileTitle is updated after the move so later steps, the save too, use the new location.
        System.IO.File.Move(App.SignalBuffers.FileTitle, targetPath)
        App.SignalBuffers.FileTitle = targetPath
        Dim traceIndex, filePos, i As Long
        Dim sampleTotal As Integer = CInt(App.Globals.SampleCount)
        Dim lastIndex As Long = App.Globals.SampleCount - 1
        Dim traceUpper As Short = CShort(App.Globals.SampleCount + 4 - 1)
        ' Holds one input record of SampleCount + 4 singles, at indexes 0 to SampleCount + 3.
        Dim traceData(traceUpper) As Single
        _outputStream = System.IO.File.OpenWrite(App.SignalBuffers.FileTitle)
        App.Globals.ProcessedFile = App.SignalBuffers.FileTitle
        Dim fileNum As Integer = FreeFile()
        FileOpen(fileNum, App.Globals.DataFilePath, OpenMode.Binary)
        Dim fileLength As Long = LOF(fileNum)
        ' Each record is SampleCount + 4 four-byte values, so 512 samples give 2064 bytes per
        ' record. CInt rounds to nearest, and the check in the loop stops at any record that would
        ' run past the end of the file.
        App.Globals.RecordCount = CInt(fileLength / 4 / (App.Globals.SampleCount + 4))
        Dim j, k As Long
        Dim sampleValue As Single
        Dim unusedCounter As Long = 0
        Dim remaining As Integer
        Dim outTrace(), filtered() As Single
        Dim taps As Long
        Dim bufferUpper As Short
        Dim lastSample As Integer
        Dim highCut, lowCut As Single
        Dim order As Short
        Dim filterOut As Double
        Dim countA, countB As Long
        Dim flag As Short

        If _resampleMode = 0 Then
            _sampleCount = CInt(App.Globals.SampleCount / _stride)
        End If
        If _resampleMode = 1 Then
            _sampleCount = CInt(Val(TextBox1.Text))
        End If
        ' The output count is raised to a multiple of 4 and the stride is recomputed. For 500
        ' samples with stride 3, 167 becomes 168 and the stride stays CShort(2.98) = 3.
        If _sampleCount / 4 <> Fix(_sampleCount / 4) Then
            For i = 0 To 4
                _sampleCount += 1
                If _sampleCount / 4 = Fix(_sampleCount / 4) Then
                    _stride = CShort(App.Globals.SampleCount / _sampleCount)
                    Exit For
                End If
            Next
        End If
        ' Mode 1 takes the floor here, but the loop below replaces it with the ceiling for each
        ' trace.
        If _resampleMode = 1 Then
            _stride = CShort(Math.Floor(App.Globals.SampleCount / _sampleCount))
        End If

        ReDim outTrace(_sampleCount)
        lastIndex = App.Globals.SampleCount
        ReDim filtered(CInt(lastIndex))
        bufferUpper = CShort(App.Globals.SampleCount * 2)
        ' A Static local is created on the first call only and kept between calls. Entries 0 to
        ' taps are rewritten for every trace below.
        Static _extraDoubles(CInt(App.Globals.SampleCount)) As Double
        ReDim App.SignalBuffers.RealParts(bufferUpper)
        lastSample = CInt(App.Globals.SampleCount - 1)
        taps = 4
        App.SignalBuffers.SampleRate2 = CSng(1 / (App.Globals.TimeRangeNs * 0.000000001))
        App.SignalBuffers.FrequencyResolution = CSng(App.Globals.SampleCount / 2 * App.SignalBuffers.SampleRate2 * 0.000001)
        ' This works out to about 0.5 / _stride, so stride 2 gives 0.25 and highCut * taps = 1.
        highCut = CSng(Val(App.SignalBuffers.FrequencyResolution / _stride) * 0.5 / App.SignalBuffers.FrequencyResolution)
        lowCut = CSng(0.5 / App.SignalBuffers.FrequencyResolution)
        order = CShort(taps * 2 - 1)
        countA = 0
        countB = 0
        flag = 1

        PrBar.Maximum = App.Globals.RecordCount
        PrBar.Minimum = 0
        PrBar.Value = 0

        For traceIndex = 1 To App.Globals.RecordCount
            Application.DoEvents()
            PrBar.Value = CInt(traceIndex)
            ' FileGet positions are 1-based byte offsets, so record 3 of a 512-sample file starts
            ' at byte 2 * 2064 + 1 = 4129.
            filePos = (traceIndex - 1) * (App.Globals.SampleCount + 4) * 4 + 1
            If filePos + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(fileNum) Then
                Exit For
            End If
            FileGet(fileNum, traceData, filePos)

            For i = 1 To lastSample
                ' Samples are read one index ahead, so RealParts(i) gets traceData(i + 1), and
                ' this loop never writes RealParts(0).
                App.SignalBuffers.RealParts(i) = traceData(i + 1)
            Next

            For j = 0 To taps
                ' Coefficient j is 1 only when it lies strictly between lowCut * taps and highCut
                ' * taps, and 0 otherwise.
                If j > CInt(lowCut * taps) And j < CInt(highCut * taps) Then
                    _extraDoubles(j) = 1
                Else
                    _extraDoubles(j) = 0
                End If
            Next

            For j = 0 To lastSample
                If j = 0 Then
                    ' True is passed for the first sample and False afterwards. The value used is
                    ' read from filterOut, and k is overwritten later.
                    k = CLng(_sigProc.FIR_Filter(True, App.SignalBuffers.RealParts(j), taps, _extraDoubles, filterOut))
                Else
                    k = CLng(_sigProc.FIR_Filter(False, App.SignalBuffers.RealParts(j), taps, _extraDoubles, filterOut))
                End If
                If filterOut > App.Globals.ClampLimit Then
                    filterOut = App.Globals.ClampLimit
                End If
                If filterOut < -App.Globals.ClampLimit Then
                    filterOut = -App.Globals.ClampLimit
                End If
                filtered(j) = CSng(filterOut)
            Next
            ' After the loop j equals SampleCount, so the record's first value is stored just past
            ' the filtered samples.
            filtered(j) = traceData(0)

            If _resampleMode = 0 Then
                outIndex = 1
                ' Mode 0 copies filtered(1), filtered(1 + stride) and so on into outTrace,
                ' starting at index 1.
                For i = 1 To App.Globals.SampleCount Step _stride
                    outTrace(outIndex) = filtered(i)
                    outIndex += 1
                Next
            End If
            If _resampleMode = 1 Then
                outIndex = 1
                remaining = CInt(App.Globals.SampleCount)
                ' Ceiling keeps the number of picked values within _sampleCount. For example, 512
                ' samples to 200 gives stride 3, and stride 1 for the last 40 samples, 198 values.
                _stride = CShort(Math.Ceiling(App.Globals.SampleCount / _sampleCount))
                i = 0
                Do While i <= App.Globals.SampleCount - _stride
                    outTrace(outIndex) = filtered(i)
                    outIndex += 1
                    remaining = CInt(App.Globals.SampleCount - i)
                    If remaining + outIndex <= _sampleCount + 1 Then
                        _stride = 1
                    End If
                    i += _stride
                Loop
            End If
            ' The record's first value passes through unfiltered as the first output value.
            outTrace(0) = traceData(0)

            For j = 0 To _sampleCount - 1
                sampleValue = outTrace(j)
                ' BitConverter gives each Single's four bytes in the platform's byte order.
                _valueBytes = BitConverter.GetBytes(sampleValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                Next
            Next

            ' The three values after the samples are copied unchanged and then a zero is added, so
            ' each output record is _sampleCount + 4 values.
            sampleValue = traceData(CInt(App.Globals.SampleCount))
            _valueBytes = BitConverter.GetBytes(sampleValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next

            k = App.Globals.SampleCount + 1
            sampleValue = traceData(k)
            _valueBytes = BitConverter.GetBytes(sampleValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next

            k = App.Globals.SampleCount + 2
            sampleValue = traceData(k)
            _valueBytes = BitConverter.GetBytes(sampleValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next

            sampleValue = 0
            _valueBytes = BitConverter.GetBytes(sampleValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next
        Next

        _outputStream.Close()
        FileClose(fileNum)
        ' Both files are closed before this point, and SelectOutputFile runs only when IsCancelled
        ' is not set.
        If Not App.RunFlags.IsCancelled Then
            SelectOutputFile()
        End If
    End Sub
End Class
End Namespace
