' Builds a gain curve and lays out the editable gain points on the picAscan plot. ComputeGainCurve
' turns the two dB endpoints GainValues(0) and GainValues(1) into amplitude ratios and fills
' _gainValues with a log-shaped or square-shaped curve over SampleCount samples. It then converts
' the curve back to dB from the first sample that matches the start gain, stores that in
' _dataSeries, and sets the screen Y of the series' first and last points. Changing the point
' count resizes and spaces the point arrays, enables the matching GainPoint boxes and, outside
' interactive or cancelled runs, resets all gains before redrawing. Mouse handlers set and clear
' _isLoading to mark a drag of a selected point.
Imports System.Math
Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form

    Friend WithEvents TxtPoint10 As System.Windows.Forms.TextBox
    Friend WithEvents TxtPoint9 As System.Windows.Forms.TextBox

    Private Sub ComputeGainCurve()

        ' dB to linear amplitude by 10^(dB/20); for example 20 dB gives 10 and 0 dB gives 1.
        App.Globals.Precision03 = 10 ^ (App.Globals.GainValues(1) / 20)
        App.Globals.Precision02 = 10 ^ (App.Globals.GainValues(0) / 20)
        Dim m As Integer
        Dim ArrayEquation As Single
        Dim DBValues As Single
        Dim ZeroXPoint As Single

        If cmbFunction.Text = _dacFunctionName Then
            ' The log curve is anchored so sample m=9 (Log10(10)=1) equals Precision02 and the
            ' last sample equals Precision03. For example, with 0 and 20 dB and SampleCount 100,
            ' slope is (10-1)/(2-1)=9 and offset is -8. Samples before m=9 fall below the start
            ' value, some of them to zero or below.
            _curveSlope = (App.Globals.Precision03 - App.Globals.Precision02) / ((Log10(App.Globals.SampleCount)) - 1)
            _curveOffset = App.Globals.Precision02 - _curveSlope

            For m = 0 To App.Globals.SampleCount - 1

                ' Pending window messages are processed once per sample, so other event handlers
                ' can run while the curve is being filled.
                Application.DoEvents()

                ArrayEquation = _curveSlope * Log10(m + 1) + _curveOffset

                _gainValues(m) = ArrayEquation

            Next
        End If

        If cmbFunction.Text = _dacFunctionAltName Then
            ' The square curve starts exactly at Precision02 for m=0 and ends at Precision03 for
            ' m=SampleCount-1. For example, 1 to 10 over 10 samples gives slope 9/99, about
            ' 0.0909.
            _curveSlope = (App.Globals.Precision03 - App.Globals.Precision02) / ((App.Globals.SampleCount ^ 2) - 1)
            _curveOffset = App.Globals.Precision02 - _curveSlope

            For m = 0 To App.Globals.SampleCount - 1

                Application.DoEvents()

                ArrayEquation = _curveSlope * (m + 1) ^ 2 + _curveOffset

                _gainValues(m) = ArrayEquation

            Next
        End If


        ' _dataSeries is reset to one slot and then grown one element at a time with ReDim
        ' Preserve below.
        ReDim _dataSeries(0)
        Dim Lowest_Value As Short
        Dim j As Short
        Dim Resistor_Diff As Single
        Resistor_Diff = 100

        For m = 0 To App.Globals.SampleCount - 1

            ' Scans for the first sample whose dB value matches the start gain GainValues(0). If
            ' none matches, Lowest_Value stays 0 and the whole curve is copied.
            ArrayEquation = _gainValues(m)
            DBValues = 20 * Log10(ArrayEquation)
            ' The value is rounded by formatting it with a format string from
            ' StringTable.DecodeString, and the resulting text is converted back to a Single.
            ZeroXPoint = Format(DBValues, StringTable.DecodeString(55469))

            ' Both the whole-dB parts must agree first. The difference of magnitudes may then be
            ' up to 0.2 dB, including any negative difference, or the rounded value may equal the
            ' start gain exactly.
            If Abs(Fix(DBValues)) = Abs(Fix(App.Globals.GainValues(0))) Then

                If Abs(DBValues) - Abs(App.Globals.GainValues(0)) <= 0.2 Or Abs(ZeroXPoint) = Abs(App.Globals.GainValues(0)) Then
                    Resistor_Diff = Abs(DBValues) - Abs(App.Globals.GainValues(0))
                    Lowest_Value = m

                    Exit For
                End If
            End If
        Next

        ' The matched start index is kept in _peakIndex.
        _peakIndex = Lowest_Value

        j = 0

        ' Copies the curve in dB from the start index to the end. _horizontalScale ends up holding
        ' the last sample's dB value.
        For m = Lowest_Value To App.Globals.SampleCount - 1

            ArrayEquation = _gainValues(m)

            DBValues = 20 * Log10(ArrayEquation)

            ReDim Preserve _dataSeries(j)

            _dataSeries(j) = DBValues
            _horizontalScale = DBValues
            j = j + 1
        Next


        ' Screen Y is measured down from _baselineY, so larger dB values are drawn higher. Index 0
        ' uses the first series value and index 1 uses the last.
        _altPointScreenY(0) = _baselineY - (_dataSeries(0) * _dataScale)

        _altPointScreenY(1) = _baselineY - _horizontalScale * _dataScale
    End Sub

    Private Sub cmbGainPoints_Click(sender As System.Object, e As System.EventArgs) Handles cmbGainPoints.Click
    End Sub

    Private Sub OnGainPointsChanged2(sender As System.Object, e As System.EventArgs) Handles cmbGainPoints.TextChanged
        ' Any error, such as cmbGainPoints text that cannot convert to a number, jumps to L0 and
        ' skips every remaining step.
        On Error GoTo L0
        _isEditing = False

        App.Globals.GainPointCount = cmbGainPoints.Text

        Dim GainArrayWidth As Short
        GainArrayWidth = App.Globals.GainPointCount - 1

        ReDim _ascanXPositions(GainArrayWidth)
        ReDim _ascanYPositions(GainArrayWidth)

        If App.Globals.GainPointCount > 1 Then
            ' Points span the full width, with the first at 0 and the last at picAscan.Width. For
            ' example, width 400 and 5 points gives a spacing of 100. A single point gets half the
            ' width.
            _pointSpacing = picAscan.Width / (App.Globals.GainPointCount - 1)
        End If

        If App.Globals.GainPointCount = 1 Then
            _pointSpacing = picAscan.Width / 2
        End If
        ReDim _ascanXPositions(GainArrayWidth)
        ReDim _ascanYPositions(GainArrayWidth)

        Dim k As Short

        For GainArrayWidth = 0 To App.Globals.GainPointCount - 1
            ' A point that would land at or past the right edge is pulled in to Width-8, so the
            ' 400 in the example becomes 392.
            If ((_pointSpacing * GainArrayWidth) >= picAscan.Width) Then
                _ascanXPositions(GainArrayWidth) = picAscan.Width - 8
            Else
                _ascanXPositions(GainArrayWidth) = _pointSpacing * GainArrayWidth
            End If
            ' Maps a gain linearly so that _lowerLimit lands at the bottom (Height) and
            ' _upperLimit at the top (0). For example, limits of -10 and 30 with a height of 200
            ' put a gain of 0 at y=150.
            _ascanYPositions(GainArrayWidth) = (picAscan.Height - (((App.Globals.GainValues(GainArrayWidth) - _lowerLimit) * picAscan.Height) / (_upperLimit - _lowerLimit)))
        Next



        ' All ten entry boxes are cleared before their enabled state is set from the point count.
        GainPoint1.Text = 0
        GainPoint2.Text = 0
        GainPoint3.Text = 0
        GainPoint4.Text = 0
        GainPoint5.Text = 0
        GainPoint6.Text = 0
        GainPoint7.Text = 0
        GainPoint8.Text = 0
        GainPoint9.Text = 0
        GainPoint10.Text = 0

        ' Exactly the first GainPointCount boxes are enabled. Counts outside 1 to 10 leave every
        ' box's enabled state unchanged.
        If App.Globals.GainPointCount = 1 Then

            GainPoint2.Enabled = False
            GainPoint3.Enabled = False
            GainPoint4.Enabled = False
            GainPoint5.Enabled = False
            GainPoint6.Enabled = False
            GainPoint7.Enabled = False
            GainPoint8.Enabled = False
            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint1.Enabled = True
        End If

        If App.Globals.GainPointCount = 2 Then

            GainPoint3.Enabled = False
            GainPoint4.Enabled = False
            GainPoint5.Enabled = False
            GainPoint6.Enabled = False
            GainPoint7.Enabled = False
            GainPoint8.Enabled = False
            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint1.Enabled = True
            GainPoint2.Enabled = True

        End If

        If App.Globals.GainPointCount = 3 Then
            GainPoint4.Enabled = False
            GainPoint5.Enabled = False
            GainPoint6.Enabled = False
            GainPoint7.Enabled = False
            GainPoint8.Enabled = False
            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
        End If

        If App.Globals.GainPointCount = 4 Then
            GainPoint5.Enabled = False
            GainPoint6.Enabled = False
            GainPoint7.Enabled = False
            GainPoint8.Enabled = False
            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
            GainPoint4.Enabled = True
        End If

        If App.Globals.GainPointCount = 5 Then

            GainPoint6.Enabled = False
            GainPoint7.Enabled = False
            GainPoint8.Enabled = False
            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
            GainPoint4.Enabled = True
            GainPoint5.Enabled = True
        End If

        If App.Globals.GainPointCount = 6 Then
            GainPoint7.Enabled = False
            GainPoint8.Enabled = False
            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
            GainPoint4.Enabled = True
            GainPoint5.Enabled = True
            GainPoint6.Enabled = True
        End If

        If App.Globals.GainPointCount = 7 Then
            GainPoint8.Enabled = False
            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
            GainPoint4.Enabled = True
            GainPoint5.Enabled = True
            GainPoint6.Enabled = True
            GainPoint7.Enabled = True

        End If

        If App.Globals.GainPointCount = 8 Then

            GainPoint9.Enabled = False
            GainPoint10.Enabled = False
            GainPoint8.Enabled = True


            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
            GainPoint4.Enabled = True
            GainPoint5.Enabled = True
            GainPoint6.Enabled = True
            GainPoint7.Enabled = True

        End If

        If App.Globals.GainPointCount = 9 Then

            GainPoint9.Enabled = True
            GainPoint10.Enabled = False
            GainPoint8.Enabled = True
            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
            GainPoint4.Enabled = True
            GainPoint5.Enabled = True
            GainPoint6.Enabled = True
            GainPoint7.Enabled = True
        End If

        If App.Globals.GainPointCount = 10 Then

            GainPoint9.Enabled = True
            GainPoint10.Enabled = True
            GainPoint8.Enabled = True

            GainPoint1.Enabled = True
            GainPoint2.Enabled = True
            GainPoint3.Enabled = True
            GainPoint4.Enabled = True
            GainPoint5.Enabled = True
            GainPoint6.Enabled = True
            GainPoint7.Enabled = True

        End If


        ' Runs only when the run is neither interactive nor cancelled.
        If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then

            ' After the layout loop, GainArrayWidth equals GainPointCount, so these arrays get one
            ' more slot than the ones sized at the top.
            ReDim _ascanXPositions(GainArrayWidth)
            ReDim _ascanYPositions(GainArrayWidth)

            If App.Globals.GainPointCount > 1 Then

                ' Each gain is reset to 0 dB, and its point is re-placed at that level with the
                ' same horizontal spacing as above.
                For GainArrayWidth = 0 To (App.Globals.GainPointCount - 1)
                    App.Globals.GainValues(GainArrayWidth) = 0
                    _ascanYPositions(GainArrayWidth) = (picAscan.Height - (((App.Globals.GainValues(GainArrayWidth) - _lowerLimit) * picAscan.Height) / (_upperLimit - _lowerLimit)))
                    If ((_pointSpacing * GainArrayWidth) >= picAscan.Width) Then
                        _ascanXPositions(GainArrayWidth) = picAscan.Width - 8
                    Else
                        _ascanXPositions(GainArrayWidth) = _pointSpacing * GainArrayWidth
                    End If
                Next
            End If

            If App.Globals.GainPointCount = 1 Then
                For GainArrayWidth = 0 To App.Globals.GainPointCount - 1
                    App.Globals.GainValues(GainArrayWidth) = 0
                    _ascanYPositions(0) = (picAscan.Height - (((App.Globals.GainValues(GainArrayWidth) - _lowerLimit) * picAscan.Height) / (_upperLimit - _lowerLimit)))
                    ' A single point is centred horizontally instead of being placed at x=0.
                    _ascanXPositions(0) = CSng((picAscan.Width / 2))
                Next
            End If

            ' The plot data is rebuilt before the picture box repaints.
            CreatAscan_Array()
            picAscan.Refresh()
        End If

        If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then
            For k = 0 To App.Globals.GainPointCount - 1
                App.Globals.GainValues(k) = 0.0
            Next

            ' The curve is reset to 1.0 amplitude, which is 0 dB, for indices 0 through
            ' SampleCount.
            For k = 0 To App.Globals.SampleCount
                _gainValues(k) = 1.0
            Next

        End If

L0:
    End Sub

    Private Sub picAscan_Click(sender As System.Object, e As System.EventArgs) Handles picAscan.Click
    End Sub

    Private Sub picAscan_MouseCaptureChanged(sender As Object, e As System.EventArgs) Handles picAscan.MouseCaptureChanged
    End Sub


    Private Sub OnAscanMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles picAscan.MouseDown

        ' The plot arrays are rebuilt on every mouse press, whatever the button.
        CreatAscan_Array()

        If e.Button = MouseButtons.Left Then

            ' A drag starts only with the left button and a selected point that is not -1 and no
            ' higher than the last active point index.
            If _selectedPoint <> -1 Then

                If _selectedPoint <= (App.Globals.GainPointCount - 1) Then

                    _isLoading = True

                End If
            End If
        End If
    End Sub

    Private Sub OnAscanMouseLeave(sender As System.Object, e As System.EventArgs) Handles picAscan.MouseLeave

        ' Leaving the plot ends any drag in progress and restores the default cursor.
        _isLoading = False

        Me.Cursor = Cursors.Default

    End Sub

End Class
End Namespace
