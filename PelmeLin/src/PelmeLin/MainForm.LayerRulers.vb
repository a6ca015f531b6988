' Resets one layer's row in the shared runtime matrix and re-enables the parent window's layer
' controls. It also paints two depth rulers and follows left-button drags over picLayers. Both
' paint handlers scale major tick spacing by picLayers.Height over App.Globals.Factor15, the full
' depth span. They reuse the form's shared drawing fields (_tickSpacing, _labelFont,
' _fontSizeIndex) and store per-tick label values or pixel offsets in the _coefficients arrays.
' PaintLayerRuler may overwrite Factor15 from DepthLabel in zoom mode, which changes the scale
' used by the other ruler and by the mouse handlers. The mouse handlers turn the cursor's Y pixel
' into a depth with the same Factor15, then push the formatted result to the parent's status bar.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Zeroes row Height of Matrix for columns Interval through Delay inclusive; if Interval
    ''' exceeds Delay the loop does nothing.
    ''' </summary>
    Public Sub ClearLayer()

        Dim J As Long

        For J = App.RuntimeOptions.Interval To App.RuntimeOptions.Delay
            App.RuntimeOptions.Matrix(App.RuntimeOptions.Height, J) = 0
        Next J

        App.RuntimeOptions.Ready = False
        App.RuntimeOptions.Connected = True
        ' Latency is the column just before the cleared range, clamped to at least 1. With
        ' Interval 5 it is 4, so Period reads an untouched cell; with Interval 1 it clamps to 1, a
        ' cell just zeroed, so Period becomes 0.
        App.RuntimeOptions.Latency = App.RuntimeOptions.Interval - 1
        If App.RuntimeOptions.Latency <= 0 Then
            App.RuntimeOptions.Latency = 1
        End If
        App.RuntimeOptions.Period = App.RuntimeOptions.Matrix(App.RuntimeOptions.Height, App.RuntimeOptions.Latency)

        My.Forms.MDIParent1.Enabled = True

        App.StatusMessages.StatusText = App.StringTable.DecodeString(61140)
        App.StatusMessages.Show2()
        My.Forms.MDIParent1.RemoveSection_b.Text = App.StatusMessages.Value2
        App.RuntimeOptions.Ready = False
        My.Forms.MDIParent1.btnDeletelayer.Enabled = True
        App.RuntimeOptions.Connected = False
        My.Forms.MDIParent1.btnAddLayer.Enabled = True
        My.Forms.MDIParent1.cmbLayersN.Enabled = True
        ' Delay is recomputed from Timestamp, so the next call clears columns Interval through
        ' Timestamp + Interval.
        App.RuntimeOptions.Delay = App.RuntimeOptions.Timestamp + App.RuntimeOptions.Interval
        ' Items(0) requires cmbPhaseD to hold at least one item.
        My.Forms.MDIParent1.cmbPhaseD.Text = My.Forms.MDIParent1.cmbPhaseD.Items(0)
        App.RuntimeOptions.Mode = 1
        ' Refresh repaints the waterfall at once, and DoEvents then processes pending messages so
        ' the re-enabled controls respond before this returns.
        picWattefall.Refresh()
        Application.DoEvents()

    End Sub


    Private Sub LayerLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayerLabel.Click

    End Sub

    Private Sub picAscan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picAscan.Click

    End Sub

    Private Sub picWattefall_ParentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picWattefall.ParentChanged

    End Sub

    Private Sub Ruler_Left_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ruler_Left.Click

    End Sub

    Private Sub Rlayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rlayers.Click

    End Sub

    Private Sub UpdateGainCursor(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rlayers.MouseHover
        ' The cursor is reset to the arrow only while the gain label differs from the string-table
        ' entry; otherwise the current cursor is left alone.
        If lblShowGain.Text <> App.StringTable.DecodeString(9950) Then

            Me.Cursor = Cursors.Arrow

        End If
    End Sub


    Private Sub UpdateGainCursorOnMouse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Rlayers.MouseMove
        ' Repeats the hover check on every mouse move, so the arrow is reapplied while the pointer
        ' travels over Rlayers.
        If lblShowGain.Text <> App.StringTable.DecodeString(9950) Then

            Me.Cursor = Cursors.Arrow

        End If
    End Sub

    Private Sub PaintAscanRuler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Rlayers.Paint

        ' A statement that raises an error, such as a failed conversion of label text, is skipped
        ' and painting continues with whatever values the fields already hold.
        On Error Resume Next

        Dim tmp, depth As Single

        RecalculateDepth()
        ' Factor17 is the zoom window width in zoom mode, otherwise the value shown in RvLabel.
        If lblDoZoom.Text = App.StringTable.DecodeString(12172) Then
            App.Globals.Factor17 = _rangeEnd - _rangeStart
        Else
            App.Globals.Factor17 = RvLabel.Text
        End If

        _drawTicks = _bufferStart
        _hintY = _defaultStep
        Dim cram As Single
        cram = Val(lblDepthCoff.Text)
        App.Globals.Factor19 = App.Globals.Factor15
        Dim yc2 As Single = _depthOffset2
        ' Pixels per major tick: depth step times picLayers height over the full span. Step 5,
        ' height 400, Factor15 100 gives 20 px per major tick and 2 px per minor tick.
        Dim majorStep As Single = (_hintY * picLayers.Height) / App.Globals.Factor15
        _tickSpacing = majorStep / 10
        _fontSizeIndex = picLayers.Height
        Dim pref As System.Drawing.Graphics = e.Graphics

        _rulerColor = lblSelColor.BackColor
        Dim rulerPen As New System.Drawing.Pen(_rulerColor, 1)
        Dim rulerBrush As New System.Drawing.SolidBrush(_rulerColor)

        ' The font field is shared with PaintLayerRuler, so the previous instance is disposed
        ' before being replaced with this ruler's style.
        If _labelFont IsNot Nothing Then _labelFont.Dispose()
        _labelFont = New System.Drawing.Font("Verdana", 8.0!, _boldStyle)
        _labelFormat2 = New System.Drawing.StringFormat

        Dim arr() As String = Split(App.StringTable.DecodeString(59965), App.StringTable.DecodeString(6080))
        Dim i As Int16
        Dim Center_y, Center_y2 As Single

        _labelFormat2.Alignment = StringAlignment.Center
        _labelFormat2.LineAlignment = StringAlignment.Center
        ' Draws one decade at the top baseline _fontSize without a height check: a 10 px major
        ' line, 3 px minor ticks at steps 1–4 and 6–10, and a 6 px tick at step 5.
        pref.DrawLine(rulerPen, CSng(0), CSng(_fontSize), CSng(10), CSng(_fontSize))
        For i = 1 To 4
            Center_y = _tickSpacing * i + _fontSize
            pref.DrawLine(rulerPen, CSng(0), CSng(Center_y), CSng(3), CSng(Center_y))
        Next i
        Center_y = _tickSpacing * 5 + _fontSize
        pref.DrawLine(rulerPen, CSng(0), CSng(Center_y), CSng(6), CSng(Center_y))
        For i = 6 To 10
            Center_y = _tickSpacing * i + _fontSize
            pref.DrawLine(rulerPen, CSng(0), CSng(Center_y), CSng(3), CSng(Center_y))
        Next i

        LastAmplitudeLabel.Text = _drawTicks
        App.TimingSettings.TimingStartMonth = CShort(_drawTicks)
        App.Globals.Factor18 = _hintY


        ' ReDim gives _drawTicks + 1 slots, one per major tick J from 0 to _drawTicks, including
        ' ticks clipped off the bottom.
        ReDim _coefficientsB(_drawTicks)
        Dim ok As Boolean = False
        Dim J As Short
        For J = 0 To _drawTicks
            ok = False
            tmp = _hintY * J + yc2
            ' Formatting then parsing rounds the label to two decimals; step 2.5, offset 0.333, J
            ' 2 gives 5.333, stored as 5.33.
            depth = CSng(Format(tmp, "0.00"))

            Center_y = majorStep * J + _fontSize
            ' Major ticks and labels are drawn only within 10 px of the bottom of Rlayers, while
            ' spacing comes from picLayers height; the value is still stored in _coefficientsB.
            If Center_y <= Rlayers.Height - 10 Then
                pref.DrawLine(rulerPen, CSng(0), CSng(Center_y), CSng(10), CSng(Center_y))
                ok = True
            End If

            _labelBounds2 = New Rectangle(0, CInt(Center_y - 10), 50, 20)
            _coefficientsB(J) = depth
            ' With Option Strict Off the Single is converted to text and centred in a 50 by 20 box
            ' around the tick.
            If ok = True Then e.Graphics.DrawString(depth, _labelFont, rulerBrush, _labelBounds2, _labelFormat2)
            For i = 1 To 4
                Center_y2 = _tickSpacing * i + Center_y
                ' Minor ticks use a strict comparison, so one landing exactly 10 px above the
                ' bottom is skipped, unlike a major tick.
                If Center_y2 < Rlayers.Height - 10 Then

                    pref.DrawLine(rulerPen, CSng(0), CSng(Center_y2), CSng(3), CSng(Center_y2))
                End If

            Next i


            Center_y2 = _tickSpacing * 5 + Center_y
            If Center_y2 < Rlayers.Height - 10 Then
                pref.DrawLine(rulerPen, CSng(0), CSng(Center_y2), CSng(6), CSng(Center_y2))


            End If
            For i = 6 To 10
                Center_y2 = _tickSpacing * i + Center_y
                If Center_y2 < Rlayers.Height - 10 Then
                    pref.DrawLine(rulerPen, CSng(0), CSng(Center_y2), CSng(3), CSng(Center_y2))


                End If

            Next i
        Next J
        ' The A-scan picture is repainted after every ruler paint, so it redraws against the
        ' freshly stored tick values.
        picAscan.Refresh()
        rulerPen.Dispose()
        rulerBrush.Dispose()
    End Sub

    Private Sub Llayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Llayers.Click

    End Sub


    Private Sub PaintLayerRuler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Llayers.Paint

        On Error Resume Next
        Dim tmp As Single
        Dim J As Short

        ' In zoom mode DepthLabel becomes the global span, which also rescales PaintAscanRuler and
        ' the mouse depth conversion.
        If lblDoZoom.Text = App.StringTable.DecodeString(12172) Then
            App.Globals.Factor15 = DepthLabel.Text
        End If


        _cacheTicks = _bufferStart
        _labelPaddingX = _defaultStep
        _labelHeight = (_labelPaddingX * picLayers.Height) / App.Globals.Factor15
        App.TimingSettings.TimingJitter = App.Globals.Factor15
        Dim cram As Single
        cram = Val(lblDepthCoff.Text)
        Dim yc2 As Single = _depthOffset2

        _tickSpacing = _labelHeight / 10
        _fontSizeIndex = Llayers.Height - 10
        Dim pref As System.Drawing.Graphics = e.Graphics

        _rulerColor = lblSelColor.BackColor
        Dim rulerPen As New System.Drawing.Pen(_rulerColor, 1)
        Dim rulerBrush As New System.Drawing.SolidBrush(_rulerColor)

        If _labelFont IsNot Nothing Then _labelFont.Dispose()
        _labelFont = New System.Drawing.Font("Verdana", 8.0!, _labelFontStyle)
        _labelFormat = New System.Drawing.StringFormat
        Dim arr() As String = Split(App.StringTable.DecodeString(59965), App.StringTable.DecodeString(6080))
        Dim I2 As Long
        Dim Center_y, Center_y2, Center2_y2 As Single

        _labelFormat.Alignment = StringAlignment.Center
        _labelFormat.LineAlignment = StringAlignment.Center
        ' Ticks on this ruler extend leftward from x = _labelPaddingY; the top major line runs
        ' from 2 px right of it to 10 px left.
        pref.DrawLine(rulerPen, CSng(_labelPaddingY + 2), CSng(_fontSize), CSng(_labelPaddingY - 10), CSng(_fontSize))
        For I2 = 1 To 4
            Center_y = _tickSpacing * I2 + _fontSize
            pref.DrawLine(rulerPen, CSng(_labelPaddingY), CSng(Center_y), CSng(_labelPaddingY - 3), CSng(Center_y))
        Next I2
        Center_y = _tickSpacing * 5 + _fontSize
        pref.DrawLine(rulerPen, CSng(_labelPaddingY), CSng(Center_y), CSng(_labelPaddingY - 6), CSng(Center_y))
        For I2 = 6 To 10
            Center_y = _tickSpacing * I2 + _fontSize
            pref.DrawLine(rulerPen, CSng(_labelPaddingY), CSng(Center_y), CSng(_labelPaddingY - 3), CSng(Center_y))
        Next I2

        LastAmplitudeLabel.Text = _cacheTicks
        App.TimingSettings.TimingStartYear = CShort(_cacheTicks)
        App.TimingSettings.TimingStartSecond = _labelPaddingX

        ' Both arrays hold _cacheTicks + 1 entries, indexed by major tick J.
        ReDim _coefficientsD(_cacheTicks)
        Dim ok As Boolean = False
        ReDim _coefficientsA(_cacheTicks)
        Dim de As Single
        For J = 0 To _cacheTicks
            ok = False
            ' In zoom mode labels start at _depthOffset2; scale mode 0 rounds to two decimals,
            ' mode 1 keeps the raw sum, and any other mode leaves de as it was from the previous
            ' tick.
            If lblDoZoom.Text = App.StringTable.DecodeString(12172) Then

                tmp = _labelPaddingX * J + yc2
                If _scaleMode = 0 Then
                    de = CSng(Format(tmp, "0.00"))
                End If
                If _scaleMode = 1 Then
                    de = _labelPaddingX * J + yc2
                End If

            Else
                tmp = _labelPaddingX * J + _currentValue
                If _scaleMode = 0 Then de = CSng(Format(tmp, "0.00"))
                If _scaleMode = 1 Then
                    de = _labelPaddingX * J + _currentValue
                End If
                ' Mode 2 counts down from _latitudeDegrees. With 10, step 0.5, current 2 and J 3,
                ' tmp is 10 − 3.5 = 6.5.
                If _scaleMode = 2 Then
                    tmp = _latitudeDegrees - (_labelPaddingX * J + _currentValue)

                    de = CSng(Format(tmp, "0.00"))
                    _coefficientsA(J) = de
                End If

                ' In every non-zoom mode this final rounding replaces de: five decimals when the
                ' step is below 0.01, otherwise four, so 6.5 stays 6.5.
                If _labelPaddingX < 0.01 Then

                    de = CSng(Format(tmp, "0.00000"))

                Else
                    de = CSng(Format(tmp, "0.0000"))

                End If

            End If

            Center_y2 = _labelHeight * J + _fontSize
            ' Stores each major tick's pixel offset below the baseline; with _labelHeight 20, J 3
            ' stores 60.
            _coefficientsD(J) = Center_y2 - _fontSize
            If Center_y2 <= Llayers.Height - 10 Then
                pref.DrawLine(rulerPen, CSng(_labelPaddingY), CSng(Center_y2), CSng(_labelPaddingY - 10), CSng(Center_y2))
                ok = True

            End If
            _labelBounds = New Rectangle(0, CInt(Center_y2 - 10), 50, 20)
            ' Overwrites any value stored by mode 2, so _coefficientsA always holds the final
            ' label value.
            _coefficientsA(J) = de
            If ok = True Then
                _labelBounds = New Rectangle(0, CInt(Center_y2 - 10), 50, 20)
                e.Graphics.DrawString(de, _labelFont, rulerBrush, _labelBounds, _labelFormat)
            End If

            For I2 = 1 To 4
                Center2_y2 = _tickSpacing * I2 + Center_y2
                ' Unlike the other ruler, minor ticks here use the same inclusive limit as major
                ' ticks.
                If Center2_y2 <= Llayers.Height - 10 Then
                    pref.DrawLine(rulerPen, CSng(_labelPaddingY), CSng(Center2_y2), CSng(_labelPaddingY - 3), CSng(Center2_y2))
                End If
            Next I2


            Center2_y2 = _tickSpacing * 5 + Center_y2
            If Center2_y2 <= Llayers.Height - 10 Then
                pref.DrawLine(rulerPen, CSng(_labelPaddingY), CSng(Center2_y2), CSng(_labelPaddingY - 6), CSng(Center2_y2))
            End If
            For I2 = 6 To 10
                Center2_y2 = _tickSpacing * I2 + Center_y2
                If Center2_y2 <= Llayers.Height - 10 Then
                    pref.DrawLine(rulerPen, CSng(_labelPaddingY), CSng(Center2_y2), CSng(_labelPaddingY - 3), CSng(Center2_y2))
                End If
            Next I2

        Next J
        rulerPen.Dispose()
        rulerBrush.Dispose()

    End Sub

    Private Sub picLayers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLayers.Click

    End Sub


    Private Sub HandleLayersMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLayers.MouseDown
        Dim Y2 As Single
        ' Negative Y is ignored, so a drag above the picture leaves the last position and Dropped
        ' unchanged.
        If e.Y < 0 Then Exit Sub


        If e.Button = MouseButtons.Left Then

            App.RuntimeOptions.Dropped = True
            _ampRange = e.X
            _ampBias = e.Y
            picLayers.Refresh()

            ' Converts the pixel row to depth: Y 200, Factor15 100 and _ampScale 400 give 50,
            ' formatted with the string-table pattern for the status bar.
            Y2 = (_ampBias * App.Globals.Factor15) / _ampScale

            App.Globals.Text60 = Format(Y2, App.StringTable.DecodeString(55469))



            My.Forms.MDIParent1.UpdateStatusBar()
        Else
            ' A press with any button other than left clears the drag flag.
            App.RuntimeOptions.Dropped = False
        End If
    End Sub

    Private Sub HandleLayersMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLayers.MouseMove
        Dim Y2 As Single
        If e.Y < 0 Then Exit Sub

        ' Only a left-button move updates the position and status; moving with no button held
        ' clears Dropped.
        If e.Button = MouseButtons.Left Then


            App.RuntimeOptions.Dropped = True
            _ampRange = e.X
            _ampBias = e.Y

            picLayers.Refresh()
            Y2 = (_ampBias * App.Globals.Factor15) / _ampScale

            App.Globals.Text60 = Format(Y2, App.StringTable.DecodeString(55469))

            My.Forms.MDIParent1.UpdateStatusBar()
        Else
            App.RuntimeOptions.Dropped = False
        End If


    End Sub

    Private Sub HandleLayersMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picLayers.MouseUp

        ' Release clears the flag for any button and repaints picLayers so the display reflects
        ' the ended drag.
        App.RuntimeOptions.Dropped = False
        picLayers.Refresh()
    End Sub

End Class
End Namespace
