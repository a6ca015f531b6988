' Selects and runs a gain computation, and sizes a time ruler. MGain turns
' App.RunFlags.GainFunctionIndex into a function name and a point count shown in cmbFunction and
' cmbGainPoints, and writes App.Globals.GainSetPointCount. It then hides the form and uses the
' function text to choose BuildGainTable or ComputeGainCurve, with ProcessGainFile run last. A
' FormClosing handler resets the main form's gain label. CalculateTimeRange reads
' App.Globals.TimeRangeNs and leaves its result in the fields _gainValue and _rulerDivisions.
Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form

#Region "Global Variables"

#End Region

    ''' <summary>
    ''' Shows the function and point count for GainFunctionIndex, copies the point count into
    ''' GainSetPointCount, hides the dialog, then builds or computes the gain and processes the file.
    ''' </summary>
    Public Sub MGain()

        ' The interactive flags are set only when the run isn't cancelled. Nothing here returns
        ' early, so a cancelled run still goes through the gain selection and processing below.
        If App.RunFlags.IsCancelled = False Then

            App.RunFlags.IsInteractive = True

            App.Globals.Flag34 = False

        End If


        '***>... Gain Operation

        If App.RunFlags.GainFunctionIndex = 0 Then

            ' Index 0 and index 4 both lead to BuildGainTable below, because that choice compares
            ' cmbFunction.Text with _firstFunctionName and _secondFunctionName.
            cmbFunction.Text = _firstFunctionName
            cmbGainPoints.Text = CStr(App.RunFlags.SelectedGainPoints)

            '... Update Gain Points
            App.Globals.GainSetPointCount = App.RunFlags.SelectedGainPoints

        End If


        If App.RunFlags.GainFunctionIndex = 1 Then
            ' Indices 1 and 2 lead to ComputeGainCurve below as long as _dacFunctionName and
            ' _dacFunctionAltName differ from the two names tested there.
            cmbFunction.Text = _dacFunctionName
            cmbGainPoints.Text = CStr(App.RunFlags.SelectedGainPoints)
            ' ReDim without Preserve gives SampleCount + 1 zeroed elements. Only indices 1 and 2 resize
            ' the array; the other paths keep whatever size it had.
            ReDim _gainValues(CInt(App.Globals.SampleCount))
            '... Update Gain Points
            App.Globals.GainSetPointCount = App.RunFlags.SelectedGainPoints

        End If

        If App.RunFlags.GainFunctionIndex = 2 Then
            cmbFunction.Text = _dacFunctionAltName
            cmbGainPoints.Text = CStr(App.RunFlags.SelectedGainPoints)
            ReDim _gainValues(CInt(App.Globals.SampleCount))
            '... Update Gain Points
            App.Globals.GainSetPointCount = App.RunFlags.SelectedGainPoints

        End If

        If App.RunFlags.GainFunctionIndex = 3 Then

            ' Index 3 is rewritten to 4 in App.RunFlags itself. It takes the branch just below,
            ' and any later reader of GainFunctionIndex sees 4, not 3.
            App.RunFlags.GainFunctionIndex = 4

        End If

        If App.RunFlags.GainFunctionIndex = 4 Then
            cmbFunction.Text = _secondFunctionName
            cmbGainPoints.Text = CStr(App.RunFlags.SelectedGainPoints)
            '... Update Gain Points
            App.Globals.GainSetPointCount = App.RunFlags.SelectedGainPoints
        End If

        ' GainSetPointCount is set again outside the branches, so it follows SelectedGainPoints even when
        ' GainFunctionIndex is outside 0 to 4. In that case cmbFunction keeps its previous text,
        ' and that text alone picks the gain path below.
        App.Globals.GainSetPointCount = App.RunFlags.SelectedGainPoints

        ' The form is hidden before the gain work runs, and MGain never sets it visible again.
        Me.Visible = False

        '... Do Gain Operation
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            BuildGainTable()
        Else
            ComputeGainCurve()
        End If

        ' ProcessGainFile runs after whichever of BuildGainTable or ComputeGainCurve ran.
        ProcessGainFile()

    End Sub

    ''' <summary>
    ''' Runs on every FormClosing of this dialog, whether or not MGain was called first.
    ''' </summary>
    Private Sub ResetMainFormGainLabel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a MainForm in ActiveScanForm gets its gain label reset and Flag48 cleared; any other value
        ' leaves both unchanged.
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            ' The cast cannot fail here because the TypeOf test above has already matched
            ' MainForm.
            CType(App.Globals.ActiveScanForm, MainForm).lblShowGain.Text = App.StringTable.DecodeString(12172)
            App.Globals.Flag48 = False
        End If
    End Sub

    ''' <summary>
    ''' Picks a ruler step in _gainValue and a division count in _rulerDivisions for the range in
    ''' TimeRangeNs, trying fixed steps from smallest to largest and stopping at the first count of 4
    ''' to 10. A range of 3 gives 60, 30, 15 and 12, then 6 at step 0.5.
    ''' </summary>
    Public Sub CalculateTimeRange()

        ' TimeRangeNs is copied into the shared Factor17, and every test below reads that copy, so
        ' other readers of Factor17 see the range of the latest call.
        App.Globals.Factor17 = App.Globals.TimeRangeNs

        ' divisionsCount is a Long, so each range/step quotient is rounded to a whole number when
        ' stored, with halves going to the even neighbour. A range of 21 at step 2 gives 10.5,
        ' stored as 10, and 10 divisions of 2 cover only 20.
        Dim divisionsCount As Long

        ' Ranges of 1 or less, including 0 and negative values, get 10 divisions of a tenth of the
        ' range; 0.5 gives step 0.05. The other two blocks then don't match, and the method ends
        ' with _rulerDivisions at 10.
        If App.Globals.Factor17 <= 1 Then

            _gainValue = App.Globals.Factor17 / 10

            divisionsCount = 10

            _rulerDivisions = divisionsCount

        End If

        If App.Globals.Factor17 > 1 And App.Globals.Factor17 <= 20 Then

            If _rulerDivisions = 0 Then

                _gainValue = 1 / 20

                divisionsCount = App.Globals.Factor17 / _gainValue

                ' The accepted window of 4 to 10 applies after rounding, so any quotient from 3.5
                ' up to 10.5 passes.
                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            ' From here on _rulerDivisions stays 0 until a step matches, so each guard below
            ' holds. The steps are tried in the order 0.1, 0.2, 0.25, 0.5, 0.75, 1 and 2, and the
            ' first match exits.
            _rulerDivisions = 0

            _gainValue = 1 / 10

            divisionsCount = App.Globals.Factor17 / _gainValue
            If divisionsCount >= 4 And divisionsCount <= 10 Then

                _rulerDivisions = divisionsCount
                Exit Sub
            End If


            If _rulerDivisions = 0 Then

                _gainValue = 1 / 5

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 5 / 20

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 1 / 2

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 3 / 4

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 1

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                ' A range of exactly 20 stops here with 10 divisions of 2. A range of 15 has
                ' already stopped at step 2.5? No: 15 at step 1 gives 15, so it reaches this step
                ' and stops with 7.5 rounded to 8.
                _gainValue = 2

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

        End If

        ' Ranges above 20 restart at step 2 with the count cleared, so no value from an earlier
        ' call affects this search. The steps run 2, 5, 10, 20, 25, 50, 100, 150, 200, 250, 300,
        ' 350 and 400.
        If App.Globals.Factor17 > 20 Then
            _rulerDivisions = 0

            _gainValue = 2

            ' A range of 21 stops at once with 10 divisions, through the rounding noted above. A
            ' range of 30 gives 15 at step 2, then stops at step 5 with 6.
            divisionsCount = App.Globals.Factor17 / _gainValue

            If divisionsCount >= 4 And divisionsCount <= 10 Then

                _rulerDivisions = divisionsCount

                Exit Sub
            End If

            If _rulerDivisions = 0 Then

                _gainValue = 5

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 2

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 2.5

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 5

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 10

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 10 * 1.5

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 10 * 2

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 10 * 2.5

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 10 * 3

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                _gainValue = 10 * 10 * 3.5

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            If _rulerDivisions = 0 Then

                ' Step 400 accepts ranges up to 4200, where 10.5 rounds to 10, and the steps
                ' before it cover every range from 20 up to that point.
                _gainValue = 10 * 10 * 4

                divisionsCount = App.Globals.Factor17 / _gainValue

                If divisionsCount >= 4 And divisionsCount <= 10 Then

                    _rulerDivisions = divisionsCount
                    Exit Sub
                End If

            End If

            ' Reached only for ranges above 4200. The ruler falls back to exactly 10 divisions of
            ' a tenth of the range, so 10000 gives step 1000.
            If _rulerDivisions = 0 Then

                divisionsCount = 10

                _gainValue = App.Globals.Factor17 / divisionsCount

                _rulerDivisions = 10

            End If

        End If

    End Sub

End Class
End Namespace
