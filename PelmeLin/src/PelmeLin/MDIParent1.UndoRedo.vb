' Handles MDI parent toolbar and menu actions that work on the active child scan form. Undo and
' redo move a position, held as text in the child's UrLabel, one step back or forward. They load
' that entry from the child's parallel list boxes into EncoderState, copy the values into the
' child's labels, reload and redraw the views, and rebuild the status strip texts. The other
' handlers load global settings and set the full scan and sample range, then open the scale, FFT
' or filter dialogs. Every handler first sets EncoderState.ActiveScanForm from ActiveMdiChild, and
' state passes between handlers only through EncoderState, SignalBuffers, RunFlags and
' StatusMessages.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only delegates to UndoStep, which disables the button while it runs and enables it again on
    ''' every path that reaches the end or the early exit.
    ''' </summary>
    Private Sub OnUndoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UndoButton.Click
        Call UndoStep()

    End Sub

    ''' <summary>
    ''' Steps the child back one entry. For example, UrLabel "3" gives ChannelIndex 2, so index 2 of
    ''' lstPath, lstSampl and the other lists is loaded and UrLabel becomes "2". Under On Error
    ''' Resume Next, any line that raises is skipped and execution goes on with the next line.
    ''' </summary>
    Private Sub UndoStep()
        'Do Undo
        On Error Resume Next
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim Ac As MainForm = EncoderState.ActiveScanForm

            ' UrLabel holds the current position as text, so CDbl of it minus 1 is the index of
            ' the previous entry.
            SignalBuffers.ChannelIndex = CDbl(Ac.UrLabel.Text) - 1
            Ac.lblDistCalc.Text = StringTable.DecodeString(12172)
            UndoButton.Enabled = False
            ' Index 0 is still a valid entry; only a negative index, from undoing at position 0,
            ' takes the Else branch.
            If SignalBuffers.ChannelIndex >= 0 Then
                Ac.UrLabel.Text = SignalBuffers.ChannelIndex
                ' While a macro is recorded, the last macro line is removed and added back with
                ' one table string replaced by another. RedoStep swaps the same two strings the
                ' other way, so an undo followed by a redo restores the line.
                If RunFlags.UsingMacro Then
                    ' With an empty macro list Index is -1, so the Item and RemoveAt calls raise
                    ' and execution continues past them.
                    Dim Index As Int16 = lstMacro.Items.Count - 1
                    Dim List3 As String = lstMacro.Items.Item(Index)
                    lstMacro.Items.RemoveAt(Index)
                    lstMacro.EndUpdate()
                    Dim List4 As String = List3.Replace(StringTable.DecodeString(15330), StringTable.DecodeString(16943))
                    lstMacro.Items.Add(List4)
                End If
            Else
                ' The position is pinned at 0, the message is shown, and the button is enabled
                ' again before the early exit, because the enable at the end is not reached.
                Ac.UrLabel.Text = 0
                StatusMessages.StatusText = StringTable.DecodeString(52846)
                StatusMessages.Show2()
                ' Each status text follows the same pattern: set StatusText, call Show2, then read
                ' the produced text from Value2.
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                MsgBox(StatusMessages.Value2)
                UndoButton.Enabled = True
                Exit Sub
            End If

            ' The six lists are parallel and indexed by the same position, so each one needs an
            ' entry at ChannelIndex.
            EncoderState.WorkFilePath = Ac.lstPath.Items(SignalBuffers.ChannelIndex)
            EncoderState.SampleCount = Ac.lstSampl.Items(SignalBuffers.ChannelIndex)
            EncoderState.ScansPerMeter = Ac.ScaleMarkerList.Items(SignalBuffers.ChannelIndex)
            EncoderState.TimeRangeNs = Ac.lstRange.Items(SignalBuffers.ChannelIndex)
            EncoderState.TotalTraceCount = Ac.SpectraList.Items(SignalBuffers.ChannelIndex)
            EncoderState.Long16 = Ac.lstScansB.Items(SignalBuffers.ChannelIndex)

            Ac.lblTsize.Text = EncoderState.LoadedFileLength
            Ac.lblAmScans.Text = EncoderState.TotalTraceCount
            Ac.lblScansBscanGSkip.Text = EncoderState.Long16
            Ac.lblSampl.Text = EncoderState.SampleCount
            ' The range label is formatted with a table format string, while lblRange_end gets the
            ' unformatted value.
            Ac.lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
            Ac.lblScMet.Text = EncoderState.ScansPerMeter
            Ac.lblEnd.Text = Ac.lstEnd.Items(SignalBuffers.ChannelIndex)
            Ac.lblRange_end.Text = EncoderState.TimeRangeNs

            EncoderState.ActivePaletteFilePath = Ac.lblPalette.Text
            ' The palette path must be set from the child's label before RedrawPalBMP runs.
            Ac.RedrawPalBMP()

            ' lblTempF and CurrentSampleName are set before GetValue is called on the child.
            Ac.lblTempF.Text = Ac.lstPath.Items(SignalBuffers.ChannelIndex)
            RuntimeState.CurrentSampleName = Ac.lblPathName.Text
            Ac.GetValue()
            ' WorkFilePath is taken again from lblTempF after GetValue instead of keeping the value read
            ' from lstPath.
            EncoderState.WorkFilePath = Ac.lblTempF.Text
            ' GPS markers are updated only when AppSettings3.IsReady. When the sample name equals
            ' a particular table string, the marker label is set to 0 instead.
            If AppSettings3.IsReady Then
                If RuntimeState.CurrentSampleName <> StringTable.DecodeString(32300) Then
                    Ac.UppdateGPS_positions()
                Else

                    Ac.lblDrawGPS_Markers.Text = 0
                End If
            End If
            ' The B-scan and ruler are redrawn only after all values and labels for the new
            ' position are in place.
            Ac.REDRAW_B()
            Ac.CalluppdateRuller()
            StatusMessages.StatusText = StringTable.DecodeString(21616)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            ' Each status strip text is a caption from Show2, a table separator and the current
            ' value.
            SampleAmount.Text = StatusMessages.SelectedFolderDescription & StringTable.DecodeString(3773) & EncoderState.TotalTraceCount

            StatusMessages.StatusText = StringTable.DecodeString(18714)
            StatusMessages.Show2()
            tstSamTrace.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.SampleCount

            StatusMessages.StatusText = StringTable.DecodeString(18729)
            StatusMessages.Show2()
            tstRange.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.TimeRangeNs
            UndoButton.Enabled = True

            Ac.picWattefall.Refresh()
        End If
    End Sub

    Private Sub OnRedoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedoButton.Click
        Call RedoStep()

    End Sub

    ''' <summary>
    ''' Mirrors UndoStep with +1, but checks the upper bound against the lstPath count and also
    ''' redraws the A-scan processing view. For example, with 4 entries, UrLabel "2" gives index 3,
    ''' which is accepted. UrLabel "3" gives index 4, which is over the limit of 3, so a message is
    ''' shown and the method returns.
    ''' </summary>
    Private Sub RedoStep()
        'Do Redo
        On Error Resume Next
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim Ac As MainForm = EncoderState.ActiveScanForm

            RedoButton.Enabled = False
            Ac.lblDistCalc.Text = StringTable.DecodeString(12172)
            SignalBuffers.ChannelIndex = CDbl(Ac.UrLabel.Text) + 1

            ' The macro line is rewritten only when the new index is in range, so a redo that
            ' fails leaves the macro text unchanged.
            If RunFlags.UsingMacro AndAlso SignalBuffers.ChannelIndex <= Ac.lstPath.Items.Count - 1 Then
                Dim Index As Int16 = lstMacro.Items.Count - 1
                Dim List3 As String = lstMacro.Items.Item(Index)
                lstMacro.Items.RemoveAt(Index)
                lstMacro.EndUpdate()
                Dim List4 As String = List3.Replace(StringTable.DecodeString(16943), StringTable.DecodeString(15330))
                lstMacro.Items.Add(List4)
            End If
            If SignalBuffers.ChannelIndex > Ac.lstPath.Items.Count - 1 Then
                StatusMessages.StatusText = StringTable.DecodeString(52861)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                MsgBox(StatusMessages.Value2)
                RedoButton.Enabled = True
                Exit Sub
            End If
            If SignalBuffers.ChannelIndex <= Ac.lstPath.Items.Count - 1 Then
                Ac.UrLabel.Text = SignalBuffers.ChannelIndex
            Else
                Ac.UrLabel.Text = Ac.lstPath.Items.Count - 1
            End If

            ' From here the lists are indexed by UrLabel's text, which VB converts to an integer
            ' index.
            EncoderState.WorkFilePath = Ac.lstPath.Items(Ac.UrLabel.Text)
            EncoderState.SampleCount = Ac.lstSampl.Items(Ac.UrLabel.Text)
            EncoderState.ScansPerMeter = Ac.ScaleMarkerList.Items(Ac.UrLabel.Text)
            EncoderState.TimeRangeNs = Ac.lstRange.Items(Ac.UrLabel.Text)
            EncoderState.Long16 = Ac.lstScansB.Items(Ac.UrLabel.Text)

            Dim FILE_free As Integer = FreeFile()

            EncoderState.TotalTraceCount = Ac.SpectraList.Items(Ac.UrLabel.Text)
            Ac.lblAmScans.Text = EncoderState.TotalTraceCount
            Ac.lblScansBscanGSkip.Text = EncoderState.Long16
            Ac.lblSampl.Text = EncoderState.SampleCount
            Ac.lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
            Ac.lblScMet.Text = EncoderState.ScansPerMeter
            Ac.lblEnd.Text = Ac.lstEnd.Items(Ac.UrLabel.Text)
            Ac.lblRange_end.Text = EncoderState.TimeRangeNs
            EncoderState.ActivePaletteFilePath = Ac.lblPalette.Text
            Ac.RedrawPalBMP()
            Ac.lblTempF.Text = Ac.lstPath.Items(Ac.UrLabel.Text)
            RuntimeState.CurrentSampleName = Ac.lblPathName.Text
            Ac.GetValue()
            EncoderState.WorkFilePath = Ac.lblTempF.Text
            If AppSettings3.IsReady Then
                If RuntimeState.CurrentSampleName <> StringTable.DecodeString(32300) Then
                    Ac.UppdateGPS_positions()
                Else

                    Ac.lblDrawGPS_Markers.Text = 0
                End If
            End If
            Ac.REDRAW_B()
            Ac.CalluppdateRuller()
            ' UndoStep does not make this A-scan redraw.
            Ac.RedrawAscan_Processing()
            StatusMessages.StatusText = StringTable.DecodeString(21616)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            SampleAmount.Text = StatusMessages.SelectedFolderDescription & StringTable.DecodeString(3773) & EncoderState.TotalTraceCount

            StatusMessages.StatusText = StringTable.DecodeString(18714)
            StatusMessages.Show2()
            tstSamTrace.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.SampleCount

            StatusMessages.StatusText = StringTable.DecodeString(18729)
            StatusMessages.Show2()
            tstRange.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.TimeRangeNs

            RedoButton.Enabled = True

        End If
    End Sub

    ''' <summary>
    ''' Handles both the options menu item and the settings button. Each click ends any paused
    ''' state, and in wiggle mode it recomputes Long15 before the ViewSettings dialog opens.
    ''' </summary>
    Private Sub OnScaleMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click, bnSettings.Click

        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim Ac As MainForm = EncoderState.ActiveScanForm

            ' Leaving the paused state: when ColorIndex is 1 the loop flag is cleared and the left
            ' ruler repainted. LeftMargin is taken from lblSma, and tbSurface is unchecked.
            If SignalBuffers.IsPaused Then
                If SignalBuffers.ColorIndex = 1 Then
                    SignalBuffers.IsLooped = False
                    Ac.Ruler_Left.Invalidate()
                End If
                PlotSettings.LeftMargin = Ac.lblSma.Text
                SignalBuffers.IsPaused = False
                tbSurface.Checked = False
            End If

            ' The view mode comes from lblWigg's text, so the label must hold a number.
            EncoderState.ScanViewMode = Ac.lblWigg.Text
            ' In mode 1, Long15 is the waterfall width divided by WiggleTraceSpacing and converted with CLng.
            ' For example, 800 / 200 gives 4. WiggleTraceSpacing must not be zero here.
            If EncoderState.ScanViewMode = 1 Then
                Dim f As Single = Ac.picWattefall.Width / EncoderState.WiggleTraceSpacing
                ' The quotient is formatted with a table format string before CLng converts it.
                EncoderState.Long15 = CLng(Format(f, StringTable.DecodeString(12845)))
            End If
        End If

        ' The dialog opens even when no MainForm child is active.
        ViewSettings.ShowDialog()

    End Sub

    ''' <summary>
    ''' Loads global settings, sets the full scan and sample range, and has the child compute FFT
    ''' data before dlgFFT is shown modally.
    ''' </summary>
    Private Sub OnFftButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFFT.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim Ac As MainForm = EncoderState.ActiveScanForm

            Ac.GetGlobalSettings()

            ' The analysis range covers scans 1 to TotalTraceCount and samples 1 to SampleCount. Both must be set
            ' before GetFFT_Data.
            SignalBuffers.StartSample = 1
            SignalBuffers.EndSample = EncoderState.TotalTraceCount
            SignalBuffers.LowCutIndex = 1
            SignalBuffers.HighCutIndex = EncoderState.SampleCount
            EncoderState.WorkFilePath = Ac.lblTempF.Text
            Ac.lblDistCalc.Text = StringTable.DecodeString(12172)
            Ac.GetFFT_Data()
            dlgFFT.ShowDialog()
        End If

    End Sub

    ''' <summary>
    ''' IsNormalized is set before the child check, so it becomes True even when no MainForm is
    ''' active. The button is checked only when a MainForm child is active.
    ''' </summary>
    Private Sub OnLoadSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        SignalBuffers.IsNormalized = True
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim Ac As MainForm = EncoderState.ActiveScanForm
            Ac.GetGlobalSettings()
            EncoderState.WorkFilePath = Ac.lblTempF.Text
            Ac.lblDistCalc.Text = StringTable.DecodeString(12172)
            ToolStripButton1.Checked = True

        End If
    End Sub

    ''' <summary>
    ''' Uses the same full range setup as the FFT handler. The progress bar is given a range of 0 to
    ''' SampleCount and left hidden. GetFFT_Data runs before dlgFilters opens modally.
    ''' </summary>
    Private Sub ShowProgressDialog()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim Ac As MainForm = EncoderState.ActiveScanForm
            Ac.GetGlobalSettings()
            SignalBuffers.StartSample = 1
            SignalBuffers.EndSample = EncoderState.TotalTraceCount
            SignalBuffers.LowCutIndex = 1
            SignalBuffers.HighCutIndex = EncoderState.SampleCount
            Ac.lblDistCalc.Text = StringTable.DecodeString(12172)
            EncoderState.WorkFilePath = Ac.lblTempF.Text
            ProgressBar.Maximum = EncoderState.SampleCount
            ProgressBar.Minimum = 0
            ProgressBar.Visible = False
            Ac.GetFFT_Data()
            dlgFilters.ShowDialog()

        End If
    End Sub

    ''' <summary>
    ''' Empty, and it has no Handles clause, so nothing in this class attaches it to an event.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

End Class
End Namespace
