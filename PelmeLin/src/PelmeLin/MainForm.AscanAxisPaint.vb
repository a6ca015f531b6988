' Draws rulers and captions around picAscan onto SplitContainer1's surface when display mode 2 is
' active, and handles several text-box events. The paint handler draws, in order, a left scale
' from 1.00 down to -1.00 in eight steps, a top scale that starts at _rangeStart, and a bottom
' scale that starts at _depthOffset2. Each scale gets labelled major ticks, a half-step tick and
' minor ticks at tenths. It then adds two centred captions and a rotated axis label. The string
' text-changed handler stores the typed text in DrawState and Globals.HeaderLabels, computes where
' it sits over picWattefall, and refreshes that picture. CreateDashedPen turns DrawState's colour,
' width and style into DrawState.DotPen.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Drawing.Printing
Imports App

Namespace PelmeLin
    Partial Public Class MainForm
        Inherits System.Windows.Forms.Form

        Private Sub OnAscanPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Paint
            ' Any failing statement, such as a CShort conversion of an out-of-range value, is
            ' skipped and painting carries on with the next statement instead of leaving the
            ' handler.
            On Error Resume Next
            ' Only mode 2 paints here; in other modes this handler draws nothing.
            If _displayMode = 2 Then

                Dim y As Single = picAscan.Top
                Dim x As Single = picAscan.Left
                Dim ta As Single = picAscan.Height - 2
                Dim WidthRect As Single = picAscan.Width
                Dim x1 As Single = picAscan.Left + 1
                Dim y1 As Single = picAscan.Top
                ' Height of one of eight vertical divisions, rounded by CShort; for example a
                ' 401-px box gives 400 / 8 = 50.
                Dim HB As Short = CShort((picAscan.Height - 1) / 8)
                Dim g1 As Graphics = e.Graphics
                _rulerColor = lblSelColor.BackColor

                _labelFont = New Font(StringTable.DecodeString(3078), 8, _labelFontStyle)
                _labelFormat = New StringFormat

                Dim z2 As String() = Split(StringTable.DecodeString(59965), "\")
                _labelFormat.Alignment = StringAlignment.Center
                _labelFormat.LineAlignment = StringAlignment.Center

                Dim hi As Single
                hi = y + ta
                ' Minor vertical tick step is a tenth of a division, so 5 px when HB is 50.
                _tickSpacing = HB / 10
                ' Runs nine times, i = 0 to 8, giving a major tick at the top, at each division
                ' and at the bottom.
                For i = 0 To CShort(8)
                    hi = CShort(HB * i) + y
                    ' Pins the last major tick to the bottom edge, so rounding in HB cannot leave
                    ' it short.
                    If i = 8 Then hi = picAscan.Top + picAscan.Height - 1
                    g1.DrawLine(New Pen(Color.DarkBlue, 1), x, hi, x - 10, hi)
                    Dim vv As Single
                    ' Labels fall by 0.25 per division: i = 0 gives 1, i = 4 gives 0 and i = 8
                    ' gives -1.
                    vv = 1.0# - 0.25 * i
                    Dim vm As Single
                    ' The two-decimal text is turned back into a Single, so CStr later prints 0.75
                    ' as "0.75" but 1.00 as "1".
                    If vv <> 0 Then vm = Format(vv, "0.00") Else vm = 0
                    ' The one-pixel bitmap only provides a Graphics for MeasureString, so label
                    ' widths can be known before drawing.
                    Dim bm As New System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                    Dim p As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)

                    Dim How As System.Drawing.SizeF = p.MeasureString(CStr(vm), _labelFont)
                    Dim t3 As Short = CShort(How.Width)

                    Dim YY1 As Single
                    YY1 = hi - How.Height / 2.0#
                    Dim XX1 As Single
                    ' Right-aligns the label 12 px left of the axis, 2 px beyond the end of the
                    ' 10-px major tick.
                    XX1 = x - t3 - 12
                    e.Graphics.DrawString(CStr(vm), _labelFont, New System.Drawing.SolidBrush(_rulerColor), XX1, YY1)
                    Dim HiM As Single
                    ' Half-division tick is 5 px long; this and every minor tick is skipped once
                    ' it falls below y + ta, so nothing is drawn under the last major tick.
                    HiM = hi + _tickSpacing * 5
                    If HiM <= y + ta Then g1.DrawLine(New Pen(Color.DarkBlue, 1), x, HiM, x - 5, HiM)
                    ' k = 1 to 4 and 6 to 10 give 3-px minor ticks. k = 5 is the longer tick drawn
                    ' above, and k = 10 lands on the next major tick.
                    For k = 1 To 4
                        HiM = _tickSpacing * k + hi
                        If HiM <= y + ta Then g1.DrawLine(New Pen(Color.DarkBlue, 1), x, HiM, x - 3, HiM)
                    Next
                    For k = 6 To 10
                        HiM = _tickSpacing * k + hi
                        If HiM <= y + ta Then g1.DrawLine(New Pen(Color.DarkBlue, 1), x, HiM, x - 3, HiM)
                    Next
                Next

                _cacheTicks = _altMaxSample
                _labelPaddingX = _altStep
                If EncoderState.Factor17 = 0 Then EncoderState.Factor17 = 0.001
                ' Pixels per labelled step on the top scale, step × width / range; for example
                ' step 10, width 500 and range 100 give 50 px.
                _labelHeight = (_labelPaddingX * WidthRect) / _rangeEnd

                ' Factor17 is first forced to 0.001 if zero, then copied to TimingJitter. The
                ' bottom scale later overwrites TimingJitter with _baseRange.
                TimingSettings.TimingJitter = EncoderState.Factor17

                Dim depthCoeff As Single
                depthCoeff = 1
                Dim startValue As Single
                ' Start value is rounded to two decimals through its text form before being used
                ' in labels.
                startValue = Format(_rangeStart, "0.00")
                _tickSpacing = _labelHeight / 10
                Dim Xv, Yv As Single
                Dim Xvv, Yvv As Single
                Dim Xi As Single
                ' Major ticks go every _labelHeight px from the left edge, and one is drawn only
                ' while it lies strictly left of the right edge minus 2.
                For i = 0 To CShort(_altMaxSample)
                    Xvv = _labelHeight * i + picAscan.Left
                    Yv = y1
                    If Xvv < (picAscan.Left + picAscan.Width - 2) Then
                        g1.DrawLine(New Pen(_rulerColor, 1), Xvv, y1, Xvv, y1 - 10)
                        Dim val As Single

                        ' Label value is start + step × i, shown with one decimal; start 0 and
                        ' step 10 give 0, 10, 20, and so on.
                        val = _labelPaddingX * i + startValue
                        Dim sValue As Single
                        If val <> 0 Then sValue = Format(val, "0.0") Else sValue = 0
                        Dim bm As New System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                        Dim p As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)

                        Dim How As System.Drawing.SizeF = p.MeasureString(CStr(sValue), _labelFont)
                        Dim t3 As Short = CShort(How.Width / 2)

                        Yvv = How.Height
                        Xv = Xvv - t3
                        ' Places the label so its bottom meets the top of the 10-px tick above the
                        ' box.
                        Yvv = y1 - Yvv - 10
                        e.Graphics.DrawString(CStr(sValue), _labelFont, New System.Drawing.SolidBrush(_rulerColor), Xv, Yvv)
                    End If

                    ' Minor ticks are tested one by one against the right edge, so they can still
                    ' appear after a major tick that was not drawn.
                    Xi = _tickSpacing * 5 + Xvv
                    If Xi <= (picAscan.Left + picAscan.Width - 2) Then g1.DrawLine(New Pen(Color.DarkBlue, 1), Xi, Yv, Xi, Yv - 5)
                    For k = 1 To 4
                        Xi = _tickSpacing * k + Xvv
                        If Xi <= (picAscan.Left + picAscan.Width - 2) Then g1.DrawLine(New Pen(Color.DarkBlue, 1), Xi, Yv, Xi, Yv - 3)
                    Next
                    For k = 6 To 10
                        Xi = _tickSpacing * k + Xvv
                        If Xi <= (picAscan.Left + picAscan.Width - 2) Then g1.DrawLine(New Pen(Color.DarkBlue, 1), Xi, Yv, Xi, Yv - 3)
                    Next
                Next

                ' Caption Comment2 is drawn in black, centred on the box width, at a fixed y of
                ' 20.
                Yv = 20
                Xvv = x1 + WidthRect / 2
                Dim bm1 As New System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                Dim p1 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm1)

                Dim How1 As System.Drawing.SizeF = p1.MeasureString(BinaryDataLoader.Comment2, _labelFont)
                Dim t3_1 As Short = CShort(How1.Width / 2)
                Xv = Xvv - t3_1
                e.Graphics.DrawString(BinaryDataLoader.Comment2, _labelFont, New System.Drawing.SolidBrush(Color.Black), Xv, Yv)

                _cacheTicks = _bufferStart
                _labelPaddingX = _defaultStep
                ' Bottom scale uses the same pixels-per-step formula, with _defaultStep over
                ' _baseRange.
                _labelHeight = (_labelPaddingX * WidthRect) / _baseRange

                TimingSettings.TimingJitter = _baseRange
                depthCoeff = Val(lblDepthCoff.Text)
                startValue = _depthOffset2

                Dim BaseY As Single
                BaseY = picAscan.Top + picAscan.Height
                _tickSpacing = _labelHeight / 10

                ' Bottom scale uses <= against the right edge, so a tick exactly at width − 2 is
                ' drawn here but not on the top scale.
                For i = 0 To CShort(_bufferStart)
                    Xvv = _labelHeight * i + picAscan.Left

                    If Xvv <= (picAscan.Left + picAscan.Width - 2) Then
                        g1.DrawLine(New Pen(_rulerColor, 1), Xvv, BaseY, Xvv, BaseY + 10)
                        Dim val1 As Single
                        val1 = _labelPaddingX * i + startValue
                        Dim sValue As Single
                        If val1 <> 0 Then sValue = Format(val1, "0.00") Else sValue = 0
                        Dim bm As New System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                        Dim p As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)

                        Dim How As System.Drawing.SizeF = p.MeasureString(CStr(sValue), _labelFont)
                        Dim t3 As Short = CShort(How.Width / 2)

                        Xv = Xvv - t3

                        ' Bottom labels sit 12 px below the box edge, 2 px past the 10-px ticks,
                        ' with two decimals.
                        Yvv = BaseY + 12
                        e.Graphics.DrawString(CStr(sValue), _labelFont, New System.Drawing.SolidBrush(_rulerColor), Xv, Yvv)

                    End If
                    Xi = _tickSpacing * 5 + Xvv

                    If Xi <= (picAscan.Left + picAscan.Width - 2) Then
                        g1.DrawLine(New Pen(Color.DarkBlue, 1), Xi, BaseY, Xi, BaseY + 5)
                    End If

                    For k = 1 To 4
                        Xi = _tickSpacing * k + Xvv
                        If Xi <= (picAscan.Left + picAscan.Width - 2) Then
                            g1.DrawLine(New Pen(Color.DarkBlue, 1), Xi, BaseY, Xi, BaseY + 3)
                        End If
                    Next
                    For k = 6 To 10
                        Xi = _tickSpacing * k + Xvv
                        If Xi <= (picAscan.Left + picAscan.Width - 2) Then
                            g1.DrawLine(New Pen(Color.DarkBlue, 1), Xi, BaseY, Xi, BaseY + 3)
                        End If
                    Next
                Next

                ' FileVersion caption is centred 40 px below the bottom of the box.
                Yv = picAscan.Top + picAscan.Height + 40
                Xvv = x1 + WidthRect / 2
                Dim bm2 As New System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

                Dim p2 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm2)

                Dim How2 As System.Drawing.SizeF = p2.MeasureString(BinaryDataLoader.FileVersion, _labelFont)
                Dim t3_2 As Short = CShort(How2.Width / 2)
                Xv = Xvv - t3_2
                e.Graphics.DrawString(BinaryDataLoader.FileVersion, _labelFont, New System.Drawing.SolidBrush(Color.Black), Xv, Yv)
                Yv = -(SplitContainer1.Panel2.Height / 2 + 17)
                e.Graphics.TranslateTransform(0, 0)
                ' After a −90° rotation, a point (u, v) lands at screen (v, −u). Drawing at (Yv,
                ' 5) therefore puts the label 5 px from the left, half the Panel2 height plus 17
                ' px down, with the text reading upward.
                e.Graphics.RotateTransform(-90)

                e.Graphics.DrawString(_axisLabel, _labelFont, New System.Drawing.SolidBrush(Color.Black), Yv, 5)

            End If
        End Sub

        Private Sub lblMaxAltitValue_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMaxAltitValue.Click

        End Sub

        Private Sub lblMaxAltitValue_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMaxAltitValue.TabIndexChanged

        End Sub

        Private Sub lblMaxAltitValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMaxAltitValue.TextChanged

        End Sub

        Private Sub HandleCommaKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStringD.KeyDown
            ' A comma key press shows an empty message box, and its result is not used.
            If e.KeyCode = Keys.Oemcomma Then
                Dim q As MsgBoxResult
                q = MsgBox("")
            End If

        End Sub

        Private Sub txtStringD_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStringD.KeyPress

        End Sub

        ''' <summary>
        ''' The two branches differ only in which label width feeds npos (lblNewString or
        ''' lblString), and only the first one writes HeaderLabels(15) and (14).
        ''' </summary>
        Private Sub HandleStringTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStringD.TextChanged

            DrawState.bldString = txtStringD.Text
            If Not (DrawState.st = True) Then
                Globals.HeaderLabels(17) = DrawState.bldString

                Dim leftdepth As Long
                ' With fewer samples than the window, placement is measured from sample 1;
                ' otherwise it is measured from the current horizontal scroll value.
                If (_sampleCount3 < _windowSize) Then
                    leftdepth = 1
                Else
                    leftdepth = HorizontalScroll.Value
                End If
                Dim m1 As String
                Dim m2 As Integer
                m1 = Globals.HeaderLabels(16)
                m2 = CInt(Globals.HeaderLabels(6))
                ' Font family comes from HeaderLabels(16) and point size from HeaderLabels(6); a
                ' non-numeric size makes CInt throw.
                Dim fo As System.Drawing.Font = New System.Drawing.Font(m1, m2)
                lblNewString.Font = fo
                lblNewString.Text = txtStringD.Text

                ' Converts sample index HeaderLabels(7) to a pixel offset; index 300, leftdepth
                ' 100, width 800 and window 400 give 200 × 800 / 400 = 400 px.
                DrawState.LeftPlacement = ((Globals.HeaderLabels(7) - leftdepth) * picWattefall.Width / _windowSize)
                ' Shifts the pixel position by three quarters of the label width minus half of
                ' WidthNeString, scales it by Long15 / PixelScale, rounds it and adds leftdepth
                ' back to get a sample position.
                DrawState.npos = Math.Round((DrawState.LeftPlacement + lblNewString.Width * 0.75 - DrawState.WidthNeString / 2) * EncoderState.Long15 / PixelScale) + leftdepth
                Globals.HeaderLabels(15) = CStr(DrawState.npos)
                Globals.HeaderLabels(14) = CStr(picWattefall.Width)

                Dim nmb As Short = DrawState.bldString.Length
                If (DrawState.bldString <> "") And
                        (DrawState.bldString <> Nothing) Then
                    ' Substring(0, nmb) takes the whole string, so HeaderLabels(17) keeps the full
                    ' text.
                    Globals.HeaderLabels(17) = DrawState.bldString.Substring(0, nmb)
                End If
                ' NewStringFlag is cleared only once the text has at least two characters.
                If DrawState.bldString.Length > 1 Then
                    Globals.HeaderLabels(17) = DrawState.bldString.Substring(0, nmb)
                    DrawState.NewStringFlag = False

                End If
            End If
            If DrawState.st = True Then

                Globals.HeaderLabels(17) = DrawState.bldString

                Dim leftdepth As Long
                If (_sampleCount3 < _windowSize) Then
                    leftdepth = 1
                Else
                    leftdepth = HorizontalScroll.Value
                End If
                Dim m1 As String
                Dim m2 As Integer
                m1 = Globals.HeaderLabels(16)
                m2 = CInt(Globals.HeaderLabels(6))
                Dim fo As System.Drawing.Font = New System.Drawing.Font(m1, m2)
                lblNewString.Font = fo
                lblNewString.Text = txtStringD.Text

                DrawState.LeftPlacement = ((Globals.HeaderLabels(7) - leftdepth) * picWattefall.Width / _windowSize)
                DrawState.npos = Math.Round((DrawState.LeftPlacement + lblString.Width * 0.75 - DrawState.WidthNeString / 2) * EncoderState.Long15 / PixelScale) + leftdepth

                Dim nmb As Short = DrawState.bldString.Length
                If (DrawState.bldString <> "") And
                        (DrawState.bldString <> Nothing) Then
                    Globals.HeaderLabels(17) = DrawState.bldString.Substring(0, nmb)

                End If
                If DrawState.bldString.Length > 1 Then
                    Globals.HeaderLabels(17) = DrawState.bldString.Substring(0, nmb)
                    DrawState.NewStringFlag = False

                End If
            End If
            ' Both branches end by storing the text as Mark and repainting picWattefall.
            DrawState.Mark = DrawState.bldString
            picWattefall.Refresh()

        End Sub

        Private Sub HandleStringKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtText.KeyDown

        End Sub

        Private Sub txtText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtText.TextChanged

        End Sub

        Private Sub HandleDeleteKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMd.KeyDown
            Dim DotIndex As Short = CShort(Val(lblSelIndex.Text))
            ' Delete clears IsPrinting, sets _sampleCount2 to -1 and repaints before calling
            ' CallNone on MDIParent1.
            If e.KeyCode = Keys.Delete Then
                Globals.IsPrinting = False
                _sampleCount2 = -1
                picWattefall.Refresh()
                My.Forms.MDIParent1.CallNone()
            End If
        End Sub

        ''' <summary>
        ''' Builds DrawState.DotPen from ObjColor and LineWidth. LineStyle 0 gives a solid line, 1
        ''' a dotted line and 2 a dashed line; any other index leaves the pen solid. ShapeSelected
        ''' ends up True in every case.
        ''' </summary>
        Private Sub CreateDashedPen()
            Dim SolidBr As New SolidBrush(DrawState.ObjColor)
            DrawState.DotPen = New Pen(SolidBr)
            DrawState.DotPen.Width = DrawState.LineWidth
            DrawState.DotPen.Color = DrawState.ObjColor
            If DrawState.LineStyle = 0 Then
                DrawState.ShapeSelected = True

                DrawState.DotPen.DashCap = DashCap.Round
                DrawState.DotPen.DashStyle = DashStyle.Solid

            End If
            If DrawState.LineStyle = 1 Then
                DrawState.DotPen.DashCap = DashCap.Round
                ' Dash-pattern entries are multiples of the pen width, so {1,1,1,1} alternates
                ' one-width dashes and gaps.
                DrawState.DotPen.DashPattern = New [Single]() {1, 1, 1, 1}
            End If
            If DrawState.LineStyle = 2 Then
                DrawState.DotPen.DashCap = DashCap.Round
                ' Dashes five widths long are separated by gaps two widths long.
                DrawState.DotPen.DashPattern = New [Single]() {5, 2, 5, 2}

            End If
            DrawState.ShapeSelected = True
        End Sub

    End Class
End Namespace
