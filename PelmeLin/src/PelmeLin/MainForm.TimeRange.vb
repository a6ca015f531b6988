' Turns the range labels and index window on the form into a visible width, a sample window, a
' depth-zoom factor and ruler tick spacing. CalculateTimeRange reads the labels and sets
' EncoderState.Factor17 to the visible width. It then picks a tick step (_altStep) and a tick
' count (_altMaxSample). CalculateForZoom runs it first, scales Factor17 by a coefficient from
' _aspectRatio into EncoderState.Factor15 and then calls RecalculateDepth. CalculateDapthValue
' derives Factor15, _depthOffset2 and _baseRange from the same range fields, so _rangeStart and
' _rangeEnd must already be current, and the text in RvLabel and lblDoZoom decides which branches
' run.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Calls CalculateTimeRange first so Factor17 holds the current width before it is scaled; an
    ''' Exit Sub there ends only that method, and this one carries on.
    ''' </summary>
    Sub CalculateForZoom()
        CalculateTimeRange()

        ' Or evaluates both sides, and this block matches the next one, so when one condition from
        ' each holds (e.g. _scaleMode 0 and _displayMode2 2) the scaling repeats and
        ' RecalculateDepth is called twice.
        If _scaleMode = 0 Or _displayMode2 = 0 Then
            ' The coefficient is 0.3 / (2 * sqrt(_aspectRatio)); e.g. _aspectRatio 4 gives 0.3 / 4
            ' = 0.075, so Factor17 2 gives tmp 0.15 and Factor15 15 when _unitMode is 1. An
            ' _aspectRatio of 0 makes it infinite, and a negative one gives NaN from Math.Pow.
            _depthCoefficient = 0.3 / (2 * (Math.Pow(_aspectRatio, 0.5)))
            Dim tmp As Single
            tmp = EncoderState.Factor17 * _depthCoefficient
            lblDepthCoff.Text = _depthCoefficient
            ' _unitMode 0 keeps tmp, while 1, 2 and 3 multiply it by 100, 3.2808399 and
            ' 39.3700787; any other value leaves Factor15 as it was, and lblDepZoom still shows
            ' that old value.
            If _unitMode = 0 Then
                EncoderState.Factor15 = tmp
            End If
            If _unitMode = 1 Then
                EncoderState.Factor15 = tmp * 100
            End If
            If _unitMode = 2 Then
                EncoderState.Factor15 = tmp * 3.2808399
            End If
            If _unitMode = 3 Then
                EncoderState.Factor15 = tmp * 39.3700787
            End If
            lblDepZoom.Text = EncoderState.Factor15
            RecalculateDepth()
        End If

        If _scaleMode = 2 Or _displayMode2 = 2 Then
            _depthCoefficient = 0.3 / (2 * (Math.Pow(_aspectRatio, 0.5)))
            Dim tmp As Single
            tmp = EncoderState.Factor17 * _depthCoefficient
            lblDepthCoff.Text = _depthCoefficient
            If _unitMode = 0 Then
                EncoderState.Factor15 = tmp
            End If
            If _unitMode = 1 Then
                EncoderState.Factor15 = tmp * 100
            End If
            If _unitMode = 2 Then
                EncoderState.Factor15 = tmp * 3.2808399
            End If
            If _unitMode = 3 Then
                EncoderState.Factor15 = tmp * 39.3700787
            End If
            lblDepZoom.Text = EncoderState.Factor15
            RecalculateDepth()
        End If
    End Sub

    ''' <summary>
    ''' CSng parses lblDconst with the current culture and throws InvalidCastException on
    ''' non-numeric text; the _rangeStart and _rangeEnd used here are whatever CalculateTimeRange
    ''' last set.
    ''' </summary>
    Sub CalculateDapthValue()
        _aspectRatio = CSng(lblDconst.Text)

        ' The span (df) and the start (_depthOffset2) get the same coefficient as in
        ' CalculateForZoom; e.g. range 10 to 30 with _aspectRatio 4 gives 20 * 0.075 = 1.5 and
        ' 0.75, which become 150 and 75 when _unitMode is 1.
        Dim df As Single = ((_rangeEnd - _rangeStart) * 0.3) / (2 * (Math.Pow(_aspectRatio, 0.5)))
        _depthOffset2 = (_rangeStart * 0.3) / (2 * (Math.Pow(_aspectRatio, 0.5)))

        ' Factor15 and the offset take the same unit factor so they stay consistent; with
        ' _unitMode outside 0 to 3, Factor15 is not written and _baseRange copies its earlier
        ' value.
        If _unitMode = 0 Then
            EncoderState.Factor15 = df
        End If
        If _unitMode = 1 Then
            EncoderState.Factor15 = df * 100
            _depthOffset2 = _depthOffset2 * 100
        End If
        If _unitMode = 2 Then
            EncoderState.Factor15 = df * 3.2808399
            _depthOffset2 = _depthOffset2 * 3.2808399
        End If

        If _unitMode = 3 Then
            EncoderState.Factor15 = df * 39.3700787
            _depthOffset2 = _depthOffset2 * 39.3700787
        End If

        ' _baseRange keeps this full-range value apart from Factor15, which CalculateForZoom also
        ' writes.
        _baseRange = EncoderState.Factor15

    End Sub

    Sub CalculateTimeRange()
        ' Val reads the leading number with '.' as the decimal separator whatever the culture, and
        ' gives 0 when the text does not start with a number; CInt then rounds half to even. The
        ' range labels below use CSng, which follows the current culture and throws on bad text.
        MinIndex = CInt(Val(lblStart.Text))
        MaxIndex = CInt(Val(lblEnd.Text))

        _rangeStart = CSng(lblRange_start.Text)
        _rangeEnd = CSng(lblRange_end.Text)

        _fontSizeIndex = (Ruler_Left.Height - 10)

        Dim rangefact As Long

        ' "No" recomputes the width and the sample window, while "RV" takes the whole range below;
        ' with any other text, the tick search uses Factor17 as it stood.
        If lblDoZoom.Text = "No" Then
            Dim tmp1 As Single
            Dim DepthDiff As Single
            Dim rangeval_up As Single

            ' RvLabel reads "RV" only until this branch writes the numeric width into it, so the
            ' branch runs once after each reset of that label, and later calls take the Else
            ' branch.
            If RvLabel.Text = "RV" Then

                ' Maps the cut indexes from index space onto the range in proportion. With
                ' MinIndex 0, MaxIndex 1000, range 0 to 50, LowCutIndex 100 and HighCutIndex 600,
                ' DepthDiff is 100 * 50 / 1000 = 5, rangeval_up is 400 * 50 / 1000 = 20 and tmp1
                ' is 50 - 5 - 20 = 25; equal MinIndex and MaxIndex make the divisor zero.
                DepthDiff = SignalBuffers.LowCutIndex * (_rangeEnd - _rangeStart) / (MaxIndex - MinIndex)
                rangeval_up = ((MaxIndex - MinIndex - SignalBuffers.HighCutIndex) * (_rangeEnd - _rangeStart)) / (MaxIndex - MinIndex)
                tmp1 = _rangeEnd - _rangeStart - DepthDiff - rangeval_up

                ' Format rounds to two decimals and CSng parses the text back, both with the
                ' current culture, so Factor17 holds the rounded width.
                EncoderState.Factor17 = CSng(Format(tmp1, "##0.00"))
                RvLabel.Text = EncoderState.Factor17
                ' The label shows the absolute start, while DepthDiff stays relative to
                ' _rangeStart for the sample index below.
                lblStartTime.Text = DepthDiff + _rangeStart
            Else
                ' Here the width is _ruleStep - _lowerRangeBound, and the start is
                ' _lowerRangeBound itself, used for both the label and the sample index without
                ' subtracting _rangeStart.
                tmp1 = _ruleStep - _lowerRangeBound
                EncoderState.Factor17 = CSng(Format(tmp1, "##0.00"))
                DepthDiff = _lowerRangeBound
                lblStartTime.Text = DepthDiff
                RvLabel.Text = EncoderState.Factor17
            End If

            ' _ruleSpan is samples per range unit, using the _depthScale set by an earlier pass
            ' through the lblDoZoom "RV" block below; e.g. _sampleCount 1000 over _depthScale 50
            ' gives 20, so DepthDiff 5 becomes index 100. CShort throws OverflowException above
            ' 32767.
            _ruleSpan = _sampleCount / _depthScale
            _ruleIndexA = CShort(DepthDiff * _ruleSpan)


            lblStart_samp.Text = _ruleIndexA
            ' CSng reads the width with the current culture, as for the range labels.
            Dim endPosition1 As Single = DepthDiff + CSng(RvLabel.Text)
            ' The end adds the rounded width read back from RvLabel, so the example gives (5 + 25)
            ' * 20 = 600.
            _endIndex = CShort(endPosition1 * _ruleSpan)
            lblEnd_Samp.Text = _endIndex
        End If


        ' "RV" makes the full range the visible width and stores it in _depthScale, which the
        ' sample-index math above uses on later calls.
        If lblDoZoom.Text = "RV" Then
            _depthScale = _rangeEnd - _rangeStart
            EncoderState.Factor17 = _depthScale
        End If

        ' Widths up to 1 get ten ticks of a tenth each; e.g. 0.8 gives step 0.08.
        If EncoderState.Factor17 <= 1 Then
            _altStep = EncoderState.Factor17 / 10
            rangefact = 10
            _altMaxSample = rangefact
            Exit Sub
        End If

        If _altMaxSample = 0 Then
            _altStep = 0.05
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        ' Clearing _altMaxSample starts the ladder below fresh, and each rung runs only while no
        ' earlier rung has matched.
        _altMaxSample = 0

        ' Steps are tried from smallest upward, and the first one wins whose tick count, Factor17
        ' / step rounded half to even by CType to Long, falls between 4 and 8. For Factor17 3: 0.1
        ' gives 30, 0.2 gives 15, 0.25 gives 12 and 0.5 gives 6, so the step is 0.5 with 6 ticks.
        ' For 25: 2 gives 12.5, rounded to 12, then 3 gives 8.33, rounded to 8, so the step is 3.
        _altStep = 0.1
        rangefact = CType(EncoderState.Factor17 / _altStep, Long)
        ' This rung has no Exit Sub, yet a match still stands, because a nonzero _altMaxSample
        ' makes every later guard false.
        If rangefact >= 4 And rangefact <= 8 Then
            _altMaxSample = rangefact
        Else
        End If

        If _altMaxSample = 0 Then
            _altStep = 0.2
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 0.25
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 0.5
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 0.75
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 1.0
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 1.5
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 2.0
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 2.5
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 3.0
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 3.5
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 4.0
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 4.5
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 5.0
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 8 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        ' From this step on, counts up to 10 are accepted.
        If _altMaxSample = 0 Then
            _altStep = 5.5
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 6.0
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 10
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 20
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 25
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 50
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 100
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 150
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 200
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 250
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 300
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 350
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        If _altMaxSample = 0 Then
            _altStep = 400
            rangefact = CType(EncoderState.Factor17 / _altStep, Long)
            If rangefact >= 4 And rangefact <= 10 Then
                _altMaxSample = rangefact
                Exit Sub
            End If
        End If

        ' When no step fits, e.g. Factor17 5000, where step 400 gives 12.5 rounded to 12, the
        ' width is split into 10 ticks of Factor17 / 10, here 500.
        If _altMaxSample = 0 Then
            rangefact = 10
            _altStep = CType(EncoderState.Factor17 / rangefact, Single)
            _altMaxSample = 10
            Exit Sub
        End If

    End Sub

End Class
End Namespace
