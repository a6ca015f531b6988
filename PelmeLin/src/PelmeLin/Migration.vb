' Reads a binary file of fixed-length traces and, for each trace, averages samples taken along
' hyperbola-shaped paths through a run of neighbouring traces, then scales, clips and writes the
' result to a new temp file in the same record layout. OK_Button_Click (from the dialog entries)
' or ResetAndRun (from RunFlags values) sets CoreValues.Level and PExpect first. It then calls
' GetApertArr to fill the CoreValues.Weights and CoreValues.Offsets index tables, and only after
' that calls MigrateData, which reads those tables trace by trace. MigrateData ends by pointing
' EncoderState at the new file and redrawing the main form, or by deleting the file when Button1
' has set RunFlags.CancelRequested. State passes between these calls through the form's fields and
' the shared EncoderState, CoreValues, HyperbolaState and RunFlags members.
Imports App

Namespace PelmeLin
Public Class Migration
    Dim Fn As String
    Dim InProcess As Boolean
    ''' <summary>
    ''' Holds 2*Level+1 consecutive input traces, read in one FileGet starting at the current trace;
    ''' the index tables address it as flat positions.
    ''' </summary>
    Private baPool() As Single
    ''' <summary>
    ''' One output trace of SampleCount+4 Singles, built from baPool before gain and clipping are
    ''' applied.
    ''' </summary>
    Private baTrace() As Single
    Private iCurTr As Integer
    Private lArrPos As Integer
    Private fsOut As System.IO.FileStream
    Private x0 As Long
    Private temp() As Byte
    Private x As Long
    Private g As Long
    Private k As Long
    Private TimeBetSamp As Long
    Private x3 As Long
    Private MaxT As Integer = -32000
    Private MinT As Integer = -32000
    Private FStepTime As Long
    Private LastTime As Long = -32000
    Private x7 As Long
    ''' <summary>
    ''' Sample window worked out by OK_Button_Click and ResetAndRun from the start and end entries.
    ''' </summary>
    Dim MinAm As Integer
    Dim MaxAm As Integer
    Dim x10 As Integer
    Private TrNDone As Long = 0
    Private TotalStepsCalled As Long
    Dim cMin() As Long
    Dim cMax() As Long
    Dim Chk As Short
    Dim FStep() As Long
    Dim TStep() As Long
    Dim FStepT() As Long
    Dim TStepT() As Long
    Dim x2 As Long
    Dim lPool As Integer
    Dim x4 As Long = 3
    Dim i As Short
    Dim Curv As Single
    Dim x8 As Integer
    Dim x9 As Integer
    Dim index As Integer
    Dim AperLen As Short
    Dim a1 As Single
    Dim ddMin As Single
    ''' <summary>
    ''' Set before GetApertArr, which scales every sample's path by it. For a positive Wavelength
    ''' the Wavelength cancels out and the value is ddMin/2e-9, so an expect of 0.1 gives 5e7.
    ''' </summary>
    Dim PExpect As Double
    ''' <summary>
    ''' Default expect shown by Migration_Load. OK_Button_Click also puts this value into txtApert
    ''' when the aperture entry is numeric but zero or negative.
    ''' </summary>
    Dim d1 As Single
    Dim Gain As Single

    ''' <summary>
    ''' Validates every entry, and each failure shows the same status message and leaves the run
    ''' unstarted. It then derives the window, Level, Scale and PExpect and calls GetApertArr and
    ''' MigrateData in that order.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim StrTmp As String
        Dim Expect As Double
        Dim dblStart, dblEnd As Single
        StrTmp = TextBox1.Text
        If Not IsNumeric(StrTmp) Then
            StatusMessages.StatusText = "46"
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
            Exit Sub
        ElseIf TextBox1.Text = "" Or CDbl(TextBox1.Text) <= 0 Then
            StatusMessages.StatusText = "46"
            StatusMessages.Show2()
            Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
            Exit Sub
        End If
        If txtApert.Text = "" Then
            StatusMessages.StatusText = "46"
            StatusMessages.Show2()
            txtApert.Focus()
            MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")

            Exit Sub

        Else
            StrTmp = txtApert.Text
            If Not IsNumeric(StrTmp) Then
                StatusMessages.StatusText = "46"
                StatusMessages.Show2()
                MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
                txtApert.Text = ""
                txtApert.Focus()
                Exit Sub
            Else
                ' A numeric aperture that is zero or negative is not rejected; the box gets d1
                ' instead.
                If txtApert.Text = "" Or CDbl(txtApert.Text) <= 0 Then
                    txtApert.Text = Format(d1, "0.00")
                End If
            End If
        End If
        StrTmp = txtGain.Text
        If Not IsNumeric(StrTmp) Then
            StatusMessages.StatusText = "46"
            StatusMessages.Show2()
            Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
            txtGain.Text = ""
            txtGain.Focus()
            Exit Sub
        ElseIf txtGain.Text = "" Then
            StatusMessages.StatusText = "46"
            StatusMessages.Show2()
            txtGain.Focus()
            Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")

            Exit Sub
        End If
        StrTmp = TextBox1.Text
        If (StrTmp).Contains(",") Then
            Dim result As String = StrTmp.Replace(",", ".")
            Expect = StrTmp
        Else
            Expect = StrTmp
        End If
        StrTmp = txtStart.Text


        If Not IsNumeric(StrTmp) Then
            StatusMessages.StatusText = "46"
            StatusMessages.Show2()
            Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
            Exit Sub
        End If
        dblStart = txtStart.Text
        If (StrTmp).Contains(",") Then
            StrTmp.Replace(",", ".")
            dblStart = StrTmp
        Else
            dblStart = StrTmp
        End If
        StrTmp = txtEnd.Text
        If Not IsNumeric(StrTmp) Then
            StatusMessages.StatusText = "46"
            StatusMessages.Show2()
            Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
            Exit Sub


        End If


        If (StrTmp).Contains(",") Then
            Dim result As String = StrTmp.Replace(",", ".")
            dblEnd = StrTmp
        Else
            dblEnd = StrTmp
        End If
        If rbSamp.Checked Then
            ' In sample mode the window must start at 1 or later. An end past SampleCount is clamped to
            ' SampleCount.
            If dblStart <= 0 Or dblStart > EncoderState.SampleCount Then
                StatusMessages.StatusText = "46"
                StatusMessages.Show2()
                Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
                Exit Sub
            End If

            If dblEnd < dblStart Then
                StatusMessages.StatusText = "46"
                StatusMessages.Show2()
                MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
                Exit Sub
            End If
            If dblEnd > EncoderState.SampleCount Then dblEnd = EncoderState.SampleCount

        End If
        If Not rbSamp.Checked Then
            ' In time mode, start and end must lie between 0 and TimeRangeNs, and end must not
            ' come before start.
            If dblStart < 0 Or dblStart > EncoderState.TimeRangeNs Then

                StatusMessages.StatusText = "46"
                StatusMessages.Show2()
                Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
                Exit Sub
            End If

            If dblEnd < Val(txtStart.Text) Or dblEnd > EncoderState.TimeRangeNs Then
                StatusMessages.StatusText = "46"
                StatusMessages.Show2()
                Dim msgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "")
                Exit Sub


            End If

        End If

        ' Entries above 0.29 are cut to 0.29, and the box then shows the value that is used.
        If Expect > 0.29 Then Expect = 0.29
        TextBox1.Text = Expect
        If rbSamp.Checked Then

            ' Sample mode treats the end as exclusive: start 1 and end 512 give MinAm 1 (raised to
            ' 3 below) and MaxAm 511.
            MinAm = CInt(dblStart)
            MaxAm = CInt(dblEnd - 1)
        End If
        If rbTime.Checked Then

            ' A time window is converted to samples as t*SampleCount/TimeRangeNs. With SampleCount = 512,
            ' TimeRangeNs = 100 and t = 25, the result is sample 128.
            MinAm = CInt((dblStart * EncoderState.SampleCount) / EncoderState.TimeRangeNs)
            MaxAm = CInt((dblEnd * EncoderState.SampleCount) / EncoderState.TimeRangeNs - 1)
            ' A start that converts to sample 0 or lies past the last sample falls back to 0. In
            ' the same way, an end out of range falls back to SampleCount.
            If MinAm <= 0 Or MinAm >= EncoderState.SampleCount Then
                MinAm = 0
                dblStart = 0
            End If
            If MaxAm >= EncoderState.SampleCount Or MaxAm <= 0 Then
                MaxAm = CInt(EncoderState.SampleCount)
                dblEnd = EncoderState.TimeRangeNs
            End If
        End If
        If MinAm < 3 Then MinAm = 3
        ' Converts decibels to a factor: 20 dB gives 10 and 6 dB about 2. Fix drops any fraction
        ' first. MigrateData works out its own factor, fGain, from the box with Val, and that
        ' factor is the one applied.
        Gain = 10 ^ (Fix(txtGain.Text) / 20)


        ' Half the aperture, in traces on each side of the apex: an aperture of 10 gives Level 5,
        ' so the pool and the Weights rows span 11 traces.
        CoreValues.Level = Fix(txtApert.Text) / 2

        ddMin = CSng(Expect)
        HyperbolaState.Scale = (HyperbolaState.Wavelength * 1.0E-09 / ddMin) ^ 2

        PExpect = HyperbolaState.Wavelength / (2 * CDbl(HyperbolaState.Scale) ^ 0.5)
        ' Disabled once the entries are accepted, so that a second click cannot start another
        ' pass while the loop pumps messages with DoEvents. Cancel_Button_Click and the end of
        ' MigrateData enable it again.
        OK_Button.Enabled = False
        ' GetApertArr must run first, because MigrateData indexes Weights and Offsets as sized for
        ' the current Level.
        GetApertArr()
        MigrateData()

    End Sub

    ''' <summary>
    ''' Re-enables OK so that a later pass can start, then closes with Cancel. It does not stop a
    ''' running pass; Button1 does that.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        OK_Button.Enabled = True
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Reads each trace with its pool of following traces, averages the samples at the positions
    ''' stored in Weights or Offsets, applies gain and clipping, and appends the record to Fn. The
    ''' pool length and iApLen use CoreValues.Level as it stands on entry, so GetApertArr must have
    ''' run with that same Level.
    ''' </summary>
    Private Sub MigrateData()
        ' From here on, any failing statement is skipped and execution carries on with the next
        ' one.
        ' Only a failed open of the input file or a failed trace stops the run (checked below).
        On Error Resume Next
        ' Output goes to a new temp file. The input at WorkFilePath is left untouched until WorkFilePath is
        ' pointed at Fn.
        Fn = My.Computer.FileSystem.GetTempFileName()
        Dim n, lPos, lTrLen, iPos, lSmp As Long
        Dim iVal As Single
        Dim sTmpName As String = My.Computer.FileSystem.GetName(Fn)
        Dim iFile As Integer = FreeFile()
        Err.Clear()
        ' Error 53 is the runtime's file-not-found error, raised so that a missing file takes the
        ' same path as a failed open.
        If System.IO.File.Exists(EncoderState.WorkFilePath) Then FileOpen(iFile, EncoderState.WorkFilePath, OpenMode.Binary) Else Err.Raise(53)
        ' A missing or unreadable input file stops the run: the error is shown and the scan is
        ' left as it was.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            OK_Button.Enabled = True
            Exit Sub
        End If
        fsOut = System.IO.File.OpenWrite(Fn)
        lTrLen = EncoderState.SampleCount + 4
        ' ReDim takes an upper bound, so baTrace holds SampleCount+5 Singles, at indexes 0 to
        ' SampleCount+4.
        ReDim baTrace(lTrLen)
        ' With SampleCount 512 and Level 5, the pool is 516*11 = 5676 Singles: the current trace
        ' and the 10 after it. The largest Weights entry, 512 + 10*516 = 5672, stays inside it.
        Dim lPoolLen As Long = (EncoderState.SampleCount + 4) * (CoreValues.Level * 2 + 1)
        ReDim baPool(lPoolLen)
        Dim iCnt As Integer = 0
        Dim lCnt As Long = 0
        Dim iSmp As Double
        Dim iAp As Integer
        Dim iApLen As Integer = CoreValues.Level * 2
        Dim ind As Integer
        ' kt counts up from -Level while the pool is being started; the two passes below read and
        ' advance it.
        Dim kt As Long = CoreValues.Level * -1
        If Not RunFlags.IsInteractive And Not RunFlags.IsCancelled Then
            PrBar.Maximum = EncoderState.TotalTraceCount
            PrBar.Minimum = 0
            PrBar.Value = 0
        End If
        Dim iAmp As Integer
        ' Same decibel rule as OK_Button_Click, but it uses Val without Fix, so 4.5 dB gives a
        ' factor of about 1.68.
        Dim fGain As Single = 10 ^ (Val(txtGain.Text) / 20)
        If fGain <= 0 Then
            fGain = 1
        End If
        If Val(txtApert.Text) <= 0 Then
            txtApert.Text = "10"
        End If
        ' The Offsets pass below reads Level from this point on, while lPoolLen and iApLen keep
        ' the value Level had on entry.
        CoreValues.Level = Val(txtApert.Text) / 2
        Dim ilSample As Long = EncoderState.SampleCount + 4 - 1
        ' Holds exactly one trace; buf is the source of the three copied header values and of
        ' records whose pool would run past the file.
        Dim buf(ilSample) As Single
        Dim blReset As Boolean = False
        Dim mainfrm As MainForm
        For n = 0 To EncoderState.TotalTraceCount - 1
            If Err.Number <> 0 Then Exit For
            ' DoEvents lets a Button1 click set CancelRequested between traces.
            System.Windows.Forms.Application.DoEvents()
            ' Cancelling closes both files and deletes the partial output before lblCancelled
            ' redraws the view, so the work file is never switched.
            If RunFlags.CancelRequested Then
                PrBar.Value = 0
                fsOut.Close()
                FileClose(iFile)
                Kill(Fn)
                StatusMessages.StatusText = "26302"
                StatusMessages.Show2()
                MsgBox(StatusMessages.Value2)
                GoTo lblCancelled
            End If
            If Not RunFlags.IsInteractive And Not RunFlags.IsCancelled Then
                PrBar.Value = n
            End If
            ' Batch-style and interactive runs report progress on the bars of other dialogs
            ' instead of PrBar.
            If RunFlags.IsCancelled Then
                My.Forms.dlgBath.pbFunction.Value = n
            End If

            System.Windows.Forms.Application.DoEvents()
            If RunFlags.IsInteractive Then

                My.Forms.dlgOpenMacro.pbFunction.Value = n
                ' This check can see a request made during the DoEvents just above. It leaves the
                ' loop without going to lblCancelled.
                If RunFlags.CancelRequested Then

                    fsOut.Close()
                    FileClose(iFile)
                    Kill(Fn)
                    RunFlags.Aborted = True
                    Exit For
                End If
            End If
            System.Windows.Forms.Application.DoEvents()
            ' Each trace takes SampleCount+4 Singles of 4 bytes, and FileGet positions start at 1. With
            ' SampleCount = 512, trace 2 starts at byte 2*516*4+1 = 4129.
            lPos = n * (EncoderState.SampleCount + 4) * 4 + 1
            ' FileGet into a Single array fills the whole array, so buf receives one full trace.
            FileGet(iFile, buf, lPos)

            blReset = False
            ' blReset marks a trace whose pool would reach past the end of the file. Such a trace
            ' is written from buf as read, with no averaging and no gain.
            If lPos + lPoolLen * 4 + 1 > LOF(iFile) Then
                blReset = True
            End If

            If blReset = False Then
                ' The pool read starts at the same position as buf, so pool trace 0 is trace n
                ' itself and the rest are the traces after it.
                FileGet(iFile, baPool, lPos)
                ' Weights pass: each sample from 4 upward becomes the mean of 2*Level+1 pool
                ' values, one from each pool trace, at the path positions stored by GetApertArr.
                ' Samples 0 to 3 are not set here.
                If Not (kt < 0) Then
                    For x = 4 To EncoderState.SampleCount - 1
                        iSmp = 0
                        For iAp = 0 To iApLen
                            ind = CoreValues.Weights(x, iAp)
                            iSmp = iSmp + baPool(ind)
                        Next iAp
                        baTrace(x) = iSmp / (iApLen + 1)
                    Next
                End If
                ' Offsets pass: the same mean over Level+1 pool traces, from trace n outward. It
                ' runs while kt is 0 or below. On the one pass where both passes run, it runs
                ' second, so its result is what baTrace holds.
                If Not (kt > 0) Then

                    For x = 4 To EncoderState.SampleCount - 1
                        iSmp = 0
                        For iAp = 0 To CoreValues.Level
                            ind = CoreValues.Offsets(x, iAp)
                            iSmp = iSmp + baPool(ind)
                        Next iAp
                        baTrace(x) = iSmp / (CoreValues.Level + 1)
                    Next
                    kt += 1
                End If
                ' With Level 5, kt runs from -5 to 0 over traces 0 to 4, and only the pass where
                ' it reaches 0 writes a record. Setting n to 0 makes the For continue from trace
                ' 1, so when the pool fits, the output holds one record per input trace.
                If kt = 0 Then n = 0
            End If


            ' The three header values are copied in before the gain loop, so they too are scaled,
            ' clipped and rounded.
            For lSmp = 0 To 2
                baTrace(lSmp) = buf(lSmp)
            Next
            ' Nothing is written while kt is still negative.
            If Not (kt < 0) Then
                For lSmp = 0 To EncoderState.SampleCount - 1

                    If blReset Then
                        iAmp = buf(lSmp)
                    Else
                        ' Integer conversion rounds to the nearest whole number: 12.6 with fGain 2
                        ' gives 25.2, which becomes 25.
                        iAmp = baTrace(lSmp) * fGain
                    End If

                    ' Amplitudes are clipped to plus or minus AmplitudeMax. Because iAmp is an
                    ' Integer, each value is also rounded to a whole number before it is written
                    ' as a Single.
                    If iAmp > EncoderState.AmplitudeMax Then iAmp = EncoderState.AmplitudeMax
                    If iAmp < -EncoderState.AmplitudeMax Then iAmp = -EncoderState.AmplitudeMax
                    iVal = iAmp

                    ' Each value is written as the four bytes of a Single, the size per value that
                    ' the lPos arithmetic assumes.
                    temp = BitConverter.GetBytes(iVal)
                    For x0 = 0 To 3
                        fsOut.WriteByte(temp(x0))
                    Next
                Next


                ' Three trailing values and a zero fill each output record to SampleCount+4 Singles.
                ' This is the same layout as the input, and the trace count taken from the file
                ' size depends on it.
                iVal = baTrace(EncoderState.SampleCount)

                temp = BitConverter.GetBytes(iVal)
                For x0 = 0 To 3
                    fsOut.WriteByte(temp(x0))
                Next
                iPos = EncoderState.SampleCount + 1

                iVal = baTrace(iPos)
                temp = BitConverter.GetBytes(iVal)
                For x0 = 0 To 3
                    fsOut.WriteByte(temp(x0))
                Next

                iPos = EncoderState.SampleCount + 2

                iVal = baTrace(iPos)

                temp = BitConverter.GetBytes(iVal)
                For x0 = 0 To 3
                    fsOut.WriteByte(temp(x0))
                Next

                iVal = 0

                temp = BitConverter.GetBytes(iVal)
                For x0 = 0 To 3
                    fsOut.WriteByte(temp(x0))
                Next
            End If
        Next
        ' A trace that fails, such as a read past the end of the file or an index out of range,
        ' stops the run: the error is shown, the new file is deleted and the scan is left as it was.
        If Err.Number <> 0 Then
            fsOut.Close()
            FileClose(iFile)
            Kill(Fn)
            MsgBox(Err.Description)
            OK_Button.Enabled = True
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        FileClose(iFile)
        fsOut.Close()
        ' When macro parameters are being recorded, the three entries are logged with commas
        ' turned into dots, so a decimal comma cannot be confused with the separators between
        ' them.
        If RunFlags.Macro_Params Then
            Dim StrtmpExprExpect As String
            Dim StrRes As String
            Dim StrfrmExprExpect As String = ""
            Dim strGain As String = ""
            Dim StrApert As String = ""
            If TextBox1.Text <> "" Then
                StrtmpExprExpect = TextBox1.Text
                StrRes = StrtmpExprExpect

                If (StrtmpExprExpect).Contains(",") Then

                    StrRes = StrtmpExprExpect.Replace(",", ".")
                End If

                StrfrmExprExpect = StrRes
            End If

            If txtApert.Text <> "" Then

                StrtmpExprExpect = txtApert.Text
                StrRes = StrtmpExprExpect

                If (StrtmpExprExpect).Contains(",") Then

                    StrRes = StrtmpExprExpect.Replace(",", ".")
                End If
                StrApert = StrRes
            End If
            If txtGain.Text <> "" Then

                StrtmpExprExpect = txtGain.Text
                StrRes = StrtmpExprExpect

                If (StrtmpExprExpect).Contains(",") Then

                    StrRes = StrtmpExprExpect.Replace(",", ".")
                End If
                strGain = StrRes
            End If

            My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "acquire)" & StrfrmExprExpect & "," & StrApert & "," & strGain & ");")
        End If
        ' Interactive runs only hand the new path back through WorkFilePath and close. The main view is
        ' not redrawn here.
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            If Not RunFlags.SuppressResult Then
                EncoderState.WorkFilePath = Fn
                Me.Cursor = Cursors.Default
                Close()
                Exit Sub
            End If
        End If

        ' These runs show the new path on dlgBath and leave the main view untouched.
        If RunFlags.IsCancelled Then
            EncoderState.WorkFilePath = Fn
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
        End If
        If Not RunFlags.IsCancelled Then
            ' Only a MainForm as the active scan form is switched to the new file; otherwise
            ' EncoderState is not pointed at Fn on this path.
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                mainfrm = EncoderState.ActiveScanForm
                EncoderState.Text59 = Fn
                RuntimeState.CurrentSampleName = ""
                Dim iFile2 As Integer = FreeFile()
                FileOpen(iFile2, EncoderState.Text59, OpenMode.Binary)
                ' The new file's length is read through a separate handle, because iFile was
                ' closed above.
                EncoderState.TraceFileLength = LOF(iFile2)
                FileClose(iFile2)
                ' The trace count comes from the file size: 4 bytes per Single and SampleCount+4
                ' Singles per trace. With SampleCount = 512, a file of 2,113,536 bytes gives 1024
                ' traces.
                EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)
                EncoderState.Int04 = mainfrm.lblEnd.Text
                ScanListUpdater.UpdateScanLists()
                mainfrm.lblSampl.Text = EncoderState.SampleCount
                mainfrm.lblRange.Text = Format(EncoderState.TimeRangeNs, "")
                mainfrm.lblTempF.Text = Fn
                ' WorkFilePath is taken from lblTempF after GetValue has run, with lblTempF set to
                ' Fn just before.
                mainfrm.GetValue()
                EncoderState.WorkFilePath = mainfrm.lblTempF.Text
                System.Windows.Forms.Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = mainfrm.lblPalette.Text
                mainfrm.RedrawPalBMP()
                mainfrm.REDRAW_B()
                mainfrm.RedrawAscan_Processing()
            End If
        End If
        ' On success, OK is re-enabled and the dialog closes with OK.
        OK_Button.Enabled = True
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
        Exit Sub
' Reached only from the cancel check at the top of the loop, after the output was deleted. The
' main view is redrawn from its current file, and the pool memory is released.
lblCancelled:
        ReDim baPool(0)
        lPos = 0
        ' In these runs the form simply closes, with no DialogResult set here.
        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                mainfrm = EncoderState.ActiveScanForm
                mainfrm.lblSampl.Text = EncoderState.SampleCount
                mainfrm.lblRange.Text = Format(EncoderState.TimeRangeNs, "")
                mainfrm.GetValue()
                EncoderState.WorkFilePath = mainfrm.lblTempF.Text
                System.Windows.Forms.Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = mainfrm.lblPalette.Text
                mainfrm.RedrawPalBMP()
                mainfrm.REDRAW_B()
                mainfrm.CalluppdateRuller()
                mainfrm.RedrawAscan_Processing()
            End If
            OK_Button.Enabled = True
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
        Close()
    End Sub

    ''' <summary>
    ''' Builds, for each sample i from 4 to SampleCount-1, flat baPool indexes where a hyperbola
    ''' with its apex at sample i crosses each trace offset. Weights covers offsets -Level to Level,
    ''' with its apex at index Level. Offsets covers 0 to Level, with its apex at index 0.
    ''' </summary>
    Private Sub GetApertArr()
        Dim iLen As Integer = CoreValues.Level * 2
        ReDim CoreValues.Weights(EncoderState.SampleCount, iLen)
        ReDim CoreValues.Offsets(EncoderState.SampleCount, iLen)
        On Error Resume Next
        For x8 = 4 To EncoderState.SampleCount - 1
            i = x8
            ' Ratio maps sample i onto TimeRangeNs*1e-9 spread over SampleCount samples. With TimeRangeNs =
            ' 100 and SampleCount = 512, sample 256 maps to 5e-8.
            CoreValues.Ratio = i * (EncoderState.TimeRangeNs * 1.0E-09) / EncoderState.SampleCount
            ' Curv grows with i, so deeper samples get flatter paths. With TimeRangeNs 100,
            ' SampleCount 512, PExpect 5e7 and ScansPerMeter 2, sample 256 gives Curv = 5e-8*5e7*2
            ' = 5.
            Curv = CoreValues.Ratio * PExpect * EncoderState.ScansPerMeter
            index = 0
            For x9 = -CoreValues.Level To CoreValues.Level
                a1 = 1 + x9 ^ 2 / Curv ^ 2
                ' Continuing that example with offset 3: a1 = 1 + 9/25 = 1.36, the root gives
                ' about 298.5, and the Short stores 299.
                AperLen = (i ^ 2 * a1) ^ 0.5
                ' Clamping keeps the index inside its own pool trace. An AperLen past SampleCount would
                ' read into the next trace.
                If AperLen > EncoderState.SampleCount Then
                    AperLen = EncoderState.SampleCount
                End If
                ' The stored value is a flat index into baPool: sample AperLen of pool trace
                ' number index, where each trace is SampleCount+4 values long. With index 2, AperLen
                ' 125 and SampleCount 512 the result is 125 + 2*516 = 1157.
                CoreValues.Weights(x8, index) = AperLen + index * (EncoderState.SampleCount + 4)
                index += 1
            Next
            index = 0
        Next
        For x8 = 4 To EncoderState.SampleCount - 1
            i = x8
            CoreValues.Ratio = i * (EncoderState.TimeRangeNs * 1.0E-09) / EncoderState.SampleCount
            Curv = CoreValues.Ratio * PExpect * EncoderState.ScansPerMeter
            index = 0
            ' Only the right half of the same curve is used, with offset 0 at index 0, so the apex
            ' sits on the current trace rather than Level traces along.
            For x9 = 0 To CoreValues.Level
                a1 = 1 + x9 ^ 2 / Curv ^ 2
                AperLen = (i ^ 2 * a1) ^ 0.5
                If AperLen > EncoderState.SampleCount Then
                    AperLen = EncoderState.SampleCount
                End If
                CoreValues.Offsets(x8, index) = AperLen + index * (EncoderState.SampleCount + 4)
                index += 1
            Next
            index = 0
        Next
    End Sub

    ''' <summary>
    ''' Runs without the dialog: the form is hidden, the entries come from RunFlags.MigrationExpect,
    ''' MigrationGain and MigrationAperture, and the window covers every sample. Unless IsCancelled
    ''' is set, the run is marked interactive, so MigrateData hands the new path back through
    ''' WorkFilePath. The expect value is neither checked nor clamped here.
    ''' </summary>
    Public Sub ResetAndRun()
        If Not RunFlags.IsCancelled Then
            RunFlags.IsInteractive = True
            EncoderState.Flag34 = False
        End If
        Me.Visible = False
        ddMin = RunFlags.MigrationExpect
        HyperbolaState.Scale = (HyperbolaState.Wavelength * 1.0E-09 / ddMin) ^ 2
        PExpect = HyperbolaState.Wavelength / (2 * CDbl(HyperbolaState.Scale) ^ 0.5)
        txtStart.Text = "0"
        txtEnd.Text = EncoderState.SampleCount
        MinAm = CInt(Val(txtStart.Text))
        MaxAm = CInt(Val(txtEnd.Text) - 1)
        txtStart.Text = "0"
        txtEnd.Text = EncoderState.SampleCount
        ' CInt rounds gain and aperture to whole numbers before they go into the boxes that
        ' MigrateData reads again.
        txtGain.Text = CInt(RunFlags.MigrationGain)
        txtApert.Text = CInt(RunFlags.MigrationAperture)
        If txtGain.Text = "" Then txtGain.Text = "1"
        Gain = 10 ^ (Val(txtGain.Text) / 20)
        ' The tables are built for this step's aperture, the Level MigrateData takes from it.
        CoreValues.Level = Val(txtApert.Text) / 2
        GetApertArr()
        MigrateData()
    End Sub

    ''' <summary>
    ''' Prepares the dialog while it is hidden: localized texts, the en-US default thread culture,
    ''' and default entries.
    ''' </summary>
    Private Sub Migration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        StatusMessages.StatusText = "1610"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        SetFontsLang()
        Dim Amer = New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = Amer
        Cursor = Cursors.Default
        lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        PrBar.Minimum = 0
        ' MigrateData sets PrBar.Maximum again, to TotalTraceCount, when a pass starts.
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 0
        ' Default expect, from Wavelength and Factor08, shown with two decimals.
        d1 = HyperbolaState.Wavelength / EncoderState.Factor08 ^ 0.5 * 1.0E-09
        TextBox1.Text = Format(d1, "0.00")

        txtStart.Text = "0"

        txtEnd.Text = EncoderState.SampleCount


        If rbTime.Checked Then
            txtStart.Text = "0"
            txtEnd.Text = Format(EncoderState.TimeRangeNs, "0")

        End If
        ' A gain of 4 dB is a factor of about 1.58; an aperture of 10 gives Level 5 once it is
        ' halved.
        txtGain.Text = "4"

        txtApert.Text = "10"

        RunFlags.CancelRequested = False
        ' Level is set to the full aperture here; OK_Button_Click and ResetAndRun replace it with
        ' half the aperture before the tables are built.
        CoreValues.Level = CShort(Val(txtApert.Text))
        Me.Visible = True
    End Sub


    Private Sub rbTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTime.CheckedChanged
        If rbTime.Checked Then
            txtStart.Text = "0"
            txtEnd.Text = Format(EncoderState.TimeRangeNs, "0")
        End If
    End Sub
    Private Sub rbSamp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSamp.CheckedChanged

        ' Any error while filling the boxes jumps to the end and leaves them as they were.
        On Error GoTo lbl5

        If rbSamp.Checked Then
            txtStart.Text = 1

            txtEnd.Text = EncoderState.SampleCount
        End If

lbl5:
    End Sub


    Private Sub txtEnd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEnd.TextChanged

    End Sub
    ''' <summary>
    ''' Only raises the flag. MigrateData polls it after each DoEvents in its trace loop and does
    ''' the cleanup itself.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        RunFlags.CancelRequested = True
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Controls whose Tag contains Lang get their Text from StatusMessages, with the Tag as the
    ''' lookup key. Only the form's direct controls and those directly inside GroupBox1 and
    ''' GroupBox2 are covered.
    ''' </summary>
    Private Sub SetFontsLang()
        Dim ct As Control
        Dim ccn As String

        For Each ct In Me.Controls
            On Error Resume Next
            ' A control with no Tag gives an empty ccn and is skipped.
            ccn = ct.Tag
            If ccn = vbNullString Then

                Continue For
            End If
            If ccn.Contains("Lang") Then
                StatusMessages.StatusText = ct.Tag
                StatusMessages.Show2()
                ct.Text = StatusMessages.Value2
            End If
        Next ct
        For Each ct In GroupBox1.Controls
            On Error Resume Next
            ccn = ct.Tag
            If ccn = vbNullString Then
                Continue For
            End If
            If ccn.Contains("Lang") Then
                StatusMessages.StatusText = ct.Tag
                StatusMessages.Show2()
                ct.Text = StatusMessages.Value2

            End If
        Next ct
        For Each ct In GroupBox2.Controls
            On Error Resume Next
            ccn = ct.Tag
            If ccn = vbNullString Then
                Continue For
            End If
            If ccn.Contains("Lang") Then
                StatusMessages.StatusText = ct.Tag
                StatusMessages.Show2()
                ct.Text = StatusMessages.Value2

            End If
        Next ct


    End Sub
End Class
End Namespace
