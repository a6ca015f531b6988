' Converts a binary sample file into a temp file of Single floats, one record per trace, and loads
' header fields and a note into EncoderState and the main window. RunConversion reads the header
' through small readers that each open the input, read one field at a fixed 1-based position and
' close it. It then calls ConvertWithProgress once for a single channel, or ConvertChannel once
' per channel. Both converters write SampleCount floats plus four zero floats per trace and keep
' one value per trace in Samples. For 8- and 16-bit data they then mark flagged traces by
' overwriting the first float of each record. Module fields such as samplesPerTrace,
' bytesPerSample, channelIndex, outputStream and the factor offsets carry state between these
' calls, so the readers must run before the converters.
Imports VB = Microsoft.VisualBasic
Namespace App
Partial Module SampleFileConverter

    ''' <summary>
    ''' One value per trace, indexes 0 to TotalTraceCount, taken from the decoded trace: the first
    ''' 16-bit value or the centred second 8-bit byte. The marker scans compare these against fixed
    ''' values. ReadSampleCount sizes it.
    ''' </summary>
    Public Samples() As Single

    Public ReferenceLevel As Single

    Dim workIndex As Integer

    Dim positionList() As Long
    ''' <summary>
    ''' Copy of SampleCount set by ReadSampleCount; RawBuffer sizes and the single-channel block
    ''' size come from it.
    ''' </summary>
    Dim samplesPerTrace As Long
    Dim bitValue As Integer
    Dim padCount As Integer
    Dim workCount As Integer
    ''' <summary>
    ''' 1, 2 or 4, set by ReadBitsPerSample for depths 8, 16 and 32; ReadSampleCount divides the
    ''' data length by it.
    ''' </summary>
    Dim bytesPerSample As Long
    Dim workPosition As Long
    Dim workFlag As Boolean
    Dim countPosition As Integer
    Dim factorPosition As Integer
    ''' <summary>
    ''' Set by ReadCompressionFormat to eight bytes past the end of the value table and read by
    ''' ReadFormatFactors; secondFactorOffset is six bytes further on.
    ''' </summary>
    Dim factorOffset As Long
    Dim secondFactorOffset As Long
    ''' <summary>
    ''' Start of the header value table. In legacy files it is read from byte 41, the count sits at
    ''' offset + 1 and the values start at offset + 3. ReadCompressionFormat fixes it at 132, where
    ''' the values start at the offset itself.
    ''' </summary>
    Public IndexStartOffset As Long

    ''' <summary>
    ''' Short from byte 43 of a legacy header, held as a Single.
    ''' </summary>
    Public TraceSpacing As Single

    ''' <summary>
    ''' Number of table values; RunConversion resets it to 0 and it stays 0 when no table is read.
    ''' </summary>
    Public TraceCount As Integer

    ''' <summary>
    ''' Table values stored from index 1; neither reader fills element 0.
    ''' </summary>
    Public TraceValues() As Single
    Public LowerBound As Single
    ''' <summary>
    ''' Upper index of a trace's bytes: 2 * samplesPerTrace - 1 at 16 bits and samplesPerTrace - 1
    ''' at 8 bits. The 32-bit paths reuse it as the count of Integers across all channels.
    ''' </summary>
    Public LastByteIndex As Long

    ''' <summary>
    ''' One trace's bytes for the 8- and 16-bit paths, filled by FileGet and decoded by the
    ''' WriteSamples routines.
    ''' </summary>
    Public RawBuffer() As Byte
    Public MarkerPosition As Long
    Public PeakIndices() As Integer
    Public TotalLength As Long
    Public HeaderBytes() As Byte

    ''' <summary>
    ''' Short from byte 45. Zero means there is no note; any other value is the 1-based position the
    ''' note is read from.
    ''' </summary>
    Public TextFlag As Integer
    Public TextLength As Integer

    Dim workText As String

    Dim workText2 As String
    Dim markFileNumber As Integer
    ''' <summary>
    ''' Temp-file writer opened by the converters and shared with the WriteSamples routines, so
    ''' those may only run while it is open.
    ''' </summary>
    Dim outputStream As System.IO.FileStream
    Dim byteIndex As Long
    ''' <summary>
    ''' Scratch for BitConverter.GetBytes output, shared across routines; each use copies its four
    ''' bytes out straight away.
    ''' </summary>
    Dim floatBytes() As Byte
    Dim lowByte As Integer
    Dim highByte As Integer
    Dim sampleValue As Single
    Dim intBuffer() As Integer

    ''' <summary>
    ''' Channel read by ConvertChannel and by the 32-bit path of ConvertWithProgress. RunConversion
    ''' sets it before each ConvertChannel call.
    ''' </summary>
    Dim channelIndex As Short
    Public SpareSize As Long
    ''' <summary>
    ''' The first 1026 bytes of the input, read from position 1, so element k holds file byte k + 1.
    ''' The date and time parsers read elements 32 to 35.
    ''' </summary>
    Dim headerBuffer(1025) As Byte

    ''' <summary>
    ''' The readers run in a fixed order. ReadBitsPerSample sets bytesPerSample and Long05, and
    ''' ReadChannelCount sets FileChannelCount, before ReadSampleCount divides by them. ComputeSampleRate
    ''' needs SampleCount from ReadSampleCount and TimeRangeNs from ReadRange.
    ''' </summary>
    Sub RunConversion()

        Dim headerCode As Short

        AppSettings3.IsReady = False
        AppSettings3.Gain = 0

        Dim culture As New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = culture

        ' One open reads the file length, the leading Short that picks the header branch below,
        ' and the header bytes used by the date and time parsers.
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        EncoderState.LoadedFileLength = LOF(fileNumber)
        FileGet(fileNumber, headerCode, 1)
        FileGet(fileNumber, headerBuffer, 1)
        FileClose(fileNumber)

        ' Each load starts with an empty value table. ReadLegacyHeader replaces it only when its
        ' offset is above zero, and otherwise copies this zero into Int08.
        TraceCount = 0
        ReDim TraceValues(TraceCount)

        ' Bytes01 keeps this single element unless ReadTextBlock finds a note length above zero.
        ReDim EncoderState.Bytes01(0)
        EncoderState.ByteCode01 = 10

        ReadBitsPerSample()
        ReadChannelCount()
        ReadSampleCount()
        ReadRange()
        ComputeSampleRate()
        ReadField11()
        ReadDistanceFactor()
        ReadLowerBound()
        ReadField23()
        ReadField55()
        ' The date and time parsers work on headerBuffer, filled above, and do not reopen the
        ' file.
        ParseDateFields()
        ParseTimeFields()
        ReadTextBlock()

        ' Flag29 is set True only in two cases: the &H700 branch finds a byte other than 59 at
        ' position 129, or the header code is &H7FF.
        EncoderState.Flag29 = False

        ' The leading Short selects how the extra header is read. &HFF reads the legacy table and
        ' three fixed factors, &H700 reads the table at byte 132 and the searched factors, and any
        ' other code reads neither.
        If headerCode = &HFF Then
            ReadLegacyHeader()
            ReadLegacyFactors()
        End If

        If headerCode = &H700 Then
            ReadCompressionFormat()
            ' ReadFormatFactors relies on factorOffset, which ReadCompressionFormat sets only
            ' after finding 59 at byte 129 with at most ten values.
            If EncoderState.Flag29 = False Then ReadFormatFactors()
        End If

        If headerCode = &H7FF Then EncoderState.Flag29 = True

        AppState.IsLoaded = False
        '-------------------clear existing temp file------------------------------------------------------
        If EncoderState.FileChannelCount <> 1 Then
            If System.IO.File.Exists(EncoderState.WorkFilePath) = True Then Kill(EncoderState.WorkFilePath)
        End If
        If EncoderState.FileChannelCount = 1 Then
            EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName
            ConvertWithProgress()

        End If
        ' Each channel gets its own temp file and, if its conversion completes, its own child
        ' window titled with the file name and the 1-based channel number.
        If EncoderState.FileChannelCount > 1 Then

            EncoderState.OpenedFileName = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            My.Forms.MDIParent1.AddToRecentFiles()
            Dim channel As Short
            For channel = 0 To EncoderState.FileChannelCount - 1

                channelIndex = channel
                EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName
                ' Channel 0 is always passed to ConvertChannel, so a stop request ends the loop
                ' only before later channels. The temp name for a skipped channel has already been
                ' taken by then.
                If channel > 0 And EncoderState.StopRequested = True Then Exit For

                ConvertChannel()
                ' LoadSucceeded True means the channel finished without a cancel; only then is a window
                ' opened for it.
                If EncoderState.LoadSucceeded = True Then
                    EncoderState.LastOpenedChildForm = New PelmeLin.MainForm
                    EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
                    EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
                    EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(4849) & channel + 1 & StringTable.DecodeString(66762)
                    EncoderState.LastOpenedChildForm.Show()
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Converts channel channelIndex of an interleaved multi-channel file into the temp file at
    ''' WorkFilePath, then scans Samples for marker values and writes markers into the first float
    ''' of the flagged traces. On success it sets LoadSucceeded. On cancel or error it deletes the
    ''' temp file, clears WorkFilePath and leaves LoadSucceeded False.
    ''' </summary>
    Private Sub ConvertChannel()
        Dim sampleIndex As Long
        Dim wordIndex As Integer
        Dim sampleFloat As Single
        Dim readPosition As Long
        Dim writePosition As Long
        Dim blockSize As Long
        Dim outFileNumber As Integer
        Dim inFileNumber As Integer
        ' A failing read, write or Kill jumps to L0, which reports it and removes the partial
        ' temp file.
        On Error GoTo L0
        wordIndex = 0

        My.Forms.MDIParent1.PrBar.Minimum = 0
        ' Maximum is TotalTraceCount + 1, so the value sampleIndex + 1 set in the loop stays in
        ' range for every trace.
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        StatusMessages.StatusText = StringTable.DecodeString(16123)
        StatusMessages.Show2()
        ' MarkerCount is shown as it stands before this conversion; it is recounted only after the
        ' traces are written.
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.TotalTraceCount
        StatusMessages.StatusText = StringTable.DecodeString(22062)
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.MarkerCount
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        ' AmplitudeMax sets the marker height and matches the largest magnitude of the centred samples
        ' for the width.
        If EncoderState.SampleBitDepth = 16 Then
            EncoderState.AmplitudeMax = 32767
            EncoderState.Factor07 = 32768
        End If
        If EncoderState.SampleBitDepth = 8 Then
            EncoderState.AmplitudeMax = 128
            EncoderState.Factor07 = 128
        End If


        ' Nothing is opened between these two FreeFile calls, so both return the same number. The
        ' input must therefore be closed before the temp file is reopened under outFileNumber.
        outFileNumber = FreeFile()
        readPosition = 1
        writePosition = 0
        inFileNumber = FreeFile()

        FileOpen(inFileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)

        If EncoderState.SampleBitDepth = 16 Then
            ' With 512 samples LastByteIndex is 1023, so RawBuffer below holds 1022 bytes, indexes
            ' 0 to 1021.
            LastByteIndex = (samplesPerTrace * 2) - 1
            ' The read starts 2 bytes into the trace (Long05 1027), so it takes the trace's other bytes.
            ReDim RawBuffer(LastByteIndex - 2)
            ' For both depths this block size is replaced in the next section by one that spans
            ' all channels.
            blockSize = samplesPerTrace * bytesPerSample
        End If
        If EncoderState.SampleBitDepth = 8 Then
            LastByteIndex = samplesPerTrace - 1
            ReDim RawBuffer(LastByteIndex)
            blockSize = samplesPerTrace
        End If


        ' Holds one decoded trace, elements 0 to SampleCount.
        ReDim EncoderState.Factors01(EncoderState.SampleCount)
        outputStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)


        If EncoderState.SampleBitDepth = 16 Or EncoderState.SampleBitDepth = 8 Then
            If EncoderState.SampleBitDepth = 16 Then
                ' Channels are interleaved inside each trace: all SampleCount samples of one channel,
                ' then the next channel's. With SampleCount = 512 at 16 bits, channel 1 starts at 1027
                ' + 1024 = 2051.
                EncoderState.Long05 = 1024 + 3 + (channelIndex * (EncoderState.SampleCount * 2))
                blockSize = EncoderState.SampleCount * 2 * EncoderState.FileChannelCount

            End If
            If EncoderState.SampleBitDepth = 8 Then
                ' 8-bit channels sit SampleCount bytes apart, so channel 1 of a 512-sample file
                ' starts at 1025 + 512 = 1537.
                EncoderState.Long05 = 1024 + 1 + (channelIndex * EncoderState.SampleCount)
                blockSize = EncoderState.SampleCount * EncoderState.FileChannelCount
            End If

            For sampleIndex = 0 To EncoderState.TotalTraceCount - 1
                ' DoEvents lets queued window events run between traces, so StopRequested can
                ' change while the loop runs.
                Application.DoEvents()
                ' Cancel deletes the partial temp file and clears LoadSucceeded, which makes the check
                ' after the loop return.
                If EncoderState.StopRequested = True Then
                    outputStream.Close()
                    Kill(EncoderState.WorkFilePath)
                    EncoderState.WorkFilePath = ""

                    FileClose(outFileNumber)
                    FileClose(inFileNumber)

                    My.Forms.MDIParent1.PrBar.Visible = False
                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.Cursor = Cursors.Default
                    Exit For
                End If
                My.Forms.MDIParent1.PrBar.Value = sampleIndex + 1

                ' This is the 1-based read position for the trace. With Long05 2051 and blockSize
                ' 2048, trace 3 of channel 1 is read at 2051 + 6144 = 8195.
                EncoderState.Long04 = EncoderState.Long05 + (blockSize * sampleIndex)

                ' FileGet fills RawBuffer's whole length from that position, and WriteSamples then
                ' appends SampleCount floats to outputStream.
                FileGet(inFileNumber, RawBuffer, EncoderState.Long04)
                WriteSamples()
                If EncoderState.SampleBitDepth = 8 Then
                    ' At 8 bits the kept value is byte 1 less 128, which WriteSamples8 leaves in
                    ' Factors01(1).
                    Samples(sampleIndex) = EncoderState.Factors01(1)
                    EncoderState.Factors01(0) = 0
                    EncoderState.Factors01(1) = 0
                End If
                If EncoderState.SampleBitDepth = 16 Then
                    ' At 16 bits the kept value is the first decoded sample of the trace.
                    Samples(sampleIndex) = EncoderState.Factors01(0)
                    EncoderState.Factors01(1) = 0
                End If

                ' Every trace ends with four zero floats, so each trace takes (SampleCount + 4) * 4
                ' bytes in the temp file. With 512 samples that is 2064 bytes per trace. The
                ' marker positions below depend on this record size.
                For wordIndex = 0 To 3
                    sampleFloat = 0
                    floatBytes = BitConverter.GetBytes(sampleFloat)
                    For byteIndex = 0 To 3
                        outputStream.WriteByte(floatBytes(byteIndex))
                    Next
                Next
            Next
        End If

        ' Returns whenever LoadSucceeded is False at this point, whether cancel cleared it or it was
        ' already False on entry.
        If EncoderState.LoadSucceeded = False Then
            Exit Sub
        End If

        ' 32-bit samples are written unchanged as floats. AmplitudeMax starts at 65536 and only grows
        ' to the largest sample, so markers are at least that tall.
        If EncoderState.SampleBitDepth = 32 Then
            EncoderState.AmplitudeMax = 65536
            EncoderState.Factor07 = 32768

            LastByteIndex = EncoderState.SampleCount * EncoderState.FileChannelCount

            ' Holds every channel of a trace, SampleCount * FileChannelCount integers. Only the first
            ' SampleCount, this channel's, are written.
            ReDim intBuffer(LastByteIndex - 1)

            ' The 32-bit layout uses a base position of 1024 * 128 = 131072, plus SampleCount * 4 bytes
            ' for each earlier channel.
            EncoderState.Long05 = 1024 * 128 + (channelIndex * (EncoderState.SampleCount * 4))
            ' With 512 samples and 2 channels a trace is 4096 bytes, and channel 1 starts at
            ' 131072 + 2048 = 133120.
            blockSize = EncoderState.SampleCount * 4 * EncoderState.FileChannelCount

            For sampleIndex = 0 To EncoderState.TotalTraceCount - 1
                Application.DoEvents()
                If EncoderState.StopRequested = True Then
                    outputStream.Close()
                    Kill(EncoderState.WorkFilePath)
                    EncoderState.WorkFilePath = ""

                    FileClose(outFileNumber)
                    FileClose(inFileNumber)

                    My.Forms.MDIParent1.PrBar.Visible = False
                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.Cursor = Cursors.Default
                    Exit For
                End If
                My.Forms.MDIParent1.PrBar.Value = sampleIndex + 1

                EncoderState.Long04 = EncoderState.Long05 + (blockSize * sampleIndex)

                FileGet(inFileNumber, intBuffer, EncoderState.Long04)

                For wordIndex = 0 To EncoderState.SampleCount - 1
                    ' Converting an Integer to a Single rounds values larger than 2^24 in
                    ' magnitude to the nearest representable float.
                    sampleFloat = intBuffer(wordIndex)
                    ' Only positive samples can raise AmplitudeMax; negative magnitudes are not
                    ' compared.
                    If sampleFloat > EncoderState.AmplitudeMax Then
                        EncoderState.AmplitudeMax = sampleFloat
                    End If
                    floatBytes = BitConverter.GetBytes(sampleFloat)
                    For byteIndex = 0 To 3
                        outputStream.WriteByte(floatBytes(byteIndex))
                    Next
                Next
                For wordIndex = 0 To 3
                    sampleFloat = 0
                    floatBytes = BitConverter.GetBytes(sampleFloat)
                    For byteIndex = 0 To 3
                        outputStream.WriteByte(floatBytes(byteIndex))
                    Next
                Next

            Next

            ' This check inside the 32-bit branch catches a cancel in this loop, because the
            ' earlier check ran before the loop.
            If EncoderState.LoadSucceeded = False Then
                Exit Sub
            End If
        End If


        ' The stream must be closed before FileOpen reopens the same temp file for the marker
        ' writes.
        outputStream.Close()

        FileClose(inFileNumber)
        Dim markValue As Single = 0
        FileOpen(outFileNumber, EncoderState.WorkFilePath, VB.OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        ' Both index lists restart at one element with zero counts, so a file without markers
        ' leaves them at that size and the marker loops below are skipped.
        ReDim BinaryDataLoader.BlockFlags(0)
        PlotSettings.LastDrawTicks = 0
        ReDim BinaryDataLoader.ItemIds(0)
        PlotSettings.StartTicks = 0

        If EncoderState.SampleBitDepth = 16 Then
            ' UBound(Samples) is TotalTraceCount, so traces 1 to TotalTraceCount - 1 are checked and trace 0 never is.
            For sampleIndex = 1 To UBound(Samples) - 1
                ' Traces matching either of the first two values go to BlockFlags and later get a
                ' positive marker; the other two values go to ItemIds and get a negative marker.
                If Samples(sampleIndex) = -7168 Or Samples(sampleIndex) = -6913 Then
                    ReDim Preserve BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks)
                    BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks) = sampleIndex
                    PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1

                End If

                If Samples(sampleIndex) = -6144 Or Samples(sampleIndex) = -5889 Then
                    ReDim Preserve BinaryDataLoader.ItemIds(PlotSettings.StartTicks)
                    BinaryDataLoader.ItemIds(PlotSettings.StartTicks) = sampleIndex
                    PlotSettings.StartTicks = PlotSettings.StartTicks + 1

                End If
            Next
        End If
        If EncoderState.SampleBitDepth = 8 Then
            ' After a hit the index is bumped. The trace after a -28 is therefore tested only
            ' against -24, and the trace after a -24 hit is skipped. The bump reaches at most
            ' UBound(Samples), which still has a slot.
            For sampleIndex = 1 To UBound(Samples) - 1
                If Samples(sampleIndex) = -28 Then
                    ReDim Preserve BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks)
                    BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks) = sampleIndex
                    PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1
                    sampleIndex = sampleIndex + 1
                End If
                If Samples(sampleIndex) = -24 Then
                    ReDim Preserve BinaryDataLoader.ItemIds(PlotSettings.StartTicks)
                    BinaryDataLoader.ItemIds(PlotSettings.StartTicks) = sampleIndex
                    PlotSettings.StartTicks = PlotSettings.StartTicks + 1
                    sampleIndex = sampleIndex + 1
                End If

            Next
        End If
        ' MarkerCount is the total of both lists. For 32-bit data no scan runs, so it is zero.
        EncoderState.MarkerCount = PlotSettings.LastDrawTicks + PlotSettings.StartTicks
        Dim filePosition As Long
        ' The first float of every trace is cleared before the markers are
        ' written, so only flagged traces carry a nonzero first value. With 512 samples, trace 7
        ' starts at 7 * 2064 + 1 = 14449.
        For sampleIndex = 0 To EncoderState.TotalTraceCount - 1
            filePosition = ((sampleIndex * ((EncoderState.SampleCount + 4) * 4)) + 1)
            FilePut(outFileNumber, markValue, filePosition)
        Next
        ' Positive markers overwrite the first float of each flagged trace with AmplitudeMax, which is
        ' 32767 at 16 bits or 128 at 8 bits. This must follow the clearing loop.
        markValue = EncoderState.AmplitudeMax
        ' The count is used as a condition, so a count of zero skips the loop.
        If PlotSettings.LastDrawTicks Then

            For sampleIndex = 0 To PlotSettings.LastDrawTicks - 1
                ' Each position is the trace index times the record size, plus 1. With 512
                ' samples, a BlockFlags entry of 10 writes at 20641.
                filePosition = (BinaryDataLoader.BlockFlags(sampleIndex) * ((EncoderState.SampleCount + 4) * 4)) + 1
                FilePut(outFileNumber, markValue, filePosition)
            Next
        End If


        ' Negative markers use -AmplitudeMax at the same position within the trace.
        markValue = EncoderState.AmplitudeMax * -1
        If PlotSettings.StartTicks Then

            For sampleIndex = 0 To PlotSettings.StartTicks - 1
                filePosition = (BinaryDataLoader.ItemIds(sampleIndex) * ((EncoderState.SampleCount + 4) * 4)) + 1
                FilePut(outFileNumber, markValue, filePosition)
            Next

        End If
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(outFileNumber)
        ' LoadSucceeded stays False after a cancel, which keeps RunConversion from opening a window.
        If EncoderState.StopRequested <> True Then EncoderState.LoadSucceeded = True
        Exit Sub
L0:
        ' No message is shown when the error comes while a stop was requested.
        If EncoderState.StopRequested <> True Then MsgBox(StringTable.DecodeString(22145), vbCritical, StringTable.DecodeString(18968))
        EncoderState.LoadSucceeded = False
        FileClose(outFileNumber)
        FileClose(inFileNumber)
        If outputStream IsNot Nothing Then outputStream.Close()
        Kill(EncoderState.WorkFilePath)
        EncoderState.WorkFilePath = ""
    End Sub
    ''' <summary>
    ''' Reads the Single at byte 11 into Long07; CLng rounds to the nearest whole number, with
    ''' halves going to the even neighbour.
    ''' </summary>
    Private Sub ReadField11()
        Dim singleValue As Single
        Dim fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, singleValue, 11)
        FileClose(fileNumber)

        EncoderState.Long07 = CLng(singleValue)
    End Sub
    ''' <summary>
    ''' The Single at byte 15 is stored unrounded as ScansPerMeter.
    ''' </summary>
    Private Sub ReadDistanceFactor()
        Dim singleValue As Single
        Dim fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, singleValue, 15)
        FileClose(fileNumber)

        EncoderState.ScansPerMeter = singleValue
    End Sub
    ''' <summary>
    ''' The Single at byte 19 is stored in LowerBound.
    ''' </summary>
    Private Sub ReadLowerBound()
        Dim singleValue As Single
        Dim fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, singleValue, 19)
        FileClose(fileNumber)

        LowerBound = singleValue
    End Sub
    ''' <summary>
    ''' The Single at byte 23 is stored in Factor14.
    ''' </summary>
    Private Sub ReadField23()
        Dim singleValue As Single
        Dim fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, singleValue, 23)
        FileClose(fileNumber)

        EncoderState.Factor14 = singleValue
    End Sub
    ''' <summary>
    ''' Reads the Short at byte 7 as the bit depth and sets bytesPerSample and the first-trace
    ''' position Long05 for depths 8, 16 and 32. Any other depth leaves both at their earlier
    ''' values.
    ''' </summary>
    Private Sub ReadBitsPerSample()
        Dim shortValue As Short, fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, shortValue, 7)
        FileClose(fileNumber)

        EncoderState.SampleBitDepth = shortValue
        If shortValue = 8 Then
            bytesPerSample = 1
            ' samplesPerTrace is set later by ReadSampleCount; both converters assign
            ' LastByteIndex again before they use it.
            LastByteIndex = samplesPerTrace - 1
            ' Start position of the first trace: 1025 for 8-bit data, 1027 for 16-bit data and
            ' 131072 for 32-bit data.
            EncoderState.Long05 = 1024 + 1
        End If
        If shortValue = 16 Then
            bytesPerSample = 2
            LastByteIndex = (samplesPerTrace * 2) - 1
            EncoderState.Long05 = 1024 + 3
        End If
        If shortValue = 32 Then
            bytesPerSample = 4
            LastByteIndex = (samplesPerTrace * 4) - 1
            EncoderState.Long05 = 1024 * 128
        End If
    End Sub
    ''' <summary>
    ''' Reads the Short at byte 5 as SampleCount, derives TotalTraceCount from the file length, and
    ''' sizes Samples. A channel count of 0 from byte 53 is taken as 1 here, which also sends
    ''' RunConversion down the single-channel path.
    ''' </summary>
    Private Sub ReadSampleCount()
        Dim shortValue As Short, fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, shortValue, 5)
        FileClose(fileNumber)

        EncoderState.SampleCount = CLng(shortValue)
        samplesPerTrace = CLng(EncoderState.SampleCount)
        If EncoderState.FileChannelCount = 0 Then EncoderState.FileChannelCount = 1
        Dim traceTotal As Single
        ' Trace count is the data bytes after the 1024-byte header divided by the bytes per trace
        ' across all channels, truncated. For example, a length of 2098176 with 512 samples, 2 bytes
        ' and 2 channels gives 2097152 / 2048 = 1024 traces.
        traceTotal = CSng((EncoderState.LoadedFileLength - 1024) / (samplesPerTrace * bytesPerSample * EncoderState.FileChannelCount))
        ' 32-bit data starts at Long05, 1024 * 128.
        If bytesPerSample = 4 Then traceTotal = CSng((EncoderState.LoadedFileLength - EncoderState.Long05 + 1) / (samplesPerTrace * bytesPerSample * EncoderState.FileChannelCount))
        ' Fix drops the fraction, so a trailing partial trace is ignored. A length of 2098200 in
        ' the example above still gives 1024 traces.
        EncoderState.TotalTraceCount = CInt(Fix(traceTotal))
        ' One Samples slot per trace plus one spare, 0 to TotalTraceCount.
        ReDim Samples(EncoderState.TotalTraceCount)
    End Sub
    ''' <summary>
    ''' Reads the Single at byte 55, formats it with a string-table pattern and parses it back, so
    ''' Factor08 keeps only what that pattern keeps.
    ''' </summary>
    Private Sub ReadField55()
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        Dim singleValue As Single
        FileGet(fileNumber, singleValue, 55)
        EncoderState.Factor08 = CSng(Format(singleValue, StringTable.DecodeString(77552)))
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' The Short at byte 53 is the channel count; ReadSampleCount turns a zero into 1.
    ''' </summary>
    Private Sub ReadChannelCount()
        Dim shortValue As Short, fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, shortValue, 53)
        FileClose(fileNumber)

        EncoderState.FileChannelCount = shortValue
    End Sub
    ''' <summary>
    ''' The Single at byte 27 is used by ComputeSampleRate, and as a whole number by
    ''' ReadFormatFactors.
    ''' </summary>
    Private Sub ReadRange()
        Dim singleValue As Single
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, singleValue, 27)
        FileClose(fileNumber)
        EncoderState.TimeRangeNs = singleValue
    End Sub
    ''' <summary>
    ''' The interval is TimeRangeNs * 1e-9 / SampleCount and the rate is its reciprocal. TimeRangeNs = 50 with
    ''' 512 samples gives about 9.77e-11 and 1.024e10.
    ''' </summary>
    Private Sub ComputeSampleRate()
        Dim sampleInterval As Single
        sampleInterval = CSng((((EncoderState.TimeRangeNs * 0.000000001) / EncoderState.SampleCount)))
        EncoderState.Precision01 = 1 / sampleInterval
    End Sub
    ''' <summary>
    ''' Reads the legacy table. The Short at 41 is the offset, the Short at 43 is TraceSpacing, and
    ''' for an offset above 0 the Short at offset + 1 is the value count. With offset 128, the count
    ''' is read at 129 and the values at 131, 135 and so on. Int08 ends as the count, or 0 when
    ''' there is no table.
    ''' </summary>
    Private Sub ReadLegacyHeader()
        Dim fileNumber As Integer
        Dim shortValue As Short, countOffset As Long
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, shortValue, 41)
        FileClose(fileNumber)

        IndexStartOffset = shortValue
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, shortValue, 43)
        FileClose(fileNumber)

        TraceSpacing = shortValue
        countOffset = IndexStartOffset + 1
        If countOffset > 1 Then
            FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
            FileGet(fileNumber, shortValue, countOffset)
            FileClose(fileNumber)

            TraceCount = shortValue
            ' TraceValues gets TraceCount + 1 slots because values are stored from index 1.
            ReDim TraceValues(TraceCount)
            ReadIndexValues()
        End If
        EncoderState.Int08 = TraceCount
    End Sub
    ''' <summary>
    ''' Reads TraceCount Singles, four bytes apart, starting two bytes after the count, into
    ''' TraceValues(1) onward. A count of zero or below reads nothing.
    ''' </summary>
    Private Sub ReadIndexValues()
        Dim index As Integer, position As Long, fileNumber As Integer
        Dim singleValue As Single
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        position = IndexStartOffset + 3

        For index = 1 To TraceCount
            FileGet(fileNumber, singleValue, position)
            TraceValues(index) = singleValue
            position = position + 4
        Next index
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' Writes the byte 255 at position 1 of the temp file. Any exception is caught and the file
    ''' number closed.
    ''' </summary>
    Private Sub MarkOutputFile()
        Dim markByte As Byte
        markByte = 255
        Try
            markFileNumber = FreeFile() + 10
            FileOpen(markFileNumber, EncoderState.WorkFilePath, VB.OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FilePut(markFileNumber, markByte, 1)
            FileClose(markFileNumber)
        Catch ex As Exception
            FileClose(markFileNumber)
        End Try

    End Sub
    ''' <summary>
    ''' Single-channel converter with the same trace writing and marker pass as ConvertChannel. The
    ''' 8- and 16-bit reads use Long05 from ReadBitsPerSample and a block of samplesPerTrace *
    ''' bytesPerSample, with no channel offset. With 512 16-bit samples, trace 3 is read at 1027 + 3
    ''' * 1024 = 4099.
    ''' </summary>
    Public Sub ConvertWithProgress()
        Dim sampleIndex As Long
        Dim wordIndex As Integer
        Dim sampleFloat As Single
        Dim readPosition As Long
        Dim writePosition As Long
        Dim blockSize As Long
        Dim outFileNumber As Integer
        Dim inFileNumber As Integer
        On Error GoTo L0
        wordIndex = 0

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        StatusMessages.StatusText = StringTable.DecodeString(16123)
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.TotalTraceCount
        StatusMessages.StatusText = StringTable.DecodeString(22062)
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.MarkerCount
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        If EncoderState.SampleBitDepth = 16 Then
            EncoderState.AmplitudeMax = 32767
            EncoderState.Factor07 = 32768
        End If
        If EncoderState.SampleBitDepth = 8 Then
            EncoderState.AmplitudeMax = 128
            EncoderState.Factor07 = 128
        End If


        outFileNumber = FreeFile()
        readPosition = 1
        writePosition = 0
        inFileNumber = FreeFile()

        FileOpen(inFileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)

        If EncoderState.SampleBitDepth = 16 Then
            LastByteIndex = (samplesPerTrace * 2) - 1
            ' The read starts 2 bytes into the trace (Long05 1027), so it takes the trace's other bytes.
            ReDim RawBuffer(LastByteIndex - 2)
            blockSize = samplesPerTrace * bytesPerSample
        End If
        ' At 8 bits Long05 is 1025 and the block is samplesPerTrace, so with 512 samples trace 2
        ' is read at 1025 + 1024 = 2049.
        If EncoderState.SampleBitDepth = 8 Then
            LastByteIndex = samplesPerTrace - 1
            ReDim RawBuffer(LastByteIndex)
            blockSize = samplesPerTrace
        End If


        ReDim EncoderState.Factors01(EncoderState.SampleCount)
        outputStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)


        ' The LoadSucceeded check for 8 and 16 bits sits inside this branch here. 32-bit data
        ' therefore reaches its loop whatever LoadSucceeded holds on entry.
        If EncoderState.SampleBitDepth = 16 Or EncoderState.SampleBitDepth = 8 Then
            For sampleIndex = 0 To EncoderState.TotalTraceCount - 1
                Application.DoEvents()
                If EncoderState.StopRequested = True Then
                    outputStream.Close()
                    Kill(EncoderState.WorkFilePath)
                    EncoderState.WorkFilePath = ""

                    FileClose(outFileNumber)
                    FileClose(inFileNumber)

                    My.Forms.MDIParent1.PrBar.Visible = False
                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.Cursor = Cursors.Default
                    Exit For
                End If
                My.Forms.MDIParent1.PrBar.Value = sampleIndex + 1

                EncoderState.Long04 = EncoderState.Long05 + (blockSize * sampleIndex)

                FileGet(inFileNumber, RawBuffer, EncoderState.Long04)
                WriteSamples()
                If EncoderState.SampleBitDepth = 8 Then
                    Samples(sampleIndex) = EncoderState.Factors01(1)
                    EncoderState.Factors01(0) = 0
                    EncoderState.Factors01(1) = 0
                End If
                If EncoderState.SampleBitDepth = 16 Then
                    Samples(sampleIndex) = EncoderState.Factors01(0)
                    EncoderState.Factors01(1) = 0
                End If

                For wordIndex = 0 To 3
                    sampleFloat = 0
                    floatBytes = BitConverter.GetBytes(sampleFloat)
                    For byteIndex = 0 To 3
                        outputStream.WriteByte(floatBytes(byteIndex))
                    Next
                Next
            Next

            If EncoderState.LoadSucceeded = False Then
                Exit Sub
            End If
        End If

        ' 32-bit samples are converted from whole Integers read directly from the file, without
        ' RawBuffer or WriteSamples.
        If EncoderState.SampleBitDepth = 32 Then
            EncoderState.AmplitudeMax = 65536
            EncoderState.Factor07 = 32768

            LastByteIndex = EncoderState.SampleCount * EncoderState.FileChannelCount

            ReDim intBuffer(LastByteIndex - 1)

            EncoderState.Long05 = 1024 * 128 + (channelIndex * (EncoderState.SampleCount * 4))
            blockSize = EncoderState.SampleCount * 4 * EncoderState.FileChannelCount

            For sampleIndex = 0 To EncoderState.TotalTraceCount - 1
                Application.DoEvents()
                If EncoderState.StopRequested = True Then
                    outputStream.Close()
                    Kill(EncoderState.WorkFilePath)
                    EncoderState.WorkFilePath = ""

                    FileClose(outFileNumber)
                    FileClose(inFileNumber)

                    My.Forms.MDIParent1.PrBar.Visible = False
                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.Cursor = Cursors.Default
                    Exit For
                End If
                My.Forms.MDIParent1.PrBar.Value = sampleIndex + 1

                EncoderState.Long04 = EncoderState.Long05 + (blockSize * sampleIndex)

                FileGet(inFileNumber, intBuffer, EncoderState.Long04)

                For wordIndex = 0 To EncoderState.SampleCount - 1
                    sampleFloat = intBuffer(wordIndex)
                    If sampleFloat > EncoderState.AmplitudeMax Then
                        EncoderState.AmplitudeMax = sampleFloat
                    End If
                    floatBytes = BitConverter.GetBytes(sampleFloat)
                    For byteIndex = 0 To 3
                        outputStream.WriteByte(floatBytes(byteIndex))
                    Next
                Next
                For wordIndex = 0 To 3
                    sampleFloat = 0
                    floatBytes = BitConverter.GetBytes(sampleFloat)
                    For byteIndex = 0 To 3
                        outputStream.WriteByte(floatBytes(byteIndex))
                    Next
                Next

            Next

            If EncoderState.LoadSucceeded = False Then
                Exit Sub
            End If
        End If


        outputStream.Close()

        FileClose(inFileNumber)
        Dim markValue As Single = 0
        FileOpen(outFileNumber, EncoderState.WorkFilePath, VB.OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        ReDim BinaryDataLoader.BlockFlags(0)
        PlotSettings.LastDrawTicks = 0
        ReDim BinaryDataLoader.ItemIds(0)
        PlotSettings.StartTicks = 0

        If EncoderState.SampleBitDepth = 16 Then
            For sampleIndex = 1 To UBound(Samples) - 1
                If Samples(sampleIndex) = -7168 Or Samples(sampleIndex) = -6913 Then
                    ReDim Preserve BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks)
                    BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks) = sampleIndex
                    PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1

                End If

                If Samples(sampleIndex) = -6144 Or Samples(sampleIndex) = -5889 Then
                    ReDim Preserve BinaryDataLoader.ItemIds(PlotSettings.StartTicks)
                    BinaryDataLoader.ItemIds(PlotSettings.StartTicks) = sampleIndex
                    PlotSettings.StartTicks = PlotSettings.StartTicks + 1

                End If
            Next
        End If
        If EncoderState.SampleBitDepth = 8 Then
            For sampleIndex = 1 To UBound(Samples) - 1
                If Samples(sampleIndex) = -28 Then
                    ReDim Preserve BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks)
                    BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks) = sampleIndex
                    PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1
                    sampleIndex = sampleIndex + 1
                End If
                If Samples(sampleIndex) = -24 Then
                    ReDim Preserve BinaryDataLoader.ItemIds(PlotSettings.StartTicks)
                    BinaryDataLoader.ItemIds(PlotSettings.StartTicks) = sampleIndex
                    PlotSettings.StartTicks = PlotSettings.StartTicks + 1
                    sampleIndex = sampleIndex + 1
                End If

            Next
        End If
        EncoderState.MarkerCount = PlotSettings.LastDrawTicks + PlotSettings.StartTicks
        Dim filePosition As Long
        ' Clears the first float of every trace; for 32-bit data this zeroes each trace's first
        ' sample, since no markers are written afterwards.
        For sampleIndex = 0 To EncoderState.TotalTraceCount - 1
            filePosition = ((sampleIndex * ((EncoderState.SampleCount + 4) * 4)) + 1)
            FilePut(outFileNumber, markValue, filePosition)
        Next
        markValue = EncoderState.AmplitudeMax
        If PlotSettings.LastDrawTicks Then

            For sampleIndex = 0 To PlotSettings.LastDrawTicks - 1
                filePosition = (BinaryDataLoader.BlockFlags(sampleIndex) * ((EncoderState.SampleCount + 4) * 4)) + 1
                FilePut(outFileNumber, markValue, filePosition)
            Next
        End If


        markValue = EncoderState.AmplitudeMax * -1
        If PlotSettings.StartTicks Then

            For sampleIndex = 0 To PlotSettings.StartTicks - 1
                filePosition = (BinaryDataLoader.ItemIds(sampleIndex) * ((EncoderState.SampleCount + 4) * 4)) + 1
                FilePut(outFileNumber, markValue, filePosition)
            Next

        End If
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(outFileNumber)
        If EncoderState.StopRequested <> True Then EncoderState.LoadSucceeded = True
        Exit Sub
L0:
        If EncoderState.StopRequested <> True Then MsgBox(StringTable.DecodeString(22145), vbCritical, StringTable.DecodeString(18968))
        EncoderState.LoadSucceeded = False
        FileClose(outFileNumber)
        FileClose(inFileNumber)
        If outputStream IsNot Nothing Then outputStream.Close()
        Kill(EncoderState.WorkFilePath)
        EncoderState.WorkFilePath = ""
    End Sub
    ''' <summary>
    ''' Same read as ReadField11: the Single at byte 11, rounded into Long07.
    ''' </summary>
    Private Sub ReloadField11()
        Dim singleValue As Single
        Dim fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, singleValue, 11)
        FileClose(fileNumber)

        EncoderState.Long07 = CLng(singleValue)

    End Sub
    ''' <summary>
    ''' Dispatches on SampleBitDepth. Each target reads RawBuffer and appends to outputStream, so
    ''' the caller must fill RawBuffer and open the stream first. Other depths write nothing.
    ''' </summary>
    Private Sub WriteSamples()
        If EncoderState.SampleBitDepth = 8 Then WriteSamples8()
        If EncoderState.SampleBitDepth = 16 Then WriteSamples16()
        If EncoderState.SampleBitDepth = 32 Then WriteSamples32()
    End Sub
    ''' <summary>
    ''' Writes SampleCount floats per trace: bytes 1 to SampleCount - 1, then byte SampleCount - 1 again, so byte 0
    ''' is not written. Each unsigned byte is centred, so 0 becomes -128 and 255 becomes 127.
    ''' </summary>
    Private Sub WriteSamples8()
        Dim index As Long, byteSample As Single

        ' Index 0 is skipped, and repeating the last byte below keeps the count at SampleCount
        ' floats.
        For index = 1 To EncoderState.SampleCount - 1
            ' A raw byte of 200 becomes 72.
            byteSample = RawBuffer(index) - 128
            floatBytes = BitConverter.GetBytes(byteSample)
            For byteIndex = 0 To 3
                outputStream.WriteByte(floatBytes(byteIndex))
            Next

        Next
        index = EncoderState.SampleCount - 1
        byteSample = RawBuffer(index) - 128
        floatBytes = BitConverter.GetBytes(byteSample)
        For byteIndex = 0 To 3
            outputStream.WriteByte(floatBytes(byteIndex))
        Next
        ' This centred byte 1 is what the converters copy into Samples for the 8-bit marker scan.
        EncoderState.Factors01(1) = RawBuffer(1) - 128
    End Sub
    ''' <summary>
    ''' Decodes little-endian unsigned 16-bit pairs into signed floats by subtracting 32768: bytes
    ''' 00, 80 (hex) give 0, and FF, FF give 32767. With LastByteIndex = 2 * SampleCount - 1, the
    ''' loop stops at index 2 * SampleCount - 4 and fills Factors01(0) to Factors01(SampleCount -
    ''' 2).
    ''' </summary>
    Private Sub WriteSamples16()
        Dim index As Long, valueIndex As Long

        valueIndex = 0
        For index = 0 To LastByteIndex - 2 Step 2
            lowByte = RawBuffer(index)
            highByte = RawBuffer(index + 1)
            ' The 256.0F literal makes the sum Single arithmetic.
            sampleValue = RawBuffer(index) + (256.0F * RawBuffer(index + 1)) - 32768
            EncoderState.Factors01(valueIndex) = sampleValue
            valueIndex = valueIndex + 1
        Next
        ' Writes SampleCount floats, so the record has the same size as in the 8- and 32-bit paths.
        For index = 0 To EncoderState.SampleCount - 1
            floatBytes = BitConverter.GetBytes(EncoderState.Factors01(index))
            For byteIndex = 0 To 3
                outputStream.WriteByte(floatBytes(byteIndex))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Treats RawBuffer as one byte per sample, centred by 128 as in the 8-bit path but starting at
    ''' byte 0, and writes SampleCount floats. RawBuffer must hold at least SampleCount bytes.
    ''' </summary>
    Private Sub WriteSamples32()
        Dim index As Long, byteSample As Single

        For index = 0 To EncoderState.SampleCount - 1
            byteSample = RawBuffer(index) - 128
            floatBytes = BitConverter.GetBytes(byteSample)
            For byteIndex = 0 To 3
                outputStream.WriteByte(floatBytes(byteIndex))
            Next
        Next
        EncoderState.Factors01(1) = RawBuffer(1) - 128
    End Sub
    ''' <summary>
    ''' The byte 59 at position 129 signals a value table: its count byte is at 130 and the Singles
    ''' start at 132. After reading them, factorOffset is set eight bytes past the table's end. Any
    ''' other marker byte sets Flag29, so RunConversion skips ReadFormatFactors.
    ''' </summary>
    Private Sub ReadCompressionFormat()
        Dim valueIndex As Integer
        Dim formatMarker As Byte
        Dim valuePosition As Long, valueCount As Byte, traceValue As Single
        Dim fileNumber As Integer

        valueIndex = 0
        TraceCount = 0
        IndexStartOffset = 0
        ReDim TraceValues(TraceCount)
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, formatMarker, 129)
        If formatMarker = 59 Then
            IndexStartOffset = 132

            countPosition = 130
            FileGet(fileNumber, valueCount, countPosition)
            EncoderState.Int08 = valueCount
            valuePosition = IndexStartOffset
            ' A count above ten returns with TraceValues empty, without setting either factor
            ' offset, and with Flag29 still False.
            If EncoderState.Int08 > 10 Then
                FileClose(fileNumber)
                Exit Sub
            End If
            For valueIndex = 1 To EncoderState.Int08
                FileGet(fileNumber, traceValue, valuePosition)
                ReDim Preserve TraceValues(valueIndex)
                TraceValues(valueIndex) = traceValue
                valuePosition = valuePosition + 4
            Next
            ' TraceCount equals the count read, or 0 when the count is 0.
            TraceCount = UBound(TraceValues)
            ' With three values the table spans 132 to 143, factorOffset is 152 and
            ' secondFactorOffset is 158.
            factorOffset = (EncoderState.Int08 * 4) + 132 + 8
            secondFactorOffset = factorOffset + 6
        End If
        If formatMarker <> 59 Then
            EncoderState.Flag29 = True
        End If
        FileClose(fileNumber)
    End Sub
    ''' <summary>
    ''' Derives Long10 and Long11 from Singles after the table, and finds Factor11 by searching for
    ''' the Short &amp;H10D at up to three positions. Each scaled value is the whole-number time
    ''' range times the factor read, divided by SampleCount; the stored result is 159.1547 divided
    ''' by it. A read error jumps to L0, which closes the file and keeps whatever was already set.
    ''' </summary>
    Private Sub ReadFormatFactors()
        Dim factorValue As Single
        Dim sampleCount As Short, rangeValue As Integer
        Dim scaledValue As Single
        Dim firstMarker As Short, secondMarker As Short
        Dim position As Short
        Dim threshold As Single = 159.1547
        On Error GoTo L0
        Dim secondAttempt As Boolean
        Dim thirdAttempt As Boolean
        secondAttempt = False
        thirdAttempt = False
        sampleCount = EncoderState.SampleCount
        rangeValue = EncoderState.TimeRangeNs
        ' position is a Short. factorOffset is at most 10 * 4 + 140 = 180 after
        ' ReadCompressionFormat, well within range.
        position = factorOffset

        Dim fileNumber As Integer
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, factorValue, position)
        FileClose(fileNumber)

        scaledValue = (rangeValue * factorValue) / sampleCount
        ' With range 50, factor 2 and 512 samples, scaledValue is 0.1953125 and the quotient is
        ' about 814.9.
        EncoderState.Long10 = threshold / scaledValue
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        position = factorOffset + 6
        FileGet(fileNumber, firstMarker, position)
        ' If the Short at factorOffset + 6 is &H10D, Long11 becomes 0. Otherwise the same bytes
        ' are read again as a Single and scaled like the first factor.
        If firstMarker <> &H10D Then
            FileGet(fileNumber, factorValue, position)
            scaledValue = (rangeValue * factorValue) / sampleCount
            EncoderState.Long11 = threshold / scaledValue
        End If
        If firstMarker = &H10D Then
            EncoderState.Long11 = 0
        End If
        ' The &H10D search tries secondFactorOffset + 4, then + 9, then + 14, and Factor11 is the
        ' Single two bytes after the last position tried. The third try is used without checking.
        ' With factorOffset 152 the tries are at 162, 167 and 172.
        position = secondFactorOffset + 4
        FileGet(fileNumber, secondMarker, position)
        If secondMarker = &H10D Then
            factorPosition = secondFactorOffset + 6
        End If
        If secondMarker <> &H10D Then
            secondAttempt = True
            position = secondFactorOffset + 9
            FileGet(fileNumber, secondMarker, position)
            If secondMarker = &H10D Then
                factorPosition = position + 2
            End If
            If secondMarker <> &H10D Then
                thirdAttempt = True
                position = secondFactorOffset + 14
                FileGet(fileNumber, secondMarker, position)
                factorPosition = position + 2
            End If
        End If

        FileGet(fileNumber, factorValue, factorPosition)
        EncoderState.Factor11 = factorValue
        For position = &H84 To &H96
            FileGet(fileNumber, factorValue, position)
        Next

        FileClose(fileNumber)
        Exit Sub

L0:
        FileClose(fileNumber)

    End Sub
    ''' <summary>
    ''' Reads three Singles six bytes apart, starting at Int08 * 4 + 133. The first two are rounded
    ''' into Long10 and Long11 and the third is kept as Factor11. With Int08 = 2 they are read at
    ''' 141, 147 and 153. ReadLegacyHeader must run first to set Int08; an error closes the file and
    ''' keeps what was already set.
    ''' </summary>
    Private Sub ReadLegacyFactors()
        Dim factorValue As Single, firstPosition As Long, secondPosition As Long
        Dim thirdPosition As Long, fileNumber As Integer
        fileNumber = FreeFile()
        On Error GoTo L0
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        firstPosition = (EncoderState.Int08 * 4) + 131 + 2
        FileGet(fileNumber, factorValue, firstPosition)
        EncoderState.Long10 = CLng(factorValue)

        secondPosition = firstPosition + 6
        FileGet(fileNumber, factorValue, secondPosition)
        EncoderState.Long11 = CLng(factorValue)

        thirdPosition = secondPosition + 6
        FileGet(fileNumber, factorValue, thirdPosition)
        EncoderState.Factor11 = factorValue
        FileClose(fileNumber)
        Exit Sub
L0:
        FileClose(fileNumber)

    End Sub
    ''' <summary>
    ''' Sums each character's digit value times a power of two, rightmost character first, and
    ''' returns the total as text: "1011" gives 11 and an empty string gives "0". The function name
    ''' serves as the one-character scratch value until Return, and a non-numeric character makes
    ''' CDbl throw.
    ''' </summary>
    Private Function BinaryToDecimal(ByVal binaryText As String) As String
        Dim position As Integer, weight As Integer, total As Integer
        Dim digitValue As Double
        BinaryToDecimal = ""
        position = 0
        weight = 1
        While position < Len(binaryText)
            position = position + 1
            If position > 1 Then weight = weight * 2
            BinaryToDecimal = Left(Right(binaryText, position), 1)
            digitValue = CDbl(BinaryToDecimal)
            total = total + (weight * digitValue)
        End While

        Return CStr(total)

    End Function
    ''' <summary>
    ''' Repeated division by 2 builds the binary digits most significant first, so 35 gives 100011.
    ''' The text argument is converted to a number by the comparison and operators. A value of 0
    ''' produces no digits before padding.
    ''' </summary>
    Private Function DecimalToBinary(ByVal numberText As String) As String
        Dim binaryText As String
        binaryText = ""
        bitValue = 0
        While numberText <> 0
            bitValue = numberText Mod 2
            numberText = numberText \ 2
            binaryText = bitValue & binaryText
        End While
        binaryText = PadBinary(binaryText)
        Return binaryText

    End Function
    ''' <summary>
    ''' Prepends one string-table entry for each character the input falls short of eight; input of
    ''' eight or more characters comes back unchanged. bitValue is shared with DecimalToBinary,
    ''' which has finished with it before this runs.
    ''' </summary>
    Private Function PadBinary(ByVal binaryText As String) As String
        bitValue = 0
        padCount = 0
        padCount = 8 - Len(binaryText)
        For bitValue = 1 To padCount
            binaryText = StringTable.DecodeString(12172) & binaryText
        Next
        Return binaryText
    End Function
    ''' <summary>
    ''' Joins the bit strings of headerBuffer(35) and headerBuffer(34), file bytes 36 and 35, and
    ''' reads fields by character position. The first seven characters give the year offset added to
    ''' 1980, the next four the month and the last five the day.
    ''' </summary>
    Public Sub ParseDateFields()
        Dim monthNumber As Object
        Dim bits As String
        bits = DecimalToBinary(headerBuffer(35)) & DecimalToBinary(headerBuffer(34))
        EncoderState.CreationYear = CShort(Val(BinaryToDecimal(Mid(bits, 1, 7))) + 1980)
        monthNumber = BinaryToDecimal(Mid(bits, 8, 4))
        ' A month field of 0 or 13 to 15 leaves RecordedMonth unchanged.
        If monthNumber = 1 Then EncoderState.RecordedMonth = StringTable.DecodeString(77565)
        If monthNumber = 2 Then EncoderState.RecordedMonth = StringTable.DecodeString(77580)
        If monthNumber = 3 Then EncoderState.RecordedMonth = StringTable.DecodeString(77597)
        If monthNumber = 4 Then EncoderState.RecordedMonth = StringTable.DecodeString(77608)
        If monthNumber = 5 Then EncoderState.RecordedMonth = StringTable.DecodeString(77619)
        If monthNumber = 6 Then EncoderState.RecordedMonth = StringTable.DecodeString(77626)
        If monthNumber = 7 Then EncoderState.RecordedMonth = StringTable.DecodeString(77635)
        If monthNumber = 8 Then EncoderState.RecordedMonth = StringTable.DecodeString(77644)
        If monthNumber = 9 Then EncoderState.RecordedMonth = StringTable.DecodeString(77657)
        If monthNumber = 10 Then EncoderState.RecordedMonth = StringTable.DecodeString(77676)
        If monthNumber = 11 Then EncoderState.RecordedMonth = StringTable.DecodeString(77691)
        If monthNumber = 12 Then EncoderState.RecordedMonth = StringTable.DecodeString(77708)
        EncoderState.RecordedDay = BinaryToDecimal(Mid(bits, 12, 5))
    End Sub
    ''' <summary>
    ''' Applies the same method to headerBuffer(33) then headerBuffer(32): five characters of hour,
    ''' six of minute, and five of seconds counted in twos, so a field of 15 gives 30 seconds.
    ''' </summary>
    Public Sub ParseTimeFields()
        Dim secondsText, bits As String, hourValue As Integer
        bits = DecimalToBinary(headerBuffer(33)) & DecimalToBinary(headerBuffer(32))
        hourValue = CInt(BinaryToDecimal(Mid(bits, 1, 5)))
        If hourValue < 10 Then
            ' Hours below 10 get a leading 0 by concatenation, so 9 is stored as "09"; minutes and
            ' seconds are not padded.
            EncoderState.RecordedHour = 0 & hourValue
        Else
            EncoderState.RecordedHour = hourValue
        End If
        EncoderState.RecordedMinute = BinaryToDecimal(Mid(bits, 6, 6))
        secondsText = CStr(Val(BinaryToDecimal(Mid(bits, 12, 5))) * 2)
        EncoderState.RecordedSecond = secondsText
    End Sub
    ''' <summary>
    ''' The Short at byte 45 is the 1-based start of a note and the Short at byte 47 is its length.
    ''' A start of 0 returns before TextLength is reset, leaving it and the text box unchanged.
    ''' </summary>
    Private Sub ReadTextBlock()
        Dim shortValue As Short, fileNumber As Integer, lengthValue As Short, index As Integer
        Dim oneByte As Byte
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, shortValue, 45)
        FileClose(fileNumber)

        TextFlag = shortValue
        If TextFlag = 0 Then Exit Sub
        TextLength = 0

        FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        FileGet(fileNumber, lengthValue, 47)
        FileClose(fileNumber)

        TextLength = lengthValue

        ' SegmentCount takes the length as read, including zero or negative values.
        SignalBuffers.SegmentCount = TextLength

        ' A positive length reads TextLength + 1 bytes from the start position into Bytes01. The
        ' first TextLength bytes are appended to the text box as characters, after whatever it
        ' already shows.
        If TextLength > 0 Then
            ReDim EncoderState.Bytes01(TextLength)
            FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
            FileGet(fileNumber, EncoderState.Bytes01, TextFlag)
            FileClose(fileNumber)
            For index = 0 To TextLength - 1
                My.Forms.MDIParent1.TextBox1.Text = My.Forms.MDIParent1.TextBox1.Text & Chr(EncoderState.Bytes01(index))

            Next index
        End If
        ' A length of 0 scans each byte from the start position up to 1024, drops zero bytes and
        ' replaces the text box contents. A negative length runs neither branch.
        If TextLength = 0 Then
            FileOpen(fileNumber, EncoderState.InputFilePath, VB.OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
            Dim noteText As String = Nothing
            For index = shortValue To 1024
                FileGet(fileNumber, oneByte, index)
                If oneByte <> 0 Then noteText = noteText & Chr(oneByte)
            Next
            FileClose(fileNumber)

            My.Forms.MDIParent1.TextBox1.Text = noteText
        End If

    End Sub
End Module
End Namespace
