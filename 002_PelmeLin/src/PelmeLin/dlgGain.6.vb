Imports System.Math
Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtPoint10 As System.Windows.Forms.TextBox
    Friend WithEvents TxtPoint9 As System.Windows.Forms.TextBox

    Private Sub ComputeGainCurve()

        ' Start and end gains are stored in dB and turned into linear amplitude by 10^(dB/20),
        ' e.g. 20 dB gives 10 and 0 dB gives 1.
        AppState.AppSettings.Precision03 = 10 ^ (AppState.AppSettings.GainValues(1) / 20)
        AppState.AppSettings.Precision02 = 10 ^ (AppState.AppSettings.GainValues(0) / 20)
        Dim m As Integer
        Dim ArrayEquation As Single
        Dim DBValues As Single
        Dim ZeroXPoint As Single

        If cmbFunction.Text = _dacFunctionName Then
            _curveSlope = (AppState.AppSettings.Precision03 - AppState.AppSettings.Precision02) / ((Log10(AppState.AppSettings.SampleCount)) - 1)
            _curveOffset = AppState.AppSettings.Precision02 - _curveSlope

            For m = 0 To AppState.AppSettings.SampleCount - 1

                ' DoEvents lets other form events run between samples, so handlers can re-enter
                ' while _gainValues is only partly filled.
                Application.DoEvents()

                ' Log10(m + 1) makes sample 0 use Log10(1) = 0 instead of Log10(0), which is
                ' negative infinity.
                ArrayEquation = _curveSlope * Log10(m + 1) + _curveOffset

                _gainValues(m) = ArrayEquation

            Next
        End If

        If cmbFunction.Text = _dacFunctionAltName Then
            _curveSlope = (AppState.AppSettings.Precision03 - AppState.AppSettings.Precision02) / ((AppState.AppSettings.SampleCount ^ 2) - 1)
            _curveOffset = AppState.AppSettings.Precision02 - _curveSlope

            For m = 0 To AppState.AppSettings.SampleCount - 1

                Application.DoEvents()

                ArrayEquation = _curveSlope * m ^ 2 + _curveOffset

                _gainValues(m) = ArrayEquation

            Next
        End If


        ' Element 0 must exist because the screen position below reads _dataSeries(0).
        ReDim _dataSeries(0)
        Dim Lowest_Value As Short
        Dim j As Short
        Dim Resistor_Diff As Single
        Resistor_Diff = 100

        For m = 0 To AppState.AppSettings.SampleCount - 1

            ArrayEquation = _gainValues(m)
            ' This turns linear amplitude back into dB: an amplitude of 10 gives 20 dB. A value of
            ' 0 gives negative infinity and a negative value gives NaN.
            DBValues = 20 * Log10(ArrayEquation)
            ' The dB value is formatted with a pattern from the resource table and converted back
            ' to Single for the second test below.
            ZeroXPoint = Format(DBValues, AppState.ResourceStrings.DecodeString(55469))

            ' Fix truncates toward zero and both sides are absolute values, so 6.3 and -6.5 both
            ' match a start gain of 6. If no sample matches, Lowest_Value keeps its default of 0.
            If Abs(Fix(DBValues)) = Abs(Fix(AppState.AppSettings.GainValues(0))) Then

                If Abs(DBValues) - Abs(AppState.AppSettings.GainValues(0)) <= 0.2 Or Abs(ZeroXPoint) = Abs(AppState.AppSettings.GainValues(0)) Then
                    Resistor_Diff = Abs(DBValues) - Abs(AppState.AppSettings.GainValues(0))
                    Lowest_Value = m

                    Exit For
                End If
            End If
        Next

        _peakIndex = Lowest_Value

        j = 0

        For m = Lowest_Value To AppState.AppSettings.SampleCount - 1

            ArrayEquation = _gainValues(m)

            DBValues = 20 * Log10(ArrayEquation)

            ' The series grows by one element per sample from the matched index onward. After the
            ' loop, _horizontalScale holds the dB value of the last sample.
            ReDim Preserve _dataSeries(j)

            _dataSeries(j) = DBValues
            _horizontalScale = DBValues
            j = j + 1
        Next


        ' Screen Y grows downward, so subtracting the scaled dB value from the baseline draws
        ' higher gain higher up.
        _altPointScreenY(0) = _baselineY - (_dataSeries(0) * _dataScale)

        _altPointScreenY(1) = _baselineY - _horizontalScale * _dataScale
    End Sub

    Private Sub OnDialogLoad(sender As System.Object, e As System.EventArgs) Handles cmbGainPoints.Click
    End Sub

    Private Sub OnGainPointsChanged2(sender As System.Object, e As System.EventArgs) Handles cmbGainPoints.TextChanged
        ' Any error jumps to L0 and ends the handler quietly, with the earlier steps already
        ' applied. A non-numeric entry in cmbGainPoints is one example, since it fails the
        ' conversion below.
        On Error GoTo L0
        _isEditing = False

        AppState.AppSettings.GainPointCount = cmbGainPoints.Text

        Dim GainArrayWidth As Short
        GainArrayWidth = AppState.AppSettings.GainPointCount - 1

        ReDim _ascanXPositions(GainArrayWidth)
        ReDim _ascanYPositions(GainArrayWidth)

        If AppState.AppSettings.GainPointCount > 1 Then
            ' With a width of 400 and 5 points the spacing is 100. The fifth marker would sit at
            ' 400, which is not less than the width, so it is drawn at 392.
            _pointSpacing = picAscan.Width / (AppState.AppSettings.GainPointCount - 1)
        End If

        If AppState.AppSettings.GainPointCount = 1 Then
            ' A single point is placed at half the width.
            _pointSpacing = picAscan.Width / 2
        End If
        ReDim _ascanXPositions(GainArrayWidth)
        ReDim _ascanYPositions(GainArrayWidth)

        Dim k As Short

        For GainArrayWidth = 0 To AppState.AppSettings.GainPointCount - 1
            If ((_pointSpacing * GainArrayWidth) >= picAscan.Width) Then
                _ascanXPositions(GainArrayWidth) = picAscan.Width - 8
            Else
                _ascanXPositions(GainArrayWidth) = _pointSpacing * GainArrayWidth
            End If
            ' This maps gain linearly onto the picture height. _lowerLimit lands at the bottom and
            ' _upperLimit at the top. With limits 0..40, a height of 200 and a gain of 10, Y is
            ' 150. GainValues needs at least GainPointCount elements.
            _ascanYPositions(GainArrayWidth) = (picAscan.Height - (((AppState.AppSettings.GainValues(GainArrayWidth) - _lowerLimit) * picAscan.Height) / (_upperLimit - _lowerLimit)))
        Next



        ' All ten boxes are reset to 0 whatever the count is.
        TxtPoint1.Text = 0
        TxtPoint2.Text = 0
        TxtPoint3.Text = 0
        TxtPoint4.Text = 0
        TxtPoint5.Text = 0
        TxtPoint6.Text = 0
        TxtPoint7.Text = 0
        TxtPoint8.Text = 0
        TxtPoint9.Text = 0
        TxtPoint10.Text = 0

        ' For counts 1 to 10, the first N boxes are enabled and the rest disabled. Any other count
        ' leaves Enabled as it was.
        If AppState.AppSettings.GainPointCount = 1 Then

            TxtPoint2.Enabled = False
            TxtPoint3.Enabled = False
            TxtPoint4.Enabled = False
            TxtPoint5.Enabled = False
            TxtPoint6.Enabled = False
            TxtPoint7.Enabled = False
            TxtPoint8.Enabled = False
            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint1.Enabled = True
        End If

        If AppState.AppSettings.GainPointCount = 2 Then

            TxtPoint3.Enabled = False
            TxtPoint4.Enabled = False
            TxtPoint5.Enabled = False
            TxtPoint6.Enabled = False
            TxtPoint7.Enabled = False
            TxtPoint8.Enabled = False
            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True

        End If

        If AppState.AppSettings.GainPointCount = 3 Then
            TxtPoint4.Enabled = False
            TxtPoint5.Enabled = False
            TxtPoint6.Enabled = False
            TxtPoint7.Enabled = False
            TxtPoint8.Enabled = False
            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
        End If

        If AppState.AppSettings.GainPointCount = 4 Then
            TxtPoint5.Enabled = False
            TxtPoint6.Enabled = False
            TxtPoint7.Enabled = False
            TxtPoint8.Enabled = False
            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
            TxtPoint4.Enabled = True
        End If

        If AppState.AppSettings.GainPointCount = 5 Then

            TxtPoint6.Enabled = False
            TxtPoint7.Enabled = False
            TxtPoint8.Enabled = False
            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
            TxtPoint4.Enabled = True
            TxtPoint5.Enabled = True
        End If

        If AppState.AppSettings.GainPointCount = 6 Then
            TxtPoint7.Enabled = False
            TxtPoint8.Enabled = False
            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
            TxtPoint4.Enabled = True
            TxtPoint5.Enabled = True
            TxtPoint6.Enabled = True
        End If

        If AppState.AppSettings.GainPointCount = 7 Then
            TxtPoint8.Enabled = False
            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
            TxtPoint4.Enabled = True
            TxtPoint5.Enabled = True
            TxtPoint6.Enabled = True
            TxtPoint7.Enabled = True

        End If

        If AppState.AppSettings.GainPointCount = 8 Then

            TxtPoint9.Enabled = False
            TxtPoint10.Enabled = False
            TxtPoint8.Enabled = True


            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
            TxtPoint4.Enabled = True
            TxtPoint5.Enabled = True
            TxtPoint6.Enabled = True
            TxtPoint7.Enabled = True

        End If

        If AppState.AppSettings.GainPointCount = 9 Then

            TxtPoint9.Enabled = True
            TxtPoint10.Enabled = False
            TxtPoint8.Enabled = True
            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
            TxtPoint4.Enabled = True
            TxtPoint5.Enabled = True
            TxtPoint6.Enabled = True
            TxtPoint7.Enabled = True
        End If

        If AppState.AppSettings.GainPointCount = 10 Then

            TxtPoint9.Enabled = True
            TxtPoint10.Enabled = True
            TxtPoint8.Enabled = True

            TxtPoint1.Enabled = True
            TxtPoint2.Enabled = True
            TxtPoint3.Enabled = True
            TxtPoint4.Enabled = True
            TxtPoint5.Enabled = True
            TxtPoint6.Enabled = True
            TxtPoint7.Enabled = True

        End If


        ' This runs only when not interactive and not cancelled. It zeroes the point gains and
        ' recomputes the marker positions.
        If AppState.RunFlags.IsInteractive = False And AppState.RunFlags.IsCancelled = False Then

            ' The loop above leaves GainArrayWidth equal to GainPointCount, so with 5 points these
            ' arrays get 6 elements.
            ReDim _ascanXPositions(GainArrayWidth)
            ReDim _ascanYPositions(GainArrayWidth)

            If AppState.AppSettings.GainPointCount > 1 Then

                For GainArrayWidth = 0 To (AppState.AppSettings.GainPointCount - 1)
                    AppState.AppSettings.GainValues(GainArrayWidth) = 0
                    _ascanYPositions(GainArrayWidth) = (picAscan.Height - (((AppState.AppSettings.GainValues(GainArrayWidth) - _lowerLimit) * picAscan.Height) / (_upperLimit - _lowerLimit)))
                    If ((_pointSpacing * GainArrayWidth) >= picAscan.Width) Then
                        _ascanXPositions(GainArrayWidth) = picAscan.Width - 8
                    Else
                        _ascanXPositions(GainArrayWidth) = _pointSpacing * GainArrayWidth
                    End If
                Next
            End If

            If AppState.AppSettings.GainPointCount = 1 Then
                For GainArrayWidth = 0 To AppState.AppSettings.GainPointCount - 1
                    AppState.AppSettings.GainValues(GainArrayWidth) = 0
                    _ascanYPositions(0) = (picAscan.Height - (((AppState.AppSettings.GainValues(GainArrayWidth) - _lowerLimit) * picAscan.Height) / (_upperLimit - _lowerLimit)))
                    _ascanXPositions(0) = CSng((picAscan.Width / 2))
                Next
            End If

            CreatAscan_Array()
            picAscan.Refresh()
        End If

        If AppState.RunFlags.IsInteractive = False And AppState.RunFlags.IsCancelled = False Then
            For k = 0 To AppState.AppSettings.GainPointCount - 1
                AppState.AppSettings.GainValues(k) = 0.0
            Next

            ' The upper bound is SampleCount inclusive, so _gainValues needs SampleCount + 1
            ' elements. A linear value of 1.0 is 0 dB.
            For k = 0 To AppState.AppSettings.SampleCount
                _gainValues(k) = 1.0
            Next

        End If

L0:
    End Sub

    Private Sub OnFunctionChanged(sender As System.Object, e As System.EventArgs) Handles picAscan.Click
    End Sub

    Private Sub OnDialogClosing(sender As Object, e As System.EventArgs) Handles picAscan.MouseCaptureChanged
    End Sub


    Private Sub OnAscanMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picAscan.MouseDown

        CreatAscan_Array()

        If e.Button = MouseButtons.Left Then

            If _selectedPoint <> -1 Then

                ' Only points within the current count can be grabbed. A _selectedPoint of -1
                ' means no point is selected.
                If _selectedPoint <= (AppState.AppSettings.GainPointCount - 1) Then

                    _isLoading = True

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handles MouseLeave, so the flag clears when the pointer leaves the picture.
    ''' </summary>
    Private Sub OnAscanMouseUp(sender As System.Object, e As System.EventArgs) Handles picAscan.MouseLeave

        _isLoading = False

        Me.Cursor = Cursors.Default

    End Sub

End Class
End Namespace
