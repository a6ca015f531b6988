' Turns a GPR survey's binary trace file into a work file of Single samples, one trace after
' another. Each trace is followed by four Singles: latitude, longitude and altitude from the
' navigation file and a zero, or four zeros when no positions are used. After the traces are
' written, the first sample of each marked trace is overwritten with the negated peak amplitude.
' Execute derives the sibling data, navigation (.LQH) and marker (.LQL) paths from the header
' file, and ReadHeader pulls the sample count, bit depth and timing values and computes
' TotalTraceCount. ProcessTrackData then sets positions at marker traces, interpolates them
' between markers and copies them out to both ends, before handing off to Convert16BitData or
' Convert32BitData. All steps share state through the module fields and EncoderState,
' AppSettings3, PlotSettings and BinaryDataLoader, so ReadHeader must run before ProcessTrackData.
Imports System.IO

Namespace App
''' <summary>
''' Converts a survey's GPR data file into Single samples in WorkFilePath, adding positions and marker
''' stamps, with state shared across the steps through module-level fields.
''' </summary>
Module TrackFileProcessor
    ''' <summary>
    ''' Output stream for the work file. Whichever converter runs opens and truncates it, and closes
    ''' it before the marker pass reopens the same file by file number.
    ''' </summary>
    Dim outputStream As FileStream
    Dim byteIndex As Long
    ''' <summary>
    ''' Scratch bytes of one Single from BitConverter.GetBytes, reused for every value written, with
    ''' byteIndex walking its four bytes; both are shared by the two converters.
    ''' </summary>
    Dim valueBytes As Byte()
    ''' <summary>
    ''' Set by ReadHeader from the first nonempty line of the header file. It holds the text after
    ''' that line's first comma when the line contains CHANNELPROPERTIES, and the whole line
    ''' otherwise.
    ''' </summary>
    Public ExtractedName As String
    ''' <summary>
    ''' Paths derived in Execute from InputFilePath; sourceFilePath is the header file itself, which
    ''' ReadHeader reads again as text.
    ''' </summary>
    Dim navigationFilePath, markerFilePath, folderPath, gprDataFilePath, sourceFileName, sourceFilePath As String
    Dim reservedInt1, reservedInt2 As Integer
    Dim reservedSingle As Single
    ''' <summary>
    ''' Line most recently read by any of the text loops. ParseNavigationLine takes its input from
    ''' here, so this must be set before each call.
    ''' </summary>
    Dim currentLine As String
    ''' <summary>
    ''' GPS fixes in the order ParseNavigationLine finds them, one slot per fix rather than per
    ''' line, indexed 0 to positionIndex.
    ''' </summary>
    Dim latitudes(), longitudes(), altitudes() As Double
    ''' <summary>
    ''' positionIndex is the index of the last stored fix and is -1 before the first. lineCount is
    ''' reset by the marker and header loops but not by the navigation loop.
    ''' </summary>
    Dim lineCount, positionIndex As Long
    ''' <summary>
    ''' Marker trace numbers from the LQL file in file order, which InterpolatePositions pairs as
    ''' neighbours.
    ''' </summary>
    Dim markerTraces() As Long
    Dim reservedDouble1, reservedDouble2 As Double
    ''' <summary>
    ''' ReadHeader sets this on each of its paths and Execute checks it right after, so the initial
    ''' True is overwritten before it is read.
    ''' </summary>
    Dim headerValid As Boolean = True
    ''' <summary>
    ''' Folder of the header file, used only while Execute builds paths and cleared afterwards.
    ''' </summary>
    Dim parentPath As String = Nothing

    ''' <summary>
    ''' Derives the data, navigation and marker file names from the header file in InputFilePath, loads the
    ''' markers, reads the header and runs the conversion. Every failure shown here sets LoadSucceeded to
    ''' False.
    ''' </summary>
    Public Sub Execute()
        ' Sets en-US as the default thread culture; the header and navigation values parsed later
        ' use '.' as the decimal mark.
        Dim culture As New System.Globalization.CultureInfo("en-US")

        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = culture
        EncoderState.FileChannelCount = 1
        parentPath = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)
        folderPath = parentPath
        sourceFileName = My.Computer.FileSystem.GetName(EncoderState.InputFilePath)
        ' The data file name comes from the header name: "Line1_LQGData" becomes "Line1_GPRData",
        ' and "Line1.LQG" becomes "Line1_GPRData" with no extension.
        If sourceFileName.Contains("_LQGData") Then
            gprDataFilePath = parentPath & "\" & sourceFileName.Replace("_LQGData", "_GPRData")
        Else
            gprDataFilePath = parentPath & "\" & sourceFileName.Replace(".LQG", "_GPRData")
        End If
        sourceFilePath = parentPath & "\" & sourceFileName


        ' Without the data file nothing else runs and LoadSucceeded reports failure; the message
        ' box result is not used.
        If File.Exists(gprDataFilePath) = Not True Then
            Dim answer = MsgBox("GPR file for analysis was not found! Please select if the file is an extension of the .LQG file or choose another .LQG file for analysis.")
            EncoderState.LoadSucceeded = False
        Else
            ' Navigation and marker files sit beside the header: "Line1.LQG" gives "Line1.LQH" and
            ' "Line1.LQL", and "Line1_LQGData" gives "Line1_GPRData.LQH" and "Line1_GPRData.LQL".
            If sourceFileName.Contains("_LQGData") Then
                navigationFilePath = parentPath & "\" & sourceFileName.Replace("_LQGData", "_GPRData.LQH")
                markerFilePath = parentPath & "\" & sourceFileName.Replace("_LQGData", "_GPRData.LQL")
            Else
                navigationFilePath = parentPath & "\" & sourceFileName.Replace(".LQG", ".LQH")
                markerFilePath = parentPath & "\" & sourceFileName.Replace(".LQG", ".LQL")
            End If

            ' Positions are used only when both the navigation and the marker files exist. IsReady
            ' then steers ProcessTrackData and both converters.
            If File.Exists(navigationFilePath) = True Then
                If File.Exists(markerFilePath) = True Then
                    AppSettings3.IsReady = True
                Else
                    AppSettings3.IsReady = False
                End If
            Else
                AppSettings3.IsReady = False
            End If

            ' With no positions but an existing marker file, the markers are read here into
            ' ItemIds, with StartTicks as their count. In the ready case they are read later in
            ' ProcessTrackData instead.
            If AppSettings3.IsReady = Not True Then
                If System.IO.File.Exists(markerFilePath) = True Then
                    Dim markerReader As StreamReader = New StreamReader(markerFilePath)
                    Dim markerValues As Long()

                    currentLine = ""
                    lineCount = 0
                    PlotSettings.StartTicks = 0
                    Do While markerReader.Peek <> -1
                        currentLine = markerReader.ReadLine()
                        ReDim Preserve markerValues(lineCount)
                        ' Val reads the leading number of the line, so "120 extra" gives 120, and
                        ' a blank or non-numeric line gives 0, which adds a marker at trace 0.
                        markerValues(lineCount) = Val(currentLine)

                        ReDim Preserve BinaryDataLoader.ItemIds(PlotSettings.StartTicks)
                        BinaryDataLoader.ItemIds(PlotSettings.StartTicks) = Val(currentLine)
                        PlotSettings.StartTicks = PlotSettings.StartTicks + 1
                        lineCount = lineCount + 1
                    Loop
                End If
            End If

            parentPath = Nothing
            ' Nothing counts as loaded until a conversion finishes, so a header or data file that
            ' cannot be read leaves LoadSucceeded False.
            EncoderState.LoadSucceeded = False
            ' ReadHeader fills SampleCount, SampleBitDepth and TotalTraceCount, which
            ' ProcessTrackData and the converters depend on, and sets headerValid.
            ReadHeader()
            If headerValid = Not True Then
                Dim answer = MsgBox("LQG file contained no suitable information! please make sure the LQG file specified was involved in this acquisition and if so, it must contain the metadata information CHANNPROP")
                EncoderState.LoadSucceeded = False
            Else
                AppState.IsLoaded = False
                ProcessTrackData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds per-trace positions when IsReady, then runs the converter that matches
    ''' SampleBitDepth. For any other depth nothing is converted, and LoadSucceeded stays False from
    ''' Execute.
    ''' </summary>
    Private Sub ProcessTrackData()

        ' Runtime errors here resume at the next statement, so a malformed line or an out-of-range
        ' index leaves values unset rather than ending the load.
        On Error Resume Next

        If AppSettings3.IsReady Then

            ReDim latitudes(0)
            ReDim longitudes(0)
            ReDim altitudes(0)
            ' Starts at -1 so the first fix ParseNavigationLine stores lands at index 0.
            positionIndex = -1

            Dim navigationReader As StreamReader = New StreamReader(navigationFilePath)


            currentLine = ""
            Do While navigationReader.Peek <> -1
                currentLine = navigationReader.ReadLine()

                ParseNavigationLine()

                lineCount = lineCount + 1
            Loop
            navigationReader.Dispose()


            Dim traceIndices(0) As Long

            ' In the ready case the markers are read here into three lists at once. traceIndices
            ' places the fixes, ItemIds with StartTicks drives the marker stamps, and markerTraces
            ' feeds the interpolation.
            Dim markerReader As StreamReader = New StreamReader(markerFilePath)
            currentLine = ""
            lineCount = 0
            PlotSettings.StartTicks = 0


            Do While markerReader.Peek <> -1
                currentLine = markerReader.ReadLine()
                ReDim Preserve traceIndices(lineCount)
                traceIndices(lineCount) = Val(currentLine)

                ReDim Preserve BinaryDataLoader.ItemIds(PlotSettings.StartTicks)
                BinaryDataLoader.ItemIds(PlotSettings.StartTicks) = Val(currentLine)
                PlotSettings.StartTicks = PlotSettings.StartTicks + 1

                ReDim Preserve markerTraces(lineCount)
                markerTraces(lineCount) = Val(currentLine)

                lineCount = lineCount + 1
            Loop


            ' The position arrays get TotalTraceCount + 1 zeroed slots, indices 0 to
            ' TotalTraceCount. A zero latitude or longitude is what InterpolatePositions treats as
            ' having no position.
            ReDim AppSettings3.PowerValues(EncoderState.TotalTraceCount)
            ReDim AppSettings3.PowerSamples(EncoderState.TotalTraceCount)
            ReDim AppSettings3.ScratchValues(EncoderState.TotalTraceCount)

            Dim index As Integer
            ' Traces from 0 up to the first marker take the first fix, so the start of the line is
            ' not left at zero. If the first marker is 5, traces 0 to 5 get fix 0.
            For index = 0 To Math.Min(traceIndices(0), UBound(AppSettings3.PowerValues))
                AppSettings3.PowerValues(index) = latitudes(0)
                AppSettings3.PowerSamples(index) = longitudes(0)
                AppSettings3.ScratchValues(index) = altitudes(0)
            Next

            Dim traceIndex As Long
            Dim fillIndex As Integer
            For index = 0 To UBound(traceIndices)
                traceIndex = traceIndices(index)
                ' Markers outside 0 to TotalTraceCount - 1 are skipped. The k-th marker line takes the k-th
                ' GPS fix, so the LQL and LQH files must list them in the same order.
                If traceIndex >= 0 And traceIndex < EncoderState.TotalTraceCount Then
                    AppSettings3.PowerValues(traceIndex) = latitudes(index)
                    AppSettings3.PowerSamples(traceIndex) = longitudes(index)
                    AppSettings3.ScratchValues(traceIndex) = altitudes(index)
                End If
            Next
            ' After the loop, traceIndex still holds the last marker's trace, so every trace after
            ' it repeats that marker's position.
            For fillIndex = traceIndex + 1 To EncoderState.TotalTraceCount - 1
                AppSettings3.PowerValues(fillIndex) = AppSettings3.PowerValues(traceIndex)
                AppSettings3.PowerSamples(fillIndex) = AppSettings3.PowerSamples(traceIndex)
                AppSettings3.ScratchValues(fillIndex) = AppSettings3.ScratchValues(traceIndex)
            Next

            ' Runs after the marker slots are filled, because it reads the positions stored at
            ' each marker pair.
            InterpolatePositions()

        End If

        ' Convert16BitData resets AmplitudeMax to zero before scanning, so the 32767 set here does
        ' not reach the marker value.
        If EncoderState.SampleBitDepth = 16 Then
            EncoderState.AmplitudeMax = 32767
            EncoderState.Factor07 = 32768
            Convert16BitData()
        End If

        If EncoderState.SampleBitDepth = 32 Then
            ' Zero makes Convert32BitData search the samples for a peak, which it does only while
            ' AmplitudeMax is still zero.
            EncoderState.AmplitudeMax = 0.0
            Convert32BitData()
        End If
    End Sub

    Private Sub InterpolatePositions()
        'Interpolate GPS positions between the marked traces

        Dim markerIndex As Long
        ' Neighbours are paired in file order, so markers must ascend. A pair whose end is not
        ' after its start fails the traceSpan test, and with fewer than two markers the loop does
        ' not run.
        For markerIndex = 0 To UBound(markerTraces) - 1
            Dim startTrace As Long = markerTraces(markerIndex)
            Dim endTrace As Long = markerTraces(markerIndex + 1)
            ' A span is filled only when its end trace is in range with a nonzero latitude or
            ' longitude and its start has both nonzero, so south and west (negative) fixes are
            ' interpolated too. Altitude is not interpolated.
            If startTrace >= 0 AndAlso endTrace <= UBound(AppSettings3.PowerValues) AndAlso (AppSettings3.PowerValues(endTrace) <> 0.0 Or AppSettings3.PowerSamples(endTrace) <> 0.0) Then
                If AppSettings3.PowerValues(startTrace) <> 0.0 And AppSettings3.PowerSamples(startTrace) <> 0.0 Then
                    Dim latitudeDelta As Double = AppSettings3.PowerValues(endTrace) - AppSettings3.PowerValues(startTrace)
                    Dim longitudeDelta As Double = AppSettings3.PowerSamples(endTrace) - AppSettings3.PowerSamples(startTrace)
                    Dim traceSpan As Double = endTrace - startTrace
                    If traceSpan > 0 Then
                        Dim latitudeStep As Double = latitudeDelta / traceSpan
                        Dim longitudeStep As Double = longitudeDelta / traceSpan
                        Dim traceNumber As Integer
                        Dim stepIndex As Integer
                        ' Steps 0 to traceSpan - 1 cover the start trace up to just before the end
                        ' trace, which keeps its own fix. Start 10 at 50.0 and end 14 at 50.4 give
                        ' 50.0, 50.1, 50.2 and 50.3 on traces 10 to 13.
                        For stepIndex = 0 To traceSpan - 1
                            traceNumber = startTrace + stepIndex
                            AppSettings3.PowerValues(traceNumber) = latitudeStep * stepIndex + AppSettings3.PowerValues(startTrace)
                            AppSettings3.PowerSamples(traceNumber) = longitudeStep * stepIndex + AppSettings3.PowerSamples(startTrace)
                        Next
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads one comma-separated navigation line from currentLine and stores its latitude,
    ''' longitude and altitude at positionIndex, with south and west made negative.
    ''' </summary>
    Private Sub ParseNavigationLine()
        Dim charIndex As Short
        Dim character As Char
        Dim found As Boolean = False
        Dim latitudeStart, longitudeStart, altitudeStart As Short
        Dim commaCount As Short = 0
        Dim nextFieldStart As Short

        ' Scanning starts at index 1, so a comma at index 0 is not counted. The latitude field
        ' follows the 2nd comma, longitude the 4th and altitude the 11th, and a line with fewer
        ' commas leaves that start at 0.
        For charIndex = 1 To currentLine.Length - 1
            character = currentLine.Substring(charIndex, 1)
            If character = "," Then commaCount = commaCount + 1
            If commaCount = 2 Then
                latitudeStart = charIndex + 1
                Exit For
            End If
        Next

        commaCount = 0

        For charIndex = 1 To currentLine.Length - 1
            character = currentLine.Substring(charIndex, 1)
            If character = "," Then commaCount = commaCount + 1
            If commaCount = 4 Then
                longitudeStart = charIndex + 1
                Exit For
            End If
        Next

        commaCount = 0

        For charIndex = 1 To currentLine.Length - 1
            character = currentLine.Substring(charIndex, 1)
            If character = "," Then commaCount = commaCount + 1
            If commaCount = 11 Then
                altitudeStart = charIndex + 1
                Exit For
            End If
        Next

        Dim fieldText As String = ""
        For charIndex = latitudeStart To currentLine.Length - 1
            character = currentLine.Substring(charIndex, 1)
            If character = "," Then
                nextFieldStart = charIndex + 1
                Exit For
            Else
                fieldText = fieldText & character
            End If
        Next
        ' A fix is added only when the latitude field has text, so positionIndex counts fixes, not
        ' lines, and latitudes(k) is the k-th fix in the file.
        If fieldText <> "" Then
            Dim latitudeText As String = fieldText
            positionIndex = positionIndex + 1

            Dim rawValue As Double = System.Convert.ToDouble(fieldText)
            ' Converts ddmm.mmmm to decimal degrees: 4807.038 gives floor(48.07038) = 48, plus
            ' 7.038 / 60 = 0.1173, for 48.1173.
            Dim degrees As Double = Math.Floor(rawValue / 100)
            Dim decimalDegrees As Double = degrees + (rawValue - (degrees * 100)) / 60

            ReDim Preserve latitudes(0 To positionIndex)
            latitudes(positionIndex) = decimalDegrees
        End If


        ' The hemisphere letter is the first character after the comma that ended the field; S
        ' negates the latitude just stored.
        character = currentLine.Substring(nextFieldStart, 1)
        If character = "S" Then
            latitudes(positionIndex) = latitudes(positionIndex) * -1
        End If


        fieldText = ""
        For charIndex = longitudeStart To currentLine.Length - 1
            character = currentLine.Substring(charIndex, 1)
            If character = "," Then
                nextFieldStart = charIndex + 1
                Exit For
            Else
                fieldText = fieldText & character
            End If
        Next
        If fieldText <> "" Then
            Dim longitudeText As String = fieldText

            ' Same degree-minute conversion as the latitude: "01131.000" gives 11 + 31 / 60 =
            ' 11.5167.
            Dim rawValue As Double = System.Convert.ToDouble(fieldText)
            Dim degrees As Double = Math.Floor(rawValue / 100)
            Dim decimalDegrees As Double = degrees + (rawValue - (degrees * 100)) / 60

            ' Resized to positionIndex, which only the latitude step advances, so the longitude
            ' lands in the slot of the latest latitude.
            ReDim Preserve longitudes(0 To positionIndex)
            longitudes(positionIndex) = decimalDegrees
        End If


        ' As with latitude, the letter after the field's closing comma decides the sign, and W
        ' makes the longitude negative.
        character = currentLine.Substring(nextFieldStart, 1)
        If character = "W" Then
            longitudes(positionIndex) = longitudes(positionIndex) * -1
        End If

        fieldText = ""
        ' The altitude text runs to the next comma or to the end of the line.
        For charIndex = altitudeStart To currentLine.Length - 1
            character = currentLine.Substring(charIndex, 1)
            If character = "," Then
                Exit For
            Else
                fieldText = fieldText & character
            End If
        Next
        If fieldText <> "" Then
            Dim rawValue As Double = System.Convert.ToDouble(fieldText)
            Dim degrees As Double = Math.Floor(rawValue / 100)
            Dim decimalDegrees As Double = degrees + (rawValue - (degrees * 100)) / 60

            ReDim Preserve altitudes(0 To positionIndex)
            altitudes(positionIndex) = decimalDegrees
        End If

    End Sub

    ''' <summary>
    ''' Writes each source trace of 32-bit integers to WorkFilePath as Singles, followed by four
    ''' position Singles, then stamps the markers. LoadSucceeded becomes True only when the loop
    ''' finishes without a stop request.
    ''' </summary>
    Private Sub Convert32BitData()
        Dim spareCount As Long = 0
        Dim sampleIndex As Long
        Dim sampleValue As Single
        Dim innerIndex As Long
        Dim readPosition As Long
        Dim samplesPerTrace As Integer

        On Error Resume Next
        ' The progress bar runs from 0 to TotalTraceCount + 1, and the loop sets it to traceIndex
        ' + 1 on each trace.
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        StatusMessages.StatusText = ("Scan10")
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & (": ") & EncoderState.TotalTraceCount
        StatusMessages.StatusText = ("Max.Amplitude")
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & (": ") & EncoderState.MarkerCount
        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        ' The source is read through a VB file number with 1-based byte positions, while the
        ' output goes through outputStream.
        Dim dataFileNumber As Integer = FreeFile()
        FileOpen(dataFileNumber, gprDataFilePath, OpenMode.Binary, OpenAccess.Read)
        innerIndex = 1
        outputStream = File.OpenWrite(EncoderState.WorkFilePath)
        ' Truncates the output, because OpenWrite keeps any existing bytes beyond what is written.
        outputStream.SetLength(0)
        ' Err.Number keeps the last error raised since On Error Resume Next took effect. A failure
        ' opening either file, or in the UI updates above, therefore ends the conversion here with
        ' LoadSucceeded False.
        If Err.Number <> 0 Then
            FileClose(dataFileNumber)
            outputStream.Close()
            EncoderState.LoadSucceeded = False
            My.Forms.MDIParent1.PrBar.Visible = False
            Exit Sub
        End If
        readPosition = EncoderState.SampleCount - 1
        SampleFileConverter.LastByteIndex = (EncoderState.SampleCount * 2) - 1
        samplesPerTrace = EncoderState.SampleCount
        Dim traceSamples() As Integer
        ' The upper bound samplesPerTrace gives samplesPerTrace + 1 elements, so each FileGet
        ' reads (SampleCount + 1) * 4 bytes, of which only the first SampleCount values are
        ' written.
        ReDim traceSamples(samplesPerTrace)

        Dim valueIndex As Integer

        Dim traceIndex As Long
        ' Only traces 0 to TotalTraceCount - 3 are converted, so the output holds TotalTraceCount - 2 traces.
        For traceIndex = 0 To EncoderState.TotalTraceCount - 3
            ' Lets queued UI events run once per trace, before StopRequested is checked.
            Application.DoEvents()
            ' On cancel the output is closed where it stands, WorkFilePath is cleared, LoadSucceeded reports
            ' failure and the marker pass is skipped.
            If EncoderState.StopRequested Then
                EncoderState.WorkFilePath = ""
                FileClose(dataFileNumber)
                outputStream.Close()
                outputStream.Dispose()
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.PrBar.Visible = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit Sub
            End If

            My.Forms.MDIParent1.PrBar.Value = traceIndex + 1
            ' Byte positions are 1-based. Trace 0 is read from byte 1, and with 128 samples trace
            ' 1 is read from 2 * 512 + 3 = 1027 and trace 2 from 3 * 512 + 4 = 1540.
            If traceIndex = 0 Then
                readPosition = 1
            Else
                readPosition = (traceIndex + 1) * (samplesPerTrace * 4) + (traceIndex + 2)
            End If
            FileGet(dataFileNumber, traceSamples, readPosition)
            ' The positive peak is searched only while AmplitudeMax is zero. Once a trace raises
            ' it above zero, later traces are not scanned, so the stamp value comes from that
            ' trace alone.
            If EncoderState.AmplitudeMax = 0.0 Then
                For valueIndex = 0 To samplesPerTrace - 1
                    If traceSamples(valueIndex) > EncoderState.AmplitudeMax Then EncoderState.AmplitudeMax = traceSamples(valueIndex)
                Next
            End If
            For sampleIndex = 0 To EncoderState.SampleCount - 1
                ' Integer samples become Singles, which round magnitudes above 2^24 to the nearest
                ' representable value. BitConverter gives the four bytes in the platform's byte
                ' order.
                sampleValue = traceSamples(sampleIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                Next
            Next

            ' Positions narrow from Double to Single here. The four trailing values keep every
            ' output trace at SampleCount + 4 values, with or without positions.
            If AppSettings3.IsReady Then
                sampleValue = AppSettings3.PowerValues(traceIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
                sampleValue = AppSettings3.PowerSamples(traceIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
                sampleValue = AppSettings3.ScratchValues(traceIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
                sampleValue = 0
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
            Else
                For byteIndex = 0 To 3
                    sampleValue = 0.0
                    valueBytes = BitConverter.GetBytes(sampleValue)
                    For innerIndex = 0 To 3 : outputStream.WriteByte(valueBytes(innerIndex)) : Next
                Next
            End If
        Next
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(dataFileNumber)
        ' The stream is closed before the marker pass, which reopens the finished file by file
        ' number to overwrite values in place.
        outputStream.Close()
        ' LoadSucceeded = True marks a finished conversion, and MarkerCount takes the number of markers read.
        If EncoderState.StopRequested = False Then
            EncoderState.LoadSucceeded = True
            EncoderState.MarkerCount = PlotSettings.StartTicks
            Dim outputFileNumber As Integer = FreeFile()
            FileOpen(outputFileNumber, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default)
            Dim markerValue As Single = 0.0
            ' Markers carry the negated peak, so a peak of 30000 writes -30000.
            markerValue = EncoderState.AmplitudeMax * -1
            If PlotSettings.StartTicks <> 0 Then
                For traceIndex = 0 To PlotSettings.StartTicks - 1
                    ' Each output trace is SampleCount samples plus four values, four bytes each, so a
                    ' marker lands on the first sample of its trace. With 512 samples a trace is
                    ' 2064 bytes, and marker trace 10 starts at byte 10 * 2064 + 1 = 20641.
                    readPosition = BinaryDataLoader.ItemIds(traceIndex) * (EncoderState.SampleCount + 4) * 4 + 1
                    ' Skips any marker whose four bytes would fall past the end of the output,
                    ' including markers on the last two traces, which are never converted.
                    If readPosition >= 1 And readPosition + 3 <= LOF(outputFileNumber) Then
                        FilePut(outputFileNumber, markerValue, readPosition)
                    End If
                Next
            End If
            FileClose(outputFileNumber)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as Convert32BitData, but for 16-bit source samples. It reads two-byte words per
    ''' trace, writes them as Singles with the four position values, tracks the largest absolute
    ''' sample and stamps markers with its negation.
    ''' </summary>
    Private Sub Convert16BitData()
        Dim spareCount As Long = 0
        Dim sampleIndex As Long
        Dim sampleValue As Single
        Dim innerIndex As Long
        Dim readPosition As Long
        Dim samplesPerTrace As Integer

        On Error Resume Next
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        StatusMessages.StatusText = ("Scan10")
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & (": ") & EncoderState.TotalTraceCount
        StatusMessages.StatusText = ("Max.Amplitude")
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & (": ") & EncoderState.MarkerCount

        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Dim dataFileNumber As Integer = FreeFile()
        FileOpen(dataFileNumber, gprDataFilePath, OpenMode.Binary, OpenAccess.Read)
        innerIndex = 1
        outputStream = File.OpenWrite(EncoderState.WorkFilePath)
        outputStream.SetLength(0)
        If Err.Number <> 0 Then
            FileClose(dataFileNumber)
            outputStream.Close()
            EncoderState.LoadSucceeded = False
            My.Forms.MDIParent1.PrBar.Visible = False
            Exit Sub
        End If
        readPosition = EncoderState.SampleCount - 1
        SampleFileConverter.LastByteIndex = (EncoderState.SampleCount * 2) - 1
        samplesPerTrace = EncoderState.SampleCount
        Dim traceSamples() As Short
        ' samplesPerTrace + 1 Shorts are read per trace, which is (SampleCount + 1) * 2 bytes.
        ReDim traceSamples(samplesPerTrace)
        ' Cleared so that the peak reflects only this file's samples, replacing the 32767 set by
        ' ProcessTrackData.
        EncoderState.AmplitudeMax = 0.0
        Dim valueIndex As Integer
        Dim traceIndex As Long
        For traceIndex = 0 To EncoderState.TotalTraceCount - 3
            Application.DoEvents()
            If EncoderState.StopRequested Then
                EncoderState.WorkFilePath = ""
                FileClose(dataFileNumber)
                outputStream.Close()
                outputStream.Dispose()
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.PrBar.Visible = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit Sub
            End If

            My.Forms.MDIParent1.PrBar.Value = traceIndex + 1
            ' Trace 0 starts at byte 1. With 512 samples, trace 1 starts at byte 2 * 1024 + 1 =
            ' 2049 and trace 2 at 3 * 1024 + 2 = 3074.
            If traceIndex = 0 Then
                readPosition = 1
            Else
                readPosition = (traceIndex + 1) * (samplesPerTrace * 2) + traceIndex
            End If
            FileGet(dataFileNumber, traceSamples, readPosition)
            ' This pass raises the peak to the largest positive sample, and the write loop below
            ' raises it to the largest absolute value.
            For valueIndex = 0 To samplesPerTrace - 1
                If traceSamples(valueIndex) > EncoderState.AmplitudeMax Then EncoderState.AmplitudeMax = traceSamples(valueIndex)
            Next
            For sampleIndex = 0 To EncoderState.SampleCount - 1
                sampleValue = traceSamples(sampleIndex)
                ' Math.Abs works on the Single, so a sample of -32768 counts as a peak of 32768.
                If Math.Abs(sampleValue) > EncoderState.AmplitudeMax Then EncoderState.AmplitudeMax = Math.Abs(sampleValue)

                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                Next
            Next

            If AppSettings3.IsReady Then
                sampleValue = AppSettings3.PowerValues(traceIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
                sampleValue = AppSettings3.PowerSamples(traceIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
                sampleValue = AppSettings3.ScratchValues(traceIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
                sampleValue = 0
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3 : outputStream.WriteByte(valueBytes(byteIndex)) : Next
            Else
                For byteIndex = 0 To 3
                    sampleValue = 0.0
                    valueBytes = BitConverter.GetBytes(sampleValue)
                    For innerIndex = 0 To 3 : outputStream.WriteByte(valueBytes(innerIndex)) : Next
                Next
            End If
        Next
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(dataFileNumber)
        outputStream.Close()
        If EncoderState.StopRequested = False Then
            EncoderState.LoadSucceeded = True
            EncoderState.MarkerCount = PlotSettings.StartTicks
            Dim outputFileNumber As Integer = FreeFile()
            FileOpen(outputFileNumber, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default)
            Dim markerValue As Single = 0.0
            markerValue = EncoderState.AmplitudeMax * -1
            If PlotSettings.StartTicks <> 0 Then
                For traceIndex = 0 To PlotSettings.StartTicks - 1
                    readPosition = BinaryDataLoader.ItemIds(traceIndex) * (EncoderState.SampleCount + 4) * 4 + 1
                    ' As in the 32-bit pass, a stamp is written only when all four of its bytes
                    ' fall inside the file.
                    If readPosition >= 1 And readPosition + 3 <= LOF(outputFileNumber) Then
                        FilePut(outputFileNumber, markerValue, readPosition)
                    End If
                Next
            End If
            FileClose(outputFileNumber)
        End If
    End Sub

    ''' <summary>
    ''' Reads the numeric settings from the header file's bytes after the first 143 and takes
    ''' ExtractedName from its first nonempty text line. It then checks these against the data file
    ''' and computes TotalTraceCount.
    ''' </summary>
    Private Sub ReadHeader()
        Dim charIndex As Short
        Dim headerFileNumber As Integer = FreeFile()
        FileOpen(headerFileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Default)
        Dim fileLength As Integer = LOF(headerFileNumber)
        ' The header text is the file length minus 145 bytes, read from byte 144, so a 1000-byte
        ' file gives 855 characters covering bytes 144 to 998. A file of 145 bytes or less is
        ' rejected without a message here.
        Dim headerLength As Integer = fileLength - 145
        If headerLength > 0 Then
            Dim headerText As String = Space$(headerLength)
            FileGet(headerFileNumber, headerText, 144)
            FileClose(headerFileNumber)
            Dim lineReader As StreamReader = New StreamReader(sourceFilePath)
            currentLine = ""
            lineCount = 0
            PlotSettings.StartTicks = 0
            Do While lineReader.Peek <> -1
                currentLine = lineReader.ReadLine
                ' The loop stops at the first nonempty line, so only that line can supply
                ' ExtractedName.
                If currentLine.Length > 0 Then
                    If currentLine.Contains("CHANNELPROPERTIES,") Then
                        ' IndexOf finds the line's first comma, so "CHANNELPROPERTIES,ABC" gives
                        ' an ExtractedName of "ABC".
                        Dim commaPosition As Short = currentLine.IndexOf(",")
                        ExtractedName = ""
                        For charIndex = commaPosition + 1 To currentLine.Length - 1
                            ExtractedName = ExtractedName & currentLine.Substring(charIndex, 1)
                        Next
                    End If
                    If currentLine.Contains("CHANNELPROPERTIES,") = False Then ExtractedName = currentLine
                    Exit Do
                End If
                lineCount = lineCount + 1
            Loop
            Dim numberText As String
            numberText = ""
            Dim character As String
            Dim fieldNumber As Short = 0
            ' Digits and '.' build a number, and commas are skipped, so "1,024" reads as 1024. Any
            ' other character ends the number and assigns it to the next field in order.
            For charIndex = 0 To headerText.Length - 1
                character = headerText(charIndex)
                If IsNumeric(character) = True Or character = "." Then numberText = numberText & character
                If IsNumeric(character) = False Then
                    If character <> "." And character <> "," Then
                        If numberText <> "" Then
                            ' Field order is 0 TimeRangeNs, 1 Factor08, 2 interval, 5 SampleCount
                            ' and 6 SampleBitDepth. Fields 3, 4 and any after 6 are counted but
                            ' not stored.
                            If fieldNumber = 0 Then EncoderState.TimeRangeNs = CSng(numberText)
                            If fieldNumber = 1 Then EncoderState.Factor08 = CSng(numberText)
                            If fieldNumber = 2 Then
                                Dim intervalValue As Integer
                                intervalValue = Val(numberText)
                                ' The interval becomes a rate per second: 4 gives 1 / 0.004 = 250.
                                ' A value that rounds to zero leaves ScansPerMeter unchanged.
                                If intervalValue > 0 Then EncoderState.ScansPerMeter = 1.0 / (intervalValue / 1000.0)
                            End If
                            If fieldNumber = 5 Then
                                If CDbl(numberText) = 0.0 Or numberText = "" Then
                                    ' A zero sample count falls back to 256, and a zero bit depth
                                    ' to 16 below.
                                    EncoderState.SampleCount = 256
                                Else
                                    ' Val then CLng turns text such as "512.0" into 512.
                                    EncoderState.SampleCount = CLng(Val(numberText))
                                End If

                            End If
                            If fieldNumber = 6 Then
                                If CDbl(numberText) = 0.0 Then numberText = 16
                                EncoderState.SampleBitDepth = CShort(numberText)
                            End If
                            numberText = ""
                            fieldNumber = fieldNumber + 1
                        End If
                    End If
                End If
            Next
            ' With exactly five numbers, no sample count or depth is stored, so 256 samples at 16
            ' bits are assumed. A number at the very end of the text, with no character after it,
            ' is never assigned.
            If fieldNumber = 5 Then
                EncoderState.SampleCount = 256
                EncoderState.SampleBitDepth = 16
            End If
            ' The header is valid only with a positive sample count no larger than the data file's
            ' byte length and nonzero TimeRangeNs and Factor08. A bit depth other than 16 or 32
            ' passes, but leaves TotalTraceCount as it was.
            If EncoderState.SampleCount > 0 AndAlso EncoderState.SampleCount <= FileLen(gprDataFilePath) AndAlso EncoderState.TimeRangeNs <> 0.0 And EncoderState.Factor08 <> 0.0 Then
                headerValid = True
                Dim dataFileNumber As Integer = FreeFile()
                FileOpen(dataFileNumber, gprDataFilePath, OpenMode.Binary, OpenAccess.Default)
                ' 16-bit traces take SampleCount two-byte words. A 1,024,000-byte file with 512 samples
                ' gives 1024000 / 2 / 512 - 1 = 999. CInt rounds rather than truncates when the
                ' size is not an exact multiple.
                If EncoderState.SampleBitDepth = 16 Then EncoderState.TotalTraceCount = CInt((LOF(dataFileNumber) / 2.0) / (EncoderState.SampleCount) - 1)
                ' 32-bit traces take SampleCount + 2 four-byte words, and TotalTraceCount ends one below the
                ' number of whole traces. A 520,000-byte file with 128 samples gives 520000 / 4 /
                ' 130 - 1 = 999.
                If EncoderState.SampleBitDepth = 32 Then EncoderState.TotalTraceCount = CInt((LOF(dataFileNumber) / 4.0) / (EncoderState.SampleCount + 2) - 1)
                FileClose(dataFileNumber)
            Else
                headerValid = False
                Dim answer = MsgBox("LQG file contained no suitable information! please make sure the LQG file specified was involved in this acquisition and if so, it must contain the metadata information CHANNPROP")
                EncoderState.LoadSucceeded = False
            End If
        Else
            FileClose(headerFileNumber)
            headerValid = False
        End If
    End Sub

End Module
End Namespace
