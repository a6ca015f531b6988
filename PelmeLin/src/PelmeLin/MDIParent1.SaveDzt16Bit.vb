' Converts the traces of the active MainForm window into a binary file at _outputFilePath: a
' 1024-byte header followed by one record per trace of 8-bit or 16-bit samples. SaveScanToFile
' first picks an output sample count that is a power of two. It then either writes a new header or
' copies the opened source file's header, depending on that file's extension. Next it reads
' Single-valued records from EncoderState.WorkFilePath, may flag segment starts in
' SignalBuffers.SegmentStarts, and converts, clamps and writes each sample at a fixed offset. When
' the sample count changes, the header's range field is rescaled to match.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Acts only when the active MDI child is a MainForm; with any other child, or none, it returns
    ''' without opening a file. Any runtime error jumps to Err_Hand, including label text that
    ''' cannot be converted to a number.
    ''' </summary>
    Private Sub SaveScanToFile()
        On Error GoTo Err_Hand
        ' The active child is kept in shared EncoderState, and ActiveForm below is cast from that
        ' same slot.
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim ActiveForm As MainForm = EncoderState.ActiveScanForm
            Dim lpt As Long
            Dim IDT As Short = 16
            Dim SF As Short = EncoderState.SampleCount
            ' dZ starts as the stored time range. The header branches and resampling paths may
            ' replace it before it is written at byte 27.
            Dim dZ As Single = EncoderState.TimeRangeNs
            ' gpsta is written unchanged at header byte 55 by both header branches.
            Dim gpsta As Single = EncoderState.Factor08
            Dim TravUnit As Single
            Dim TravUnit1 As Single
            Dim SV As Short
            Dim MD As Short
            Dim lx As Long
            Dim bl As Byte
            ' Vr has upper bound 1025, so it holds 1026 bytes, the block copied from the start of
            ' the source file when its header is reused.
            Dim Vr(1025) As Byte
            Dim np As String
            Dim Units1 As String = Space(250)
            Dim t1 As Long
            Dim n2 As Long
            Dim SPT As Short = 0
            ' SPT is set to SampleCount only when SampleCount is an exact power of two between 4 and 65536.
            ' Otherwise it stays 0 and is chosen below.
            For t1 = 2 To 16
                ' 2 ^ t1 is a Double stored in the Long n2, so the comparison is exact for these
                ' powers. Example: SampleCount = 512 matches at t1 = 9, giving SPT = 512.
                n2 = 2 ^ t1
                If n2 = EncoderState.SampleCount Then
                    SPT = EncoderState.SampleCount
                    Exit For
                End If
            Next
            Dim SpT9 As Short
            If SPT = 0 Then
                ' SpT9 is the exponent of the first power of two above SampleCount. For example, SampleCount
                ' = 500 gives SpT9 = 9.
                For t1 = 2 To 16
                    n2 = 2 ^ t1
                    If n2 > EncoderState.SampleCount Then
                        SpT9 = t1
                        Exit For
                    End If
                Next
                ' SegmentIndex picks the direction. 0 pads up to the next power of two and 1
                ' truncates down to the one below, so SampleCount = 500 gives 512 or 256. With any
                ' other SegmentIndex, SPT stays 0 and neither resampling branch further down runs.
                If SignalBuffers.SegmentIndex = 0 Then
                    SPT = 2 ^ SpT9
                End If
                If SignalBuffers.SegmentIndex = 1 Then
                    SPT = 2 ^ (SpT9 - 1)
                End If
            End If
            ' From here SF carries the output sample count, which both header branches store at
            ' byte 5.
            SF = SPT


            ' The progress maximum uses TotalTraceCount as it stands before it is recomputed from
            ' the work file further down.
            pbSave.Maximum = EncoderState.TotalTraceCount + 1
            pbSave.Minimum = 0
            pbSave.Value = 0
            pbSave.Visible = True
            lblPS.Visible = True
            ' The status text is looked up in StringTable and shown through StatusMessages. The
            ' formatted result in Value2 becomes the progress label.
            StatusMessages.StatusText = StringTable.DecodeString(53126)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            lblPS.Text = StatusMessages.SelectedFolderDescription


            ' Lower-cased extension of the opened source file. It decides below whether a new
            ' header is built or the source header is copied, and the two branches are mutually
            ' exclusive.
            np = LCase(Path.GetExtension(EncoderState.OpenedFilePath))

            Dim fn1 As Integer = FreeFile()
            Dim fn3 As Integer
            Dim SP1 As Long
            Dim i, j As Long
            Dim ival As Integer
            Dim fn2 As Integer
            Dim Dt0 As Long
            Dim DtE As Long

            Dim Buf1() As Single
            Dim Mb1() As Byte
            Dim TS As Long
            Dim Val1 As Single

            'write new header
            If np <> StringTable.DecodeString(11753) Then
                ' New header, written field by field at fixed 1-based byte positions: a 0xFF byte
                ' at 1, the Short 1024 at 3, the output sample count at 5 and the Short 16 at 7.
                FileOpen(fn1, _outputFilePath, OpenMode.Binary)
                bl = &HFF
                FilePut(fn1, bl, 1)
                SV = 1024
                FilePut(fn1, SV, 3)
                FilePut(fn1, SF, 5)
                FilePut(fn1, IDT, 7)
                ' Byte 11 is written only when Long07 is nonzero, as a Single converted from it.
                If EncoderState.Long07 <> 0 Then
                    TravUnit1 = EncoderState.Long07
                    FilePut(fn1, TravUnit1, 11)
                End If
                ' Label texts are converted to numbers implicitly. Example: lblScMet = 10,
                ' lblScansBscanGSkip = 200 and Long15 = 20 give 10 / (200 / 20) = 1, stored at
                ' byte 15.
                Val1 = (ActiveForm.lblScMet.Text / (ActiveForm.lblScansBscanGSkip.Text / EncoderState.Long15))
                FilePut(fn1, Val1, 15)
                ' TravUnit is the reciprocal of the interval shown, so 0.05 gives 20. A value of 0
                ' or less leaves byte 19 unwritten.
                If ActiveForm.SampleIntervalLabel.Text > 0 Then
                    TravUnit = 1 / ActiveForm.SampleIntervalLabel.Text
                    FilePut(fn1, TravUnit, 19)
                End If
                ' Here dZ is replaced by the range shown in the window before it is stored at byte
                ' 27.
                dZ = ActiveForm.lblRange.Text
                FilePut(fn1, dZ, 27)
                ' The label text goes at byte 650, and the header records that position at byte 45
                ' and the text length at byte 47, both as Shorts. An empty label leaves all three
                ' unwritten.
                MD = 650
                If SignalBuffers.Label <> "" Then
                    FilePut(fn1, SignalBuffers.Label, MD)
                    SV = MD
                    FilePut(fn1, SV, 45)
                    SV = SignalBuffers.Label.Length
                    FilePut(fn1, SV, 47)
                End If
                FilePut(fn1, gpsta, 55)
                ' Closed here because the output is reopened on a fresh file number for the trace
                ' data below.
                FileClose(fn1)
            End If

            'copy source header
            If np = StringTable.DecodeString(11753) Then
                fn3 = FreeFile()
                FileOpen(fn3, EncoderState.OpenedFilePath, OpenMode.Binary, OpenAccess.Read)
                ' FileGet with a Byte array reads as many bytes as the array holds, here 1026 from
                ' byte 1.
                FileGet(fn3, Vr, 1)
                FileClose(fn3)


                FileOpen(fn1, _outputFilePath, OpenMode.Binary)
                FilePut(fn1, Vr, 1)

                FilePut(fn1, SF, 5)
                ' In this branch dZ is still TimeRangeNs, because the window's range label is read
                ' only in the other branch.
                FilePut(fn1, dZ, 27)


                FilePut(fn1, gpsta, 55)


                bl = 0
                If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                    ActiveForm = EncoderState.ActiveScanForm
                    ' A positive TextFlag is used as the label's position, and SegmentCount zero
                    ' bytes are first written starting there. Example: TextFlag = 700 and
                    ' SegmentCount = 3 zero bytes 700, 701 and 702. Otherwise the label goes at
                    ' 650, as in a new header.
                    If SampleFileConverter.TextFlag > 0 Then
                        MD = SampleFileConverter.TextFlag
                        If SignalBuffers.SegmentCount > 0 Then
                            Dim jn As Long = SignalBuffers.SegmentCount - 1
                            For lx = 0 To jn
                                lpt = SampleFileConverter.TextFlag + lx
                                FilePut(fn1, bl, lpt)
                            Next
                        End If

                    Else
                        MD = 650
                    End If
                    ' Same three writes as in the new header: the text at MD, MD at byte 45 and
                    ' the length at byte 47.
                    If SignalBuffers.Label <> "" Then
                        FilePut(fn1, SignalBuffers.Label, MD)
                        SV = MD
                        FilePut(fn1, SV, 45)
                        SV = SignalBuffers.Label.Length
                        FilePut(fn1, SV, 47)
                    End If

                End If
                FileClose(fn1)
            End If

            fn2 = FreeFile()
            ' WorkFilePath holds the trace records as Singles. Each record is SampleCount + 4 values, which
            ' is (SampleCount + 4) * 4 bytes.
            FileOpen(fn2, EncoderState.WorkFilePath, OpenMode.Binary)

            fn1 = FreeFile()
            ' Reopening the output keeps the header bytes written above. Trace records are then
            ' put at computed byte offsets.
            FileOpen(fn1, _outputFilePath, OpenMode.Binary)

            j = 0
            Dt0 = 0
            DtE = LOF(fn2)
            ' Trace count = file bytes / 4 / (SampleCount + 4). For example, 206400 bytes with SampleCount =
            ' 512 gives 206400 / 4 / 516 = 100 traces.
            EncoderState.TotalTraceCount = DtE \ 4 \ (EncoderState.SampleCount + 4)
            _bufferLength = EncoderState.TotalTraceCount * (EncoderState.SampleCount + 4) - 1

            ' Buf1 gets SampleCount + 4 elements, one whole work-file record, so a single FileGet
            ' fills it.
            SP1 = EncoderState.SampleCount + 4 - 1
            ReDim Buf1(SP1)

            Dt0 = EncoderState.SampleCount - 1
            lx = 0

            Me.Cursor = Cursors.WaitCursor

            ' SegmentStarts gets one slot per trace (upper bound TotalTraceCount). Every slot starts at 0
            ' unless the marker scan below sets it.
            ReDim SignalBuffers.SegmentStarts(EncoderState.TotalTraceCount)
            ' The marker label text is compared with two string-table values. One hands marker
            ' saving to SaveGPSMarc_DZT, and the other runs the record scan below.
            If ActiveForm.lblDrawGPS_Markers.Text = StringTable.DecodeString(9950) Then
                ActiveForm.SaveGPSMarc_DZT()
            End If
            If ActiveForm.lblDrawGPS_Markers.Text = StringTable.DecodeString(12172) Then
                ' With no markers, or with neither label value, every SegmentStarts slot stays 0.
                If EncoderState.MarkerCount > 0 Then
                    Dim jn As Long = EncoderState.TotalTraceCount - 1
                    ' The first Single of each record is compared with AmplitudeMax. Equal gives 1,
                    ' its negation gives 2, and anything else leaves 0.
                    For i = 0 To jn
                        Dt0 = i * (EncoderState.SampleCount + 4)
                        SignalBuffers.SegmentStarts(i) = 0
                        ' Record i starts at byte i * (SampleCount + 4) * 4 + 1. For example, with
                        ' SampleCount = 512, record 3 starts at byte 6193.
                        lpt = i * ((EncoderState.SampleCount + 4) * 4) + 1
                        ' FileGet with a Single reads the 4 bytes at lpt, which is the first value
                        ' of record i.
                        FileGet(fn2, Val1, lpt)
                        If Val1 = EncoderState.AmplitudeMax Then
                            SignalBuffers.SegmentStarts(i) = 1
                        End If
                        If Val1 = EncoderState.AmplitudeMax * -1 Then
                            SignalBuffers.SegmentStarts(i) = 2
                        End If
                    Next
                End If
            End If

            ' 8-bit output: each Single becomes sample + 128, clamped to 0–255. Example: -200
            ' gives 0, 50 gives 178 and 300 gives 255.
            If EncoderState.SampleBitDepth = 8 Then
                pbSave.Maximum = EncoderState.TotalTraceCount + 1
                pbSave.Minimum = 0
                pbSave.Value = 0
                pbSave.Visible = True
                lblPS.Visible = True
                StatusMessages.StatusText = StringTable.DecodeString(53126)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                lblPS.Text = StatusMessages.SelectedFolderDescription

                ' A SampleCount that is already a power of two is written without padding or
                ' truncation.
                If EncoderState.SampleCount = SPT Then
                    _bufferLength = SPT
                    ' Mb1 is dimensioned with upper bound SPT, so it has SPT + 1 bytes.
                    ReDim Mb1(_bufferLength)
                    Dim jn As Long = EncoderState.TotalTraceCount - 1
                    For i = 0 To jn
                        ' DoEvents keeps the window responsive and lets the progress bar repaint
                        ' during the long loop.
                        Application.DoEvents()
                        pbSave.Value = i
                        lpt = i * ((EncoderState.SampleCount + 4) * 4) + 1
                        ' If a record would end past the last byte of the work file, Buf1 is
                        ' shrunk to the Singles that remain so the read stays within the file.
                        If lpt + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(fn2) Then
                            n2 = (LOF(fn2) - lpt) / 4 - 1
                            ReDim Buf1(n2)
                        End If
                        FileGet(fn2, Buf1, lpt)
                        TS = 0
                        Dim jnn As Long = EncoderState.SampleCount - 1
                        For j = 0 To jnn
                            ' Converting the Single sum to Integer rounds to the nearest whole
                            ' number, with halves going to the even value. For example, 49.5 + 128
                            ' = 177.5 becomes 178.
                            ival = Buf1(j) + 128
                            If ival >= 255 Then ival = 255
                            If ival <= 0 Then ival = 0
                            Mb1(TS) = ival
                            TS = TS + 1
                        Next

                        ' MarkTraceHead receives the converted bytes and the trace index before
                        ' they are written.
                        MarkTraceHead(Mb1, i)
                        ' Trace i starts at byte 1025 + i * SampleCount, directly after the 1024-byte
                        ' header.
                        lpt = 1024 + 1 + (i * EncoderState.SampleCount)
                        FilePut(fn1, Mb1, lpt)
                    Next
                    pbSave.Visible = False
                    lblPS.Visible = False
                End If
                If EncoderState.SampleCount <> SPT Then
                    _bufferLength = SPT
                    ReDim Mb1(_bufferLength)
                    pbSave.Maximum = EncoderState.TotalTraceCount + 1
                    pbSave.Minimum = 0
                    pbSave.Value = 0
                    pbSave.Visible = True
                    ' SegmentIndex 0 pads each trace up to SPT samples.
                    If SignalBuffers.SegmentIndex = 0 Then
                        ' Mb1 is prefilled with -AmplitudeMax, clamped to 255, with negatives mapped
                        ' to 128. Only the first SampleCount bytes are overwritten per trace, so bytes
                        ' SampleCount..SPT-1 keep this fill on every trace. For example, with SampleCount =
                        ' 500 and SPT = 512, bytes 500–511 hold the fill.
                        lx = SPT - 1
                        For i = 0 To lx
                            ival = (EncoderState.AmplitudeMax * -1)
                            If ival >= 255 Then ival = 255
                            If ival < 0 Then ival = 128
                            Mb1(i) = ival
                        Next
                        Dim join As Long = EncoderState.TotalTraceCount - 1
                        For i = 0 To join

                            Application.DoEvents()
                            pbSave.Value = i


                            Application.DoEvents()


                            ' Source records are still read SampleCount + 4 Singles apart; only
                            ' the output spacing changes.
                            lpt = i * ((EncoderState.SampleCount + 4) * 4) + 1
                            If lpt + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(fn2) Then
                                n2 = (LOF(fn2) - lpt) / 4 - 1
                                ReDim Buf1(n2)
                            End If
                            FileGet(fn2, Buf1, lpt)
                            TS = 0
                            Dim jnn As Long = EncoderState.SampleCount - 1
                            For j = 0 To jnn
                                ival = Buf1(j) + 128
                                If ival >= 255 Then ival = 255
                                If ival <= 0 Then ival = 0
                                Mb1(TS) = ival
                                TS = TS + 1
                            Next

                            MarkTraceHead(Mb1, i)
                            ' Padded traces are written SPT bytes apart, starting at byte 1025.
                            lpt = 1024 + 1 + (i * SPT)
                            FilePut(fn1, Mb1, lpt)
                        Next
                        ' The range is scaled by the change in sample count and written to byte
                        ' 27, replacing the earlier dZ. For example, TimeRangeNs = 50 with 500 -> 512
                        ' gives 51.2, and with 500 -> 256 gives 25.6.
                        dZ = (SPT * EncoderState.TimeRangeNs) / EncoderState.SampleCount
                        FilePut(fn1, dZ, 27)
                        pbSave.Visible = False
                        lblPS.Visible = False
                    End If
                    ' SegmentIndex 1 truncates: each trace keeps its first SPT samples, and Mb1 is
                    ' reused without a fill.
                    If SignalBuffers.SegmentIndex = 1 Then
                        pbSave.Maximum = EncoderState.TotalTraceCount + 1
                        pbSave.Minimum = 0
                        pbSave.Value = 0
                        pbSave.Visible = True
                        Dim jn As Long = EncoderState.TotalTraceCount - 1
                        For i = 0 To jn

                            Application.DoEvents()
                            pbSave.Value = i
                            Application.DoEvents()
                            lpt = i * ((EncoderState.SampleCount + 4) * 4) + 1
                            If lpt + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(fn2) Then
                                n2 = (LOF(fn2) - lpt) / 4 - 1
                                ReDim Buf1(n2)
                            End If
                            FileGet(fn2, Buf1, lpt)
                            TS = 0
                            ' Only the first SPT samples are converted. SPT is below SampleCount here,
                            ' so Buf1 always has them.
                            Dim jnn As Long = SPT - 1
                            For j = 0 To jnn
                                ival = Buf1(j) + 128
                                If ival >= 255 Then ival = 255
                                If ival <= 0 Then ival = 0
                                Mb1(TS) = ival
                                TS = TS + 1

                            Next
                            MarkTraceHead(Mb1, i)
                            lpt = 1024 + 1 + (i * SPT)
                            FilePut(fn1, Mb1, lpt)
                        Next
                        pbSave.Visible = False
                        lblPS.Visible = False
                        ' As in the padding path, byte 27 is rewritten after all traces. Here the
                        ' factor SPT / SampleCount is below 1.
                        dZ = (SPT * EncoderState.TimeRangeNs) / EncoderState.SampleCount
                        FilePut(fn1, dZ, 27)
                    End If
                End If
            End If 'Bts =8

            ' 16-bit output: each Single becomes sample + 32768, clamped to 0–65535 and stored as
            ' a UShort through BitConverter in the machine's byte order. Example: -1000 gives
            ' 31768, and 40000 gives 65535.
            If EncoderState.SampleBitDepth = 16 Then
                Dim traceint As Integer
                Dim traceshort As UShort
                Dim tracebytes() As Byte
                ' Three 4-byte patterns. One of them is copied into Mb1 bytes 2–5 for each trace,
                ' chosen by its SegmentStarts value of 0, 1 or 2.
                Dim tracebytespos(0 To 3) As Byte
                Dim tracebytesneg(0 To 3) As Byte
                Dim tracebytesspace(0 To 3) As Byte
                tracebytesneg(0) = 0
                tracebytesneg(1) = 0
                tracebytesneg(2) = 0
                tracebytesneg(3) = &H68
                tracebytespos(0) = 0
                tracebytespos(1) = 0
                tracebytespos(2) = 0
                tracebytespos(3) = &H64
                tracebytesspace(0) = 0
                tracebytesspace(1) = 0
                tracebytesspace(2) = 0
                tracebytesspace(3) = &H0
                ' SampleCount equals SPT here, so samples are copied without padding or truncation.
                If EncoderState.SampleCount = SPT Then 'Write 16 bits
                    Dim jn1 As Long
                    ' Each output record uses (SampleCount + 4) * 2 bytes. The + 4 matches the
                    ' per-record extra the source carries.
                    _bufferLength = (EncoderState.SampleCount + 4) * 2
                    ReDim Mb1(_bufferLength)
                    pbSave.Maximum = EncoderState.TotalTraceCount + 1
                    pbSave.Minimum = 0
                    pbSave.Value = 0
                    pbSave.Visible = True
                    lblPS.Visible = True
                    StatusMessages.StatusText = StringTable.DecodeString(53126)
                    StatusMessages.Show2()
                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                    lblPS.Text = StatusMessages.SelectedFolderDescription
                    jn1 = EncoderState.TotalTraceCount - 1
                    For i = 0 To jn1

                        ' Samples are placed two bytes each, starting at byte 4 of Mb1.
                        TS = 4

                        Application.DoEvents()
                        pbSave.Value = i


                        lpt = i * ((EncoderState.SampleCount + 4) * 4) + 1
                        If lpt + (((EncoderState.SampleCount + 4) * 4) - 1) > LOF(fn2) Then
                            n2 = (LOF(fn2) - lpt) / 4 - 1
                            ReDim Buf1(n2)
                        End If
                        FileGet(fn2, Buf1, lpt)
                        ' The loop converts samples 0 through SampleCount - 4. With SampleCount =
                        ' 512 it writes 509 samples into Mb1 bytes 4–1021.
                        Dim jn2 As Long = EncoderState.SampleCount - 4
                        For j = 0 To jn2
                            ' The Single plus 32768 is rounded to Integer with halves going to
                            ' even, before the clamp.
                            traceint = Buf1(j) + 32768
                            If traceint < 0 Then traceint = 0
                            If traceint >= 65535 Then
                                traceshort = 65535
                            Else
                                traceshort = CUShort(traceint)
                            End If
                            tracebytes = BitConverter.GetBytes(traceshort)
                            If i <= UBound(SignalBuffers.SegmentStarts) Then
                                If SignalBuffers.SegmentStarts(i) = 0 Then
                                    Array.Copy(tracebytesspace, 0, Mb1, 2, 4)
                                End If
                                If SignalBuffers.SegmentStarts(i) = 1 Then
                                    Array.Copy(tracebytespos, 0, Mb1, 2, 4)
                                End If
                                If SignalBuffers.SegmentStarts(i) = 2 Then
                                    Array.Copy(tracebytesneg, 0, Mb1, 2, 4)
                                End If
                            End If

                            Array.Copy(tracebytes, 0, Mb1, TS, 2)
                            TS = TS + 2
                        Next
                        ' Trace i is written at byte 1023 + i * SampleCount * 2. For example, with
                        ' SampleCount = 512, trace 2 is written at byte 3071.
                        lpt = 1023 + (i * (EncoderState.SampleCount * 2))
                        FilePut(fn1, Mb1, lpt)
                    Next
                    pbSave.Visible = False
                    lblPS.Visible = False
                End If
                If EncoderState.SampleCount <> SPT Then 'not equal to
                    ' Buf1 is reset to one full record before resampling starts.
                    ReDim Buf1(SP1)
                    _bufferLength = (SPT + 4) * 2
                    ReDim Mb1(_bufferLength)
                    ' Fills Mb1 with SPT copies of 0x7FFF, two bytes each, starting at byte 0.
                    TS = 0
                    Dim jn1 As Long = SPT - 1
                    For i = 0 To jn1
                        traceshort = &H7FFF
                        tracebytes = BitConverter.GetBytes(traceshort)
                        Array.Copy(tracebytes, 0, Mb1, TS, 2)
                        TS = TS + 2
                    Next

                    ' SegmentIndex 0 pads each trace to SPT samples, using the status text at
                    ' 53141.
                    If SignalBuffers.SegmentIndex = 0 Then
                        pbSave.Maximum = EncoderState.TotalTraceCount + 1
                        pbSave.Minimum = 0
                        pbSave.Value = 0
                        pbSave.Visible = True
                        lblPS.Visible = True
                        StatusMessages.StatusText = StringTable.DecodeString(53141)
                        StatusMessages.Show2()
                        StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                        lblPS.Text = StatusMessages.SelectedFolderDescription
                        _bufferLength = (SPT + 4) * 2
                        ReDim Mb1(_bufferLength)
                        traceshort = &H7FFE
                        Dim jn2 As Long = EncoderState.TotalTraceCount - 1
                        For i = 0 To jn2
                            Application.DoEvents()
                            TS = 4

                            pbSave.Value = i
                            Application.DoEvents()
                            lpt = i * ((EncoderState.SampleCount + 4) * 4) + 1
                            ' Buf1 is set back to one full record on every trace, because the
                            ' ReDim Preserve below grows it to SPT + 1 elements.
                            ReDim Buf1(SP1)
                            If lpt + (((EncoderState.SampleCount + 4) * 4)) - 1 > LOF(fn2) Then
                                n2 = (LOF(fn2) - lpt) / 4 - 1
                                ReDim Buf1(n2)
                            End If
                            FileGet(fn2, Buf1, lpt)

                            ' Buf1 is grown to SPT, and values from SampleCount - 4 up are zeroed, so
                            ' the padded tail converts to the mid-scale 32768. For example, with
                            ' SampleCount = 500 and SPT = 512, indices 496–511 are zeroed.
                            ReDim Preserve Buf1(SPT)

                            Dim jn3 As Long = SPT - 1
                            For j = EncoderState.SampleCount - 4 To jn3
                                Buf1(j) = 0.0F
                            Next
                            Dim jn4 As Long = SPT - 4
                            ' Converts SPT - 3 values from Mb1 byte 4 onward. With SampleCount =
                            ' 500 and SPT = 512 that is 509 values, and the last 13 (indices
                            ' 496–508) come from the zeroed tail, each writing 32768.
                            For j = 0 To jn4
                                traceint = Buf1(j) + 32768
                                If traceint < 0 Then traceint = 0
                                If traceint >= 65535 Then
                                    traceshort = 65535
                                Else
                                    traceshort = CUShort(traceint)
                                End If
                                tracebytes = BitConverter.GetBytes(traceshort)
                                If i <= UBound(SignalBuffers.SegmentStarts) Then
                                    If SignalBuffers.SegmentStarts(i) = 0 Then
                                        Array.Copy(tracebytesspace, 0, Mb1, 2, 4)
                                    End If
                                    If SignalBuffers.SegmentStarts(i) = 1 Then
                                        Array.Copy(tracebytespos, 0, Mb1, 2, 4)
                                    End If
                                    If SignalBuffers.SegmentStarts(i) = 2 Then
                                        Array.Copy(tracebytesneg, 0, Mb1, 2, 4)
                                    End If
                                End If

                                Array.Copy(tracebytes, 0, Mb1, TS, 2)
                                TS = TS + 2
                            Next
                            ' Padded 16-bit traces are spaced SPT * 2 bytes apart instead of
                            ' SampleCount * 2.
                            lpt = 1023 + (i * (SPT * 2))
                            FilePut(fn1, Mb1, lpt)
                        Next
                        ' The range is rescaled as in the 8-bit padding path once every trace is
                        ' written.
                        dZ = (SPT * EncoderState.TimeRangeNs) / EncoderState.SampleCount
                        FilePut(fn1, dZ, 27)
                        pbSave.Visible = False
                        lblPS.Visible = False
                    End If
                    ' SegmentIndex 1 truncates: only the first SPT - 3 samples of each record are
                    ' converted, which is 253 when SPT = 256.
                    If SignalBuffers.SegmentIndex = 1 Then
                        _bufferLength = (SPT + 4) * 2
                        ReDim Mb1(_bufferLength)
                        pbSave.Maximum = EncoderState.TotalTraceCount + 1
                        pbSave.Minimum = 0
                        pbSave.Value = 0
                        pbSave.Visible = True
                        lblPS.Visible = True
                        StatusMessages.StatusText = StringTable.DecodeString(53156)
                        StatusMessages.Show2()
                        StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                        lblPS.Text = StatusMessages.SelectedFolderDescription
                        Dim jn2 As Long = EncoderState.TotalTraceCount - 1
                        For i = 0 To jn2
                            TS = 4

                            Application.DoEvents()
                            pbSave.Value = i
                            Application.DoEvents()
                            lpt = i * ((EncoderState.SampleCount + 4) * 4) + 1
                            ' When truncating, SPT is below SampleCount, so a full record already holds
                            ' every sample read by the loop below.
                            If lpt + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(fn2) Then
                                n2 = (LOF(fn2) - lpt) / 4 - 1
                                ReDim Buf1(n2)
                            End If
                            FileGet(fn2, Buf1, lpt)
                            Dim jn3 As Long = SPT - 4
                            For j = 0 To jn3
                                traceint = Buf1(j) + 32768
                                If traceint < 0 Then traceint = 0
                                If traceint >= 65535 Then
                                    traceshort = 65535
                                Else
                                    traceshort = CUShort(traceint)
                                End If
                                tracebytes = BitConverter.GetBytes(traceshort)
                                If i <= UBound(SignalBuffers.SegmentStarts) Then
                                    If SignalBuffers.SegmentStarts(i) = 0 Then
                                        Array.Copy(tracebytesspace, 0, Mb1, 2, 4)
                                    End If
                                    If SignalBuffers.SegmentStarts(i) = 1 Then
                                        Array.Copy(tracebytespos, 0, Mb1, 2, 4)
                                    End If
                                    If SignalBuffers.SegmentStarts(i) = 2 Then
                                        Array.Copy(tracebytesneg, 0, Mb1, 2, 4)
                                    End If
                                End If

                                Array.Copy(tracebytes, 0, Mb1, TS, 2)
                                TS = TS + 2
                            Next
                            lpt = 1023 + (i * (SPT * 2))
                            FilePut(fn1, Mb1, lpt)
                        Next
                        dZ = (SPT * EncoderState.TimeRangeNs) / EncoderState.SampleCount
                        FilePut(fn1, dZ, 27)
                    End If
                    pbSave.Visible = False
                    lblPS.Visible = False
                End If
            End If ' bts =16
            ' Both files are closed before the completion message, so the output is fully written
            ' when the message appears.
            FileClose(fn2)
            FileClose(fn1)
            StatusMessages.StatusText = StringTable.DecodeString(16395)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            ' MsgBox blocks until it is dismissed. The cursor and progress controls are reset only
            ' after that.
            MsgBox(StatusMessages.SelectedFolderDescription)

            pbSave.Visible = False
            lblPS.Visible = False
            Me.Cursor = Cursors.Default
        End If
        Exit Sub
Err_Hand:
        ' FileClose with no arguments closes every file opened through FileOpen, whichever step
        ' raised the error.
        FileClose()
        ' After the error message is shown, the cursor and progress controls are restored the same
        ' way as on success.
        StatusMessages.StatusText = StringTable.DecodeString(18477)
        StatusMessages.Show2()
        MsgBox(StatusMessages.Value2)
        Me.Cursor = Cursors.Default
        pbSave.Visible = False
        lblPS.Visible = False
    End Sub

End Class

End Namespace
