' Runs a user-chosen list of processing steps and loads one stored entry's settings into shared
' state. RunSteps walks RunFlags.StepCodes in order. Each code shows a decoded status string in
' FunctionLabel and then calls one routine on another form. GetGlobalSettings copies the values
' held at _currentIndex in several parallel arrays into EncoderState and SampleFileConverter.
' Steps 6, 66 and 7 write results back into _counters and _maximums at that same index, and
' GetGlobalSettings reads them from there.
Imports App

Namespace PelmeLin
Partial Public Class dlgBath
	Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Private Methods"

	''' <summary>
	''' Clears the abort and cancel flags first, so a flag left over from an earlier run cannot end
	''' this run before its first step.
	''' </summary>
	Private Sub RunSteps()
		RunFlags.Aborted = False
		RunFlags.CancelRequested = False
		RunFlags.SuppressResult = False
		OK_Button.Enabled = False
		RunFlags.IsInteractive = False
		RunFlags.IsCancelled = True

		Dim i As Short, k As Short

		' An empty StepCodes array has an upper bound of -1, so the loop body never runs. A code
		' other than 1 to 9 or 66 runs no routine, but it still does the label round trip and
		' DoEvents.
		For i = 0 To CShort(UBound(RunFlags.StepCodes, 1))
			' HasMarkers is tested before each step, so once it is set, no further step starts.
			If AppState.HasMarkers Then Exit For

			' TotalTraceCount is reread on every pass, so the new maximum stored by step 7 sizes the bar for
			' later steps.
			pbFunction.Maximum = EncoderState.TotalTraceCount
			pbFunction.Minimum = 0
			' The bar is reset to zero at the start of every step, so each step's progress starts
			' empty.
			pbFunction.Value = 0

			k = RunFlags.StepCodes(i)
			' Label1.Text goes through WorkFilePath and is written back after the step, so a step can
			' change the label.
			EncoderState.WorkFilePath = Label1.Text
			' Each code is tested in its own If with a distinct value, so a single pass runs at
			' most one routine.
			If k = 1 Then
				StatusMessages.StatusText = StringTable.DecodeString(17913)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgFilters.FMacro()
			End If

			If k = 2 Then
				StatusMessages.StatusText = StringTable.DecodeString(17691)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgBkGr.MBackG()
			End If

			If k = 3 Then
				StatusMessages.StatusText = StringTable.DecodeString(17928)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgGain.MGain()
			End If

			If k = 4 Then
				StatusMessages.StatusText = StringTable.DecodeString(18122)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgSMean.MDewow()
			End If

			If k = 5 Then
				StatusMessages.StatusText = StringTable.DecodeString(18378)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgSubDC.RunAsMacro()
			End If

			If k = 6 Then
				StatusMessages.StatusText = StringTable.DecodeString(18393)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgSurface.MAstat()
				' CInt throws OverflowException if SampleCount is outside the Integer range.
				_counters(_currentIndex) = CInt(EncoderState.SampleCount)
			End If

			If k = 66 Then
				StatusMessages.StatusText = StringTable.DecodeString(18343)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgSurfMan.RefreshSample()
				' Code 66 records SampleCount at the current index in the same way as code 6, but
				' only after dlgSurfMan.RefreshSample has run.
				_counters(_currentIndex) = CInt(EncoderState.SampleCount)
			End If

			If k = 7 Then
				StatusMessages.StatusText = StringTable.DecodeString(18164)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.dlgStack.MStack()
				' Stores the trace count left by the stack step, so GetGlobalSettings can restore
				' it later for this index.
				_maximums(_currentIndex) = EncoderState.TotalTraceCount
			End If

			If k = 8 Then
				StatusMessages.StatusText = StringTable.DecodeString(18194)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.LocalPeaks.LoadSettings()
			End If

			If k = 9 Then
				StatusMessages.StatusText = StringTable.DecodeString(18306)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				FunctionLabel.Text = StatusMessages.PreviousMessage
				My.Forms.Migration.ResetAndRun()
			End If

			Label1.Text = EncoderState.WorkFilePath
			' Lets pending window messages be processed between steps. Aborted is checked only
			' after a step returns, so a step that is already running always finishes.
			Application.DoEvents()
			If RunFlags.Aborted Then Exit For
		Next
	End Sub

	''' <summary>
	''' _currentIndex must be a valid index in every array read here; otherwise an
	''' IndexOutOfRangeException is thrown partway through, leaving the earlier fields already
	''' assigned.
	''' </summary>
	Public Sub GetGlobalSettings()

		EncoderState.WorkFilePath = Label1.Text
		EncoderState.LoadedFileLength = _fileTicks(_currentIndex)
		EncoderState.SampleCount = _counters(_currentIndex)
		EncoderState.SampleBitDepth = _byteBuffer(_currentIndex)
		EncoderState.TotalTraceCount = CInt(_maximums(_currentIndex))
		' Factor07 is the negative of AmplitudeMax. For example, index 5 gives AmplitudeMax = 5 and
		' Factor07 = -5.
		EncoderState.Factor07 = _indexList(_currentIndex) * -1
		EncoderState.AmplitudeMax = _indexList(_currentIndex)
		EncoderState.TimeRangeNs = _levels(_currentIndex)
		EncoderState.ScansPerMeter = _counts(_currentIndex)
		' This is the only value that goes to SampleFileConverter rather than EncoderState.
		SampleFileConverter.TraceCount = _codes(_currentIndex)
	End Sub

#End Region

End Class
End Namespace
