' The code keeps the waterfall picture's scroll bars and rulers in step with its size and scroll
' position, and turns a mouse press on the picture into the start of whichever tool is active.
' OnWattefallLayoutChanged picks which horizontal scroll bar to show. It stores the picture's
' position and size in fields, then calls UpdateRulers, which rebuilds the ruler captions and tick
' spacings and repaints every ruler. OnWattefallMouseDown reads those stored fields to place its
' crosshair lines and to convert pixels to traces. It then branches to the marker menu, the
' distance tool, StartDrawingObject or a rubber-band selection, so the layout handler must have
' run before a press. ZoomGRuller refreshes only the horizontal ruler, using the current sample
' range.
Option Strict Off
Option Explicit On

Imports MathLibX
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports System.Drawing.Printing
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinDock
Imports System.Math
Imports QlmLicenseLib

Namespace PelmeLin
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' _isDrawing decides which bar is shown: HS_Wigg when set, otherwise HorizontalScroll. The
	''' shown bar is as wide as the picture and 15 px high, and the other one is hidden.
	''' </summary>
	Private Sub OnWattefallLayoutChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		_displayMode = lblWigg.Text
		If _isDrawing Then
			HS_Wigg.Width = picWattefall.Width
			HS_Wigg.Top = picWattefall.Top + picWattefall.Height + 5
			HS_Wigg.Height = 15
			HS_Wigg.Visible = True
			HorizontalScroll.Visible = False
		Else
			HorizontalScroll.Width = picWattefall.Width
			HorizontalScroll.Height = 15
			HorizontalScroll.Visible = True
			' When RuntimeOptions.Closed is set, the bar sits 2 px below picLayers instead of
			' below the waterfall.
			If App.RuntimeOptions.Closed Then
				HorizontalScroll.Top = picLayers.Top + picLayers.Height + 2
			Else
				HorizontalScroll.Top = picWattefall.Top + picWattefall.Height + 2
			End If
			HS_Wigg.Visible = False
		End If

		' These fields are the geometry that OnWattefallMouseDown reads. PixelScale, the picture
		' width, is the divisor in every pixel-to-trace conversion. For example, with _windowSize
		' 500 and PixelScale 1000, x = 200 maps to trace 100 plus the scroll offset.
		_savedLeft = picWattefall.Left
		_savedTop = picWattefall.Top
		_lastWattefallHeight = picWattefall.Height
		PixelScale = picWattefall.Width
		' UpdateRulers runs last because it reads the new picture width for the horizontal ruler's
		' spacing.
		UpdateRulers()
	End Sub


	Private Sub OnScrollValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HorizontalScroll.ValueChanged
		' If any step of the redraw raises an error, control jumps to mHS and the handler returns
		' quietly.
		On Error GoTo mHS
		G_Ruler.Invalidate()
		' Hyperbola mode 0 places labels with PutLabel and mode 1 with PutLabel_Line; any other
		' mode places none.
		If App.HyperbolaState.CurrentMode = 0 Then PutLabel()
		If App.HyperbolaState.CurrentMode = 1 Then PutLabel_Line()
		_ascanDirty = HorizontalScroll.Value
		picAscan.Refresh()
mHS:
	End Sub


	Private Sub OnWattefallMouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picWattefall.MouseDown
		App.Globals.WaterfallMouseY = eventArgs.Y
		App.Globals.Factor20 = eventArgs.X

		' Both point lists are reset to a single (0,0) entry with a zeroed end point, so index 0
		' exists for the assignments in the left-button branch.
		_lastMousePoint.X = 0
		_lastMousePoint.Y = 0

		_zoomPoints.Clear()


		_zoomPoints = New List(Of System.Drawing.Point)()
		_zoomPoints.Add(New Point(0, 0))
		DrawReversibleLine(_zoomPoints(_zoomPoints.Count - 1), _lastMousePoint)

		_dragStartPoint.X = 0
		_dragStartPoint.Y = 0

		_gpsPoints.Clear()

		_gpsPoints = New List(Of System.Drawing.Point)()
		_gpsPoints.Add(New Point(0, 0))
		DrawReversibleLineAlt(_gpsPoints(_gpsPoints.Count - 1), _dragStartPoint)

		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then

			' _sweepStart is the picture's right edge and _sweepEnd its bottom edge in form terms.
			' For example, left 20 and width 800 give 820.
			_sweepStart = _savedLeft + PixelScale
			_sweepEnd = _savedTop + _lastWattefallHeight

			''********************************************************************
			''********************************************************************
			'' ОПИСАНИЕ: Определение координат начальной и конечной точки (сделин)
			''********************************************************************
			''********************************************************************
			DrawReversibleLine(_zoomPoints(_zoomPoints.Count - 1), _lastMousePoint)

			' The vertical crosshair runs from the picture's top edge at the click's X down to the
			' bottom edge.
			_zoomPoints(0) = New Point(eventArgs.X + _savedLeft, _savedTop)

			_lastMousePoint.X = eventArgs.X + _savedLeft
			_lastMousePoint.Y = _sweepEnd

			DrawReversibleLine(_zoomPoints(_zoomPoints.Count - 1), _lastMousePoint)

			DrawReversibleLineAlt(_gpsPoints(_zoomPoints.Count - 1), _dragStartPoint)

			_dragStartPoint = New Point(10, 0)

			' The horizontal crosshair runs from the picture's left edge to its right edge at the
			' click's Y.
			_gpsPoints(0) = New Point(_savedLeft, eventArgs.Y + _savedTop)
			_dragStartPoint.X = _sweepStart
			_dragStartPoint.Y = eventArgs.Y + _savedTop
			DrawReversibleLineAlt(_gpsPoints(_gpsPoints.Count - 1), _dragStartPoint)

		End If

		' What MouseMove (OnWaterfallMouse) and MouseUp (WaterfallMouseUp) carry on starts here: the
		' start corner of a selection, the distance tool's start point, a new or moved drawing
		' object, or the marker menu on a right click. DepOff is the first trace shown, as in
		' OnWaterfallMouse.
		Dim DepOff As Long
		' A negative HorizontalScroll value becomes 1, while a negative HS_Wigg value becomes 0.
		' Otherwise the bar's value is used as is, so a value of 250 gives DepOff 250.
		If Not _isDrawing Then
			If HorizontalScroll.Value < 0 Then DepOff = 1 Else DepOff = HorizontalScroll.Value
		Else
			If HS_Wigg.Value < 0 Then DepOff = 0 Else DepOff = HS_Wigg.Value
		End If
		' The rubber band works in the form's client coordinates; _selectionX1/Y1 move a point of
		' the picture there.
		Dim origin As Point = Me.PointToClient(picWattefall.PointToScreen(Point.Empty))
		_selectionX1 = origin.X
		_selectionY1 = origin.Y

		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			' This branch runs unless lblDrawing shows the drawing caption. The trace index is
			' truncated: x 400, _windowSize 500 and PixelScale 1000 give 200 + DepOff.
			If lblDrawing.Text <> App.StringTable.DecodeString(9950) Then
				' Marker mode: the menu's add, delete and change work on StartSample - 1, the trace
				' under the cursor.
				App.SignalBuffers.StartSample = CLng(Fix(eventArgs.X * _windowSize / PixelScale) + DepOff)
				lblInMarker.Text = App.StringTable.DecodeString(9950)
				picWattefall.ContextMenuStrip = MarkersStrip
			End If
			' A right click never reaches the tools below, even in drawing mode.
			Exit Sub
		End If
		If eventArgs.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub

		' The distance tool is active when lblDistCalc reads "1"; it takes precedence over drawing
		' and selection.
		If lblDistCalc.Text = "1" Then
			' Start of the measured line, in pixels for the paint and in metres for MouseUp.
			_smoothingFactor = eventArgs.X
			_decayRate = eventArgs.Y
			' The pixel position is scaled by Long16/PixelScale and rounded up, and DepOff is
			' scaled by Long16/_windowSize. The sum is divided by _frameWidth. For example, x 100,
			' Long16 1000, PixelScale 500, DepOff 50, _windowSize 250 and _frameWidth 10 give (200
			' + 200) / 10 = 40.
			_troughValue = CSng((Math.Ceiling(eventArgs.X * App.Globals.Long16 / PixelScale) + CLng(DepOff * (App.Globals.Long16 / _windowSize))) / _frameWidth)
			' y maps linearly onto _rangeStart.._rangeEnd over Height - 2 px, and the result is
			' multiplied by 0.3 / (2·√_aspectRatio). For example, range 0..100, height 102, y 50
			' and aspect 9 give 50 · 0.3 / 6 = 2.5.
			_thresholdLevel = CSng((eventArgs.Y * (_rangeEnd - _rangeStart) / (picWattefall.Height - 2) + _rangeStart) * 0.3 / (2 * _aspectRatio ^ 0.5))
			Exit Sub
		End If

		If lblDrawing.Text = App.StringTable.DecodeString(9950) And App.DrawState.IsDrawingMode Then
			StartDrawingObject(eventArgs.X, eventArgs.Y, DepOff)
			Exit Sub
		End If

		' Any band left from an earlier press is ended before a new one starts. The branches below
		' are tried in order and the first match wins.
		_rubberBand.Finish()
		If App.SignalBuffers.IsNormalized Then
			' Spectrum selection: a box from the click to the cursor.
			_cropLeft = eventArgs.X
			_cropTop = eventArgs.Y
			App.SignalBuffers.StartSample = CLng(eventArgs.X * _windowSize / PixelScale + DepOff)
			' The row is scaled by the index range over _fontSizeIndex; CShort throws if the
			' result leaves the Short range.
			App.SignalBuffers.LowCutIndex = CShort(eventArgs.Y * (MaxIndex - MinIndex) / _fontSizeIndex)
			_rubberBand.Stretch(CInt(eventArgs.X + _selectionX1), CInt(eventArgs.Y + _selectionY1))
		ElseIf _horizontalCrop Then
			' Horizontal crop: a band over the full width from the clicked depth.
			_cropLeft = 0
			_cropTop = eventArgs.Y
			' Factor21 maps the press Y onto _rangeStart.._rangeEnd over the full height. For
			' example, height 400, range 0..200 and y 100 give 50.
			App.Globals.Factor21 = App.Globals.WaterfallMouseY * (_rangeEnd - _rangeStart) / picWattefall.Height + _rangeStart
			_rubberBand.Stretch(picWattefall.Left, CInt(eventArgs.Y + _selectionY1))
		ElseIf App.SignalBuffers.IsSmoothed Or (_cropEnabled And App.Globals.Short75 = 1) Or (App.RuntimeOptions.Dirty And App.RuntimeOptions.Ready And LayerLabel.Text = App.StringTable.DecodeString(9950)) Then
			' Cut, crop and a layer section: a band over the full height from the clicked trace;
			' the dialogs read the first trace from Long02.
			_cropLeft = eventArgs.X
			_cropTop = 0
			' StartSample uses the clamped DepOff, while Long02 truncates the pixel term and
			' always reads HorizontalScroll clamped at 0. With x 300, _windowSize 500, PixelScale
			' 1000 and scroll 40, both give 150 + 40 − 1 = 189.
			App.SignalBuffers.StartSample = CLng(eventArgs.X * _windowSize / PixelScale + DepOff - 1)
			App.Globals.Long02 = CLng(Fix(eventArgs.X * _windowSize / PixelScale) + Math.Max(0, HorizontalScroll.Value) - 1)
			_rubberBand.Stretch(CInt(eventArgs.X + _selectionX1), CInt(_selectionY1))
		ElseIf App.RuntimeOptions.Dirty And Not App.RuntimeOptions.Failed And LayerLabel.Text = App.StringTable.DecodeString(9950) Then
			' Layer modes 0 and 2 start at the pressed trace and sample: in mode 0 Find tracks from
			' there (LoadWaveFile), in mode 2 a drag draws the layer on from there (CallEditLAyer).
			App.SignalBuffers.ElapsedSamples = CLng(Fix(eventArgs.X * _windowSize / PixelScale) + DepOff - 1)
			If App.RuntimeOptions.Width = 0 Then LoadWaveFile()
			' In a single-line If, both colon-separated assignments run only when Width is 2.
			' Period converts the row to a sample index.
			If App.RuntimeOptions.Width = 2 Then App.RuntimeOptions.Latency = App.SignalBuffers.ElapsedSamples : App.RuntimeOptions.Period = CInt(eventArgs.Y * (MaxIndex - MinIndex) / picWattefall.Height)
		End If
	End Sub

	''' <summary>
	''' Starts a drawing object at the click (x, y): the point MouseMove measures the drag from,
	''' the pixel corners the paint and MouseUp use, and for a new shape the header row that
	''' MouseUp writes to the object file (0 type, 1-3 colour, 4 line style or transparency, 5
	''' width, 6-9 start and end, 11-14 border). Tool 7 moves the object found under the cursor
	''' and tool 4 places a text.
	''' </summary>
	Private Sub StartDrawingObject(ByVal x As Integer, ByVal y As Integer, ByVal DepOff As Long)
		Dim StartOffset As Long
		' StartOffset is 1 when fewer samples than a window are loaded, otherwise the scroll
		' value. Only tool 7 uses it, to turn stored traces back into pixels.
		If _sampleCount3 < _windowSize Then StartOffset = 1 Else StartOffset = HorizontalScroll.Value
		App.DrawState.MouseIsDown = True
		App.DrawState.StartX = x
		App.DrawState.StartY = y
		App.DrawState.OriginY = y
		' All four corner fields take the click point, so a new shape starts with zero size.
		_topOffset = x
		_shapeStartY = y
		_rightOffset = x
		_bottomOffset = y
		' This uses Long15, not _windowSize, and Math.Round rounds halves to even. For example, x
		' 250, Long15 400 and PixelScale 1000 give 100 + DepOff.
		App.DrawState.AnchorTrace = CLng(Math.Round(x * App.Globals.Long15 / PixelScale) + DepOff)
		App.DrawState.AnchorDepth = CLng(y * (MaxIndex - MinIndex) / picWattefall.Height)
		' The end point starts equal to the anchor until the drag moves it.
		App.DrawState.EndPosition = App.DrawState.AnchorTrace
		App.DrawState.EndAmplitude = App.DrawState.AnchorDepth
		_curvePoints.Clear()
		_curvePoints.Add(New Point(x, y))

		If App.DrawState.DrawMode = 7 Then
			' The object under the cursor (found by the hover in OnWaterfallMouse) in pixels; the
			' press selects it (IsPrinting), as a drag on it does, for the style, width,
			' transparency and delete handlers.
			If App.Globals.FontSize <> -1 And App.Globals.FieldNames IsNot Nothing Then
				Dim f As String() = App.Globals.FieldNames
				' PageIndex 4 takes X from fields 7 and 15 and a single Y from field 8, used for
				' both margins. PageIndex 2 keeps the earlier pixel values. Other pages read X
				' from fields 6 and 8 and Y from fields 7 and 9. For example, field 6 = 300,
				' StartOffset 100, PixelScale 1000 and _windowSize 500 give 400 px.
				If App.Globals.PageIndex = 4 Then
					App.Globals.Width = CSng((CDbl(f(7)) - StartOffset) * PixelScale / _windowSize)
					App.Globals.Height = CSng((CDbl(f(15)) - StartOffset) * PixelScale / _windowSize)
					App.Globals.MarginLeft = CSng(CDbl(f(8)) * picWattefall.Height / (MaxIndex - MinIndex))
					App.Globals.MarginTop = App.Globals.MarginLeft
				ElseIf App.Globals.PageIndex <> 2 Then
					App.Globals.Width = CSng((CDbl(f(6)) - StartOffset) * PixelScale / _windowSize)
					App.Globals.Height = CSng((CDbl(f(8)) - StartOffset) * PixelScale / _windowSize)
					App.Globals.MarginLeft = CSng(CDbl(f(7)) * picWattefall.Height / (MaxIndex - MinIndex))
					App.Globals.MarginTop = CSng(CDbl(f(9)) * picWattefall.Height / (MaxIndex - MinIndex))
				End If
				' RecordCount is narrowed to Short here.
				App.Globals.TabStop = CShort(App.Globals.RecordCount)
				App.Globals.IsPrinting = True
			End If
			Exit Sub
		End If

		' Every tool other than 7 clears the selection flag set above.
		App.Globals.IsPrinting = False
		If App.DrawState.DrawMode = 4 Then
			' A pending text is stored before the next one is placed at the click.
			SaveLastText()
			' ReDim Preserve grows the array to 18 entries and keeps any text already stored; only
			' entries 7 and 8 take the new anchor.
			If App.Globals.HeaderLabels Is Nothing OrElse UBound(App.Globals.HeaderLabels) < 17 Then ReDim Preserve App.Globals.HeaderLabels(17)
			App.Globals.HeaderLabels(7) = CStr(App.DrawState.AnchorTrace)
			App.Globals.HeaderLabels(8) = CStr(App.DrawState.AnchorDepth)
			Updatetext()
			Exit Sub
		End If

		' Without Preserve, this ReDim discards the previous row and leaves 15 empty entries for
		' the new shape.
		ReDim App.Globals.HeaderLabels(14)
		App.Globals.HeaderLabels(0) = CStr(App.DrawState.DrawMode)
		App.Globals.HeaderLabels(1) = CStr(App.DrawState.ObjR)
		App.Globals.HeaderLabels(2) = CStr(App.DrawState.ObjG)
		App.Globals.HeaderLabels(3) = CStr(App.DrawState.ObjB)
		If App.DrawState.DrawMode < 9 Then
			App.Globals.HeaderLabels(4) = CStr(App.DrawState.LineStyle)
		Else
			App.Globals.HeaderLabels(4) = CStr(App.DrawState.varTranspProz)
		End If
		App.Globals.HeaderLabels(5) = CStr(App.DrawState.LineWidth)
		App.Globals.HeaderLabels(6) = CStr(App.DrawState.AnchorTrace)
		App.Globals.HeaderLabels(7) = CStr(App.DrawState.AnchorDepth)
		' Start and end are written equal; the summary names MouseUp as the writer of the finished
		' row.
		App.Globals.HeaderLabels(8) = CStr(App.DrawState.AnchorTrace)
		App.Globals.HeaderLabels(9) = CStr(App.DrawState.AnchorDepth)
		App.Globals.HeaderLabels(10) = CStr(App.Globals.ReadStatus)
		App.Globals.HeaderLabels(11) = CStr(App.DrawState.objRenderint)
		App.Globals.HeaderLabels(12) = CStr(App.DrawState.varR)
		App.Globals.HeaderLabels(13) = CStr(App.DrawState.varG)
		App.Globals.HeaderLabels(14) = CStr(App.DrawState.varB)
	End Sub

	Sub ZoomGRuller()
		' A tenth of the visible sample span gives one major division. For example, samples
		' 100..600 give 50.
		_paletteStep = (App.SignalBuffers.EndSample - App.SignalBuffers.StartSample) / 10

		_palWidth = picWattefall.Width

		_paletteStart = _palWidth / 10
		_minorTickSpacing = _paletteStart / 10
		' The vertical spacings reuse _labelHeight and _hintX from the last UpdateRulers call.
		_tickSpacing = _labelHeight / 10
		_hintWidth = _hintX / 10

		' The ruler extends 15 px beyond each side of the picture.
		G_Ruler.Width = picWattefall.Width + 30
		G_Ruler.Left = picWattefall.Left - 15
		lblScan_Show.Text = App.SignalBuffers.EndSample - App.SignalBuffers.StartSample
		lblScanStart.Text = App.SignalBuffers.StartSample

		G_Ruler.Invalidate()
	End Sub


	Sub UpdateRulers()
		_latitudeDegrees = lblMaxAltitValue.Text

		If App.Globals.LeftRulerMode = 2 Then
			' A ruler in mode 2 falls back to mode 1 when the label value read into
			' _latitudeDegrees is 0.
			If _latitudeDegrees = 0 Then App.Globals.LeftRulerMode = 1
		End If

		If App.Globals.RightRulerMode = 2 Then
			If _latitudeDegrees = 0 Then App.Globals.RightRulerMode = 1
		End If

		' The modes are written to the labels and read back at the next steps, so the labels
		' become the values the rest of this method uses.
		LstLabel.Text = App.Globals.LeftRulerMode
		RstLabel.Text = App.Globals.RightRulerMode
		_labelFontStyle = System.Drawing.FontStyle.Regular

		CalculateDapthValue()
		RecalculateDepth()

		' Factor15, computed by the two calls before it, is the span that mode-0 rulers divide by.
		DepthLabel.Text = App.Globals.Factor15

		_sliderLimit = GstLabel.Text
		_displayMode2 = RstLabel.Text
		_scaleMode = LstLabel.Text

		App.StatusMessages.LoadCaptions()
		Dim Temp_Str As String = ""

		' _unitMode here still holds the value from the previous call, because it is only reread
		' from lblUn_dp further down. A value outside 0–3 leaves Temp_Str empty.
		If _unitMode = 0 Then
			Temp_Str = App.StringTable.DecodeString(17071) & App.StatusMessages.DIRDistantion & App.StringTable.DecodeString(17291)
		End If

		If _unitMode = 1 Then
			Temp_Str = App.StringTable.DecodeString(17071) & App.StatusMessages.Time & App.StringTable.DecodeString(17291)
		End If
		If _unitMode = 2 Then
			Temp_Str = App.StringTable.DecodeString(17071) & App.StatusMessages.Depth & App.StringTable.DecodeString(17291)
		End If
		If _unitMode = 3 Then
			Temp_Str = App.StringTable.DecodeString(17071) & App.StatusMessages.Altitude & App.StringTable.DecodeString(17291)
		End If

		' Each caption is produced the same way: set StatusText, call Show2, then read Value2. Two
		' captions are kept in PreviousMessage and LastMessage for the Flag11/Flag17 choice below.
		App.StatusMessages.StatusText = App.StringTable.DecodeString(59939)
		App.StatusMessages.Show2()
		App.StatusMessages.PreviousMessage = App.StatusMessages.Value2

		App.StatusMessages.StatusText = App.StringTable.DecodeString(26157)
		App.StatusMessages.Show2()
		App.StatusMessages.LastMessage = App.StatusMessages.Value2


		If _displayMode2 = 0 Then
			App.StatusMessages.StatusText = App.StringTable.DecodeString(13431)
			App.StatusMessages.Show2()
			_footerText = App.StatusMessages.Value2 & App.StringTable.DecodeString(3773) & Temp_Str
		End If


		App.StatusMessages.StatusText = App.StringTable.DecodeString(13431)
		App.StatusMessages.Show2()
		' FileVersion gets the same caption whatever the right-ruler mode is.
		App.BinaryDataLoader.FileVersion = App.StatusMessages.Value2 & App.StringTable.DecodeString(3773) & Temp_Str

		If _displayMode2 = 1 Then
			' PreviousMessage is used only when both Flag11 and Flag17 are set; every other case
			' uses LastMessage.
			If App.Globals.Flag11 Then
				If Not App.Globals.Flag17 Then
					_footerText = App.StatusMessages.LastMessage
				Else
					_footerText = App.StatusMessages.PreviousMessage
				End If
			Else
				_footerText = App.StatusMessages.LastMessage
			End If
		End If

		If App.Globals.Flag11 Then
			If Not App.Globals.Flag17 Then
				App.BinaryDataLoader.Comment2 = App.StatusMessages.LastMessage
			Else
				App.BinaryDataLoader.Comment2 = App.StatusMessages.PreviousMessage
			End If
		Else
			App.BinaryDataLoader.Comment2 = App.StatusMessages.LastMessage
		End If

		If _displayMode2 = 2 Then
			App.StatusMessages.StatusText = App.StringTable.DecodeString(47499)
			App.StatusMessages.Show2()
			_footerText = App.StatusMessages.Value2 & App.StringTable.DecodeString(3773) & Temp_Str
		End If

		' The left-ruler header follows the same three modes as the right ruler; any other mode
		' keeps the old header.
		If _scaleMode = 0 Then
			App.StatusMessages.StatusText = App.StringTable.DecodeString(13431)
			App.StatusMessages.Show2()
			_headerText = App.StatusMessages.Value2 & App.StringTable.DecodeString(3773) & Temp_Str
		End If
		If _scaleMode = 1 Then
			If App.Globals.Flag11 Then
				If Not App.Globals.Flag17 Then
					_headerText = App.StatusMessages.LastMessage
				Else
					_headerText = App.StatusMessages.PreviousMessage
				End If
			Else
				_headerText = App.StatusMessages.LastMessage
			End If
		End If
		If _scaleMode = 2 Then
			App.StatusMessages.StatusText = App.StringTable.DecodeString(47499)
			App.StatusMessages.Show2()
			_headerText = App.StatusMessages.Value2 & App.StringTable.DecodeString(3773) & Temp_Str
		End If

		' For _sliderLimit 0 the caption depends on the reread unit mode, 1 gives a fixed caption,
		' and any other value keeps the previous _statusText.
		If _sliderLimit = 0 Then
			_unitMode = lblUn_dp.Text
			If _unitMode = 0 Then
				App.StatusMessages.StatusText = App.StringTable.DecodeString(15411)
				App.StatusMessages.Show2()
				_statusText = App.StatusMessages.Value2
			End If
			If _unitMode = 1 Then
				App.StatusMessages.StatusText = App.StringTable.DecodeString(26968)
				App.StatusMessages.Show2()
				App.StatusMessages.PreviousMessage = App.StatusMessages.Value2

				App.StatusMessages.StatusText = App.StringTable.DecodeString(31769)
				App.StatusMessages.Show2()
				App.StatusMessages.LastMessage = App.StatusMessages.Value2

				_statusText = App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(17071) & App.StatusMessages.LastMessage & App.StringTable.DecodeString(17291)
			End If
			If _unitMode = 2 Then
				App.StatusMessages.StatusText = App.StringTable.DecodeString(15426)
				App.StatusMessages.Show2()
				_statusText = App.StatusMessages.Value2
			End If

			If _unitMode = 3 Then
				App.StatusMessages.StatusText = App.StringTable.DecodeString(26968)
				App.StatusMessages.Show2()
				App.StatusMessages.PreviousMessage = App.StatusMessages.Value2

				App.StatusMessages.StatusText = App.StringTable.DecodeString(31754)
				App.StatusMessages.Show2()
				App.StatusMessages.LastMessage = App.StatusMessages.Value2
				_statusText = App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(17071) & App.StatusMessages.LastMessage & App.StringTable.DecodeString(17291)
			End If

		End If

		If _sliderLimit = 1 Then
			App.StatusMessages.StatusText = App.StringTable.DecodeString(9918)
			App.StatusMessages.Show2()
			_statusText = App.StatusMessages.Value2
		End If

		lblStrText_G_Lng.Text = _statusText
		lblStrText_Left_Lng.Text = _headerText
		lblStrText_Right_Lng.Text = _footerText

		' 1 hides and 0 shows each ruler; any other value leaves its visibility unchanged.
		If App.Globals.LeftRulerHidden = 1 Then
			Ruler_Left.Visible = False
		End If

		If App.Globals.RightRulerHidden = 1 Then
			Ruler_Right.Visible = False
		End If

		If App.Globals.LeftRulerHidden = 0 Then
			Ruler_Left.Visible = True
		End If

		If App.Globals.RightRulerHidden = 0 Then
			Ruler_Right.Visible = True
		End If

		If _scaleMode = 0 Then
			_cacheTicks = _bufferStart
			_labelPaddingX = Format(_defaultStep, App.StringTable.DecodeString(18673))
			' The tick spacing in pixels is the step times the usable height (10 px short) over
			' the span. For example, step 5, height 410 and Factor15 100 give 20 px.
			_labelHeight = _labelPaddingX * (Ruler_Left.Height - 10) / App.Globals.Factor15
		End If
		If _scaleMode = 1 Then
			_cacheTicks = _altMaxSample
			_labelPaddingX = Fix(_altStep)
			_labelHeight = _labelPaddingX * (Ruler_Left.Height - 10) / _depthScale
		End If

		If _displayMode2 = 0 Then
			_drawTicks = _bufferStart
			_hintY = _defaultStep
			' The right ruler uses its full height. For example, step 5, height 400 and span 50
			' give 40 px.
			_hintX = _hintY * Ruler_Right.Height / App.Globals.Factor15
		End If

		If _displayMode2 = 1 Then
			_drawTicks = _altMaxSample
			_hintY = _altStep
			_hintX = _hintY * Ruler_Right.Height / _depthScale
		End If

		' Here a tenth of _windowSize is used, not the sample range that ZoomGRuller uses.
		_paletteStep = (_windowSize / 10)

		_palWidth = picWattefall.Width

		_paletteStart = _palWidth / 10
		_minorTickSpacing = _paletteStart / 10
		_tickSpacing = _labelHeight / 10
		_hintWidth = _hintX / 10

		G_Ruler.Width = picWattefall.Width + 30
		G_Ruler.Left = picWattefall.Left - 15

		''********************************************************************
		''********************************************************************
		'' ОПИСАНИЕ: Обновляют картинки с линейкой и палитрой (разное)
		''********************************************************************
		''********************************************************************
		G_Ruler.Refresh()
		' Refresh repaints these three rulers immediately, and the following Invalidate calls
		' queue another paint; Pal_Ruller only gets the queued paint.
		Ruler_Left.Refresh()
		Ruler_Right.Refresh()

		G_Ruler.Invalidate()
		Ruler_Left.Invalidate()
		Ruler_Right.Invalidate()
		Pal_Ruller.Invalidate()
		SplitContainer1.Refresh()

	End Sub

	Private Sub OnFormLoad()
	End Sub


End Class
End Namespace
