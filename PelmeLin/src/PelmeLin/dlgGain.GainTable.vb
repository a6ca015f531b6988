' Checks up to ten gain set point boxes, sets a gain function mode from a combo box and starts
' gain processing, and also builds a piecewise linear gain table from decibel set points.
' ValidateAndApply stops at the first enabled box whose text is not numeric; otherwise it writes
' App.Globals.GainFunctionMode and calls ProcessGainFile, calling LoadAscanData first only in
' averaging mode. BuildGainTable reads SampleCount, GainSetPointCount and Factors10 from
' App.Globals, writes _gainValues, and leaves the global Precision02 and Precision03 holding the
' endpoints of the last range it built. Button5 sets a cancel flag, Button1 closes the dialog, and
' the enter and leave handlers switch _isEditing on and off.
Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form

#Region "SpeedReadingPoints"


    ''' <summary>
    ''' Checks the boxes in order, GainPoint1 to GainPoint10. A box is rejected only when its text
    ''' is not numeric and it is enabled, so a disabled box may hold any text. On the first
    ''' rejection the box turns red and is cleared, and message 10046 goes to the status area and a
    ''' message box. The handler then returns before any mode is set or processing starts, and the
    ''' later boxes are not checked.
    ''' </summary>
    Private Sub ValidateAndApply(ByVal sender As System.Object, ByVal e As _
System.EventArgs) Handles Button2.Click
        Dim pointText As String
        pointText = GainPoint1.Text
        ' An empty string fails IsNumeric, so an enabled box left blank is rejected as well.
        If Not IsNumeric(pointText) Then
            If GainPoint1.Enabled Then
                GainPoint1.BackColor = Color.Red
                GainPoint1.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint2.Text
        If Not IsNumeric(pointText) Then
            If GainPoint2.Enabled Then
                GainPoint2.BackColor = Color.Red
                GainPoint2.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint3.Text
        If Not IsNumeric(pointText) Then
            If GainPoint3.Enabled Then
                GainPoint3.BackColor = Color.Red
                GainPoint3.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint4.Text
        If Not IsNumeric(pointText) Then
            If GainPoint4.Enabled Then
                GainPoint4.BackColor = Color.Red
                GainPoint4.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint5.Text
        If Not IsNumeric(pointText) Then
            If GainPoint5.Enabled Then
                GainPoint5.BackColor = Color.Red
                GainPoint5.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint6.Text
        If Not IsNumeric(pointText) Then
            If GainPoint6.Enabled Then
                GainPoint6.BackColor = Color.Red
                GainPoint6.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint7.Text
        If Not IsNumeric(pointText) Then
            If GainPoint7.Enabled Then
                GainPoint7.BackColor = Color.Red
                GainPoint7.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint8.Text
        If Not IsNumeric(pointText) Then
            If GainPoint8.Enabled Then
                GainPoint8.BackColor = Color.Red
                GainPoint8.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint9.Text
        If Not IsNumeric(pointText) Then
            If GainPoint9.Enabled Then
                GainPoint9.BackColor = Color.Red
                GainPoint9.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        pointText = GainPoint10.Text
        If Not IsNumeric(pointText) Then
            If GainPoint10.Enabled Then
                GainPoint10.BackColor = Color.Red
                GainPoint10.Text = ""
                App.StatusMessages.StatusText = App.StringTable.DecodeString(10046)
                App.StatusMessages.Show2()
                Dim iret As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                Exit Sub
            End If
        End If
        ' Reached only when every enabled box holds numeric text. Button1 is the button that
        ' closes the dialog through HandleCloseClick, and it is disabled before processing starts;
        ' nothing in this file enables it again.
        Button1.Enabled = False
        ' Each combo text maps to a GainFunctionMode code: first 0, DAC 1, DAC alternate 2, averaging 3,
        ' second 4. If the text matches none of the names, GainFunctionMode keeps its earlier value.
        If (Me.cmbFunction.Text = _firstFunctionName) Then
            App.Globals.GainFunctionMode = 0
        End If
        If (Me.cmbFunction.Text = _dacFunctionName) Then
            App.Globals.GainFunctionMode = 1
        End If
        If (Me.cmbFunction.Text = _dacFunctionAltName) Then
            App.Globals.GainFunctionMode = 2
        End If
        If (Me.cmbFunction.Text = _secondFunctionName) Then
            App.Globals.GainFunctionMode = 4
        End If
        ' Only averaging mode sets _averageSelected and calls LoadAscanData, and it does so before
        ' ProcessGainFile runs. This file never sets _averageSelected back to False when another
        ' mode is chosen.
        If (Me.cmbFunction.Text = _averageModeName) Then
            _averageSelected = True
            App.Globals.GainFunctionMode = 3
            LoadAscanData()

        End If
        ' This runs for any combo text once validation has passed, including text that matches
        ' none of the mode names.
        ProcessGainFile()
    End Sub

#End Region

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As _
System.EventArgs) Handles Button5.Click
        ' This only sets _cancelRequested, and nothing in this file reads the flag.
        ' Application.DoEvents then handles pending window messages before the click handler
        ' returns.
        _cancelRequested = True
        Application.DoEvents()
    End Sub


    Private Sub HandleCloseClick(ByVal sender As System.Object, ByVal e As _
System.EventArgs) Handles Button1.Click
        ' Form.Close raises the form's closing events before the dialog is closed.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills _gainValues with a piecewise linear gain curve over SampleCount samples. The GainSetPointCount set
    ''' points in Factors10 are in decibels and are split into GainSetPointCount - 1 equal ranges.
    ''' </summary>
    Private Sub BuildGainTable()
        ' idx and innerIdx are Int16 and the range bounds pass through CShort, so the loops hold
        ' only while SampleCount and gainsPerRange * 9 stay within 32767.
        Dim idx As Int16
        Dim r As Double
        Dim innerIdx As Int16
        Dim gainsPerRange As Single
        Dim NumRanges As Int16
        Dim numGainPoints As Int16

        numGainPoints = App.Globals.SampleCount

        ' The upper bound is SampleCount, so the array holds SampleCount + 1 entries, indices 0 to SampleCount.
        ReDim _gainValues(App.Globals.SampleCount)

        NumRanges = App.Globals.GainSetPointCount - 1
        ' With one range, the ramp runs from Precision02 to Precision03 as they already stand,
        ' with no decibel conversion. Indices 0 to SampleCount - 1 are filled.
        If App.Globals.GainSetPointCount = 1 Then
            For idx = 0 To App.Globals.SampleCount - 1
                If idx > App.Globals.SampleCount Then Exit For
                ' Example: SampleCount = 100, Precision02 = 1 and Precision03 = 3 give idx 50 the
                ' value (3 - 1) / 100 * 50 + 1 = 2. Index SampleCount keeps the 0 that ReDim gave
                ' it.
                r = (App.Globals.Precision03 - App.Globals.Precision02) / App.Globals.SampleCount * idx + App.Globals.Precision02
                _gainValues(idx) = r
            Next
        End If
        ' A single gain point becomes two equal points, giving a flat curve. This must stay before
        ' the GainSetPointCount >= 2 block so that block runs. The string-to-number comparison relies on
        ' implicit conversion.
        If cmbGainPoints.Text = 1 Then
            ' This also changes the global GainSetPointCount to 2, so any code that reads it later
            ' sees two set points.
            App.Globals.GainSetPointCount = 2
            App.Globals.Factors10(1) = App.Globals.Factors10(0)

        End If
        If App.Globals.GainSetPointCount >= 2 Then
            ' Samples per range are rounded up, so the ranges cover every sample. Example: SampleCount
            ' = 512 and GainSetPointCount = 4 give Ceiling(512 / 3) = 171, so the ranges are 0-171, 171-342
            ' and 342-513, cut off at 512.
            gainsPerRange = Math.Ceiling(App.Globals.SampleCount / (App.Globals.GainSetPointCount - 1))
            ' Each range turns its two decibel set points into linear amplitudes with 10 ^ (dB /
            ' 20), so 0 dB gives 1 and 20 dB gives 10. Each range also overwrites the global
            ' Precision02 and Precision03.
            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(1) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(0) / 20)
            For idx = 0 To CShort(gainsPerRange)
                ' Stops the last range at index SampleCount when rounding up pushes the end past the
                ' array.
                If idx > App.Globals.SampleCount Then Exit For
                ' Example: Precision02 = 1, Precision03 = 10 and gainsPerRange = 171 give idx 0
                ' the value 1, idx 85 about 5.47, and idx 171 the value 10.
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * idx + App.Globals.Precision02
                _gainValues(idx) = r
            Next
        End If

        ' Each later range starts at the end index of the range before it, so that boundary sample
        ' is written twice. Both writes give the same value, because the new range starts from the
        ' set point that ended the previous range. innerIdx restarts at 0 so each ramp is measured
        ' from the start of its own range.
        If App.Globals.GainSetPointCount >= 3 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(2) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(1) / 20)
            innerIdx = 0
            ' Example with gainsPerRange = 171: this range covers indices 171 to 342, and at index
            ' 256 innerIdx is 85.
            For idx = CShort(gainsPerRange) To CShort(gainsPerRange * 2)
                If idx > App.Globals.SampleCount Then Exit For
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
            Next
        End If
        If App.Globals.GainSetPointCount >= 4 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(3) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(2) / 20)
            innerIdx = 0
            For idx = CShort(gainsPerRange * 2) To CShort(gainsPerRange * 3)
                If idx > App.Globals.SampleCount Then Exit For
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
            Next
        End If
        If App.Globals.GainSetPointCount >= 5 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(4) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(3) / 20)
            innerIdx = 0
            For idx = CShort(gainsPerRange * 3) To CShort(gainsPerRange * 4)
                If idx > App.Globals.SampleCount Then Exit For
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
            Next
        End If
        If App.Globals.GainSetPointCount >= 6 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(5) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(4) / 20)
            innerIdx = 0
            For idx = CShort(gainsPerRange * 4) To CShort(gainsPerRange * 5)
                If idx > App.Globals.SampleCount Then Exit For
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
            Next
        End If
        If App.Globals.GainSetPointCount >= 7 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(6) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(5) / 20)
            innerIdx = 0
            For idx = CShort(gainsPerRange * 5) To CShort(gainsPerRange * 6)
                If idx > App.Globals.SampleCount Then Exit For
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
            Next
        End If
        If App.Globals.GainSetPointCount >= 8 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(7) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(6) / 20)
            innerIdx = 0
            For idx = CShort(gainsPerRange * 6) To CShort(gainsPerRange * 7)
                If idx > App.Globals.SampleCount Then Exit For
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
            Next
        End If
        If App.Globals.GainSetPointCount >= 9 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(8) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(7) / 20)
            innerIdx = 0
            ' These last two ranges write first and then stop once idx reaches SampleCount - 1. Index
            ' SampleCount is not written by them.
            For idx = CShort(gainsPerRange * 7) To CShort(gainsPerRange * 8)
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
                If (idx + 1) > App.Globals.SampleCount - 1 Then Exit For
            Next
        End If
        ' No block reads past Factors10(9), so with more than ten set points the ranges after the
        ' ninth are not built.
        If App.Globals.GainSetPointCount >= 10 Then

            App.Globals.Precision03 = 10 ^ (App.Globals.Factors10(9) / 20)
            App.Globals.Precision02 = 10 ^ (App.Globals.Factors10(8) / 20)
            innerIdx = 0
            For idx = CShort(gainsPerRange * 8) To CShort(gainsPerRange * 9)
                r = (App.Globals.Precision03 - App.Globals.Precision02) / gainsPerRange * innerIdx + App.Globals.Precision02
                _gainValues(idx) = r
                innerIdx = innerIdx + 1
                If (idx + 1) > App.Globals.SampleCount - 1 Then Exit For
            Next
        End If
    End Sub

    Private Sub HandleFormLoad(ByVal sender As System.Object, ByVal e As _
System.EventArgs)

    End Sub

    ''' <summary>
    ''' Runs on Label3.Click, and its body is empty.
    ''' </summary>
    Private Sub HandleComboChanged(ByVal sender As System.Object, ByVal e As _
System.EventArgs) Handles Label3.Click

    End Sub

    Private Sub HandleGridCellClick(ByVal sender As System.Object, ByVal e As _
System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub

    Private Sub HandleTextEnter(ByVal sender As System.Object, ByVal e As _
System.EventArgs)
        ' _isEditing is True from the moment a control raises Enter with this handler attached
        ' until HandleTextLeave clears it. This file only writes the flag.
        _isEditing = True


    End Sub

    Private Sub HandleTextLeave(ByVal sender As System.Object, ByVal e As _
System.EventArgs)
        _isEditing = False

    End Sub



End Class
End Namespace
