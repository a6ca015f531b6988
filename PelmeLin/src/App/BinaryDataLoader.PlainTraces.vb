' Converts a binary trace file into a work file of 32-bit floats, and parses comma-separated
' position records into the same per-trace arrays. ExportTrackFile reads each trace record at a
' computed offset. For each trace it writes exactly SampleCount floats, then four trailer floats
' whose source depends on Flag41 and AppSettings3.IsReady. It then reopens the work file and
' overwrites the first float of listed traces with plus or minus AmplitudeMax. ParseRecordLine
' fills PowerValues, PowerSamples and ScratchValues, which ExportTrackFile later compares against
' and writes into the trailer when IsReady is set.
Option Explicit On

Imports System.IO

Namespace App
Partial Module BinaryDataLoader

    Private Sub ExportTrackFile()
        Dim ii As Long
        Dim jj As Long
        Dim ic0 As Long
        Dim event_count_real As Long = 0
        Dim flag_cnt As Integer = 0

        Dim deger As Single
        Dim file_num_main As Integer
        Dim file_num_temp As Integer
        Dim line As String = ""
        Dim file_byte_index As Long
        Dim pointer_okunan As Long
        Dim eski_sinyal As Single
        Dim tek_kanal_data_sayisi As Integer

        My.Forms.MDIParent1.PrBar.Minimum = 0
        ' The bar starts at 1 and the loop sets it to ic0 + 1, which reaches at most
        ' TotalTraceCount, so a Maximum of TotalTraceCount + 1 keeps every assignment in range.
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        StatusMessages.StatusText = StringTable.DecodeString(16123)
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.TotalTraceCount)

        StatusMessages.StatusText = StringTable.DecodeString(22062)
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.MarkerCount)

        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        file_num_main = FreeFile()
        ' FileGet on a Binary-mode file numbers bytes from 1, so every offset computed below is
        ' 1-based.
        FileOpen(file_num_main, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        file_num_temp = FreeFile()
        ' File.OpenWrite does not truncate an existing file, so SetLength(0) is needed. Without
        ' it, a longer previous work file would leave stale bytes after the new data.
        _dataStream = File.OpenWrite(EncoderState.WorkFilePath)
        _dataStream.SetLength(0)
        ii = 1
        ' InvertFactor is only assigned here when IsReady is set; otherwise it keeps whatever
        ' value it already had.
        If AppSettings3.IsReady Then
            InvertFactor = -1
        End If
        Dim okunan_temp(40) As Byte
        ' These arrays are sized from TotalTraceCount, giving indices 0 to TotalTraceCount, so
        ' each ic0 in the loop is a valid index.
        ReDim AppSettings3.PowerValues(EncoderState.TotalTraceCount)
        ReDim AppSettings3.PowerSamples(EncoderState.TotalTraceCount)
        ReDim AppSettings3.ScratchValues(EncoderState.TotalTraceCount)

        Dim inc_sinyal(2) As Double

        If Not (EncoderState.TotalTraceCount > 0) Then
            MsgBox(My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(66600), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
            EncoderState.LoadSucceeded = False
        Else
            ' Requiring more than 10 samples keeps index SampleCount - 6 and the range 1 to
            ' SampleCount - 5 positive for the writes below.
            If Not (EncoderState.SampleCount > 10) Then
                MsgBox(My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(66814), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
                EncoderState.LoadSucceeded = False
            Else
                line = ""
                For ic0 = 0 To EncoderState.TotalTraceCount - 1
                    ' DoEvents lets the form handle input during the loop, so a stop request can
                    ' set StopRequested before the check that follows.
                    System.Windows.Forms.Application.DoEvents()

                    If EncoderState.StopRequested Then
                        ' On stop, both files are closed and WorkFilePath is cleared, and
                        ' LoadSucceeded is set False before the early return. Any partial output
                        ' already written stays in the file.
                        EncoderState.WorkFilePath = ""
                        FileClose(file_num_main)
                        _dataStream.Close()
                        _dataStream.Dispose()
                        My.Forms.MDIParent1.PrBar.Visible = False
                        EncoderState.LoadSucceeded = False
                        My.Forms.MDIParent1.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    Else
                        My.Forms.MDIParent1.PrBar.Value = ic0 + 1
                    End If

                    line = ""
                    ' Each trace record is SampleCount two-byte samples after a 40-byte header. With
                    ' SampleCount = 512 the stride is 1064 bytes, so trace 3 starts at Long04 + 3192.
                    file_byte_index = EncoderState.Long04 + (EncoderState.SampleCount * 2 + 40) * ic0

                    If EncoderState.Flag41 Then
                        event_count_real = event_count_real + 1
                        flag_cnt = event_count_real - 1
                        ' The 40-byte header sits just before file_byte_index. Because inc_sinyal
                        ' is Double, each FileGet reads 8 bytes, so the offsets -38, -30 and -22
                        ' are three adjacent 8-byte values starting 2 bytes into the header.
                        pointer_okunan = file_byte_index - 38
                        FileGet(file_num_main, inc_sinyal(0), pointer_okunan)
                        eski_sinyal = inc_sinyal(0)
                    End If
                    If AppSettings3.IsReady Then
                        event_count_real = event_count_real + 1
                        ' flag_cnt is event_count_real - 1. With only IsReady set it rises by one
                        ' per trace and equals ic0, so the check below compares the new reading
                        ' with whatever is already stored for this trace, for example a value set
                        ' by ParseRecordLine.
                        flag_cnt = event_count_real - 1
                        pointer_okunan = file_byte_index - 38
                        FileGet(file_num_main, inc_sinyal(0), pointer_okunan)
                        If AppSettings3.PowerValues(flag_cnt) > 0 Then
                            If flag_cnt >= 1 Then
                                ' A reading that differs in magnitude from the stored positive
                                ' value by more than a quarter of it is replaced by the stored
                                ' value. With 40 stored, a reading of 52 differs by 12, which is
                                ' more than 10, so 40 is kept; a reading of 48 differs by 8 and is
                                ' kept as read.
                                If Math.Abs(Math.Abs(inc_sinyal(0)) - Math.Abs(AppSettings3.PowerValues(flag_cnt))) > Math.Abs(AppSettings3.PowerValues(flag_cnt)) / 4 Then
                                    inc_sinyal(0) = AppSettings3.PowerValues(flag_cnt)
                                End If
                            End If
                        End If

                        line = line & StringTable.DecodeString(66889) & pointer_okunan & StringTable.DecodeString(66904) & inc_sinyal(0)
                        ' Passing the value through Format with the table format string and back
                        ' through CDbl rounds it to that format before it is stored.
                        AppSettings3.PowerValues(ic0) = CDbl(Format(inc_sinyal(0), StringTable.DecodeString(22077)))

                        pointer_okunan = file_byte_index - 30
                        FileGet(file_num_main, inc_sinyal(0), pointer_okunan)
                        line = line & StringTable.DecodeString(66927) & pointer_okunan & StringTable.DecodeString(66942) & inc_sinyal(0).ToString
                        If AppSettings3.PowerSamples(flag_cnt) > 0 Then
                            If flag_cnt >= 1 Then
                                If Math.Abs(Math.Abs(inc_sinyal(0)) - Math.Abs(AppSettings3.PowerSamples(flag_cnt))) > Math.Abs(AppSettings3.PowerSamples(flag_cnt)) / 4 Then
                                    inc_sinyal(0) = AppSettings3.PowerSamples(flag_cnt)
                                End If
                            End If
                        End If
                        AppSettings3.PowerSamples(ic0) = inc_sinyal(0)

                        pointer_okunan = file_byte_index - 22
                        FileGet(file_num_main, inc_sinyal(0), pointer_okunan)
                        line = line & StringTable.DecodeString(66967) & pointer_okunan & StringTable.DecodeString(66980) & inc_sinyal(0)

                        AppSettings3.ScratchValues(ic0) = CDbl(Format(inc_sinyal(0), StringTable.DecodeString(22077)))
                        ' Gain and Bias become a running maximum and minimum of the third header
                        ' value over all traces. Their starting values come from outside this
                        ' method.
                        If inc_sinyal(0) >= AppSettings3.Gain Then
                            AppSettings3.Gain = inc_sinyal(0)
                        End If
                        If inc_sinyal(0) < AppSettings3.Bias Then
                            AppSettings3.Bias = inc_sinyal(0)
                        End If
                    End If

                    ' Each record must yield SampleCount output floats plus four extras, so 516 floats
                    ' (2064 bytes) per trace when SampleCount is 512. The offsets used for marking
                    ' further down depend on this layout.
                    FileGet(file_num_main, RawShortSamples, file_byte_index)

                    ' The first float of each trace is written as zero, taking the place of sample
                    ' 0. The marking pass after the loop overwrites this slot for selected traces.
                    deger = 0
                    ByteBuffer = BitConverter.GetBytes(deger)
                    For ByteCounter = 0 To 3
                        _dataStream.WriteByte(ByteBuffer(ByteCounter))
                    Next

                    ' This writes samples 1 through SampleCount - 5. With SampleCount = 512 that
                    ' is 507 floats, so together with the leading zero 508 floats are written
                    ' before the four repeats.
                    For jj = 1 To EncoderState.SampleCount - 5
                        deger = RawShortSamples(jj)
                        ByteBuffer = BitConverter.GetBytes(deger)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                    Next
                    ' Positions SampleCount-4 to SampleCount-1 repeat sample SampleCount-6. This needs SampleCount of
                    ' at least 6, and the check above demands more than 10.
                    For jj = EncoderState.SampleCount - 4 To EncoderState.SampleCount - 1
                        tek_kanal_data_sayisi = EncoderState.SampleCount - 6
                        deger = RawShortSamples(tek_kanal_data_sayisi)
                        ByteBuffer = BitConverter.GetBytes(deger)
                        For ByteCounter = 0 To 3
                            _dataStream.WriteByte(ByteBuffer(ByteCounter))
                        Next
                    Next
                    ' Flag41 takes precedence over IsReady for the trailer. The Double read from
                    ' the header is held in the Single eski_sinyal, so the four trailer copies are
                    ' written at single precision.
                    If EncoderState.Flag41 Then
                        deger = eski_sinyal
                        For jj = 0 To 3
                            deger = eski_sinyal
                            ByteBuffer = BitConverter.GetBytes(deger)
                            For ByteCounter = 0 To 3
                                _dataStream.WriteByte(ByteBuffer(ByteCounter))
                            Next
                        Next
                    Else
                        ' With IsReady set, the trailer holds the three header values kept for
                        ' this trace (after the quarter-difference correction), followed by a
                        ' zero.
                        If AppSettings3.IsReady Then
                            deger = AppSettings3.PowerValues(ic0)
                            ByteBuffer = BitConverter.GetBytes(deger)
                            For ByteCounter = 0 To 3
                                _dataStream.WriteByte(ByteBuffer(ByteCounter))
                            Next
                            deger = AppSettings3.PowerSamples(ic0)
                            ByteBuffer = BitConverter.GetBytes(deger)
                            For ByteCounter = 0 To 3
                                _dataStream.WriteByte(ByteBuffer(ByteCounter))
                            Next
                            deger = AppSettings3.ScratchValues(ic0)
                            ByteBuffer = BitConverter.GetBytes(deger)
                            For ByteCounter = 0 To 3
                                _dataStream.WriteByte(ByteBuffer(ByteCounter))
                            Next
                            deger = 0
                            ByteBuffer = BitConverter.GetBytes(deger)
                            For ByteCounter = 0 To 3
                                _dataStream.WriteByte(ByteBuffer(ByteCounter))
                            Next
                        Else
                            ' With neither flag set, the trailer is four zero floats, so the
                            ' record still has SampleCount + 4 floats.
                            For jj = 0 To 3
                                deger = 0
                                ByteBuffer = BitConverter.GetBytes(deger)
                                For ByteCounter = 0 To 3
                                    _dataStream.WriteByte(ByteBuffer(ByteCounter))
                                Next
                            Next
                        End If
                    End If
                Next
                FileClose(file_num_main)
                _dataStream.Close()
                ' The work file is closed before being reopened with FileOpen, so the stream and
                ' the VB file handle never hold it open at the same time.
                AppState.IsLoaded = False

                Dim file_num As Integer = FreeFile()
                FileOpen(file_num, EncoderState.WorkFilePath, OpenMode.Binary)

                ' Sinyal_ is Single, so each FilePut writes 4 bytes and replaces exactly the
                ' leading zero float of the target trace.
                Dim Sinyal_ As Single = 0
                Sinyal_ = EncoderState.AmplitudeMax
                ' Traces listed in BlockFlags get +AmplitudeMax in their first float.
                ' LastDrawTicks is the number of entries used, and a count of zero skips the pass.
                If PlotSettings.LastDrawTicks <> 0 Then
                    For ii = 0 To PlotSettings.LastDrawTicks - 1
                        ' FilePut positions are 1-based, so this lands on the first float of trace
                        ' BlockFlags(ii). With SampleCount = 512 and trace 10, the position is 10 * 516
                        ' * 4 + 1 = 20641.
                        pointer_okunan = BlockFlags(ii) * (EncoderState.SampleCount + 4) * 4 + 1
                        FilePut(file_num, Sinyal_, pointer_okunan)
                    Next ii
                End If

                ' Traces listed in ItemIds get -AmplitudeMax. This pass runs second, so a trace
                ' listed in both arrays ends with the negative value.
                Sinyal_ = EncoderState.AmplitudeMax * -1
                If PlotSettings.StartTicks <> 0 Then
                    For ii = 0 To PlotSettings.StartTicks - 1
                        pointer_okunan = ItemIds(ii) * (EncoderState.SampleCount + 4) * 4 + 1
                        FilePut(file_num, Sinyal_, pointer_okunan)
                    Next ii
                End If

                My.Forms.MDIParent1.PrBar.Visible = False
                FileClose(file_num)
                My.Forms.MDIParent1.PrBar.Visible = False

                ' LoadSucceeded becomes True only here, after both marking passes and the close
                ' have finished.
                If Not (EncoderState.StopRequested) Then
                    EncoderState.LoadSucceeded = True
                End If
            End If
        End If
    End Sub

    Private Sub ParseRecordLine(ByVal recordLine As String, ByVal index As Long)
        Dim fields() As String
        Dim firstCoord As Double
        Dim secondCoord As Double
        Dim altitude As Double
        Dim rawCoord As Double
        Dim wholeDegrees As Double
        Dim decimalDegrees As Double

        fields = recordLine.Split(",")

        If fields(0).Contains(StringTable.DecodeString(67009)) Then
            ' When field 6 matches the table string, only RawLines is set, to a fixed table
            ' string, and no coordinates are stored for this index.
            If fields(6) = StringTable.DecodeString(12172) Then
                RawLines(index) = StringTable.DecodeString(29280)
            Else
                If fields(3) = StringTable.DecodeString(24669) Then
                    firstCoord = -1 * System.Convert.ToDouble(fields(2))
                Else
                    firstCoord = System.Convert.ToDouble(fields(2))
                End If
                If fields(5) = StringTable.DecodeString(24672) Then
                    secondCoord = -1 * System.Convert.ToDouble(fields(4))
                Else
                    secondCoord = System.Convert.ToDouble(fields(4))
                End If
                altitude = System.Convert.ToDouble(fields(9))

                Longitudes(index) = firstCoord
                NoiseFloor(index) = altitude
                Latitudes(index) = secondCoord

                rawCoord = firstCoord
                ' The value is read as degrees times 100 plus minutes and turned into decimal
                ' degrees. For 4807.038, Floor(48.07038) is 48, and 48 + 7.038 / 60 gives about
                ' 48.1173.
                wholeDegrees = Math.Floor(rawCoord / 100)
                decimalDegrees = wholeDegrees + ((rawCoord - wholeDegrees * 100) / 60)
                ' The same format string used in ExportTrackFile rounds the converted value, so
                ' both methods store values with the same precision.
                AppSettings3.PowerValues(index) = Format(decimalDegrees, StringTable.DecodeString(22077))

                rawCoord = secondCoord
                wholeDegrees = Math.Floor(rawCoord / 100)
                decimalDegrees = wholeDegrees + ((rawCoord - wholeDegrees * 100) / 60)
                AppSettings3.PowerSamples(index) = Format(decimalDegrees, StringTable.DecodeString(22077))

                AppSettings3.ScratchValues(index) = altitude
                ' Only a fully parsed line keeps its original text in RawLines.
                RawLines(index) = recordLine
            End If
        End If
    End Sub

End Module
End Namespace
