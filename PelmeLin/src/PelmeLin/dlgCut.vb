' Removes a block of traces from the working trace file. The OK handler checks the start and end
' trace numbers typed by the user, clamps them to the file's trace count and calls ApplyCut.
' ApplyCut copies every record before the start, and every record from the end onward, into a new
' temporary file. When the active scan window is a MainForm, ApplyCut makes that temporary file
' the working file, recomputes the trace count from its length and has the window redraw, so a
' later cut works on data that is already cut. State is shared through SignalBuffers, EncoderState
' and StatusMessages, and every shown text is looked up by key through StatusMessages.
Imports System.IO
Imports System.Globalization
Imports App


Namespace PelmeLin
Public Class dlgCut

    Dim IsProcess As Boolean
    ''' <summary>
    ''' Output stream for the cut file. It is a field so the error block in ApplyCut can close it
    ''' after a failure.
    ''' </summary>
    Dim hFilef As FileStream
    Dim rf As Long
    ''' <summary>
    ''' Four-byte buffer that, with the counter rf, writes each Single to hFilef one byte at a time.
    ''' </summary>
    Dim byHdx() As Byte


    ''' <summary>
    ''' Each control's Tag holds a message key. Setting StatusText and calling Show2 leaves the
    ''' looked-up text in Value2, which is trimmed into the control's caption.
    ''' </summary>
    Private Sub RstTranslate()
        StatusMessages.StatusText = GroupBox1.Tag
        StatusMessages.Show2()
        GroupBox1.Text = Trim(StatusMessages.Value2)
        StatusMessages.StatusText = Label1.Tag
        StatusMessages.Show2()
        Label1.Text = Trim(StatusMessages.Value2)
        StatusMessages.StatusText = Label2.Tag
        StatusMessages.Show2()
        Label2.Text = Trim(StatusMessages.Value2)

        StatusMessages.StatusText = OK_Button.Tag
        StatusMessages.Show2()
        OK_Button.Text = Trim(StatusMessages.Value2)

        StatusMessages.StatusText = Cancel_Button.Tag
        StatusMessages.Show2()
        Cancel_Button.Text = Trim(StatusMessages.Value2)

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Three messages are fetched first: a common prefix and the texts for a bad start and a
        ' bad end. The checks below reuse them.
        StatusMessages.StatusText = "Msg10"
        StatusMessages.Show2()
        StatusMessages.PreviousMessage = StatusMessages.Value2
        StatusMessages.StatusText = "RptBStart"
        StatusMessages.Show2()
        StatusMessages.LastMessage = StatusMessages.Value2
        StatusMessages.StatusText = "RptBEnd"
        StatusMessages.Show2()
        StatusMessages.Code = StatusMessages.Value2

        If txtTEnd.Text = "" Then
            MsgBox(StatusMessages.PreviousMessage + Chr(13) + StatusMessages.Code)
            Exit Sub
        End If
        If Not IsNumeric(txtTEnd.Text) Then
            MsgBox(StatusMessages.PreviousMessage + Chr(13) + StatusMessages.Code)
            Exit Sub
        End If

        If txtTStart.Text = "" Then
            MsgBox(StatusMessages.PreviousMessage + Chr(13) + StatusMessages.LastMessage)
            Exit Sub
        End If
        ' A non-numeric start is marked in red and cleared. The TextChanged handler turns the box
        ' white again once the user types.
        If Not IsNumeric(txtTStart.Text) Then
            txtTStart.BackColor = Color.Red
            txtTStart.Text = ""
            StatusMessages.StatusText = "RptWId"
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If

        ' Fix truncates toward zero, so 12.9 becomes 12.
        SignalBuffers.EndSample = Fix(txtTEnd.Text)
        SignalBuffers.StartSample = Fix(txtTStart.Text)

        ' Reversed bounds are swapped through the text boxes and then read back, so the boxes also
        ' show the corrected order. With start 50 and end 20, the cut runs from 20 to 50.
        If SignalBuffers.EndSample < SignalBuffers.StartSample Then
            txtTEnd.Text = SignalBuffers.StartSample
            txtTStart.Text = SignalBuffers.EndSample
        End If

        SignalBuffers.EndSample = Fix(txtTEnd.Text)
        SignalBuffers.StartSample = Fix(txtTStart.Text)


        If SignalBuffers.EndSample <= 0 Then
            MsgBox(StatusMessages.PreviousMessage + Chr(13) + StatusMessages.Code)
            Exit Sub
        End If
        ' The end is clamped down to the trace count, and the start is raised to at least 1. A
        ' start at or past the count leaves nothing to remove, so it is refused.
        If SignalBuffers.EndSample >= EncoderState.TotalTraceCount Then
            SignalBuffers.EndSample = EncoderState.TotalTraceCount
        End If
        If SignalBuffers.StartSample <= 0 Then
            SignalBuffers.StartSample = 1
        End If
        If SignalBuffers.StartSample >= EncoderState.TotalTraceCount Then
            MsgBox(StatusMessages.PreviousMessage + Chr(13) + StatusMessages.LastMessage)
            Exit Sub
        End If


        ' OK stays disabled during the copy so a second click cannot start another pass. ApplyCut
        ' enables it again on both its error exit and its normal exit.
        OK_Button.Enabled = False
        ApplyCut()
        SignalBuffers.IsSmoothed = False
        My.Forms.MDIParent1.btnCut.Checked = False
    End Sub

    ''' <summary>
    ''' Clears the smoothing flag and the toolbar toggle. For a MainForm it also marks the buffers
    ''' invalid, redoes the left crop and repaints, then closes with a Cancel result.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        SignalBuffers.IsSmoothed = False
        My.Forms.MDIParent1.btnCut.Checked = False
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim mForm As MainForm = EncoderState.ActiveScanForm
            SignalBuffers.IsSmoothed = False
            SignalBuffers.IsValid = False
            mForm.LeftCrop()
            mForm.picWattefall.Refresh()
        End If


        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Keeps traces 0 to StartSample-1 and EndSample to TotalTraceCount-1, which drops StartSample
    ''' through EndSample-1. With 100 traces, start 10 and end 30, the first loop writes 10 records,
    ''' the second writes 70, and indx ends at 80.
    ''' </summary>
    Public Sub ApplyCut()
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName
        Dim NamF As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

        Dim iCnt As Long
        Dim qNtr As Single
        Dim NtR As Long

        Dim PosR As Long
        Dim lfnr As Long
        Dim fChk As Long
        Dim IAmScans As Long
        ' A buffer of SampleCount+4 Singles matches one record exactly, so each FileGet fills it
        ' with a whole trace.
        Dim FileCopyBufferSize As Long = EncoderState.SampleCount + 4
        Dim BuffN1() As Single


        Dim bBuf(FileCopyBufferSize - 1) As Single

        Dim indx As Long = 0


        Dim FL As Integer = FreeFile()
        FileOpen(FL, EncoderState.WorkFilePath, OpenMode.Binary)
        On Error GoTo NoPart
        hFilef = File.OpenWrite(SignalBuffers.FileTitle)

        IAmScans = SignalBuffers.EndSample - SignalBuffers.StartSample

        ' lfnr is the number of kept traces minus one and serves as the progress bar maximum. In
        ' the example above it is 100 - 20 - 1 = 79.
        lfnr = EncoderState.TotalTraceCount - IAmScans - 1
        fChk = lfnr * EncoderState.SampleCount
        ReDim BuffN1(fChk)

        PrBar.Minimum = 0
        PrBar.Maximum = lfnr
        PrBar.Value = 0

        For iCnt = 0 To SignalBuffers.StartSample - 1 ' skip
            Application.DoEvents()
            PrBar.Value = indx

            ' Each record is SampleCount samples plus four Singles, 4 bytes each, and FileGet positions
            ' start at 1. With SampleCount = 512, a record is 2064 bytes and trace 3 starts at 3 * 2064
            ' + 1 = 6193.
            PosR = iCnt * ((EncoderState.SampleCount + 4) * 4) + 1

            ' Ends the first loop early if a full record would run past the end of the source
            ' file.
            If PosR + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(FL) Then
                Exit For
            Else

                FileGet(FL, bBuf, PosR)


                ' The samples are copied unchanged, followed by time, x and y from the three slots
                ' after them.
                For ii As Int16 = 0 To EncoderState.SampleCount - 1

                    qNtr = bBuf(ii)
                    byHdx = BitConverter.GetBytes(qNtr)
                    For rf = 0 To 3
                        hFilef.WriteByte(byHdx(rf))
                    Next

                Next

                NtR = EncoderState.SampleCount
                qNtr = bBuf(NtR) 'time

                byHdx = BitConverter.GetBytes(qNtr)
                For rf = 0 To 3
                    hFilef.WriteByte(byHdx(rf))

                Next

                NtR = EncoderState.SampleCount + 1 ' x
                qNtr = bBuf(NtR)

                byHdx = BitConverter.GetBytes(qNtr)
                For rf = 0 To 3
                    hFilef.WriteByte(byHdx(rf))

                Next

                NtR = EncoderState.SampleCount + 2 ' y
                qNtr = bBuf(NtR)

                byHdx = BitConverter.GetBytes(qNtr)
                For rf = 0 To 3
                    hFilef.WriteByte(byHdx(rf))

                Next

                ' The fourth trailing slot is always written as 0, whatever the source record held
                ' there.
                qNtr = 0
                byHdx = BitConverter.GetBytes(qNtr)
                For rf = 0 To 3
                    hFilef.WriteByte(byHdx(rf))

                Next


                indx += 1
            End If

        Next
        ' second part of the file
        On Error GoTo NoPart
        ' The second part resumes at EndSample with the same record layout. Unlike the first loop,
        ' it has no length check before FileGet.
        For iCnt = SignalBuffers.EndSample To EncoderState.TotalTraceCount - 1
            Application.DoEvents()
            PrBar.Value = indx

            PosR = iCnt * ((EncoderState.SampleCount + 4) * 4) + 1
            FileGet(FL, bBuf, PosR)


            For ii As Int16 = 0 To EncoderState.SampleCount - 1

                qNtr = bBuf(ii)

                byHdx = BitConverter.GetBytes(qNtr)
                For rf = 0 To 3
                    hFilef.WriteByte(byHdx(rf))

                Next

            Next


            NtR = EncoderState.SampleCount
            qNtr = bBuf(NtR) 'time

            byHdx = BitConverter.GetBytes(qNtr)
            For rf = 0 To 3
                hFilef.WriteByte(byHdx(rf))

            Next


            NtR = EncoderState.SampleCount + 1 '' x
            qNtr = bBuf(NtR)

            byHdx = BitConverter.GetBytes(qNtr)
            For rf = 0 To 3
                hFilef.WriteByte(byHdx(rf))

            Next

            NtR = EncoderState.SampleCount + 2 '' y
            qNtr = bBuf(NtR)

            byHdx = BitConverter.GetBytes(qNtr)
            For rf = 0 To 3
                hFilef.WriteByte(byHdx(rf))

            Next


            qNtr = 0 '' skip CDP LOC
            byHdx = BitConverter.GetBytes(qNtr)
            For rf = 0 To 3
                hFilef.WriteByte(byHdx(rf))

            Next


            indx += 1
        Next
NoPart:
        ' On Error sends any failure to this label. A normal run also reaches it by falling
        ' through, but with Err.Number 0, so this block runs only on failure: it closes both
        ' files, shows the error and re-enables OK.
        If Err.Number <> 0 Then
            FileClose(FL)
            If hFilef IsNot Nothing Then hFilef.Close()
            MsgBox(Err.Description)
            OK_Button.Enabled = True
            Exit Sub
        End If


        Me.Cursor = Cursors.WaitCursor
        ReDim BuffN1(0)

        FileClose(FL)

        hFilef.Close()
        ' This count stays only when ActiveScanForm is not a MainForm; otherwise it is recomputed from the
        ' file length below.
        EncoderState.TotalTraceCount = CInt(indx)
        ReDim bBuf(0)

        ' For a MainForm, the temporary file becomes the working file. The window is then
        ' refreshed in order: scan lists, labels, values, palette, GPS positions, B-scan, ruler
        ' and A-scan.
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            SignalBuffers.IsSmoothed = False
            My.Forms.MDIParent1.btnCut.Checked = False
            Dim mForm As MainForm = EncoderState.ActiveScanForm


            EncoderState.Text59 = SignalBuffers.FileTitle

            RuntimeState.CurrentSampleName = "Temp file"
            Dim lfn As Integer = FreeFile()
            FileOpen(lfn, EncoderState.Text59, OpenMode.Binary)

            EncoderState.TraceFileLength = LOF(lfn)

            FileClose(lfn)

            ' The count comes from the new file length. With 206400 bytes and SampleCount = 512: 206400
            ' / 4 / 516 = 100 traces.
            EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)
            EncoderState.Int04 = mForm.lblEnd.Text
            ScanListUpdater.UpdateScanLists()
            mForm.Cursor = Cursors.Default
            mForm.lblAmScans.Text = EncoderState.TotalTraceCount
            mForm.lblTempF.Text = SignalBuffers.FileTitle
            mForm.GetValue()
            ' From here on, reads of the work file go to the cut copy. The source file was only
            ' read, so its contents stay as they were.
            EncoderState.WorkFilePath = mForm.lblTempF.Text
            EncoderState.WorkFilePath = EncoderState.WorkFilePath
            EncoderState.ActivePaletteFilePath = mForm.lblPalette.Text
            mForm.RedrawPalBMP()
            mForm.UppdateGPS_positions()
            mForm.REDRAW_B()
            mForm.CalluppdateRuller()
            mForm.RedrawAscan_Processing()
            StatusMessages.StatusText = "RptNS"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2

            ' The status bar shows the localized label and the new trace count on two lines.
            My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.PreviousMessage + Chr(13) + CStr(EncoderState.TotalTraceCount)
        End If


        Me.Cursor = Cursors.Default
        OK_Button.Enabled = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Resets the smoothing flag and toolbar toggle and repaints a MainForm's waterfall. Any error
    ''' jumps to NoForm and is ignored.
    ''' </summary>
    Private Sub dlgCut_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo NoForm
        SignalBuffers.IsSmoothed = False
        My.Forms.MDIParent1.btnCut.Checked = False
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim mForm As MainForm = EncoderState.ActiveScanForm
            mForm.picWattefall.Refresh()
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

NoForm:
    End Sub

    ''' <summary>
    ''' Shows the opened file's name, localizes the captions and fills the boxes from
    ''' EncoderState.Long02 and Long03 as default bounds.
    ''' </summary>
    Private Sub dlgCut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        lblFname.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        StatusMessages.StatusText = "Filedlg"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2

        RstTranslate()

        ' Sets en-US as the default culture for threads that have no culture set explicitly.
        Dim lenguageID As CultureInfo = New CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = lenguageID

        txtTStart.Text = EncoderState.Long02
        txtTEnd.Text = EncoderState.Long03
        PrBar.Minimum = 0
        ' This maximum is only a starting value, because ApplyCut resets the range to lfnr before
        ' copying.
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Value = 0

    End Sub


    Private Sub txtTStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTStart.TextChanged
        txtTStart.BackColor = Color.White
    End Sub

    Private Sub txtTEnd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTEnd.TextChanged
        txtTEnd.BackColor = Color.White
    End Sub
End Class
End Namespace
