' Converts the active scan window's work file, which holds traces stored as Singles, into an 8-bit
' DZT file with a 1024-byte header. WriteDztFile first picks the output samples per trace, which
' is always a power of two. It then writes a fresh header or copies one from the opened .dzt file,
' tags traces with markers, and converts each sample to one byte written after the header.
' MarkTraceHead reads SegmentStarts, so WriteDztFile must ReDim and fill that array before either
' conversion loop runs. Settings come from EncoderState, SignalBuffers and the MainForm labels,
' and progress is shown through pbSave and lblPS.
Imports System.IO
Imports App

Namespace PelmeLin
    Partial Public Class MDIParent1
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The toolbar button and the menu item share this handler, and both only call SaveAs.
        ''' </summary>
        Private Sub OnSaveAsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripButton.Click, SaveToolStripMenuItem.Click
            SaveAs()
        End Sub

        Private Sub WriteDztFile()
            ' Any runtime error jumps to ErrHandler, including label text that will not convert to
            ' a number and any file I/O failure, so no exception leaves this method.
            On Error GoTo ErrHandler
            EncoderState.ActiveScanForm = ActiveMdiChild

            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim M1 As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                EncoderState.SampleBitDepth = CShort(M1.lblBits.Text)
                ' An 8-bit source needs no conversion, so it goes to SaveScanToFile and none of
                ' the code below runs.
                If EncoderState.SampleBitDepth = 8 Then
                    _outputFilePath = _outputFilePath.ToString
                    SaveScanToFile()
                    Exit Sub
                End If

                Dim Pow As Short
                Dim rhf_hdr_bps As Short = 8
                Dim rhf_hdr_spt As Short = CShort(EncoderState.SampleCount)
                Dim rhf_hdr_range As Single = EncoderState.TimeRangeNs
                Dim rhf_hdr_rhf_lat As Single = EncoderState.Factor08
                Dim rhf_hdr_dzdt As Single
                Dim rhf_hdr_padd1 As Single
                Dim rhf_hdr_pad2 As Single
                Dim rhf_hdr_data_offset As Short
                Dim rhf_hdr_word As Short
                Dim DZT_HDR_txt_offset As Short
                Dim rhf_tag As Byte
                Dim counter As Long
                ' Indexes 0 to 1025 give 1026 bytes, and one FileGet fills the whole array from
                ' the start of the source file.
                Dim DZT_HEADER(1025) As Byte
                rhf_hdr_data_offset = 0
                ' Checks whether SampleCount is an exact power of two from 4 to 65536. If it is,
                ' the output keeps the same trace length and no resampling is needed.
                For counter = 2 To 16 '65536 as the maximam value of the
                    If 2 ^ counter = EncoderState.SampleCount Then
                        rhf_hdr_data_offset = CShort(EncoderState.SampleCount)
                        Exit For
                    End If
                Next
                ' For any other count, Pow is the exponent of the next power of two above it. With
                ' 500 samples, Pow is 9, so SegmentIndex 0 pads traces to 512 and SegmentIndex 1
                ' cuts them to 256.
                If rhf_hdr_data_offset = 0 Then
                    For counter = 2 To 16 '65536 as the maximam value of the
                        If 2 ^ counter > EncoderState.SampleCount Then
                            Pow = CShort(counter)
                            Exit For
                        End If
                    Next
                    If SignalBuffers.SegmentIndex = 0 Then rhf_hdr_data_offset = CShort(2 ^ Pow)
                    If SignalBuffers.SegmentIndex = 1 Then rhf_hdr_data_offset = CShort(2 ^ (Pow - 1))
                End If
                ' The samples-per-trace field written to the header holds the output length, not
                ' the input SampleCount.
                rhf_hdr_spt = rhf_hdr_data_offset    'chech DZT file with no parity
                pbSave.Maximum = EncoderState.TotalTraceCount + 1
                pbSave.Minimum = 0
                pbSave.Value = 0
                pbSave.Visible = True

                _outputFilePath = _outputFilePath.ToString
                _outputFilePath = _outputFilePath.Replace(".nnndzt", ".dzt")
                Dim ext As String
                ext = LCase(Path.GetExtension(EncoderState.OpenedFilePath))
                Dim FileN As Integer = FreeFile()
                ' FilePut positions are 1-based, so position 3 is byte offset 2. A non-.dzt source
                ' gets a new header that holds only the fields written here.
                If ext <> ".dzt" Then
                    FileOpen(FileN, _outputFilePath, OpenMode.Binary)
                    rhf_tag = &HFF
                    FilePut(FileN, rhf_tag, 1) 'offset 1 byte
                    rhf_hdr_word = 1024
                    FilePut(FileN, rhf_hdr_word, 3) 'offset 2 short
                    FilePut(FileN, rhf_hdr_spt, 5) 'offset 2 short
                    rhf_hdr_bps = 8
                    FilePut(FileN, rhf_hdr_bps, 7)    'offset 2 short
                    If EncoderState.Long07 <> 0 Then
                        rhf_hdr_padd1 = EncoderState.Long07
                        FilePut(FileN, rhf_hdr_padd1, 11) 'offset 4 float
                    End If
                    ' Computed from form label values. For example, lblScMet 50, skip 2 and Long15
                    ' 1 give 50 / (2 / 1) = 25.
                    rhf_hdr_pad2 = CSng(CDbl(M1.lblScMet.Text) / (CDbl(M1.lblScansBscanGSkip.Text) / EncoderState.Long15))
                    FilePut(FileN, rhf_hdr_pad2, 15) 'offset 4 float
                    If CDbl(M1.SampleIntervalLabel.Text) > 0 Then
                        ' Stored as the inverse of the sample interval, so 0.1 becomes 10. A zero
                        ' or negative interval leaves these bytes unwritten.
                        rhf_hdr_dzdt = CSng(1 / CDbl(M1.SampleIntervalLabel.Text))
                        FilePut(FileN, rhf_hdr_dzdt, 19) 'offset 4 float
                    End If
                    rhf_hdr_range = CSng(M1.lblRange.Text)
                    FilePut(FileN, rhf_hdr_range, 27) 'offset 4 float
                    DZT_HDR_txt_offset = 650
                    ' The label text is written at position 650. Positions 45 and 47 then record
                    ' where the text starts and how long it is, so a reader can find it.
                    If SignalBuffers.Label <> "" Then
                        FilePut(FileN, SignalBuffers.Label, DZT_HDR_txt_offset)
                        rhf_hdr_word = DZT_HDR_txt_offset
                        FilePut(FileN, rhf_hdr_word, 45)   'offset 0x2D
                        rhf_hdr_word = CShort(SignalBuffers.Label.Length)
                        FilePut(FileN, rhf_hdr_word, 47) '0x2F
                    End If
                    FilePut(FileN, rhf_hdr_rhf_lat, 55)   'OFFSET 56  (filrstGPS header) 
                    FileClose(FileN)
                End If
                Dim ByteK1 As Byte
                ' A .dzt source keeps its own header. After copying it, only the samples per
                ' trace, bits per sample, range and position 55 are rewritten.
                If ext = ".dzt" Then
                    Dim FNin As Integer
                    FNin = FreeFile()
                    FileOpen(FNin, EncoderState.OpenedFilePath, OpenMode.Binary, OpenAccess.Read)
                    FileGet(FNin, DZT_HEADER, 1) 'read 1st 1024 bytes
                    FileClose(FNin)
                    FileOpen(FileN, _outputFilePath, OpenMode.Binary)
                    FilePut(FileN, DZT_HEADER, 1) 'offset 1 byte
                    FilePut(FileN, rhf_hdr_spt, 5) 'offset 2 short
                    rhf_hdr_bps = 8
                    FilePut(FileN, rhf_hdr_bps, 7)    'offset 2 short
                    FilePut(FileN, rhf_hdr_range, 27) 'offset 4 float
                    FilePut(FileN, rhf_hdr_rhf_lat, 55)   'OFFSET 56  (filrstGPS header) 
                    Dim i As Long
                    ByteK1 = 0
                    If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                        M1 = CType(EncoderState.ActiveScanForm, MainForm)
                        ' A positive TextFlag gives the text position. One zero byte is written
                        ' for each segment starting there, and then the label is written from that
                        ' same position.
                        If SampleFileConverter.TextFlag > 0 Then
                            DZT_HDR_txt_offset = CShort(SampleFileConverter.TextFlag)
                            If SignalBuffers.SegmentCount > 0 Then
                                For i = 0 To SignalBuffers.SegmentCount - 1   'Blank paraemenet to show i set yes
                                    counter = SampleFileConverter.TextFlag + i
                                    FilePut(FileN, ByteK1, counter)
                                Next
                            End If
                        Else
                            DZT_HDR_txt_offset = 650
                        End If
                        If SignalBuffers.Label <> "" Then
                            FilePut(FileN, SignalBuffers.Label, DZT_HDR_txt_offset)
                            rhf_hdr_word = DZT_HDR_txt_offset
                            FilePut(FileN, rhf_hdr_word, 45)   'offset 0x2D
                            rhf_hdr_word = CShort(SignalBuffers.Label.Length)
                            FilePut(FileN, rhf_hdr_word, 47) '0x2F
                        End If
                    End If
                    FileClose(FileN)
                End If
                '=================================================
                Dim FNin1 As Integer
                FNin1 = FreeFile()
                ' The work file is read as input only. Each trace record is SampleCount+4 Singles,
                ' as the trace-count line below relies on.
                FileOpen(FNin1, EncoderState.WorkFilePath, OpenMode.Binary)
                FileN = FreeFile()
                FileOpen(FileN, _outputFilePath, OpenMode.Binary)

                Dim counter1, Count2 As Long
                Dim Am As Integer
                Dim Offst As Long
                Dim ByteIndex As Long
                ByteIndex = 0
                Count2 = LOF(FNin1)
                ' Each input trace is SampleCount data Singles plus 4 more, 4 bytes each. For example,
                ' with 512 samples a 2,113,536-byte file gives 2,113,536 / 4 / 516 = 1024 traces.
                EncoderState.TotalTraceCount = Count2 \ 4 \ (EncoderState.SampleCount + 4)  'SWS_M
                _bufferLength = CInt((EncoderState.TotalTraceCount * (EncoderState.SampleCount + 4)) - 1)
                Dim DZFTraceByte As Long
                DZFTraceByte = (EncoderState.SampleCount + 4) - 1
                ' Holds one whole input record, so a single FileGet reads a trace together with
                ' its 4 trailing Singles.
                Dim DZF(DZFTraceByte) As Single
                ' The array has TotalTraceCount+1 zeroed entries, so every trace that is not tagged below
                ' keeps 0 and gets the 255,255 marker.
                ReDim SignalBuffers.SegmentStarts(EncoderState.TotalTraceCount)
                'check the Mark at end of MODEL trace

                If M1.lblDrawGPS_Markers.Text = "SAVE" Then
                    M1.SaveGPSMarc_DZT()
                End If

                If M1.lblDrawGPS_Markers.Text = "wNOTsave" Then

                    ' Traces are tagged only when MarkerCount is positive; otherwise all stay untagged.
                    If EncoderState.MarkerCount > 0 Then
                        Dim TrNu As Long
                        For TrNu = 0 To EncoderState.TotalTraceCount - 1
                            SignalBuffers.SegmentStarts(TrNu) = 0
                            Dim Whe As Long
                            ' This is the 1-based position of the first Single in the trace
                            ' record. A value equal to AmplitudeMax tags the trace 1, and its negation
                            ' tags it 2.
                            Whe = (TrNu * ((EncoderState.SampleCount + 4) * 4)) + 1
                            'check the Mark at end of MODEL trace
                            Dim WhereNM As Single
                            FileGet(FNin1, WhereNM, Whe)
                            ' Tagging needs an exact float match against AmplitudeMax. Any other
                            ' value leaves the trace at 0.
                            If WhereNM = EncoderState.AmplitudeMax Then SignalBuffers.SegmentStarts(TrNu) = 1
                            If WhereNM = EncoderState.AmplitudeMax * -1 Then SignalBuffers.SegmentStarts(TrNu) = 2
                        Next
                    End If
                End If
                ' The tagging read is finished here. Each conversion branch reopens the work file
                ' under a new file number.
                FileClose(FNin1)
                pbSave.Maximum = EncoderState.TotalTraceCount + 1
                pbSave.Minimum = 0
                pbSave.Value = 0
                pbSave.Visible = True
                lblPS.Visible = True
                StatusMessages.Msg = "Resize File"
                StatusMessages.BoxMessage()
                StatusMessages.LastMessage = StatusMessages.Msg1
                lblPS.Text = StatusMessages.LastMessage
                ' With no resampling, each trace takes SampleCount bytes right after the 1024-byte
                ' header, starting at position 1025.
                If EncoderState.SampleCount = rhf_hdr_data_offset Then   'file needed no resampling
                    _bufferLength = rhf_hdr_data_offset
                    Dim BOS(_bufferLength) As Byte
                    FNin1 = FreeFile() 'INPUT PROCESS SAVED FILE
                    FileOpen(FNin1, EncoderState.WorkFilePath, OpenMode.Binary)
                    For counter = 0 To (EncoderState.TotalTraceCount - 1) 'process traces
                        ' DoEvents runs before and after the progress update so the bar repaints
                        ' and the window stays responsive during long saves.
                        System.Windows.Forms.Application.DoEvents()
                        pbSave.Value = CInt(counter)
                        System.Windows.Forms.Application.DoEvents()
                        Offst = counter * ((EncoderState.SampleCount + 4) * 4) + 1 'data file offset
                        FileGet(FNin1, DZF, Offst)
                        ByteIndex = 0
                        For counter1 = 0 To (EncoderState.SampleCount - 1)
                            ' Scales a sample by 255/65536 and centres it on 128. For example,
                            ' 1000 gives 1000*255/65536 + 128 ≈ 131.9, which becomes 132, and 0
                            ' gives 128.
                            Am = CInt(((DZF(counter1) * 255) / 65536) + 128)
                            ' Clamps to the byte range. Large positive samples give 255 and large
                            ' negative samples give 0, so CByte never overflows.
                            If Am >= 255 Then Am = 255
                            If Am < 0 Then Am = 0
                            BOS(ByteIndex) = CByte(Am)
                            ByteIndex = ByteIndex + 1
                        Next counter1

                        ' Overwrites the first two converted bytes of the trace with its marker
                        ' pair, so those two samples are lost from the output.
                        MarkTraceHead(BOS, counter)
                        Dim OffsetFN1 As Long
                        ' Traces are packed one after another with a stride of SampleCount bytes,
                        ' starting just past the 1024-byte header.
                        OffsetFN1 = 1025 + (counter * EncoderState.SampleCount)
                        FilePut(FileN, BOS, OffsetFN1)
                    Next counter
                    pbSave.Visible = False
                    lblPS.Visible = False
                    FileClose(FNin1)
                End If
                '----------------------------------------------------------------------
                Dim DZF_HDR_SPT16 As Integer
                ' Runs when the output length differs from SampleCount. The stride then becomes
                ' rhf_hdr_data_offset bytes per trace.
                If EncoderState.SampleCount <> rhf_hdr_data_offset Then ''file needed 
                    _bufferLength = rhf_hdr_data_offset
                    Dim BOS(_bufferLength) As Byte
                    pbSave.Maximum = EncoderState.TotalTraceCount + 1
                    pbSave.Minimum = 0
                    pbSave.Value = 0
                    pbSave.Visible = True
                    lblPS.Visible = True
                    StatusMessages.Msg = StringTable.DecodeString(53141)
                    StatusMessages.BoxMessage()
                    lblPS.Text = StatusMessages.Msg1
                    ' When the length is cut down, only the first rhf_hdr_data_offset samples are
                    ' converted. Otherwise all SampleCount are converted, and the padding bytes after
                    ' them are set to 128.
                    If SignalBuffers.SegmentIndex = 1 Then
                        ' When cutting to the lower power of two, only the first
                        ' rhf_hdr_data_offset samples fit. With 500 samples, indexes 0 to 255 are
                        ' converted.
                        DZF_HDR_SPT16 = rhf_hdr_data_offset - 1
                    Else
                        DZF_HDR_SPT16 = CInt(EncoderState.SampleCount - 1)
                    End If
                    pbSave.Maximum = EncoderState.TotalTraceCount + 1
                    pbSave.Minimum = 0
                    pbSave.Value = 0
                    pbSave.Visible = True
                    lblPS.Visible = True
                    StatusMessages.Msg = "SAVING"
                    StatusMessages.BoxMessage()
                    StatusMessages.LastMessage = StatusMessages.Msg1
                    lblPS.Text = StatusMessages.LastMessage
                    FNin1 = FreeFile() 'INPUT PROCESS SAVED FILE
                    FileOpen(FNin1, EncoderState.WorkFilePath, OpenMode.Binary)
                    For counter = 0 To (EncoderState.TotalTraceCount - 1) 'process traces
                        System.Windows.Forms.Application.DoEvents()
                        pbSave.Value = CInt(counter)
                        System.Windows.Forms.Application.DoEvents()
                        Offst = counter * ((EncoderState.SampleCount + 4) * 4) + 1 'data file offset
                        FileGet(FNin1, DZF, Offst)
                        ByteIndex = 0
                        For counter1 = 0 To DZF_HDR_SPT16
                            Am = CInt(((DZF(counter1) * 255) / 65536) + 128)
                            If Am >= 255 Then Am = 255
                            If Am < 0 Then Am = 0
                            ' DoEvents here runs once per sample, not once per trace, which adds
                            ' cost for each byte converted.
                            System.Windows.Forms.Application.DoEvents()
                            BOS(counter1) = CByte(Am)
                        Next counter1
                        If SignalBuffers.SegmentIndex = 0 Then
                            ' 128 is the byte that a zero sample maps to, so the padding reads as
                            ' zero amplitude. With 500 samples cut to 512, indexes 500 to 511 get
                            ' 128.
                            For counter1 = EncoderState.SampleCount To rhf_hdr_data_offset - 1
                                BOS(counter1) = 128 'SEPARATION BETEEN TR
                            Next
                        End If
                        MarkTraceHead(BOS, counter)
                        Dim OffsetFN1 As Long
                        ' Traces are written with a stride equal to the power-of-two length, so
                        ' each record lines up with the header's samples-per-trace field.
                        OffsetFN1 = 1025 + (counter * rhf_hdr_data_offset)
                        FilePut(FileN, BOS, OffsetFN1)
                    Next counter
                    pbSave.Visible = False
                    lblPS.Visible = False
                    ' The time range is scaled by the same ratio as the trace length. For example,
                    ' 50 ns over 500 samples becomes 50*512/500 = 51.2 ns when padded, or 25.6 ns
                    ' when cut to 256.
                    rhf_hdr_range = (rhf_hdr_data_offset * EncoderState.TimeRangeNs) / EncoderState.SampleCount  '14/07/2011 range
                    FilePut(FileN, rhf_hdr_range, 27) 'offset 4 float

                End If
                FileClose(FNin1)
                FileClose(FileN)

                StatusMessages.Msg = "Wait !!!! Save end."
                StatusMessages.BoxMessage()
                StatusMessages.LastMessage = StatusMessages.Msg1
                ' MsgBox blocks until the user closes it, and only then are the progress bar and
                ' label hidden.
                MsgBox(StatusMessages.LastMessage)
                pbSave.Visible = False
                lblPS.Visible = False
                Me.Cursor = Cursors.Default
            End If
            Exit Sub
ErrHandler:
            ' FileClose with no arguments closes every file opened with FileOpen, so the handles
            ' from whichever stage failed are all released.
            FileClose()
            StatusMessages.Msg = "Check Selection Ch/Ex File out to save"
            StatusMessages.BoxMessage()
            StatusMessages.LastMessage = StatusMessages.Msg1
            Me.Cursor = Cursors.Default
            pbSave.Visible = False
            lblPS.Visible = False
        End Sub

        ''' <summary>
        ''' Tags the first two bytes of an 8-bit trace record with the trace's marker from
        ''' SegmentStarts: 255,255 for none, 255,100 for mark 1 and 255,104 for mark 2. A trace past
        ''' the end of SegmentStarts keeps its bytes.
        ''' </summary>
        Private Shared Sub MarkTraceHead(ByVal record() As Byte, ByVal trace As Long)
            If trace > UBound(SignalBuffers.SegmentStarts) Then Exit Sub
            ' A SegmentStarts value other than 0, 1 or 2 matches no Case, so the two converted
            ' sample bytes are kept.
            Select Case SignalBuffers.SegmentStarts(trace)
                Case 0 : record(0) = 255 : record(1) = 255
                Case 1 : record(0) = 255 : record(1) = 100
                Case 2 : record(0) = 255 : record(1) = 104
            End Select
        End Sub

    End Class
End Namespace
