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
	''' Caches the picture's position and size for OnWattefallMouseDown, so guide lines are placed
	''' from this snapshot rather than live values. Exactly one horizontal scroll bar is shown,
	''' chosen by _isDrawing.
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
			If App.RuntimeOptions.Closed Then
				' When Closed is set, the bar goes under picLayers instead of under the scan
				' picture.
				HorizontalScroll.Top = picLayers.Top + picLayers.Height + 2
			Else
				HorizontalScroll.Top = picWattefall.Top + picWattefall.Height + 2
			End If
			HS_Wigg.Visible = False
		End If

		_savedLeft = picWattefall.Left
		_savedTop = picWattefall.Top
		_lastWattefallHeight = picWattefall.Height
		' UpdateRulers runs last because it sizes G_Ruler from the width read here.
		PixelScale = picWattefall.Width
		UpdateRulers()
	End Sub


	Private Sub OnScrollValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HorizontalScroll.ValueChanged
		' Any error jumps to the end, so the remaining steps are skipped for that scroll change.
		On Error GoTo mHS
		G_Ruler.Invalidate()
		If App.HyperbolaState.CurrentMode = 0 Then PutLabel()
		If App.HyperbolaState.CurrentMode = 1 Then PutLabel_Line()
		_ascanDirty = HorizontalScroll.Value
		picAscan.Refresh()
mHS:
	End Sub


	Private Sub OnWattefallMouseDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
		' The click is recorded in picture coordinates for every button, not only the left one.
		App.EncoderState.Short49 = eventArgs.Y
		App.EncoderState.Factor20 = eventArgs.X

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

			' These come from the last layout change; until it runs they hold their defaults.
			' _sweepStart is the picture's right edge and _sweepEnd its bottom edge, in form
			' coordinates.
			_sweepStart = _savedLeft + PixelScale
			_sweepEnd = _savedTop + _lastWattefallHeight

			''********************************************************************
			''********************************************************************
			'' ОПИСАНИЕ: Определение координат начальной и конечной точки (сделин)
			''********************************************************************
			''********************************************************************
			DrawReversibleLine(_zoomPoints(_zoomPoints.Count - 1), _lastMousePoint)

			_zoomPoints(0) = New Point(eventArgs.X + _savedLeft, _savedTop)

			_lastMousePoint.X = eventArgs.X + _savedLeft
			_lastMousePoint.Y = _sweepEnd

			DrawReversibleLine(_zoomPoints(_zoomPoints.Count - 1), _lastMousePoint)

			DrawReversibleLineAlt(_gpsPoints(_zoomPoints.Count - 1), _dragStartPoint)

			_dragStartPoint = New Point(10, 0)

			' Horizontal guide line across the full picture width at the click Y.
			_gpsPoints(0) = New Point(_savedLeft, eventArgs.Y + _savedTop)
			_dragStartPoint.X = _sweepStart
			_dragStartPoint.Y = eventArgs.Y + _savedTop
			DrawReversibleLineAlt(_gpsPoints(_gpsPoints.Count - 1), _dragStartPoint)

		End If
	End Sub

	''' <summary>
	''' Splits the ruler into 10 major divisions of 10 minor ones. Example: width 800 gives 80 px
	''' major and 8 px minor spacing.
	''' </summary>
	Sub ZoomGRuller()
		_paletteStep = (App.SignalBuffers.EndSample - App.SignalBuffers.StartSample) / 10

		_palWidth = picWattefall.Width

		_paletteStart = _palWidth / 10
		_minorTickSpacing = _paletteStart / 10
		_tickSpacing = _labelHeight / 10
		_hintWidth = _hintX / 10

		' The ruler is 30 px wider and 15 px further left, so it overhangs the picture by 15 px on
		' each side.
		G_Ruler.Width = picWattefall.Width + 30
		G_Ruler.Left = picWattefall.Left - 15
		lblScan_Show.Text = App.SignalBuffers.EndSample - App.SignalBuffers.StartSample
		lblScanStart.Text = App.SignalBuffers.StartSample

		G_Ruler.Invalidate()
	End Sub


	Sub UpdateRulers()
		' Option Strict Off converts the label text to a number; text that isn't numeric throws.
		_latitudeDegrees = lblMaxAltitValue.Text

		If App.EncoderState.Short13 = 2 Then
			If _latitudeDegrees = 0 Then App.EncoderState.Short13 = 1
		End If

		If App.EncoderState.Short14 = 2 Then
			If _latitudeDegrees = 0 Then App.EncoderState.Short14 = 1
		End If

		LstLabel.Text = App.EncoderState.Short13
		RstLabel.Text = App.EncoderState.Short14
		_labelFontStyle = System.Drawing.FontStyle.Regular

		CalculateDapthValue()
		RecalculateDepth()

		DepthLabel.Text = App.EncoderState.Factor15

		_sliderLimit = GstLabel.Text
		_displayMode2 = RstLabel.Text
		_scaleMode = LstLabel.Text

		App.StatusMessages.LoadCaptions()
		Dim Temp_Str As String = ""

		' _unitMode still holds the value from an earlier call; it is only refreshed further down,
		' when _sliderLimit is 0. With no match, Temp_Str stays empty.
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
		' Set on every call, whatever the display mode.
		App.BinaryDataLoader.FileVersion = App.StatusMessages.Value2 & App.StringTable.DecodeString(3773) & Temp_Str

		If _displayMode2 = 1 Then
			' Flag17 matters only when Flag11 is set.
			If App.EncoderState.Flag11 Then
				If Not App.EncoderState.Flag17 Then
					_footerText = App.StatusMessages.LastMessage
				Else
					_footerText = App.StatusMessages.PreviousMessage
				End If
			Else
				_footerText = App.StatusMessages.LastMessage
			End If
		End If

		If App.EncoderState.Flag11 Then
			If Not App.EncoderState.Flag17 Then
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

		If _scaleMode = 0 Then
			App.StatusMessages.StatusText = App.StringTable.DecodeString(13431)
			App.StatusMessages.Show2()
			_headerText = App.StatusMessages.Value2 & App.StringTable.DecodeString(3773) & Temp_Str
		End If
		If _scaleMode = 1 Then
			If App.EncoderState.Flag11 Then
				If Not App.EncoderState.Flag17 Then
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

		' Values other than 0 and 1 leave visibility as it was.
		If App.EncoderState.Short16 = 1 Then
			Ruler_Left.Visible = False
		End If

		If App.EncoderState.Short17 = 1 Then
			Ruler_Right.Visible = False
		End If

		If App.EncoderState.Short16 = 0 Then
			Ruler_Left.Visible = True
		End If

		If App.EncoderState.Short17 = 0 Then
			Ruler_Right.Visible = True
		End If

		' Pixels per label step. Example: step 5, height 410, Factor15 100 gives 5 × 400 / 100 =
		' 20 px. Any other mode keeps the previous _labelHeight.
		If _scaleMode = 0 Then
			_cacheTicks = _bufferStart
			_labelPaddingX = Format(_defaultStep, App.StringTable.DecodeString(18673))
			_labelHeight = _labelPaddingX * (Ruler_Left.Height - 10) / App.EncoderState.Factor15
		End If
		If _scaleMode = 1 Then
			_cacheTicks = _altMaxSample
			' Fix truncates toward zero.
			_labelPaddingX = Fix(_altStep)
			_labelHeight = _labelPaddingX * (Ruler_Left.Height - 10) / _depthScale
		End If

		If _displayMode2 = 0 Then
			_drawTicks = _bufferStart
			_hintY = _defaultStep
			' Unlike the left ruler, the full height is used, with no 10 px margin.
			_hintX = _hintY * Ruler_Right.Height / App.EncoderState.Factor15
		End If

		If _displayMode2 = 1 Then
			_drawTicks = _altMaxSample
			_hintY = _altStep
			_hintX = _hintY * Ruler_Right.Height / _depthScale
		End If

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
		' Refresh paints immediately, and the Invalidate calls then queue another paint.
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
