' Reads each trace's latitude, longitude and elevation from the binary work file, converts them to
' northing and easting in one of three ways chosen by the AppSettings3 code pair, and marks traces
' spaced a set distance apart. UppdateGPS_positions fills _latitudes, _longitudes and _elevations.
' ShowStepGPS then reads those arrays to mark chosen traces in _channelBuffer and
' SignalBuffers.SegmentStarts and to copy their positions into the AppSettings3 grid and time
' arrays. Of these two methods, only UppdateGPS_positions sizes the AppSettings3 arrays and
' SegmentStarts, so it must run first.
Option Strict Off
Option Explicit On

Imports App

Namespace PelmeLin
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

	Public Sub UppdateGPS_positions()
		Dim I As Long
		Dim ikcnt As Integer
		On Error Resume Next
		' ReDim takes the upper bound, so each array gets TotalTraceCount + 1 entries. ReDim
		' without Preserve also clears old values, and that happens even when GPS is off or
		' recording has stopped.
		ReDim AppSettings3.GridXValues(EncoderState.TotalTraceCount)
		ReDim AppSettings3.GridYValues(EncoderState.TotalTraceCount)
		ReDim AppSettings3.TimeValues(EncoderState.TotalTraceCount)
		ReDim AppSettings3.SpectrumValues(EncoderState.TotalTraceCount)
		ReDim AppSettings3.WindowValues(EncoderState.TotalTraceCount)
		ReDim AppSettings3.ResultValues(EncoderState.TotalTraceCount)
		' With Option Strict Off the label text is compared as a number, so only text whose
		' numeric value is 1 turns GPS use on.
		If lblUSEGPS.Text = 1 Then
			AppSettings3.IsReady = True
		Else
			AppSettings3.IsReady = False
		End If
		If AppSettings3.IsReady = True Then
			If AppSettings3.IsRecording = False Then Exit Sub
			Dim yNFrames As Single
			yNFrames = Val(SampleIntervalLabel.Text)
			Dim k3 As Short
			' Each trace record holds _sampleCount samples plus four trailing Single values. The
			' first three of those carry latitude, longitude and elevation.
			k3 = _sampleCount + 4
			Dim RecWith As Double
			Dim RecHeigth As Double
			Dim buffer(k3 - 1) As Single
			RecWith = 0
			RecHeigth = 0

			Dim fred As Long
			Dim fval As Double
			Dim I1 As Integer
			Dim fd As Integer

			fd = FreeFile()
			FileOpen(fd, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

			ReDim _auxValuesA(EncoderState.TotalTraceCount)
			ReDim _auxValuesB(EncoderState.TotalTraceCount)
			ReDim _latitudes(EncoderState.TotalTraceCount)
			ReDim _longitudes(EncoderState.TotalTraceCount)
			ReDim _elevations(EncoderState.TotalTraceCount)
			ReDim _elevations(EncoderState.TotalTraceCount)
			ReDim _channelBuffer(EncoderState.TotalTraceCount)
			ReDim SignalBuffers.SegmentStarts(EncoderState.TotalTraceCount)

			My.Forms.MDIParent1.pbSave.Maximum = EncoderState.TotalTraceCount
			My.Forms.MDIParent1.pbSave.Minimum = 0
			My.Forms.MDIParent1.pbSave.Value = 0
			My.Forms.MDIParent1.pbSave.Visible = True
			My.Forms.MDIParent1.lblPS.Visible = True

			StatusMessages.StatusText = StringTable.DecodeString(78220)
			StatusMessages.Show2()
			My.Forms.MDIParent1.lblPS.Text = StatusMessages.Value2

			Application.DoEvents()

			Dim gps5 As GpsToolkit.GpsUtilities
			gps5 = CreateObject(StringTable.DecodeString(15089), "")
			gps5.RegistrationCode = StringTable.DecodeString(15140)


			If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
				_projection = New GpsToolkit.GpsProjection
				_datumParams = New GpsToolkit.GpsDatumParameters
				_datumParams.LoadFromId(4326)
			Else
				_projection = New GpsToolkit.GpsProjection
				_gridParams = New GpsToolkit.GpsGridParameters
				_gridParametersSecondary = New GpsToolkit.GpsGridParameters
				_gridParams.LoadFromId(AppSettings3.DataIndexValue)
				_gridParametersSecondary.LoadFromId(AppSettings3.SampleCount)
			End If

			For I = 0 To EncoderState.TotalTraceCount - 1
				' Offsets are 1-based bytes. With _sampleCount 512, a record is 516 Singles or
				' 2064 bytes, so trace 2 begins at byte 4129.
				fred = ((I * (_sampleCount + 4) * 4) + 1)

				My.Forms.MDIParent1.pbSave.Value = I
				' A record that would run past the end of the file stops the read, and every later
				' trace keeps a position of 0.
				If fred + ((_sampleCount + 4) * 4) - 1 > LOF(fd) Then
					Exit For
				End If

				FileGet(fd, buffer, fred)

				I1 = CInt(_sampleCount)
				fval = buffer(I1)
				_latitudes(I) = fval

				I1 = CInt(_sampleCount + 1)
				fval = buffer(I1)
				_longitudes(I) = fval

				I1 = CInt(_sampleCount + 2)
				fval = buffer(I1)
				_elevations(I) = fval

			Next I
			FileClose(fd)

			' Conversion runs only when both codes are nonzero. Otherwise the aux arrays stay
			' empty after the ReDim above.
			If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then

				My.Forms.MDIParent1.pbSave.Value = 0

				StatusMessages.StatusText = StringTable.DecodeString(78235)
				StatusMessages.Show2()
				My.Forms.MDIParent1.lblPS.Text = StatusMessages.Value2
				Application.DoEvents()

				' The first and last traces are skipped, so their aux entries are never filled.
				For I = 1 To EncoderState.TotalTraceCount - 2
					My.Forms.MDIParent1.pbSave.Value = I
					If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
						'Convert latlon84 to utm84
						_projection.Latitude = _latitudes(I)
						_projection.Longitude = _longitudes(I)
						_projection.ToUTM(_datumParams)
					ElseIf AppSettings3.DataIndexValue = 4121 And AppSettings3.SampleCount = 3021 Then
						_lastLatitude = _latitudes(I)
						_lastLongitude = _longitudes(I)
						ConvertToUtm()
					Else
						_projection.Latitude = _latitudes(I)
						_projection.Longitude = _longitudes(I)
						_projection.TransformGrid(_gridParams, _gridParametersSecondary)
					End If
					' ConvertToUtm gives this pair's northing and easting itself; the projection gives the others'.
					If Not (AppSettings3.DataIndexValue = 4121 And AppSettings3.SampleCount = 3021) Then
						_currentNorthing = _projection.Northing
						_currentEasting = _projection.Easting
					End If
					' Channel picks the precision. A value of 0 truncates toward zero with Fix, 1
					' to 3 apply their own format strings, and any other value leaves the entries
					' empty.
					If AppSettings3.Channel = 0 Then
						_auxValuesA(I) = Fix(_currentNorthing)
						_auxValuesB(I) = Fix(_currentEasting)
					End If
					If AppSettings3.Channel = 1 Then
						_auxValuesA(I) = Format(_currentNorthing, StringTable.DecodeString(15813))
						_auxValuesB(I) = Format(_currentEasting, StringTable.DecodeString(15813))
					End If
					If AppSettings3.Channel = 2 Then
						_auxValuesA(I) = Format(_currentNorthing, StringTable.DecodeString(15822))
						_auxValuesB(I) = Format(_currentEasting, StringTable.DecodeString(15822))
					End If
					If AppSettings3.Channel = 3 Then
						_auxValuesA(I) = Format(_currentNorthing, StringTable.DecodeString(15833))
						_auxValuesB(I) = Format(_currentEasting, StringTable.DecodeString(15833))
					End If
				Next
			End If

			FindGPS()
			' Until here, On Error Resume Next skips any failing statement. From here an error
			' jumps to L0, so one bad index leaves every later label unchanged.
			On Error GoTo L0
			' _firstIndex and _lastIndex index the position arrays, so they must lie within 0 to
			' TotalTraceCount.
			lblFirstM.Text = _firstIndex
			lblLastM.Text = _lastIndex
			lblStLon.Text = _longitudes(_firstIndex)
			lblStLat.Text = _latitudes(_firstIndex)
			lblEndLon.Text = _longitudes(_lastIndex)
			lblEndLat.Text = _latitudes(_lastIndex)

		End If
		Exit Sub
L0:
	End Sub
	''' <summary>
	''' Marks the first trace whose latitude and longitude are both nonzero. It then walks from
	''' _startIndex and marks each trace whose distance from the last marked point reaches Offset1,
	''' making that trace the new reference. A zero in either coordinate counts as a missing fix.
	''' Example: with Offset1 at 5 and distances of 2, 4 and 6 from the reference, only the third
	''' trace is marked, and later distances are measured from it.
	''' </summary>
	Sub ShowStepGPS()
		On Error Resume Next

		Dim I As Long
		Dim StartDistance As Double
		Dim dDistance As Double

		Dim yNFrames As Single
		yNFrames = Val(SampleIntervalLabel.Text)
			Dim Easting As Double
			Dim Northing As Double
			Easting = _latitudes(1)
			Northing = _longitudes(1)

		Dim sn As Double
		Dim se As Double

		Dim R As Double

		R = 6371 'radius of the earth in km

		' New projection objects replace any that UppdateGPS_positions left in these fields.
		_projection = New GpsToolkit.GpsProjection
		_gridParams = New GpsToolkit.GpsGridParameters
		_gridParametersSecondary = New GpsToolkit.GpsGridParameters

		Dim gps5 As GpsToolkit.GpsUtilities
		gps5 = CreateObject(StringTable.DecodeString(15089), "")
		gps5.RegistrationCode = StringTable.DecodeString(15140)

		ReDim _channelBuffer(EncoderState.TotalTraceCount)
			Easting = _latitudes(_startIndex)
			Northing = _longitudes(_startIndex)

		For I = 1 To EncoderState.TotalTraceCount - 1
			If _latitudes(I) <> 0 And _longitudes(I) <> 0 Then
					Easting = _latitudes(I)
					Northing = _longitudes(I)
				_channelBuffer(I) = 1
				SignalBuffers.SegmentStarts(I) = 1
				AppSettings3.GridXValues(I) = _latitudes(I)
				AppSettings3.GridYValues(I) = _longitudes(I)
				AppSettings3.TimeValues(I) = _elevations(I)
				_firstIndex = I
				Exit For
			End If
		Next      'try to find the 1st valid value
		sn = _latitudes(I)
		se = _longitudes(I)
			StartDistance = 0
		dDistance = 0
		' Starting again at _startIndex can measure the first marked trace against itself, giving
		' a distance of 0, below any positive Offset1.
		For I = _startIndex To EncoderState.TotalTraceCount - 1
			If _latitudes(I) <> 0 And _longitudes(I) <> 0 Then
				sn = _latitudes(I)
				se = _longitudes(I)
				dDistance = gps5.CalculateDistance(Easting, Northing, sn, se)
				If dDistance >= AppSettings3.Offset1 Then
					dDistance = 0
					Easting = _latitudes(I)
					Northing = _longitudes(I)
					' _firstIndex is set here only while it still holds 0, so a start already
					' found by the first loop is kept.
					If _firstIndex = 0 Then
						_firstIndex = I
					End If
					_channelBuffer(I) = 1
					SignalBuffers.SegmentStarts(I) = 1

					AppSettings3.GridXValues(I) = _latitudes(I)
					AppSettings3.GridYValues(I) = _longitudes(I)
					AppSettings3.TimeValues(I) = _elevations(I)

					' After the loop, _lastIndex holds the last trace that was marked.
					_lastIndex = I
				End If
			End If
		Next I
	End Sub

End Class

End Namespace
