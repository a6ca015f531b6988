' Builds a plain-text point report, writes it to _outputPath and opens it in Notepad. The format
' combo box picks one of two paths. The first path reads fixed-length comma-separated records from
' a binary file and keeps each record whose third field is higher than every record kept before
' it. The second path walks the trace arrays and writes one row per segment start, in decimal or
' degrees-minutes-seconds, with optional projected northing and easting columns. Each header
' caption is fetched by setting StatusMessages.StatusText, calling Show2 and then reading Value2,
' so those three steps must stay in that order.
Imports App

Namespace PelmeLin
    Partial Public Class GPSPos
        Inherits System.Windows.Forms.Form


        ''' <summary>
        ''' Does nothing when _outputPath is empty. Under On Error Resume Next, a runtime error such
        ''' as a failed open or a non-numeric field does not stop the method; it moves on to the
        ''' next statement, so the report is still written and opened.
        ''' </summary>
        Public Sub CreateReport_txt()
            On Error Resume Next
            Dim i As Long
            Dim S As String = vbNullString
            Dim st() As String
            Dim temp As String, line1 As String
            Dim count1 As Single = 0
            Dim count2 As Long = 0
            Dim fp As Integer, MaxProgress As Boolean
            Dim par() As String
            Dim chStr As String
            Dim line2 As String
            Dim coord As String
            Dim v As Short
            Dim x, y As String
            Dim Utils1 As GpsToolkit.GpsUtilities

            If _outputPath <> "" Then

                'Nothing to Point File
                If FormatComboBox.Text = LangTrans.D1600 Then
                    ' This path has two header columns: the first caption from StatusMessages and
                    ' a resource string for the point ID.
                    ReDim par(1)
                    StatusMessages.StatusText = LangTrans.D1601

                    '***************************
                    'Update Status Bar
                    StatusMessages.Show2()
                    '*****************************

                    par(0) = StatusMessages.Value2 & Space(5)
                    StatusMessages.StatusText = LangTrans.D1602
                    '***************************
                    'Update Status Bar
                    StatusMessages.Show2()
                    '*****************************
                    par(1) = LocRM.GetString("ID_POINT") & Space(5)

                    ' Each caption already ends in five spaces and Join adds five more, so header
                    ' columns are ten spaces apart: "A     " and "B     " become "A" followed by
                    ' ten spaces, then "B" and five spaces.
                    line1 = String.Join(Space(5), par)
                    line1 = line1 & vbNewLine
                    ' temp is preset to 96 spaces so that each FileGet into it reads a
                    ' 96-character record from the current byte position.
                    fp = FreeFile()
                    temp = Space(96)
                    Dim num As Long = 1
                    Dim EastVal As Double = 0
                    Dim EastVal1 As Double
                    ' num is a 1-based byte position in the file named by
                    ' BinaryDataLoader.StatusText. EastVal starts at 0, so only a record whose
                    ' third field is above 0 can be the first one kept.
                    FileOpen(fp, BinaryDataLoader.StatusText, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)

                    Dim fileLength As Long = LOF(fp)


                    ProgressBar.Visible = True
                    ProgressBar.Minimum = 0
                    ' Above 32600 traces, the bar's maximum is halved and the bar moves one step
                    ' every second record. For 40001 traces, Ceiling(40001 / 2) gives a maximum of
                    ' 20001.
                    If EncoderState.TotalTraceCount > 32600 Then
                        ProgressBar.Maximum = CInt(Math.Ceiling(EncoderState.TotalTraceCount / 2))
                        MaxProgress = True
                    Else
                        ProgressBar.Maximum = EncoderState.TotalTraceCount
                        MaxProgress = False
                    End If

                    ' A record is read only while its 96 bytes lie within the file. With a
                    ' 291-byte file, positions 1, 98 and 195 are read and the loop stops at 292.
                    Do While num + 95 <= fileLength
                        FileGet(fp, temp, num)

                        ' Index 2 is the third comma-separated field. If a record has fewer than
                        ' three fields or the field is not numeric, the assignment is skipped and
                        ' EastVal1 keeps its earlier value.
                        st = temp.Split(","c)
                        EastVal1 = CDbl(st(2))
                        ' Only a strictly larger value is kept, so the output rises in that field.
                        ' For values 5, 3, 7 and 7, the records holding 5 and the first 7 are
                        ' written, each as its full 96 characters.
                        If (EastVal1 > EastVal) Then
                            line1 = line1 & temp & vbNewLine
                            EastVal = EastVal1
                        End If
                        '-------------------
                        'Update Progress Bar
                        '-------------------
                        If MaxProgress = True Then

                            ' count1 moves in half steps: two records bring it to 1, which resets
                            ' it and advances count2 by one.
                            count1 = CSng(count1 + 0.5)
                            If count1 >= 1 Then
                                count1 = 0
                                count2 = count2 + 1
                                ProgressBar.Value = count2
                            End If
                        Else
                            count2 = count2 + 1
                            ProgressBar.Value = count2
                        End If

                        ' The step is 97 while only 96 bytes are read, so one byte between
                        ' consecutive records is skipped.
                        num = num + 97

                    Loop
                    FileClose(fp)
                    ProgressBar.Visible = False
                Else

                    ' With grid output, the header gets six columns (four captions plus two grid
                    ' labels); without it, four.
                    If IncludeGridCheckBox.Checked = True Then
                        ReDim par(5)
                    Else
                        ReDim par(3)
                    End If

                    StatusMessages.StatusText = LangTrans.D1601
                    '***************************
                    'Update Status Bar
                    StatusMessages.Show2()
                    '*****************************

                    par(0) = StatusMessages.Value2 & Space(5)
                    StatusMessages.StatusText = LangTrans.D1602
                    '***************************
                    'Update Status Bar
                    StatusMessages.Show2()
                    '*****************************

                    par(1) = StatusMessages.Value2 & Space(5)

                    StatusMessages.StatusText = LangTrans.D1603
                    '***************************
                    'Update Status Bar
                    StatusMessages.Show2()
                    '*****************************

                    par(2) = StatusMessages.Value2 & Space(5)

                    StatusMessages.StatusText = LangTrans.D1604
                    '***************************
                    'Update Status Bar
                    StatusMessages.Show2()
                    '*****************************

                    par(3) = StatusMessages.Value2 & Space(5)

                    If IncludeGridCheckBox.Checked = True Then
                        par(4) = LangTrans.D1606 & Space(5)
                        ' The last column gets no trailing spaces.
                        par(5) = LangTrans.D1607
                    End If
                    line1 = String.Join(Space(5), par)
                    line1 = line1 & vbNewLine
                    v = 0
                    x = ""
                    y = ""
                    Utils1 = CreateObject("GpsToolkit.GpsUtilities")
                    Utils1.RegistrationCode = "3C9DBA43D04B41EA88B9A1EE0ABBD409"

                    'Config Project
                    If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then

                        _projection = New GpsToolkit.GpsProjection
                        _datumParameters = New GpsToolkit.GpsDatumParameters
                        _datumParameters.LoadFromId(4326)
                    Else
                        _projection = New GpsToolkit.GpsProjection
                        _gridParameters = New GpsToolkit.GpsGridParameters
                        _secondGridParameters = New GpsToolkit.GpsGridParameters
                        _gridParameters.LoadFromId(AppSettings3.DataIndexValue)
                        _secondGridParameters.LoadFromId(AppSettings3.SampleCount)
                    End If

                    '-------------------
                    'Update Progress Bar
                    '--------------------
                    ProgressBar.Visible = True
                    ProgressBar.Minimum = 0

                    '--------------------------------------------------
                    ProgressBar.Visible = True
                    ProgressBar.Minimum = 0

                    '---------------------------------------
                    'Put Data to File
                    '---------------------------------------
                    count1 = 0
                    count2 = 0
                    ' This uses the same halving rule as the binary path, but only written rows
                    ' advance the bar. When points are skipped, the bar may stop short of its
                    ' maximum.
                    If EncoderState.TotalTraceCount > 32600 Then
                        ProgressBar.Maximum = CInt(Math.Ceiling(EncoderState.TotalTraceCount / 2))
                        MaxProgress = True
                    Else
                        ProgressBar.Maximum = EncoderState.TotalTraceCount
                        MaxProgress = False
                    End If
                    ' Indexes 0 and TotalTraceCount are never visited.
                    For i = 1 To EncoderState.TotalTraceCount - 1
                        ' DoEvents keeps the form repainting during a long loop, and it also lets
                        ' other UI events run between points.
                        Application.DoEvents()
                        ' A point at exactly 0,0 is taken as having no position and is skipped,
                        ' even if it starts a segment.
                        If AppSettings3.GridXValues(i) = 0 And AppSettings3.GridYValues(i) = 0 Then Continue For
                        ' Only traces whose SegmentStarts flag is 1 produce a row.
                        If SignalBuffers.SegmentStarts(i) = 1 Then


                            '---------------------------------------
                            'Create Point and add to file
                            '---------------------------------------
                            If AppSettings3.FilterMode = 0 Then
                                ' The "#" pattern writes no leading zero, so 0.5 appears as ".5"
                                ' and 0 as an empty string.
                                chStr = Format(AppSettings3.GridXValues(i), "##.#################")
                                temp = chStr
                                S = temp
                                chStr = Format(AppSettings3.GridYValues(i), "##.#################")

                                chStr = chStr.PadRight(10)
                                S = S & Space(5) & chStr
                                chStr = Format(AppSettings3.TimeValues(i), "###.##")
                                chStr = chStr.PadRight(10)
                                S = S & Space(5) & chStr

                            End If
                            ' Work with degree min sec
                            If AppSettings3.FilterMode = 1 Then

                                ' Degrees are truncated toward zero and the sign is written once,
                                ' so minutes and seconds count from the whole degree. 12.5125
                                ' gives 12°30'45" and -12.5 gives -12°30'0".
                                _wholeDegrees = Math.Truncate(AppSettings3.GridXValues(i))
                                _fractionalDegrees = Math.Abs(AppSettings3.GridXValues(i) - _wholeDegrees)
                                _minutes = Math.Truncate(_fractionalDegrees * 60)
                                _exactSeconds = (_fractionalDegrees * 60 - _minutes) * 60
                                ' Seconds are rounded to two decimals by formatting and then
                                ' converted back to Single, so 45.678 becomes 45.68.
                                _roundedSeconds = CSng(Format(_exactSeconds, "###.##"))
                                ' The sign is taken from the original value, not from the
                                ' truncated degree, so -0.5 is written as -0°30'0" even though the
                                ' whole degree is 0.
                                coord = If(AppSettings3.GridXValues(i) < 0, "-", "") & CStr(Math.Abs(_wholeDegrees)) & ChrW(176) & _minutes & ChrW(39) & _roundedSeconds & ChrW(34)
                                temp = coord
                                S = temp
                                _wholeDegrees = Math.Truncate(AppSettings3.GridYValues(i))
                                _fractionalDegrees = Math.Abs(AppSettings3.GridYValues(i) - _wholeDegrees)
                                _minutes = Math.Truncate(_fractionalDegrees * 60)
                                _exactSeconds = (_fractionalDegrees * 60 - _minutes) * 60
                                _roundedSeconds = CSng(Format(_exactSeconds, "###.##"))
                                coord = If(AppSettings3.GridYValues(i) < 0, "-", "") & CStr(Math.Abs(_wholeDegrees)) & ChrW(176) & _minutes & ChrW(39) & _roundedSeconds & ChrW(34)
                                S = S & Space(5) & coord
                                ' In this mode, time uses up to 17 fraction digits and no padding,
                                ' unlike the two-digit time in decimal mode.
                                chStr = Format(AppSettings3.TimeValues(i), "##.#################")
                                S = S & Space(5) & chStr
                            End If
                            '-----------------------------------------------------------
                            ' Add point number
                            '-----------------------------------------------------------
                            line2 = CStr(i)
                            S = line2 & Space(5) & S
                            '-----------------------------------------------------------
                            ' Add grid coordinates
                            '-----------------------------------------------------------
                            If IncludeGridCheckBox.Checked = True Then
                                ' A zero in either code means no projection is set, and both grid
                                ' columns are written as ---.
                                If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                                    ' The 4326/3031 pair converts to UTM with the datum loaded
                                    ' before the loop.
                                    If AppSettings3.DataIndexValue = 4326 And AppSettings3.SampleCount = 3031 Then
                                        _projection.Latitude = AppSettings3.GridXValues(i)
                                        _projection.Longitude = AppSettings3.GridYValues(i)
                                        _projection.ToUTM(_datumParameters)
                                        _northing = _projection.Northing
                                        _easting = _projection.Easting
                                    ElseIf AppSettings3.DataIndexValue = 4124 And AppSettings3.SampleCount = 3021 Then
                                        _latitude = AppSettings3.GridXValues(i)
                                        _longitude = AppSettings3.GridYValues(i)
                                        ComputeGridCoordinates()

                                    Else
                                        _projection.Latitude = AppSettings3.GridXValues(i)
                                        _projection.Longitude = AppSettings3.GridYValues(i)
                                        _projection.TransformGrid(_gridParameters, _secondGridParameters)
                                        _northing = _projection.Northing
                                        _easting = _projection.Easting
                                    End If

                                    ' Channel sets the precision. For a northing of 1234.5678: 0
                                    ' truncates toward zero to 1234, 1 gives 1234.57, 2 gives
                                    ' 1234.568, and 3 gives 1234.6.
                                    If AppSettings3.Channel = 0 Then
                                        x = Fix(_northing)
                                        y = Fix(_easting)
                                    End If
                                    If AppSettings3.Channel = 1 Then
                                        x = Format(_northing, "###.##")

                                        y = Format(_easting, "###.##")

                                    End If
                                    If AppSettings3.Channel = 2 Then

                                        x = Format(_northing, "#####.###")

                                        y = Format(_easting, "#####.###")
                                    End If
                                    If AppSettings3.Channel = 3 Then

                                        x = Format(_northing, "#######.#")
                                        y = Format(_easting, "#######.#")
                                    End If

                                Else
                                    x = "---"
                                    y = "---"
                                End If
                                S = S & Space(5) & x
                                S = S & Space(5) & y

                            End If
                            ' Rows build up in memory; nothing reaches the file until the whole
                            ' report is complete.
                            line1 = line1 & S & vbNewLine

                            '-------------------
                            'Update Progress Bar
                            '-------------------
                            If MaxProgress = True Then

                                count1 = CSng(count1 + 0.5)
                                If count1 >= 1 Then
                                    count1 = 0
                                    count2 = count2 + 1
                                    ProgressBar.Value = count2
                                End If
                            Else
                                count2 = count2 + 1
                                ProgressBar.Value = count2
                            End If
                        End If

                    Next i
                    ProgressBar.Visible = False
                    ' With grid columns, a footer is added. When both codes are set, it is the
                    ' caption, a colon and AppSettings3.FilePath; otherwise it is only the
                    ' caption, with no trailing newline.
                    If IncludeGridCheckBox.Checked = True Then
                        If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                            StatusMessages.StatusText = LangTrans.D1608
                            StatusMessages.Show2()
                            line1 = line1 & StatusMessages.Value2 & ":" & AppSettings3.FilePath & vbNewLine
                        Else
                            StatusMessages.StatusText = LangTrans.D1609
                            StatusMessages.Show2()
                            line1 = line1 & StatusMessages.Value2
                        End If


                    End If
                End If

                Dim o As New System.Text.StringBuilder()
                Dim fileName As String = _outputPath

                'write to file
                My.Computer.FileSystem.WriteAllText(fileName, line1, False)
                o.AppendLine(fileName)
                o.AppendLine()

                o.AppendLine(LangTrans.D1610)
                o.Append(line1)

                ' The path is wrapped in quotes so Notepad gets it as one argument even if it has
                ' spaces. Shell then starts Notepad maximized and focused.
                fileName = CStr(Chr(34) & fileName & Chr(34))
                Dim link As String = "Notepad.exe" & Chr(32) & fileName
                Shell(link, vbMaximizedFocus)
            End If

        End Sub


    End Class

End Namespace
