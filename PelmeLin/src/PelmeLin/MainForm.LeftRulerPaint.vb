' Draws the vertical ruler beside the waterfall picture: an optional red arrow marker, then
' labelled major ticks, each followed by ten minor ticks. The paint handler picks its span, step
' and tick count from several form labels and from `_scaleMode` (0 and 2 share setup, 1 uses the
' time range). In one state of `lblDoZoom` the start value comes from `newCF`; in the other it
' comes from `lblStartTime`. Besides drawing, it writes the tick count and step into
' `App.TimingSettings`, and fills `_coefficientsA` and `_coefficientsC` with each major tick's
' label and pixel offset for other code to read.
Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub PaintRuler(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Ruler_Left.Paint
        ' A failing statement, such as converting non-numeric label text, is skipped and painting
        ' carries on with the next statement instead of the handler throwing.
        On Error Resume Next
        Dim Depth As Double
        Dim layer As Short
        Dim j As Long
        Dim y2 As Single
        Dim text1 As Single
        Dim textA As Single

        Dim newC2 As Single
        Dim newCF As Single

        Dim textLines As String()
        Dim myPen As Pen

        If App.SignalBuffers.IsLooped Then
            If lblSurf.Text = App.StringTable.DecodeString(9950) Then
                ' A `_markerY` of 0 counts as unset and becomes 12 pixels from the top.
                If _markerY = 0 Then
                    _markerY = 12
                End If

                ' The marker is a horizontal line from x=25 to the right edge, plus two 10-pixel
                ' strokes meeting at the right edge from 5 pixels above and below, forming an
                ' arrowhead.
                myPen = New Pen(Color.Red, 2)
                e.Graphics.DrawLine(myPen, 25, _markerY, Ruler_Left.Width, _markerY)
                e.Graphics.DrawLine(myPen, Ruler_Left.Width - 10, _markerY - 5, Ruler_Left.Width, _markerY)
                e.Graphics.DrawLine(myPen, Ruler_Left.Width - 10, _markerY + 5, Ruler_Left.Width, _markerY)
            End If
        End If
        ' `Factor17` holds the span shown: `_rangeEnd - _rangeStart` after `CalculateTimeRange` in
        ' one zoom state, otherwise `RvLabel` text converted implicitly.
        If lblDoZoom.Text = App.StringTable.DecodeString(12172) Then
            Call CalculateTimeRange()
            App.Globals.Factor17 = _rangeEnd - _rangeStart
        Else
            App.Globals.Factor17 = RvLabel.Text
        End If

        ' Modes 0 and 2 use span `Factor15`, `_bufferStart` major ticks and step `_defaultStep`.
        ' Pixels per major tick equal step × picture height ÷ span, e.g. step 5, height 400, span
        ' 20 gives 100.
        If _scaleMode = 0 Then
            If lblDoZoom.Text = App.StringTable.DecodeString(12172) Then
                App.Globals.Factor15 = DepthLabel.Text
            End If
            If lblDoZoom.Text = App.StringTable.DecodeString(9950) Then
                App.Globals.Factor15 = lblDepZoom.Text
            End If


            _cacheTicks = _bufferStart
            _labelPaddingX = _defaultStep
            _labelHeight = _labelPaddingX * picWattefall.Height / App.Globals.Factor15
            App.TimingSettings.TimingJitter = App.Globals.Factor15
            newC2 = Val(lblDepthCoff.Text)
            newCF = _depthOffset2
        End If


        ' A zero span is replaced by 0.001 so the pixel-spacing division stays finite; the first
        ' label starts at the formatted `_rangeStart`.
        If _scaleMode = 1 Then
            _cacheTicks = _altMaxSample
            _labelPaddingX = _altStep
            If App.Globals.Factor17 = 0 Then
                App.Globals.Factor17 = 0.001
            End If
            _labelHeight = _labelPaddingX * picWattefall.Height / App.Globals.Factor17
            App.TimingSettings.TimingJitter = App.Globals.Factor17
            newC2 = 1
            newCF = Format(_rangeStart, App.StringTable.DecodeString(46780))

        End If

        If _scaleMode = 2 Then
            If lblDoZoom.Text = App.StringTable.DecodeString(12172) Then
                App.Globals.Factor15 = DepthLabel.Text
            End If
            If lblDoZoom.Text = App.StringTable.DecodeString(9950) Then
                App.Globals.Factor15 = lblDepZoom.Text
            End If


            _cacheTicks = _bufferStart
            _labelPaddingX = _defaultStep
            _labelHeight = _labelPaddingX * picWattefall.Height / App.Globals.Factor15
            App.TimingSettings.TimingJitter = App.Globals.Factor15
            newC2 = Val(lblDepthCoff.Text)
            newCF = _depthOffset2
        End If

        ' Each major interval is split into ten minor ticks.
        _tickSpacing = _labelHeight / 10.0F
        _fontSizeIndex = Ruler_Left.Height - 10

        Dim canvas As Graphics = e.Graphics
        _rulerColor = lblSelColor.BackColor
        _labelFont = New Font(App.StringTable.DecodeString(3078), 8, _labelFontStyle)

        _labelFormat = New StringFormat
        textLines = Split(App.StringTable.DecodeString(59965), App.StringTable.DecodeString(6080))

        _labelFormat.Alignment = StringAlignment.Center 'Far 靠右 居中 靠前
        _labelFormat.LineAlignment = StringAlignment.Center

        canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY + 2, _fontSize, _labelPaddingY - 10, _fontSize)



        ' In this zoom state the start value comes from `lblStartTime`. Modes 0 and 2 scale it by
        ' 0.3 ÷ (2·√`_aspectRatio`), e.g. aspect 9 gives 0.05, so 200 becomes 10; unit modes 1 to
        ' 3 then multiply by 100, 3.2808399 or 39.3700787.
        If lblDoZoom.Text = App.StringTable.DecodeString(9950) Then
            Depth = CSng(lblStartTime.Text)
            _currentValue = Format(Depth, App.StringTable.DecodeString(18673))
            If _scaleMode = 0 Or _scaleMode = 2 Then
                _depthCoefficient = 0.3 / (2.0# * _aspectRatio ^ 0.5#)

                Depth = _currentValue * _depthCoefficient

                If _unitMode = 0 Then
                    Depth = _currentValue * _depthCoefficient
                End If

                If _unitMode = 1 Then
                    Depth = _currentValue * _depthCoefficient * 100
                End If

                If _unitMode = 2 Then
                    Depth = _currentValue * _depthCoefficient * 3.2808399
                End If

                If _unitMode = 3 Then
                    Depth = _currentValue * _depthCoefficient * 39.3700787
                End If

                ' Steps below 0.01 are formatted with a separate format string from larger steps.
                If _labelPaddingX < 0.01 Then
                    text1 = Format(Depth, App.StringTable.DecodeString(54578))
                Else
                    text1 = Format(Depth, App.StringTable.DecodeString(18673))
                End If

                _currentValue = text1

                newCF = text1


            End If

        End If

        ' Ten minor ticks below the top baseline `_fontSize`; the fifth is 6 pixels long, the
        ' others 3.
        For j = 1 To 4
            y2 = _tickSpacing * j + _fontSize
            canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY, y2, _labelPaddingY - 3, y2)
        Next j

        y2 = _tickSpacing * 5 + _fontSize
        canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY, y2, _labelPaddingY - 6, y2)

        For j = 6 To 10
            y2 = _tickSpacing * j + _fontSize
            canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY, y2, _labelPaddingY - 3, y2)
        Next j
        ' The major-tick count and step are published to `LastAmplitudeLabel` and
        ' `App.TimingSettings`.
        LastAmplitudeLabel.Text = _cacheTicks

        App.TimingSettings.TimingStartYear = _cacheTicks
        App.TimingSettings.TimingStartSecond = _labelPaddingX
        ' `ReDim` takes an upper bound, so each array has `_cacheTicks + 1` slots, one per layer
        ' from 0 to `_cacheTicks`.
        ReDim _coefficientsA(_cacheTicks)
        Dim sr As Boolean = False
        ReDim _coefficientsC(_cacheTicks)
        ' Each major tick's value is the start plus step × layer, e.g. step 5, start 10, layer 3
        ' gives 25. Mode 2 counts down from `_latitudeDegrees` instead, so 100 gives 75.
        For layer = 0 To _cacheTicks
            sr = False
            If lblDoZoom.Text = App.StringTable.DecodeString(12172) Then


                If _scaleMode = 2 Then
                    Depth = _latitudeDegrees - (_labelPaddingX * layer + newCF)
                    text1 = Format(Depth, App.StringTable.DecodeString(18673))
                Else
                    Depth = _labelPaddingX * layer + newCF
                End If


                If _scaleMode = 0 Then
                    text1 = Format(Depth, App.StringTable.DecodeString(18673))
                End If

                If _scaleMode = 1 Then
                    ' Mode 1 keeps the raw sum without applying a format string.
                    text1 = _labelPaddingX * layer + newCF
                End If

            Else
                Depth = _labelPaddingX * layer + _currentValue
                If _scaleMode = 0 Then
                    text1 = Format(Depth, App.StringTable.DecodeString(18673))
                End If

                If _scaleMode = 1 Then
                    text1 = _labelPaddingX * layer + _currentValue
                End If


                If _scaleMode = 2 Then
                    Depth = _latitudeDegrees - (_labelPaddingX * layer + _currentValue)
                    text1 = Format(Depth, App.StringTable.DecodeString(18673))
                    _coefficientsA(layer) = text1
                End If


                If _labelPaddingX < 0.01 Then
                    text1 = Format(Depth, App.StringTable.DecodeString(54578))
                Else
                    text1 = Format(Depth, App.StringTable.DecodeString(18673))
                End If


            End If

            ' Major tick y is layer × `_labelHeight` below `_fontSize`; `_coefficientsC` stores
            ' the offset from that baseline.
            textA = _labelHeight * layer + _fontSize

            _coefficientsC(layer) = textA - _fontSize

            ' Only ticks more than 10 pixels above the ruler's bottom are drawn; the arrays are
            ' still filled for every layer.
            If textA < Ruler_Left.Height - 10 Then

                canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY, textA, _labelPaddingY - 10, textA)

                sr = True
            End If


            _labelBounds = New Rectangle(0, textA - 10, 50, 20)
            ' This final text overwrites the mode 2 value stored earlier, so the array always
            ' matches the drawn label.
            _coefficientsA(layer) = text1
            If sr = True Then
                _labelBounds = New Rectangle(0, textA - 10, 50, 20)
                ' The label is centred both ways in a 50×20 box whose vertical middle is the
                ' tick's y.
                e.Graphics.DrawString(text1, _labelFont, New SolidBrush(_rulerColor), _labelBounds, _labelFormat)
            End If

            ' The minor ticks after each major tick use the same bottom cut-off, so a partly
            ' visible interval is drawn only down to that limit.
            For j = 1 To 4
                y2 = _tickSpacing * j + textA
                If y2 < Ruler_Left.Height - 10 Then

                    canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY, y2, _labelPaddingY - 3, y2)
                End If
            Next j

            y2 = _tickSpacing * 5 + textA
            If y2 < Ruler_Left.Height - 10 Then
                canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY, y2, _labelPaddingY - 6, y2)
            End If

            For j = 6 To 10
                y2 = _tickSpacing * j + textA
                If y2 < Ruler_Left.Height - 10 Then

                    canvas.DrawLine(New Pen(_rulerColor, 1), _labelPaddingY, y2, _labelPaddingY - 3, y2)
                End If
            Next j
        Next layer

        e.Dispose()
    End Sub

    Private Sub G_Ruler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles G_Ruler.Click

    End Sub
End Class
End Namespace
