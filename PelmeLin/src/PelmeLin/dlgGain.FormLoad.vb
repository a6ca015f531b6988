' Sets up a gain dialog when it loads, and recomputes the displayed A-scan when the gain curve or
' its point count changes. On load it fills captions and combo items. Only when the active scan
' form is a MainForm does it also derive the trace count from the work file's length, keep the
' current trace index in range, lay out rulers around the A-scan picture and size the arrays used
' by the gain and peak code. ApplyGainCurve scales the A-scan array by _gainValues, which load
' sizes, and OnGainPointsChanged stores a new point count, rebuilds the table and reapplies it.
Imports System.Windows.Forms
Imports System.Object
Imports System.Math
Imports System.Globalization
Imports App


Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form

    Private Sub LoadGainDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The form stays hidden while it is populated and laid out, and it is shown again once
        ' loading ends.
        Me.Visible = False
        ' Any statement below that fails is skipped and loading goes on, so a failed read or
        ' conversion leaves that value as it was instead of stopping the dialog.
        On Error Resume Next
        ' The Tag is passed to StatusMessages, and the caption is read back from Value2 after
        ' Show2.
        StatusMessages.StatusText = Me.Tag
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2

        Call LoadCaptionsAndItems()

        Dim Cult As Globalization.CultureInfo
        Cult = New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = Cult

        ComboBox1.Items.Clear()
        Button1.Enabled = True

        ComboBox1.Items.Add(StringTable.DecodeString(32520))
        ComboBox1.Items.Add(StringTable.DecodeString(47068))
        ComboBox1.Items.Add(StringTable.DecodeString(65304))
        ComboBox1.Items.Add(StringTable.DecodeString(65314))
        ComboBox1.Items.Add(StringTable.DecodeString(63258))
        ComboBox1.Items.Add(StringTable.DecodeString(65319))
        ComboBox1.Items.Add(StringTable.DecodeString(65393))
        ComboBox1.Items.Add(StringTable.DecodeString(65324))
        ComboBox1.Text = EncoderState.Short72

        ' Vertical midpoint of the picture after removing 2 pixels; for example, a Height of 202
        ' gives 100.
        _baselineY = (picAscan.Height - 2) / 2
        ' Everything up to the matching End If runs only for a MainForm, so any other form gets
        ' just the captions and combo items.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            _upperLimit = EncoderState.Short72
            _lowerLimit = -EncoderState.Short72
            EncoderState.Flag48 = True
            Dim fn As Integer
            ' The work file is opened only to read its byte length with LOF, and it is closed at
            ' once.
            fn = FreeFile()
            FileOpen(fn, EncoderState.WorkFilePath, OpenMode.Binary)
            EncoderState.TraceFileLength = LOF(fn)
            FileClose(fn)
            ' Each trace holds SampleCount + 4 four-byte values. For example, 1,040,000 bytes with
            ' SampleCount = 256 gives 1,040,000 / 4 / 260 = 1000 traces.
            EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)
            ' This uses the trace count just read from the file (traces 0 to TotalTraceCount - 1). An
            ' out-of-range trace resets to 1 rather than clamping to the last trace.
            If EncoderState.Long22 >= EncoderState.TotalTraceCount Then
                EncoderState.Long22 = 1
            End If
            ' With the check above, the index ends between 1 and TotalTraceCount - 1, and 0 is
            ' raised to 1.
            If EncoderState.Long22 <= 1 Then
                EncoderState.Long22 = 1
            End If

            ' The label shows the index plus one, so Long22 = 1 displays 2.
            lblTrace.Text = EncoderState.Long22 + 1
            ' Pixels per unit of amplitude; for example, a baseline of 100 and an upper limit of
            ' 50 give 2.
            _dataScale = _baselineY / _upperLimit
            Dim Mf As MainForm = EncoderState.ActiveScanForm
            _amountSteps = Mf.lblAmountSteps_Time.Text
            fileName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            ' The left and right rulers sit against the picture's sides and extend _rulerMargin
            ' past its top and bottom.
            picLRuler.Left = picAscan.Left - picLRuler.Width
            picLRuler.Top = picAscan.Top - _rulerMargin
            picLRuler.Height = picAscan.Height + _rulerMargin * 2
            picRRuler.Left = picAscan.Left + picAscan.Width
            picRRuler.Top = picLRuler.Top
            picRRuler.Height = picLRuler.Height
            ' The top ruler overhangs the picture by 8 pixels on each side and sits directly above
            ' it.
            picGRuller.Left = picAscan.Left - 8
            picGRuller.Top = picAscan.Top - picGRuller.Height
            picGRuller.Width = picAscan.Width + 16
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount + 10
            PrBar.Value = 0
            cmbGainPoints.Text = 2
            _ascanHeight = picAscan.Height
            EncoderState.GainSetPointCount = 2
            ' Spacing divides the width among GainSetPointCount - 1 gaps, so at least two points are needed.
            ' With two points, the spacing is the full width.
            _pointSpacing = picAscan.Width / (EncoderState.GainSetPointCount - 1)
            If (Mf.lblRev.Text = StringTable.DecodeString(9950)) Then _isInitialized = True Else _isInitialized = False
            Call CalculateTimeRange()
            ReDim _gainValues(EncoderState.SampleCount)
            Dim i As Short
            Dim r As Single
            Dim l As Long
            ' In non-interactive mode, the ten factors are zeroed and every gain is set to 1,
            ' which leaves samples unchanged.
            If Not RunFlags.IsInteractive Then
                ReDim EncoderState.Factors10(9)
                For i = 0 To 9
                    EncoderState.Factors10(i) = 0.0
                Next i
                For i = 0 To EncoderState.SampleCount
                    _gainValues(i) = 1
                Next i
            End If
            ' Modes other than 0 to 4 leave cmbFunction's text as it was.
            If EncoderState.GainFunctionMode = 0 Then cmbFunction.Text = _firstFunctionName
            If EncoderState.GainFunctionMode = 1 Then cmbFunction.Text = _dacFunctionName
            If EncoderState.GainFunctionMode = 2 Then cmbFunction.Text = _dacFunctionAltName
            If EncoderState.GainFunctionMode = 4 Then cmbFunction.Text = _secondFunctionName
            If EncoderState.GainFunctionMode = 3 Then cmbFunction.Text = _averageModeName

            _isEditing = False
            ' One third of the time range; for example, 300 ns gives 100.
            r = EncoderState.TimeRangeNs / 3
            txtWS.Text = Format(r, StringTable.DecodeString(24662))

            ' For example, SampleCount = 512 gives a window of 51 and a gain index of Floor(512 / 51) =
            ' 10, so _stepValues has 11 entries.
            _peakWindowSize = EncoderState.SampleCount / 10
            _gainIndex = Floor(EncoderState.SampleCount / _peakWindowSize)
            ReDim _stepValues(_gainIndex)
            ' _gainSamples gets SampleCount elements, indices 0 to SampleCount - 1.
            _frameCount = CInt(EncoderState.SampleCount - 1)
            ReDim _gainSamples(_frameCount)
            l = _gainIndex + 1
            ' _peakIndices has one more slot than _stepValues; with a gain index of 10 that means
            ' 12 against 11.
            ReDim _peakIndices(CInt(l))
            Call InitializeGainView()
            _cancelRequested = False
            ' The first ten gains are reset to 1 after InitializeGainView, whatever the run mode.
            For i = 0 To 9
                _gainValues(i) = 1
            Next i
            Call CreatAscan_Array()
            picAscan.Refresh()
            picRRuler.Refresh()
            picGRuller.Refresh()
            ' GroupBox2 is placed exactly over GroupBox3.
            GroupBox2.Top = GroupBox3.Top
            GroupBox2.Left = GroupBox3.Left
            Button5.Enabled = False
        End If

        Me.Visible = True
    End Sub

    Private Sub ApplyGainCurve()
        ' Each sample is scaled in place after CreatAscan_Array; for example, a sample of 0.4 with
        ' a gain of 2.5 becomes 1.0.
        Call CreatAscan_Array()
        Dim i As Long
        Dim gained As Single
        For i = 0 To EncoderState.SampleCount - 1
            ' Sample i uses gain i + 1. _gainValues has SampleCount + 1 entries, so the last sample
            ' reads index SampleCount.
            gained = _ascanData(i) * _gainValues(i + 1)
            _ascanData(i) = gained
        Next i
        picAscan.Refresh()
    End Sub

    Private Sub OnGainPointsChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The text must convert to a number, and GainSetPointCount must be set before the table is rebuilt
        ' and applied.
        EncoderState.GainSetPointCount = cmbGainPoints.Text
        Call BuildGainTable()
        Call ApplyGainCurve()
    End Sub

End Class
End Namespace
