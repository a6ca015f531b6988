' Converts a binary input file into a temporary work file of 4-byte Single samples, one record at
' a time, then publishes channel 0's header values to EncoderState and SampleFileConverter. Each
' record starts with an antenna byte whose entry in ValueCounts gives how many samples to read and
' whose entry in PeakLevels gives the distance to the next record. After each record's samples, 16
' zero bytes are written. The loop can be cancelled through EncoderState.StopRequested.
Imports System.IO
Namespace App
Partial Module BinaryDataLoader

    Public Sub ConvertFile()
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        Dim position As Long
        Dim antennaByte As Byte
        Dim readStep As Long = 1
        Dim i As Integer
        Dim sampleCount As Long
        Dim dataPosition As Long
        Dim antenna As Object
        Dim counters(15) As Long 'Counters
        Dim headerValue As Integer
        Dim sampleValue As Single
        Dim recordIndex As Integer
        Dim fileLength As Integer
        ' Under On Error Resume Next, a failing statement is skipped and execution continues with
        ' the next one, so read or write errors do not stop the conversion.
        On Error Resume Next
        For i = 0 To 14 : counters(i) = 0 : Next
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        ' The maximum starts at 32768 and only rises when a sample is larger.
        EncoderState.AmplitudeMax = 2 ^ 15
        EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
        _dataStream = File.OpenWrite(EncoderState.WorkFilePath)

        recordIndex = 0
        fileLength = LOF(fileNumber)
        position = StartIndex + 1 'Skip file header
        'Process antenna # and data for each channel, record by record
        Do
            ' DoEvents lets a cancel click set StopRequested while the conversion runs; the flag is
            ' checked once per record.
            Application.DoEvents()
            If EncoderState.StopRequested Then
                ' Clearing the work path and LoadSucceeded tells callers that no converted output
                ' exists.
                EncoderState.WorkFilePath = ""
                FileClose(fileNumber)
                _dataStream.Close()
                _dataStream.Dispose()
                My.Forms.MDIParent1.PrBar.Visible = False
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit Sub
            End If
            'GPR .DZT
            FileGet(fileNumber, antennaByte, position)
            ' An antenna byte outside any of the three per-antenna arrays ends the conversion, as
            ' if the data had run out.
            If antennaByte > UBound(ValueCounts) OrElse antennaByte > UBound(PeakLevels) OrElse antennaByte > UBound(counters) Then Exit Do
            antenna = antennaByte
            sampleCount = ValueCounts(antenna)
            ' Sizing the array to sampleCount makes FileGet read exactly sampleCount Singles of 4
            ' bytes each.
            ReDim RecordValues(sampleCount - 1)
            dataPosition = position + 41
            ' Ends the loop when this record's samples would extend past the end of the input
            ' file.
            If dataPosition + sampleCount * 4 + 1 > fileLength Then Exit Do
            FileGet(fileNumber, RecordValues, dataPosition)
            For i = 0 To ValueCounts(antenna) - 1
                sampleValue = RecordValues(i)
                If sampleValue > EncoderState.AmplitudeMax Then EncoderState.AmplitudeMax = sampleValue
                ByteBuffer = System.BitConverter.GetBytes(sampleValue)
                For ByteCounter = 0 To 3
                    _dataStream.WriteByte(ByteBuffer(ByteCounter))
                Next
            Next
            'Add header data
            For i = 0 To 3
                ' Each record is followed by four zero Integers, 16 bytes in all.
                headerValue = 0
                ByteBuffer = System.BitConverter.GetBytes(headerValue)
                For ByteCounter = 0 To 3
                    _dataStream.WriteByte(ByteBuffer(ByteCounter))
                Next
            Next

            counters(antenna) = counters(antenna) + 1
            ' Records are PeakLevels(antenna)*4+42 bytes apart, so 512 gives a step of 2090 bytes.
            position = position + (PeakLevels(antenna) * 4 + 42)
        Loop
        _dataStream.Close()
        FileClose(fileNumber)
        EncoderState.LoadSucceeded = True
        AppState.IsLoaded = False

        Dim tempFileNumber As Integer
        tempFileNumber = FreeFile()
        FileOpen(tempFileNumber, EncoderState.WorkFilePath, OpenMode.Binary)
        ' Each record adds ValueCounts(antenna)*4+16 bytes, so 100 records of 512 samples give
        ' 206,400 bytes.
        EncoderState.LoadedFileLength = LOF(tempFileNumber)
        EncoderState.TraceFileLength = EncoderState.LoadedFileLength
        FileClose(tempFileNumber)

        Dim outFileNumber As Integer
        outFileNumber = FreeFile()
        ' Only channel 0's count and header arrays are copied out.
        EncoderState.TotalTraceCount = counters(0)
        EncoderState.SampleCount = PeakLevels(0)
        EncoderState.TimeRangeNs = GainValues(0)
        EncoderState.Long11 = OffsetsD(0)
        EncoderState.Long10 = OffsetsC(0)
        EncoderState.Factor11 = Flags2(0)
        SampleFileConverter.TraceCount = _indexH(0)
        ' The array has seven slots, but only indices 0 to 5 are filled, so index 6 stays zero.
        SampleFileConverter.TraceValues = New Single(6) {}
        SampleFileConverter.TraceValues(0) = Gains(0)
        SampleFileConverter.TraceValues(1) = Biases(0)
        SampleFileConverter.TraceValues(2) = Maximums(0)
        SampleFileConverter.TraceValues(3) = Curves(0)
        SampleFileConverter.TraceValues(4) = Biases2(0)
        SampleFileConverter.TraceValues(5) = Decays(0)
        EncoderState.Int09 = Categories(0)
        EncoderState.MarkerCount = 0
        EncoderState.Factor14 = BaseLevels(0)
    End Sub

End Module
End Namespace
