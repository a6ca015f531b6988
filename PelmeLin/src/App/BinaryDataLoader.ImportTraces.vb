' Converts a binary trace file into a temporary float file and loads its settings into
' EncoderState. After setting the status labels, it sizes and checks the input, then reads each
' fixed-size record at a computed offset into RecordValues. Each record is written to _dataStream
' as PeakLevels(0)+4 four-byte floats: samples, nine repeated copies of the last kept sample, and
' four trailer values. The finished temp file is reopened so that the traces listed in BlockFlags
' get a marker value. When Flag40 is set, a MainForm child window is opened afterwards.
Namespace App
Partial Module BinaryDataLoader
    Sub ImportDataFile()
        Dim FN As Integer
        Dim addr As Long
        Dim n As Long
        Dim o As Long
        Dim sample As Single
        Dim readPos As Long
        Dim syncByte As Byte
        Dim total As Long = 0.0R
        Dim padding As String = Nothing
        Dim calibrated As Boolean = False
        ' Each input record is this 128-byte header plus ChannelCount four-byte values; every
        ' offset calculation below uses that size.
        Dim headerBytes As Object = 128
        FileVersion2 = CurrentThreshold
        padding = Space(96)
        ' From here on, any runtime error is skipped and execution continues with the next
        ' statement.
        On Error Resume Next
        Dim syncOffset As Integer
        Dim documentsFolder As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Dim folderIndex As Long = 1
        StatusMessages.StatusText = StringTable.DecodeString(16123)
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(RecordCount)
        StatusMessages.StatusText = StringTable.DecodeString(22062)
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.MarkerCount)
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        'abre o arquivo
        FN = FreeFile()
        FileOpen(FN, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        addr = 1
        Dim tmpFile As Integer
        Dim position As Long
        Dim lastChannel As Integer
        Dim levelIndex As Short = 0
        Dim traceCount As Long = 0
        Dim startLine As Long = 1
        Dim lineTotal As Long = 0
        lastChannel = ChannelCount - 1
        Dim fileLength As Long = LOF(FN)
        If RecordCount = 0 Then
            ' When no count was given, it is estimated from the file size and rounded: with Long04
            ' = 1360, ChannelCount = 512 and a 218960-byte file, (218960 - 1360) / 2176 = 100
            ' records.
            RecordCount = CLng((fileLength - EncoderState.Long04) / (ChannelCount * 4 + headerBytes))
        End If
        ' An empty or too-short file ends the import before the temp file is created.
        If RecordCount <= 0 Then
            MsgBox(My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(66600), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
            EncoderState.LoadSucceeded = False
            Exit Sub
        End If
        If EncoderState.Flag40 Then
            ' Flag40 imports need more than five entries in Factors08; otherwise the load is
            ' marked as failed.
            If EncoderState.Factors08.Length <= 5 Then
                MsgBox(My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(66667), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
                EncoderState.LoadSucceeded = False
                Exit Sub
            End If
        End If
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = CInt(CDbl(RecordCount) / CDbl(EncoderState.FileChannelCount))
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        ' Records are read from byte 1360 onward. The estimate above used the Long04 value that
        ' was current on entry.
        EncoderState.Long04 = 1360
        Dim fileSize As Integer = CInt(LOF(FN))
        EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
        ' The converted traces are written to a new temp file whose path stays in WorkFilePath for
        ' the later reopen and for the rest of the program.
        _dataStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)
        startLine = 1
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = CInt(RecordCount + 1)
        My.Forms.MDIParent1.PrBar.Value = 1
        Bank = PeakLevels(levelIndex)
        Call ComputeBlockSize()
        ' ComputeBlockSize runs with Bank holding the previous level-0 sample count. Afterwards
        ' PeakLevels(0) holds SampleCount, which controls how many values each output trace gets.
        PeakLevels(levelIndex) = CShort(EncoderState.SampleCount)
        lineTotal = 0
        ' ReDim takes an upper bound, so this buffer holds SampleCount + 1 integers, and one FileGet
        ' reads a whole trace.
        ReDim RecordValues(CInt(EncoderState.SampleCount))
        Dim ratio As Single = 1 / 33

        Dim column As Object = 0
        Dim lastIndex As Object = -1
        Dim markIndex As Long = 0
        Dim normalizedPos As Single
        Dim outFile As Integer
        For n = 0 To RecordCount - 1
            ' DoEvents lets a cancel click set StopRequested and lets the progress bar repaint during the
            ' loop.
            Application.DoEvents()
            My.Forms.MDIParent1.PrBar.Value = n + 1
            'posição da leitura
            readPos = EncoderState.Long04 + ((ChannelCount * 4) + headerBytes) * n
            ' On cancel, both files are closed and WorkFilePath is cleared, so the partial temp file is
            ' not used as the result.
            If EncoderState.StopRequested Then
                EncoderState.WorkFilePath = ""
                FileClose(FN)
                _dataStream.Close()
                _dataStream.Dispose()
                My.Forms.MDIParent1.PrBar.Visible = False
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit Sub
            End If
            syncOffset = CInt(headerBytes - 2)
            ' The sync byte sits 126 bytes before readPos, inside the record's header.
            position = readPos - syncOffset
            FileGet(FN, syncByte, position)
            ' The loop stops at the first record whose full buffer would run past the end of the
            ' input, so a truncated last trace is dropped.
            If (readPos + (RecordValues.Length * 4) + 1) > fileSize Then
                Exit For
            End If
            If EncoderState.Flag40 Then
                If n > EncoderState.Ints03.Length Then
                    Exit For
                End If
                If EncoderState.Flag42 AndAlso (EncoderState.Ints03(CInt(n)) = 1 And EncoderState.Factors09(CInt(n)) > 0) Then
                    normalizedPos = EncoderState.Factors09(CInt(n)) / 1000 'normalizada
                ElseIf Not EncoderState.Flag42 AndAlso (EncoderState.Ints03(CInt(n)) = 0 And EncoderState.Factors09(CInt(n)) > 0) Then
                    normalizedPos = EncoderState.Factors09(CInt(n)) / 1000 'normalizada
                End If
            End If
            ' Only traces that pass the checks above are counted, and this count becomes
            ' TotalTraceCount.
            traceCount += 1
            position = readPos + 1
            ' RecordValues is filled as integers from the input. Each value is converted to Single
            ' before it is written.
            FileGet(FN, RecordValues, position)
            'separando cada coluna em um corpo GPR
            For o = 0 To PeakLevels(levelIndex) - 10
                'converte cada elemento pt bytes
                sample = RecordValues(o)
                If (sample > EncoderState.AmplitudeMax) Then EncoderState.AmplitudeMax = sample
                ByteBuffer = BitConverter.GetBytes(sample)
                ByteCounter = 0
                Do While ByteCounter <= 3
                    _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    ByteCounter += 1
                Loop
            Next o
            ' The last nine slots repeat sample P-10, so every trace still has exactly P samples.
            For o = PeakLevels(levelIndex) - 9 To PeakLevels(levelIndex) - 1
                'converte cada elemento pt bytes
                sample = RecordValues(PeakLevels(levelIndex) - 10)
                ByteBuffer = BitConverter.GetBytes(sample)
                ByteCounter = 0
                Do While ByteCounter <= 3
                    _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    ByteCounter += 1
                Loop
            Next o
            ' Four trailer floats finish each trace. They hold Factors09(0) when Flag40 is set and
            ' zeros otherwise, which makes an output trace (P + 4) * 4 bytes long.
            If EncoderState.Flag40 Then
                For o = 0 To 3
                    sample = EncoderState.Factors09(CInt(column))
                    ByteBuffer = BitConverter.GetBytes(sample)
                    ByteCounter = 0
                    Do While ByteCounter <= 3
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        ByteCounter += 1
                    Loop
                Next o
            Else
                For o = 0 To 3
                    sample = 0.0!
                    ByteBuffer = BitConverter.GetBytes(sample)
                    ByteCounter = 0
                    Do While ByteCounter <= 3
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        ByteCounter += 1
                    Loop
                Next o
            End If
        Next n
        ' The stream must be closed before the file is reopened through a file number, so that its
        ' length and contents are complete.
        _dataStream.Close()
        tmpFile = FreeFile()
        FileOpen(tmpFile, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
        ' LoadedFileLength is the temp file length in bytes.
        EncoderState.LoadedFileLength = LOF(tmpFile)
        EncoderState.TraceFileLength = EncoderState.LoadedFileLength
        FileClose(tmpFile)
        AppState.IsLoaded = False

        outFile = FreeFile()
        EncoderState.TotalTraceCount = CInt(traceCount)
        ' The level-0 entries of the per-level arrays become the active settings for the loaded
        ' data.
        EncoderState.SampleCount = PeakLevels(0)
        EncoderState.TimeRangeNs = GainValues(0)
        EncoderState.Long11 = CLng(OffsetsD(0))
        EncoderState.Long10 = CLng(OffsetsC(0))
        EncoderState.Factor11 = Flags2(0)
        SampleFileConverter.TraceCount = _indexH(0)
        EncoderState.Factor14 = BaseLevels(0)
        ' AmplitudeMax is fixed at 32767 here, replacing the maximum tracked in the loop. This is
        ' also the value written as the marker below.
        EncoderState.AmplitudeMax = 32767
        FirstRecordValue = Envelope(0)

        FileOpen(outFile, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

        Dim fillValue As Single = 0.0!
        fillValue = EncoderState.AmplitudeMax
        If PlotSettings.LastDrawTicks > 0 Then
            For n = 0 To PlotSettings.LastDrawTicks - 1
                ' Each listed trace index points to its first sample. With P = 512 and
                ' BlockFlags(n) = 3, the position is 3 * 516 * 4 + 1 = 6193.
                readPos = BlockFlags(n) * (PeakLevels(levelIndex) + 4) * 4 + 1
                FilePut(outFile, fillValue, readPos)
            Next n
        End If
        FileClose(outFile)
        ' Flag40 is cleared once the child window is shown, so a later import without that mode
        ' does not open another window.
        If EncoderState.Flag40 Then
            EncoderState.Flag41 = True
            EncoderState.LastOpenedChildForm = New PelmeLin.MainForm()
            EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
            EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
            EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            EncoderState.LastOpenedChildForm.Show()
            EncoderState.LastOpenedChildForm.Refresh()
            EncoderState.Flag40 = False
        End If
        ' The input file stays open until the end because the marker pass and the window setup run
        ' after the read loop.
        FileClose(FN)
        My.Forms.MDIParent1.PrBar.Visible = False
    End Sub
End Module
End Namespace
