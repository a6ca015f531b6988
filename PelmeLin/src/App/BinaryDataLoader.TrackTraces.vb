' Converts a binary track recording with several channels into one temporary trace file per
' channel, then either opens each file in a viewer window or hands it to the export dialog. For
' each channel it walks every fixed-size record of the input and keeps only those whose stored
' channel byte matches. Each kept record becomes a row of Singles: the samples, then latitude,
' longitude, time and a zero depth, or four zeros when position handling is off. Position fields
' are read at offsets that depend on the file version, repaired against the previous trace, and
' converted from degrees and minutes where the version needs it. After each channel pass, the
' latitude array is appended to the file and marker amplitudes are stamped onto listed traces.
' EncoderState, AppSettings3, AppState and PlotSettings carry the inputs set elsewhere and the
' per-channel results.
Namespace App
Partial Module BinaryDataLoader
    Public Sub ConvertTrackFile()
        Dim scanIndex, fileCount As Long
        Dim scanTotal As Long = 0
        Dim channelByte As Byte
        Dim fieldValue As Double
        Dim fieldPosition As Long
        Dim sampleValue As Single
        Dim sampleIndex As Long
        Dim position As Long
        Dim rawValue, degrees, decimalDegrees As Double
        Dim conversionDone As Boolean = False
        ' From here on a runtime error does not stop the method: execution resumes at the next
        ' statement, so a failed read or write is passed over and the loops carry on.
        On Error Resume Next
        Dim documentsPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Dim fileIndex As Long = 1

        StatusMessages.StatusText = StringTable.DecodeString(16123)
        StatusMessages.Show2()

        ' StatusText is set before each Show2 call, and Value2 then supplies the text placed in
        ' front of the record count and marker count in the MDI parent's labels.
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(RecordCount)
        StatusMessages.StatusText = StringTable.DecodeString(22062)
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.MarkerCount)
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        Dim inputFile As Integer = FreeFile()
        ' The input is opened read-only in binary mode, where FileGet positions are 1-based byte
        ' offsets. The handle stays open across all channels and is closed after the channel loop
        ' or on a stop.
        FileOpen(inputFile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        fileCount = 1
        ' InvertFactor is changed only when position handling is on. Otherwise it keeps the value
        ' it already had.
        If AppSettings3.IsReady = True Then InvertFactor = -1

        Dim outputFile As Integer
        Dim timePosition As Long
        Dim lastChannel As Integer
        Dim channelIndex As Short
        Dim scanCount As Long = 0
        Dim blockIndex As Long = 1
        Dim trackIndex As Long = 0
        lastChannel = ChannelCount - 1
        ' RawShortSamples gets ChannelCount Short elements, so one FileGet fills ChannelCount * 2
        ' bytes, which is the sample block of one record.
        ReDim RawShortSamples(lastChannel)
        Dim previousIndex As Integer
        Dim commandChar As Short = 27

        ' Calculate the number of scans if it is not known yet.
        Dim fileLength As Long = LOF(inputFile)
        If RecordCount = 0 Then
            ' Each record holds ChannelCount * 2 sample bytes plus 40 header bytes, counted from
            ' Long04. Example: a 100000-byte file with Long04 = 1024 and ChannelCount = 512 gives
            ' 98976 / 1064 ≈ 93.02, which CLng rounds to 93.
            RecordCount = CLng((LOF(inputFile) - EncoderState.Long04) / (ChannelCount * 2 + 40))
        End If
        ' A non-positive count shows an error, clears LoadSucceeded and writes nothing.
        If RecordCount <= 0 Then
            MsgBox(My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(66600), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
            EncoderState.LoadSucceeded = False
        Else
            ' Upper bound RecordCount gives RecordCount + 1 slots. trackIndex is incremented
            ' before use, so stored positions start at index 1 and slot 0 keeps its default zero.
            ReDim AppSettings3.PowerSamples(RecordCount)
            ReDim AppSettings3.PowerValues(RecordCount)
            ReDim AppSettings3.ScratchValues(RecordCount)

            My.Forms.MDIParent1.PrBar.Minimum = 0
            ' The channel loop replaces this maximum with RecordCount + 1 before any progress
            ' value is set.
            My.Forms.MDIParent1.PrBar.Maximum = CInt(RecordCount / EncoderState.FileChannelCount)
            My.Forms.MDIParent1.PrBar.Value = 1
            My.Forms.MDIParent1.PrBar.Visible = True

            For channelIndex = 0 To EncoderState.FileChannelCount - 1
                Application.DoEvents()
                ' A stop here clears WorkFilePath, closes the files, hides the progress bar and
                ' marks the load failed. It then leaves only the channel loop, so the code after
                ' the loop still runs.
                If EncoderState.StopRequested = True Then
                    EncoderState.WorkFilePath = ""
                    FileClose(inputFile)
                    _dataStream.Close()
                    _dataStream.Dispose()
                    My.Forms.MDIParent1.PrBar.Visible = False
                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.Cursor = Cursors.Default
                    Exit For
                End If

                EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName
                ' Each channel gets its own temp file, and WorkFilePath carries its path to the viewer
                ' and export code.
                _dataStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)
                blockIndex = 1

                My.Forms.MDIParent1.PrBar.Minimum = 0
                My.Forms.MDIParent1.PrBar.Maximum = RecordCount + 1
                My.Forms.MDIParent1.PrBar.Value = 1
                ' ComputeBlockSize runs with Bank holding the channel's old PeakLevels entry.
                ' Whatever it leaves in EncoderState.SampleCount becomes the new entry, which sets
                ' how many Singles each output trace holds and the trace stride used for the
                ' markers.
                Bank = PeakLevels(channelIndex)
                ComputeBlockSize()

                PeakLevels(channelIndex) = EncoderState.SampleCount  ' Create new number of data columns
                ' scanCount counts the records of this channel and ends up as TotalTraceCount.
                ' trackIndex indexes the position arrays and is restarted, so each channel
                ' overwrites the previous channel's entries.
                scanCount = 0
                trackIndex = 0
                ' Every record in the file is visited on every channel pass, because only the
                ' stored channel byte tells which channel a record belongs to.
                For scanIndex = 0 To RecordCount - 1
                    Application.DoEvents()
                    My.Forms.MDIParent1.PrBar.Value = scanIndex + 1
                    ' position is the 1-based byte where this record's sample block starts. The
                    ' header fields lie before it and are read at negative offsets.
                    position = EncoderState.Long04 + (ChannelCount * 2 + 40) * scanIndex
                    Application.DoEvents()
                    If EncoderState.StopRequested = True Then
                        EncoderState.WorkFilePath = ""
                        FileClose(inputFile)
                        _dataStream.Close()
                        _dataStream.Dispose()
                        My.Forms.MDIParent1.PrBar.Visible = False
                        EncoderState.LoadSucceeded = False
                        My.Forms.MDIParent1.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' The channel pass ends once a record's sample block would run past the end of
                    ' the file. Example: with ChannelCount = 512, a block starting at 99000 ends
                    ' at 100023, beyond a 100000-byte file.
                    If position + ChannelCount * 2 - 1 > LOF(inputFile) Then Exit For
                    position = EncoderState.Long04 + (ChannelCount * 2 + 40) * scanIndex

                    ' Read the channel number stored with the scan.
                    If FileVersion2 >= 6 Then
                        ' The channel byte sits 17 bytes before the samples from version 6 on, and
                        ' 12 bytes before in older files.
                        timePosition = position - 17
                    Else
                        timePosition = position - 12
                    End If
                    FileGet(inputFile, channelByte, timePosition)
                    ' Records of other channels are skipped without writing anything, so each
                    ' channel's file holds only its own traces.
                    If channelByte <> channelIndex Then Continue For
                    scanCount = scanCount + 1
                    If AppSettings3.IsReady = True Then  ' add data to the position arrays
                        trackIndex = trackIndex + 1
                        previousIndex = trackIndex - 1
                        ' Read Latitude and load into array

                        If FileVersion2 < 5 Then timePosition = position - 11
                        ' Latitude is read as an 8-byte Double at an offset chosen by the file
                        ' version.
                        If FileVersion2 < 6 And FileVersion2 >= 5 Then timePosition = position - 6
                        If FileVersion2 >= 6 Then timePosition = position - 10
                        FileGet(inputFile, fieldValue, timePosition)

                        ' Version 5.9 files skip the range and jump checks and go straight to the
                        ' degrees-and-minutes conversion.
                        If FileVersion2 = 5.9F Then GoTo ConvertLatitude

                        ' Trap for bad latitudes
                        If fieldValue > 20000 Or fieldValue < -2000 Then
                            ' An out-of-range latitude turns position handling off for the rest of
                            ' the run. This record and every later one, in this channel and the
                            ' following ones, then get four zero Singles instead of position data.
                            AppSettings3.IsReady = False
                            GoTo ReadSamples
                        End If
                        ' Trap and repair jumps
                        If previousIndex >= 1 Then
                            ' A reading counts as a jump when its magnitude differs from the
                            ' previous trace's by more than a quarter of the previous magnitude.
                            ' Example: after 4530.0, a reading of 5800 differs by 1270, which is
                            ' more than 1132.5, so 4530.0 is kept. The first trace of a channel is
                            ' not checked, because previousIndex is 0 there.
                            If Math.Abs(Math.Abs(fieldValue) - Math.Abs(AppSettings3.PowerValues(previousIndex))) > Math.Abs(AppSettings3.PowerValues(previousIndex)) / 4 Then
                                fieldValue = AppSettings3.PowerValues(previousIndex)
                            End If
                            ' replace 0's with last value
                            If fieldValue = 0 Then fieldValue = AppSettings3.PowerValues(previousIndex)
                        End If
                        AppSettings3.PowerValues(trackIndex) = fieldValue

ConvertLatitude:
                        ' Convert a ddmm.mmmm latitude to decimal degrees.
                        If FileVersion2 >= 5.9F And FileVersion2 < 7 Then
                            ' ddmm.mmmm becomes degrees plus minutes over 60. Example: 4530.5
                            ' gives degrees = Floor(45.305) = 45, then 45 + 30.5 / 60 ≈ 45.5083,
                            ' which passes through Format before it is stored. For versions from
                            ' 5.9 up to 7 this overwrites the value stored after the jump check.
                            rawValue = System.Convert.ToDouble(fieldValue)
                            degrees = Math.Floor(rawValue / 100)
                            decimalDegrees = degrees + (rawValue - degrees * 100) / 60
                            AppSettings3.PowerValues(trackIndex) = Format(decimalDegrees, StringTable.DecodeString(22077))
                        End If
                        ' From version 7 on, latitude is stored exactly as read.
                        If FileVersion2 >= 7 Then
                            AppSettings3.PowerValues(trackIndex) = fieldValue
                        End If

                        ' Read Longitude and load into array
                        If FileVersion2 < 5 Then fieldPosition = position - 20
                        ' Longitude has no range check. Only the jump repair and zero repair apply
                        ' to it.
                        If FileVersion2 < 6 And FileVersion2 >= 5 Then fieldPosition = position - 24
                        If FileVersion2 >= 6 Then fieldPosition = position - 26
                        FileGet(inputFile, fieldValue, fieldPosition)

                        ' Latitude and longitude are returned as DDMM.MMM
                        If FileVersion2 = 5.9F Then GoTo ConvertLongitude

                        ' Trap and repair jumps
                        If previousIndex >= 1 Then
                            If Math.Abs(Math.Abs(fieldValue) - Math.Abs(AppSettings3.PowerSamples(previousIndex))) > Math.Abs(AppSettings3.PowerSamples(previousIndex)) / 4 Then
                                fieldValue = AppSettings3.PowerSamples(previousIndex)
                            End If
                            ' replace 0's with last value
                            If fieldValue = 0 Then fieldValue = AppSettings3.PowerSamples(previousIndex)
                        End If
                        AppSettings3.PowerSamples(trackIndex) = fieldValue

                        ' ddmm.mmmmmm format conversion to decimal degrees
ConvertLongitude:
                        ' Unlike the latitude step, this conversion also runs for version 7 and
                        ' later. The next check then stores the raw value again, so only versions
                        ' from 5.9 up to 7 keep a converted longitude.
                        If FileVersion2 >= 5.9F Then
                            rawValue = System.Convert.ToDouble(fieldValue)
                            degrees = Math.Floor(rawValue / 100)
                            decimalDegrees = degrees + (rawValue - degrees * 100) / 60
                            AppSettings3.PowerSamples(trackIndex) = Format(decimalDegrees, StringTable.DecodeString(22077))
                        End If
                        If FileVersion2 >= 7 Then
                            AppSettings3.PowerSamples(trackIndex) = fieldValue
                        End If

                        ' Read Time stamp and load into array
                        If FileVersion2 < 5 Then fieldPosition = position - 22
                        ' The time stamp comes from a version-dependent offset and is stored
                        ' unchanged. Gain and Bias track the largest and smallest time read during
                        ' the run, starting from whatever values they held before.
                        If FileVersion2 < 6 And FileVersion2 >= 5 Then fieldPosition = position - 11
                        If FileVersion2 >= 6 Then fieldPosition = position - 16
                        FileGet(inputFile, fieldValue, fieldPosition)
                        AppSettings3.ScratchValues(trackIndex) = fieldValue
                        If fieldValue >= AppSettings3.Gain Then AppSettings3.Gain = fieldValue
                        If fieldValue < AppSettings3.Bias Then AppSettings3.Bias = fieldValue
                        ' End Trap and repair
                    End If
ReadSamples:
                    ' Read the samples of the scan.
                    FileGet(inputFile, RawShortSamples, position)
                    ' The first PeakLevels - 9 samples are written as 4-byte Singles in the
                    ' machine's byte order. The last nine slots are then filled with copies of
                    ' sample PeakLevels - 10. Example: with 512 samples, samples 0 to 502 are
                    ' written and sample 502 is repeated nine times, giving 512 values.
                    For sampleIndex = 0 To PeakLevels(channelIndex) - 10
                        sampleValue = RawShortSamples(sampleIndex)
                        ByteBuffer = BitConverter.GetBytes(sampleValue)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                    Next
                    For sampleIndex = PeakLevels(channelIndex) - 9 To PeakLevels(channelIndex) - 1
                        sampleValue = RawShortSamples(PeakLevels(channelIndex) - 10)
                        ByteBuffer = BitConverter.GetBytes(sampleValue)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                    Next
                    ' write latitude, longitude, time and depth after the samples

                    If AppSettings3.IsReady = True Then
                        ' Both branches write four trailing Singles, so every trace is (PeakLevels
                        ' + 4) * 4 bytes long, and the marker positions below rely on that.
                        ' Latitude, longitude and time are narrowed from Double to Single here.
                        sampleValue = CSng(AppSettings3.PowerValues(trackIndex)) 'Latitude
                        ByteBuffer = BitConverter.GetBytes(sampleValue)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                        sampleValue = CSng(AppSettings3.PowerSamples(trackIndex)) 'Longitude
                        ByteBuffer = BitConverter.GetBytes(sampleValue)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                        sampleValue = CSng(AppSettings3.ScratchValues(trackIndex)) 'Time
                        ByteBuffer = BitConverter.GetBytes(sampleValue)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                        sampleValue = 0 ' the depth (zero)
                        ByteBuffer = BitConverter.GetBytes(sampleValue)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                    Else
                        For sampleIndex = 0 To 3
                            sampleValue = 0
                            ByteBuffer = BitConverter.GetBytes(sampleValue)
                            For ByteCounter = 0 To 3
                                _dataStream.WriteByte(ByteBuffer(ByteCounter))
                            Next
                        Next
                    End If
                Next

                ' end of the actual data reading and writing (looping through scans) for one channel

                _dataStream.Close()

                ' The stream has been closed, so the same file can be reopened through a file
                ' number and extended.
                Dim writePosition As Long
                AppState.IsLoaded = False

                outputFile = FreeFile()
                FileOpen(outputFile, EncoderState.WorkFilePath, OpenMode.Binary)
                EncoderState.LoadedFileLength = LOF(outputFile)
                ' The latitude array is appended after the traces, one 8-byte Double per entry,
                ' with each entry placed 9 bytes after the one before. Example: a 10320-byte trace
                ' file gets entries at bytes 10321, 10330, 10339 and so on.
                writePosition = EncoderState.LoadedFileLength + 1
                Dim latIndex As Integer
                For latIndex = 0 To AppSettings3.PowerValues.Length - 1
                    FilePut(outputFile, AppSettings3.PowerValues(latIndex), writePosition)
                    writePosition = writePosition + 9
                Next
                EncoderState.LoadedFileLength = LOF(outputFile)
                ' LoadedFileLength and TraceFileLength hold the length including the appended position data.
                EncoderState.TraceFileLength = EncoderState.LoadedFileLength
                FileClose(outputFile)

                Dim markerFile As Integer = FreeFile()
                ' Per-channel values from the parallel arrays are copied into EncoderState and
                ' SampleFileConverter, so they describe this channel's file for the viewer or
                ' export step that follows.
                EncoderState.TotalTraceCount = scanCount
                EncoderState.SampleCount = PeakLevels(channelIndex)
                EncoderState.TimeRangeNs = GainValues(channelIndex)
                EncoderState.Long11 = CLng(OffsetsD(channelIndex))
                EncoderState.Long10 = CLng(OffsetsC(channelIndex))
                EncoderState.Factor11 = Flags2(channelIndex)
                SampleFileConverter.TraceCount = _indexH(channelIndex)
                ' TraceValues gets seven slots, and indexes 0 to 5 are filled here.
                ReDim SampleFileConverter.TraceValues(6)
                SampleFileConverter.TraceValues(0) = Gains(channelIndex)
                SampleFileConverter.TraceValues(1) = Biases(channelIndex)
                SampleFileConverter.TraceValues(2) = Maximums(channelIndex)
                SampleFileConverter.TraceValues(3) = Curves(channelIndex)
                SampleFileConverter.TraceValues(4) = Biases2(channelIndex)
                SampleFileConverter.TraceValues(5) = Decays(channelIndex)
                EncoderState.Int09 = Categories(channelIndex)
                ' MarkerCount becomes the total number of start and end markers.
                EncoderState.MarkerCount = PlotSettings.StartTicks + PlotSettings.LastDrawTicks
                EncoderState.Factor14 = BaseLevels(channelIndex)
                ' Markers are written straight into the trace data. Each listed trace has its
                ' first sample replaced by +32767 for LastDrawTicks entries and by -32767 for
                ' StartTicks entries.
                EncoderState.AmplitudeMax = 32767
                FileOpen(markerFile, EncoderState.WorkFilePath, OpenMode.Binary)
                Dim markerValue As Single = 0
                markerValue = EncoderState.AmplitudeMax
                If PlotSettings.LastDrawTicks > 0 Then
                    For scanIndex = 0 To PlotSettings.LastDrawTicks - 1
                        ' Trace numbers are 0-based, and each trace takes (PeakLevels + 4) * 4
                        ' bytes. Example: with 512 samples, trace 10 starts at 10 * 516 * 4 + 1 =
                        ' 20641.
                        position = BlockFlags(scanIndex) * (PeakLevels(channelIndex) + 4) * 4 + 1
                        FilePut(markerFile, markerValue, position)
                    Next
                End If

                markerValue = EncoderState.AmplitudeMax * -1
                If PlotSettings.StartTicks > 0 Then
                    For scanIndex = 0 To PlotSettings.StartTicks - 1
                        position = ItemIds(scanIndex) * (PeakLevels(channelIndex) + 4) * 4 + 1
                        FilePut(markerFile, markerValue, position)
                    Next
                End If
                FileClose(markerFile)

                Dim baseName As Object

                ' In export mode the channel's file goes to the export dialog instead of a window.
                If AppState.IsReady = True Then
                    baseName = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
                    ' CallByName calls a member, named by a string, on the file name with one
                    ' argument. When that call returns true, every occurrence of the argument
                    ' string is removed from the name.
                    If CBool(CallByName(baseName, StringTable.DecodeString(66783), CallType.Get, StringTable.DecodeString(11735))) Then
                        Dim trimmedName As String : trimmedName = Replace(baseName, StringTable.DecodeString(11735), "")
                        baseName = trimmedName
                    End If
                    Dim channelText As String = CStr(channelIndex + 1)
                    ' When IsDirty is false, only channels whose 1-based number appears in
                    ' ProjectFiles are exported. When it is true, every channel is exported. Both
                    ' paths build the same message from the channel's ExportFiles entry, the
                    ' trimmed base name and the channel number.
                    If AppState.IsDirty = False Then
                        If AppState.ProjectFiles.Contains(channelText) Then
                            AppState.LastMessage = AppState.ExportFiles(channelIndex) & StringTable.DecodeString(11907) & baseName & StringTable.DecodeString(66800) & StringTable.DecodeString(66809) & channelText & StringTable.DecodeString(11735)
                            ' Label1 receives this channel's work file path before CreateFileGSF
                            ' is called, while WorkFilePath still refers to this channel.
                            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
                            My.Forms.dlgBath.CreateFileGSF()
                        End If
                    End If
                    If AppState.IsDirty = True Then
                        AppState.LastMessage = AppState.ExportFiles(channelIndex) & StringTable.DecodeString(11907) & baseName & StringTable.DecodeString(66800) & StringTable.DecodeString(66809) & channelText & StringTable.DecodeString(11735)
                        My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
                        My.Forms.dlgBath.CreateFileGSF()
                    End If
                End If

                If AppState.IsReady = False Then
                    If EncoderState.FileChannelCount > 1 Then
                        ' create a new window for this channel
                        EncoderState.LastOpenedChildForm = New PelmeLin.MainForm
                        EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
                        EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
                        EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(4849) & CStr(channelIndex + 1) & StringTable.DecodeString(66762)
                        EncoderState.LastOpenedChildForm.Show()
                        EncoderState.LastOpenedChildForm.Refresh()
                    End If
                End If
            Next
            ' This line is reached after all channels, or after a stop has left the channel loop.
            ' In the stop case the input file was already closed inside the loop.
            FileClose(inputFile)

            If AppState.IsReady = False Then
                If EncoderState.FileChannelCount > 1 Then
                    EncoderState.OpenedFileName = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
                    ' Only files with several channels, outside export mode, are added to the
                    ' recent file list here.
                    My.Forms.MDIParent1.AddToRecentFiles()
                End If
            End If
            My.Forms.MDIParent1.PrBar.Visible = False
            My.Forms.MDIParent1.PrBar.Visible = False
        End If

    End Sub

End Module
End Namespace
