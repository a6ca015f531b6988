Namespace App
Partial Module BinaryDataLoader



    ''' <summary>
    ''' Reads a binary track file header at fixed 1-based byte positions into EncoderState, module
    ''' fields and per-channel arrays, then calls ConvertTrackFile. LoadDataFile also loads the two
    ''' marker index lists, ItemIds counted by PlotSettings.StartTicks and BlockFlags counted by
    ''' PlotSettings.LastDrawTicks, and only when their counts and offsets fit inside the file.
    ''' ScanRecords rebuilds the same two lists by reading a marker short in every trace record, and
    ''' ExportTrackFile uses these lists to mark traces. ComputeBlockSize rounds Bank down to a
    ''' multiple of 4 into EncoderState.SampleCount, so Bank must be set before it is called.
    ''' </summary>
    Private Sub LoadDataFile()
        Dim channel As Integer
        Dim fileNum As Integer = FreeFile()
        Dim fileName As String = EncoderState.InputFilePath
        FileOpen(fileNum, fileName, OpenMode.Binary, OpenAccess.Read)
        EncoderState.SampleBitDepth = 16
        Dim singleValue As Single
        FileGet(fileNum, singleValue, 6)
        FileVersion2 = singleValue
        Dim shortValue As Short
        Dim byteValue As Byte
        FileGet(fileNum, byteValue, 10)
        Dim value10Text As String = byteValue.ToString()
        FileGet(fileNum, byteValue, 11)
        Dim value11Text As String = byteValue.ToString()
        FileGet(fileNum, shortValue, 12)
        Dim value12Text As String = shortValue.ToString()
        FileGet(fileNum, byteValue, 14)
        Dim value14Text As String = byteValue.ToString()
        FileGet(fileNum, byteValue, 15)
        Dim value15Text As String = byteValue.ToString()
        ' Byte 10 goes to the day, byte 11 to the month and the short at 12–13 to the year, so
        ' Text19 is built in day, month, year order.
        EncoderState.RecordedMonth = value11Text
        EncoderState.CreationYear = CShort(value12Text)
        EncoderState.RecordedDay = value10Text
        EncoderState.RecordedHour = value14Text
        EncoderState.RecordedMinute = value15Text
        EncoderState.Text19 = value10Text & StringTable.DecodeString(6501) & value11Text & StringTable.DecodeString(6501) & value12Text & StringTable.DecodeString(17908) & value14Text & StringTable.DecodeString(16000) & value15Text
        Dim fixedText As String = Space(5)
        ' FileGet fills a string for its current length, so Space(5) reads the five bytes at
        ' positions 16 to 20.
        FileGet(fileNum, fixedText, 16)
        Comment = fixedText
        FileGet(fileNum, byteValue, 25)
        EncoderState.FileChannelCount = byteValue
        ' When busy and locked, loading stops after the channel count is read, and
        ' ConvertTrackFile is not called.
        If AppState.IsBusy Then
            If AppState.IsLocked Then
                FileClose(fileNum)
                Exit Sub
            End If
        End If
        fixedText = Space(9)
        FileGet(fileNum, fixedText, 32)
        ProgramName = fixedText
        fixedText = Space(11)
        FileGet(fileNum, fixedText, 42)
        FileGet(fileNum, byteValue, 55)
        Depth = byteValue
        FileGet(fileNum, byteValue, 82)
        Flags = byteValue
        FileGet(fileNum, shortValue, 56)
        EncoderState.ScansPerMeter = shortValue
        FileGet(fileNum, byteValue, 344)
        CurrentFlag = byteValue
        ' The byte at 81 picks a value that doubles per step, from 3.125 for 0 to 200 for 6. Any
        ' other byte, or a version below 5.9, leaves FirstRecordValue as it was.
        If FileVersion2 >= 5.9F Then
            FileGet(fileNum, byteValue, 81)
            If byteValue = 0 Then FirstRecordValue = 3.125F
            If byteValue = 1 Then FirstRecordValue = 6.25F
            If byteValue = 2 Then FirstRecordValue = 12.5F
            If byteValue = 3 Then FirstRecordValue = 25.0F
            If byteValue = 4 Then FirstRecordValue = 50.0F
            If byteValue = 5 Then FirstRecordValue = 100.0F
            If byteValue = 6 Then FirstRecordValue = 200.0F
        End If
        Dim longValue As Long
        FileGet(fileNum, longValue, 345)
        RecordCount = longValue
        FileGet(fileNum, shortValue, 58)
        ' "/" gives a Double, which CLng rounds. With 1000 and 3 channels this gives 333, and with
        ' no channels it gives 0.
        EncoderState.Long07 = If(EncoderState.FileChannelCount > 0, CLng(shortValue / EncoderState.FileChannelCount), 0L)
        If EncoderState.FileChannelCount < 1 Then EncoderState.FileChannelCount = 0
        Dim intValue As Integer
        FileGet(fileNum, intValue, 69)
        Dim arrayOffset As Integer
        Dim commentText As String
        Dim channelBase, channelOffset, position As Integer
        Dim runningTotal As Long
        ' The list count must be positive and below the records per channel, and count + 1 entries
        ' of 8 bytes must fit in the file.
        If intValue < RecordCount / EncoderState.FileChannelCount And intValue > 0 AndAlso (CLng(intValue) + 1) * 8 <= LOF(fileNum) Then
            Dim itemCount As Integer = intValue
            FileGet(fileNum, intValue, 60)
            arrayOffset = intValue
            ' The list must end inside the file. With offset 1001 and count 9, 1000 + 80 must not
            ' exceed LOF. ItemIds gets count + 1 elements.
            If arrayOffset > 0 AndAlso CLng(arrayOffset) - 1 + (CLng(itemCount) + 1) * 8 <= LOF(fileNum) Then
                PlotSettings.StartTicks = itemCount
                ReDim ItemIds(CInt(PlotSettings.StartTicks))
                FileGet(fileNum, ItemIds, arrayOffset)
            Else
                PlotSettings.StartTicks = 0
            End If
        Else
            PlotSettings.StartTicks = 0
        End If
        FileGet(fileNum, intValue, 73)
        PlotSettings.LastDrawTicks = intValue
        ' For BlockFlags the count is turned into a last index, so BlockFlags gets exactly
        ' LastDrawTicks elements.
        intValue = CInt(PlotSettings.LastDrawTicks - 1)
        If PlotSettings.LastDrawTicks > 0 AndAlso CLng(PlotSettings.LastDrawTicks) * 8 <= LOF(fileNum) Then
            Dim lastIndex As Integer = intValue
            FileGet(fileNum, intValue, 65)
            arrayOffset = intValue
            If arrayOffset > 0 AndAlso CLng(arrayOffset) - 1 + (CLng(lastIndex) + 1) * 8 <= LOF(fileNum) Then
                ReDim BlockFlags(lastIndex)
                FileGet(fileNum, BlockFlags, arrayOffset)
            Else
                PlotSettings.LastDrawTicks = 0
            End If
        Else
            PlotSettings.LastDrawTicks = 0
        End If
        ' Depth 10 keeps Long07 and zeroes ScansPerMeter. Any other depth zeroes Long07 instead.
        If Depth = 10 Then EncoderState.ScansPerMeter = 0
        If Not (Depth = 10) Then EncoderState.Long07 = 0
        ' Byte 82 is read again, so RecordMode and Flags end up with the same value.
        FileGet(fileNum, byteValue, 82)
        RecordMode = byteValue
        Flags = byteValue
        AppSettings3.IsReady = True
        EncoderState.ByteCode02 = 0
        FileGet(fileNum, singleValue, 87)
        EncoderState.Factor08 = singleValue
        FileGet(fileNum, byteValue, 54)
        ' Only lengths from 1 to 250 are read from position 91. Otherwise the text stays blank,
        ' padded to the length byte.
        commentText = Space(byteValue)
        If byteValue > 0 And byteValue <= 250 Then
            commentText = Space(byteValue)
            FileGet(fileNum, commentText, 91)
        End If
        My.Forms.MDIParent1.TextBox1.Text = commentText
        FileGet(fileNum, shortValue, 353)
        ' Long04 is the byte offset where trace records start, and both ExportTrackFile and
        ' LoadFile add the record stride to it.
        EncoderState.Long04 = shortValue
        channelBase = 362
        runningTotal = 0
        For channel = 0 To EncoderState.FileChannelCount - 1
            ' Each channel block is 57 bytes, starting at 363. Channel 2 starts at 477, and the
            ' reads below cover its first 50 bytes.
            channelOffset = channel * 57 + 1 + 362
            byteValue = CByte(channel + 1)
            position = channelOffset
            FileGet(fileNum, byteValue, position)
            position = position + 1
            FileGet(fileNum, singleValue, position)
            GainValues(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            BaseLevels(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            OffsetsD(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            OffsetsC(channel) = singleValue
            position = position + 4
            FileGet(fileNum, shortValue, position)
            Flags2(channel) = shortValue
            position = position + 2
            FileGet(fileNum, byteValue, position)
            _indexH(channel) = byteValue
            ' TraceCount is overwritten for each channel, so the last channel's byte is the one
            ' kept.
            SampleFileConverter.TraceCount = byteValue
            position = position + 1
            FileGet(fileNum, singleValue, position)
            Gains(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            Biases(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            Maximums(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            Curves(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            Biases2(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            Decays(channel) = singleValue
            position = position + 4
            FileGet(fileNum, singleValue, position)
            ScaleFactors(channel) = singleValue
            position = position + 4
            FileGet(fileNum, shortValue, position)
            Categories(channel) = shortValue
            position = position + 2
            FileGet(fileNum, byteValue, position)
            ChannelGroups(channel) = byteValue
            position = position + 1
            FileGet(fileNum, byteValue, position)
            ChannelTypes(channel) = byteValue
            position = position + 1
            FileGet(fileNum, shortValue, position)
            PeakLevels(channel) = shortValue
        Next
        ' ChannelCount becomes the largest PeakLevels value plus 10. With peaks 512 and 256 it is
        ' 522, and with no channels it is 10.
        ChannelCount = 0
        For channel = 0 To EncoderState.FileChannelCount - 1
            If PeakLevels(channel) > ChannelCount Then ChannelCount = PeakLevels(channel)
        Next
        ChannelCount = CShort(ChannelCount + 10)
        position = position + 2
        FileClose(fileNum)
        ConvertTrackFile()
    End Sub

    ''' <summary>
    ''' Bank is rounded down to a multiple of 4. With 522, 522 / 4 = 130.5, so SampleCount is 520.
    ''' Fix truncates toward zero.
    ''' </summary>
    Private Sub ComputeBlockSize()
        If Bank / 4 = Fix(Bank / 4) Then EncoderState.SampleCount = Bank
        If Not (Bank / 4 = Fix(Bank / 4)) Then
            Dim quarter As Short = CShort(Fix(Bank / 4))
            EncoderState.SampleCount = quarter * 4
        End If
    End Sub

    Private Sub ScanRecords()
        ' With On Error Resume Next, a failed FileGet leaves marker holding the previous record's
        ' value, and the loop carries on.
        On Error Resume Next
        Dim record, position As Long
        Dim marker As Short
        Dim counter As Long = 0
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        Dim fileNum As Integer = FreeFile()
        FileOpen(fileNum, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        ' Both lists are reset to one element with a count of zero, so matches are appended from
        ' index 0.
        ReDim BlockFlags(0)
        PlotSettings.LastDrawTicks = 0
        ReDim ItemIds(0)
        PlotSettings.StartTicks = 0
        For record = 0 To EncoderState.TotalTraceCount - 1
            Application.DoEvents()
            My.Forms.MDIParent1.PrBar.Value = CInt(record + 1)
            ' The marker short of each trace sits at 1460 plus the record stride. With SampleCount
            ' 512, record 2 reads position 1460 + 1064 * 2 = 3588.
            position = 1460 + (EncoderState.SampleCount * 2 + 40) * record
            FileGet(fileNum, marker, position)
            If marker = MarkerCodeA Then
                ' ReDim Preserve grows BlockFlags by one element per match, so it always holds
                ' exactly LastDrawTicks record indexes.
                ReDim Preserve BlockFlags(CInt(PlotSettings.LastDrawTicks))
                BlockFlags(CInt(PlotSettings.LastDrawTicks)) = record
                PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1
            End If
            If marker = MarkerCodeB Then
                ReDim Preserve ItemIds(CInt(PlotSettings.StartTicks))
                ItemIds(CInt(PlotSettings.StartTicks)) = record
                PlotSettings.StartTicks = PlotSettings.StartTicks + 1
            End If
        Next
        ' MarkerCount is the total of both kinds of marker.
        EncoderState.MarkerCount = CInt(PlotSettings.StartTicks + PlotSettings.LastDrawTicks)
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(fileNum)
        ' The progress bar is reset to the marker range and left visible for the step that
        ' follows.
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.MarkerCount
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
    End Sub

End Module
End Namespace
