' Writes the active scan to _outputFilePath as one binary file. A fixed header comes first, built
' at set 1-based byte positions from the active MainForm's labels and shared state. Each record of
' the working file follows, converted from Singles to clamped 16-bit Shorts in equal slots from
' byte 1500. Later passes add marker codes and three extra values in front of each slot, then
' optional grid rows as text. SegmentStarts is filled by the trace loop and read by the marker
' pass, so the passes must run in this order. The remaining handlers refresh shared state from the
' active MainForm before opening a dialog or starting a crop mode.
Imports System.IO
Imports System.Math
Imports Infragistics.Win.Misc
Imports App

Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Private Sub SaveDataFile()
        ' Errors do not stop the save: each failing statement is skipped and execution continues
        ' with the next one; only a missing working file or a failed trace stops it.
        On Error Resume Next
        Dim jj As Long
        Dim z As Long
        Dim d As Long
        Dim i As Long
        Dim fileGPR As Integer
        Dim ii As Integer
        Dim iy As Integer
        Dim fil As Long
        Dim fis As Long
        Dim tk As Long
        Dim uBound As Integer
        Dim data(0) As Single
        Dim idata(0) As Short
        Dim lbufmax As Integer
        Dim newBufsize As Integer
        Dim Text As String = Space(250)
        Dim hlengs As Short
        Dim firstN As Long
        Dim item As Short
        Dim shFile As Integer
        Dim gains(6) As Short
        Dim gain As Single
        Dim Main As MainForm


        ' Binary mode does not shorten an existing file, so an old file is deleted first;
        ' otherwise its bytes would remain past the new end.
        If File.Exists(_outputFilePath) Then Kill(_outputFilePath)

        ' Every field in this format is zero-padded, so the title always has the same width; hh is
        ' the 12-hour clock.
        BinaryDataLoader.DataTitle = DateTime.Now.ToString("dd.MM.yyyy hh:mm:ss:ff")


        tk = 1

        ' The child that is active now is stored in EncoderState, so the header and the trace copy
        ' both use the same scan.
        EncoderState.ActiveScanForm = ActiveMdiChild

        ' The header is written only when the active child is a MainForm. Otherwise the trace copy
        ' below still runs, using whatever WorkFilePath already held.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Main = EncoderState.ActiveScanForm
            Text = Main.txtText.Text
            ' FreeFile returns the next unused file number. Each handle is taken just before its
            ' FileOpen so that two calls never return the same number.
            fileGPR = FreeFile()

            FileOpen(fileGPR, _outputFilePath, OpenMode.Binary)
            EncoderState.WorkFilePath = Main.lblTempF.Text
            EncoderState.ByteCode01 = Main.lblSystem.Text
            BinaryDataLoader.ChannelMode = CShort(Main.lblSampl.Text)

            shFile = FreeFile()
            Err.Clear()
            ' Error 53 is the standard "File not found", so MsgBox shows that text through
            ' Err.Description.
            If Not File.Exists(EncoderState.WorkFilePath) Then Err.Raise(53)
            ' A missing working file stops the save: the error is shown and no file is left at the
            ' target (Binary mode would make an empty working file and save a header only).
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                FileClose(fileGPR)
                Kill(_outputFilePath)
                Exit Sub
            End If
            FileOpen(shFile, EncoderState.WorkFilePath, OpenMode.Binary)

            ' Each source record is SampleCount samples plus 4 extra Singles. For example, SampleCount = 512
            ' gives 516 Singles, which is 2064 bytes per record.
            hlengs = CShort(EncoderState.SampleCount + 4 - 1)
            ReDim data(hlengs)

            uBound = BinaryDataLoader.ChannelMode + 20
            ReDim idata(uBound)

            ' This flag is written at byte 78 and matches the later pass, which writes the three
            ' extra values per trace only when IsReady is true.
            If AppSettings3.IsReady Then
                EncoderState.ByteCode02 = 1
            Else
                EncoderState.ByteCode02 = 0
            End If

            BinaryDataLoader.DisplayMode = CByte(Main.lblAmountP.Text)

            If BinaryDataLoader.DisplayMode > 0 Then
                ' The first DisplayMode items of lstGain are copied to the same indexes in gains.
                For jj = 0 To BinaryDataLoader.DisplayMode - 1
                    gains(jj) = Main.lstGain.Items.Item(jj)
                Next


            End If
            BinaryDataLoader.Stride = CShort(Main.lblBackGr.Text)

            BinaryDataLoader.TimeOffset = CSng(Main.lblDconst.Text)
            BinaryDataLoader.Tolerance = CSng(0.1)
            BinaryDataLoader.Signature = Chr(40) & Chr(1) & Chr(0) & Chr(0)

            ' In Binary mode the record number of FilePut is a 1-based byte position, so every
            ' header field sits at a fixed offset.
            FilePut(fileGPR, BinaryDataLoader.Signature, 1, False)
            FilePut(fileGPR, BinaryDataLoader.Tolerance, 5)
            FilePut(fileGPR, BinaryDataLoader.DataTitle, 9, False)
            FilePut(fileGPR, BinaryDataLoader.ChannelMode, 30)


            ' iy = lblScMet / (lblScansBscanGSkip / Long15). For example, 10 / (2 / 4) gives 20.
            ' CInt rounds any fraction to the nearest whole number.
            iy = CInt(CDbl(Main.lblScMet.Text) / (CDbl(Main.lblScansBscanGSkip.Text) / EncoderState.Long15))
            FilePut(fileGPR, iy, 32)

            BinaryDataLoader.FrameCount = CShort(Main.lblScanSec.Text)
            FilePut(fileGPR, BinaryDataLoader.FrameCount, 34)

            BinaryDataLoader.GainLeft = CSng(Main.lblRange.Text)
            FilePut(fileGPR, BinaryDataLoader.GainLeft, 36)

            ' GainRight is not assigned here, so it is written with whatever value it already
            ' holds.
            FilePut(fileGPR, BinaryDataLoader.GainRight, 40)

            BinaryDataLoader.MinLevel = CSng(Main.lblHPIIR.Text)
            FilePut(fileGPR, BinaryDataLoader.MinLevel, 44)

            BinaryDataLoader.TimeOffset = EncoderState.Factor08
            FilePut(fileGPR, BinaryDataLoader.TimeOffset, 48)

            BinaryDataLoader.MaxLevel = CSng(Main.lblLPIIR.Text)
            FilePut(fileGPR, BinaryDataLoader.MaxLevel, 52)

            BinaryDataLoader.RecordType = CShort(EncoderState.Factor11)
            FilePut(fileGPR, BinaryDataLoader.RecordType, 56)


            ' The gain fields are written only when TraceCount > 0. Entries of gains past
            ' DisplayMode stay 0. They are not packed because bytes 69..79 hold Stride, MarkerCount and
            ' the system fields.
            If SampleFileConverter.TraceCount > 0 Then
                FilePut(fileGPR, SampleFileConverter.TraceCount, 58)
                ' Each Short gain is copied into the Single gain before it is written, so every
                ' gain field is stored as 4 bytes.
                gain = gains(0)
                FilePut(fileGPR, gain, 60)
                gain = gains(1)
                FilePut(fileGPR, gain, 64)
                gain = gains(2)
                FilePut(fileGPR, gain, 81)
                gain = gains(3)
                FilePut(fileGPR, gain, 86)
                gain = gains(4)
                FilePut(fileGPR, gain, 91)
                gain = gains(5)
                FilePut(fileGPR, gain, 96)
            End If

            FilePut(fileGPR, BinaryDataLoader.Stride, 69)

            ' MarkerCount also decides whether the trace loop looks for markers and whether the
            ' marker pass runs.
            EncoderState.MarkerCount = CInt(Main.lblMarkerAm.Text)
            FilePut(fileGPR, EncoderState.MarkerCount, 71)

            ' When the code is 255, the field at byte 76 holds the text from lblSystemU instead of
            ' the code itself.
            If EncoderState.ByteCode01 = 255 Then
                BinaryDataLoader.WaveformName = Main.lblSystemU.Text
                FilePut(fileGPR, BinaryDataLoader.WaveformName, 76, False)
            Else
                FilePut(fileGPR, EncoderState.ByteCode01, 76)
            End If

            FilePut(fileGPR, EncoderState.ByteCode02, 78)

            ' In VB a string compared with Nothing is treated as empty, so an empty txtText writes
            ' no comment text and no length.
            If Text <> Nothing Then

                Dim str As String
                Dim len As Byte
                str = Nothing
                ' The text is cut to at most 250 characters, so the length always fits in a Byte.
                ' For example, "Line A" fills bytes 101 to 106, and 6 is stored at byte 359.
                If Text.Length < 250 Then
                    str = Text
                    len = str.Length
                Else
                    str = Text.Substring(0, 250)
                    len = 250
                End If

                FilePut(fileGPR, str, 101, False)
                FilePut(fileGPR, len, 359)

            End If

            FileClose(fileGPR)
            FileClose(shFile)
        End If

        Cursor = Cursors.WaitCursor

        ' Errors skipped while the header was written are cleared here; otherwise the first check
        ' inside the loop would end the trace copy at once.
        Err.Clear()
        fileGPR = FreeFile()
        FileOpen(fileGPR, EncoderState.WorkFilePath, OpenMode.Binary)
        fis = LOF(fileGPR)
        ' Record count = file length / bytes per record, rounded by CInt. For example, 20640 bytes
        ' with SampleCount = 512 gives 20640 / 2064 = 10 traces.
        EncoderState.TotalTraceCount = CInt(fis / ((EncoderState.SampleCount + 4) * 4))

        ii = FreeFile()
        FileOpen(ii, _outputFilePath, OpenMode.Binary)

        ' Output trace z (1-based) starts at 1500 + (z - 1) * uBound * 2. For example, SampleCount = 512
        ' gives uBound 532, a slot of 1064 bytes, trace 1 at byte 1500 and trace 2 at byte 2564.
        uBound = CInt(EncoderState.SampleCount + 20)
        ReDim idata(uBound - 1)

        ' ReDim resets every flag to 0. Slot z - 1 holds the marker flag of trace z.
        ReDim SignalBuffers.SegmentStarts(EncoderState.TotalTraceCount)

        pbSave.Maximum = EncoderState.TotalTraceCount + 1
        pbSave.Minimum = 0
        pbSave.Value = 0
        pbSave.Visible = True

        For z = 1 To EncoderState.TotalTraceCount
            If Err.Number <> 0 Then Exit For

            ' DoEvents lets the progress bar and trace label repaint while this long loop runs.
            Application.DoEvents()

            pbSave.Value = z - 1

            UltraLabel8.Text = z

            ' This is the 1-based byte offset of source record z. For example, record 2 with
            ' SampleCount = 512 starts at 2064 + 1 = 2065.
            firstN = ((z - 1) * ((EncoderState.SampleCount + 4) * 4) + 1)
            If firstN + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fileGPR) Then
                ' When the last record is shorter than a full record, data is shrunk to the
                ' remaining Singles so that FileGet does not read past the end of the file.
                fil = ((LOF(fileGPR) - firstN) / 4) - 1
                ReDim data(fil)
            End If

            ' False means no array descriptor is read, so the bytes fill the elements of data in
            ' order.
            FileGet(fileGPR, data, firstN, False)
            ' A record is a marker when its first value equals +AmplitudeMax (flag 1) or -AmplitudeMax
            ' (flag 2). Markers are detected only when the marker count from lblMarkerAm is
            ' positive.
            If EncoderState.MarkerCount > 0 Then
                If data(0) = EncoderState.AmplitudeMax Then
                    SignalBuffers.SegmentStarts(z - 1) = 1
                End If
                If data(0) = EncoderState.AmplitudeMax * -1 Then
                    SignalBuffers.SegmentStarts(z - 1) = 2
                End If
            End If
            ' SampleBitDepth gives the source sample width. In each branch, values are scaled to 16 bits
            ' and clamped to ±32767. In the 32 branch, a sample equal to AmplitudeMax becomes 32767.
            ' In the 8 branch, 127 becomes 32767.
            If EncoderState.SampleBitDepth = 32 Then
                ' For example, AmplitudeMax = 1000 gives sc ≈ 0.0305. A sample of 500 becomes
                ' about 16384, and 1200 becomes about 39320, which is clamped to 32767.
                Dim sc As Single = EncoderState.AmplitudeMax / 32767
                For j As Long = 0 To EncoderState.SampleCount - 1
                    fil = CLng(data(j) / sc)
                    If fil > 32767 Then fil = 32767
                    If fil < -32767 Then fil = -32767
                    idata(j) = fil
                Next
            End If
            ' Sixteen-bit values are kept as they are; CLng only rounds them to whole numbers.
            If EncoderState.SampleBitDepth = 16 Then
                For j As Long = 0 To EncoderState.SampleCount - 1
                    fil = CLng(data(j))
                    If fil > 32767 Then fil = 32767
                    If fil < -32767 Then fil = -32767
                    idata(j) = fil
                Next
            End If
            ' For example, a sample of 64 becomes 64 × 32767 / 127 ≈ 16513.
            If EncoderState.SampleBitDepth = 8 Then
                For j As Long = 0 To EncoderState.SampleCount - 1
                    fil = CLng(data(j) * 32767 / 127)
                    If fil > 32767 Then fil = 32767
                    If fil < -32767 Then fil = -32767
                    idata(j) = fil
                Next
            End If


            ' Only the first SampleCount entries of idata are filled, so each write also puts 40
            ' zero bytes in front of the next trace's samples. The marker pass and the extra-value
            ' pass later write into those 40 bytes.
            firstN = 1500 + ((z - 1) * (uBound * 2))
            FilePut(ii, idata, firstN, False)


            tk = tk + uBound
        Next
        ' lbufmax is one byte past the end of the last slot, where the grid text starts. For
        ' example, 10 traces of 512 samples give 11076 + 1064 + 1 = 12141.
        lbufmax = firstN + (uBound * 2) + 1

        item = -32767
        ' MarkerCodeA is not set in this method, so flag 1 writes whatever value it already holds.
        BinaryDataLoader.MarkerCodeB = -16500

        newBufsize = 1500

        If EncoderState.MarkerCount <> 0 Then
            For z = 0 To EncoderState.TotalTraceCount - 1
                i = z
                If SignalBuffers.SegmentStarts(i) = 1 Then
                    ' The code goes into the 40 bytes just before the samples of trace z. For
                    ' example, with SampleCount = 512 that is byte 1460 + 1064 × z, so byte 1460
                    ' for z = 0.
                    newBufsize = 1500 + (EncoderState.SampleCount * 2 + 40) * z
                    firstN = newBufsize - 40
                    FilePut(ii, BinaryDataLoader.MarkerCodeA, firstN)

                End If
                If SignalBuffers.SegmentStarts(i) = 2 Then
                    newBufsize = 1500 + (EncoderState.SampleCount * 2 + 40) * z
                    firstN = newBufsize - 40
                    FilePut(ii, BinaryDataLoader.MarkerCodeB, firstN)

                End If
            Next
        End If

        pbSave.Maximum = EncoderState.TotalTraceCount + 1
        pbSave.Minimum = 0
        pbSave.Value = 0
        pbSave.Visible = True

        If AppSettings3.IsReady Then

            For d = 0 To EncoderState.TotalTraceCount - 1
                pbSave.Value = d
                Application.DoEvents()

                ' This pass stops at a short final record; it does not read part of one as the
                ' trace loop does.
                firstN = ((d) * ((EncoderState.SampleCount + 4) * 4) + 1)

                If firstN + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fileGPR) Then Exit For

                FileGet(fileGPR, data, firstN, False)

                newBufsize = 1500 + (EncoderState.SampleCount * 2 + 40) * d
                firstN = newBufsize - 38
                ' The three Singles after each record's samples are written as 8-byte Doubles at
                ' offsets -38, -30 and -22 from the sample start, placed after the marker code at
                ' -40.
                FilePut(ii, CDbl(data(EncoderState.SampleCount)), firstN)
                firstN = newBufsize - 30
                FilePut(ii, CDbl(data(EncoderState.SampleCount + 1)), firstN)
                firstN = newBufsize - 22
                FilePut(ii, CDbl(data(EncoderState.SampleCount + 2)), firstN)

            Next

        End If

        If Globals.ReadStatus > 0 Then

            If Globals.ReadStatus > 0 Then
                ' The row count goes to byte 530, the column count to 534, and the start of the
                ' text (lbufmax) to 519, so a reader can find the rows.
                FilePut(ii, Globals.ReadStatus, 530)
                FilePut(ii, Globals.ColumnCount, 534)
                FilePut(ii, lbufmax, 519)
            Else
                FilePut(ii, 0, 530)
                FilePut(ii, 0, 534)
            End If


            pbSave.Maximum = Globals.ReadStatus + 1
            pbSave.Minimum = 0
            pbSave.Value = 0
            pbSave.Visible = True

            Dim cur_llen As Long
            cur_llen = lbufmax
            Dim Save_line As String
            For d = 0 To Globals.ReadStatus - 1
                pbSave.Value = d
                Application.DoEvents()
                Save_line = "FF FE "
                ' Each row has ColumnCount + 1 cells, because the loop runs from 0 to ColumnCount
                ' inclusive.
                For j As Long = 0 To Globals.ColumnCount
                    Save_line = Save_line & " , " & Globals.Grid(d, j)
                Next
                Save_line = Save_line & " FF FE 50 49 4D 54   16 "
                FilePut(ii, Save_line, cur_llen, False)
                ' Rows follow one another with a gap of one byte. For example, a row of length 38
                ' that starts at 12141 puts the next row at 12180.
                cur_llen = cur_llen + Len(Save_line) + 1
            Next
        End If

        pbSave.Visible = False
        lblPS.Visible = False

        ' A trace that fails, such as a record cut short within its samples, stops the save: the
        ' error is shown and the partly written file is deleted, not reported as saved.
        If Err.Number <> 0 Then
            ' Both handles are closed before Kill, because Kill fails on a file that is still
            ' open.
            FileClose(ii)
            FileClose(fileGPR)
            MsgBox(Err.Description)
            Kill(_outputFilePath)
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' The message box shows the text that StatusMessages puts in Value2 after Show2 runs.
        StatusMessages.StatusText = "Packet_Complex"
        StatusMessages.Show2()
        StatusMessages.SelectedFolderDescription = StatusMessages.Value2
        MsgBox(StatusMessages.SelectedFolderDescription)

        ' On success the handles are closed only after the message box has been dismissed.
        FileClose(ii)
        FileClose(fileGPR)
        Cursor = Cursors.Default
    End Sub


    Private Sub OnSettingsMenuClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbSkip.Click
        ShowSkipDialog()
    End Sub

    ''' <summary>
    ''' This does nothing unless the active child is a MainForm. Global settings and WorkFilePath are
    ''' refreshed from that child before the modal dialog opens.
    ''' </summary>
    Private Sub ShowSkipDialog()
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim child As MainForm = EncoderState.ActiveScanForm
            child.GetGlobalSettings()
            EncoderState.WorkFilePath = child.lblTempF.Text
            child.lblDistCalc.Text = StringTable.DecodeString(12172)
            ' ShowDialog blocks until the dialog closes; its result is not read.
            Dim result As DialogResult = My.Forms.dlgSkip.ShowDialog()
        End If
    End Sub

    Private Sub OnAnalysisMenuClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ShowAnalysisDialog()
    End Sub

    ''' <summary>
    ''' Works like ShowSkipDialog but opens dlgSurface and leaves lblDistCalc unchanged.
    ''' </summary>
    Private Sub ShowAnalysisDialog()
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim child As MainForm = EncoderState.ActiveScanForm
            child.GetGlobalSettings()
            EncoderState.WorkFilePath = child.lblTempF.Text
            Dim result As DialogResult = My.Forms.dlgSurface.ShowDialog()
        End If
    End Sub


    Private Sub OnCropButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCrop.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        ' The cut mode is unchecked first so that it and the crop mode are never both checked.
        If Not btnCut.Checked = False Then btnCut.Checked = False
        btnCrop.Checked = True
        Call CallCrop()

    End Sub


    Private Sub OnHorizontalCropButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HorizontalCropButton.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If Not btnCut.Checked = False Then btnCut.Checked = False
        HorizontalCropButton.Checked = True
        ' btnCut is unchecked as in the crop handler, and then horizontal cropping starts through
        ' CallGorCrop.
        Call CallGorCrop()
    End Sub
End Class
End Namespace
