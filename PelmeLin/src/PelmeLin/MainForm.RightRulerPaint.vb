' Paints the right-hand ruler beside the waterfall picture, then realigns the controls around it.
' The paint handler first picks a scale and a start value from the display mode and the zoom
' label, and stores them in App.Globals and App.TimingSettings. In measurement mode it converts
' the start value with a depth coefficient and a unit factor. It then draws numbered major lines,
' each with ten minor subdivisions, and keeps every label value in _coefficientsB. Finally it lays
' out the A-scan, palette and scroll bars around picWattefall and invalidates Pal_Ruller so that
' ruler repaints at its new place.
Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

#Region "Variables"

#End Region

    Private Sub DrawWaterfallRuler(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Ruler_Right.Paint
        Dim i As Int16
        Dim j As Int16
        Dim StartSample As Single
        Dim TickSample As Single
        Dim bnr As Single
        Dim bnr4 As Single
        Dim bnr10 As Single
        Dim LenCof As Single

        ' With On Error Resume Next, a failing CSng on a label's text skips only that statement,
        ' so the affected field keeps its earlier value and drawing goes on.
        On Error Resume Next

        Dim g As Graphics

        ' Factor17 takes the range width when lblDoZoom matches decoded entry 12172, otherwise the
        ' number in RvLabel; mode 1 below uses it as the vertical span.
        If (lblDoZoom.Text = App.StringTable.DecodeString(12172)) Then
            App.Globals.Factor17 = _rangeEnd - _rangeStart
        Else
            App.Globals.Factor17 = CSng(RvLabel.Text)
        End If

        If (_displayMode2 = 0) Then

            ' If lblDoZoom matches neither decoded entry, Factor15 keeps the value it had from an
            ' earlier paint.
            If (lblDoZoom.Text = App.StringTable.DecodeString(12172)) Then
                App.Globals.Factor15 = CSng(DepthLabel.Text)
            End If

            If (lblDoZoom.Text = App.StringTable.DecodeString(9950)) Then
                App.Globals.Factor15 = CSng(lblDepZoom.Text)
            End If

            _drawTicks = _bufferStart

            _hintY = _defaultStep

            ' _hintX is the number of pixels per major step: _hintY 1, a 400-pixel picture and
            ' Factor15 20 give 20 pixels between numbered lines.
            _hintX = _hintY * picWattefall.Height / App.Globals.Factor15

            App.TimingSettings.TimingDrift = App.Globals.Factor15

            LenCof = CSng(Val(lblDepthCoff.Text))

            App.Globals.Factor19 = App.Globals.Factor15

            StartSample = _depthOffset2

        End If

        If (_displayMode2 = 1) Then
            _drawTicks = _altMaxSample
            _hintY = _altStep
            ' Replacing zero with 0.001 keeps the division on the next line finite.
            If (App.Globals.Factor17 = 0) Then App.Globals.Factor17 = 0.001
            _hintX = _hintY * picWattefall.Height / App.Globals.Factor17
            App.TimingSettings.TimingDrift = App.Globals.Factor17
            LenCof = 1.0
            App.Globals.Factor19 = App.Globals.Factor17
            StartSample = _rangeStart
        End If


        ' Mode 2 is set up exactly like mode 0; it differs only in the label loop, where values
        ' count down from _latitudeDegrees.
        If (_displayMode2 = 2) Then

            If (lblDoZoom.Text = App.StringTable.DecodeString(12172)) Then
                App.Globals.Factor15 = CSng(DepthLabel.Text)
            End If

            If (lblDoZoom.Text = App.StringTable.DecodeString(9950)) Then
                App.Globals.Factor15 = CSng(lblDepZoom.Text)
            End If

            _drawTicks = _bufferStart

            _hintY = _defaultStep

            _hintX = _hintY * picWattefall.Height / App.Globals.Factor15


            App.TimingSettings.TimingDrift = App.Globals.Factor15
            LenCof = CSng(Val(lblDepthCoff.Text))

            App.Globals.Factor19 = App.Globals.Factor15
            StartSample = _depthOffset2

        End If

        'MEASUREMENT
        If (lblDoZoom.Text = App.StringTable.DecodeString(9950)) Then
            bnr = CSng(Val(lblStartTime.Text))

            _currentValue = CSng(Format(bnr, App.StringTable.DecodeString(18673)))

            If (_displayMode2 = 0) Or (_displayMode2 = 2) Then
                ' With _aspectRatio 9 this gives 0.3 / (2 * 3) = 0.05, so a start value of 10
                ' becomes 0.5 in unit mode 0.
                _depthCoefficient = (0.3 / (2 * (_aspectRatio ^ 0.5)))
                bnr = _currentValue * _depthCoefficient

                If (_unitMode = 0) Then
                    bnr = _currentValue * _depthCoefficient
                End If

                ' Modes 1 to 3 multiply by 100, 3.2808399 and 39.3700787, the centimetres, feet
                ' and inches in one metre; any other _unitMode keeps the mode-0 result.
                If (_unitMode = 1) Then
                    bnr = _currentValue * _depthCoefficient * 100
                End If

                If (_unitMode = 2) Then
                    bnr = _currentValue * _depthCoefficient * 3.2808399
                End If

                If (_unitMode = 3) Then
                    bnr = _currentValue * _depthCoefficient * 39.3700787
                End If

                ' Steps finer than 0.01 are formatted with the pattern from entry 54578 instead of
                ' 18673, so small increments round differently.
                If (_hintY < 0.01) Then
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(54578)))
                Else
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(18673)))
                End If

                _currentValue = bnr4
            End If
        End If


        ' Each major step is split into ten minor ticks; at 20 pixels per step they fall 2 pixels
        ' apart.
        _tickSpacing = _hintX / 10.0F
        _fontSizeIndex = CShort(picWattefall.Height)
        g = e.Graphics

        _rulerColor = lblSelColor.BackColor

        _labelFont = New Font(App.StringTable.DecodeString(3078), 8, _boldStyle)
        _labelFormat2 = New StringFormat()
        Dim toto() As String = Split(App.StringTable.DecodeString(59965), App.StringTable.DecodeString(6080))
        _labelFormat2.Alignment = StringAlignment.Center
        _labelFormat2.LineAlignment = StringAlignment.Center


        ' Before the numbered loop, one step of ticks is drawn from _fontSize downward: a 10-pixel
        ' line, 3-pixel ticks, and a 6-pixel tick at the midpoint.
        g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, _fontSize, 10.0F, _fontSize)

        For j = 1 To 4

            TickSample = _tickSpacing * j + _fontSize

            g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, TickSample, 3.0F, TickSample)


        Next j

        TickSample = _tickSpacing * 5 + _fontSize

        g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, TickSample, 6.0F, TickSample)

        For j = 6 To 10
            TickSample = _tickSpacing * j + _fontSize

            g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, TickSample, 3.0F, TickSample)
        Next j

        LastAmplitudeLabel.Text = CStr(_drawTicks)
        App.TimingSettings.TimingStartMonth = CShort(_drawTicks)

        App.Globals.Factor18 = _hintY

        ' The array holds _drawTicks + 1 entries, one for each loop index from 0 to _drawTicks.
        ReDim _coefficientsB(CInt(_drawTicks))
        Dim dopStrich As Boolean
        dopStrich = False
        For i = 0 To CShort(_drawTicks)

            dopStrich = False

            If (lblDoZoom.Text = App.StringTable.DecodeString(12172)) Then
                ' Each label is the start value plus i steps; mode 2 counts down instead, so
                ' _hintY 0.5, StartSample 2, i 3 and _latitudeDegrees 10 give 10 - 3.5 = 6.5.
                bnr = _hintY * i + StartSample
                If (_displayMode2 = 2) Then
                    bnr = _latitudeDegrees - (_hintY * i + StartSample)
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(18673)))
                Else
                    bnr = _hintY * i + StartSample
                End If
                If (_displayMode2 = 0) Then
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(18673)))
                End If

                If (_displayMode2 = 1) Then
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(18673)))
                End If
            Else

                ' In measurement mode the labels start from the converted _currentValue rather
                ' than from StartSample.
                bnr = _hintY * i + _currentValue
                If (_hintY < 0.01) Then
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(54578)))
                Else
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(18673)))
                End If

                If (_displayMode2 = 2) Then
                    bnr = _latitudeDegrees - (_hintY * i + _currentValue)
                    bnr4 = CSng(Format(bnr, App.StringTable.DecodeString(18673)))
                    _coefficientsB(i) = bnr4
                End If

            End If

            bnr10 = _hintX * i + _fontSize

            ' A line and its label are drawn only while they stay 10 pixels above the ruler's
            ' bottom; later indices are still computed and stored in _coefficientsB.
            If (bnr10 < Ruler_Right.Height - 10) Then
                g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, bnr10, 10.0F, bnr10)
                dopStrich = True
            End If

            _labelBounds2 = New Rectangle(CInt(0.0F), CInt(bnr10 - 10.0F), CInt(50.0F), CInt(20.0F))
            _coefficientsB(i) = bnr4

            If dopStrich = True Then
                e.Graphics.DrawString(CStr(bnr4), _labelFont, New SolidBrush(_rulerColor), _labelBounds2, _labelFormat2)
            End If

            ' The minor ticks after each major line follow the same 3-6-3 pixel pattern and the
            ' same bottom cutoff.
            For j = 1 To 4

                TickSample = _tickSpacing * j + bnr10

                If (TickSample < Ruler_Right.Height - 10) Then
                    g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, TickSample, 3.0F, TickSample)
                End If

            Next j

            TickSample = _tickSpacing * 5.0F + bnr10

            If (TickSample < Ruler_Right.Height - 10) Then
                g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, TickSample, 6.0F, TickSample)
            End If


            For j = 6 To 10

                TickSample = _tickSpacing * j + bnr10
                If (TickSample < Ruler_Right.Height - 10) Then
                    g.DrawLine(New Pen(_rulerColor, 1.0F), 0.0F, TickSample, 3.0F, TickSample)

                End If

            Next j


        Next i
        ' The A-scan picture takes the waterfall's top and height, and the palette sits 8 pixels
        ' below the horizontal scroll bar.
        picAscan.Top = picWattefall.Top
        picAscan.Height = picWattefall.Height

        PalettePicture.Top = picWattefall.Top + picWattefall.Height + HorizontalScroll.Height + 8

        _displayMode = CByte(lblWigg.Text)
        ' When not drawing, HorizontalScroll goes below picLayers or picWattefall depending on
        ' App.RuntimeOptions.Closed, and HS_Wigg is hidden; when drawing, HS_Wigg is shown under
        ' the waterfall instead. Both branches record the waterfall's position, height and width.
        If Not _isDrawing Then
            HorizontalScroll.Width = picWattefall.Width
            HorizontalScroll.Height = 15
            If App.RuntimeOptions.Closed Then
                HorizontalScroll.Top = picLayers.Top + picLayers.Height + 2
            Else
                HorizontalScroll.Top = picWattefall.Top + picWattefall.Height + 2
            End If

            _savedLeft = CShort(picWattefall.Left)
            _savedTop = CShort(picWattefall.Top)
            _lastWattefallHeight = CShort(picWattefall.Height)
            PixelScale = CShort(picWattefall.Width)
            HS_Wigg.Visible = False

        End If

        If _isDrawing Then
            HS_Wigg.Width = picWattefall.Width
            HS_Wigg.Top = picWattefall.Top + picWattefall.Height + 5
            HS_Wigg.Height = 15
            HS_Wigg.Visible = True
            _savedLeft = CShort(picWattefall.Left)
            _savedTop = CShort(picWattefall.Top)
            _lastWattefallHeight = CShort(picWattefall.Height)
            PixelScale = CShort(picWattefall.Width)
        End If

        Pal_Ruller.Top = PalettePicture.Top + PalettePicture.Height

        ' Invalidate queues a repaint of the palette ruler at its new position.
        Pal_Ruller.Invalidate()

        e.Dispose()

    End Sub

End Class
End Namespace
