' Paints the A-scan trace into picAscan, lays out the A-scan panel, its palette strips and cursor
' labels on resize, and handles the horizontal scroll bar that picks which record is shown. The
' paint handler reads the display mode from lblWigg. Mode 2 draws a horizontal trace across the
' panel. Other modes draw a vertical trace whose layout depends on lblZoom. Each path either
' colours every segment from the level-indexed tables _bufferA/_bufferB/_blueValues when
' ByteCode03 is 1, or draws with one Color03 pen. The scale fields _halfHeight, _offsetLatitude
' and _longitudeDegrees are shared by resize and paint, and paint recomputes them before use. The
' scroll routines reallocate Factors03, rebuild the B-scan array and then refresh picWattefall.
Imports System.Drawing.Drawing2D

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region "Form Resize EVent"


    Private Sub DrawAscan(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picAscan.Paint

        Dim lngI As Long
        Dim x As Integer
        Dim x0 As Integer = 0
        Dim y As Integer
        Dim y0 As Integer = 0
        Dim gfx As Graphics = e.Graphics
        Dim lngLevel As Long
        Dim penTrace As Pen = New Pen(App.Globals.Color03, 1)

        ' From here on, a runtime error (an index outside _channelValues, a failed CByte) moves on
        ' to the next statement instead of leaving the paint handler, so a failed assignment keeps
        ' the field's previous value.
        On Error Resume Next

        Dim lngStartL As Long
        Dim pen2 As Pen

        ' lngStartL is the first record in the scroll window and is subtracted from _ascanDirty to
        ' get a record offset; a negative scroll value falls back to 1.
        If HorizontalScroll.Value >= 0 Then
            lngStartL = HorizontalScroll.Value
        Else
            lngStartL = 1
        End If

        pen2 = New Pen(_gridColor2, 1)
        pen2.DashStyle = DashStyle.DashDotDot

        My.Forms.MDIParent1.UpdateStatusBar()

        _displayMode = CByte(Me.lblWigg.Text)

        ' Outside mode 2, _ascanDirty picks the record to draw, so it is forced into
        ' 3.._sampleCount3-1; with _sampleCount3 = 500, a value of 0 becomes 3 and 700 becomes
        ' 499.
        If _displayMode <> 2 Then
            If _ascanDirty <= 0 Then
                _ascanDirty = 3
            End If
            If _ascanDirty >= _sampleCount3 Then
                _ascanDirty = _sampleCount3 - 1
            End If
        End If

        picAscan.BackColor = App.Globals.Color02

        _ascanWidth = picAscan.Width

        Dim lngX As Long
        Dim intRow As Integer

        If _displayMode = 2 Then

            Dim AscanFont As Font = New Font(App.StringTable.DecodeString(3078), 8)
            Dim Astr As StringFormat = New StringFormat

            ' The 2-pixel margin keeps the trace inside the border; with height 258 the centre is
            ' 128 and _offsetLatitude is about 1.008 px per level, so level 127 lands mid-panel;
            ' width 500 and 101 samples give 5 px per sample.
            _halfHeight = (picAscan.Height - 2) / 2
            _offsetLatitude = _halfHeight / 127
            _longitudeDegrees = _ascanWidth / (_sampleCount - 1)

            x0 = 0
            y0 = CInt(_halfHeight)

            _curvePoints2.Clear()
            If App.Globals.ByteCode03 = 1 Then

                x0 = 0
                y0 = CInt(_halfHeight)

                ' Starts at sample 1, so each segment joins sample i to sample i-1; the first
                ' segment starts from the centre line at x = 0.
                For lngI = 1 To _sampleCount - 1
                    x = CInt(_longitudeDegrees * lngI)

                    ' Maps a sample in -_amplitudeScale..+_amplitudeScale to level 0..254; with
                    ' scale 100 a value of 50 gives 150/100*127 = 190.5, which CLng rounds to 190.
                    lngLevel = CLng((_channelValues(lngI) + _amplitudeScale) / _amplitudeScale * 127)

                    If lngLevel > 255 Then
                        lngLevel = 255
                    End If

                    ' Levels are measured up from the bottom edge, so level 0 sits on the bottom
                    ' and level 127 near the centre.
                    y = CInt(picAscan.Height - lngLevel * _offsetLatitude)
                    _curvePoints2.Add(New Point(x, y))

                    ' Each segment gets its own colour from the three tables at the capped level,
                    ' and this also overwrites the shared Color04.
                    App.Globals.Color04 = Color.FromArgb(_bufferA(lngLevel), _bufferB(lngLevel), _blueValues(lngLevel))
                    penTrace = New Pen(App.Globals.Color04, 2)
                    gfx.DrawLine(penTrace, x, y, x0, y0)

                    x0 = x
                    y0 = y

                Next

            Else
                penTrace = New Pen(App.Globals.Color03, 1)

                x0 = 0
                y0 = CInt(_halfHeight)

                For lngI = 1 To _sampleCount - 1
                    x = CInt(_longitudeDegrees * lngI)

                    lngLevel = CLng((_channelValues(lngI) + _amplitudeScale) / _amplitudeScale * 127)

                    If lngLevel > 255 Then
                        lngLevel = 255
                    End If

                    y = CInt(picAscan.Height - lngLevel * _offsetLatitude)
                    _curvePoints2.Add(New Point(x, y))

                    gfx.DrawLine(penTrace, x, y, x0, y0)

                    x0 = x
                    y0 = y

                Next

            End If

            'Grid GuideLine
            If _markerX > 0 Then
                ' The crosshair is drawn only once a marker has been placed (_markerX > 0).
                gfx.DrawLine(_axisPen, 0, _markerY2, picAscan.Width, _markerY2)
                gfx.DrawLine(_axisPen, _markerX, 0, _markerX, picAscan.Height)
            End If

            If _selectedIndex > 0 Then
                ' Converts a sample index to pixels by index*width/_sampleCount; index 50 with
                ' width 500 and 101 samples gives about 247.5.
                _cursor1Position = (_selectedIndex * picAscan.Width) / _sampleCount
                gfx.DrawLine(_cursorPen2, _cursor1Position, 0, _cursor1Position, picAscan.Height)   'gate
            End If
            If _cursor2Index > 0 Then
                _cursor2Position = (_cursor2Index * picAscan.Width) / _sampleCount
                gfx.DrawLine(_cursorPen2, _cursor2Position, 0, _cursor2Position, picAscan.Height)   'gate
            End If

            gfx = Nothing

        Else

            ' The dashed DashDotDot guide follows the mouse row recorded from the waterfall.
            If App.Globals.Flag30 Then
                ' Grid GuideLine
                gfx.DrawLine(pen2, 1, App.Globals.WaterfallMouseY, _ascanWidth, App.Globals.WaterfallMouseY)
            End If

            If _displayMode = 2 Then Exit Sub

            intRow = 0

            ' In this zoom setting the trace runs down the panel: rows MinIndex+1..MaxIndex step
            ' in y and the level sets x, with level 127 at the centre of the width.
            If lblZoom.Text = App.StringTable.DecodeString(12172) Then

                _halfHeight = _ascanWidth / 2
                ' With height 400, MinIndex 0 and MaxIndex 101, the rows are 400/100 = 4 px apart.
                _offsetLatitude = _ascanHeight / (MaxIndex - MinIndex - 1)
                _longitudeDegrees = _halfHeight / 127

                _curvePoints2.Clear()
                If App.Globals.ByteCode03 = 1 Then

                    For lngX = MinIndex + 1 To MaxIndex
                        ' Each record takes _sampleCount+4 slots in _channelValues; with
                        ' _ascanDirty 10, lngStartL 4 and _sampleCount 96 the record starts at
                        ' 6*100 = 600, and lngX is added to that.
                        lngI = Fix(_ascanDirty - lngStartL) * (_sampleCount + 4) + lngX
                        lngLevel = CLng((_channelValues(lngI) + _amplitudeScale) / _amplitudeScale * 127)

                        x = CInt(lngLevel * _longitudeDegrees)
                        ' The cap limits only the colour lookup, because x was already computed
                        ' from the uncapped level.
                        If lngLevel > 255 Then lngLevel = 255
                        y = CInt(_offsetLatitude * intRow)

                        intRow += 1

                        App.Globals.Color04 = Color.FromArgb(_bufferA(lngLevel), _bufferB(lngLevel), _blueValues(lngLevel))
                        penTrace = New Pen(App.Globals.Color04, 1)
                        ' x0 and y0 were never moved in this branch, so the first segment starts
                        ' at (0, 0).
                        gfx.DrawLine(penTrace, x, y, x0, y0)
                        x0 = x
                        y0 = y

                    Next

                Else
                    penTrace = New Pen(App.Globals.Color03, 1)

                    _curvePoints2.Clear()

                    For lngX = MinIndex + 1 To MaxIndex
                        lngI = Fix(_ascanDirty - lngStartL) * (_sampleCount + 4) + lngX
                        lngLevel = CLng((_channelValues(lngI) + _amplitudeScale) / _amplitudeScale * 127)
                        _pointCounter += 1
                        x = CInt(lngLevel * _longitudeDegrees)
                        If lngLevel > 255 Then lngLevel = 255
                        y = CInt(_offsetLatitude * intRow)
                        intRow = intRow + 1
                        _curvePoints2.Add(New Point(x, y))

                    Next
                    ' The collected points are joined by one cardinal spline with _curveTension
                    ' instead of separate line segments.
                    gfx.DrawCurve(penTrace, _curvePoints2.ToArray(), _curveTension)

                End If

            End If


            ' In this zoom setting, x is the signed sample around the centre of the width, and
            ' rows _ruleIndexA.._endIndex run down the panel.
            If lblZoom.Text = App.StringTable.DecodeString(9950) Then

                Dim CLR As Short = 0
                _halfHeight = _ascanWidth / 2
                ' With height 400, _ruleIndexA 1 and _endIndex 201, each row is 2 px.
                _offsetLatitude = _ascanHeight / (_endIndex - _ruleIndexA)
                _longitudeDegrees = _halfHeight / _amplitudeScale

                _curvePoints2.Clear()
                If App.Globals.ByteCode03 = 1 Then

                    intRow = 0
                    For lngX = _ruleIndexA To _endIndex
                        ' The extra -1 makes lngX = _ruleIndexA read one slot earlier than the
                        ' other zoom branch does for the same lngX.
                        lngI = Fix(_ascanDirty - lngStartL) * (_sampleCount + 4) + lngX - 1

                        ' This clamps the stored sample to ±AmplitudeMax in place, so later draws and
                        ' other readers of _channelValues see the clipped value.
                        If _channelValues(lngI) > App.Globals.AmplitudeMax Then
                            _channelValues(lngI) = App.Globals.AmplitudeMax
                        End If
                        If _channelValues(lngI) < -App.Globals.AmplitudeMax Then
                            _channelValues(lngI) = -App.Globals.AmplitudeMax
                        End If

                        lngLevel = CLng((_channelValues(lngI) + _amplitudeScale) / _amplitudeScale * 127)

                        ' With width 400 and _amplitudeScale 100, a value of -50 gives -50*2+200 =
                        ' 100, a value of 0 the centre at 200, and +100 the right edge.
                        x = CInt(_channelValues(lngI) * _longitudeDegrees + _halfHeight)

                        If lngLevel > 255 Then lngLevel = 255
                        y = CInt(_offsetLatitude * intRow)
                        intRow = intRow + 1

                        App.Globals.Color04 = Color.FromArgb(_bufferA(lngLevel), _bufferB(lngLevel), _blueValues(lngLevel))
                        penTrace = New Pen(App.Globals.Color04, 1)
                        gfx.DrawLine(penTrace, x, y, x0, y0)
                        x0 = x
                        y0 = y

                    Next
                Else

                    For lngX = _ruleIndexA To _endIndex
                        lngI = Fix(_ascanDirty - lngStartL) * (_sampleCount + 4) + lngX - 1

                        If _channelValues(lngI) > App.Globals.AmplitudeMax Then
                            _channelValues(lngI) = App.Globals.AmplitudeMax
                        End If
                        If _channelValues(lngI) < -App.Globals.AmplitudeMax Then
                            _channelValues(lngI) = -App.Globals.AmplitudeMax
                        End If

                        x = CInt(_channelValues(lngI) * _longitudeDegrees + _halfHeight)
                        ' CLR is a Short row counter, so this branch counts rows separately from
                        ' intRow.
                        y = CInt(_offsetLatitude * CLR)

                        _curvePoints2.Add(New Point(x, y))

                        CLR = CLR + 1
                    Next
                    ' penTrace is whatever it was set to last; when no per-level pen was created
                    ' earlier it is the width-1 Color03 pen.
                    gfx.DrawCurve(penTrace, _curvePoints2.ToArray(), _curveTension)

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Outside mode 2, the vertical-trace scale is reset from the new size and the panel is
    ''' repainted; the zoom branches of the paint recompute _offsetLatitude from their own row range
    ''' anyway.
    ''' </summary>
    Private Sub OnAscanResize(ByVal sender As Object, ByVal e As EventArgs) Handles picAscan.Resize

        If _displayMode <> 2 Then
            'Ascan Coordinates
            _ascanWidth = picAscan.Width
            _ascanHeight = picAscan.Height

            _halfHeight = _ascanWidth / 2
            _longitudeDegrees = _halfHeight / _amplitudeScale

            ' The vertical scale spreads SampleCount rows over the panel height.
            _offsetLatitude = _ascanHeight / App.Globals.SampleCount

            picAscan.Invalidate()
            picPalette.Width = picAscan.Width
            ' The horizontal palette strip follows the panel width and sits 5 px below it.
            picPalette.Top = picAscan.Top + picAscan.Height + 5
        End If

        If _displayMode = 2 Then

            ' In mode 2 the vertical palette sits 5 px right of the panel with the same height,
            ' and is shown only when segments are coloured by level.
            picPalVert.Top = picAscan.Top
            picPalVert.Left = picAscan.Left + picAscan.Width + 5
            picPalVert.Width = 24
            picPalVert.Height = picAscan.Height

            If App.Globals.ByteCode03 = 1 Then
                picPalVert.Visible = True
            Else
                picPalVert.Visible = False
            End If


            Me.picPalette.Visible = False

            HSTrace.Left = picAscan.Left
            HSTrace.Width = picAscan.Width
            ' HSTrace is kept 10 px above the bottom of Panel2.
            HSTrace.Top = SplitContainer1.Panel2.Height - HSTrace.Height - 10

            If labCur1.Visible Then
                _cursor1Position = (_selectedIndex * picAscan.Width) / _sampleCount
                labCur1.Top = picAscan.Top
                labCur1.Left = _cursor1Position + picAscan.Left

                ' When the label would run past the right edge it is moved to the left of the
                ' cursor line; a cursor at 480 px with a 60 px label goes to left edge + 420.
                If (labCur1.Left + labCur1.Width) > (picAscan.Left + picAscan.Width) Then
                    labCur1.Left = picAscan.Left + _cursor1Position - labCur1.Width
                End If

            End If


            If labCur2.Visible Then
                _cursor2Position = (_cursor2Index * picAscan.Width) / _sampleCount
                labCur2.Left = _cursor2Position + picAscan.Left
            End If

            ' labCur2 is placed even when hidden, using the last computed _cursor2Position.
            labCur2.Left = _cursor2Position + picAscan.Left
            labCur2.Top = picAscan.Top

            If (labCur2.Left + labCur2.Width) > (picAscan.Left + picAscan.Width) Then
                labCur2.Left = picAscan.Left + _cursor2Position - labCur2.Width
            End If

            ' When labCur2 would overlap labCur1 horizontally, it is moved down to sit 2 px below
            ' labCur1.
            If labCur2.Left < (labCur1.Left + labCur1.Width) Then
                labCur2.Top = labCur1.Top + labCur1.Height + 2
            End If


        End If

    End Sub

#End Region

#Region "HScrollBar"

    Private Sub UpdateScrollPosition()

        ' Moves forward by a quarter window and stops at the maximum; _windowSize 400, Value 1000
        ' and Maximum 1050 give 1100, which is clamped to 1050.
        App.Globals.Long17 = CLng(_windowSize / 4 + HorizontalScroll.Value)
        If App.Globals.Long17 > HorizontalScroll.Maximum Then App.Globals.Long17 = HorizontalScroll.Maximum
        HorizontalScroll.Value = CInt(App.Globals.Long17)
        _scrollMaximum = HorizontalScroll.Maximum
        HS_Change()

        If App.RuntimeOptions.Dirty Then
            ' The Anchor value -100 is set only for the layer label matching string 9950, and only
            ' while Dirty is set.
            If LayerLabel.Text = App.StringTable.DecodeString(9950) Then
                App.RuntimeOptions.Anchor = -100
                picWattefall.Refresh()
            End If
        End If

    End Sub

    Public Sub HS_Change()

        _tempFilePath = lblTempF.Text
        Dim LSZ As Long = _sampleCount * App.Globals.Long15
        ' The upper bound is LSZ, so the array has LSZ+1 elements; _sampleCount 100 and Long15 50
        ' give 5001.
        App.Globals.Factors03 = New Single(CInt(LSZ)) {}
        LSZ = 0
        CreatBscan_Array()

        picWattefall.Refresh()
        ' Assigning 0 puts the text "0" in the label through implicit conversion.
        Me.lblPlayBack.Text() = 0
        ' Reaching the end of the scroll range ends the file and sets PlaybackStopRequested.
        If HorizontalScroll.Value = HorizontalScroll.Maximum Then
            EndFile()
            App.Globals.PlaybackStopRequested = True
        End If

        If App.RuntimeOptions.Closed Then picLayers.Refresh()

    End Sub

    Private Sub HorizontalScroll_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalScroll.EnabledChanged

    End Sub

    Private Sub ResetCursorToDefault(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalScroll.GotFocus
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SetArrowCursorOnEnter(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalScroll.MouseEnter
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub SetArrowCursorOnHover(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalScroll.MouseHover
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Unlike HS_Change, this sets Long17 to a full window past the scroll value, clears Flag22 and
    ''' the last A/B-scan positions, and sets Anchor to -100 before the rebuild; at the maximum it
    ''' calls EndFile but does not set PlaybackStopRequested.
    ''' </summary>
    Public Sub ScrollJHS()

        App.Globals.Flag22 = False
        _tempFilePath = lblTempF.Text
        Dim LSZ As Long = _sampleCount * App.Globals.Long15
        App.Globals.Long17 = _windowSize + HorizontalScroll.Value
        App.Globals.Factors03 = New Single(CInt(LSZ)) {}
        App.DrawState.LastAScanPosition = 0
        App.DrawState.LastBScanPosition = 0
        CreatBscan_Array()
        App.RuntimeOptions.Anchor = -100
        picWattefall.Refresh()
        Me.lblPlayBack.Text() = 0
        If HorizontalScroll.Value = HorizontalScroll.Maximum Then
            EndFile()
        End If

        If App.RuntimeOptions.Closed Then picLayers.Refresh()

    End Sub


    Private Sub HandleScrollAndRefresh(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles HorizontalScroll.Scroll
        Dim LSZ As Long
        If App.DrawState.LayersActive Then
            ' In layer view mode 7 with no pending changes, the record, font and spacing globals
            ' are set to -1 and the waterfall is repainted before the rebuild below.
            If App.DrawState.ViewMode = 7 Then
                If Not App.Globals.IsDirty Then
                    App.Globals.RecordCount = -1
                    App.Globals.IsPrinting = False
                    App.Globals.FontSize = -1
                    App.Globals.LineSpacing = -1
                    picWattefall.Refresh()
                End If
            End If
        End If
        App.Globals.Flag22 = False
        _tempFilePath = lblTempF.Text
        LSZ = _sampleCount * App.Globals.Long15
        ' The rest follows ScrollJHS, except that no EndFile check is made at the maximum.
        App.Globals.Long17 = _windowSize + HorizontalScroll.Value
        App.Globals.Factors03 = New Single(CInt(LSZ)) {}

        App.DrawState.LastAScanPosition = 0
        App.DrawState.LastBScanPosition = 0

        CreatBscan_Array()
        App.RuntimeOptions.Anchor = -100

        picWattefall.Refresh()

        Me.lblPlayBack.Text() = 0
        If App.RuntimeOptions.Closed Then picLayers.Refresh()

        ' Focus goes back to txtM on the parent form, so the scroll bar does not keep focus after
        ' each scroll.
        My.Forms.MDIParent1.txtM.Focus()

    End Sub

#End Region


End Class
End Namespace
