Namespace App
Partial Module BinaryDataLoader
#Region " clsDataFileReader class "


#End Region

#Region " clsDataFileReader Sub routines and functions "

    'Initializes the data file for reading
    Private Sub LoadMapData()
        Dim i As Integer
        Dim text As String
        Dim shortValue As Short
        Dim position As Long
        Dim firstRecord As Integer

        EncoderState.Flag01 = True

        ' The Try/Finally below closes this handle even if a read throws, so ConvertDataFile can
        ' reopen the same path afterwards.
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        Try

        ' 32 bits matches the 4 bytes per sample that ConvertDataFile uses in its record stride of
        ' ChannelCount * 4 plus the trailer.
        EncoderState.SampleBitDepth = 32

        Dim singleValue As Single
        ' The single at bytes 9–12 goes to CurrentThreshold, which ConvertDataFile treats as the
        ' format version: below 6.5 each record has a 40-byte trailer, and from 6.5 on a 128-byte
        ' one, so a value of 6.4 gives 40.
        FileGet(fileNumber, singleValue, 5)                                'GPR version number
        Baseline = singleValue
        FileGet(fileNumber, singleValue, 9)                                'GPR version number
        CurrentThreshold = singleValue
        Dim byteValue As Byte
        FileGet(fileNumber, byteValue, 13)                              'GPR file type
        Enabled = byteValue
        ' In binary mode FileGet reads as many bytes as the string already holds, so Space(20)
        ' sets this read to 20 bytes starting at byte 15.
        text = Space(20)
        FileGet(fileNumber, text, 15)                               'GPR file type string
        Title = text
        FileGet(fileNumber, byteValue, 25)
        ' FileChannelCount bounds both the header loop here and the per-channel loop in
        ' ConvertDataFile; a zero byte means neither loop runs.
        EncoderState.FileChannelCount = byteValue
        FileGet(fileNumber, byteValue, 26)                 'max bin number: write and read bins
        FileGet(fileNumber, byteValue, 27)
        ' Depth and Priority both receive the same byte from position 27.
        Depth = byteValue
        Priority = byteValue
        text = Space(19)
        FileGet(fileNumber, text, 28)                       'file start time as a string
        EncoderState.RecordedMonth = StringTable.DecodeString(66752)
        EncoderState.CreationYear = CShort(StringTable.DecodeString(66757))
        EncoderState.RecordedDay = StringTable.DecodeString(63293)
        EncoderState.RecordedHour = StringTable.DecodeString(32520)
        EncoderState.RecordedMinute = StringTable.DecodeString(32520)
        FileGet(fileNumber, byteValue, 49)                               '1.x is this ground to wall
        Category = byteValue
        FileGet(fileNumber, byteValue, 50)                               'trend data available
        Active = byteValue
        FileGet(fileNumber, byteValue, 51)                               'for non-profiling data: 0 - profiling, 1 - trend/marker, 2 - search or ref data
        Hidden = byteValue
        text = Space(8)
        FileGet(fileNumber, text, 52)                               'GPR instrument
        Label = text
        FileGet(fileNumber, byteValue, 60)                               '1.1 or 1.2 LTR tape 2..1; Smallest bin size
        Channel = byteValue
        FileGet(fileNumber, byteValue, 61)                               'Data recording: 0 - LTR or HTR use, 1 full waveform
        ' Any nonzero byte turns this on; ConvertDataFile also forces it on for versions 6.5 and
        ' up.
        AppSettings3.IsReady = (byteValue <> 0)
        FileGet(fileNumber, singleValue, 63)                               '1 for switching between site 1 and site 2 (degrees)
        EncoderState.Factor08 = singleValue

        'New in file ver 1.2
        FileGet(fileNumber, shortValue, 68)                               'grid lines for horiz axis for profile data in mm, marker offset for tring/marker only
        ' ReDim with an upper bound of n gives n + 1 elements, and ConvertDataFile resets the
        ' count to 0 and regrows ItemIds with ReDim Preserve, so this size is only a starting
        ' allocation.
        PlotSettings.StartTicks = shortValue
        If PlotSettings.StartTicks > 0 Then
            ReDim ItemIds(CInt(PlotSettings.StartTicks))
        End If

        FileGet(fileNumber, shortValue, 70)                               'grid lines for horiz axis for ground wall marker offset, ground location for trend/marker only
        PlotSettings.LastDrawTicks = shortValue
        ' A zero or negative count leaves BlockFlags as it was and is stored as 0, unlike the
        ' ItemIds count above, which keeps its negative value.
        If PlotSettings.LastDrawTicks > 0 Then
            ReDim BlockFlags(shortValue)
        Else
            PlotSettings.LastDrawTicks = 0
        End If
        text = Space(255)
        FileGet(fileNumber, text, 206)                              'spare

        FileGet(fileNumber, shortValue, 202)
        StartIndex = shortValue

        ' Channel headers are 100-byte blocks starting at byte 962, so channel 2 (index 2) begins
        ' at 962 + 200 = 1162.
        Const RecordSize As Integer = 100
        firstRecord = 962
        RecordCount = 0
        For i = 0 To EncoderState.FileChannelCount - 1
            position = firstRecord + i * RecordSize

            Dim offset As Long = position
            FileGet(fileNumber, byteValue, offset)
            offset = position + 1
            FileGet(fileNumber, singleValue, offset)                                'Start offset in meters
            GainValues(i) = singleValue
            offset = position + 5
            FileGet(fileNumber, shortValue, offset)                                'Number of samples
            PeakLevels(i) = shortValue

            ' Bank passes the raw sample count into ComputeBlockSize, and the adjusted count is
            ' read back from SampleCount; PeakLevels keeps the raw value until ConvertDataFile
            ' replaces it with the computed one.
            Bank = PeakLevels(i)
            ComputeBlockSize()

            ValueCounts(i) = EncoderState.SampleCount

            offset = position + 7
            FileGet(fileNumber, singleValue, offset)                                'Sample interval in ns
            ScaleFactors(i) = singleValue

            offset = position + 11
            FileGet(fileNumber, singleValue, offset)                                'Horizontal positioning offset
            BaseLevels(i) = singleValue
            offset = position + 15
            FileGet(fileNumber, shortValue, offset)                                'Site number
            OffsetsD(i) = shortValue
            offset = position + 17
            FileGet(fileNumber, shortValue, offset)
            OffsetsC(i) = shortValue

            offset = position + 23
            FileGet(fileNumber, shortValue, offset)
            Flags2(i) = shortValue
            offset = position + 27
            FileGet(fileNumber, byteValue, offset)
            ChannelTypes(i) = byteValue

            offset = position + 28
            FileGet(fileNumber, shortValue, offset)
            Categories(i) = shortValue
            offset = position + 30
            FileGet(fileNumber, byteValue, offset)
            _flagsA(i) = byteValue
            offset = position + 31
            FileGet(fileNumber, byteValue, offset)
            _flagsB(i) = byteValue

            ' CurrentFlag is overwritten for every channel, so after the loop it holds the value
            ' from the last channel.
            CurrentFlag = _flagsB(i)

            offset = position + 32
            FileGet(fileNumber, byteValue, offset)
            _indexA(i) = byteValue

            offset = position + 33
            FileGet(fileNumber, byteValue, offset)
            _groups(i) = byteValue

            offset = position + 34
            FileGet(fileNumber, byteValue, offset)
            _indexC(i) = byteValue

            offset = position + 35
            FileGet(fileNumber, byteValue, offset)
            _indexD(i) = byteValue

            offset = position + 36
            FileGet(fileNumber, byteValue, offset)
            _digestBuffer(i) = byteValue

            offset = position + 37
            FileGet(fileNumber, byteValue, offset)
            _checksumBuffer(i) = byteValue

            offset = position + 38
            FileGet(fileNumber, byteValue, offset)
            _hashBuffer(i) = byteValue
            offset = position + 39
            FileGet(fileNumber, byteValue, offset)
            _indexH(i) = byteValue

            offset = position + 40
            FileGet(fileNumber, singleValue, offset)
            Gains(i) = singleValue
            offset = position + 44
            FileGet(fileNumber, singleValue, offset)
            Biases(i) = singleValue
            offset = position + 48
            FileGet(fileNumber, singleValue, offset)
            Maximums(i) = singleValue
            offset = position + 52
            FileGet(fileNumber, singleValue, offset)
            Curves(i) = singleValue
            ' The fields from +57 to +76 are consecutive 4-byte singles, which leaves the byte at
            ' +56 unread.
            offset = position + 57
            FileGet(fileNumber, singleValue, offset)
            Biases2(i) = singleValue
            offset = position + 61
            FileGet(fileNumber, singleValue, offset)
            Decays(i) = singleValue
            offset = position + 65
            FileGet(fileNumber, singleValue, offset)
            _deltaX(i) = singleValue
            offset = position + 69
            FileGet(fileNumber, singleValue, offset)
            _deltaY(i) = singleValue
            offset = position + 73
            FileGet(fileNumber, singleValue, offset)
            Envelope(i) = singleValue

            offset = position + 77
            FileGet(fileNumber, singleValue, offset)
            ' Val turns the single into a Double through its text form; like Long07 below, this is
            ' a single field that each channel overwrites, so the last channel's value remains.
            EncoderState.ScansPerMeter = Val(singleValue)       'Profile marker distance (mm)

            offset = position + 81
            FileGet(fileNumber, singleValue, offset)
            EncoderState.Long07 = Val(singleValue)       'Profile date

            offset = position + 85
            FileGet(fileNumber, byteValue, offset)
            offset = position + 2
            offset = position + 86
            FileGet(fileNumber, byteValue, offset)
            offset = position + 87

        Next i
        ' FileGet with a Long reads 8 bytes at position 148; a stored 0 makes ConvertDataFile
        ' estimate the record count from the file length instead.
        FileGet(fileNumber, position, 148)
        RecordCount = position
        Finally
            FileClose(fileNumber)
        End Try

        'Get highest bin number in file
        ChannelCount = 0
        ' ChannelCount becomes the largest per-channel sample count plus 10: counts of 512 and 256
        ' give 522, so with a 128-byte trailer each record in ConvertDataFile spans 522 * 4 + 128
        ' = 2216 bytes.
        For i = 0 To EncoderState.FileChannelCount - 1
            If PeakLevels(i) > ChannelCount Then
                ChannelCount = PeakLevels(i)
            End If
        Next i
        ChannelCount += CShort(10)

        FileKind = 1

        ' ConvertDataFile indexes all the per-channel arrays filled above, so it has to run after
        ' the header loop and the ChannelCount step.
        ConvertDataFile()
    End Sub

    'Alternative file open sub - use when .dt1 file is saved as a .da1
    Private Sub ReadFileSummary(ByVal fileName As String)
        ' The handle is closed in Finally before LoadFile is called, so LoadFile can open the same
        ' file again.
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, fileName, OpenMode.Binary, OpenAccess.Read)
        Try

        Dim byteValue As Byte
        ' The channel count is read from the same byte 25 that LoadMapData uses.
        FileGet(fileNumber, byteValue, 25)
        EncoderState.FileChannelCount = byteValue

        Dim position As Long
        ' The 8-byte Long at position 345 becomes RecordCount; when it is 0, ConvertDataFile
        ' derives the count as (file length − Long04) / (ChannelCount * 4 + trailer).
        FileGet(fileNumber, position, 345)  'use for number of data samples - SAS only
        RecordCount = position

        If EncoderState.FileChannelCount < 1 Then
            EncoderState.FileChannelCount = 0
        End If

        Dim maxSamplesIndex As Short
        ' The short at 353 becomes Long04, the offset subtracted in that estimate: a 222600-byte
        ' file with Long04 = 1000 and a 2216-byte record gives (222600 − 1000) / 2216 = 100
        ' records, after which ConvertDataFile resets Long04 to 1360.
        FileGet(fileNumber, maxSamplesIndex, 353)   'index to max number of samples in all traces
        EncoderState.Long04 = maxSamplesIndex

        Finally
            FileClose(fileNumber)
        End Try

        'open as .dt1 file
        LoadFile(fileName)
    End Sub

#End Region

End Module
End Namespace
