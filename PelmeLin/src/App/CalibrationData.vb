' Reads a key/value text file that sits beside the input file, then turns the binary input into a
' work file of 4-byte floats with event traces marked. Initialize builds the key/value file path
' and the events file path from the lowercased input name, and calls ReadIcsFile only when the
' key/value file exists. ReadIcsFile scans that file once per key, in seven passes, filling module
' fields and EncoderState values. It then calls ComputeSpectrumLength, ReadEventPositions and
' CompressData in that order, because each step uses values the earlier ones set. Module fields
' such as samplesPerTrace, frameBuffer, the range bounds, timeStep and eventsFilePath carry state
' between these steps.
Option Strict Off
Option Explicit On

Imports MathLibX
Namespace App
Module CalibrationData
	'Модуль 29 - Открытие ICS

	Dim icsFileName As String
	Dim sourceFileName As String
	Public _dataFilePath As String
	''' <summary>
	''' Holds one trace of 16-bit samples. ReadIcsFile sizes it to samplesPerTrace elements, so each
	''' FileGet in CompressData reads exactly samplesPerTrace * 2 bytes.
	''' </summary>
	Dim frameBuffer() As Short
	Public _channelCount As Short
	Public _frameStride As Short
	Dim samplesPerTrace As Short
	''' <summary>
	''' Used only by CreateEmptyTmpFile.
	''' </summary>
	Dim tmpFileNumber As Integer
	''' <summary>
	''' outputStream, byteIndex and sampleBytes are used by CompressData when it writes each sample
	''' as four bytes.
	''' </summary>
	Dim outputStream As System.IO.FileStream
	Dim byteIndex As Long
	Dim sampleBytes() As Byte
	''' <summary>
	''' rangeEnd, rangeStart and timeStep are filled by header passes. CompressData derives timeStep
	''' from the range when the step is zero.
	''' </summary>
	Dim rangeEnd As Single = 0
	Dim timeStep As Single = 0 ' dT
	Dim rangeStart As Single = 0
	''' <summary>
	''' Built in Initialize and read by ReadEventPositions. If no file exists at this path, no
	''' events are read.
	''' </summary>
	Dim eventsFilePath As String = Nothing

	Public Sub Initialize() ' Открытие ICS
		Dim parentPath As String
		' Only used to read the input length. The file is closed again at once.
		Dim fileNumber As Integer = FreeFile()
		Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
		System.Globalization.CultureInfo.DefaultThreadCurrentCulture = culture

		AppSettings3.Gain = 0
		' LoadedFileLength receives the length of the source file in bytes.
		FileOpen(fileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
		EncoderState.LoadedFileLength = LOF(fileNumber)
		FileClose(fileNumber)

		parentPath = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)
		sourceFileName = LCase(My.Computer.FileSystem.GetName(EncoderState.InputFilePath))
		eventsFilePath = parentPath & StringTable.DecodeString(11907) & sourceFileName.Replace(StringTable.DecodeString(67029), StringTable.DecodeString(67036))
		icsFileName = sourceFileName.Replace(StringTable.DecodeString(67029), StringTable.DecodeString(67043))
		BinaryConverter.DerivedFilePath = LCase(parentPath & StringTable.DecodeString(11907) & icsFileName) ' Полный путь к ICS файлу

		' Every header pass in ReadIcsFile reopens this path.
		_dataFilePath = BinaryConverter.DerivedFilePath
		AppState.IsLoaded = False 'выключение видимости сигнала перед загрузкой файла
		' Without the header file nothing is loaded and LoadSucceeded stays False.
		If System.IO.File.Exists(_dataFilePath) Then
			' Matches the Short frameBuffer, which holds 2 bytes per sample.
			EncoderState.SampleBitDepth = 16
			ReadIcsFile()
		Else
			' The message shows the decoded text followed by the missing path.
			Dim result As MsgBoxResult = MsgBox(StringTable.DecodeString(67050) & _dataFilePath, MsgBoxStyle.Critical)
			EncoderState.LoadSucceeded = False
		End If
	End Sub


	''' <summary>
	''' Each pass takes a line's key as the text before the first separator, with one string
	''' removed, and matches it case-insensitively with Contains. The value is everything after the
	''' separator. Because every line is scanned, a later matching line overwrites an earlier one.
	''' </summary>
	Private Sub ReadIcsFile() ' Чтение файла ICS
		' Any failure while reading or converting a header value ends here. LoadSucceeded and WorkFilePath are
		' then cleared, and the message is shown only if StopRequested is False.
		On Error GoTo L0
		Dim scaleValue As Single
		Dim line As String
		Dim separatorIndex As Short
		Dim charIndex As Short
		Dim currentChar As Char = Nothing
		Dim token As String = Nothing
		EncoderState.ByteCode01 = 11
		Dim reader As New System.IO.StreamReader(_dataFilePath)
		Dim replacedText As String
		Do While reader.Peek <> -1
			line = reader.ReadLine
			If line <> Nothing Then
				token = Nothing
				separatorIndex = line.IndexOf(StringTable.DecodeString(16000))
				' When a line has no separator, IndexOf gives -1, this loop does not run, and the
				' key stays empty.
				For charIndex = 0 To separatorIndex - 1
					currentChar = line.Substring(charIndex, 1)
					token = token & currentChar
				Next charIndex
				token = Replace(token, StringTable.DecodeString(3773), Nothing)
				If UCase(token).Contains(StringTable.DecodeString(67117)) Then
					token = Nothing
					For charIndex = separatorIndex + 1 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						token = token & currentChar
					Next charIndex

					' CShort raises an error on non-numeric text or on values above 32767, which
					' jumps to L0.
					samplesPerTrace = CShort(token)

					ReDim frameBuffer(samplesPerTrace - 1)
				End If
			End If
		Loop
		reader.Close()

		' The passes run one after another. The scale pass below reads TimeRangeNs, so the
		' time-range pass must come first.
		reader = New System.IO.StreamReader(_dataFilePath)
		Do While reader.Peek <> -1
			line = reader.ReadLine
			If line <> Nothing Then
				token = Nothing
				separatorIndex = line.IndexOf(StringTable.DecodeString(16000))
				For charIndex = 0 To separatorIndex - 1
					currentChar = line.Substring(charIndex, 1)
					token = token & currentChar
				Next charIndex
				token = Replace(token, StringTable.DecodeString(3773), Nothing)
				If UCase(token).Contains(StringTable.DecodeString(67132)) Then
					token = Nothing
					For charIndex = separatorIndex + 1 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						token = token & currentChar
					Next charIndex
					' When UsesDecimalComma is False, one separator string is swapped for another before
					' CSng parses the value. The same swap is repeated in every numeric pass
					' below.
					If EncoderState.UsesDecimalComma = False Then
						If token.Contains(StringTable.DecodeString(4852)) Then
							replacedText = token.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
							token = replacedText
						End If
					End If

					EncoderState.TimeRangeNs = CSng(token)
				End If
			End If
		Loop
		reader.Close()

		reader = New System.IO.StreamReader(_dataFilePath)
		Do While reader.Peek <> -1
			line = reader.ReadLine
			If line <> Nothing Then
				token = Nothing
				separatorIndex = line.IndexOf(StringTable.DecodeString(16000))
				For charIndex = 0 To separatorIndex - 1
					currentChar = line.Substring(charIndex, 1)
					token = token & currentChar
				Next charIndex
				token = Replace(token, StringTable.DecodeString(3773), Nothing)
				If UCase(token).Contains(StringTable.DecodeString(67153)) Then
					token = Nothing
					For charIndex = separatorIndex + 1 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						token = token & currentChar
					Next charIndex
					If EncoderState.UsesDecimalComma = False Then
						If token.Contains(StringTable.DecodeString(4852)) Then
							replacedText = token.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
							token = replacedText
						End If
					End If

					scaleValue = CSng(token)
					If EncoderState.TimeRangeNs = 0 Then
						' Used only when the earlier key left TimeRangeNs at zero, so that pass must
						' run first. With 512 samples and a value of 5 this gives 512 / 5 * 1000 =
						' 102400.
						EncoderState.TimeRangeNs = CSng(samplesPerTrace / scaleValue * 1000.0) 'пересчет из мВ в В
					End If
				End If
			End If
		Loop
		reader.Close()

		reader = New System.IO.StreamReader(_dataFilePath)
		Do While reader.Peek <> -1
			line = reader.ReadLine
			If line <> Nothing Then
				token = Nothing
				separatorIndex = line.IndexOf(StringTable.DecodeString(16000))
				For charIndex = 0 To separatorIndex - 1
					currentChar = line.Substring(charIndex, 1)
					token = token & currentChar
				Next charIndex
				token = Replace(token, StringTable.DecodeString(3773), Nothing)
				If UCase(token).Contains(StringTable.DecodeString(67172)) Then
					token = Nothing
					For charIndex = separatorIndex + 1 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						token = token & currentChar
					Next charIndex
					If EncoderState.UsesDecimalComma = False Then
						If token.Contains(StringTable.DecodeString(4852)) Then
							replacedText = token.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
							token = replacedText
						End If
					End If

					rangeEnd = CSng(token)
				End If
			End If
		Loop
		reader.Close()

		reader = New System.IO.StreamReader(_dataFilePath)
		Do While reader.Peek <> -1
			line = reader.ReadLine
			If line <> Nothing Then
				token = Nothing
				separatorIndex = line.IndexOf(StringTable.DecodeString(16000))
				For charIndex = 0 To separatorIndex - 1
					currentChar = line.Substring(charIndex, 1)
					token = token & currentChar
				Next charIndex
				token = Replace(token, StringTable.DecodeString(3773), Nothing)
				If UCase(token).Contains(StringTable.DecodeString(67197)) Then
					token = Nothing
					For charIndex = separatorIndex + 1 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						token = token & currentChar
					Next charIndex
					If EncoderState.UsesDecimalComma = False Then
						If token.Contains(StringTable.DecodeString(4852)) Then
							replacedText = token.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
							token = replacedText
						End If
					End If

					rangeStart = CSng(token)
				End If
			End If
		Loop
		reader.Close()
		reader = New System.IO.StreamReader(_dataFilePath)
		Do While reader.Peek <> -1
			line = reader.ReadLine
			If line <> Nothing Then
				token = Nothing
				separatorIndex = line.IndexOf(StringTable.DecodeString(16000))
				For charIndex = 0 To separatorIndex - 1
					currentChar = line.Substring(charIndex, 1)
					token = token & currentChar
				Next charIndex
				token = Replace(token, StringTable.DecodeString(3773), Nothing)
				If UCase(token).Contains(StringTable.DecodeString(67224)) Then
					token = Nothing
					For charIndex = separatorIndex + 1 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						token = token & currentChar
					Next charIndex
					If EncoderState.UsesDecimalComma = False Then
						If token.Contains(StringTable.DecodeString(4852)) Then
							replacedText = token.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
							token = replacedText
						End If
					End If

					' CInt rounds a fractional value instead of truncating it, so 999.5 becomes
					' 1000.
					EncoderState.TotalTraceCount = CInt(token)
				End If
			End If
		Loop
		reader.Close()

		reader = New System.IO.StreamReader(_dataFilePath)
		Do While reader.Peek <> -1
			line = reader.ReadLine
			If line <> Nothing Then
				token = Nothing
				separatorIndex = line.IndexOf(StringTable.DecodeString(16000))
				For charIndex = 0 To separatorIndex - 1
					currentChar = line.Substring(charIndex, 1)
					token = token & currentChar
				Next charIndex
				token = Replace(token, StringTable.DecodeString(3773), Nothing)
				If UCase(token).Contains(StringTable.DecodeString(67243)) Then
					token = Nothing
					For charIndex = separatorIndex + 1 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						token = token & currentChar
					Next charIndex
					If EncoderState.UsesDecimalComma = False Then
						If token.Contains(StringTable.DecodeString(4852)) Then
							replacedText = token.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
							token = replacedText
						End If
					End If

					' A non-zero step gives ScansPerMeter directly, so 0.05 gives 20. CompressData
					' recomputes ScansPerMeter from timeStep afterwards in all cases.
					timeStep = CSng(token)
					If timeStep <> 0 Then
						EncoderState.ScansPerMeter = 1 / timeStep
					Else
						' With a zero step this only warns when the range start is above the end.
						' The step is still derived later from rangeEnd - rangeStart.
						If rangeStart > rangeEnd Then ' значения амплитуды
							MsgBox(StringTable.DecodeString(67276), MsgBoxStyle.Critical)
						End If
					End If
				End If
			End If
		Loop
		reader.Close()

		' TimeRangeNs is taken in nanoseconds. With 512 samples over 100 this gives 512 / 100e-9 =
		' 5.12e9.
		EncoderState.Precision01 = samplesPerTrace / (EncoderState.TimeRangeNs * 0.000000001) 'частота дискретизации
		' 32767 is the largest Short. CompressData writes its negative as the event marker.
		EncoderState.AmplitudeMax = 32767
		EncoderState.Factor07 = 32768
		'вычисление длины спектра
		ComputeSpectrumLength()

		' Fills ItemIds and StartTicks, which CompressData uses to mark events. It compares
		' against TotalTraceCount, so it must run after that pass.
		ReadEventPositions()

		CompressData()

		EncoderState.Factor08 = 6 + 0 'смещение от начала  файла до формы сигнала в столбиках
		EncoderState.FileChannelCount = 1 'номер канала открываемого файла

		Exit Sub
' ReadEventPositions has no handler of its own, so a conversion error there also ends up here.
' CompressData handles its own errors.
L0:
		If EncoderState.StopRequested = False Then
			MsgBox(StringTable.DecodeString(22145), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
		End If
		EncoderState.LoadSucceeded = False
		EncoderState.WorkFilePath = ""
		Exit Sub
	End Sub

	''' <summary>
	''' Writes a single byte of 255 at position 1 of WorkFilePath, which creates the file if it is
	''' missing. Any exception closes the file number and returns without a message.
	''' </summary>
	Private Sub CreateEmptyTmpFile() ' Создание пустого tmp файла
		Dim fillByte As Byte = 255

		Try
			tmpFileNumber = FreeFile() + 10

			FileOpen(tmpFileNumber, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

			FilePut(tmpFileNumber, fillByte, 1)

			FileClose(tmpFileNumber)

		Catch ex As Exception
			FileClose(tmpFileNumber)

			Return
		End Try
	End Sub

	Private Sub ReadEventPositions() ' Ввод позиций событий
		Dim line As String
		Dim charIndex As Short
		Dim token As String
		Dim currentChar As String
		Dim lineIndex As Short

		If System.IO.File.Exists(eventsFilePath) Then

			Dim reader As New System.IO.StreamReader(eventsFilePath)

			line = ""
			lineIndex = 0
			EncoderState.MarkerCount = 0
			PlotSettings.LastDrawTicks = 0
			PlotSettings.StartTicks = 0
			' Starts at -1 so the first accepted event lands at index 0. If nothing is accepted,
			' ItemIds keeps one default element, but StartTicks stays 0 and CompressData marks
			' nothing.
			Dim eventCounter As Integer = -1 ' счетчик событий
			ReDim BinaryDataLoader.ItemIds(0)

			Do While reader.Peek <> -1

				line = reader.ReadLine

				If lineIndex > 0 Then

					token = Nothing
					For charIndex = 0 To line.Length - 1
						currentChar = line.Substring(charIndex, 1)
						If currentChar = StringTable.DecodeString(67546) Then Exit For
						If currentChar <> StringTable.DecodeString(67546) Then token = token & currentChar
					Next charIndex
					'если строка не пустая
					If token <> Nothing Then
						' And evaluates both conversions, so non-numeric text raises an error
						' here.
						If CDbl(token) < EncoderState.TotalTraceCount And CDbl(token) > 0 Then
							eventCounter = eventCounter + 1
							ReDim Preserve BinaryDataLoader.ItemIds(eventCounter)
							' CLng rounds a fractional position, so 10.6 becomes 11.
							BinaryDataLoader.ItemIds(eventCounter) = CLng(token)
							PlotSettings.StartTicks = PlotSettings.StartTicks + 1
						End If
					End If
				End If

				lineIndex = lineIndex + 1

			Loop

			reader.Close()

		End If

	End Sub

	''' <summary>
	''' Reads TotalTraceCount traces from InputFilePath and writes each one as SampleCount Singles
	''' plus four zero Singles to WorkFilePath. It then reopens the work file and overwrites the
	''' first float of every event trace with -AmplitudeMax.
	''' </summary>
	Private Sub CompressData() ' Сжатие
		Dim readPosition As Long
		Dim frameIndex As Long
		Dim sampleValue As Single
		Dim sampleIndex As Long
		Dim padIndex As Long
		Dim writePosition As Long = 0
		Dim fileNumber As Integer
		Dim recordNumber As Long
		On Error GoTo L0
		' A missing step is derived from the range and the trace count. With a range of 0 to 100
		' and 1000 traces the step is 0.1 and ScansPerMeter is 10.
		If timeStep = 0 Then timeStep = (rangeEnd - rangeStart) / EncoderState.TotalTraceCount
		EncoderState.ScansPerMeter = 1 / timeStep

		My.Forms.MDIParent1.PrBar.Minimum = 0
		' Value runs from 1 to TotalTraceCount, so the maximum needs one extra step.
		My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
		My.Forms.MDIParent1.PrBar.Value = 1
		My.Forms.MDIParent1.PrBar.Visible = True
		StatusMessages.StatusText = StringTable.DecodeString(16123)
		StatusMessages.Show2()
		' The label text is the status text, a separator, and then the count.
		My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.TotalTraceCount)

		StatusMessages.StatusText = StringTable.DecodeString(22062)
		StatusMessages.Show2()
		My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & CStr(EncoderState.MarkerCount)

		My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

		fileNumber = FreeFile()
		FileOpen(fileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read) 'открытие ICS файла для чтения

		recordNumber = 1
		' OpenWrite does not truncate an existing file, so SetLength(0) clears old content that
		' could be longer than the new output.
		outputStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)
		outputStream.SetLength(0)

		For frameIndex = 0 To EncoderState.TotalTraceCount - 1
			' DoEvents lets a Stop click set StopRequested. The flag is checked once per trace.
			System.Windows.Forms.Application.DoEvents()

			If EncoderState.StopRequested = True Then
				' The work path is cleared and the file handles are closed before leaving the
				' loop. The StopRequested check after the loop then skips event marking.
				EncoderState.WorkFilePath = ""
				FileClose(fileNumber)
				outputStream.Close()
				outputStream.Dispose()

				EncoderState.LoadSucceeded = False
				My.Forms.MDIParent1.PrBar.Visible = False
				My.Forms.MDIParent1.Cursor = Cursors.Default
				Exit For
			End If

			My.Forms.MDIParent1.PrBar.Value = frameIndex + 1
			' Positions are 1-based and each trace is samplesPerTrace 2-byte values. With 512
			' samples, trace 3 starts at 512 * 2 * 3 + 1 = 3073.
			readPosition = samplesPerTrace * 2 * frameIndex + 1
			' With an array argument, FileGet reads as many elements as the array holds, which is
			' one full trace.
			FileGet(fileNumber, frameBuffer, readPosition)

			' Only the first SampleCount samples are written, a multiple of 4. Any remainder of the
			' trace is dropped, so the record length here must match the stride used when events
			' are marked.
			For sampleIndex = 0 To EncoderState.SampleCount - 1
				' Each Short is widened to Single, so GetBytes yields four bytes per sample.
				sampleValue = frameBuffer(sampleIndex)
				sampleBytes = System.BitConverter.GetBytes(sampleValue)

				For byteIndex = 0 To 3
					outputStream.WriteByte(sampleBytes(byteIndex))
				Next byteIndex

			Next sampleIndex

			' Four zero floats, 16 bytes, end each record. This is the +4 in the marker offset
			' below.
			For padIndex = 0 To 3
				sampleValue = 0
				sampleBytes = System.BitConverter.GetBytes(sampleValue)

				For byteIndex = 0 To 3
					outputStream.WriteByte(sampleBytes(byteIndex))
				Next byteIndex

			Next padIndex

		Next frameIndex

		My.Forms.MDIParent1.PrBar.Visible = False
		FileClose(fileNumber)
		outputStream.Close()

		' LoadSucceeded becomes True only on a run that was not stopped. MarkerCount then takes
		' the number of accepted events.
		If EncoderState.StopRequested = False Then
			'При нажатии кнопки Stop сжатие прерывается, но тогда применяется ranee файл
			EncoderState.LoadSucceeded = True
			EncoderState.MarkerCount = CInt(PlotSettings.StartTicks)

			fileNumber = FreeFile()

			' Reopened in Binary mode so that FilePut can overwrite single floats in place.
			FileOpen(fileNumber, EncoderState.WorkFilePath, OpenMode.Binary) ' открытие tmp файла для записи уровня события

			sampleValue = 0.0#
			' sampleValue is a Single, so each FilePut writes four bytes holding -32767.
			sampleValue = EncoderState.AmplitudeMax * (-1)
			If PlotSettings.StartTicks <> 0 Then

				For frameIndex = 0 To PlotSettings.StartTicks - 1
					' Each output record holds SampleCount + 4 floats of 4 bytes. With SampleCount = 512 and
					' an event at trace 10 this gives 10 * 516 * 4 + 1 = 20641, the first sample
					' of that trace, which is overwritten with -32767.
					writePosition = BinaryDataLoader.ItemIds(frameIndex) * (EncoderState.SampleCount + 4) * 4 + 1
					FilePut(fileNumber, sampleValue, writePosition)

				Next frameIndex

			End If

			FileClose(fileNumber)
		End If

		Exit Sub
L0:
		' Unlike the handler in ReadIcsFile, this one shows the message whatever the value of
		' StopRequested.
		MsgBox(StringTable.DecodeString(22145), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
		EncoderState.LoadSucceeded = False
		EncoderState.WorkFilePath = ""
		FileClose(fileNumber)
		Exit Sub
	End Sub

	''' <summary>
	''' Rounds samplesPerTrace down to a multiple of 4 for SampleCount. 512 stays 512, while 514
	''' gives Fix(128.5) * 4 = 512. The two conditions are opposites, so exactly one branch runs.
	''' Int29 keeps the unrounded count.
	''' </summary>
	Private Sub ComputeSpectrumLength() ' Вычисление длины спектра

		If samplesPerTrace / 4 = Fix(samplesPerTrace / 4) Then
			EncoderState.SampleCount = samplesPerTrace
		End If

		If samplesPerTrace / 4 <> Fix(samplesPerTrace / 4) Then
			Dim quarterCount As Short
			quarterCount = CShort(Fix(samplesPerTrace / 4))
			EncoderState.SampleCount = quarterCount * 4

		End If
		EncoderState.Int29 = samplesPerTrace
	End Sub

End Module
End Namespace
