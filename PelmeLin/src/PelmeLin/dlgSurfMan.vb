' Trims a number of early time samples from every trace of a binary trace file and writes the
' shorter traces to a new temporary file, then rescales the time range and updates the active
' MainForm. The shift comes either from TextBox1 through OK_Button (ApplySurfaceShift) or from
' RunFlags.dWideScan (RefreshSample). Both turn the nanosecond shift into
' SignalBuffers.RepeatCount, open the input file under filenbr and call calc_nieww, which reads
' it, writes the output and closes it. State is shared through EncoderState, SignalBuffers and
' RunFlags, and the RunFlags interactive, cancelled and macro flags decide which closing branches
' of calc_nieww run.
Imports System.IO
Imports System.Globalization
Imports App

Namespace PelmeLin
Public Class dlgSurfMan

    ''' <summary>
    ''' Output stream to the temporary file; it is opened and closed within calc_nieww.
    ''' </summary>
    Dim b As FileStream
    ''' <summary>
    ''' VB file number of the input trace file; the caller opens it, and calc_nieww reads its length
    ''' and records and then closes it.
    ''' </summary>
    Dim filenbr As Integer
    ''' <summary>
    ''' Scratch byte index and byte buffer used to write each Single as four bytes.
    ''' </summary>
    Dim cc As Long
    Dim buf() As Byte

    ''' <summary>
    ''' Entry point that takes the shift from RunFlags.dWideScan instead of the text box and
    ''' processes the file named in WorkFilePath.
    ''' </summary>
    Public Sub RefreshSample()
        Dim prevs As Single = RunFlags.dWideScan
        If Not RunFlags.IsCancelled Then
            RunFlags.IsInteractive = True
            EncoderState.Flag34 = False
        End If
        TextBox1.Text = RunFlags.dWideScan
        ' Converts the shift into a sample count: with 512 samples over 50 ns, a 10 ns shift gives
        ' 10 * 512 / 50 = 102.4 samples.
        SignalBuffers.RepeatCount = prevs * EncoderState.SampleCount / EncoderState.TimeRangeNs
        If SignalBuffers.RepeatCount <= 0 Then
            SignalBuffers.RepeatCount = 0
        End If
        ' A shift covering the whole trace is not rejected here as in ApplySurfaceShift; the count
        ' is set to 1 instead, so only one sample is cut.
        If SignalBuffers.RepeatCount >= EncoderState.SampleCount Then
            SignalBuffers.RepeatCount = 1
        End If
        ' WorkFilePath must already name the input file, because calc_nieww reads from filenbr and
        ' closes it.
        filenbr = FreeFile()
        FileOpen(filenbr, EncoderState.WorkFilePath, OpenMode.Binary)
        calc_nieww()

    End Sub

    ''' <summary>
    ''' Validates the shift typed in TextBox1 and converts it to a sample count; it processes the
    ''' temporary trace file of the active MDI child only when that child is a MainForm and no
    ''' cancel is pending.
    ''' </summary>
    Private Sub ApplySurfaceShift()
        ' Loads the message for this id into StatusMessages.Value2, which each rejection below
        ' shows.
        StatusMessages.StatusText = "idMsgNumberOnly"
        StatusMessages.Show2()
        Dim prevs As Single
        Dim varLocalText As String = TextBox1.Text
        Dim IsLocalTextNumber As Boolean = IsNumeric(varLocalText)

        If Not IsLocalTextNumber Then
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If
        If TextBox1.Text = "" Then
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If
        prevs = TextBox1.Text
        ' The accepted range is 0 up to, but not including, TimeRangeNs, so the shift can never
        ' remove the whole trace.
        If prevs >= EncoderState.TimeRangeNs Or prevs < 0 Then
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If
        SignalBuffers.RepeatCount = prevs * EncoderState.SampleCount / EncoderState.TimeRangeNs
        If SignalBuffers.RepeatCount <= 0 Then
            SignalBuffers.RepeatCount = 0
        End If
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If Not RunFlags.IsCancelled Then
            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                With DirectCast(EncoderState.ActiveScanForm, MainForm)
                    EncoderState.WorkFilePath = .lblTempF.Text
                    filenbr = FreeFile()
                    FileOpen(filenbr, EncoderState.WorkFilePath, OpenMode.Binary)
                    My.Forms.MDIParent1.tbSurface.Checked = False
                    ' OK stays disabled during processing because calc_nieww calls
                    ' Application.DoEvents, which would otherwise let a second click start another
                    ' pass; Cancel_Button_Click and the Load handler enable it again.
                    OK_Button.Enabled = False
                    calc_nieww()
                End With
            End If
        End If

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ApplySurfaceShift()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' Resets the shared looping and pause flags and repaints the ruler and image of the active
        ' MainForm before the dialog closes with Cancel.
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            With DirectCast(EncoderState.ActiveScanForm, MainForm)
                SignalBuffers.IsLooped = False
                .Ruler_Left.Invalidate()

                .picWattefall.Invalidate()
                OK_Button.Enabled = True
                SignalBuffers.IsPaused = False
                My.Forms.MDIParent1.tbSurface.Checked = False

            End With
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

    Private Sub dlgSurfMan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        StatusMessages.StatusText = "idMainTitShortc5"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        Translation()
        OK_Button.Enabled = True
        PrBar.Minimum = 0
        ' The progress bar spans the current trace count; calc_nieww recounts the traces from the
        ' file length before it uses the bar.
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Value = 0
        ' Makes en-US, whose decimal separator is a period, the default thread culture of the
        ' application.
        Dim ci As CultureInfo = New CultureInfo("en-US")
        CultureInfo.DefaultThreadCurrentCulture = ci

    End Sub

    ''' <summary>
    ''' Sets the text of each top-level control whose Tag contains "id" to the message for that Tag;
    ''' controls nested inside containers are not visited, because only Me.Controls is iterated.
    ''' </summary>
    Private Sub Translation()
        Dim itm As Control
        Dim StrCapControl As String
        For Each itm In Me.Controls
            ' Errors in the loop body are ignored, and execution resumes at the next statement.
            On Error Resume Next
            StrCapControl = itm.Tag
            If StrCapControl = Nothing Then Continue For
            If StrCapControl.Contains("id") Then
                StatusMessages.StatusText = itm.Tag
                StatusMessages.Show2()
                itm.Text = StatusMessages.Value2
            End If
        Next

    End Sub

    Private Sub calc_nieww()
        ' calculate the trace depth for given range by skipping the necessary number of samples
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName
        Dim I, index, Sa As Long
        ' Captured before SampleCount is overwritten, because the range rescale below needs the old
        ' sample count.
        Dim NumSOut As Integer = EncoderState.SampleCount
        Dim NumSOutBytIn1Ascan As Integer = EncoderState.SampleCount - 1
        Dim az1(NumSOutBytIn1Ascan) As Single
        ' This upper bound is held in a Short, so a SampleCount + 3 above 32767 raises an
        ' overflow.
        Dim NumSBytIn1Ascan As Short = EncoderState.SampleCount + 4 - 1
        ' Sized to SampleCount + 4 elements so that one FileGet reads exactly one trace record, trailer
        ' included.
        Dim traceData(NumSBytIn1Ascan) As Single
        ' assign temporary file used to store trace data without early trace time samples
        b = File.OpenWrite(SignalBuffers.FileTitle)
        EncoderState.Text59 = SignalBuffers.FileTitle
        ' how many traces are in the file?
        Dim LengthFile As Long = LOF(filenbr)
        ' Each trace is SampleCount + 4 Singles of 4 bytes: with 512 samples, a 206400-byte file
        ' gives 206400 / 4 / 516 = 100 traces. CInt rounds, so the count can exceed the records
        ' actually present.
        EncoderState.TotalTraceCount = CInt(LengthFile / 4 / (EncoderState.SampleCount + 4))
        ' The progress bar is updated only for runs that are neither interactive nor cancelled.
        If Not RunFlags.IsInteractive And Not RunFlags.IsCancelled Then
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount
            PrBar.Value = 0
        End If
        Dim addS, R, J As Integer
        Dim y As Single
        Dim NumSNew As Long = EncoderState.SampleCount - SignalBuffers.RepeatCount

        ' The kept length is raised to the next multiple of 4, and RepeatCount is lowered to
        ' match, so fewer samples are cut. For example, 512 samples with a RepeatCount of 102 give
        ' 410, then 411, then 412, so RepeatCount becomes 100.
        If Not ((NumSNew / 4) = Fix(NumSNew / 4)) Then
            Sa = 0
            Do
                NumSNew = NumSNew + 1
                If (NumSNew / 4) = Fix(NumSNew / 4) Then
                    SignalBuffers.RepeatCount = EncoderState.SampleCount - NumSNew
                    Exit Do
                End If
                Sa = Sa + 1
            Loop Until Sa > 20
        End If

        ' Runs up to TotalTraceCount inclusive; the check before FileGet ends the loop when a full
        ' record would run past the end of the file.
        For I = 0 To EncoderState.TotalTraceCount

            ' Lets the dialog repaint and the progress bar move while long files are processed.
            Application.DoEvents()

            If Not RunFlags.IsInteractive And Not RunFlags.IsCancelled Then
                PrBar.Value = I
            End If

            ' take next trace
            ReDim az1(NumSNew)
            ' Each trace record is SampleCount + 4 Singles of 4 bytes each; FileGet positions are
            ' 1-based, hence the + 1.
            index = I * (EncoderState.SampleCount + 4) * 4 + 1
            If index + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(filenbr) Then Exit For
            FileGet(filenbr, traceData, index)

            ' Copies the first three samples of the trace over the first three samples of the kept
            ' range, so each output trace starts with the original first three values.
            traceData(SignalBuffers.RepeatCount) = traceData(0)
            For addS = 0 To 2
                J = SignalBuffers.RepeatCount + addS
                traceData(J) = traceData(addS)
            Next addS

            ' store the data back to the temporary file
            For addS = SignalBuffers.RepeatCount To EncoderState.SampleCount - 1
                ' This loop covers samples RepeatCount to SampleCount - 1, which is NumSNew
                ' samples; each Single is written as its four BitConverter bytes.
                y = traceData(addS)
                buf = BitConverter.GetBytes(y)
                For cc = 0 To 3
                    b.WriteByte(buf(cc))
                Next cc
            Next addS

            ' The first three trailer values are copied unchanged, and a zero takes the place of
            ' the fourth, so each output record is NumSNew + 4 Singles long.
            y = traceData(EncoderState.SampleCount)
            buf = BitConverter.GetBytes(y)
            For cc = 0 To 3
                b.WriteByte(buf(cc))
            Next cc
            R = EncoderState.SampleCount + 1
            y = traceData(R)
            buf = BitConverter.GetBytes(y)
            For cc = 0 To 3
                b.WriteByte(buf(cc))
            Next cc
            R = EncoderState.SampleCount + 2
            y = traceData(R)
            buf = BitConverter.GetBytes(y)
            For cc = 0 To 3
                b.WriteByte(buf(cc))
            Next cc
            y = 0
            buf = BitConverter.GetBytes(y)
            For cc = 0 To 3
                b.WriteByte(buf(cc))
            Next cc

        Next I

        b.Close()
        SignalBuffers.IsPaused = False
        ' filenbr is closed here, so each caller must open it again before the next call.
        FileClose(filenbr)
        ReDim traceData(0)
        ReDim az1(0)
        ' From here on, SampleCount holds the shortened length, while NumSOut still holds the old
        ' one for the time rescale.
        EncoderState.SampleCount = NumSNew
        ' adjust time scale for the range obtained by skipping the early time samples
        Dim SampOk As Integer = 0
        Dim HB As Integer = EncoderState.SampleCount
        Dim LB As Integer = HB - SampOk

        ' Inside this loop HB stays at the new sample count, and only SampOk and LB change. When
        ' NumSNew is a multiple of 4, as the earlier loop arranges, the block is skipped.
        If Not ((LB / 4) = Fix(LB / 4)) Then
            Sa = 0
            Do
                HB = HB + 1
                If HB > EncoderState.SampleCount Then
                    HB = EncoderState.SampleCount
                    SampOk = SampOk - 1
                End If
                LB = HB - SampOk
                If (LB / 4) = Fix(LB / 4) Then
                    Exit Do
                End If
                Sa = Sa + 1
            Loop Until Sa > 10

        End If

        ' Interactive runs (RefreshSample sets the flag) only pass the new file, sample count and
        ' range to the form and close the dialog. They return before the redraw, the macro
        ' recording and the OK DialogResult below.
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then

                Dim mdichild As MainForm = EncoderState.ActiveScanForm
                If Not RunFlags.SuppressResult Then
                    EncoderState.WorkFilePath = SignalBuffers.FileTitle
                    EncoderState.SampleCount = HB
                    mdichild.lblSampl.Text = (EncoderState.SampleCount)
                    ' The range scales with the kept samples: keeping 412 of 512 samples over 50
                    ' ns gives 412 * 50 / 512 = 40.23 ns, shown as 40.2.
                    EncoderState.TimeRangeNs = (EncoderState.SampleCount) * EncoderState.TimeRangeNs / NumSOut
                    mdichild.lblRange.Text = Format(EncoderState.TimeRangeNs, "###0.#")
                    Me.Cursor = Cursors.Default
                    Me.Close()
                End If
                Exit Sub

            End If
        End If

        ' The new temporary file becomes the data source of the form, and the trace count is
        ' recomputed from its length with the shorter record size. The form's redraw and depth
        ' routines run only after the labels and shared state are set.
        If Not RunFlags.IsCancelled Then
            EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                Dim mdichild As MainForm = EncoderState.ActiveScanForm
                SignalBuffers.IsValid = False
                mdichild.Cursor = Cursors.Default
                EncoderState.SampleCount = HB
                mdichild.lblStart.Text = CStr(0)
                mdichild.lblEnd.Text = CStr(HB)
                mdichild.lblSampl.Text = (EncoderState.SampleCount)
                EncoderState.TimeRangeNs = (EncoderState.SampleCount) * EncoderState.TimeRangeNs / NumSOut
                mdichild.lblRange.Text = Format(EncoderState.TimeRangeNs, "###0.#")
                EncoderState.Text59 = SignalBuffers.FileTitle
                RuntimeState.CurrentSampleName = "Surface"
                Dim fnum As Integer = FreeFile()
                FileOpen(fnum, EncoderState.Text59, OpenMode.Binary)
                EncoderState.TraceFileLength = LOF(fnum)
                FileClose(fnum)
                EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))
                ' Int04 takes lblEnd before UpdateScanLists runs; lblEnd is then set to NumSNew,
                ' which equals HB here.
                EncoderState.Int04 = mdichild.lblEnd.Text
                ScanListUpdater.UpdateScanLists()
                mdichild.lblEnd.Text = CStr(NumSNew)
                mdichild.lblRange_end.Text = CStr(EncoderState.TimeRangeNs)
                mdichild.lblTempF.Text = SignalBuffers.FileTitle
                mdichild.GetValue()
                EncoderState.WorkFilePath = mdichild.lblTempF.Text
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = mdichild.lblPalette.Text

                mdichild.RedrawPalBMP()
                mdichild.lblSurf.Text = "Yes"
                mdichild.REDRAW_B()
                mdichild.RedrawAscan_Processing()
                mdichild.CalculateTimeRange()
                mdichild.CalculateDapthValue()
                mdichild.RecalculateDepth()
                mdichild.CalluppdateRuller()
                SignalBuffers.IsLooped = False
                mdichild.Ruler_Left.Invalidate()
                SignalBuffers.IsPaused = False
            End If
        End If

        ' Cancelled runs skip the form update: they pass the new file path to the label of
        ' dlgBath, rescale the range and clear the flag for the next run.
        If RunFlags.IsCancelled Then
            EncoderState.WorkFilePath = SignalBuffers.FileTitle
            EncoderState.TimeRangeNs = (EncoderState.SampleCount) * EncoderState.TimeRangeNs / NumSOut
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
            RunFlags.IsCancelled = False
        End If

        SignalBuffers.IsLooped = False
        ' When macro recording is on, the shift is added to lstMacro with any comma replaced by a
        ' period, so the line does not depend on a comma decimal separator; an empty text box
        ' records an empty value.
        If RunFlags.Macro_Params Then
            Dim varLocalText As String = ""
            Dim varLocalText2 As String = ""
            Dim varLocalText3 As String = ""
            If TextBox1.Text = "" Then
            Else
                varLocalText2 = TextBox1.Text
                varLocalText3 = varLocalText2
                If varLocalText2.Contains(",") Then
                    varLocalText3 = varLocalText2.Replace(",", ".")
                End If
                varLocalText = varLocalText3
            End If
            Dim ind5 As Integer = My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "pipette)1," & varLocalText & ");")
        End If
        Me.Cursor = Cursors.Default
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

End Class
End Namespace
