' Handles the mouse and paint events of the dialog's A-scan picture box and of the horizontal
' ruler beneath it. Moving the mouse hit-tests the gain set points. While _isLoading is set, the
' cursor height becomes a value for the selected point, which is stored in EncoderState.Factors10;
' the gain curve is then rebuilt, applied to a backup copy of the A-scan, and the box is
' repainted. AscanMouseUp clears _isLoading, which ends the drag. AscanPaint draws either the raw
' or the gain-weighted trace, plus the grid and set points for the selected function, and
' GRullerPaint labels the ruler in TimeRangeNs units.
Imports App

Namespace PelmeLin
Partial Public Class dlgGain
    Inherits Form

    ''' <summary>
    ''' Runs on every mouse move. It updates the point selection when not dragging, applies the new
    ''' value when dragging, and always refreshes the time/amplitude readout in the time label. With
    ''' On Error Resume Next, a failing statement is skipped instead of ending the handler.
    ''' </summary>
    Private Sub AscanMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picAscan.MouseMove
        On Error Resume Next
        Dim i As Short
        Dim k As Integer
        Dim gc As Single
        ' A cursor outside the plot jumps straight to fin, so the readout keeps its last value.
        If e.Y < 0 Or e.Y > _ascanHeight Then GoTo fin
        If e.X < 0 Or e.X > picAscan.Width Then GoTo fin
        ' X is scaled over the width minus 2 pixels. With a width of 402 and X = 200, LastT is
        ' half of TimeRangeNs.
        Dim LastT As Single = EncoderState.TimeRangeNs * e.X / (picAscan.Width - 2)
        Dim ts As String = LastT.ToString

        ' ut is the text placed after the time in the readout. Only Flag11 set with Flag17 clear
        ' selects a different string; every other combination keeps the default.
        Dim ut As String = StringTable.DecodeString(18157)

        If EncoderState.Flag11 Then
            If Not EncoderState.Flag17 Then
                ut = StringTable.DecodeString(65452)
            Else
                ut = StringTable.DecodeString(18157)
            End If
        Else
            ut = StringTable.DecodeString(18157)
        End If
        ' Hit-testing: a point is hit when the cursor lies strictly within 5 pixels of it on both
        ' axes, and the first such point wins. _selectedPoint is reset to -1 first, so a miss
        ' leaves nothing selected. The first two functions test against _ascanYPositions, and the
        ' others test against _altPointScreenY.
        If Not _isLoading Then
            Me.Cursor = Cursors.Default
            _selectedPoint = -1
            If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
                For i = 0 To EncoderState.GainSetPointCount - 1
                    If e.X < _ascanXPositions(i) + 5 And e.X > _ascanXPositions(i) - 5 Then
                        If e.Y > _ascanYPositions(i) - 5 And e.Y < _ascanYPositions(i) + 5 Then
                            Me.Cursor = Cursors.Hand
                            _selectedPoint = i
                            Exit For
                        End If
                    End If
                Next
            Else
                For i = 0 To EncoderState.GainSetPointCount - 1
                    If e.X < _ascanXPositions(i) + 5 And e.X > _ascanXPositions(i) - 5 Then
                        If e.Y > _altPointScreenY(i) - 5 And e.Y < _altPointScreenY(i) + 5 Then
                            Me.Cursor = Cursors.Hand
                            _selectedPoint = i
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        If _isLoading Then
            ' Maps Y linearly, so Y = _ascanHeight gives _lowerLimit and Y = 0 gives _upperLimit.
            ' For example, with a height of 200 and limits 0 to 40, Y = 50 gives 150 * 40 / 200 =
            ' 30.
            Dim sample As Single = (_ascanHeight - e.Y) * (_upperLimit - _lowerLimit) / _ascanHeight + _lowerLimit
            i = _selectedPoint
            ' The selected index 0 to 9 picks the matching text box, GainPoint1 to GainPoint10.
            If _selectedPoint = 0 Then GainPoint1.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 1 Then GainPoint2.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 2 Then GainPoint3.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 3 Then GainPoint4.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 4 Then
                GainPoint5.Text = Format(sample, StringTable.DecodeString(15813))
                EncoderState.Factors10(i) = CSng(GainPoint5.Text)
            End If
            If _selectedPoint = 5 Then GainPoint6.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 6 Then GainPoint7.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 7 Then GainPoint8.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 8 Then GainPoint9.Text = Format(sample, StringTable.DecodeString(15813))
            If _selectedPoint = 9 Then GainPoint10.Text = Format(sample, StringTable.DecodeString(15813))

            ' The factor is parsed back from the formatted text, so it carries the same rounding
            ' as the text box.
            EncoderState.Factors10(i) = CSng(Format(sample, StringTable.DecodeString(15813)))
            CreatAscan_Array()
            ' ReDim gives SampleCount + 1 elements, and Array.Copy fills the first SampleCount of
            ' them. The copy is taken before the loop below overwrites _ascanData, so each product
            ' reads the values as they stood here.
            ReDim _ascanBackup(EncoderState.SampleCount)
            Array.Copy(_ascanData, _ascanBackup, EncoderState.SampleCount)
            ' For the first two functions, BuildGainTable runs and every point's Y is recomputed
            ' from its factor, using the inverse of the mapping above but scaled to
            ' picAscan.Height. Otherwise only the dragged point's alternate Y follows the cursor
            ' before ComputeGainCurve runs.
            If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
                BuildGainTable()
                For i = 0 To EncoderState.GainSetPointCount - 1
                    _ascanYPositions(i) = picAscan.Height - (EncoderState.Factors10(i) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
                Next
            Else
                _altPointScreenY(i) = e.Y
                ComputeGainCurve()
            End If
            ' _gainValues is offset by one, so sample k is multiplied by _gainValues(k + 1).
            For k = 0 To EncoderState.SampleCount - 1
                gc = _ascanBackup(k) * _gainValues(k + 1)
                _ascanData(k) = gc
            Next
            picAscan.Refresh()
            Me.Cursor = Cursors.Hand
        End If
        ' gt is twice _upperLimit, so Y = 0 reads _upperLimit and Y = _ascanHeight reads
        ' -_upperLimit. For example, with a limit of 40 and a height of 200, Y = 50 reads 40 - 50
        ' * 80 / 200 = 20.
        Dim gt As Short = _upperLimit * 2
        Dim tt As Single = _upperLimit - (e.Y * gt) / _ascanHeight
        Dim dbl_tt As Single = CSng(Format(tt, StringTable.DecodeString(24662)))
        time.Text = Format(LastT, StringTable.DecodeString(24662)) & ut & StringTable.DecodeString(17908) & dbl_tt & StringTable.DecodeString(19566)
fin:
    End Sub

    ''' <summary>
    ''' Releasing the button ends a drag, so later moves only hit-test again.
    ''' </summary>
    Private Sub AscanMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picAscan.MouseUp
        _isLoading = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Redraws the whole A-scan on each paint. The pens made here are disposed at the end of the
    ''' handler.
    ''' </summary>
    Private Sub AscanPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picAscan.Paint
        Dim grfx As Graphics = e.Graphics
        Dim Width As Single = picAscan.Width
        Dim Height As Single = picAscan.Height

        Dim p1 As New Pen(Color.DarkBlue, 1)
        Dim p2 As New Pen(Color.Gray, 1)
        Dim p3 As New Pen(Color.Gray, 2)
        p2.DashStyle = Drawing2D.DashStyle.Dash

        Dim p4 As New System.Drawing.Pen(Color.Violet, 1)
        Dim i As Long
        Dim x As Single
        Dim y As Single
        Dim k As Single
        Dim dx As Single
        Dim dacStep As Single

        On Error Resume Next
        Me.BackColor = Color.White
        ' k scales samples so that AmplitudeMax maps to the distance from the top to the baseline.
        k = _baselineY / EncoderState.AmplitudeMax
        ' The divisor is SampleCount - 4 because plotting starts at sample 2.
        dx = Width / (EncoderState.SampleCount - 4)
        ' Shows Long22 plus one in the trace label.
        lblTrace.Text = CStr(EncoderState.Long22 + 1)
        _curvePoints.Clear()

        ' The raw trace is drawn only before the gain is calculated. When _isInitialized is set,
        ' each sample is negated before scaling, which mirrors the trace about the baseline.
        If Not _gainCalculated Then
            For i = 2 To EncoderState.SampleCount - 1
                x = dx * i
                If _isInitialized Then
                    y = (_baselineY - _ascanData(i) * -1 * k)
                Else
                    y = (_baselineY - _ascanData(i) * k)
                End If
                _curvePoints.Add(New Point(x, y))
            Next
            grfx.DrawCurve(p1, _curvePoints.ToArray, _curveTension)
        End If

        ' Draws a horizontal dashed line at each _fitCurve height, skipping the first and last
        ' entries. The entry equal to _selectedFunction is drawn with the solid 2-pixel pen
        ' instead.
        For i = 1 To UBound(_fitCurve) - 1
            If i = _selectedFunction Then
                grfx.DrawLine(p3, 0, _fitCurve(i), Width, _fitCurve(i))
            Else
                grfx.DrawLine(p2, 0, _fitCurve(i), Width, _fitCurve(i))
            End If
        Next


        Dim Vwidth As Single
        ' Draws twice _rulerDivisions vertical grid lines, each shifted 2 pixels left. For
        ' example, a width of 402 with 5 divisions gives 10 lines spaced 40.2 pixels apart.
        Vwidth = picAscan.Width / (_rulerDivisions * 2)
        For i = 0 To _rulerDivisions * 2 - 1
            x = Vwidth * i - 2
            grfx.DrawLine(p2, x, 0, x, Height)
        Next

        ' The text of cmbGainPoints is compared as a number here.
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            'Linear Interpolation using dots and lines
            Dim clr As New System.Drawing.Color
            clr = Color.FromArgb(255, 0, 0)
            Dim lastxp As Single
            Dim lastyp As Single
            lastxp = _ascanXPositions(0)
            lastyp = _ascanYPositions(0)
            ' Several points: consecutive points are joined by straight red lines, and each point
            ' gets a 10-pixel dot centred on it. A dot's x is pulled in so that it stays inside
            ' the right edge.
            If cmbGainPoints.Text > 1 Then
                For i = 1 To EncoderState.GainSetPointCount - 1
                    x = _ascanXPositions(i)
                    y = _ascanYPositions(i)
                    grfx.DrawLine(System.Drawing.Pens.Red, lastxp, lastyp, x, y)
                    lastxp = x
                    lastyp = y
                Next

                For i = 0 To EncoderState.GainSetPointCount - 1
                    x = _ascanXPositions(i) - 5
                    If x + 10 > Width Then
                        x = Width - 10
                    End If
                    y = _ascanYPositions(i) - 5
                    grfx.FillEllipse(Brushes.Red, x, y, 10, 10)
                Next
            End If
            ' Single point: a horizontal line is drawn at point 0's height, with the dot's left
            ' edge at the centre of the box.
            If cmbGainPoints.Text = 1 Then
                x = CSng(picAscan.Width / 2)
                ' Painting in single-point mode sets GainSetPointCount to 1. This also limits hit-testing to
                ' one point.
                EncoderState.GainSetPointCount = 1
                y = _ascanYPositions(0)
                lastyp = _ascanYPositions(0)
                grfx.DrawLine(System.Drawing.Pens.Red, 0, lastyp, picAscan.Width, y)
                grfx.FillEllipse(Brushes.Red, x, y - 5, 10, 10)
            End If
        End If

        ' DAC functions: _dataSeries is spread over the width in UBound equal steps and plotted
        ' upward from the baseline by _dataScale. Two handles are then drawn: point 0 centred on
        ' the left edge, and point 1 at its own x.
        If cmbFunction.Text = _dacFunctionName Or cmbFunction.Text = _dacFunctionAltName Then
            dacStep = Width / UBound(_dataSeries)
            _curvePoints.Clear()
            Dim n As Single = 0
            For i = 0 To UBound(_dataSeries)
                x = dacStep * n
                n = n + 1
                y = _baselineY - _dataSeries(i) * _dataScale
                _curvePoints.Add(New Point(x, y))
            Next
            grfx.DrawCurve(System.Drawing.Pens.Red, _curvePoints.ToArray(), _curveTension)
            x = -5
            y = _altPointScreenY(0) - 5
            grfx.FillEllipse(Brushes.Red, x, y, 10, 10)

            x = _ascanXPositions(1) - 5
            y = _altPointScreenY(1) - 5
            grfx.FillEllipse(Brushes.Red, x, y, 10, 10)
        End If

        ' Once the gain is calculated, each sample is plotted as its gain times its echo weight,
        ' scaled by the same k as the raw trace.
        If _gainCalculated Then
            _curvePoints.Clear()
            ' Indexing from 1 to SampleCount matches the one-based offset of _gainValues.
            For i = 1 To EncoderState.SampleCount
                x = dx * i
                y = (_baselineY - _gainValues(i) * _echoWeights(i) * k)
                _curvePoints.Add(New Point(x, y))
            Next
            grfx.DrawCurve(p1, _curvePoints.ToArray, _curveTension)
        End If
        p1.Dispose()
        p2.Dispose()
        p3.Dispose()
        p4.Dispose()
        grfx = Nothing
    End Sub

    Private Sub picGRuller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picGRuller.Click
    End Sub

    ''' <summary>
    ''' Draws the ruler ticks and labels with an 8-pixel margin at each end. divWidth is (Width -
    ''' 18) / _rulerDivisions, so a width of 418 with 5 divisions gives 80 pixels per division, with
    ''' ticks at 8, 88 and so on. The final tick is forced to Width - 9.
    ''' </summary>
    Private Sub GRullerPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picGRuller.Paint
        Dim labelValue As Single
        Dim g As Graphics = e.Graphics
        Dim parts() As String
        Dim value As Single
        Dim i As Short
        Dim xPos As Single
        Dim halfX As Single
        Dim rulerFont As System.Drawing.Font
        ' Each major division on the ruler covers TimeRangeNs / _rulerDivisions units.
        Dim unitsPerDiv As Single = EncoderState.TimeRangeNs / _rulerDivisions
        Dim labelLeft As Single = 0
        Dim labelWidth As Single = 0
        Dim baseY As Single = picGRuller.Height - 1
        Dim divWidth As Single = (picGRuller.Width - 2 - 16) / _rulerDivisions
        Dim subWidth As Single = divWidth / 10
        Dim tickPen As New Pen(Color.Black, 1)
        Dim textBrush As New SolidBrush(Color.Black)
        ' Any error jumps to L0, which still disposes the drawing objects.
        On Error GoTo L0
        rulerFont = New System.Drawing.Font(StringTable.DecodeString(3078), 8, _rulerFontStyle)
        ' The string format is kept in a field between paints, so the previous one is disposed
        ' before it is replaced.
        If _rulerStringFormat IsNot Nothing Then _rulerStringFormat.Dispose()
        _rulerStringFormat = New System.Drawing.StringFormat
        Dim lRulerRight As Single = picLRuler.Width - 1
        parts = Split(StringTable.DecodeString(59965), StringTable.DecodeString(6080))
        _rulerStringFormat.Alignment = StringAlignment.Center
        _rulerStringFormat.LineAlignment = StringAlignment.Center
        xPos = 8
        g.DrawLine(tickPen, xPos, baseY, xPos, baseY - 10)
        ' lblGRuller is used only to measure label text: the text is set, its Width is read, and
        ' the label is centred on the tick. The first label draws labelValue, which is still 0 at
        ' this point.
        lblGRuller.Text = CStr(0)
        labelWidth = lblGRuller.Width
        labelLeft = xPos - labelWidth / 2
        ' Half-ticks sit five tenths of a division past each major tick, and within the loop they
        ' are drawn only if they stay inside Width - 8.
        halfX = xPos + subWidth * 5
        g.DrawLine(tickPen, halfX, baseY, halfX, baseY - 5)
        _labelBounds = New Rectangle(CInt(labelLeft), CInt(baseY - 25), CInt(labelWidth), 20)
        e.Graphics.DrawString(CStr(labelValue), rulerFont, textBrush, _labelBounds, _rulerStringFormat)
        Dim titleFont As System.Drawing.Font
        Dim titleFormat As System.Drawing.StringFormat
        Dim title As String
        For i = 1 To _rulerDivisions
            xPos = divWidth * i + 8
            If i = _rulerDivisions Then
                xPos = picGRuller.Width - 9
            End If
            If xPos <= picGRuller.Width - 8 Then
                g.DrawLine(tickPen, xPos, baseY, xPos, baseY - 10)
            End If
            halfX = xPos + subWidth * 5
            If halfX <= picGRuller.Width - 8 Then
                g.DrawLine(tickPen, halfX, baseY, halfX, baseY - 5)
            End If
            ' Label i reads unitsPerDiv * i, rounded by the format.
            value = unitsPerDiv * i
            labelValue = CSng(Format(value, StringTable.DecodeString(21587)))
            lblGRuller.Text = CStr(labelValue)
            labelWidth = lblGRuller.Width
            labelLeft = xPos - labelWidth / 2
            _labelBounds = New Rectangle(CInt(labelLeft), CInt(baseY - 25), CInt(labelWidth), 20)
            e.Graphics.DrawString(CStr(labelValue), rulerFont, textBrush, _labelBounds, _rulerStringFormat)
        Next
        ' The title is drawn 10 pixels from the top, starting 8 pixels left of the centre.
        titleFont = New System.Drawing.Font(StringTable.DecodeString(3078), 8)
        titleFormat = New System.Drawing.StringFormat
        xPos = CSng(picGRuller.Width / 2 - 8)
        title = StringTable.DecodeString(65459)
        titleFormat.FormatFlags = StringFormatFlags.DisplayFormatControl
        e.Graphics.DrawString(title, titleFont, textBrush, xPos, 10, titleFormat)
' L0 is also reached after a successful paint, and the font and format objects are disposed only
' if they were created.
L0:
        tickPen.Dispose()
        textBrush.Dispose()
        If rulerFont IsNot Nothing Then rulerFont.Dispose()
        If titleFont IsNot Nothing Then titleFont.Dispose()
        If titleFormat IsNot Nothing Then titleFormat.Dispose()
    End Sub

    Private Sub picLRuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picLRuler.Click
    End Sub
End Class
End Namespace
