' Loads colour palettes from files, sets the A-scan colours, and draws the wiggle-trace view of
' the form. DrawBMP_Paletter and DrawBMP_Paletter_Wiggle read red, green and blue bytes from a
' palette file into buffers and build ColorPalette objects; the first one fills _palette, which
' BeginDrawWiggl later applies. ApplyWiggSettings sets the trace count _gridMargin and the scroll
' range of HS_Wigg. UppdateWiggle uses both to read trace records from the temporary file, draw
' them into Bytes02 and pass them to BeginDrawWiggl for display in picWattefall.
' Apply_SetVelocityLine turns the points in HyperbolaState into depths, a horizontal distance and
' an angle.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports App
Namespace PelmeLin
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Reads the palette file named in lblPalette.Text, which from 1-based byte 25 on holds 4-byte
	''' groups: red, green and blue in the first three bytes, and the fourth skipped. Entries 0 to
	''' 254 are built from these groups, and entry 255 keeps the fresh bitmap's value.
	''' </summary>
	Public Sub DrawBMP_Paletter()
		
		Dim i1 As Short
		Dim intTemp3 As Byte
		Dim n3 As Short = 25
		Dim idx As Short
		Dim FileLen2 As Integer
		Dim myfile As Integer
		Dim R11 As Integer
		Dim R10 As Short
		Dim R12 As Short
		Dim r13 As Short
		Dim imagePalette As Drawing.Imaging.ColorPalette
		Dim bmp1 As Bitmap
		
		idx = 0
		
		myfile = FreeFile
		' From here on, errors such as a missing file do not stop the method; each failing
		' statement is skipped.
		On Error Resume Next
		FileOpen(myfile, lblPalette.Text, OpenMode.Binary, OpenAccess.Read)
		FileLen2 = LOF(myfile)
		
		' Three passes over the file, each starting one byte later, split the groups into red,
		' green and blue; idx counts groups, so group n lands at index n in every buffer.
		For i1 = n3 To LOF(myfile) Step 4
			FileGet(myfile, intTemp3, i1)
			_bufferA(CInt(idx)) = intTemp3
			idx = idx + 1
		Next 
		idx = 0
		
		For i1 = n3 + 1 To LOF(myfile) Step 4
			FileGet(myfile, intTemp3, i1)
			_bufferB(CInt(idx)) = intTemp3
			idx = idx + 1
		Next 
		idx = 0
		
		For i1 = n3 + 2 To LOF(myfile) Step 4
			FileGet(myfile, intTemp3, i1)
			_blueValues(CInt(idx)) = intTemp3
			idx = idx + 1
		Next 
		
		FileClose(myfile)
		
		' ColorPalette has no public constructor, so one is taken from a throwaway 1x1 bitmap in
		' _overlayPixelFormat.
		bmp1 = New Bitmap(1, 1, _overlayPixelFormat)
		
		imagePalette = bmp1.Palette
		bmp1.Dispose()
		
		For R11 = 0 To 254
			R10 = _bufferA(R11)
			R12 = _bufferB(R11)
			r13 = _blueValues(R11)
			imagePalette.Entries(R11) = System.Drawing.Color.FromArgb(255, R10, R12, r13)
		Next R11

		' _peakColor is the colour of entry 0, built from the first group.
		_peakColor = Color.FromArgb(_bufferA(0), _bufferB(0), _blueValues(0))
		_palette = imagePalette
		
		' The palette is applied to _scratchBitmap, which both palette pictures then show.
		_scratchBitmap.Palette = imagePalette
		
		PalettePicture.Image = _scratchBitmap
		PalettePicture.Refresh()
		picPalette.Image = _scratchBitmap
		picPalette.Refresh()
		Exit Sub
		
	End Sub
	
	Private Sub NoOperation()

	End Sub
	
	''' <summary>
	''' Converts the client points to screen coordinates and draws an XOR line; drawing the same
	''' line again restores the screen.
	''' </summary>
	Private Sub DrawReversibleLine(ByVal p1 As Point, ByVal p2 As Point)

		p1 = PointToScreen(p1)
		p2 = PointToScreen(p2)
		ControlPaint.DrawReversibleLine(p1, p2, Color.Black)
	End Sub
	
	''' <summary>
	''' Does the same as DrawReversibleLine.
	''' </summary>
	Private Sub DrawReversibleLineAlt(ByVal p1 As Point, ByVal p2 As Point)
		
		p1 = PointToScreen(p1)
		p2 = PointToScreen(p2)
		ControlPaint.DrawReversibleLine(p1, p2, Color.Black)
	End Sub
	
	''' <summary>
	''' Color02 and Color03 come from the trace-back and average-line RGB settings; the grid and
	''' both pens get the inverted trace-back colour, e.g. (255, 200, 0) gives (0, 55, 255).
	''' </summary>
	Public Sub UppdateAscan()
		
		EncoderState.Color02 = Color.FromArgb(EncoderState.TraceBackRed, EncoderState.TraceBackGreen, EncoderState.TraceBackBlue)
		Dim C10 As Integer
		Dim C11 As Integer
		Dim C12 As Integer
		
		EncoderState.Color03 = Color.FromArgb(EncoderState.AverageLineRed, EncoderState.AverageLineGreen, EncoderState.AverageLineBlue)
		C10 = 255 - EncoderState.TraceBackRed
		C11 = 255 - EncoderState.TraceBackGreen
		C12 = 255 - EncoderState.TraceBackBlue
		_gridColor2 = Color.FromArgb(C10, C11, C12)
		
		_sampleIndexE = 255 - EncoderState.TraceBackRed
		_sampleIndexF = 255 - EncoderState.TraceBackGreen
		_sampleIndexG = 255 - EncoderState.TraceBackBlue
		
		Dim sheer As Color = Color.FromArgb(_sampleIndexE, _sampleIndexF, _sampleIndexG)
		_cursorPen2 = New Pen(sheer, 2)
		_axisPen = New Pen(sheer, 2)
		_gridColor = sheer
		
		picAscan.Refresh()
	End Sub
	
	''' <summary>
	''' Clamps the scroll position into 1.._sampleCount3 and stores it in ElapsedSamples and
	''' _ascanDirty; a position of 0 becomes 1.
	''' </summary>
	Public Sub RedrawAscan_Processing()
		ElapsedSamples = HorizontalScroll.Value
		If ElapsedSamples <= 0 Then ElapsedSamples = 1
		If ElapsedSamples >= _sampleCount3 Then ElapsedSamples = _sampleCount3
		
		_ascanDirty = ElapsedSamples
	End Sub
	
	''' <summary>
	''' Does the same three-pass read as DrawBMP_Paletter, but from the file named by Text57, fills
	''' all 256 entries, and stores the palette only in _scratchPalette.
	''' </summary>
	Public Sub DrawBMP_Paletter_Wiggle()
		Dim intTemp3_wig As Byte
		Dim n3 As Short = 25
		Dim idx_1 As Short
		Dim myfile As Integer
		Dim i1 As Short
		Dim R11 As Integer
		Dim R10 As Short
		Dim R12 As Short
		Dim r13 As Short
		Dim imagePalette As Drawing.Imaging.ColorPalette
		Dim bmp1 As Bitmap
		
		idx_1 = 0
		' Any error jumps to L0, so _scratchPalette is set only when the read and build both
		' succeed.
		On Error GoTo L0
		
		idx_1 = 0
		
		myfile = FreeFile
		
		FileOpen(myfile, Text57, OpenMode.Binary)
		
		For i1 = n3 To LOF(myfile) Step 4
			FileGet(myfile, intTemp3_wig, i1)
			_bufferD(CInt(idx_1)) = intTemp3_wig
			idx_1 = idx_1 + 1
		Next 
		
		idx_1 = 0
		
		For i1 = n3 + 1 To LOF(myfile) Step 4
			FileGet(myfile, intTemp3_wig, i1)
			_bufferE(CInt(idx_1)) = intTemp3_wig
			idx_1 = idx_1 + 1
		Next 
		idx_1 = 0
		
		For i1 = n3 + 2 To LOF(myfile) Step 4
			FileGet(myfile, intTemp3_wig, i1)
			_bufferF(CInt(idx_1)) = intTemp3_wig
			idx_1 = idx_1 + 1
		Next 
		
		FileClose(myfile)
		
		bmp1 = New Bitmap(1, 1, _overlayPixelFormat)
		imagePalette = bmp1.Palette
		bmp1.Dispose()
		
		For R11 = 0 To 255
			
			R10 = _bufferD(R11)
			R12 = _bufferE(R11)
			r13 = _bufferF(R11)
			imagePalette.Entries(R11) = System.Drawing.Color.FromArgb(255, R10, R12, r13)
			
		Next R11
		
		_scratchPalette = imagePalette
L0: 
		
	End Sub
	
	Public Sub ApplyWiggSettings()
		' Nothing is set up unless _isDrawing is True.
		If _isDrawing = False Then Exit Sub
		
		GorBMP()
		DrawBMP_Paletter_Wiggle()
		HS_Wigg.Width = picWattefall.Width
		_gridOffset = CShort(SpanLabel.Text)
		_gridLineWidth = CShort(ChannelLabel.Text)
		_gridStep = CShort(WidthLabel.Text)
		' _gridMargin is the trace count, the picture width over _gridOffset, e.g. 800 / 4 = 200,
		' capped at _sampleCount3 - 1.
		_gridMargin = CShort(picWattefall.Width / _gridOffset)
		If _gridMargin >= _sampleCount3 Then _gridMargin = _sampleCount3 - 1
		If _sampleCount3 < _gridMargin Then _gridMargin = _sampleCount3 - 1
		_frameTimestamp = CLng(lblTsize.Text)
		
		' The scroll bar is configured only when _sampleCount3 exceeds _gridMargin + 1; otherwise
		' it is left as it was.
		If (_sampleCount3 - _gridMargin - 1) > 0 Then
			' Each record is _sampleCount + 4 four-byte values, the same layout UppdateWiggle uses
			' to seek and index.
			_frameByteStride = (_sampleCount + 4) * 4
			
			' Record count minus traces on screen, minus one: with _sampleCount 508 (stride 2048),
			' 2048000 bytes and 200 traces, (2048000 - 409600) / 2048 - 1 = 799.
			HS_Wigg.Maximum = CInt((_frameTimestamp - ((_sampleCount + 4) * 4 * _gridMargin)) / _frameByteStride - 1)
			
			HS_Wigg.Minimum = 0
			HS_Wigg.Value = 0
			HS_Wigg.Visible = True
			HS_Wigg.Enabled = True
		Else
			
		End If
		
	End Sub
	
	''' <summary>
	''' Draws _gridMargin traces into Bytes02, starting at record HS_Wigg.Value. Bytes02 has one row
	''' per amplitude position and one column per sample from MinIndex to MaxIndex - 1.
	''' </summary>
	Public Sub UppdateWiggle()

		On Error Resume Next
		' _isAmpLocked blocks re-entry and is released at the end; with Resume Next, failing
		' statements are skipped and the end is still reached.
		If _isAmpLocked = True Then Exit Sub
		_isAmpLocked = True
		Dim ch_Ra As Long
		Dim m1 As Long
		Dim j As Long
		Dim k As Long
		Dim a_amplitude_diap As Single
		Dim addr As Long
		Dim a_amplitude_W As Short
		Dim k_pixel As Long
		
		Dim numLine As Long
		
		Dim sample_cor As Long
		Dim ff As Integer
		Dim addr_point As Long
		
		Dim also As Long
		
		addr_point = 0
		Dim amount_lines_max As Long
		' also is the 1-based centre row of the first trace, with WiggleAmplitude rows above it.
		also = WiggleAmplitude + 1
		Dim uiioi As Short
		Dim sunMe As Single
		ff = FreeFile()
		
		ch_Ra = _gridMargin * (_sampleCount + 4)
		' Sized for _gridMargin whole records; ReDim with an upper bound gives one element more.
		ReDim _ruleValues(ch_Ra)
		
		If HS_Wigg.Value < 0 Then HS_Wigg.Value = 0
		
		' 1-based byte position of record HS_Wigg.Value.
		amount_lines_max = HS_Wigg.Value * (_sampleCount + 4) * 4 + 1
		
		_tempFilePath = lblTempF.Text
		FileOpen(ff, _tempFilePath, OpenMode.Binary)

		' If the buffer would be larger than the whole file, it is shrunk to the file's length in
		' four-byte values.
		If (_ruleValues.Length * 4) > LOF(ff) Then
			ch_Ra = CLng((LOF(ff) / 4) - 1)
			ReDim _ruleValues(ch_Ra)
		End If
		
		FileGet(ff, _ruleValues, amount_lines_max, False, False)
		FileClose(ff)
		
		lblAmWig.Text = CStr(CInt(_gridMargin))
		
		MaxIndex = lblEnd.Text
		MinIndex = lblStart.Text
		
		ch_Ra = (also * 2 + (_gridMargin - 1) * WiggleTraceSpacing + 1) * (MaxIndex - MinIndex)
		' ReDim without Preserve gives a zero-filled array, so any pixel not written below stays
		' palette index 0.
		ReDim Bytes02(ch_Ra)
		
		' Row count, e.g. WiggleAmplitude 10, spacing 5 and 200 traces give 22 + 995 + 1 = 1018;
		' BeginDrawWiggl uses it as the image height before rotation.
		_ruleEndTicks = also * 2 + (_gridMargin - 1) * WiggleTraceSpacing + 1
		
		numLine = WiggleAmplitude + 1
		
		' Fill threshold, for example scale 1000 and WiggleFillThreshold 30 give 700.
		a_amplitude_diap = _amplitudeScale * (100 - WiggleFillThreshold) / 100
		
		If _gridMargin > _sampleCount3 Then _gridMargin = _sampleCount3 - 1
		
		For m1 = 0 To _gridMargin - 1
			
			' Each trace is centred on its own row, WiggleTraceSpacing rows apart, and its deflection is
			' clamped to plus or minus WiggleAmplitude rows.
			numLine = also + m1 * WiggleTraceSpacing
			
			For j = MinIndex To MaxIndex - 1
				
				addr_point = also + m1 * WiggleTraceSpacing
				
				' Record m1 starts at (_sampleCount + 4) * m1 in _ruleValues, and j selects the
				' sample within it.
				addr = (_sampleCount + 4) * m1 + j
				
				' The sample is scaled to plus or minus (2*WiggleAmplitude+1) rows relative to
				' _amplitudeScale.
				sunMe = ((_ruleValues(addr) * (2 * WiggleAmplitude + 1)) / _amplitudeScale)
				
				If WiggleFillMode = 1 Then
					' Positive fill uses a threshold in rows: 700 * 21 / 1000 = 14.7, which the
					' Short stores as 15. Larger deflections are filled from there to the sample,
					' clamped to the trace's band.
					a_amplitude_W = Fix(a_amplitude_diap) * (2 * WiggleAmplitude + 1) / _amplitudeScale
					If a_amplitude_W < sunMe Then
						
						For k = a_amplitude_W To CDbl(sunMe)
							uiioi = addr_point + k
							If uiioi > addr_point + WiggleAmplitude Then uiioi = addr_point + WiggleAmplitude
							If uiioi < addr_point - WiggleAmplitude Then uiioi = addr_point - WiggleAmplitude
							
							' Row-major index: (row - 1) times the row length, plus the sample's
							' column.
							k_pixel = (uiioi - 1) * (MaxIndex - MinIndex) + j - MinIndex
							Bytes02(k_pixel) = 128
						Next k
					End If
				End If
				
				If WiggleFillMode = 2 Then
					' Mirrors mode 1: with the same numbers the threshold is -15, and rows from
					' the sample up to it are filled.
					a_amplitude_W = -(Fix(a_amplitude_diap) * (2 * WiggleAmplitude + 1)) / _amplitudeScale
					If a_amplitude_W > sunMe Then
						
						For k = CLng(sunMe) To a_amplitude_W
							uiioi = addr_point + k
							If uiioi > addr_point + WiggleAmplitude Then uiioi = addr_point + WiggleAmplitude
							If uiioi < addr_point - WiggleAmplitude Then uiioi = addr_point - WiggleAmplitude
							
							k_pixel = (uiioi - 1) * (MaxIndex - MinIndex) + j - MinIndex
							Bytes02(k_pixel) = 128
						Next k
					End If
				End If
				
				' Centre plus the rounded-up deflection, e.g. centre 21 and sunMe 3.4 give row 25,
				' then clamped to the band.
				sample_cor = addr_point + Math.Ceiling(sunMe)
				
				If sample_cor > addr_point + WiggleAmplitude Then sample_cor = addr_point + WiggleAmplitude
				
				If sample_cor < addr_point - WiggleAmplitude Then sample_cor = addr_point - WiggleAmplitude
				
				' Rows between the previous point and this one are filled, so consecutive samples
				' join into a continuous line; numLine starts at the trace centre for each trace.
				If sample_cor > numLine Then
					For k = numLine To sample_cor - 1
						k_pixel = (k - 1) * (MaxIndex - MinIndex) + j - MinIndex
						Bytes02(k_pixel) = 128
					Next k
				End If
				
				If sample_cor < numLine Then
					For k = sample_cor To numLine
						k_pixel = (k - 1) * (MaxIndex - MinIndex) + j - MinIndex
						Bytes02(k_pixel) = 128
					Next k
				End If
				
				k_pixel = (sample_cor - 1) * (MaxIndex - MinIndex) + j - MinIndex
				Bytes02(k_pixel) = 128
				
				numLine = sample_cor
			Next j
		Next m1
		
		' Display and rulers follow the rebuilt buffer, and the lock is released last.
		BeginDrawWiggl()
		UpdateRulers()
		G_Ruler.Refresh()
		_isAmpLocked = False
	End Sub

	''' <summary>
	''' Shows the wiggle traces that UppdateWiggle drew into Bytes02 (one row of MaxIndex - MinIndex
	''' samples per line, _ruleEndTicks lines) in picWattefall, turned like the B-scan in BeginDraw.
	''' </summary>
	Public Sub BeginDrawWiggl()
		Dim rowLength As Integer = CInt(MaxIndex - MinIndex)
		If rowLength <= 0 Then Exit Sub
		' Bytes02 has one spare element from ReDim, so 1018 rows of 500 give 509001 elements, and
		' (509001 - 1) \ 500 = 1018.
		Dim rowCount As Integer = CInt(Math.Min(_ruleEndTicks, (Bytes02.Length - 1) \ rowLength))
		If rowCount <= 0 Then Exit Sub
		Dim wiggle As New Bitmap(rowLength, rowCount, Imaging.PixelFormat.Format8bppIndexed)
		Dim bits As Imaging.BitmapData = wiggle.LockBits(New Rectangle(0, 0, rowLength, rowCount), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format8bppIndexed)
		' Rows are copied one at a time because each bitmap row spans Stride bytes, which can
		' exceed rowLength.
		For row As Integer = 0 To rowCount - 1
			Runtime.InteropServices.Marshal.Copy(Bytes02, row * rowLength, bits.Scan0 + row * bits.Stride, rowLength)
		Next row
		wiggle.UnlockBits(bits)
		' Without _palette, the bitmap keeps its default 8-bit palette.
		If _palette IsNot Nothing Then wiggle.Palette = _palette
		' Rotate90FlipX puts the first sample at the top and the first amplitude row at the left.
		wiggle.RotateFlip(RotateFlipType.Rotate90FlipX)
		' The image is stretched to picWattefall, two pixels shorter than the control; Max keeps
		' each size at least 1.
		Dim Bmp As New Bitmap(Math.Max(1, picWattefall.Width), Math.Max(1, picWattefall.Height - 2))
		Using g As Graphics = Graphics.FromImage(Bmp)
			g.DrawImage(wiggle, 0, 0, Bmp.Width, Bmp.Height)
		End Using
		wiggle.Dispose()
		picWattefall.Image = Bmp
		picWattefall.Refresh()
	End Sub

	''' <summary>
	''' Resets the zoom and start labels, hides the zoomed picture, recomputes the time range and
	''' rulers, and titles the form with the file name part of lblOpenFile.Text.
	''' </summary>
	Public Sub BackOriginal()

		lblZoom.Text = "0"
		lblStartTime.Text = "0"
		lblScan_Show.Text = "0"
		lblScanStart.Text = "0"
		lblStart_samp.Text = "0"
		RvLabel.Text = "0"
		lblDoZoom.Text = "0"

		picBscan_Zoom.Visible = False
		HorizontalScroll.Visible = True

		CalculateTimeRange()

		lblAmountSteps_Time.Text = CStr(_altMaxSample)

		UpdateRulers()
		Ruler_Left.Invalidate()
		picWattefall.Visible = True

		Dim F5 As String

		F5 = (lblOpenFile.Text)
		Me.Text = My.Computer.FileSystem.GetName(F5)

	End Sub
	
	Private Sub picWattefall_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles picWattefall.Disposed
	End Sub
	
	Private Sub picWattefall_DockChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles picWattefall.DockChanged
		
	End Sub
	
	Public Sub UpdateEditText()
		
	End Sub
	
	Private Sub picWattefall_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picWattefall.DragDrop
	End Sub
	
	Public Sub Apply_SetVelocityLine()
		Dim DV_Wave As Single
		Dim DV_Wave_1 As Single
		DV_Wave = HyperbolaState.Y1 * _depthScale / _sampleCount
		DV_Wave_1 = HyperbolaState.Y2 * _depthScale / _sampleCount
		
		' The larger half depth goes to TracSorsoor and the smaller to TracPeget; if both are
		' equal, neither is updated.
		If DV_Wave > DV_Wave_1 Then
			HyperbolaState.TracSorsoor = DV_Wave / 2
			HyperbolaState.TracPeget = DV_Wave_1 / 2
		End If
		
		If DV_Wave < DV_Wave_1 Then
			HyperbolaState.TracSorsoor = DV_Wave_1 / 2
			HyperbolaState.TracPeget = DV_Wave / 2
		End If
		
		Dim ch_sampl As Single
		Dim Ds_Wave_m As Single
		' Long16 cancels out, leaving X1 / lblScMet, so Ds_Wave_div is |X2 - X1| / lblScMet.
		ch_sampl = HyperbolaState.X1 * (EncoderState.Long16 / CDbl(lblScMet.Text)) / EncoderState.Long16
		Ds_Wave_m = HyperbolaState.X2 * (EncoderState.Long16 / CDbl(lblScMet.Text)) / EncoderState.Long16
		
		Dim Ds_Wave_div As Single
		
		Ds_Wave_div = Math.Abs(Ds_Wave_m - ch_sampl)
		
		HyperbolaState.wavesTimeCH = Ds_Wave_div
		
		' Length from (MidX, TopY) to (CenterX, BottomY).
		HyperbolaState.lenghtPicWave = ((HyperbolaState.CenterX - HyperbolaState.MidX) ^ 2 + (HyperbolaState.BottomY - HyperbolaState.TopY) ^ 2) ^ 0.5
		
		If HyperbolaState.IsVelocityEnabled = True Then
			' FillLineCoff runs after wavesTimeCH and lenghtPicWave are set for this call.
			My.Forms.MDIParent1.FillLineCoff()
		End If

		Dim zcos As Double
		
		zcos = (HyperbolaState.CenterX - HyperbolaState.MidX) / HyperbolaState.lenghtPicWave

		' Acos returns radians, and the factor converts them to degrees: dx 30 over length 50
		' gives cos 0.6, about 53.13, shown as 53.
		HyperbolaState.TriAngel = System.Math.Acos(zcos) * 57.295779513082323
		
		My.Forms.MDIParent1.utAngle.Value = CInt(HyperbolaState.TriAngel)
		
		' CenterX and BottomY are set to -100 only after the length and angle have used them.
		HyperbolaState.CenterX = -100
		HyperbolaState.BottomY = -100
		
		picWattefall.Invalidate()
	End Sub
End Class
End Namespace
