Namespace App
Partial Module BinaryDataLoader

    ''' <summary>
    ''' LoadFile reads the header at fixed 1-based FileGet positions, where a position is the byte
    ''' offset plus 1. It fills the module fields and per-channel arrays, works out ChannelCount,
    ''' and then hands over to ImportDataFile.
    ''' </summary>
    Private Sub LoadFile()
        EncoderState.Flag01 = True
        Dim x As Integer, f As Integer
        Dim buffer As String
        Dim shortVal As Short, longVal As Long, intVal As Integer
        f = FreeFile()
        FileOpen(f, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        ' The Finally block closes the file even if a FileGet or conversion throws, for example
        ' CShort on a year that is not numeric. The exception still leaves LoadFile.
        Try
        EncoderState.SampleBitDepth = 32
        Dim y As Single
        FileGet(f, y, 5)                            ' Offset = 4 (single), length = 4
        Baseline = y
        FileGet(f, y, 9)                            ' Offset = 8 (single), length = 4
        CurrentThreshold = y
        Dim z As Byte
        FileGet(f, z, 13)                           ' Offset = 12 (Byte), length = 1
        Enabled = z
        buffer = Space(12)
        ' The buffer's length, set by Space, decides how many characters this read takes, so each
        ' string field is refilled with spaces first.
        FileGet(f, buffer, 15, False)                ' Offset = 14 (String), length = 12
        Title = Trim(buffer)
        buffer = Space(12)
        FileGet(f, buffer, 101, False)               ' Offset = 100 (String), length = 12
        EncoderState.Text87 = buffer
        buffer = Space(10)
        FileGet(f, buffer, 121, False)               ' Offset = 120 (String), length = 10
        EncoderState.Text88 = buffer.Replace(StringTable.DecodeString(4669), "")
        FileGet(f, z, 25)                           ' Offset = 24 (Byte), length = 1
        EncoderState.FileChannelCount = z
        ' This byte is replaced by the read at 27 before it is used, so Depth and Priority both
        ' take the byte at offset 26.
        FileGet(f, z, 26)
        FileGet(f, z, 27)                           ' Offset = 26 (Byte), length = 1
        Depth = z
        Priority = z
        buffer = Space(19)
        FileGet(f, buffer, 28, False)
        ' The 19-character field read at position 28 is split by index: the year is characters
        ' 1–4, month 6–7, day 9–10, hour 12–11+2, and minute 15–16.
        EncoderState.RecordedMonth = buffer.Substring(6, 2)
        EncoderState.CreationYear = CShort(buffer.Substring(1, 4))
        EncoderState.RecordedDay = buffer.Substring(9, 2)
        EncoderState.RecordedHour = buffer.Substring(12, 2)
        EncoderState.RecordedMinute = buffer.Substring(15, 2)
        FileGet(f, z, 49)                           ' Offset = 48 (Byte), length = 1
        Category = z
        FileGet(f, z, 50)                           ' Offset = 49 (Byte), length = 1
        Active = z
        FileGet(f, z, 51)                           ' Offset = 50 (Byte), length = 1
        Hidden = z
        buffer = Space(8)
        FileGet(f, buffer, 52, False)                ' Offset = 51 (String), length = 8
        Label = buffer
        FileGet(f, z, 60)                           ' Offset = 59 (Byte), length = 1
        Channel = z
        FileGet(f, z, 61)
        ' Any nonzero byte counts as True.
        AppSettings3.IsReady = z <> 0
        FileGet(f, y, 63)                           ' Offset = 62 (single), length = 4
        EncoderState.Factor08 = y
        FileGet(f, shortVal, 68)                           ' Offset = 67 (short), length = 2
        PlotSettings.StartTicks = shortVal
        If PlotSettings.StartTicks > 0 Then
            ReDim ItemIds(PlotSettings.StartTicks)  ' 1 based so one too many
        End If
        FileGet(f, shortVal, 70)                           ' Offset = 69 (short), length = 2
        PlotSettings.LastDrawTicks = shortVal
        ' A zero or negative count is stored as 0, so ImportDataFile's loop over BlockFlags runs
        ' no times.
        If PlotSettings.LastDrawTicks > 0 Then
            ReDim BlockFlags(shortVal)  ' 1 based so one too many
        Else
            PlotSettings.LastDrawTicks = 0
        End If
        buffer = Space(255)
        FileGet(f, buffer, 206, False)               ' Offset = 205 (string)
        FileGet(f, shortVal, 202)                           ' Offset = 201 (short), length = 2
        ' ConvertFile starts reading records at position StartIndex + 1.
        StartIndex = shortVal
        ' Each channel has a 100-byte block starting at position 962 + x * 100, so channel 1
        ' starts at 1062. Each field below sits at j plus a fixed step.
        Dim baseOffset As Object = 962
        Dim pos As Integer
        RecordCount = 0
        Dim j As Integer
        For x = 0 To EncoderState.FileChannelCount - 1
            j = baseOffset + x * 100
            pos = j
            FileGet(f, z, pos)
            pos = j + 1
            FileGet(f, y, pos)
            GainValues(x) = y
            pos = j + 5
            FileGet(f, shortVal, pos)
            PeakLevels(x) = shortVal
            Bank = PeakLevels(x)
            ' ComputeBlockSize runs after Bank is set to this channel's PeakLevels. The
            ' EncoderState.SampleCount it leaves is then kept as the channel's ValueCounts entry,
            ' which ConvertFile uses as its samples per record.
            ComputeBlockSize()
            ValueCounts(x) = EncoderState.SampleCount
            pos = j + 7
            FileGet(f, y, pos)
            ScaleFactors(x) = y
            pos = j + 11
            FileGet(f, y, pos)
            BaseLevels(x) = y
            ' Factor14, CurrentFlag and ScansPerMeter are overwritten for each channel, so the
            ' last channel's values remain.
            EncoderState.Factor14 = y
            pos = j + 15
            FileGet(f, shortVal, pos)
            OffsetsD(x) = shortVal
            pos = j + 17
            FileGet(f, shortVal, pos)
            OffsetsC(x) = shortVal
            pos = j + 23
            FileGet(f, shortVal, pos)
            Flags2(x) = shortVal
            pos = j + 27
            FileGet(f, z, pos)
            ChannelTypes(x) = z
            pos = j + 28
            FileGet(f, shortVal, pos)
            Categories(x) = shortVal
            pos = j + 30
            FileGet(f, z, pos)
            _flagsA(x) = z
            pos = j + 31
            FileGet(f, z, pos)
            _flagsB(x) = z
            CurrentFlag = _flagsB(x)
            pos = j + 32
            FileGet(f, z, pos)
            _indexA(x) = z
            pos = j + 33
            FileGet(f, z, pos)
            _groups(x) = z
            pos = j + 34
            FileGet(f, z, pos)
            _indexC(x) = z
            pos = j + 35
            FileGet(f, z, pos)
            _indexD(x) = z
            pos = j + 36
            FileGet(f, z, pos)
            _digestBuffer(x) = z
            pos = j + 37
            FileGet(f, z, pos)
            _checksumBuffer(x) = z
            pos = j + 38
            FileGet(f, z, pos)
            _hashBuffer(x) = z
            pos = j + 39
            FileGet(f, z, pos)
            _indexH(x) = z
            pos = j + 40
            FileGet(f, y, pos)
            Gains(x) = y
            pos = j + 44
            FileGet(f, y, pos)
            Biases(x) = y
            pos = j + 48
            FileGet(f, y, pos)
            Maximums(x) = y
            pos = j + 52
            FileGet(f, y, pos)
            Curves(x) = y
            ' Curves takes the 4 bytes from j + 52 to j + 55, and Biases2 starts at j + 57, so the
            ' byte at j + 56 is skipped.
            pos = j + 57
            FileGet(f, y, pos)
            Biases2(x) = y
            pos = j + 61
            FileGet(f, y, pos)
            Decays(x) = y
            pos = j + 65
            FileGet(f, y, pos)
            _deltaX(x) = y
            pos = j + 69
            FileGet(f, y, pos)
            _deltaY(x) = y
            pos = j + 73
            FileGet(f, y, pos)
            Envelope(x) = y
            pos = j + 77
            FileGet(f, y, pos)
            EncoderState.ScansPerMeter = CSng(Val(y))
            pos = j + 81
            ' this starts the pids to be used on the screen
            FileGet(f, y, pos)
            EncoderState.Long07 = 33
            pos = j + 85
            FileGet(f, z, pos)
            pos = j + 2
            pos = j + 86
            FileGet(f, z, pos)                                   ' number of leds in this case 00
            pos = j + 87
            ' This 4-byte value becomes RecordCount, and the last channel's value wins. If it is
            ' 0, ImportDataFile works RecordCount out from the file length instead.
            FileGet(f, intVal, pos)                                   ' and a 4 byte address to the led data
            _levelCurve(x) = intVal
            RecordCount = intVal
        Next
        Finally
            FileClose(f)
        End Try
        ' ChannelCount becomes the largest PeakLevels plus 10. ImportDataFile uses ChannelCount *
        ' 4 + 128 bytes as its trace stride. For example, PeakLevels of 512 and 256 give 522, and
        ' 522 * 4 + 128 = 2216 bytes.
        ChannelCount = 0
        For x = 0 To EncoderState.FileChannelCount - 1
            If PeakLevels(x) > ChannelCount Then ChannelCount = PeakLevels(x)
        Next
        ChannelCount = ChannelCount + 10
        ' FileChannelCount is forced to 1 after the per-channel reads. ImportDataFile divides
        ' RecordCount by it for its progress maximum.
        EncoderState.FileChannelCount = 1
        FileKind = 1

        ' ImportDataFile relies on the ChannelCount, RecordCount, PeakLevels(0) and BlockFlags set
        ' above.
        Call ImportDataFile()
    End Sub
End Module
End Namespace
