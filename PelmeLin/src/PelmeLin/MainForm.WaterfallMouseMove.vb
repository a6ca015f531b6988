' Runs on every mouse move over the waterfall picture box. It turns cursor pixels into trace,
' sample, time and depth values in shared state and picks one of several modes to act on. First it
' takes the visible window's start from one of two scrollbars and records the raw cursor. Then, in
' order, it checks these modes: distance calculation, layer editing, shape drawing and hit
' testing, and rubber-band selection. Each mode either sets state and repaints through Refresh, or
' exits early. If nothing exits, the tail computes the trace under the cursor, converts time to
' depth in the chosen unit, and fills the status texts and, in point-info mode, the point-info
' dialog.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Bound to picWattefall's MouseMove; e.X and e.Y are pixel positions inside the picture box,
    ''' and e.Button is whichever button is held during the move.
    ''' </summary>
    Private Sub OnWaterfallMouse(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picWattefall.MouseMove
        Dim FromX As Single, ToX As Single, FromY As Single, ToY As Single
        Dim pointCount As Integer, pointStart As Integer
        Dim depthDisplay As Single
        ' With Resume Next in force, a statement that raises a runtime error is skipped and the
        ' handler carries on, so later steps may see values left from earlier moves.
        On Error Resume Next
        Dim DepOff As Long, FromCountN As Long, ToCountN As Long
        ' DepOff is the first trace index of the visible window. FromCountN is that index scaled
        ' by Long16 / _windowSize; for example, scroll 200, Long16 1000 and window 500 give 400. A
        ' negative scroll gives 1 in normal view but 0 in the _isDrawing view, which uses HS_Wigg
        ' and _gridMargin instead.
        If Not _isDrawing Then

            If HorizontalScroll.Value < 0 Then DepOff = 1 : FromCountN = 1 Else DepOff = HorizontalScroll.Value : FromCountN = CLng(HorizontalScroll.Value * (EncoderState.Long16 / _windowSize))

            ToCountN = DepOff + _windowSize
        Else
            If HS_Wigg.Value < 0 Then DepOff = 0 : FromCountN = 0 Else DepOff = HS_Wigg.Value : FromCountN = CLng(HS_Wigg.Value * (EncoderState.Long16 / _windowSize))

            ToCountN = DepOff + _gridMargin
        End If

        Dim totcount As Long
        Dim zP As Single, min As Short, rightEdge As Integer
        Dim AscanOffSet As Long
        Dim lineY As Single
        Dim rootScopeStartX As Integer, rootScopeStartY As Integer, rootScopeEndX As Integer, rootScopeEndY As Integer
        Dim StartOffset As Long
        ' StartOffset is the trace at the picture's left edge, used below to turn stored trace
        ' positions back into pixels. When there are fewer traces than the window holds, the view
        ' starts at 1. The variable min is reused later as the shape type code.
        If _sampleCount3 < _windowSize Then
            min = CShort(_sampleCount3 - 1)
            StartOffset = 1
        Else
            min = CShort(_windowSize - 1)
            StartOffset = HorizontalScroll.Value
        End If
        ' These are stored before the bounds checks below, so they follow the cursor even when it
        ' has left the picture.
        _ampMin = e.X
        _ampMax = e.Y

        ' The stored cursor X and Y are read again later by the selection rubber band and the time
        ' and depth formulas.
        EncoderState.WaterfallMouseY = CShort(e.Y)
        EncoderState.Factor20 = e.X

        ' A left drag records the drag point and repaints in every mode, before any mode check.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            _dragOffsetX = e.X
            _dragOffsetY = e.Y
            picWattefall.Refresh()
        End If

        ' Accepts X strictly between 0 and PixelScale and Y from 1 up to Height inclusive; several
        ' branches below narrow Y to below Height - 1.
        If e.X <= 0 Then Exit Sub
        If e.X >= PixelScale Then Exit Sub
        If e.Y <= 0 Then Exit Sub
        If e.Y > picWattefall.Height Then Exit Sub

        ' The label's text acts as a mode flag; a match forces a repaint on every move.
        If Me.lblInMarker.Text = StringTable.DecodeString(9950) Then picWattefall.Refresh()

        EncoderState.Text58 = StringTable.DecodeString(11825)
        EncoderState.Flag32 = False
        ' When looped and the surface flag is set, the marker is drawn 12 pixels below the cursor,
        ' and the left ruler is repainted to match.
        If SignalBuffers.IsLooped = True Then
            If Me.lblSurf.Text = StringTable.DecodeString(9950) Then picWattefall.Refresh() : _markerY = EncoderState.WaterfallMouseY + 12 : Ruler_Left.Refresh()
        End If

        ' When IsOpeningFiles is set, nothing below runs, including the readouts.
        If EncoderState.IsOpeningFiles = True Then Exit Sub

        ' Flag30 is set again in the readout tail, so it is true whenever either point is reached.
        EncoderState.Flag30 = True
        If Me.lblInMarker.Text = StringTable.DecodeString(9950) Then
            Me.Cursor = Cursors.Cross
        End If

        ' The label text is compared with the number 1, so the text must convert to a number for
        ' the repaint to happen.
        If Me.lblDoDepth.Text = 1 Then picWattefall.Refresh()

        ' In decibel mode with peaks hidden, log scale is forced off on every move.
        If SignalBuffers.UseDecibels = True Then
            If SignalBuffers.ShowPeaks = False Then SignalBuffers.UseLogScale = False
        End If

        Dim depthValue As Single
        ' Distance-calc mode with a left drag sets its values and exits before the general
        ' readout. For example, with e.X = 100, Long16 = 1000, PixelScale = 500, FromCountN = 400
        ' and _frameWidth = 50, the distance is (200 + 400) / 50 = 12.
        If lblDistCalc.Text = "1" Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                EncoderState.Text40 = Format((Math.Ceiling(e.X * EncoderState.Long16 / PixelScale) + FromCountN) / _frameWidth, StringTable.DecodeString(20970))
                ' Time at the cursor is Y scaled over Height - 2 into _rangeStart.._rangeEnd. For
                ' example, Y = 99 with Height 200 and a range of 0..100 gives 50. The Format round
                ' trip rounds it to the format's precision.
                EncoderState.Factor16 = CDbl(Format(EncoderState.WaterfallMouseY * (_rangeEnd - _rangeStart) / (picWattefall.Height - 2), StringTable.DecodeString(21587))) + _rangeStart
                ' The coefficient is 0.3 / (2 * sqrt(_aspectRatio)); with _aspectRatio 9 it is
                ' 0.05, so a time of 50 gives bdist = 2.5.
                _depthCoefficient = 0.3 / (2 * _aspectRatio ^ 0.5)
                Dim bdist As Single
                bdist = EncoderState.Factor16 * _depthCoefficient

                ' LowCutIndex and StartSample are kept from zero or below before the distance
                ' values are stored.
                If SignalBuffers.LowCutIndex = 0 Then SignalBuffers.LowCutIndex = 1
                If SignalBuffers.StartSample < 1 Then SignalBuffers.StartSample = 2
                _envelopeValue = CSng(EncoderState.Text40)
                _noiseFloor = bdist
                _attackRate = e.X
                _releaseRate = e.Y

                picWattefall.Refresh()
                Exit Sub
            End If
        End If

        ' Layer editing: RuntimeOptions.Ready stretches a selection, Width 2 adds a straight
        ' segment, and Width 1 picks one point. Each needs a left drag, the layer label flag and
        ' no failure.
        If RuntimeOptions.Dirty = True Then
            If e.Button = Windows.Forms.MouseButtons.Left Then
                If Me.LayerLabel.Text = StringTable.DecodeString(9950) Then
                    If RuntimeOptions.Failed = False Then
                        If RuntimeOptions.Ready = True Then
                            _rubberBand.Stretch(CInt(e.X + _selectionX1), CInt(picWattefall.Height + _selectionY1))
                            _selectionX2 = e.X - _cropLeft
                            _cropSpan = picWattefall.Height
                            ' CLng rounds to nearest (half to even) while the picks below use Fix,
                            ' which truncates. With e.X = 3, window 500, PixelScale 600 and DepOff
                            ' 200, this gives CLng(201.5) = 202, but the Fix form gives 201.
                            SignalBuffers.EndSample = CLng(e.X * _windowSize / PixelScale + DepOff - 1)
                            picWattefall.Refresh()
                        ElseIf RuntimeOptions.Width = 2 Then
                            ' A straight layer segment from the last point to the cursor's trace
                            ' and sample.
                            _channelHead = CInt(e.Y * (MaxIndex - MinIndex) / picWattefall.Height)
                            SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _windowSize / PixelScale) + DepOff - 1)
                            CallEditLAyer()
                        ElseIf RuntimeOptions.Width = 1 Then
                            ' Y is mapped onto the MinIndex..MaxIndex span as an offset from
                            ' MinIndex. For example, Y = 100 with span 512 and Height 400 gives
                            ' 128.
                            _channelSpare = CInt(e.Y * (MaxIndex - MinIndex) / picWattefall.Height)
                            _channelHead = _channelSpare
                            SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _windowSize / PixelScale) + DepOff - 1)
                            _ascanDirty = SignalBuffers.ElapsedSamples

                            ' Cursor is incremented before ReDim Preserve, so the array grows by
                            ' one slot, earlier marks are kept, and the new trace lands in the
                            ' last slot.
                            RuntimeOptions.Cursor = RuntimeOptions.Cursor + 1
                            ReDim Preserve RuntimeOptions.Marks(CInt(RuntimeOptions.Cursor))
                            RuntimeOptions.Marks(CInt(RuntimeOptions.Cursor)) = SignalBuffers.ElapsedSamples
                            Dim smplcnt As Short
                            smplcnt = CShort(_sampleCount + 4)
                            ' The array's size sets how many values FileGet reads from
                            ' _fileReadOffset, so it holds one record (_sampleCount + 4 values).
                            ReDim _sweepValues(smplcnt - 1)
                            Dim wFile As Integer
                            wFile = FreeFile()

                            ' Each trace record is counted as (_sampleCount + 4) * 4 bytes, and
                            ' FileGet positions start at 1. For example, trace 10 with 512 samples
                            ' starts at 10 * 516 * 4 + 1 = 20641.
                            _fileReadOffset = SignalBuffers.ElapsedSamples * ((_sampleCount + 4) * 4) + 1

                            ' FreeFile returns an unused file number. The file is opened, read and
                            ' closed within this one move, so no handle stays open between events.
                            FileOpen(wFile, _tempFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                            FileGet(wFile, _sweepValues, _fileReadOffset, False, False)
                            FileClose(wFile)
                            ' smplcnt now holds the absolute sample index. Matrix stores that
                            ' index and Grid stores the amplitude read at that index from the
                            ' record. Both are written at row RuntimeOptions.Height and column
                            ' trace.
                            smplcnt = CShort(_channelSpare + MinIndex)
                            RuntimeOptions.Matrix(CInt(RuntimeOptions.Height), CInt(SignalBuffers.ElapsedSamples)) = _channelSpare + MinIndex

                            RuntimeOptions.Grid(CInt(RuntimeOptions.Height), CInt(SignalBuffers.ElapsedSamples)) = CLng(_sweepValues(smplcnt))

                            AscanOffSet = SignalBuffers.ElapsedSamples
                            picWattefall.Refresh()
                        End If
                    End If
                    ' With the layer label flag set and drawing mode off, the handler returns
                    ' here, so the depth readouts below are not updated.
                    If DrawState.IsDrawingMode = False Then Exit Sub
                End If
            End If
        End If

        If DrawState.IsDrawingMode = True Then
            If _sampleCount3 < _windowSize Then
                min = CShort(_sampleCount3 - 1)
                StartOffset = 1
            Else
                min = CShort(_windowSize - 1)
                StartOffset = HorizontalScroll.Value
            End If
            ' The mouse-down flag splits this branch. A left drag moves or draws a shape. Any
            ' other button state runs the hover hit test that picks which shape a later drag will
            ' move.
            If DrawState.MouseIsDown = True Then
                Dim i As Integer
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If DrawState.DrawMode = 7 Then
                        ' FontSize holds the id of the shape picked by the hover test, or -1 after
                        ' a reset. The move applies only while the loaded record's id
                        ' (FieldNames(10)) matches it.
                        If Globals.FontSize = CDbl(Globals.FieldNames(10)) Then
                            ' Setting IsPrinting skips the new-shape block further down, so a move
                            ' does not also start drawing a new shape.
                            Globals.IsPrinting = True
                            Globals.IsPrinting = True
                            Dim noLoop As Integer
                            noLoop = UBound(Globals.FieldNames, 1)
                            ' The delta is measured from the drag start point. IsDirty is set only
                            ' once the shape has moved 2 or more pixels on either axis.
                            DrawState.DeltaX = CInt(e.X - DrawState.StartX) : DrawState.DeltaY = CInt(e.Y - DrawState.StartY)

                            If Math.Abs(DrawState.DeltaX) >= 2 Or Math.Abs(DrawState.DeltaY) >= 2 Then
                                Globals.IsDirty = True
                            End If

                            ' PageIndex holds the type code of the picked shape. Global Width and
                            ' Height serve as the shape's start and end X, and MarginLeft and
                            ' MarginTop as its start and end Y, each shifted by the drag.
                            If Globals.PageIndex <> 2 Then
                                FromX = CSng(Globals.Width + DrawState.DeltaX)
                                ToX = CSng(Globals.Height + DrawState.DeltaX)
                                FromY = CSng(Globals.MarginLeft + DrawState.DeltaY)
                                ToY = CSng(Globals.MarginTop + DrawState.DeltaY)
                            End If

                            If Globals.PageIndex = 8 Or Globals.PageIndex = 3 Then
                                ' Pixels are turned back into a trace as Round(px * Long15 /
                                ' PixelScale) + DepOff; px 250 with Long15 500 and PixelScale 500
                                ' gives DepOff + 250. Y becomes Fix(y * span) / Height, which can
                                ' be fractional because Fix comes before the division.
                                Globals.FieldNames(6) = CStr(Math.Round(FromX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(8) = CStr(Math.Round(ToX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(7) = CStr(Fix(FromY * (MaxIndex - MinIndex)) / picWattefall.Height)
                                Globals.FieldNames(9) = CStr(Fix(ToY * (MaxIndex - MinIndex)) / picWattefall.Height)
                            End If

                            If Globals.PageIndex = 1 Or Globals.PageIndex = 10 Then
                                Globals.FieldNames(6) = CStr(Math.Round(FromX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(8) = CStr(Math.Round(ToX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(7) = CStr(Fix(FromY * (MaxIndex - MinIndex)) / picWattefall.Height)
                                Globals.FieldNames(9) = CStr(Fix(ToY * (MaxIndex - MinIndex)) / picWattefall.Height)
                            End If

                            ' For a polyline, FieldNames(6) is the point count, and X,Y pairs
                            ' start at index 11. The loop runs count - 1 times. It reads original
                            ' positions from ColumnValues, the copy made during hover, so repeated
                            ' moves offset from the unmoved shape instead of adding up.
                            If Globals.PageIndex = 2 Then
                                Dim pointX As Single, pointY As Single
                                Dim last As Integer
                                i = 11
                                For last = 0 To CInt(CDbl(Globals.FieldNames(6)) - 2)
                                    ' Stored trace to pixel: (trace - StartOffset) * Width /
                                    ' _windowSize; trace 450 with StartOffset 200, Width 500 and
                                    ' window 500 gives 250.
                                    pointX = (CDbl(Globals.ColumnValues(i)) - StartOffset) * picWattefall.Width / _windowSize
                                    FromX = pointX + DrawState.DeltaX
                                    Globals.FieldNames(i) = CStr(Math.Round(FromX * EncoderState.Long15 / PixelScale) + DepOff)

                                    i = i + 1
                                    pointY = CDbl(Globals.ColumnValues(i)) * picWattefall.Height / (MaxIndex - MinIndex)
                                    FromY = pointY + DrawState.DeltaY
                                    Globals.FieldNames(i) = CStr(Fix(FromY * (MaxIndex - MinIndex)) / picWattefall.Height)
                                    i = i + 1
                                Next last
                            End If

                            If Globals.PageIndex = 5 Or Globals.PageIndex = 11 Then
                                Globals.FieldNames(6) = CStr(Math.Round(FromX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(8) = CStr(Math.Round(ToX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(7) = CStr(Fix(FromY * (MaxIndex - MinIndex)) / picWattefall.Height)
                                Globals.FieldNames(9) = CStr(Fix(ToY * (MaxIndex - MinIndex)) / picWattefall.Height)
                            End If

                            ' Type 4 keeps its left X in field 7, right X in field 15 and top Y in
                            ' field 8, unlike the 6 to 9 layout of the other types.
                            If Globals.PageIndex = 4 Then
                                Globals.FieldNames(7) = CStr(Math.Round(FromX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(15) = CStr(Math.Round(ToX * EncoderState.Long15 / PixelScale) + DepOff)
                                Globals.FieldNames(8) = CStr(Fix(FromY * (MaxIndex - MinIndex)) / picWattefall.Height)
                                DrawState.MouseIsDown = True
                                picWattefall.Refresh()
                                ' This jumps past the second MouseIsDown/Refresh pair so the shape
                                ' is redrawn only once.
                                GoTo multiline
                            End If

                            DrawState.MouseIsDown = True
                            picWattefall.Refresh()
                        End If
multiline:
                    End If

                    ' Drawing a new shape: the cursor end is converted to a trace position and
                    ' amplitude. HeightDelta measures from OriginY.
                    If Globals.IsPrinting = False Then
                        DrawState.IsDrawingShape = True
                        DrawState.CursorX = e.X
                        DrawState.CursorY = e.Y
                        _rightOffset = e.X
                        _bottomOffset = e.Y
                        DrawState.EndPosition = CLng(Math.Round(DrawState.CursorX * EncoderState.Long15 / PixelScale) + DepOff)
                        DrawState.EndAmplitude = DrawState.CursorY * (MaxIndex - MinIndex) / picWattefall.Height
                        DrawState.HeightDelta = CInt(DrawState.CursorY - DrawState.OriginY)

                        ' For these rectangle and line types, the end position and amplitude are
                        ' published as header labels 8 and 9.
                        If DrawState.DrawMode = 1 Or DrawState.DrawMode = 10 Or DrawState.DrawMode = 3 Or DrawState.DrawMode = 5 Or DrawState.DrawMode = 11 Or DrawState.DrawMode = 8 Then

                            Globals.HeaderLabels(8) = CStr(DrawState.EndPosition)
                            Globals.HeaderLabels(9) = CStr(DrawState.EndAmplitude)
                        End If

                        ' A freehand curve gets one point per move event, and LineNumber tracks
                        ' the point count.
                        If DrawState.DrawMode = 2 Then
                            _curvePoints.Add(New Point(e.X, e.Y))
                            Globals.LineNumber = _curvePoints.Count
                        End If

                        ' The 20 ms sleep runs on the UI thread and limits how often the drawing
                        ' repaints while dragging.
                        System.Threading.Thread.Sleep(20)
                        picWattefall.Refresh()
                    End If
                Else
                    ' Hover hit test: resets the selection (FontSize -1, default cursor), then
                    ' walks the ReadStatus stored shapes in Globals.Grid. It loads each record's
                    ' columns into FieldNames until the terminator string. The first record the
                    ' cursor hits is selected, and FieldNames is left holding it.
                    If DrawState.DrawMode = 7 Then
                        Me.Cursor = Cursors.Default
                        totcount = 0 : ReDim Globals.FieldNames(0)
                        totcount = 0
                        Globals.FontSize = -1
                        ReDim Globals.FieldNames(Globals.ColumnCount)
                        Dim ClsLeft As Single, ClsTop As Single
                        Dim col As Integer
                        Dim J As Integer = -1
                        For totcount = 0 To Globals.ReadStatus - 1
                            If CDbl(Globals.Grid(totcount, 0)) = 2 Then
                                ' pointCount is doubled from the record's point count and marks
                                ' where the X,Y pair scan below stops.
                                pointCount = CInt(CDbl(Globals.Grid(totcount, 6)) * 2)
                            End If

                            For col = 0 To Globals.ColumnCount
                                Globals.FieldNames(col) = Globals.Grid(totcount, col)
                                J = col
                                If Globals.Grid(totcount, col) = StringTable.DecodeString(22142) Then
                                    Exit For
                                End If
                            Next col
                            zP = CSng(Globals.FieldNames(0))
                            min = CShort(Globals.FieldNames(0))
                            ' min now holds the record's type code, read from column 0.
                            Globals.PageIndex = min
                            If min = 2 Then

                                ReDim Globals.ColumnValues(Globals.ColumnCount)
                                ' Array.Copy copies the first ColumnCount entries; this copy is
                                ' what the move code reads as a polyline's original points.
                                Array.Copy(Globals.FieldNames, Globals.ColumnValues, Globals.ColumnCount)
                            End If

                            If min = 1 Or min = 10 Or min = 11 Or min = 5 Then
                                ' Bounding box in pixels. For example, fields 6 = 250 and 8 = 300
                                ' with StartOffset 200, PixelScale 500 and window 500 give left 50
                                ' and width 50, so X 50..100 hits. Field 6 is taken as the left
                                ' edge and field 7 as the top.
                                _pixelDensity = CSng(Math.Abs((CDbl(Globals.FieldNames(8)) - CDbl(Globals.FieldNames(6))) * PixelScale / _windowSize))
                                _rulerOffset = CSng(Math.Abs((CDbl(Globals.FieldNames(9)) - CDbl(Globals.FieldNames(7))) * picWattefall.Height / (MaxIndex - MinIndex)))
                                ClsLeft = CSng((CDbl(Globals.FieldNames(6)) - StartOffset) * PixelScale / _windowSize)
                                ClsTop = CSng(CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex))

                                If (e.X >= ClsLeft And e.X <= (ClsLeft + _pixelDensity)) Then
                                    If ((e.Y <= (ClsTop + _rulerOffset)) And (e.Y >= ClsTop)) Then
                                        Me.Cursor = Cursors.Hand
                                        ' A hit selects the shape: it records the id in FontSize
                                        ' and the record index in RecordCount, and shows the hand
                                        ' cursor for a later drag.
                                        Globals.FontSize = CShort(Globals.FieldNames(10))
                                        Globals.RecordCount = CInt(totcount)
                                        Globals.PageIndex = min
                                        Exit For
                                    End If
                                End If
                            End If
                            If min = 2 Then

                                ' A polyline point hits when it lies within ±20 traces and ±20
                                ' sample units of the cursor. A hit jumps out of both loops
                                ' through next_shape.
                                SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _windowSize / PixelScale) + DepOff - 1)
                                DrawState.EndAmplitude = CSng(Fix(e.Y * (MaxIndex - MinIndex) / picWattefall.Height))
                                Me.Cursor = Cursors.Default
                                i = 11
                                pointStart = 11
                                For i = pointStart To pointCount - 1
                                    If (CDbl(Globals.FieldNames(i)) >= SignalBuffers.ElapsedSamples - 20) And (CDbl(Globals.FieldNames(i)) <= (SignalBuffers.ElapsedSamples + 20)) Then
                                        i = i + 1
                                        If (CDbl(Globals.FieldNames(i)) >= DrawState.EndAmplitude - 20 And CDbl(Globals.FieldNames(i)) <= DrawState.EndAmplitude + 20) Then
                                            Me.Cursor = Cursors.Hand
                                            Globals.FontSize = CShort(Globals.FieldNames(10))
                                            Globals.PageIndex = min
                                            Globals.RecordCount = CInt(totcount)
                                            i = i + 1
                                            GoTo next_shape
                                        End If
                                    End If
                                Next i
                            End If

                            If min = 8 Or min = 3 Then

                                ' A line segment's endpoints become pixels, offset by 5 px. If the
                                ' start is not left of the end, the endpoints are swapped so start
                                ' X is the smaller.
                                rootScopeStartX = CInt(Fix((CDbl(Globals.FieldNames(6)) - StartOffset) * PixelScale / _windowSize) - 5)
                                rootScopeStartY = CInt(Fix(CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex)) - 5)
                                rootScopeEndX = CInt(Fix((CDbl(Globals.FieldNames(8)) - StartOffset) * PixelScale / _windowSize) + 5)
                                rootScopeEndY = CInt(Fix(CDbl(Globals.FieldNames(9)) * picWattefall.Height / (MaxIndex - MinIndex)) + 5)

                                If Not rootScopeStartX < rootScopeEndX Then
                                    rootScopeEndX = CInt(Fix((CDbl(Globals.FieldNames(6)) - StartOffset) * PixelScale / _windowSize) - 5)
                                    rootScopeEndY = CInt(Fix(CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex)) - 5)
                                    rootScopeStartX = CInt(Fix((CDbl(Globals.FieldNames(8)) - StartOffset) * PixelScale / _windowSize) + 5)
                                    rootScopeStartY = CInt(Fix(CDbl(Globals.FieldNames(9)) * picWattefall.Height / (MaxIndex - MinIndex)) + 5)
                                End If

                                Dim slope1 As Single
                                ' Despite the names, slope1 receives the line's Y intercept and
                                ' yinter its slope. For example, (10,20) and (110,70) give
                                ' intercept 15 and slope 0.5, so at X 60 the line is at Y 45.
                                slope1 = CSng((rootScopeStartX * rootScopeEndY - rootScopeEndX * rootScopeStartY) / (rootScopeStartX - rootScopeEndX))
                                Dim yinter As Single
                                yinter = (rootScopeStartY - slope1) / rootScopeStartX
                                lineY = yinter * e.X + slope1

                                ' A hit needs the cursor inside the X span and within 10 px above
                                ' or below the line. A miss inside the span resets the cursor and
                                ' sets _sampleCount2 to -1.
                                If e.X >= rootScopeStartX And e.X <= rootScopeEndX Then
                                    If e.Y >= lineY - 10 And e.Y <= lineY + 10 Then
                                        Me.Cursor = Cursors.Hand

                                        Globals.PageIndex = min
                                        Globals.FontSize = CShort(Globals.FieldNames(10))
                                        Globals.RecordCount = CInt(totcount)
                                        Exit For
                                    Else
                                        Me.Cursor = Cursors.Default : _sampleCount2 = (-1)
                                    End If
                                End If

                                ' Near-vertical segments, 10 px wide or less, get 10 px of extra
                                ' horizontal room, so they can still be picked.
                                If Math.Abs(rootScopeStartX - rootScopeEndX) <= 10 Then
                                    If e.X >= (rootScopeStartX - 10) And e.X <= (rootScopeEndX + 10) Then
                                        If e.Y >= lineY - 10 And e.Y <= lineY + 10 Then
                                            Me.Cursor = Cursors.Hand

                                            Globals.PageIndex = min
                                            Globals.FontSize = CShort(Globals.FieldNames(10))
                                            Globals.RecordCount = CInt(totcount)
                                            Exit For
                                        Else
                                            Me.Cursor = Cursors.Default : _sampleCount2 = (-1)
                                        End If
                                    End If
                                End If
                            End If

                            If min = 4 Then
                                Dim angleHS As Integer
                                angleHS = CInt(Globals.FieldNames(6))

                                ' Type 4 is hit inside a box from field 7 (less 5 px) to field 15
                                ' across, and from field 8 down by twice field 6.
                                rootScopeStartX = CInt(Fix((CDbl(Globals.FieldNames(7)) - StartOffset) * PixelScale / _windowSize) - 5)
                                rightEdge = CInt(Fix((CDbl(Globals.FieldNames(15)) - StartOffset) * PixelScale / _windowSize))
                                rootScopeStartY = CInt(Fix(CDbl(Globals.FieldNames(8)) * picWattefall.Height / (MaxIndex - MinIndex)))
                                If e.X >= rootScopeStartX And e.X <= rightEdge Then
                                    If e.Y >= rootScopeStartY And e.Y <= (rootScopeStartY + angleHS * 2) Then
                                        Me.Cursor = Cursors.Hand

                                        Globals.PageIndex = min
                                        Globals.FontSize = CShort(Globals.FieldNames(10))
                                        Globals.RecordCount = CInt(totcount)
                                        Exit For
                                    End If
                                End If

                            End If
                        Next totcount

' The polyline hit jumps here, skipping any remaining records.
next_shape:
                    End If
                End If
            End If
        Else
            ' Normalized selection uses the stored cursor plus the _selectionX1 and _selectionY1
            ' offsets for the band. It maps Y to a cut index using _fontSizeIndex as the divisor.
            ' EndSample is capped at _sampleCount3.
            If SignalBuffers.IsNormalized = True Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    _rubberBand.Stretch(CInt(EncoderState.Factor20 + _selectionX1), CInt(EncoderState.WaterfallMouseY + _selectionY1))
                    _selectionX2 = EncoderState.Factor20 - _cropLeft
                    _cropSpan = EncoderState.WaterfallMouseY - _cropTop
                    SignalBuffers.EndSample = CLng(e.X * _windowSize / PixelScale + DepOff)
                    SignalBuffers.HighCutIndex = CShort(e.Y * (MaxIndex - MinIndex) / _fontSizeIndex)
                    ' A cut index past the recorded sample count is replaced by SampleCount.
                    If SignalBuffers.HighCutIndex > _sampleCount Then
                        SignalBuffers.HighCutIndex = CShort(EncoderState.SampleCount)
                    End If
                    If SignalBuffers.EndSample > _sampleCount3 Then
                        SignalBuffers.EndSample = _sampleCount3
                    End If
                    picWattefall.Refresh()
                    ' When the A-scan panel is shown, it is told which trace to redraw before it
                    ' is repainted.
                    If _ascanVisible = True Then
                        _ascanDirty = SignalBuffers.ElapsedSamples
                        picAscan.Refresh()
                    End If
                    Exit Sub
                End If
            End If

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Horizontal crop stretches the band across the full width down to the cursor. It
                ' rejects the bottom pixel row and, when Long16 exceeds _sampleCount3, traces at
                ' or past _sampleCount3 - 1.
                If _horizontalCrop = True Then
                    If e.X <= 0 Then Exit Sub
                    If e.X >= PixelScale Then Exit Sub
                    If e.Y <= 0 Then Exit Sub
                    If e.Y >= picWattefall.Height - 1 Then Exit Sub
                    If Not _isDrawing Then
                        SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _windowSize / PixelScale) + DepOff - 1)
                        _ascanDirty = SignalBuffers.ElapsedSamples
                    Else
                        ' This form has no Fix, so CLng rounds instead of truncating.
                        SignalBuffers.ElapsedSamples = CLng(e.X * _gridMargin / PixelScale + DepOff - 1)
                    End If
                    If EncoderState.Long16 > _sampleCount3 Then
                        If Not SignalBuffers.ElapsedSamples < (_sampleCount3 - 1) Then Exit Sub
                    End If
                    _rubberBand.Stretch(picWattefall.Width + picWattefall.Left, CInt(e.Y + _selectionY1))
                    _selectionX2 = picWattefall.Width - 2
                    _cropSpan = e.Y - _cropTop
                    ' This time value divides by Height, not the Height - 2 used elsewhere. For
                    ' example, Y 200 with Height 400 and a range of 0..80 gives 40.
                    EncoderState.Factor22 = EncoderState.WaterfallMouseY * (_rangeEnd - _rangeStart) / picWattefall.Height + _rangeStart
                    ' The depth marker is capped at TimeRangeNs.
                    If EncoderState.Factor22 > EncoderState.TimeRangeNs Then EncoderState.Factor22 = EncoderState.TimeRangeNs
                    picWattefall.Refresh()
                    Exit Sub
                End If

                ' The smoothed and crop modes stretch the band to the cursor's X at full picture
                ' height, with the same edge and trace limits as the horizontal crop.
                If SignalBuffers.IsSmoothed = True Then
                    If e.X <= 0 Then Exit Sub
                    If e.X >= PixelScale Then Exit Sub
                    If e.Y <= 0 Then Exit Sub
                    If e.Y >= picWattefall.Height - 1 Then Exit Sub
                    If Not _isDrawing Then
                        SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _windowSize / PixelScale) + DepOff - 1)
                        _ascanDirty = SignalBuffers.ElapsedSamples
                    Else
                        SignalBuffers.ElapsedSamples = CLng(e.X * _gridMargin / PixelScale + DepOff - 1)
                    End If
                    If EncoderState.Long16 > _sampleCount3 Then
                        If Not SignalBuffers.ElapsedSamples < (_sampleCount3 - 1) Then Exit Sub
                    End If
                    _rubberBand.Stretch(CInt(e.X + _selectionX1), CInt(picWattefall.Height + _selectionY1))
                    _selectionX2 = e.X - _cropLeft
                    _cropSpan = picWattefall.Height
                    ' The selection end trace is rounded (CLng); the ElapsedSamples pick above is
                    ' truncated.
                    SignalBuffers.EndSample = CLng(e.X * _windowSize / PixelScale + DepOff - 1)
                    picWattefall.Refresh()
                    Exit Sub
                End If

                If _cropEnabled And EncoderState.Short75 = 1 Then
                    If e.X <= 0 Then Exit Sub
                    If e.X >= PixelScale Then Exit Sub
                    If e.Y <= 0 Then Exit Sub
                    If e.Y >= picWattefall.Height - 1 Then Exit Sub
                    If Not _isDrawing Then
                        SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _windowSize / PixelScale) + DepOff - 1)
                        _ascanDirty = SignalBuffers.ElapsedSamples
                    Else
                        SignalBuffers.ElapsedSamples = CLng(e.X * _gridMargin / PixelScale + DepOff - 1)
                    End If
                    If EncoderState.Long16 > _sampleCount3 Then
                        If Not SignalBuffers.ElapsedSamples < (_sampleCount3 - 1) Then Exit Sub
                    End If
                    _rubberBand.Stretch(CInt(e.X + _selectionX1), CInt(picWattefall.Height + _selectionY1))
                    _selectionX2 = e.X - _cropLeft
                    _cropSpan = picWattefall.Height
                    SignalBuffers.EndSample = CLng(e.X * _windowSize / PixelScale + DepOff - 1)
                    picWattefall.Refresh()
                    If _ascanVisible = True Then
                        _ascanDirty = SignalBuffers.ElapsedSamples
                        picAscan.Refresh()
                    End If
                    Exit Sub
                End If
            End If

            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The outer test is already implied by the inner one, which needs both Dirty and
                ' UseDecibels false, no mouse-down state and the matching label before it records
                ' a drag point.
                If Not SignalBuffers.UseDecibels Or Not RuntimeOptions.Dirty Then
                    If Not DrawState.MouseIsDown And Not RuntimeOptions.Dirty And Not SignalBuffers.UseDecibels And lblShowGoogl.Text = StringTable.DecodeString(12172) Then
                        _dragOffsetX = e.X
                        _dragOffsetY = e.Y
                    End If
                End If
            End If
        End If

        ' General readout. The trace under the cursor is Fix(e.X * _windowSize / PixelScale) +
        ' DepOff - 1; e.X 250 with window 500, PixelScale 500 and DepOff 200 gives 449.
        If Not _isDrawing Then
            ' _sliderLimit is overwritten from GstLabel at the end unless an early exit comes
            ' first.
            If _frameWidth = 0 Then _sliderLimit = 1
            SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _windowSize / PixelScale) + DepOff - 1)
            _ascanDirty = SignalBuffers.ElapsedSamples
            ' The ceiling covers the sum, and the division and - 2 come after it. With Width 503,
            ' Long16 1000, FromCountN 400 and window 500: 250 * 1000 / 500 + 400 = 900, then 900 /
            ' 2 - 2 = 448.
            EncoderState.Long20 = CLng(Math.Ceiling(e.X * EncoderState.Long16 / (picWattefall.Width - 3) + FromCountN) / (EncoderState.Long16 / _windowSize) - 2)
        End If
        If _isDrawing Then
            If _frameWidth = 0 Then _sliderLimit = 1
            SignalBuffers.ElapsedSamples = CLng(Fix(e.X * _gridMargin / PixelScale) + DepOff - 1)
            ' In the _isDrawing view, the trace index is scaled straight by Long16 / _windowSize.
            EncoderState.Long20 = CLng(Math.Ceiling(SignalBuffers.ElapsedSamples * (EncoderState.Long16 / _windowSize)))
        End If

        ' When the window is wider than the data, a cursor past the last trace stops here, before
        ' any readout changes.
        If _windowSize > _sampleCount3 Then
            If Not SignalBuffers.ElapsedSamples < (_sampleCount3 - 1) Then Exit Sub
        End If
        If _windowSize > _sampleCount3 Then
            If Not SignalBuffers.ElapsedSamples < (_sampleCount3 - 1) Then Exit Sub
        End If

        ' The depth readout starts from this time value, computed the same way as in distance-calc
        ' mode (Height - 2 scaling, Format rounding).
        depthValue = EncoderState.WaterfallMouseY * (_rangeEnd - _rangeStart) / (picWattefall.Height - 2) + _rangeStart
        EncoderState.Factor16 = CSng(Format(depthValue, StringTable.DecodeString(21587)))
        EncoderState.Flag30 = True
        If Not _isDrawing Then
            Dim depthMeters As Single
            Dim unitText As String = ""
            _depthCoefficient = 0.3 / (2 * _aspectRatio ^ 0.5)
            depthMeters = EncoderState.Factor16 * _depthCoefficient
            lblDepthCoff.Text = CStr(_depthCoefficient)
            ' Modes outside 0..3 leave depthDisplay at its initial 0 and the unit text empty.
            ' Metres are multiplied by 100, 3.2808399 or 39.3700787 for centimetres, feet or
            ' inches.
            If _unitMode = 0 Then
                depthDisplay = depthMeters
                unitText = StatusMessages.UnitMeters
            End If
            If _unitMode = 1 Then
                depthDisplay = depthMeters * 100
                unitText = StatusMessages.UnitCentimeters
            End If
            If _unitMode = 2 Then
                depthDisplay = depthMeters * 3.2808399
                unitText = StatusMessages.UnitFeet
            End If
            If _unitMode = 3 Then
                depthDisplay = depthMeters * 39.3700787
                unitText = StatusMessages.UnitInches
            End If
            EncoderState.Text60 = Format(depthDisplay, StringTable.DecodeString(55469)) & StringTable.DecodeString(3773) & unitText
            ' Val reads only the leading number of the formatted text, so Factor02 gets the depth
            ' without its unit.
            EncoderState.Factor02 = Val(EncoderState.Text60)
            StatusMessages.DepthText = Format(depthDisplay, StringTable.DecodeString(55469)) & StringTable.DecodeString(3773) & unitText
            ' When either mode is 2, the label shows _latitudeDegrees minus the formatted depth;
            ' for example, 100 and 2.5 give 97.5.
            If _displayMode2 = 2 Or _scaleMode = 2 Then
                AppSettings3.LabelText = CStr(_latitudeDegrees - CDbl(Format(depthDisplay, StringTable.DecodeString(55469)))) & StringTable.DecodeString(3773) & unitText
            Else
                AppSettings3.LabelText = StringTable.DecodeString(52826)
            End If
            ' With a zero _frameWidth, a fixed text replaces the distance, so the division is
            ' never done.
            If _frameWidth <> 0 Then
                EncoderState.Text40 = Format((Math.Ceiling(e.X * EncoderState.Long16 / PixelScale) + FromCountN) / _frameWidth, StringTable.DecodeString(21587))
            Else
                EncoderState.Text40 = StringTable.DecodeString(29280)
            End If
            If _ascanVisible = True Then
                _ascanDirty = SignalBuffers.ElapsedSamples
                picAscan.Refresh()
            End If
            ' In point-info mode its window shows these values; the sample is picked as a layer
            ' pick does, and the amplitude and position are read from the labelled trace's record
            ' in the view's buffer, which starts at record HorizontalScroll.Value - 1, or at 0.
            If SignalBuffers.UseDecibels Then
                ' infoSample is the cursor Y on the sample axis, counted from MinIndex. infoBase
                ' is where the trace's record starts in _channelValues. For example, trace 449 at
                ' scroll 200 with 512 samples gives (449 - 199) * 516 = 129000.
                Dim infoSample As Long = CLng(e.Y * (MaxIndex - MinIndex) / picWattefall.Height) + MinIndex
                Dim infoBase As Long = (SignalBuffers.ElapsedSamples - Math.Max(HorizontalScroll.Value - 1, 0)) * (_sampleCount + 4)
                With My.Forms.dlgPointInfo
                    .lblTrace.Text = CStr(SignalBuffers.ElapsedSamples)
                    .lblSamp.Text = CStr(infoSample)
                    .lblTime.Text = CStr(EncoderState.Factor16)
                    .lblDepth.Text = EncoderState.Text60
                    .lblDist.Text = EncoderState.Text40
                    .lblAmpl.Text = CStr(_channelValues(infoBase + infoSample))
                    ' The two values stored just after a record's samples are shown as latitude
                    ' and longitude.
                    .lblLat.Text = CStr(_channelValues(infoBase + _sampleCount))
                    .lblLon.Text = CStr(_channelValues(infoBase + _sampleCount + 1))
                End With
            End If
            ' The status bar is refreshed only after all the readout texts above are set.
            My.Forms.MDIParent1.UpdateStatusBar()
        End If
        ' This runs only when no earlier exit was taken; text that does not convert to a Short
        ' raises an error that Resume Next skips.
        _sliderLimit = CShort(GstLabel.Text)
    End Sub

End Class
End Namespace
