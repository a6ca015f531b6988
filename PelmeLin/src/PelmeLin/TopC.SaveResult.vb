' Exports the work file as a new binary radar file, reopens it in the main window, and runs the
' export dialog's controls. ExportRadarData first writes a header from BinaryDataLoader and
' Globals at fixed byte positions. It then makes three passes over the records at
' Globals.WorkFilePath: one converts each trace to 16-bit samples, one stamps marker codes before
' flagged traces, and one copies three extra values per trace. The passes share SegmentStarts,
' which the first pass fills and the second reads, and a trace layout derived from SampleCount, so
' SampleCount must not change during an export. The remaining handlers switch cursors over
' PictureBox1, open TopFormat, enable OK only while RadioButton1 is unchecked, and rewrite control
' texts from their Tags.
Namespace PelmeLin

Partial Public Class TopC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overwrites the file chosen in SaveDialog, closes this form with OK and opens the new file
    ''' through MDIParent1. It also changes BinaryDataLoader fields such as DataTitle, ChannelMode,
    ''' FrameCount and RecordType.
    ''' </summary>
    Private Sub ExportRadarData()


        Dim i As Long
        Dim k As Long

        Dim j As Long
        Dim y() As Single
        Dim z() As Int16

        Dim TV As Int32

        Dim SegyHeadText As String = Space(250)

        ' Nothing here assigns this array, so the six Singles written from it at positions 60 to
        ' 96 are zero.
        Dim SegyHead(6) As Int16

        Dim SEGYFName As String

        Dim FF1 As Integer


        SEGYFName = SaveDialog.FileName

        If System.IO.File.Exists(SEGYFName) Then Kill(SEGYFName)

        Dim ii As Single

        Dim sr As Long
        Dim TrHeadStart As Integer
        Dim TrHeadEnd As Integer

        Dim DataStrIndex As Long

        Dim DataStrLen As Short

        Dim TraceNo As Long
        Dim TrValue As Double
        Dim ValIndex As Integer


        Dim CurDate As Date = Date.Now
        ' The title is the current time, formatted with a pattern from StringTable, and it is
        ' written at position 9.
        App.BinaryDataLoader.DataTitle = CurDate.ToString(App.StringTable.DecodeString(16374))

        DataStrIndex = 1

        FF1 = FreeFile()
        FileOpen(FF1, SEGYFName, OpenMode.Binary)
        Dim FF2 As Integer
        FF2 = FreeFile()

        FileOpen(FF2, App.Globals.WorkFilePath, OpenMode.Binary)

        ' Each work-file record holds SampleCount + 4 Singles: the samples, then extra values, of
        ' which the last pass copies three.
        DataStrLen = (App.Globals.SampleCount + 4)

        ReDim y(DataStrLen - 1)
        TrHeadEnd = (App.BinaryDataLoader.ChannelMode + 20)
        ReDim z(TrHeadEnd)

        App.AppSettings3.IsReady = True
        ' IsReady is set just before the test, so ByteCode02 is 1 on every export and position 78
        ' receives 1.
        If App.AppSettings3.IsReady Then App.Globals.ByteCode02 = 1 Else App.Globals.ByteCode02 = 0

        App.BinaryDataLoader.Tolerance = 0.1

        ' FilePut positions in the header are 1-based byte offsets into the output file, and each
        ' field is written in its declared binary width.
        FilePut(FF1, App.BinaryDataLoader.Signature, 1)

        FilePut(FF1, App.BinaryDataLoader.Tolerance, 5)

        FilePut(FF1, App.BinaryDataLoader.DataTitle, 9)

        ' CShort throws OverflowException if SampleCount exceeds 32767. The same holds for Long07 and
        ' Factor11 below.
        App.BinaryDataLoader.ChannelMode = CShort(App.Globals.SampleCount)
        FilePut(FF1, App.BinaryDataLoader.ChannelMode, 30)

        TV = CInt(App.Globals.ScansPerMeter)

        FilePut(FF1, TV, 32)

        App.BinaryDataLoader.FrameCount = CShort(App.Globals.Long07)
        FilePut(FF1, App.BinaryDataLoader.FrameCount, 34)

        App.BinaryDataLoader.GainLeft = App.Globals.TimeRangeNs
        FilePut(FF1, App.BinaryDataLoader.GainLeft, 36)

        FilePut(FF1, App.BinaryDataLoader.GainRight, 40)

        FilePut(FF1, App.BinaryDataLoader.MinLevel, 44)

        App.BinaryDataLoader.TimeOffset = App.Globals.Factor08
        FilePut(FF1, App.BinaryDataLoader.TimeOffset, 48)


        FilePut(FF1, App.BinaryDataLoader.MaxLevel, 52)

        App.BinaryDataLoader.RecordType = CShort(App.Globals.Factor11)

        FilePut(FF1, App.BinaryDataLoader.RecordType, 56)


        ' The trace count and the six Singles are written only when TraceCount is positive.
        ' Otherwise those positions are left as gaps.
        If App.SampleFileConverter.TraceCount > 0 Then

            FilePut(FF1, App.SampleFileConverter.TraceCount, 58)

            ii = SegyHead(0)
            FilePut(FF1, ii, 60)
            ii = SegyHead(1)
            FilePut(FF1, ii, 64)
            ii = SegyHead(2)
            FilePut(FF1, ii, 81)
            ii = SegyHead(3)
            FilePut(FF1, ii, 86)
            ii = SegyHead(4)
            FilePut(FF1, ii, 91)
            ii = SegyHead(5)
            FilePut(FF1, ii, 96)
        End If

        FilePut(FF1, App.BinaryDataLoader.Stride, 69)

        FilePut(FF1, App.Globals.MarkerCount, 71)

        ' A ByteCode01 of 255 is written as WaveformName set to 30, and any other value is written
        ' unchanged.
        If App.Globals.ByteCode01 = 255 Then
            App.BinaryDataLoader.WaveformName = 30
            FilePut(FF1, App.BinaryDataLoader.WaveformName, 76, False)
        Else
            FilePut(FF1, App.Globals.ByteCode01, 76)
        End If

        FilePut(FF1, App.Globals.ByteCode02, 78)

        ' SegyHeadText comes from Space(250), so this block runs and writes the text from position
        ' 100, ending before the trace area at 1500.
        If SegyHeadText <> "" Then

            FilePut(FF1, SegyHeadText, 100, False)

        End If

        ' The header is finished at this point, and the trace passes reopen the same two files
        ' under new file numbers.
        FileClose(FF1)
        FileClose(FF2)

        Cursor = Cursors.WaitCursor

        Dim FF3 As Integer
        FF3 = FreeFile()


        FileOpen(FF3, App.Globals.WorkFilePath, OpenMode.Binary)

        Dim FF0 As Integer
        FF0 = FreeFile()


        FileOpen(FF0, SEGYFName, OpenMode.Binary)
        ' ChannelMode now holds SampleCount, so z is resized from SampleCount. The earlier size came from
        ' the previous ChannelMode.
        TrHeadEnd = (App.Globals.SampleCount + 20)
        ReDim z(TrHeadEnd)

        'scheck
        App.SignalBuffers.SegmentStarts = New Int64(App.Globals.TotalTraceCount) {}

        ' Maximum is one more than the largest k the loops assign, so setting Value stays within
        ' range.
        PrBar.Maximum = App.Globals.TotalTraceCount + 1
        PrBar.Minimum = 0
        PrBar.Value = 0
        PrBar.Visible = True


        ' First pass: reads each record, flags markers in SegmentStarts, which is a fresh zeroed
        ' array of TotalTraceCount + 1 entries, converts the samples to Int16 and writes the
        ' block.
        For k = 0 To App.Globals.TotalTraceCount - 1

            Application.DoEvents()
            PrBar.Value = k
            Application.DoEvents()
            ' Each source record holds SampleCount + 4 Singles of 4 bytes, and FileGet positions are
            ' 1-based. With SampleCount = 512 a record is 2064 bytes, so trace 1 is read from byte
            ' 2065.
            j = k * (App.Globals.SampleCount + 4) * 4 + 1

            ' The loop stops at the first record that would run past the end of the work file, so
            ' a short file yields fewer output traces and leaves later flags at 0.
            If (j + (App.Globals.SampleCount + 4) * 4) - 1 > LOF(FF3) Then Exit For


            FileGet(FF3, y, j)

            If App.Globals.MarkerCount > 0 Then

                ' A trace whose first sample equals +AmplitudeMax is flagged 1, and one equal to
                ' -AmplitudeMax is flagged 2. All others stay 0.
                If y(0) = App.Globals.AmplitudeMax Then App.SignalBuffers.SegmentStarts(k) = 1
                If y(0) = (App.Globals.AmplitudeMax * -1) Then App.SignalBuffers.SegmentStarts(k) = 2

            End If

            'endcheck


            If App.Globals.SampleBitDepth = 32 Then
                ' This maps ±AmplitudeMax to ±32767. With AmplitudeMax = 2, a sample of 1 becomes about
                ' 16384.
                Dim mu As Single = App.Globals.AmplitudeMax / CInt((2 ^ 15) - 1)

                For i = 0 To App.Globals.SampleCount - 1

                    ' Assigning the Single quotient to the Long rounds it to a whole number. The
                    ' clamps then keep samples beyond ±AmplitudeMax at ±32767, so CShort does not
                    ' overflow.
                    sr = y(i) / mu

                    If sr > 32767 Then sr = 32767
                    If sr < -32767 Then sr = -32767
                    z(i) = CShort(sr)

                Next

            End If


            ' 16-bit samples are already on the Int16 scale, so they are only rounded and clamped.
            If App.Globals.SampleBitDepth = 16 Then

                For i = 0 To App.Globals.SampleCount - 1

                    sr = y(i)

                    If sr > 32767 Then sr = 32767
                    If sr < -32767 Then sr = -32767
                    z(i) = CShort(sr)

                Next

            End If


            If App.Globals.SampleBitDepth = 8 Then

                For i = 0 To App.Globals.SampleCount - 1

                    ' This maps ±127 to ±32767. For example, 64 gives 2097088 / 127, about
                    ' 16512.5, which is stored as 16513.
                    sr = y(i) * 32767 / 127
                    If sr > 32767 Then sr = 32767
                    If sr < -32767 Then sr = -32767
                    z(i) = CShort(sr)


                Next

            End If

            ' Output traces start at byte 1500, and each block is TrHeadEnd Int16 values, that is,
            ' SampleCount + 20 shorts. With SampleCount = 512 a block is 1064 bytes, so trace 1 starts at
            ' byte 2564. Only z(0) to z(SampleCount - 1) are filled, so the trailing shorts stay 0.
            j = 1500 + k * (TrHeadEnd * 2)

            ' For any SampleBitDepth other than 32, 16 or 8, z still holds the previous trace's samples,
            ' or zeros for the first trace.
            FilePut(FF0, z, j)
            DataStrIndex = DataStrIndex + TrHeadEnd


        Next


        Dim p As Int16 = -32767
        TrHeadStart = 1500

        ' MarkerCount is tested as nonzero here, but flags are only set when MarkerCount > 0, so a negative
        ' value writes no markers.
        If App.Globals.MarkerCount Then

            For k = 0 To App.Globals.TotalTraceCount - 1
                TraceNo = k
                If App.SignalBuffers.SegmentStarts(TraceNo) = 1 Then
                    ' This equals the first pass's block start, 1500 + k * TrHeadEnd * 2, and the
                    ' marker goes 40 bytes before it. With SampleCount = 512 and k = 1, the block
                    ' starts at 2564 and the marker lands at 2524, just after trace 0's last
                    ' sample at 1500 + 1024. For k = 0 it lands at 1460, before the first trace.
                    TrHeadStart = CInt(1500 + ((App.Globals.SampleCount * 2) + 20 * 2) * k)
                    j = TrHeadStart - 40
                    FilePut(FF0, App.BinaryDataLoader.MarkerCodeA, j)
                End If
                ' SegmentStarts holds one flag per trace, so at most one of the two codes is
                ' written for a trace.
                If App.SignalBuffers.SegmentStarts(TraceNo) = 2 Then
                    TrHeadStart = CInt(1500 + ((App.Globals.SampleCount * 2) + 20 * 2) * k)
                    j = TrHeadStart - 40
                    FilePut(FF0, App.BinaryDataLoader.MarkerCodeB, j)
                End If

            Next


        End If


        ' The progress bar restarts from zero for the trailer pass.
        PrBar.Maximum = App.Globals.TotalTraceCount + 1
        PrBar.Minimum = 0
        PrBar.Value = 0
        PrBar.Visible = True

        'scheck
        For k = 0 To App.Globals.TotalTraceCount - 1
            PrBar.Value = k
            Application.DoEvents()
            j = k * (App.Globals.SampleCount + 4) * 4 + 1

            If (j + (App.Globals.SampleCount + 4) * 4) - 1 > LOF(FF3) Then Exit For

            FileGet(FF3, y, j)

            TrHeadStart = CInt(1500 + ((App.Globals.SampleCount * 2) + 20 * 2) * k)

            j = TrHeadStart - 38

            ValIndex = App.Globals.SampleCount
            TrValue = y(ValIndex)
            FilePut(FF0, TrValue, j)

            j = TrHeadStart - 30

            ValIndex = App.Globals.SampleCount + 1
            TrValue = y(ValIndex)
            FilePut(FF0, TrValue, j)

            j = TrHeadStart - 22

            ValIndex = App.Globals.SampleCount + 2
            TrValue = y(ValIndex)
            FilePut(FF0, TrValue, j)

        Next

        ' The completion text is built from StringTable through StatusMessages.Package, the same
        ' path that UpdateControlTexts uses.
        App.StatusMessages.TextString = App.StringTable.DecodeString(16395)
        App.StatusMessages.Package()

        Dim Response As MsgBoxResult = MsgBox(App.StatusMessages.ResultAsString)


        ' Both files stay open until the message box is dismissed.
        FileClose(FF0)
        FileClose(FF3)


        ' Globals.FileToOpen hands the new file to MDIParent1, and the child it activates becomes
        ' ActiveScanForm.
        App.Globals.FileToOpen = SEGYFName


        My.Forms.MDIParent1.OpenfileNow()
        App.Globals.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild

        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim p1 As MainForm
            p1 = CType(App.Globals.ActiveScanForm, MainForm)
            ' A nonzero _maxAltitude copies both altitude limits to the opened MainForm's labels
            ' and to AppSettings3 Gain and Bias. At zero nothing is copied.
            If _maxAltitude <> 0 Then
                p1.lblMaxAltitValue.Text = _maxAltitude
                p1.lblMinAltitValue.Text = _minAltitude
                App.AppSettings3.Gain = _maxAltitude
                App.AppSettings3.Bias = _minAltitude
            End If
        End If

        Cursor = Cursors.Default

        ' Setting DialogResult before Close lets a caller that showed this form with ShowDialog
        ' receive OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()

    End Sub


    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged


    End Sub


    Private Sub IntervalCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles IntervalCombo.SelectedIndexChanged



    End Sub

    Private Sub ShowTopFormatDialog(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' TopFormat is shown modally, so this handler returns only after that dialog closes.
        Dim R As DialogResult = My.Forms.TopFormat.ShowDialog()

    End Sub


    Private Sub ShowHandCursor(sender As Object, e As EventArgs) Handles PictureBox1.MouseHover
        ' The hand cursor shows while the mouse is over PictureBox1, and the MouseLeave handler
        ' restores the default.
        Cursor = Cursors.Hand
    End Sub

    Private Sub ResetCursor(sender As Object, e As EventArgs) Handles PictureBox1.MouseLeave
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' For each control directly on the form, in GroupBox1 or in GroupBox2 whose Tag contains a
    ''' marker string from StringTable, the Tag is run through StatusMessages.Package and the result
    ''' becomes the control's Text. Controls nested any deeper are not visited.
    ''' </summary>
    Private Sub UpdateControlTexts()

        Dim txt As String
        Dim ctrl As Control

        For Each ctrl In Me.Controls
            ' On Error Resume Next makes a failing statement, such as a Tag that cannot convert to
            ' String, continue with the next statement instead of ending the method.
            On Error Resume Next
            txt = ctrl.Tag
            ' In VB string comparison Nothing equals the empty string, so both missing and empty
            ' tags are skipped.
            If txt = Nothing Then
                Continue For
            End If
            If txt.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.TextString = ctrl.Tag
                App.StatusMessages.Package()
                ctrl.Text = App.StatusMessages.ResultAsString
            End If
        Next

        For Each ctrl In GroupBox1.Controls
            On Error Resume Next
            txt = ctrl.Tag
            If txt = Nothing Then
                Continue For
            End If
            If txt.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.TextString = ctrl.Tag
                App.StatusMessages.Package()
                ctrl.Text = App.StatusMessages.ResultAsString
            End If
        Next


        For Each ctrl In GroupBox2.Controls
            On Error Resume Next
            txt = ctrl.Tag
            If txt = Nothing Then
                Continue For
            End If
            If txt.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.TextString = ctrl.Tag
                App.StatusMessages.Package()
                ctrl.Text = App.StatusMessages.ResultAsString
            End If
        Next

    End Sub

    Private Sub ToggleOkButton(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        ' OK stays disabled while RadioButton1 is checked and becomes enabled when it is
        ' unchecked.
        If RadioButton1.Checked = True Then OK_Button.Enabled = False Else OK_Button.Enabled = True

    End Sub


End Class

End Namespace
