' Builds a comma-separated report of positions, writes it to the path in _outputPath, replacing
' any existing file, and opens it maximized in a text editor. The header names come from decoded
' strings read back through StatusMessages. When the format combo's index is 2, the rows come from
' the BinaryDataLoader longitude, latitude and noise floor arrays, and the method ends there.
' Otherwise it walks the traces in EncoderState and writes only those that start a segment, as
' whole numbers or as degree-minute-second text. With the grid option it also adds projected
' coordinates, using GpsToolkit objects that the code before label 600 sets up for use in the
' loop.
Imports App
Imports GpsToolkit

Namespace PelmeLin
Partial Public Class GPSPos
    Inherits System.Windows.Forms.Form

#Region "CreateReport_csv"
    Sub CreateReport_csv()
        ' On Error Resume Next skips any failing statement, such as a bad array index or a failed
        ' conversion, and carries on with the next one instead of throwing.
        On Error Resume Next
        Dim CsvFilename$ = _outputPath
        ' An empty output path ends the method before any header, progress bar or file work.
        If _outputPath = "" Then
            Exit Sub
        End If

        Dim n$
        Dim SceltaBig As Boolean
        Dim LocSearch! = 0!
        Dim MinSearch& = 0
        Dim k&
        Dim t As String = Nothing
        Dim Ctesta() As String
        Dim Numero$
        Dim sLat$, sLon$

        ' The header has four slots, or six when grid columns are asked for. Slots 4 and 5 get
        ' "lat" and "lon" only in the trace path further down.
        If IncludeGridCheckBox.Checked Then
            ReDim Ctesta(5)
        Else
            ReDim Ctesta(3)
        End If

        ' For each label the code sets StatusText, calls Show2, then reads Value2 as the column
        ' name, so those three steps must stay in that order.
        StatusMessages.StatusText = StringTable.DecodeString(29145)
        StatusMessages.Show2()
        Ctesta(0) = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(29160)
        StatusMessages.Show2()
        Ctesta(1) = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(29175)
        StatusMessages.Show2()
        Ctesta(2) = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(29190)
        StatusMessages.Show2()
        Ctesta(3) = StatusMessages.Value2

        If FormatComboBox.SelectedIndex = 2 Then
            Dim NomePos$
            Dim Num2$
            NomePos = My.Computer.FileSystem.GetName(AppSettings3.Description)
            Num2 = NomePos

            ' The file's first line is the file name taken from AppSettings3.Description and a
            ' comma. The header line follows, ending in a comma and CRLF like every data row.
            Num2 = NomePos + "," + vbCrLf + String.Join(",", Ctesta)
            Num2 = Num2 + "," + vbCrLf

            ' The loop starts at index 1, so element 0 is never written. Its bound comes from
            ' Longitudes alone, so Latitudes and NoiseFloor need at least as many elements.
            For k = 1 To BinaryDataLoader.Longitudes.Length - 1

                Application.DoEvents()

                ' From the second element on, a point is skipped by jumping to fine, the label on
                ' Next, when it repeats the previous longitude and latitude or lies at 0,0. For
                ' example, if elements 3 and 4 both hold 12.5, 45.1, only element 3 is written.
                If k > 1 Then
                    If BinaryDataLoader.Longitudes(k) = BinaryDataLoader.Longitudes(k - 1) Then
                        If BinaryDataLoader.Latitudes(k) = BinaryDataLoader.Latitudes(k - 1) Then
                            GoTo fine
                        End If
                    End If
                    If BinaryDataLoader.Longitudes(k) = 0.0# And BinaryDataLoader.Latitudes(k) = 0.0# Then GoTo fine
                End If

                Numero = CStr(k)

                t = Numero

                ' Invariant culture always gives a dot as the decimal separator, so values cannot
                ' clash with the comma delimiter. For example, k = 7 gives a row like
                ' 7,12.5,45.1,3.2, with a trailing comma.
                n = System.Convert.ToString(BinaryDataLoader.Longitudes(k), System.Globalization.CultureInfo.InvariantCulture)

                If n = "" Then
                    GoTo fine
                End If

                Numero = n

                t = t + "," + n

                n = System.Convert.ToString(BinaryDataLoader.Latitudes(k), System.Globalization.CultureInfo.InvariantCulture)

                t = t + "," + n

                n = System.Convert.ToString(BinaryDataLoader.NoiseFloor(k), System.Globalization.CultureInfo.InvariantCulture)

                t = t + "," + n

                Num2 = Num2 + t + "," + vbCrLf


fine:       Next

            Dim sw As New System.Text.StringBuilder()

            Dim path$

            path = _outputPath

            My.Computer.FileSystem.WriteAllText(CsvFilename, Num2, False)

            sw.AppendLine(CsvFilename)
            sw.AppendLine()
            sw.AppendLine("'****   posizioni  *******************" & vbCrLf)
            sw.Append(Num2)

            ' Quoting the path keeps a path with spaces as one argument. Exit Sub then keeps the
            ' trace report below from running.
            Shell("c:\windows\notepad.exe " + """" + CsvFilename + """", AppWinStyle.MaximizedFocus)

            Exit Sub
        End If

        If IncludeGridCheckBox.Checked Then
            Ctesta(4) = "lat"
            Ctesta(5) = "lon"
        End If
        Dim Num3$ = String.Join(",", Ctesta)
        Num3 = Num3 + "," + vbCrLf
        Dim Pclat As Short = 0
        sLat = ""
        sLon = ""
        Dim pClaz As GpsUtilities
        ' The toolkit object is created late-bound from its ProgID, and its registration code is
        ' set before any other use.
        pClaz = CreateObject("GpsToolkit.GpsUtilities")
        pClaz.RegistrationCode = "YOUR-REGISTRATION-CODE"

        ' The 4326/3031 pair uses the UTM branch, which loads only _datumParameters. GoTo 600 then
        ' skips loading the two grid parameter sets that TransformGrid uses for every other pair.
        If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then

            _projection = New GpsProjection()

            _datumParameters = New GpsDatumParameters()

            _datumParameters.LoadFromId(4326)

            GoTo 600

        End If


        _projection = New GpsProjection()

        _gridParameters = New GpsGridParameters()

        _secondGridParameters = New GpsGridParameters()

        _gridParameters.LoadFromId(AppSettings3.DataIndexValue)

        _secondGridParameters.LoadFromId(AppSettings3.SampleCount)

600:    ProgressBar.Minimum = 0
        ProgressBar.Value = 0
        ProgressBar.Visible = True


        ' Above 32600 traces, the bar maximum is half the count, rounded up, and each pass adds
        ' half a step. For example, 40000 traces give a maximum of 20000.
        If EncoderState.TotalTraceCount > 32600 Then

            ProgressBar.Maximum = Math.Ceiling(EncoderState.TotalTraceCount / 2)
            SceltaBig = True

        Else
            ProgressBar.Maximum = EncoderState.TotalTraceCount
            SceltaBig = False

        End If


        MinSearch = 0
        LocSearch = 0.0

        ' Only traces whose SegmentStarts entry is 1 give a row, but the progress code at the
        ' bottom runs on every pass that reaches it.
        For k = 1 To EncoderState.TotalTraceCount - 1

            Application.DoEvents()
            If SignalBuffers.SegmentStarts(k) = 1 Then
                t = ""

                ' For HTML the text stays empty, so the row holds only the index and any grid
                ' columns.
                If FormatComboBox.Text <> "HTML" Then

                    If AppSettings3.FilterMode = 0 Then

                        ' FilterMode 0 writes X, Y and time rounded to whole numbers, so 45.51
                        ' becomes 46.
                        n = Format$(AppSettings3.GridXValues(k), "#####0")

                        ' Continue For jumps straight to Next, which also skips the progress
                        ' update for that trace.
                        If n = "" Then Continue For

                        Numero = n

                        t = Numero


                        n = Format$(AppSettings3.GridYValues(k), "#####0")


                        t = t + "," + n

                        n = Format$(AppSettings3.TimeValues(k), "#####0")


                        t = t + "," + n

                    End If

                    If AppSettings3.FilterMode = 1 Then

                        ' FilterMode 1 skips traces at 0,0, and Continue For again skips the
                        ' progress step.
                        If AppSettings3.GridXValues(k) = 0.0# And AppSettings3.GridYValues(k) = 0.0# Then Continue For

                        ' Floor and the fraction split the value. For example, 45.5125 gives 45,
                        ' 0.5125 and 30 minutes, and the remaining 0.75 minutes give 45 seconds.
                        ' For a negative value, the magnitude is split and the sign is written in
                        ' front, so -45.5 gives -45 degrees and 30 minutes.
                        _wholeDegrees = Math.Floor(Math.Abs(AppSettings3.GridXValues(k)))
                        _fractionalDegrees = Math.Abs(AppSettings3.GridXValues(k)) - _wholeDegrees
                        _minutes = Math.Truncate(_fractionalDegrees * 60!)
                        _exactSeconds = (_fractionalDegrees * 60! - _minutes) * 60!
                        _roundedSeconds = Microsoft.VisualBasic.Strings.Format$(_exactSeconds, "0.000")
                        ' X gets a leading minus for negative values but no seconds mark or
                        ' hemisphere letter.
                        n = If(AppSettings3.GridXValues(k) < 0, "-", "") & _wholeDegrees & "°" & _minutes & "'" & System.Convert.ToString(_roundedSeconds, System.Globalization.CultureInfo.InvariantCulture)
                        Numero = n
                        t = Numero


                        _wholeDegrees = Math.Floor(Math.Abs(AppSettings3.GridYValues(k)))
                        _fractionalDegrees = Math.Abs(AppSettings3.GridYValues(k)) - _wholeDegrees
                        _minutes = Math.Truncate(_fractionalDegrees * 60!)
                        _exactSeconds = (_fractionalDegrees * 60! - _minutes) * 60!
                        _roundedSeconds = Microsoft.VisualBasic.Strings.Format$(_exactSeconds, "0.000")
                        ' Only this second value gets the seconds mark and the " E" or " W" suffix.
                        n = _wholeDegrees & "°" & _minutes & "'" & System.Convert.ToString(_roundedSeconds, System.Globalization.CultureInfo.InvariantCulture) & """" & If(AppSettings3.GridYValues(k) < 0, " W", " E")
                        t = t + "," + n

                        n = Format$(AppSettings3.TimeValues(k), "#####0")


                        t = t + "," + n

                    End If



                End If
                Numero = CStr(k)
                ' The trace index goes in front, so every row starts with k followed by a comma.
                t = Numero + "," + t

                If IncludeGridCheckBox.Checked Then
                    ' Projection needs both codes to be nonzero; otherwise each grid column holds
                    ' a single apostrophe.
                    If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                        If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
                            _projection.Latitude = AppSettings3.GridXValues(k)
                            _projection.Longitude = AppSettings3.GridYValues(k)
                            _projection.ToUTM(_datumParameters)
                            _northing = _projection.Northing
                            _easting = _projection.Easting
                        Else
                            ' For the 4124/3021 pair, the input goes through the _latitude and
                            ' _longitude fields into ComputeGridCoordinates instead of the
                            ' toolkit. _northing and _easting are then read below as for the other
                            ' branches.
                            If AppSettings3.DataIndexValue = 4124 And AppSettings3.SampleCount = 3021 Then
                                _latitude = AppSettings3.GridXValues(k)
                                _longitude = AppSettings3.GridYValues(k)

                                ComputeGridCoordinates()

                            Else
                                _projection.Latitude = AppSettings3.GridXValues(k)
                                _projection.Longitude = AppSettings3.GridYValues(k)

                                _projection.TransformGrid(_gridParameters, _secondGridParameters)



                                _northing = _projection.Northing
                                _easting = _projection.Easting
                            End If



                        End If


                        ' Channel sets the precision. 0 truncates toward zero with Fix, so
                        ' 5012345.789 becomes 5012345; 1 gives three decimals, 2 gives one and 3
                        ' gives two. Any other value leaves sLat and sLon as they were on the
                        ' previous row.
                        If AppSettings3.Channel = 0 Then
                            sLat = Fix(_northing)
                            sLon = Fix(_easting)
                        End If

                        If AppSettings3.Channel = 1 Then
                            sLat = _northing.ToString("0.000", System.Globalization.CultureInfo.InvariantCulture)
                            sLon = _easting.ToString("0.000", System.Globalization.CultureInfo.InvariantCulture)
                        End If

                        If AppSettings3.Channel = 2 Then
                            sLat = _northing.ToString("#####0.0", System.Globalization.CultureInfo.InvariantCulture)
                            sLon = _easting.ToString("#####0.0", System.Globalization.CultureInfo.InvariantCulture)
                        End If

                        If AppSettings3.Channel = 3 Then
                            sLat = _northing.ToString("#####0.00", System.Globalization.CultureInfo.InvariantCulture)
                            sLon = _easting.ToString("#####0.00", System.Globalization.CultureInfo.InvariantCulture)
                        End If

                    Else
                        sLat = "'"
                        sLon = "'"
                    End If

                    t = t + "," + sLat
                    t = t + "," + sLon

                End If

                Num3 = Num3 + t + "," + vbCrLf

            End If
            If SceltaBig = True Then
                ' Two half steps make one bar step. The last value stays at or below the halved
                ' maximum because the loop stops at TotalTraceCount - 1.
                LocSearch = LocSearch + 0.5
                ' Two half steps make one bar step, so MinSearch counts every second pass.
                If LocSearch >= 1 Then
                    LocSearch = 0
                    MinSearch = MinSearch + 1
                    ProgressBar.Value = MinSearch
                End If
            Else
                MinSearch = MinSearch + 1
                ProgressBar.Value = MinSearch
            End If

        Next k


        ' With grid columns, a footer follows the rows. If both codes are set, it holds a decoded
        ' label, asterisks and AppSettings3.FilePath; otherwise it holds a different label with no
        ' line ending.
        If IncludeGridCheckBox.Checked = True Then
            If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then

                StatusMessages.StatusText = StringTable.DecodeString(14800)
                StatusMessages.Show2()
                Num3 = Num3 + StatusMessages.Value2 + "*****  " + AppSettings3.FilePath + "," + vbCrLf

            Else
                StatusMessages.StatusText = StringTable.DecodeString(29294)
                StatusMessages.Show2()
                Num3 = Num3 + StatusMessages.Value2

            End If

        End If

        Dim sk = New System.Text.StringBuilder()


        ' False replaces the file rather than appending to it. The bar is hidden and the editor
        ' opened only after the write.
        My.Computer.FileSystem.WriteAllText(CsvFilename, Num3, False)


        sk.AppendLine(CsvFilename)
        sk.AppendLine()
        sk.AppendLine("'****   posizioni  *******************" & vbCrLf)
        sk.Append(Num3)

        ProgressBar.Visible = False

        Shell("c:\windows\notepad.exe " + """" + CsvFilename + """", AppWinStyle.MaximizedFocus)
    End Sub
#End Region

End Class
End Namespace
