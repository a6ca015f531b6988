' Sets up the resampling form's FFT work: rounds sample counts to powers of two, derives sample
' rate, frequency resolution, cutoff, marker and index values into the shared App.SignalBuffers
' state, and sizes the real and imaginary work arrays. ComputeSamplingParameters and
' AllocateFftBuffers write the same SignalBuffers fields and _lowCutoff, so whichever runs last
' decides them. SortAscending bubble-sorts an array while driving PrBar. SelectOutputFile asks for
' a target file and either calls ResampleAndSave or resets the progress bar and OK button.
Namespace PelmeLin
Partial Public Class Resampling
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SelectOutputFile overwrites FileName and Filter each time before showing this dialog.
    ''' </summary>
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog

    ''' <summary>
    ''' Bubble sort that swaps elements inside the array passed in and returns that same array,
    ''' comparing with late-bound "&lt;". A non-array argument gets VariantType.Empty back
    ''' untouched, and PrBar is left as it was.
    ''' </summary>
    Private Function SortAscending(ByVal origArr As Object) As Object

        Dim tmpOfType As Object
        Dim i As Long
        Dim j As Long
        Dim finished As Boolean

        Dim origLB As Long
        Dim origUB As Long

        If Not (IsArray(origArr)) Then
            SortAscending = VariantType.Empty
            Exit Function
        End If

        origLB = LBound(origArr)

        origUB = UBound(origArr)

        finished = False

        ' One progress step per pass, with the element count as the ceiling.
        PrBar.Maximum = origUB - origLB + 1
        PrBar.Minimum = 0
        PrBar.Value = 0
        i = 0

        ' Trace for {3,1,2}: pass 1 gives {1,3,2}, pass 2 gives {1,2,3}, pass 3 makes no swap and
        ' ends the loop. Each pass carries the smallest remaining value down to the lowest
        ' unsorted index.
        Do While Not finished
            finished = True
            i = i + 1
            ' A sort takes at most one pass per item; setting Value above Maximum would throw.
            If i <= PrBar.Maximum Then
                PrBar.Value = CInt(i)
            End If

            'Bubble less values to top.
            For j = origUB - 1 To origLB Step -1


                If origArr(j + 1) < origArr(j) Then

                    ' Pending messages, including PrBar repaints, are handled on every swap, so
                    ' any event run here sees a half-sorted array.
                    Application.DoEvents()

                    finished = False
                    ' Switch them in place.
                    tmpOfType = origArr(j)

                    origArr(j) = origArr(j + 1)

                    origArr(j + 1) = tmpOfType
                End If
            Next
        Loop

        ' Equal neighbours are never swapped, so equal items keep their order.
        SortAscending = origArr

    End Function

    ''' <summary>
    ''' Derives display limits from TimeRangeNs and the raw SampleCount. Later values feed on
    ''' earlier ones, so the statement order matters.
    ''' </summary>
    Private Sub ComputeSamplingParameters()
        ' With TimeRangeNs = 10, SampleRate2 = 1 / 1e-8 = 1e8; with SampleCount = 512,
        ' FrequencyResolution = 256 * 1e8 * 1e-6 = 25600.
        App.SignalBuffers.SampleRate2 = 1 / (App.Globals.TimeRangeNs * 0.000000001)
        App.SignalBuffers.FrequencyResolution = App.Globals.SampleCount / 2 * App.SignalBuffers.SampleRate2 * 0.000001

        Dim scaleMHz As Single = 1
        Dim targetRes, lowFreq As Single
        ' scaleMHz is fixed at 1, so lowFreq is always 1e6.
        If Val(scaleMHz) > 0 Then lowFreq = scaleMHz * 1000000.0
        ' A larger _stride lowers highFreq; it is capped at FrequencyResolution * 1e6.
        targetRes = App.SignalBuffers.FrequencyResolution / _stride * 0.7
        Dim highFreq As Single = targetRes * 1000000.0
        If highFreq > App.SignalBuffers.FrequencyResolution * 1000000.0 Then highFreq = App.SignalBuffers.FrequencyResolution * 1000000.0

        Dim h4 As Single = 1.05
        ' The lower cutoff sits 5% below lowFreq, 1e6 / 1.05 ≈ 952381.
        If lowFreq / h4 > 0 Then _lowCutoff = lowFreq / h4
        If lowFreq / h4 <= 0 Then _lowCutoff = 1

        ' YMax is highFreq raised by 5%, but never above FrequencyResolution * 1e6.
        If highFreq * h4 < App.SignalBuffers.FrequencyResolution * 1000000.0 Then App.SignalBuffers.YMax = highFreq * h4
        If highFreq * h4 >= App.SignalBuffers.FrequencyResolution * 1000000.0 Then App.SignalBuffers.YMax = App.SignalBuffers.FrequencyResolution * 1000000.0

        App.SignalBuffers.NoiseFloor = App.SignalBuffers.SampleRate2
        App.SignalBuffers.ZoomFactor = lowFreq / App.SignalBuffers.NoiseFloor
        App.SignalBuffers.PanOffset = highFreq / App.SignalBuffers.NoiseFloor
        If App.SignalBuffers.ZoomFactor < 0 Then App.SignalBuffers.ZoomFactor = App.SignalBuffers.ZoomFactor * -1
        If App.SignalBuffers.PanOffset < 0 Then App.SignalBuffers.PanOffset = App.SignalBuffers.PanOffset * -1

        ' Fix truncates toward zero: 952381 / 1e8 gives CursorSample 0.
        App.SignalBuffers.CursorSample = CLng(Fix(_lowCutoff / App.SignalBuffers.NoiseFloor))
        App.SignalBuffers.MarkerSample = CLng(Fix(App.SignalBuffers.YMax / App.SignalBuffers.NoiseFloor))
        If App.SignalBuffers.MarkerSample < 0 Then App.SignalBuffers.MarkerSample = App.SignalBuffers.MarkerSample * -1

        Dim ep_range As Single = App.SignalBuffers.ZoomFactor - App.SignalBuffers.CursorSample
        ' Guards the division by zero: an exact zero difference yields 90 / 0.001 = 90000. With
        ' ZoomFactor 0.01 and CursorSample 0, FirstIndex is 90 / 0.01 = 9000.
        If ep_range = 0 Then ep_range = 0.001
        App.SignalBuffers.FirstIndex = CLng(90 / ep_range)
        ep_range = App.SignalBuffers.MarkerSample - App.SignalBuffers.PanOffset
        If ep_range = 0 Then ep_range = 0.001
        App.SignalBuffers.LastIndex = CLng(90 / ep_range)
    End Sub

    ''' <summary>
    ''' Repeats the parameter derivation using the power-of-two length, then sizes the work arrays.
    ''' </summary>
    Private Sub AllocateFftBuffers()
        App.SignalBuffers.SampleRate2 = 1 / (App.Globals.TimeRangeNs * 0.000000001)
        App.SignalBuffers.WindowType = 0

        Dim scaleMHz, targetRes, lowFreq, highFreq As Single
        Dim exponent As Long
        Dim nextPower, power As Long

        ' Exact powers from 4 through 65536 are kept as they are; any other count rounds up in the
        ' next loop, so 500 samples give 512. Counts below 4, or of 131072 and more, leave
        ' WindowType at 0.
        For exponent = 2 To 16
            power = CLng(2 ^ exponent)
            If power = App.Globals.SampleCount Then
                App.SignalBuffers.WindowType = CInt(App.Globals.SampleCount)
                Exit For
            End If
        Next exponent

        If App.SignalBuffers.WindowType = 0 Then
            For exponent = 2 To 16
                power = CLng(2 ^ exponent)
                nextPower = CLng(2 ^ (exponent + 1))
                If App.Globals.SampleCount > power And App.Globals.SampleCount < nextPower Then
                    App.SignalBuffers.WindowType = CInt(nextPower)
                    Exit For
                End If
            Next exponent
        End If

        ' WindowType is a power of two or 0, so halving is exact.
        App.SignalBuffers.HalfLength = CInt(App.SignalBuffers.WindowType / 2)
        ' Uses the rounded length, so 500 samples give 256 * SampleRate2 * 1e-6.
        App.SignalBuffers.FrequencyResolution = App.SignalBuffers.WindowType / 2 * App.SignalBuffers.SampleRate2 * 0.000001

        scaleMHz = 1
        If Val(scaleMHz) > 0 Then lowFreq = scaleMHz * 1000000.0
        ' _stride = 2 gives 0.8 of the resolution; _stride = 12 makes 1 - 1.2 negative, so the
        ' fallback 1 - 0.12 = 0.88 is used.
        targetRes = App.SignalBuffers.FrequencyResolution * (1 - _stride * 0.1)
        If targetRes < 0 Then targetRes = App.SignalBuffers.FrequencyResolution * (1 - _stride * 0.01)
        highFreq = targetRes * 1000000.0
        If highFreq > App.SignalBuffers.FrequencyResolution * 1000000.0 Then highFreq = App.SignalBuffers.FrequencyResolution * 1000000.0

        Dim h4 As Single = 1.05
        If lowFreq / h4 > 0 Then _lowCutoff = lowFreq / h4
        If lowFreq / h4 <= 0 Then _lowCutoff = 1

        If highFreq * h4 < App.SignalBuffers.FrequencyResolution * 1000000.0 Then App.SignalBuffers.YMax = highFreq * h4
        If highFreq * h4 >= App.SignalBuffers.FrequencyResolution * 1000000.0 Then App.SignalBuffers.YMax = App.SignalBuffers.FrequencyResolution * 1000000.0

        App.SignalBuffers.NoiseFloor = App.SignalBuffers.SampleRate2
        App.SignalBuffers.ZoomFactor = lowFreq / App.SignalBuffers.NoiseFloor
        ' Unlike ComputeSamplingParameters, no sign flip is applied to ZoomFactor, PanOffset or
        ' MarkerSample.
        App.SignalBuffers.PanOffset = highFreq / App.SignalBuffers.NoiseFloor

        App.SignalBuffers.CursorSample = CLng(Fix(_lowCutoff / App.SignalBuffers.NoiseFloor))
        App.SignalBuffers.MarkerSample = CLng(Fix(App.SignalBuffers.YMax / App.SignalBuffers.NoiseFloor))

        Dim ep_range As Single = App.SignalBuffers.ZoomFactor - App.SignalBuffers.CursorSample
        If ep_range = 0 Then ep_range = 0.001
        App.SignalBuffers.FirstIndex = CLng(90 / ep_range)
        ep_range = App.SignalBuffers.MarkerSample - App.SignalBuffers.PanOffset
        If ep_range = 0 Then ep_range = 0.001
        App.SignalBuffers.LastIndex = CLng(90 / ep_range)

        ' This pass recomputes WindowType from _sampleCount, and only this value sizes the buffers
        ' below; HalfLength and FrequencyResolution keep the length found from
        ' AppSettings.SampleCount.
        App.SignalBuffers.WindowType = 0
        For exponent = 2 To 16
            power = CLng(2 ^ exponent)
            If power = _sampleCount Then
                App.SignalBuffers.WindowType = _sampleCount
                Exit For
            End If
        Next exponent

        If App.SignalBuffers.WindowType = 0 Then
            For exponent = 2 To 16
                power = CLng(2 ^ exponent)
                nextPower = CLng(2 ^ (exponent + 1))
                If _sampleCount > power And _sampleCount < nextPower Then
                    App.SignalBuffers.WindowType = CInt(nextPower)
                    Exit For
                End If
            Next exponent
        End If

        ' ReDim takes an upper bound, so each array holds WindowType + 1 elements.
        ReDim _realPart2(App.SignalBuffers.WindowType)
        ReDim _imagPart(App.SignalBuffers.WindowType)

    End Sub

    ''' <summary>
    ''' Starts the save only when the dialog returns OK with a non-empty name; ResampleAndSave then
    ''' takes over and the reset below is skipped.
    ''' </summary>
    Private Sub SelectOutputFile()
        SaveDialog.FileName = TextBox2.Text
        SaveDialog.Filter = StringTable.GetString2(10841)
        If SaveDialog.ShowDialog = DialogResult.OK Then
            If SaveDialog.FileName <> "" Then
                ResampleAndSave()
                Exit Sub
            End If
        End If
        ' On cancel or an empty name, the progress range returns to the total trace count and OK
        ' is enabled again.
        PrBar.Maximum = App.Globals.TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0
        OK_Button.Enabled = True
    End Sub

End Class
End Namespace
