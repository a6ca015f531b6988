Namespace App
Module DataConverter

    Public _spareValueOne, _spareValueTwo, _spareValueThree, _spareValueFour As Integer
    Public _spareShort As Short
    Public _spareValueFive As Integer
    Dim _markerFileNumber As Integer
    Private _outputStream As System.IO.FileStream
    Dim _byteIndex As Long
    Private _floatBytes As Byte()
    Dim _reservedShort As Short
    ''' <summary>
    ''' _tableOffset is set by LoadHeader from the header and read again by ConvertTraces, both to
    ''' bound the trace area and to find the text table, so LoadHeader must run first.
    ''' </summary>
    Dim _sourceFileNumber, _tableOffset As Integer
    Public _isBusy As Boolean = False
    Dim _fileNumber As Integer = FreeFile()

    ''' <summary>
    ''' Reads the fixed-position header of the input file into EncoderState, BinaryDataLoader,
    ''' SampleFileConverter, AppSettings3 and Globals, then runs ScanMarkers (only when the header
    ''' reports markers) and ConvertTraces, which depend on every value set here. FileGet positions
    ''' are 1-based byte offsets.
    ''' </summary>
    Public Sub LoadHeader()

        Dim sourcePath, header As String
        sourcePath = EncoderState.InputFilePath

        ' Trace records start at byte 1500, and each record is SampleCount * 2 + 40 bytes long;
        ' ScanMarkers and ConvertTraces use the same constants.
        EncoderState.Long04 = 1500
        Dim headerLength As New Integer
        headerLength = 4

        header = Space(headerLength)
        Dim traceValue As Single
        Dim byteValue As Byte
        Dim commentText As String = Space(250)
        Dim fileNumber = FreeFile()

        FileOpen(fileNumber, sourcePath, OpenMode.Binary, OpenAccess.Read)
        ' The first four bytes must match the expected signature; otherwise a message is shown and
        ' the method returns before any conversion runs.
        FileGet(fileNumber, header, 1)
        If header <> StringTable.DecodeString(21768) Then
            Dim answer As MsgBoxResult = MsgBox(StringTable.DecodeString(21777))
            FileClose(fileNumber)
            Exit Sub
        End If

        EncoderState.LoadedFileLength = LOF(fileNumber)

        EncoderState.FileChannelCount = 1
        EncoderState.SampleBitDepth = 16

        FileGet(fileNumber, BinaryDataLoader.Tolerance, 5)

        header = Space(20) : FileGet(fileNumber, header, 9)
        EncoderState.Text19 = header
        Dim shortValue As Short
        FileGet(fileNumber, shortValue, 30)
        BinaryDataLoader.Bank = shortValue
        EncoderState.SampleCount = shortValue
        ' Values below 6 are rejected because ConvertTraces reads RawShortSamples(SampleCount -
        ' 6), which would be a negative index.
        If EncoderState.SampleCount < 6 Then
            Dim answer As MsgBoxResult = MsgBox(StringTable.DecodeString(21777))
            FileClose(fileNumber)
            Exit Sub
        End If
        FileGet(fileNumber, shortValue, 32)
        EncoderState.ScansPerMeter = shortValue
        FileGet(fileNumber, shortValue, 34)
        EncoderState.Long07 = shortValue

        Dim singleValue As Single

        FileGet(fileNumber, singleValue, 36)
        EncoderState.TimeRangeNs = singleValue
        FileGet(fileNumber, singleValue, 40)
        BinaryDataLoader.GainRight = singleValue
        EncoderState.Factor14 = BinaryDataLoader.GainRight


        FileGet(fileNumber, singleValue, 48)
        BinaryDataLoader.TimeOffset = singleValue
        EncoderState.Factor08 = BinaryDataLoader.TimeOffset

        FileGet(fileNumber, singleValue, 44)
        BinaryDataLoader.MinLevel = singleValue
        EncoderState.Long11 = singleValue

        FileGet(fileNumber, singleValue, 52)
        BinaryDataLoader.MaxLevel = singleValue
        EncoderState.Long10 = singleValue


        FileGet(fileNumber, shortValue, 56)
        BinaryDataLoader.RecordType = shortValue
        EncoderState.Factor11 = shortValue

        ' This byte is both a display mode and the number of per-trace values that follow;
        ' TraceValues is filled from index 1, so element 0 stays zero.
        FileGet(fileNumber, byteValue, 58)

        BinaryDataLoader.DisplayMode = byteValue
        SampleFileConverter.TraceCount = byteValue

        Dim traceCount As Short
        traceCount = byteValue
        If traceCount > 0 Then
            ReDim SampleFileConverter.TraceValues(traceCount)
            ReDim SampleFileConverter.TraceValues(SampleFileConverter.TraceCount)
            FileGet(fileNumber, traceValue, 60)
            SampleFileConverter.TraceValues(1) = traceValue
            If traceCount >= 2 Then
                FileGet(fileNumber, traceValue, 64)
                If SampleFileConverter.TraceCount > 0 Then
                    SampleFileConverter.TraceValues(2) = traceValue
                End If
                If byteValue > 2 Then
                    For index = 3 To byteValue
                        Dim position As Short
                        ' Values after the second are 5 bytes apart starting at byte 81, e.g.
                        ' index 3 reads byte 81 and index 4 reads byte 86.
                        position = 81 + 5 * (index - 3)
                        FileGet(fileNumber, traceValue, position)
                        SampleFileConverter.TraceValues(index) = traceValue
                    Next
                End If
            End If
        End If

        FileGet(fileNumber, BinaryDataLoader.Stride, 69)
        EncoderState.Int09 = BinaryDataLoader.Stride
        FileGet(fileNumber, BinaryDataLoader.RecordCount2, 71)
        EncoderState.MarkerCount = BinaryDataLoader.RecordCount2

        Dim scaleValue As Single
        FileGet(fileNumber, scaleValue, 352)
        EncoderState.Factor10 = scaleValue

        FileGet(fileNumber, byteValue, 356)
        ' Codes 0, 1, 2, 10 and 11 each pick a waveform name; any other code leaves WaveformName
        ' unchanged but is still stored in ByteCode01.
        FileGet(fileNumber, byteValue, 76)

        If byteValue = 0 Then BinaryDataLoader.WaveformName = StringTable.DecodeString(21941)
        If byteValue = 1 Then BinaryDataLoader.WaveformName = StringTable.DecodeString(21966)
        If byteValue = 2 Then BinaryDataLoader.WaveformName = StringTable.DecodeString(21987)
        If byteValue = 10 Then BinaryDataLoader.WaveformName = StringTable.DecodeString(22008)
        If byteValue = 11 Then BinaryDataLoader.WaveformName = StringTable.DecodeString(22035)
        EncoderState.ByteCode01 = byteValue

        FileGet(fileNumber, byteValue, 78)
        AppSettings3.IsReady = False
        ' Only a byte value of 1 turns on the extra per-trace values that ConvertTraces reads from
        ' each record prefix and appends to each output record.
        If byteValue = 1 Then AppSettings3.IsReady = True
        FileGet(fileNumber, Globals.ReadStatus, 530)
        FileGet(fileNumber, Globals.ColumnCount, 534)
        FileGet(fileNumber, _tableOffset, 519)

        ' The trace area ends at the table offset when it lies between the data start and the end
        ' of file, otherwise at the end of file. For example, SampleCount 512 gives 1064-byte
        ' records, so a 12140-byte file without a table holds (12140 - 1500) / 1064 = 10 traces.
        If _tableOffset >= EncoderState.Long04 AndAlso _tableOffset <= EncoderState.LoadedFileLength Then
            EncoderState.TotalTraceCount = ((_tableOffset - EncoderState.Long04) / (EncoderState.SampleCount * 2 + 40))
        Else
            EncoderState.TotalTraceCount = ((EncoderState.LoadedFileLength - EncoderState.Long04) / (EncoderState.SampleCount * 2 + 40))
        End If
        ' These arrays have upper bound TotalTraceCount, so ConvertTraces can index them directly
        ' by trace number.
        ReDim AppSettings3.PowerValues(EncoderState.TotalTraceCount)
        ReDim AppSettings3.PowerSamples(EncoderState.TotalTraceCount)
        ReDim AppSettings3.ScratchValues(EncoderState.TotalTraceCount)
        EncoderState.AmplitudeMax = Short.MaxValue
        EncoderState.Factor07 = Short.MaxValue + 1
        EncoderState.Int08 = 2

        FileGet(fileNumber, byteValue, 359)
        ' A length from 1 to 250 reads that many characters starting at byte 101; any other length
        ' leaves commentText as 250 spaces, and that text still replaces the text box contents.
        If byteValue > 0 And byteValue <= 250 Then
            commentText = Space(byteValue)
            FileGet(fileNumber, commentText, 101)
        End If
        My.Forms.MDIParent1.TextBox1.Text = commentText

        Dim sampleUpper As Integer = EncoderState.SampleCount - 5

        ' The buffer has SampleCount - 4 elements (indexes 0 to SampleCount - 5), and
        ' ConvertTraces fills it with one FileGet per trace.
        ReDim BinaryDataLoader.RawShortSamples(sampleUpper)

        FileClose(fileNumber)

        ' ScanMarkers must run before ConvertTraces, because the trace indexes it collects are
        ' stamped into the work file at the end of ConvertTraces.
        If EncoderState.MarkerCount > 0 Then
            ScanMarkers()
        End If
        ConvertTraces()

    End Sub

    ''' <summary>
    ''' Rounds Bank down to a multiple of 4 for SampleCount, e.g. 514 becomes 512, while 512 is kept
    ''' as is.
    ''' </summary>
    Private Sub AlignSampleCount()
        If BinaryDataLoader.Bank / 4.0# = Fix(BinaryDataLoader.Bank / 4.0#) Then
            EncoderState.SampleCount = BinaryDataLoader.Bank
        End If
        If BinaryDataLoader.Bank / 4.0# <> Fix(BinaryDataLoader.Bank / 4.0#) Then
            Dim quarter As Short = Fix(BinaryDataLoader.Bank / 4.0#)
            EncoderState.SampleCount = quarter * 4
        End If
    End Sub

    ''' <summary>
    ''' Finds every trace whose marker word equals MarkerCodeA or MarkerCodeB and collects the trace
    ''' indexes in BlockFlags and ItemIds. LastDrawTicks and StartTicks are used as the counts of
    ''' those two arrays.
    ''' </summary>
    Private Sub ScanMarkers()

        ' With this in effect, a failed read or progress update moves on to the next statement
        ' instead of stopping the scan.
        On Error Resume Next
        Dim i, position As Long, marker As Short

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        Dim chan3 As Integer
        chan3 = FreeFile()
        FileOpen(chan3, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        ' Both arrays restart with one element and both counts restart at zero, so results from a
        ' previously loaded file do not carry over.
        ReDim BinaryDataLoader.BlockFlags(0)
        PlotSettings.LastDrawTicks = 0
        ReDim BinaryDataLoader.ItemIds(0)
        PlotSettings.StartTicks = 0

        ' 1st step
        For i = 0 To EncoderState.TotalTraceCount - 1

            System.Windows.Forms.Application.DoEvents()
            My.Forms.MDIParent1.PrBar.Value = i + 1
            ' 1460 is the data start minus 40, so the marker word is read from the start of the
            ' 40-byte prefix of trace i.
            position = 1460 + (EncoderState.SampleCount * 2 + 40) * i
            FileGet(chan3, marker, position)
            If marker = BinaryDataLoader.MarkerCodeA Then
                ' Each match grows the array by one with ReDim Preserve, so the list stays in
                ' trace order.
                ReDim Preserve BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks)
                BinaryDataLoader.BlockFlags(PlotSettings.LastDrawTicks) = i
                PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1
            End If
            If marker = BinaryDataLoader.MarkerCodeB Then
                ReDim Preserve BinaryDataLoader.ItemIds(PlotSettings.StartTicks)
                BinaryDataLoader.ItemIds(PlotSettings.StartTicks) = i
                PlotSettings.StartTicks = PlotSettings.StartTicks + 1
            End If

        Next i

        ' The header's marker count is replaced by the number actually found, and ConvertTraces
        ' shows that number.
        EncoderState.MarkerCount = PlotSettings.LastDrawTicks + PlotSettings.StartTicks

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(chan3)

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.MarkerCount
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

    End Sub

    ''' <summary>
    ''' Writes the byte 255 at the first byte of the work file; the channel number is kept in a
    ''' field so the Catch block can close it.
    ''' </summary>
    Private Sub WriteHeaderByte()

        Dim flagByte = CByte(255)

        Try

            _markerFileNumber = FreeFile() + 10

            FileOpen(_markerFileNumber, EncoderState.WorkFilePath, OpenMode.Binary)
            FilePut(_markerFileNumber, flagByte, 1)
            FileClose(_markerFileNumber)

        Catch ex As Exception
            FileClose(_markerFileNumber)
        End Try

    End Sub

    ''' <summary>
    ''' Converts every trace record of the input file into Single values in the work file,
    ''' optionally extracts a text table into the Documents folder, and then stamps zero or marker
    ''' values into the first slot of each output record. Each output record holds SampleCount + 4
    ''' Singles, i.e. (SampleCount + 4) * 4 bytes.
    ''' </summary>
    Private Sub ConvertTraces()

        Dim position, i As Long
        Dim sampleValue As Single
        Dim secondPosition, thirdPosition As Long

        ' Read and write errors are skipped silently from here on, so a failing trace does not
        ' stop the loop.
        On Error Resume Next
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        StatusMessages.StatusText = StringTable.DecodeString(16123)
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CType(EncoderState.TotalTraceCount, String)
        StatusMessages.StatusText = StringTable.DecodeString(22062)
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CType(EncoderState.MarkerCount, String)
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        _sourceFileNumber = FreeFile()
        FileOpen(_sourceFileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        Dim coun2 As Long
        coun2 = 0
        _outputStream = IO.File.OpenWrite(EncoderState.WorkFilePath)
        ' OpenWrite does not shorten an existing file, so truncating here keeps leftover bytes
        ' from an earlier, longer conversion out of the result.
        _outputStream.SetLength(0)

        Dim i3 As Long, Jj As Long
        Dim AMP As Double
        Dim fMinEx As Single
        fMinEx = EncoderState.AmplitudeMax
        If AppSettings3.IsReady Then BinaryDataLoader.InvertFactor = -1
        For i = 0 To EncoderState.TotalTraceCount - 1

            ' DoEvents lets the UI set StopRequested; when it is set the files are closed,
            ' WorkFilePath is cleared and LoadSucceeded is set to False before the table and
            ' marker steps run.
            System.Windows.Forms.Application.DoEvents()
            If EncoderState.StopRequested = True Then
                EncoderState.WorkFilePath = ""
                FileClose(_sourceFileNumber)
                _outputStream.Close()
                _outputStream.Dispose()
                My.Forms.MDIParent1.PrBar.Visible = False
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit Sub
            End If

            My.Forms.MDIParent1.PrBar.Value = i + 1
            ' position is the 1-based start of trace i's sample data, just after its 40-byte
            ' prefix.
            position = 1500 + (EncoderState.SampleCount * 2 + 40) * i
            If AppSettings3.IsReady Then
                coun2 = coun2 + 1
                ' coun2 starts at zero and is increased once per trace, so Jj equals i here.
                Jj = coun2 - 1
                i3 = position - 38
                ' Three Doubles are read from the prefix at 38, 30 and 22 bytes before the
                ' samples. A value that differs from the stored entry at Jj by more than a quarter
                ' of that entry's magnitude is replaced by it, e.g. a stored 100 and a read 130
                ' differ by 30 > 25, so 100 is used.
                FileGet(_sourceFileNumber, AMP, i3)
                If AppSettings3.PowerValues(Jj) > 0 Then
                    If Jj >= 1 Then
                        If Math.Abs(Math.Abs(AMP) - Math.Abs(AppSettings3.PowerValues(Jj))) > Math.Abs(AppSettings3.PowerValues(Jj)) / 4 Then AMP = AppSettings3.PowerValues(Jj)
                    End If
                End If

                AppSettings3.PowerValues(i) = Format$(AMP, StringTable.DecodeString(22077))
                secondPosition = position - 30
                FileGet(_sourceFileNumber, AMP, secondPosition)
                If AppSettings3.PowerSamples(Jj) > 0 Then
                    If Jj >= 1 Then
                        If Math.Abs(Math.Abs(AMP) - Math.Abs(AppSettings3.PowerSamples(Jj))) > Math.Abs(AppSettings3.PowerSamples(Jj)) / 4 Then AMP = AppSettings3.PowerSamples(Jj)
                    End If
                End If
                AppSettings3.PowerSamples(i) = AMP
                thirdPosition = position - 22

                FileGet(_sourceFileNumber, AMP, thirdPosition)
                AppSettings3.ScratchValues(i) = Format$(AMP, StringTable.DecodeString(22108))
                ' Gain and Bias keep the running maximum and minimum of the third value over all
                ' traces.
                If AppSettings3.Gain < AMP Then AppSettings3.Gain = CSng(AMP)
                If AppSettings3.Bias > AMP Then AppSettings3.Bias = AMP
            End If

            ' Passing False for ArrayIsDynamic makes FileGet read only the elements, with no array
            ' descriptor in front of them.
            FileGet(_sourceFileNumber, BinaryDataLoader.RawShortSamples, position, , False)

            sampleValue = 0
            ' The first slot of each output record is written as zero; the final stamping pass may
            ' later overwrite it with a marker value.
            _floatBytes = BitConverter.GetBytes(sampleValue)

            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_floatBytes(_byteIndex))
            Next

            ' Raw elements 1 to SampleCount - 5 are written as Singles; element 0 is not written.
            For Jj = 1 To EncoderState.SampleCount - 5
                sampleValue = BinaryDataLoader.RawShortSamples(Jj)
                _floatBytes = BitConverter.GetBytes(sampleValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next
            Next
            ' Four copies of element SampleCount - 6 pad the sample part to SampleCount values: 1
            ' + (SampleCount - 5) + 4.
            For Jj = EncoderState.SampleCount - 4 To EncoderState.SampleCount - 1
                position = EncoderState.SampleCount - 6
                sampleValue = BinaryDataLoader.RawShortSamples(position)
                _floatBytes = BitConverter.GetBytes(sampleValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next
            Next

            ' Four trailer Singles end every record: the three prefix values and a zero when the
            ' extra values are on, otherwise four zeros, so the record size stays the same either
            ' way.
            If AppSettings3.IsReady Then
                sampleValue = AppSettings3.PowerValues(i)
                _floatBytes = BitConverter.GetBytes(sampleValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next
                sampleValue = AppSettings3.PowerSamples(i)
                _floatBytes = BitConverter.GetBytes(sampleValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next
                sampleValue = CSng(AppSettings3.ScratchValues(i))
                _floatBytes = BitConverter.GetBytes(sampleValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next


                sampleValue = 0
                _floatBytes = BitConverter.GetBytes(sampleValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next
            Else

                For Jj = 0 To 3
                    sampleValue = CShort("0")
                    _floatBytes = BitConverter.GetBytes(sampleValue)
                    For _byteIndex = 0 To 3
                        _outputStream.WriteByte(_floatBytes(_byteIndex))
                    Next
                Next

            End If

        Next i '1st step

        Dim k2, k3 As Short
        Dim documentsPath, tableText As String

        ' A text table is extracted only when the header reports at least one row and at least two
        ' columns.
        If Globals.ReadStatus >= 1 Then
            k2 = Globals.ReadStatus - 1
            k3 = Globals.ColumnCount - 1
            If k3 > 0 And k2 >= 0 Then
                documentsPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                Globals.FileName = documentsPath & StringTable.DecodeString(22125)
                ' Deleting and re-creating the file leaves it empty, so the append-mode writer
                ' below starts from the beginning.
                If Not IO.File.Exists(Globals.FileName) Then
                    IO.File.Create(Globals.FileName).Dispose()
                Else
                    IO.File.Delete(Globals.FileName)
                    IO.File.Create(Globals.FileName).Dispose()
                End If
                position = _tableOffset - 1
                Dim tableLength As Integer = LOF(_sourceFileNumber) - _tableOffset
                tableText = Space(tableLength)
                FileGet(_sourceFileNumber, tableText, position, False)
                ReDim Globals.Grid(k2, k3)
                Globals.IsInitialized = True
                Dim writer As New IO.StreamWriter(Globals.FileName, True)
                Dim TMP3 As String
                TMP3 = Nothing
                TMP3 = Nothing
                Dim Kl22, Kl52 As Long
                Kl22 = Len(tableText) - 1
                For Jj = 0 To Kl22
                    ' At each delimiter character, text is collected from two characters later up
                    ' to the next terminator character or the end of the text, and written as one
                    ' line. Jj then skips ahead by ColumnCount in addition to the loop's own step.
                    If tableText.Substring(Jj, 1) = StringTable.DecodeString(15330) Then
                        TMP3 = ""
                        Kl52 = Jj + 2
                        For i = Kl52 To Len(tableText) - 1
                            TMP3 = TMP3 + tableText.Substring(i, 1)
                            If tableText.Substring(i, 1) = StringTable.DecodeString(22142) Or i = Len(tableText) - 1 Then
                                writer.WriteLine(TMP3)
                                TMP3 = Nothing

                                Jj += Globals.ColumnCount
                                Exit For
                            End If
                        Next i
                    End If
                Next Jj
                writer.Close()
            End If

        End If
        AppState.IsLoaded = True
        ' The input and output are closed before the work file is reopened through a file number
        ' for positioned writes.
        FileClose(_sourceFileNumber)
        _outputStream.Close()

        Dim chan4 As Integer
        chan4 = FreeFile()
        FileOpen(chan4, EncoderState.WorkFilePath, OpenMode.Binary)
        fMinEx = 0
        ' Stamps 0 into the first Single of every record except the last one.
        For i = 0 To EncoderState.TotalTraceCount - 2
            ' The first slot of record n starts at byte n * (SampleCount + 4) * 4 + 1, e.g. trace
            ' 3 with SampleCount 512 starts at 3 * 2064 + 1 = 6193.
            position = i * ((EncoderState.SampleCount + 4) * 4) + 1
            FilePut(chan4, fMinEx, position)
        Next i
        fMinEx = EncoderState.AmplitudeMax
        ' Marker stamps follow the zero pass so that they are not overwritten: MarkerCodeA traces
        ' get +32767 and MarkerCodeB traces get -32767.
        If PlotSettings.LastDrawTicks <> 0 Then
            For i = 0 To PlotSettings.LastDrawTicks - 1
                position = BinaryDataLoader.BlockFlags(i) * (EncoderState.SampleCount + 4) * 4 + 1
                FilePut(chan4, fMinEx, position)
            Next i
        End If
        fMinEx = EncoderState.AmplitudeMax * -1
        If PlotSettings.StartTicks <> 0 Then
            For i = 0 To PlotSettings.StartTicks - 1
                position = BinaryDataLoader.ItemIds(i) * (EncoderState.SampleCount + 4) * 4 + 1
                FilePut(chan4, fMinEx, position)
            Next i
        End If
        FileClose(chan4)

        My.Forms.MDIParent1.PrBar.Visible = False
        ' A stop request leaves LoadSucceeded unchanged here.
        If EncoderState.StopRequested = False Then EncoderState.LoadSucceeded = True
        Exit Sub

    End Sub

    Private Sub RefreshExportState()
    End Sub

End Module
End Namespace
