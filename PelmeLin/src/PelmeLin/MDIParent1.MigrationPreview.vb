' Handles menu and button actions on the MDI parent that work on the active MainForm child:
' starting and stopping macro recording, preparing an FFT before opening a saved macro, averaging
' each trace along hyperbolas, and showing a speed value. BuildDelayTables fills
' CoreValues.Weights and CoreValues.Offsets with sample indices into a window of neighbouring
' traces. ExportAscanData reads those tables to average each sample along its hyperbola and writes
' the result to a temp file, which then becomes the child's working file. State passes through
' shared holders such as EncoderState, SignalBuffers, RunFlags and CoreValues rather than through
' parameters, so these values must be current before each call.
Imports System.Threading
Imports Infragistics.Win
Imports System.Windows.Forms
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Private Sub OnFirstToolClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NormalizationToolStripMenuItem.Click

        ValidateMarkerState()

    End Sub

    ''' <summary>
    ''' Both the menu item and the toolbar button route to the same dialog.
    ''' </summary>
    Private Sub OnSecondToolClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReverseToolStripMenuItem.Click, btnReverseFile.Click

        ShowLoadingDialog()

    End Sub

    Private Sub OnThirdToolClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LokalPeaksToolStripMenuItem.Click

        OnSettingsClick()

    End Sub

    Private Sub OnFourthToolClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MigrationToolStripMenuItem.Click

        OnDConstDialogClick()

    End Sub

    ''' <summary>
    ''' Acts only when the active MDI child is a MainForm. The child is also stored in
    ''' EncoderState.ActiveScanForm for the call that follows.
    ''' </summary>
    Private Sub OnVelocityAnalysisMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VelocityAnalysisToolStripMenuItem1.Click

        EncoderState.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim objV = CType(EncoderState.ActiveScanForm, MainForm)

            CallVelocityAnalysis()

        End If

    End Sub

    ''' <summary>
    ''' When HyperbolaState.fIsDrive is set, recording is refused and a message is shown instead.
    ''' Otherwise each list box of the active MainForm is reset to hold only the value current at
    ''' the start of recording, and recording mode is switched on.
    ''' </summary>
    Public Sub Call_CreateMacro()

        If HyperbolaState.fIsDrive Then

            StatusMessages.StatusText = StringTable.DecodeString(54295)
            StatusMessages.Show2()

            ' The text shown is StatusMessages.Value2 after Show2, not StatusText itself.
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2

            MsgBox(StatusMessages.SelectedFolderDescription)

        Else

            EncoderState.ActiveScanForm = Me.ActiveMdiChild

            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then

                Dim M As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

                ' Clearing first keeps each list at exactly one item.
                lstMacro.Items.Clear()
                M.lstPath.Items.Clear()
                M.lstSampl.Items.Clear()
                M.ScaleMarkerList.Items.Clear()

                M.lstRange.Items.Clear()

                M.lstScansB.Items.Clear()

                M.SpectraList.Items.Clear()


                Dim I As Integer

                I = M.lstPath.Items.Add(EncoderState.WorkFilePath)

                I = M.lstSampl.Items.Add(EncoderState.SampleCount)

                M.ScaleMarkerList.Items.Add(EncoderState.ScansPerMeter)

                I = M.lstRange.Items.Add(EncoderState.TimeRangeNs)


                I = M.lstScansB.Items.Add(EncoderState.Long15)


                I = M.SpectraList.Items.Add(EncoderState.TotalTraceCount)

                M.UrLabel.Text = "Stop Recording Macro!"
                ' The previous channel count is saved in RunFlags.SavedChannelCount before it is
                ' forced to 2 for the recording.
                RunFlags.SavedChannelCount = SignalBuffers.ChannelCount
                SignalBuffers.ChannelCount = 2

                ' Recording takes these switches together: non-interactive mode, the visible
                ' indicator and stop button, the blink timer, and Macro_Params set by
                ' EnableRecording. StopMacroRecording turns them off again.
                RunFlags.IsInteractive = False
                lblRec.Visible = True
                tbStopMacro.Visible = True
                tmRec.Enabled = True
                EnableRecording()


            End If

        End If

    End Sub

    Private Sub OnCreateMacroClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Call_CreateMacro()

    End Sub

    Private Sub EnableRecording()

        RunFlags.Macro_Params = True
    End Sub


    Private Sub OnStopMacroClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        StopMacroRecording()

    End Sub

    ''' <summary>
    ''' Turns off the timer and Macro_Params, hides the indicator and stop button, then shows the
    ''' save dialog modally.
    ''' </summary>
    Private Sub StopMacroRecording()

        RedoButton.Enabled = True


        tmRec.Enabled = False
        RunFlags.Macro_Params = False

        lblRec.Visible = False
        tbStopMacro.Visible = False

        Dim result As DialogResult = My.Forms.dlgSaveMacro.ShowDialog()

    End Sub

    ''' <summary>
    ''' The FFT step runs only when a MainForm is active, but the open-macro dialog is shown in
    ''' every case.
    ''' </summary>
    Private Sub ShowCalibrationDialog()

        EncoderState.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then

            Dim M As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

            M.GetGlobalSettings()

            ' The FFT uses the full sample range and the full cut range. WorkFilePath is taken from the
            ' child so GetFFT_Data reads its current file.
            SignalBuffers.StartSample = 1
            SignalBuffers.EndSample = EncoderState.TotalTraceCount
            SignalBuffers.LowCutIndex = 1
            SignalBuffers.HighCutIndex = CShort(EncoderState.SampleCount)
            EncoderState.WorkFilePath = M.lblTempF.Text

            M.GetFFT_Data()

        End If

        Dim result As DialogResult = My.Forms.dlgOpenMacro.ShowDialog()

    End Sub

    Private Sub OnCalibrationClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ShowCalibrationDialog()

    End Sub

    ''' <summary>
    ''' Alternates the record label between red and green on each tick. Any other colour leaves it
    ''' unchanged, so the label has to start red or green for it to blink.
    ''' </summary>
    Private Sub BlinkRecordLabel(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmRec.Tick

        Application.DoEvents()

        If lblRec.ForeColor = Color.Red Then

            lblRec.ForeColor = Color.Green

        ElseIf lblRec.ForeColor = Color.Green Then

            lblRec.ForeColor = Color.Red


        End If

    End Sub

    Private Sub ResetMacroState(ByVal sender As System.Object, ByVal e As System.EventArgs)

        HyperbolaState.CurrentMode = 1
        HyperbolaState.NextLineIndex = -1

    End Sub


    ''' <summary>
    ''' For each sample row s from 4 to SampleCount-1, stores the flattened indices where a
    ''' hyperbola through sample s crosses the neighbouring traces. Rows 0 to 3 stay zero.
    ''' ExportAscanData reads both tables, so they must be rebuilt whenever SampleCount, Level,
    ''' TimeRangeNs or ScansPerMeter change.
    ''' </summary>
    Private Sub BuildDelayTables()

        ' A failing statement is skipped. The delay is capped before CShort, so it stays in
        ' range.
        On Error Resume Next

        Dim theta As Single
        Dim i2 As Single
        Dim n_M As Integer
        Dim x As Short
        Dim s As Integer, y As Integer, k As Integer
        Dim CMI As Short

        ' The second dimension runs from 0 to 2*Level, giving one column for each k in
        ' -Level..Level. Offsets uses only its first Level+1 columns.
        n_M = 2 * CoreValues.Level

        ReDim CoreValues.Weights(CInt(EncoderState.SampleCount), n_M)
        ReDim CoreValues.Offsets(CInt(EncoderState.SampleCount), n_M)

        For s = 4 To CInt(EncoderState.SampleCount - 1)

            x = CShort(s)

            ' This is x times TimeRangeNs·1e-9/SampleCount. With TimeRangeNs = 50, SampleCount = 512 and x = 100
            ' it is about 9.77e-9.
            CoreValues.Ratio = x * (EncoderState.TimeRangeNs * 1.0E-9) / EncoderState.SampleCount

            ' theta scales the time position through _halfWidth and ScansPerMeter. A smaller theta
            ' makes the delay grow faster with k.
            theta = CSng(CoreValues.Ratio * _
                    _halfWidth * _
                    EncoderState.ScansPerMeter)

            y = 0

            ' y counts columns from 0 while k starts at -Level, so column y is trace offset y -
            ' Level. With Level = 5, column 0 is five traces to the left and column 5 is the
            ' centre.
            For k = CShort(-CoreValues.Level) To CoreValues.Level

                ' If theta is 0, k = 0 gives 0/0 and the CShort below raises an error. On Error
                ' Resume Next then skips that assignment, and CMI keeps its previous value.
                i2 = CSng(1 + (k ^ 2 / theta ^ 2))

                ' The delay is x * sqrt(1 + k²/θ²). With x = 100, k = 3 and θ = 10 that is 100 *
                ' 1.044 = 104.4, which CShort rounds to 104. It is capped at SampleCount, so it never runs
                ' past the samples of one trace.
                CMI = CShort(Math.Min(((x ^ 2) * i2) ^ (1 / 2), CDbl(EncoderState.SampleCount)))

                ' The index points into that flattened window. y picks the neighbouring trace
                ' (stride SampleCount + 4) and CMI picks the sample on the hyperbola. For example, CMI
                ' 104 at y = 2 with SampleCount = 512 gives 104 + 1032 = 1136.
                CoreValues.Weights(s, y) = CInt(CMI + (y * (EncoderState.SampleCount + 4)))

                y += 1

            Next k

            y = 0

        Next s

        ' Uses the same delay as above, but k runs from 0 to Level, so column y is trace offset y.
        ' This one-sided table serves the start-up passes in ExportAscanData.
        For s = 4 To CInt(EncoderState.SampleCount - 1)

            x = CShort(s)

            CoreValues.Ratio = x * (EncoderState.TimeRangeNs * 1.0E-9) / EncoderState.SampleCount

            theta = CSng(CoreValues.Ratio * _
                    _halfWidth * _
                    EncoderState.ScansPerMeter)

            y = 0

            For k = 0 To CoreValues.Level

                i2 = CSng(1 + (k ^ 2 / theta ^ 2))

                CMI = CShort(Math.Min(((x ^ 2) * i2) ^ (1 / 2), CDbl(EncoderState.SampleCount)))

                CoreValues.Offsets(s, y) = CInt(CMI + (y * (EncoderState.SampleCount + 4)))

                y += 1

            Next k

            y = 0

        Next s

    End Sub


    ''' <summary>
    ''' Averages traces along hyperbolas, starting at the horizontal scroll position and covering
    ''' the count in lblScansBscanGSkip plus one, since the For bounds are inclusive. It reads
    ''' WorkFilePath and writes a temp file with the same per-trace layout, using the tables from
    ''' BuildDelayTables.
    ''' </summary>
    Private Sub ExportAscanData()

        EncoderState.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then

            Dim M As MainForm = CType(EncoderState.ActiveScanForm, MainForm)


            Dim HSL As Long

            ' A negative scroll value is treated as 0, so the first trace position is never
            ' negative.
            If M.HorizontalScroll.Value < 0 Then

                HSL = 0

            Else
                HSL = M.HorizontalScroll.Value

            End If


            ' From here a failing statement is skipped and the loop carries on. For example, an
            ' index past fEcho leaves Ra unchanged.
            On Error Resume Next

            Dim fileTmp As String = My.Computer.FileSystem.GetTempFileName()

            Dim fEcho(), echoMig() As Single
            Dim Trace_In As Long
            Dim FileN As String
            Dim FileNum As Integer

            Dim strSegBin As FileStream
            Dim BI As Long
            Dim Content() As Byte

            Dim TraceEl As Long
            Dim ps As Long
            Dim Ra As Double, offset As Long, x As Long, y As Long

            Dim dist As Integer
            Dim shVal As Integer
            Dim fSingVal As Single

            Dim CalcFS_iSampl As Long

            FileN = My.Computer.FileSystem.GetName(fileTmp)
            FileNum = FreeFile()

            FileOpen(FileNum, EncoderState.WorkFilePath, OpenMode.Binary)

            strSegBin = File.OpenWrite(fileTmp)

            ' Every trace, both read and written, is SampleCount sample values followed by 4
            ' trailer values.
            CalcFS_iSampl = EncoderState.SampleCount + 4

            ' One FileGet reads 2*Level + 1 consecutive traces into fEcho. With SampleCount = 512 and
            ' Level = 5 that is 516 * 11 = 5676 values.
            TraceEl = (EncoderState.SampleCount + 4) * ((CoreValues.Level * 2) + 1)

            ReDim fEcho(CInt(TraceEl) - 1)

            Dim stepX As Integer = 0

            ' a is the last Weights column. DistNegative starts at -Level and counts the one-sided
            ' start-up passes.
            Dim a As Integer = 2 * CoreValues.Level
            Dim DistNegative As Long = CoreValues.Level * -1

            ReDim echoMig(CInt(CalcFS_iSampl))

            ' ps is the first trace of the window, so in the windowed branch the output for ps is
            ' centred on input trace ps + Level.
            For ps = HSL To CLng(HSL + CDbl(M.lblScansBscanGSkip.Text))

                Application.DoEvents()

                ' Each trace holds SampleCount + 4 four-byte singles, and FileGet positions start at 1.
                ' With SampleCount = 512 a trace is 2064 bytes, so trace 3 starts at byte 6193.
                Trace_In = ps * ((EncoderState.SampleCount + 4) * 4) + 1

                ' Stops as soon as the whole window would run past the end of the input file.
                If (Trace_In + (TraceEl * 4) - 1) > FileSystem.LOF(FileNum) Then
                    Exit For
                Else

                    FileSystem.FileGet(FileNum, fEcho, Trace_In, False)

                End If

                ' In the windowed branch each sample is the mean of the 2*Level+1 values on its
                ' hyperbola. With Level = 5, a = 10 and the sum is divided by 11.
                If DistNegative >= 0 Then

                    For x = 4 To (EncoderState.SampleCount - 1)

                        Ra = 0
                        For y = 0 To a

                            dist = CoreValues.Weights(x, y)
                            Ra = Ra + fEcho(dist)

                        Next

                        echoMig(x) = CSng(Ra / (a + 1))

                    Next x

                    ' The three trailer values are copied from the centre trace, which starts
                    ' Level*(SampleCount+4) values into the window.
                    For x = EncoderState.SampleCount To (EncoderState.SampleCount + 2)
                        echoMig(x) = fEcho(CInt(x + (CoreValues.Level * CalcFS_iSampl)))
                    Next x

                End If

                ' The start-up branch averages the Level+1 values on one side, and its trailer
                ' comes from the window's first trace.
                If DistNegative < 0 Then

                    For x = 4 To (EncoderState.SampleCount - 1)

                        Ra = 0

                        For y = 0 To CoreValues.Level

                            dist = CoreValues.Offsets(x, y)
                            Ra = Ra + fEcho(dist)

                        Next

                        echoMig(x) = CSng(Ra / (CoreValues.Level + 1))

                    Next x

                    For x = EncoderState.SampleCount To (EncoderState.SampleCount + 2)
                        echoMig(x) = fEcho(CInt(x))
                    Next x

                    DistNegative = DistNegative + 1
                    ' When the count reaches 0, ps is set to HSL - 1, so Next restarts the loop at
                    ' HSL in the windowed branch. With Level = 5 this gives 5 start-up traces
                    ' first in the file, then the full range from HSL, because the output stream
                    ' is not rewound. With Level = 0 the start-up branch never runs.
                    If DistNegative = 0 Then ps = HSL - 1

                End If

                ' echoMig indices 0 to 3 are never assigned, so the first four samples of each
                ' output trace are written as 0.
                For y = 0 To (EncoderState.SampleCount - 1)


                    ' Samples are scaled and then clamped to ±AmplitudeMax before being stored as
                    ' singles.
                    shVal = CInt(echoMig(y) * _amplitudeScale)

                    If shVal > EncoderState.AmplitudeMax Then shVal = CInt(EncoderState.AmplitudeMax)
                    If shVal < -EncoderState.AmplitudeMax Then shVal = CInt(-EncoderState.AmplitudeMax)

                    fSingVal = shVal

                    ' Each value goes out as the 4 bytes BitConverter returns for it, one
                    ' WriteByte per byte. The four trailer values that follow use the same scheme,
                    ' and the last one is always 0.
                    Content = System.BitConverter.GetBytes(fSingVal)

                    BI = 0
                    Do
                        strSegBin.WriteByte(Content(BI))
                        BI = BI + 1
                    Loop Until BI = 4

                Next

                'Time
                fSingVal = echoMig(EncoderState.SampleCount)

                Content = System.BitConverter.GetBytes(fSingVal)

                BI = 0
                Do
                    strSegBin.WriteByte(Content(BI))
                    BI = BI + 1
                Loop Until BI = 4

                'Ntr
                offset = (EncoderState.SampleCount + 1)

                fSingVal = echoMig(offset)

                Content = System.BitConverter.GetBytes(fSingVal)

                BI = 0
                Do
                    strSegBin.WriteByte(Content(BI))
                    BI = BI + 1
                Loop Until BI = 4

                'Na
                offset = (EncoderState.SampleCount + 2)

                fSingVal = echoMig(offset)

                Content = System.BitConverter.GetBytes(fSingVal)

                BI = 0
                Do
                    strSegBin.WriteByte(Content(BI))
                    BI = BI + 1
                Loop Until BI = 4

                'angle
                fSingVal = 0

                Content = System.BitConverter.GetBytes(fSingVal)

                BI = 0
                Do
                    strSegBin.WriteByte(Content(BI))
                    BI = BI + 1
                Loop Until BI = 4


            Next ps

            FileClose(FileNum)

            strSegBin.Close()

            ' The temp file becomes the child's scan file before GetValue. EncoderState.WorkFilePath is
            ' then pointed at it, so later steps read the migrated data.
            M.lblTempF.Text = fileTmp

            M.GetValue()

            EncoderState.WorkFilePath = M.lblTempF.Text

            Application.DoEvents()

            ' The palette path is set and the child's views are redrawn after GetValue, so they
            ' show the new file.
            EncoderState.ActivePaletteFilePath = M.lblPalette.Text

            M.RedrawPalBMP()

            M.REDRAW_B()


            M.RedrawAscan_Processing()

        End If

    End Sub

    ''' <summary>
    ''' Shows the speed to four decimals and mirrors it on SpeedTrackBar at 10000 steps per unit,
    ''' capped at MaxValue, so 0.1000 sets the bar to 1000. Any error jumps to L0 and skips
    ''' everything after it, including the child redraw.
    ''' </summary>
    Private Sub UpdateSpeedDisplay()

        On Error GoTo L0

        Dim n As Double

        ' ^ binds first, so this is (Wavelength / Factor08^0.5) * 1e-9. With Wavelength = 1e8 and
        ' Factor08 = 9 the result is about 0.0333.
        n = HyperbolaState.Wavelength / EncoderState.Factor08 ^ 0.5 * 1.0E-9

        txtSpeed.Text = Format(n, "#0.0000")

        ' In this branch the bar is moved only when the text contains " m/ns".
        If EncoderState.UsesDecimalComma = False Then

            Dim EntryVel As String = txtSpeed.Text

            If EntryVel.Contains(" m/ns") Then

                Dim wVel As String = EntryVel.Replace(" m/ns", ".6080")

                Dim NumerVelf As Single

                NumerVelf = CType(txtSpeed.Text, Double) * 10000

                If NumerVelf > SpeedTrackBar.MaxValue Then NumerVelf = SpeedTrackBar.MaxValue

                SpeedTrackBar.Value = CType(NumerVelf, Integer)

            End If

        End If


        If EncoderState.UsesDecimalComma = True Then

            Dim NumerVelf As Single

            ' CType parses the formatted text using the current culture.
            NumerVelf = CType(txtSpeed.Text, Double) * 10000

            If NumerVelf > SpeedTrackBar.MaxValue Then NumerVelf = SpeedTrackBar.MaxValue

            SpeedTrackBar.Value = CType(NumerVelf, Integer)

        End If


        EncoderState.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then

            Dim M As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

            ' The child's working file is taken from Label1 and copied to
            ' EncoderState.WorkFilePath before REDRAW_B, the same order ExportAscanData uses.
            M.lblTempF.Text = Label1.Text
            EncoderState.WorkFilePath = M.lblTempF.Text

            M.REDRAW_B()

        End If

L0:
    End Sub


End Class
End Namespace
