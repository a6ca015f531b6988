' Builds a text report of positions for marked traces and rebuilds the trace data file with two
' interpolated numbering columns. CreateReport appends a fixed-width table to the file at
' _outputPath, one row per trace whose SegmentStarts flag is 1, and then opens that file with a
' shell command. LoadBinaryData reads the two numbering columns of each record of WorkFilePath
' into AppSettings3.PowerValues and PowerSamples, can fill gaps between changing values with
' linear steps, and then calls WriteTempBinary. WriteTempBinary copies the records to a new
' temporary file with those columns replaced. When the active scan form is a MainForm, it also
' points WorkFilePath, TotalTraceCount and the main form's labels at that file. LoadBinaryData and
' WriteTempBinary share one record layout of SampleCount + 4 four-byte singles.
Imports App

Namespace PelmeLin
    Partial Public Class GPSPos
        Inherits System.Windows.Forms.Form

#Region "inner declarations"
#End Region

        ''' <summary>
        ''' Each call appends a whole report (header, rows, footer) to the same output file, so
        ''' repeated calls stack reports one after another.
        ''' </summary>
        Public Sub CreateReport()

            ' On Error Resume Next lets a failure at any statement, such as creating the COM
            ' object or opening the file, pass without stopping the report; execution goes on with
            ' the next statement.
            On Error Resume Next

            ' Global settings are refreshed only when the active scan form is a MainForm.
            ' Otherwise the current AppSettings3 values are used as they stand.
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                With CType(EncoderState.ActiveScanForm, MainForm)
                    .GetGlobalSettings()
                End With
            End If
            _projection = New GpsToolkit.GpsProjection
            _gridParameters = New GpsToolkit.GpsGridParameters
            _secondGridParameters = New GpsToolkit.GpsGridParameters
            Dim objGpsRegString As GpsToolkit.GpsUtilities
            ' The utilities object is created late-bound by a decoded class name and given its
            ' registration code before the grid parameters are loaded.
            objGpsRegString = CType(CreateObject(StringTable.DecodeString(15089)), GpsToolkit.GpsUtilities)
            objGpsRegString.RegistrationCode = StringTable.DecodeString(15140)

            ' The two grid ids come from DataIndexValue and SampleCount. Whether both are nonzero
            ' also decides, in the rows and in the footer, if projected values are written.
            _gridParameters.LoadFromId(AppSettings3.DataIndexValue)
            _secondGridParameters.LoadFromId(AppSettings3.SampleCount)

            On Error Resume Next
            Dim point As Long
            Dim dpoint As Single
            Dim fn As String = _outputPath

            Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(fn)
            Dim str As String = Nothing
            Dim tmp As String
            ' The first title is padded to 6 characters and each later title to 10, joined by five
            ' spaces, matching the column widths of the data rows.
            tmp = StringTable.DecodeString(29503)
            tmp = tmp.PadRight(6)
            str = tmp
            tmp = StringTable.DecodeString(29326)
            tmp = tmp.PadRight(10)
            str &= Space(5) & tmp
            tmp = StringTable.DecodeString(29345)
            tmp = tmp.PadRight(10)
            str &= Space(5) & tmp
            tmp = StringTable.DecodeString(29514)
            tmp = tmp.PadRight(10)
            str &= Space(5) & tmp
            tmp = StringTable.DecodeString(29533)
            tmp = tmp.PadRight(10)
            str &= Space(5) & tmp
            tmp = StringTable.DecodeString(29552)
            tmp = tmp.PadRight(10)
            str &= Space(5) & tmp
            sw.WriteLine(str)
            str = StringTable.DecodeString(3422)
            sw.WriteLine(str)
            Dim sl, dms, x, y As String
            Dim iLogMarkers As Single = CSng(txtMarkersD.Text)
            Dim lnt As Single = 0
            Dim lct As Single = 0
            dpoint = 0
            ' Trace 0 is never reported because the loop starts at 1.
            For point = 1 To EncoderState.TotalTraceCount - 1
                If SignalBuffers.SegmentStarts(point) = 1 Then
                    ' dpoint is a running total over reported traces only. For example, values 1.5
                    ' and 2.0 on two marked traces print 1.5 and then 3.5 in the last column.
                    dpoint += AppSettings3.ResultValues(point)
                    tmp = point.ToString
                    sl = tmp.PadRight(6)
                    ' GridXValues is treated as latitude and GridYValues as longitude, here and in
                    ' the degree conversion below.
                    _latitude = AppSettings3.GridXValues(point)
                    _longitude = AppSettings3.GridYValues(point)
                    ' Projected values are written only when both grid ids are nonzero. Otherwise
                    ' both columns get the same placeholder text.
                    If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                        _northing = AppSettings3.SpectrumValues(point)
                        _easting = AppSettings3.WindowValues(point)
                        x = CStr(_northing)
                        y = CStr(_easting)
                    Else
                        x = StringTable.DecodeString(29280)
                        y = StringTable.DecodeString(29280)
                    End If
                    x = x.PadRight(10)
                    sl &= Space(5) & x
                    y = y.PadRight(10)
                    sl &= Space(5) & y
                    ' Only when FilterMode is 1 does a row gain the two degree-minute-second
                    ' columns.
                    If AppSettings3.FilterMode = 1 Then
                        ' Fix truncates toward zero and the sign is written once, so minutes and
                        ' seconds count from the whole degree. For example, -12.25 gives -12
                        ' degrees and 15 minutes.
                        _wholeDegrees = CInt(Fix(AppSettings3.GridXValues(point)))
                        ' Example: 12.5125 gives a fraction of 0.5125, which is 30.75 minutes, so
                        ' 30 whole minutes and about 45 seconds.
                        _fractionalDegrees = CSng(Math.Abs(AppSettings3.GridXValues(point) - _wholeDegrees))
                        _minutes = Fix(_fractionalDegrees * 60)
                        _exactSeconds = (_fractionalDegrees * 60 - _minutes) * 60
                        ' Seconds are rounded by formatting them with a fixed pattern and
                        ' converting the text back to Single.
                        _roundedSeconds = CSng(Format(_exactSeconds, StringTable.DecodeString(15813)))
                        ' The minus sign is taken from the raw value, not from _wholeDegrees, so
                        ' -0.5 still prints with a sign even though Fix gives 0 degrees.
                        dms = If(AppSettings3.GridXValues(point) < 0, "-", "") & Math.Abs(_wholeDegrees) & StringTable.DecodeString(29265) & _minutes & StringTable.DecodeString(29270) & _roundedSeconds
                        dms = dms.PadRight(10)
                        sl &= Space(5) & dms

                        ' Same conversion for the longitude column.
                        _wholeDegrees = CInt(Fix(AppSettings3.GridYValues(point)))
                        _fractionalDegrees = CSng(Math.Abs(AppSettings3.GridYValues(point) - _wholeDegrees))
                        _minutes = Fix(_fractionalDegrees * 60)
                        _exactSeconds = (_fractionalDegrees * 60 - _minutes) * 60
                        _roundedSeconds = CSng(Format(_exactSeconds, StringTable.DecodeString(15813)))
                        dms = If(AppSettings3.GridYValues(point) < 0, "-", "") & Math.Abs(_wholeDegrees) & StringTable.DecodeString(29265) & _minutes & StringTable.DecodeString(29270) & _roundedSeconds
                        dms = dms.PadRight(10)
                        sl &= Space(5) & dms
                    End If

                    ' The last column is the running total dpoint, formatted with a fixed pattern.
                    dms = Format(dpoint, StringTable.DecodeString(15822))
                    dms = dms.PadRight(10)
                    sl &= Space(5) & dms

                    str = sl & StringTable.DecodeString(6616)
                    sw.WriteLine(str)

                End If
            Next

            ' The footer holds the current local date and time. It then gives the source FilePath
            ' when projection was used, or a fixed text when it was not.
            Dim dt As Date = Now
            str = StringTable.DecodeString(29364) & dt.ToShortDateString & StringTable.DecodeString(3768) & dt.ToShortTimeString
            sw.WriteLine(str)
            If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                str = StringTable.DecodeString(29401) & AppSettings3.FilePath
            Else
                str = StringTable.DecodeString(29418)
            End If
            sw.WriteLine(str)

            ' The writer is flushed and closed before the shell command opens the file, so the
            ' opened file already holds the full report.
            sw.Flush()
            sw.Close()
            Shell(StringTable.DecodeString(29234) & fn, AppWinStyle.MaximizedFocus)

        End Sub

        ''' <summary>
        ''' Reads the two numbering columns of every trace record, can interpolate them once, and
        ''' hands them to WriteTempBinary to rebuild the file.
        ''' </summary>
        Private Sub LoadBinaryData()
            Dim ByteStep As Long
            Dim fn As Integer = FreeFile()
            Dim value As Double
            Dim vlen As Integer

            Dim DL As Short = EncoderState.SampleCount + 4 'The length of a float array which is needed by the solution
            Dim Arr(DL - 1) As Single
            On Error Resume Next

            FileOpen(fn, EncoderState.WorkFilePath, OpenMode.Binary)

            With Me.ProgressBar
                .Maximum = EncoderState.TotalTraceCount
                .Minimum = 0
                .Value = 0
                .Visible = True
            End With

            ' Both arrays are sized TotalTraceCount + 1 and refilled from the file on every call.
            ReDim AppSettings3.PowerValues(EncoderState.TotalTraceCount)
            ReDim AppSettings3.PowerSamples(EncoderState.TotalTraceCount)

            Dim point As Long
            For point = 0 To EncoderState.TotalTraceCount - 1
                Application.DoEvents()
                ' Each record is SampleCount + 4 singles of 4 bytes, and FileGet positions start at 1.
                ' With SampleCount = 512 a record is 2064 bytes, so record 2 starts at byte 4129.
                ByteStep = point * (EncoderState.SampleCount + 4) * 4 + 1
                ' A record that would run past the end of the file stops the loop, and the
                ' remaining entries of both arrays stay zero.
                If ByteStep + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fn) Then Exit For
                ' FileGet fills the whole Arr array, so one call reads exactly one record.
                FileGet(fn, Arr, ByteStep)
                vlen = CInt(EncoderState.SampleCount)
                ' Index SampleCount holds the first numbering column and SampleCount + 1 holds the second.
                value = Arr(vlen)
                AppSettings3.PowerValues(point) = value
                vlen = CInt(EncoderState.SampleCount + 1)
                value = Arr(vlen)
                AppSettings3.PowerSamples(point) = value

                Me.ProgressBar.Value = point 'progressbar

            Next

            FileClose(fn)


            Dim point1, point22, dist As Long
            Dim LnStep, z, z1 As Single
            'interpolation of the first column
            If Me.CheckBox3.Checked = True Then
                ' Interpolation runs only while CheckBox3 is checked, and only once.
                ' _isInitialized is set True at the end, so later calls just reload the raw
                ' columns.
                If _isInitialized = False Then
                    With Me.ProgressBar
                        .Maximum = EncoderState.TotalTraceCount
                        .Minimum = 0
                        .Value = 0
                        .Visible = True
                    End With
                    Me.Label3.Text = StringTable.DecodeString(27069)
                    Me.Label3.Visible = True
                    ' A zero value counts as no reading and is skipped. For a nonzero value z, the
                    ' scan finds the first later trace with a different value z1. If z1 is
                    ' positive, the traces in between are filled in equal steps up to and
                    ' including z1's trace.
                    For point = 1 To EncoderState.TotalTraceCount - 2
                        Me.ProgressBar.Value = point 'progressbar
                        If AppSettings3.PowerValues(point) <> 0 Then
                            z = AppSettings3.PowerValues(point)
                            dist = 0
                            For point1 = point + 1 To EncoderState.TotalTraceCount - 2
                                z1 = AppSettings3.PowerValues(point1)
                                If z1 <> z Then
                                    dist = point1
                                    Exit For
                                End If
                            Next
                            ' When no different value appears up to TotalTraceCount - 2, the run
                            ' is left as read. When z1 is zero or negative, nothing is filled, but
                            ' the loop still jumps past the run.
                            If dist <> 0 Then
                                If z1 > 0 Then
                                    ' Example: values 10, 10, 10, 16 at traces 1 to 4 give dist =
                                    ' 4 and LnStep = 6 / 3 = 2, so traces 2, 3 and 4 become 12, 14
                                    ' and 16.
                                    LnStep = (z1 - z) / (dist - point)
                                    point22 = 1
                                    For point1 = point + 1 To dist
                                        AppSettings3.PowerValues(point1) = z + LnStep * point22
                                        point22 += 1
                                    Next
                                End If
                                ' Setting the loop variable to dist makes the next pass start just
                                ' after the filled run, so no run is filled twice.
                                point = dist
                            End If
                        End If
                    Next
                    'end of the first column
                    'interpolation of the second column
                    With Me.ProgressBar
                        .Maximum = EncoderState.TotalTraceCount
                        .Minimum = 0
                        .Value = 0
                        .Visible = True
                    End With
                    ' Same interpolation for the second column, PowerSamples.
                    For point = 1 To EncoderState.TotalTraceCount - 2
                        Me.ProgressBar.Value = point 'progressbar
                        If AppSettings3.PowerSamples(point) <> 0 Then
                            z = AppSettings3.PowerSamples(point)
                            dist = 0
                            For point1 = point + 1 To EncoderState.TotalTraceCount - 2
                                z1 = AppSettings3.PowerSamples(point1)
                                If z1 <> z Then
                                    dist = point1
                                    Exit For
                                End If
                            Next
                            If dist <> 0 Then
                                If z1 > 0 Then
                                    LnStep = (z1 - z) / (dist - point)
                                    point22 = 1
                                    For point1 = point + 1 To dist
                                        AppSettings3.PowerSamples(point1) = z + LnStep * point22
                                        point22 += 1
                                    Next
                                End If
                                point = dist
                            End If
                        End If
                    Next


                    ' The interpolated arrays are written into the rebuilt file before
                    ' _isInitialized is set.
                    WriteTempBinary()

                    Me.Label3.Visible = False
                    Me.ProgressBar.Visible = False
                    _isInitialized = True
                End If
            End If

        End Sub

        ''' <summary>
        ''' Copies source records into a new temporary file, replacing the two numbering columns
        ''' with the in-memory arrays. It then switches the application to that file when a MainForm
        ''' is active.
        ''' </summary>
        Private Sub WriteTempBinary()
            Dim point, index As Long
            Dim fLN As Single

            Dim fnum2 As Integer = FreeFile()
            ' The rebuilt header file goes to a new temporary file, and the source named by WorkFilePath
            ' is only read.
            Dim TmpCDIntFileLine As String = My.Computer.FileSystem.GetTempFileName

            ' The source is opened before On Error Resume Next takes effect, so a failure to open
            ' it is raised to the caller.
            FileOpen(fnum2, EncoderState.WorkFilePath, OpenMode.Binary)
            _dataStream = IO.File.OpenWrite(TmpCDIntFileLine)
            ' Text59 points at the temporary file right away and is set again below.
            EncoderState.Text59 = TmpCDIntFileLine

            On Error Resume Next
            Dim bs As Long = EncoderState.SampleCount + 4
            Dim fl(bs - 1) As Single
            With Me.ProgressBar
                .Maximum = EncoderState.TotalTraceCount
                .Minimum = 0
                .Value = 0
                .Visible = True
            End With
            Me.Label3.Text = StringTable.DecodeString(29577)
            Me.Label3.Visible = True

            Dim index2 As Long
            For point = 1 To EncoderState.TotalTraceCount - 1
                Application.DoEvents()

                Me.ProgressBar.Value = point 'progressbar

                ' For point = 1 the read starts at byte 1, so pass point reads source record point
                ' - 1. With SampleCount = 512, pass 2 reads from byte 2065.
                Dim ByteStep As Long = (point - 1) * (EncoderState.SampleCount + 4) * 4 + 1
                ' Copying stops at the first record that would run past the end of the source
                ' file.
                If ByteStep + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fnum2) Then Exit For
                FileGet(fnum2, fl, ByteStep)
                ' The first SampleCount singles are the trace samples and are copied unchanged.
                For index = 0 To EncoderState.SampleCount - 1
                    fLN = fl(index)   'float value write fl(index)
                    ' BitConverter.GetBytes gives the four bytes of the Single in the machine's
                    ' byte order, and the Do loop writes indexes 0 to 3 one at a time.
                    _buffer = BitConverter.GetBytes(fLN) ' changing to byte array
                    _byteIndex = 0
                    Do
                        _dataStream.WriteByte(_buffer(_byteIndex)) 'writing
                        _byteIndex += 1
                    Loop Until _byteIndex > 3
                Next index

                ' PowerValues goes into slot SampleCount and PowerSamples into slot SampleCount +
                ' 1. These are the slots LoadBinaryData reads them from, so a later load gets the
                ' interpolated values back.
                fLN = AppSettings3.PowerValues(point)
                _buffer = BitConverter.GetBytes(fLN) ' changing to byte array
                _byteIndex = 0
                Do
                    _dataStream.WriteByte(_buffer(_byteIndex)) 'writing
                    _byteIndex += 1
                Loop Until _byteIndex > 3


                fLN = AppSettings3.PowerSamples(point)
                _buffer = BitConverter.GetBytes(fLN) ' changing to byte array
                _byteIndex = 0
                Do
                    _dataStream.WriteByte(_buffer(_byteIndex)) 'writing
                    _byteIndex += 1
                Loop Until _byteIndex > 3

                ' The source value at SampleCount + 2 is kept and the last slot is written as zero, so
                ' each record stays SampleCount + 4 singles long.
                index2 = EncoderState.SampleCount + 2
                fLN = fl(index2)
                _buffer = BitConverter.GetBytes(fLN) ' changing to byte array
                _byteIndex = 0
                Do
                    _dataStream.WriteByte(_buffer(_byteIndex)) 'writing
                    _byteIndex += 1
                Loop Until _byteIndex > 3
                fLN = 0
                _buffer = BitConverter.GetBytes(fLN) ' changing to byte array
                _byteIndex = 0
                Do
                    _dataStream.WriteByte(_buffer(_byteIndex)) 'writing
                    _byteIndex += 1
                Loop Until _byteIndex > 3
            Next point

            Me.Label3.Visible = False
            Me.ProgressBar.Visible = False

            ' Both handles are closed before the new file is opened again below to measure it.
            _dataStream.Close()
            FileClose(fnum2)

            _dataStream.Close()
            FileClose(fnum2)


            ' Only with a MainForm as the active scan form does the application switch to the
            ' rebuilt file. Otherwise the temporary file is written, but WorkFilePath and
            ' TotalTraceCount keep their old values.
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                With CType(EncoderState.ActiveScanForm, MainForm)
                    EncoderState.Text59 = TmpCDIntFileLine
                    RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)
                    Dim fl2 As Integer = FreeFile()
                    FileOpen(fl2, EncoderState.Text59, OpenMode.Binary)
                    ' The length is measured on the file just written. Since at most
                    ' TotalTraceCount - 1 records were written, the recomputed count can be one
                    ' lower than before.
                    EncoderState.TraceFileLength = LOF(fl2)
                    FileClose(fl2)
                    ' The trace count now comes from the rebuilt file. With SampleCount = 512, a
                    ' 2,064,000-byte file gives 1000 traces.
                    EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))

                    ' Int04 is taken from the main form's lblEnd text. If that text is not
                    ' numeric, the error is passed over by On Error Resume Next.
                    EncoderState.Int04 = CInt(.lblEnd.Text)

                    ScanListUpdater.UpdateScanLists()
                    .lblSampl.Text = CStr(EncoderState.SampleCount)
                    .lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
                    .lblTempF.Text = TmpCDIntFileLine
                    .GetValue()
                    ' WorkFilePath follows lblTempF after GetValue runs. lblTempF was set to the
                    ' temporary file above, so later loads read the rebuilt file.
                    EncoderState.WorkFilePath = .lblTempF.Text
                End With
            End If

        End Sub
    End Class
End Namespace
