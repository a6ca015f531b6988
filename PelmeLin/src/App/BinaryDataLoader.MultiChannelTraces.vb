' Splits a multi-channel binary recording into one temporary trace file per file channel, each
' holding fixed-size traces of 4-byte Single values. The input is read at a fixed stride from a
' header offset. On each pass a per-record channel byte decides which records belong to the
' current channel, and an Int16 code adds a record's trace index to one of two marker lists. After
' a channel's file is written, the first sample of each marker trace is overwritten with plus or
' minus AmplitudeMax. The channel's stored parameters are then copied into EncoderState and
' SampleFileConverter, and a MainForm child is opened when there is more than one channel.
' RecordCount, ChannelCount, FileChannelCount and the per-channel arrays are read from shared
' module state and must be filled before the call.
Option Strict Off
Option Explicit On
Imports System.IO
Namespace App
Partial Module BinaryDataLoader
	
	Public Sub ConvertDataFile()
        Dim j As Int32
        Dim i As Int64
        Dim L As Int64
        Dim p As Single
        Dim k As Int64
        Dim n As Int64
        Dim l_pos As Int64
        Dim Cur_Pos As Int64 = 0
        Dim L_scan As Byte
        Dim sampl_interval_m As Int16
        Dim str_ds_list As String = Nothing
        Dim b_ds_list As Boolean = False
        ' b_X is the count of per-record bytes that sit beside the ChannelCount * 4 sample bytes.
        ' It is 40 when CurrentThreshold is below 6.5 and 128 otherwise, and only the second
        ' branch sets AppSettings3.IsReady.
        Dim b_X As Object = 128
        FileVersion2 = CurrentThreshold
        If CurrentThreshold < 6.5 Then
            b_X = 40
        End If
        If CurrentThreshold >= 6.5 Then
            b_X = 128
            AppSettings3.IsReady = True
            str_ds_list = Space(96)
        End If


        ' From here any run-time error is skipped and execution resumes at the next statement, so
        ' a failed read or write leaves variables at their earlier values instead of stopping the
        ' conversion.
        On Error Resume Next

        Dim pos_shift As Int32
        Dim txt_file_stat As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        Dim byte_prog As Int64 = 1

        StatusMessages.StatusText = StringTable.DecodeString(16123)
        Call StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(RecordCount)
        StatusMessages.StatusText = StringTable.DecodeString(22062)
        Call StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.MarkerCount)
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        j = FreeFile()
        ' Handle j stays open across every channel pass and is closed after the loop or when a
        ' stop is requested inside the record loop.
        FileOpen(j, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        k = 1
        Dim iFR As Int32
        Dim rr As Double
        Dim last_kan As Int32
        Dim b_fl_rec As Int64 = 0
        Dim Str_len As Int64 = 1
        Dim c_arx As Int64 = 0
        last_kan = ChannelCount - 1
        ReDim RawShortSamples(last_kan)
        Dim c_arx_prev As Int32

        Dim size_trace_byte As Int16 = 27
        Dim FILE_LEN As Int64 = LOF(j)

        If RecordCount = 0 Then

            ' Without a stored count, records are counted from the file length. Example: a
            ' 1,000,000-byte file with Long04 at 1360, 256 channels and b_X 128 gives 998640 /
            ' 1152, about 866.9 records.
            RecordCount = (FILE_LEN - EncoderState.Long04) / (ChannelCount * 4 + b_X)


        End If

        ' A zero or negative count, such as from a file shorter than its header, shows an error
        ' and sets LoadSucceeded to False before any output is made.
        If RecordCount <= 0 Then


            MsgBox(My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(66600), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, StringTable.DecodeString(18968))
            EncoderState.LoadSucceeded = False
            Exit Sub
        End If

        If AppSettings3.IsReady = True Then

            InvertFactor = -1
            If b_X > 40 Then
                IsInvalid = False
                ReDim Spectrum(RecordCount)
                ReDim Latitudes(RecordCount)
                ReDim Longitudes(RecordCount)
                ReDim NoiseFloor(RecordCount)
                ReDim RawLines(RecordCount)
            End If
            ' These arrays are filled from index 1 upward by c_arx, one slot per kept record, so
            ' RecordCount + 1 slots cover the largest possible count.
            ReDim AppSettings3.PowerSamples(RecordCount)
            ReDim AppSettings3.PowerValues(RecordCount)
            ReDim AppSettings3.ScratchValues(RecordCount)
        End If
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = RecordCount / EncoderState.FileChannelCount
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        ' Long04 is set to 1360 only after the record count above was derived from its earlier
        ' value. Every record offset below uses this fixed value.
        EncoderState.Long04 = 1360
        Dim FILE_LENG As Int32 = LOF(j)

        ' Each pass rescans the whole input and produces its own temporary trace file.
        For iFRQ As Int16 = 0 To EncoderState.FileChannelCount - 1
            Application.DoEvents()
            ' A stop request here closes the files and leaves the channel loop, but the statements
            ' after the loop still run.
            If EncoderState.StopRequested = True Then
                EncoderState.WorkFilePath = ""
                FileClose(j)
                _dataStream.Close()
                _dataStream.Dispose()
                My.Forms.MDIParent1.PrBar.Visible = False
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            End If
            EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName()

            _dataStream = File.OpenWrite(EncoderState.WorkFilePath)

            Str_len = 1

            ' The bar is reset for each channel to count records rather than channels.
            My.Forms.MDIParent1.PrBar.Minimum = 0
            My.Forms.MDIParent1.PrBar.Maximum = RecordCount + 1
            My.Forms.MDIParent1.PrBar.Value = 1

            ' Bank passes the stored sample count in. The count after ComputeBlockSize is read
            ' back from SampleCount.
            Bank = PeakLevels(iFRQ)
            ComputeBlockSize()
            PeakLevels(iFRQ) = EncoderState.SampleCount
            b_fl_rec = 0
            c_arx = 0
            ' The marker counters restart for each channel so that BlockFlags and ItemIds index
            ' this channel's trace file. Only the first LastDrawTicks and StartTicks entries are
            ' used later.
            PlotSettings.LastDrawTicks = 0 : PlotSettings.StartTicks = 0
            ' The array gets SampleCount + 1 elements, and FileGet fills all of them in one read.
            ReDim RecordValues(EncoderState.SampleCount)

            For i = 0 To RecordCount - 1
                Application.DoEvents()
                My.Forms.MDIParent1.PrBar.Value = i + 1

                ' L is where the record's sample block begins, and its b_X header bytes lie just
                ' before it. Example: with a stride of 1152, record 2 gives L = 1360 + 2304 =
                ' 3664, and the channel byte is read at position 3664 - 127 = 3537.
                L = EncoderState.Long04 + (ChannelCount * 4 + b_X) * i

                Application.DoEvents()
                If EncoderState.StopRequested = True Then
                    EncoderState.WorkFilePath = ""
                    FileClose(j)
                    _dataStream.Close()
                    _dataStream.Dispose()
                    My.Forms.MDIParent1.PrBar.Visible = False
                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.Cursor = Cursors.Default
                    Exit Sub
                End If


                pos_shift = b_X - 1
                l_pos = L - pos_shift
                FileGet(j, L_scan, l_pos)

                ' For FileVersion2 from 6.5 to 6.6, only records whose channel byte is 5 are kept,
                ' whatever the pass. Otherwise the byte must equal iFRQ. Skipped records write
                ' nothing and do not advance b_fl_rec.
                If FileVersion2 >= 6.5 And FileVersion2 <= 6.6 Then
                    If L_scan <> 5 Then
                        GoTo next_itr
                    End If
                Else
                    If L_scan <> iFRQ Then
                        GoTo next_itr
                    End If
                End If

                pos_shift = b_X - 9
                l_pos = L - pos_shift
                ' This Int16 sits 8 bytes after the channel byte and is compared with the two
                ' marker codes.
                FileGet(j, sampl_interval_m, l_pos)

                ' b_fl_rec counts kept traces from 1, so b_fl_rec - 1 is the trace's 0-based
                ' position in the output file.
                b_fl_rec = b_fl_rec + 1

                ' BlockFlags and ItemIds store the index of the kept trace in this channel's file.
                If sampl_interval_m = MarkerCodeA Then
                    ReDim Preserve BlockFlags(PlotSettings.LastDrawTicks)
                    BlockFlags(PlotSettings.LastDrawTicks) = b_fl_rec - 1
                    PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1
                End If
                If sampl_interval_m = MarkerCodeB Then
                    ReDim Preserve ItemIds(PlotSettings.StartTicks)
                    ItemIds(PlotSettings.StartTicks) = b_fl_rec - 1
                    PlotSettings.StartTicks = PlotSettings.StartTicks + 1
                End If



                ' c_arx advances for every kept record while IsReady is set, even when the doubles
                ' below are not read, so the trailer written later uses this record's slot.
                If AppSettings3.IsReady = True Then
                    c_arx = c_arx + 1
                    If b_X = 40 Then

                        c_arx_prev = c_arx - 1


                        ' Three consecutive 8-byte Doubles end just before the sample block. The
                        ' first is passed through Format and converted back to Double. The third
                        ' widens the running Gain maximum and Bias minimum.
                        l_pos = L - 29
                        FileGet(j, rr, l_pos)
                        AppSettings3.PowerValues(c_arx) = CDbl(Format(rr, StringTable.DecodeString(22077)))


                        l_pos = L - 21
                        FileGet(j, rr, l_pos)
                        AppSettings3.PowerSamples(c_arx) = rr


                        l_pos = L - 13
                        FileGet(j, rr, l_pos)
                        AppSettings3.ScratchValues(c_arx) = rr


                        If rr >= AppSettings3.Gain Then
                            AppSettings3.Gain = rr
                        End If
                        If rr < AppSettings3.Bias Then
                            AppSettings3.Bias = rr
                        End If
                    End If
                End If


                ' The record loop ends when a full sample block, at 4 bytes per element, would run
                ' past the end of the input, so a truncated last record is not written. The rest
                ' of the channel's work still runs.
                If L + RecordValues.Length * 4 + 1 > FILE_LENG Then Exit For
                l_pos = L + 1
                FileGet(j, RecordValues, l_pos)
                ' Example: with PeakLevels(iFRQ) at 512, indices 0 to 502 are written unchanged
                ' and update AmplitudeMax.
                For im As Int64 = 0 To PeakLevels(iFRQ) - 10

                    p = CSng(RecordValues(im))
                    If p > EncoderState.AmplitudeMax Then EncoderState.AmplitudeMax = p
                    ByteBuffer = BitConverter.GetBytes(p)
                    For ByteCounter = 0 To 4 - 1
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    Next

                Next


                ' The last nine positions repeat the value at index PeakLevels - 10. For 512
                ' samples, indices 503 to 511 all copy index 502, which keeps 512 Singles per
                ' trace.
                For im As Int64 = PeakLevels(iFRQ) - 9 To PeakLevels(iFRQ) - 1
                    p = RecordValues(PeakLevels(iFRQ) - 10)
                    ByteBuffer = BitConverter.GetBytes(p)
                    For ByteCounter = 0 To 4 - 1
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    Next
                Next

                ' Four trailer Singles make every trace (PeakLevels + 4) * 4 bytes long. With
                ' IsReady set they hold the three record doubles narrowed to Single plus a zero;
                ' otherwise they are four zeros.
                If AppSettings3.IsReady = True Then
                    p = AppSettings3.PowerValues(c_arx)
                    ByteBuffer = BitConverter.GetBytes(p)
                    For ByteCounter = 0 To 4 - 1
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    Next

                    p = AppSettings3.PowerSamples(c_arx)
                    ByteBuffer = BitConverter.GetBytes(p)
                    For ByteCounter = 0 To 4 - 1
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    Next


                    p = AppSettings3.ScratchValues(c_arx)
                    ByteBuffer = BitConverter.GetBytes(p)
                    For ByteCounter = 0 To 4 - 1
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    Next



                    p = 0
                    ByteBuffer = BitConverter.GetBytes(p)
                    For ByteCounter = 0 To 4 - 1
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    Next


                Else


                    For b_k As Int64 = 0 To 3

                        p = 0
                        ByteBuffer = BitConverter.GetBytes(p)
                        For ByteCounter = 0 To 4 - 1
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next

                    Next

                End If


next_itr:
            Next

            _dataStream.Close()


            ' The finished file is reopened only to read its length.
            iFR = FreeFile()
            FileOpen(iFR, EncoderState.WorkFilePath, OpenMode.Binary)
            ' LoadedFileLength and TraceFileLength both receive the byte length of the trace file just written.
            EncoderState.LoadedFileLength = LOF(iFR)
            EncoderState.TraceFileLength = EncoderState.LoadedFileLength
            FileClose(iFR)


            ' RawLines entries go to a second temporary file whose path is left in StatusText, one
            ' entry every 97 bytes from position 1. The loop covers RecordCount entries however
            ' many records this channel kept.
            If FileVersion2 >= 6.5 Then
                If AppSettings3.IsReady = True Then
                    If RawLines.Length > 0 Then

                        StatusText = My.Computer.FileSystem.GetTempFileName()
                        Dim iFin As Int64 = 1
                        Dim ifFRQ As Int32 = FreeFile()
                        FileOpen(ifFRQ, StatusText, OpenMode.Binary, OpenAccess.Write)
                        For n = 0 To RecordCount - 1

                            FilePut(ifFRQ, RawLines(n), iFin)
                            iFin = iFin + 97
                        Next

                        FileClose(ifFRQ)
                    End If
                End If
            End If


            AppState.IsLoaded = False


            Dim iFP As Int32 = FreeFile()
            ' These values are copied from index iFRQ of the per-channel arrays, so after the loop
            ' they hold the last channel's values.
            EncoderState.TotalTraceCount = b_fl_rec
            EncoderState.SampleCount = PeakLevels(iFRQ)
            EncoderState.TimeRangeNs = GainValues(iFRQ)
            EncoderState.Long11 = CLng(OffsetsD(iFRQ))
            EncoderState.Long10 = CLng(OffsetsC(iFRQ))
            EncoderState.Factor11 = Flags2(iFRQ)
            SampleFileConverter.TraceCount = _indexH(iFRQ)
            ' TraceValues gets seven slots, of which 0 to 5 are filled here.
            ReDim SampleFileConverter.TraceValues(6)
            SampleFileConverter.TraceValues(0) = Gains(iFRQ)
            SampleFileConverter.TraceValues(1) = Biases(iFRQ)
            SampleFileConverter.TraceValues(2) = Maximums(iFRQ)
            SampleFileConverter.TraceValues(3) = Curves(iFRQ)
            SampleFileConverter.TraceValues(4) = Biases2(iFRQ)
            SampleFileConverter.TraceValues(5) = Decays(iFRQ)
            EncoderState.Int09 = Categories(iFRQ)
            ' MarkerCount is the total count of markers of both kinds.
            EncoderState.MarkerCount = PlotSettings.StartTicks + PlotSettings.LastDrawTicks
            EncoderState.Factor14 = BaseLevels(iFRQ)

            ' AmplitudeMax, which the sample copy raised, is replaced by 32767, so markers are
            ' written as +32767 and -32767.
            EncoderState.AmplitudeMax = 32767

            FirstRecordValue = Envelope(iFRQ)

            FileOpen(iFP, EncoderState.WorkFilePath, OpenMode.Binary)
            p = 0
            p = EncoderState.AmplitudeMax
            If PlotSettings.LastDrawTicks > 0 Then
                For n = 0 To PlotSettings.LastDrawTicks - 1
                    ' Each trace starts at its index times (PeakLevels + 4) * 4, plus 1. For 512
                    ' samples, trace 3 starts at 3 * 2064 + 1 = 6193, and its first Single is
                    ' overwritten; ItemIds traces receive the negated value below.
                    l_pos = BlockFlags(n) * (PeakLevels(iFRQ) + 4) * 4 + 1

                    FilePut(iFP, p, l_pos)
                Next
            End If

            p = EncoderState.AmplitudeMax * -1
            If PlotSettings.StartTicks > 0 Then
                For n = 0 To PlotSettings.StartTicks - 1
                    l_pos = ItemIds(n) * (PeakLevels(iFRQ) + 4) * 4 + 1
                    FilePut(iFP, p, l_pos)
                Next
            End If

            FileClose(iFP)
            If EncoderState.FileChannelCount > 1 Then
                ' Each pass opens its own child form, titled with the file name and the 1-based
                ' channel number, while EncoderState holds that channel's settings. A
                ' single-channel file opens no form here.
                EncoderState.LastOpenedChildForm = New PelmeLin.MainForm
                EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1

                EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
                EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(4849) & CStr(iFRQ + 1) & StringTable.DecodeString(66762)

                EncoderState.LastOpenedChildForm.Show()
                EncoderState.LastOpenedChildForm.Refresh()

            End If

        Next iFRQ

        FileClose(j)
        ' The recent-files entry is added here only for multi-channel files.
        If EncoderState.FileChannelCount > 1 Then

            EncoderState.OpenedFileName = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            My.Forms.MDIParent1.AddToRecentFiles()

        End If


        My.Forms.MDIParent1.PrBar.Visible = False

    End Sub


End Module
End Namespace
