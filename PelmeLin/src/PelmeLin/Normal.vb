' Resamples a trace file so that its marker traces end up evenly spaced. Load copies counts and
' labels from the active MainForm and starts Timer2, which scans the work file for markers into
' TimeFile. When Label3 equals the text Show2 gives for key "100" (the "100" lookup), Timer1 also
' runs and takes the markers from SampleTimes instead. Either path sets MedianValue to the mean
' marker gap. Each conversion reads one trace at a time into ArrViewFile and lets NextTrace append
' it to the StreamDat temp file, keeping, dropping or repeating traces. After both files are
' closed, SaveMarkers rewrites the first Single of every trace and the MainForm is pointed at the
' new file.
Imports System.IO
Imports System.Globalization
Imports App

Namespace PelmeLin
''' <summary>
''' Dialog that evens out trace spacing. A trace is (SampleCount + 4) Singles of 4 bytes each, and a
''' marker trace has AmplitudeMax in its first Single.
''' </summary>
Public Class Normal

    ''' <summary>
    ''' Distance value shown in txtMM. Timer2 derives it as MedianValue / TracePerMeter rounded to
    ''' one decimal, and Timer1 reads it from the MainForm's lblGPSDist. NormalizeTraceDistance
    ''' divides the mean marker gap by it to suggest txtTr_u.
    ''' </summary>
    Private GPS_DistValue As Single
    ''' <summary>
    ''' Holds the mean gap, in traces, between consecutive markers, not a median. It becomes a whole
    ''' number when the Double quotient is stored.
    ''' </summary>
    Private MedianValue As Integer
    ''' <summary>
    ''' Copied from the MainForm's lblScMet in Load; Timer2_Tick uses it as the divisor for
    ''' GPS_DistValue.
    ''' </summary>
    Private TracePerMeter As Integer
    ''' <summary>
    ''' Button3_Click stores the integer value of txtTr_u here and derives temp_Tr_u from it.
    ''' </summary>
    Private old_Tr_u As Integer
    ''' <summary>
    ''' Target number of traces between two markers, txtTr_u times txtMM rounded to an Integer.
    ''' StretchFile keeps, drops or repeats traces in each marker interval to approach it.
    ''' </summary>
    Private temp_Tr_u As Integer

    Private TempArray() As Single
    Private newTrInterval As Integer
    ''' <summary>
    ''' Buffer for one trace. Every reader fills it with FileGet and NextTrace writes from it, so it
    ''' must hold SampleCount + 4 Singles while a conversion runs; it is shrunk to one element
    ''' afterwards.
    ''' </summary>
    Private ArrViewFile() As Single
    Private NewTempFile As String
    Private NewFname As String

    ''' <summary>
    ''' Output stream of the temp file. Each conversion routine opens it and only NextTrace writes
    ''' to it. It must be closed before SaveMarkers reopens the same file with FileOpen.
    ''' </summary>
    Private StreamDat As FileStream
    Private Bytes As Long
    Private FileDat() As Byte
    Private normalize As Integer
    Private VararryBT() As Integer
    Private MediumSample As Integer

    ''' <summary>
    ''' Repeat intervals for StretchFile_Multy: an extra copy of the current trace is written
    ''' whenever the matching counter reaches one of these values.
    ''' </summary>
    Private SkippEndRange As Integer
    Private SkippStartRange As Integer
    ''' <summary>
    ''' Marker step used by SaveMarkers: txtMM times txtTr_u, at least 1.
    ''' </summary>
    Private TrSkipp As Integer

    ''' <summary>
    ''' Trace counts compared by NormMulty to choose between stretching and skipping. The skip
    ''' routines treat NewFileSize as the traces present and OldFileSize as the traces wanted.
    ''' </summary>
    Private OldFileSize As Long
    Private TrOffset As Long
    Private NewFileSize As Long
    ''' <summary>
    ''' Bounds, both excluded, of the traces the skip loops visit when Label3 differs from the "100"
    ''' lookup. NormMulty sets them to 1 and TotalTraceCount.
    ''' </summary>
    Private Temp_TrStart As Long
    Private Temp_TrEnd As Long

    ''' <summary>
    ''' Input of Arctan and its result in degrees.
    ''' </summary>
    Private ArcTanValue As Double
    Private ArcTanDegrees As Double

    Private SkipTr As Integer
    Private FoundEnd As Boolean = False
    Private Normalization As Single
    ''' <summary>
    ''' Nothing sets it, so Load always fills the form from the open file.
    ''' </summary>
    Private Stopp_Load_DIAGRAM As Boolean
    ''' <summary>
    ''' The new and the old trace interval, read from their labels when the file is resampled.
    ''' </summary>
    Private OldTw As Single
    Private OldTr As Single

    ''' <summary>
    ''' Number of marker entries in TimeFile, which holds marker trace indexes. InputTrSamp fills
    ''' them in ascending trace order, and the differences between neighbours are the trace counts
    ''' per marker interval.
    ''' </summary>
    Private amountOfFiles As Long = 0
    Private TimeFile() As Long

    ''' <summary>
    ''' Fills TimeFile with the index of each marker trace and amountOfFiles with their count,
    ''' reading only the first Single of each trace from the work file. With no markers, TimeFile
    ''' keeps its single element 0 and the count is 0, which NormTrSamp then turns into a spacing of
    ''' 0.
    ''' </summary>
    Private Sub InputTrSamp()
        ReDim TimeFile(0)
        amountOfFiles = 0

        Dim X As Long
        Dim Mstart As Long
        Dim _Float As Single
        Dim DataFil As Integer = FreeFile()

        FileOpen(DataFil, WorkFilePath, OpenMode.Binary)

        MDIParent1.PrBar.Minimum = 0
        MDIParent1.PrBar.Maximum = TotalTraceCount
        MDIParent1.PrBar.Value = 0
        MDIParent1.PrBar.Visible = True

        ' Only traces 0 to TotalTraceCount - 2 are checked.
        For X = 0 To TotalTraceCount - 2

            ' Byte position for FileGet, which is 1-based. With SampleCount = 512 a trace is 2064
            ' bytes, so trace 3 starts at byte 6193.
            Mstart = X * ((Globals.SampleCount + 4) * 4) + 1
            MDIParent1.PrBar.Value = CInt(X)

            ' A read happens only where the Single's four bytes, Mstart to Mstart + 3, lie inside
            ' the file. Start positions at or near the end are passed over without an error.
            If Mstart + 4 < LOF(DataFil) Then

                FileGet(DataFil, _Float, Mstart)

                ' A trace counts as a marker only when its first Single exactly equals AmplitudeMax.
                If _Float = AmplitudeMax Then
                    ' The array grows by one slot per marker and keeps earlier entries, so
                    ' TimeFile ends with exactly amountOfFiles elements.
                    ReDim Preserve TimeFile(amountOfFiles)
                    TimeFile(amountOfFiles) = X
                    amountOfFiles = amountOfFiles + 1
                End If

            End If

        Next X

        FileClose(DataFil)

        lblAmountMarkers.Text = amountOfFiles

    End Sub

    ''' <summary>
    ''' Computes the mean marker gap from SampleTimes rather than from the file scan, shows it, and
    ''' suggests txtTr_u as that gap divided by GPS_DistValue. Example: SampleTimes = {100, 150,
    ''' 210, 260, 300} has UBound 4, so the loop uses entries 0 to 3 and Tottal = 160. MedianValue =
    ''' 160 / 3, stored as 53, and with GPS_DistValue 2.5 txtTr_u becomes 21.
    ''' </summary>
    Private Sub NormalizeTraceDistance()
        Dim GPSTimeDiff As Integer
        Dim t As Long
        Dim Tottal As Long = 0

        ' The count is taken as the upper bound, so the last element of SampleTimes takes no part
        ' in the gaps.
        amountOfFiles = UBound(SampleTimes)
        ReDim TimeFile(amountOfFiles)
        ' TimeFile now refers to the same array as SampleTimes, which StretchFile later walks;
        ' this assignment replaces the array made by the ReDim above.
        TimeFile = SampleTimes

        MDIParent1.PrBar.Minimum = 0
        MDIParent1.PrBar.Maximum = CInt(amountOfFiles)
        MDIParent1.PrBar.Value = 0
        MDIParent1.PrBar.Visible = True

        ' The gaps telescope, so Tottal ends as TimeFile(amountOfFiles - 1) - TimeFile(0).
        For t = 1 To amountOfFiles - 1

            Application.DoEvents()
            GPSTimeDiff = TimeFile(t) - TimeFile(t - 1)
            Tottal = Tottal + GPSTimeDiff
            MDIParent1.PrBar.Value = CInt(t)

        Next t

        PrBar.Value = 0

        ' The divisor is the number of gaps summed by the loop.
        MedianValue = Tottal / (amountOfFiles - 1)

        lblMedian.Text = MedianValue

        lblAmountMarkers.Text = amountOfFiles

        txtTr_u.Text = Math.Round(MedianValue / GPS_DistValue)

        MDIParent1.PrBar.Visible = False
        ' The dialog was hidden in Load and is shown only once a spacing is known.
        Me.Visible = True

    End Sub

    ''' <summary>
    ''' Recomputes the average marker spacing from the markers InputTrSamp found. With fewer than
    ''' two markers the spacing is set to 0.
    ''' </summary>
    Private Sub NormTrSamp()
        ' The body runs only when Label3 differs from the "100" lookup. In the other case Timer1
        ' supplies the spacing through NormalizeTraceDistance.
        StatusMessages.StatusText = "100"
        Show2()

        If Label3.Text <> StatusMessages.Value2 Then
            Dim t As Long
            Dim Tottal As Long = 0

            ReDim VararryBT(0)

            PrBar.Minimum = 0
            PrBar.Maximum = CInt(amountOfFiles)
            PrBar.Value = 0

            Dim GPSTimeDiff As Integer

            ' Same telescoping sum as in NormalizeTraceDistance. With markers at 0, 40, 85 and
            ' 120, amountOfFiles is 4, Tottal is 120 and MedianValue is 40.
            For t = 1 To amountOfFiles - 1

                Application.DoEvents()
                GPSTimeDiff = TimeFile(t) - TimeFile(t - 1)
                Tottal = Tottal + GPSTimeDiff
                PrBar.Value = CInt(t)

            Next t

            PrBar.Value = 0

            If amountOfFiles > 1 Then
                MedianValue = Tottal / (amountOfFiles - 1)
            Else
                MedianValue = 0
            End If

            lblMedian.Text = MedianValue

            MDIParent1.PrBar.Visible = False
            Me.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Copies the trace count, positions, path, traces per meter and marker amplitude from the
    ''' active MainForm, then starts Timer2 so the marker scan runs after Load returns; Timer2
    ''' disables itself on its first tick. When Label3 equals the "100" lookup, the two edits stay
    ''' disabled, Label8 shows and Timer1 is started as well.
    ''' </summary>
    Private Sub Normal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stays hidden until NormTrSamp or NormalizeTraceDistance has a spacing to show.
        Me.Visible = False
        StatusMessages.StatusText = "100"
        Show2()
        Text = StatusMessages.Value2
        TextLanguage_TAG()

        Dim ci As New CultureInfo("en-US")
        CultureInfo.DefaultThreadCurrentCulture = ci

        If Stopp_Load_DIAGRAM = False Then

            lblFname.Text = My.Computer.FileSystem.GetName(OpenedFilePath)

            PrBar.Minimum = 0
            PrBar.Maximum = NewFileSize + 1
            PrBar.Value = 0

            ActiveScanForm = MDIParent1.ActiveMdiChild

            If TypeOf ActiveScanForm Is MainForm Then
                Dim participant2 As MainForm = CType(ActiveScanForm, MainForm)

                ' TotalTraceCount and AmplitudeMax are not declared in this class. They are set
                ' here from label texts by implicit conversion, and InputTrSamp relies on both.
                TotalTraceCount = participant2.lblAmScans.Text
                lblStLat.Text = participant2.lblStLat.Text
                lblStLon.Text = participant2.lblStLon.Text
                lblPath.Text = participant2.lblTempF.Text
                lblEndLat.Text = participant2.lblEndLat.Text
                lblEndLon.Text = participant2.lblEndLon.Text
                txtTr_u.Text = participant2.lblScMet.Text

                TracePerMeter = participant2.lblScMet.Text
                AmplitudeMax = participant2.lblMaxB_y.Text
                txtMM.Text = participant2.SampleIntervalLabel.Text
                Normalization = participant2.SampleIntervalLabel.Text

                StatusMessages.StatusText = "100"
                Show2()
                ' txtMM first gets the sample interval and is then replaced by MedianValue /
                ' TracePerMeter, truncated. Timer2_Tick overwrites it again once the scan is done.
                txtMM.Text = Fix(MedianValue / TracePerMeter)

                Timer2.Enabled = True

                If Label3.Text = StatusMessages.Value2 Then
                    txtTr_u.Enabled = False
                    txtMM.Enabled = False
                    Label8.Visible = True
                    Timer1.Enabled = True
                End If

            End If
        End If

        If Stopp_Load_DIAGRAM = True Then

            Normalization = 1.0
            SkipTr = 1

        End If

    End Sub

    ''' <summary>
    ''' Shrinks the file by dropping traces in a regular pattern worked out from NewFileSize (traces
    ''' present) and OldFileSize (traces wanted). The kept traces go to a new temp file, and then
    ''' markers are placed. NormMulty calls it only when OldFileSize is below NewFileSize.
    ''' </summary>
    Private Sub SkipNewFileMulty()
        Dim X As Long
        Dim Mstart As Long
        Dim NewAmountOfSample As Long

        ActiveScanForm = MDIParent1.ActiveMdiChild

        NewTempFile = My.Computer.FileSystem.GetTempFileName()
        NewFname = My.Computer.FileSystem.GetName(NewTempFile)

        Dim DataFil As Integer = FreeFile()
        FileOpen(DataFil, WorkFilePath, OpenMode.Binary)

        StreamDat = System.IO.File.OpenWrite(NewTempFile)

        NewAmountOfSample = Globals.SampleCount + 4

        ReDim ArrViewFile(NewAmountOfSample - 1)

        Dim JumpAhead As Integer
        Dim ConnectTrace As Integer
        Dim Alll_W As Integer
        Dim TotalWritten As Long = 0

        ' From here on, a run-time error skips the failing statement instead of stopping the
        ' method, and the target of a failed assignment keeps its previous value.
        On Error Resume Next

        ' Example: NewFileSize 1000 and OldFileSize 800 give Alll_W 200, JumpAhead 5, Part_Val 200
        ' and VaValue -600. ConnectTrace is then 0 and every fifth trace is dropped, which leaves
        ' 800.
        Alll_W = NewFileSize - OldFileSize
        JumpAhead = Math.Ceiling(NewFileSize / Alll_W)

        Dim Part_Val As Long = NewFileSize / JumpAhead

        Dim VaValue As Integer = Part_Val - OldFileSize

        ' ConnectTrace is non-zero only when fewer than about half the traces are wanted.
        ' NewFileSize 1000 and OldFileSize 400 give JumpAhead 2, Part_Val 500, VaValue 100 and
        ' ConnectTrace 5.
        If VaValue > 0 Then
            ConnectTrace = Math.Ceiling(Part_Val / VaValue)
        Else
            ConnectTrace = 0
        End If

        PrBar.Minimum = 0
        PrBar.Maximum = TotalTraceCount - 1
        PrBar.Value = 0

        Dim Counter_TR As Long = 0

        StatusMessages.StatusText = "100"
        Show2()

        Dim StartTrace As Long
        Dim EndTrace As Long

        ' When Label3 equals the "100" lookup, the whole file is walked up to one index past the
        ' last trace, and the length check stops that extra step. Otherwise only the traces
        ' strictly between Temp_TrStart and Temp_TrEnd are visited.
        If Label3.Text = StatusMessages.Value2 Then
            StartTrace = 0
            EndTrace = TotalTraceCount
        Else
            StartTrace = Temp_TrStart + 1
            EndTrace = Temp_TrEnd - 1
        End If

        For X = StartTrace To EndTrace

            PrBar.Value = CInt(X)

            Counter_TR += 1

            If ConnectTrace <> 0 Then

                ' A quotient equals its Fix exactly when Counter_TR is a multiple of the divisor.
                ' A trace is therefore written only when its count is a multiple of neither
                ' JumpAhead nor ConnectTrace. With 2 and 5, counts 1, 3, 7 and 9 of each ten are
                ' written.
                If Counter_TR / JumpAhead <> Fix(Counter_TR / JumpAhead) Then

                    If Counter_TR / ConnectTrace <> Fix(Counter_TR / ConnectTrace) Then

                        Mstart = X * (Globals.SampleCount + 4) * 4 + 1

                        ' Stops at the first trace whose last byte, at 1-based position Mstart +
                        ' trace size - 1, lies past the end of the file, so a partial trace is
                        ' never read.
                        If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                            Exit For
                        End If

                        FileGet(DataFil, ArrViewFile, Mstart)

                        NextTrace()
                        TotalWritten = TotalWritten + 1

                    End If
                End If

                ' At common multiples of both divisors, one more input trace is passed over. With
                ' JumpAhead 2 and ConnectTrace 5, each ten counts consume eleven traces and write
                ' four.
                If Counter_TR / JumpAhead = Fix(Counter_TR / JumpAhead) And Counter_TR / ConnectTrace = Fix(Counter_TR / ConnectTrace) Then
                    X = X + 1
                End If

            End If

            If ConnectTrace = 0 Then

                ' Drops every JumpAhead-th counted trace and writes all the others.
                If Counter_TR / JumpAhead <> Fix(Counter_TR / JumpAhead) Then

                    Mstart = X * (Globals.SampleCount + 4) * 4 + 1

                    If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                        Exit For
                    End If

                    'Get values from datafil
                    FileGet(DataFil, ArrViewFile, Mstart)

                    'write data to tempdata
                    NextTrace()
                    TotalWritten = TotalWritten + 1

                End If

            End If

        Next X

        FileClose(DataFil)

        StreamDat.Close()

        ' TotalTraceCount becomes the trace count of the new file, and SaveMarkers loops over exactly that
        ' many traces.
        TotalTraceCount = TotalWritten

        ' The buffer is shrunk once the files are closed; each conversion re-sizes it before
        ' NextTrace needs it.
        ReDim ArrViewFile(0)

        ' StreamDat is already closed at this point, because SaveMarkers opens the same temp file
        ' again.
        SaveMarkers()

    End Sub

#Region "Multy"

    ''' <summary>
    ''' Same skipping as SkipNewFileMulty, but the sizes come from the two unit labels scaled by
    ''' TotalTraceCount, and the dialog closes when it is done.
    ''' </summary>
    Public Sub SkipFileNow_Multy()
        Dim X As Long
        Dim Mstart As Long
        Dim NewAmountOfSample As Long

        ActiveScanForm = MDIParent1.ActiveMdiChild

        NewTempFile = My.Computer.FileSystem.GetTempFileName()

        Dim DataFil As Integer = FreeFile()
        FileOpen(DataFil, WorkFilePath, OpenMode.Binary)

        StreamDat = System.IO.File.OpenWrite(NewTempFile)

        NewAmountOfSample = Globals.SampleCount + 4

        ReDim ArrViewFile(NewAmountOfSample - 1)

        Dim JumpAhead As Integer
        Dim ConnectTrace As Integer
        Dim Alll_W As Integer
        Dim TotalWritten As Long = 0

        On Error Resume Next

        ' Both sizes scale TotalTraceCount by a label value. Labels 1.25 and 1.0 with 800 traces
        ' give NewFileSize 1000 and OldFileSize 800, so JumpAhead is 5 and every fifth trace is
        ' dropped.
        NewFileSize = CDbl(lblNewScan_Unit.Text) * TotalTraceCount
        OldFileSize = CDbl(lblScan_Unit.Text) * TotalTraceCount

        Alll_W = NewFileSize - OldFileSize
        JumpAhead = Math.Ceiling(NewFileSize / Alll_W)

        Dim Part_Val As Long = NewFileSize / JumpAhead

        Dim VaValue As Integer = Part_Val - OldFileSize

        If VaValue > 0 Then
            ConnectTrace = Math.Ceiling(Part_Val / VaValue)
        Else
            ConnectTrace = 0
        End If

        PrBar.Minimum = 0
        PrBar.Maximum = TotalTraceCount - 1
        PrBar.Value = 0

        Dim Counter_TR As Long = 0

        StatusMessages.StatusText = "100"
        Show2()

        Dim StartTrace As Long
        Dim EndTrace As Long

        If Label3.Text = StatusMessages.Value2 Then
            StartTrace = 0
            EndTrace = TotalTraceCount
        Else
            StartTrace = Temp_TrStart + 1
            EndTrace = Temp_TrEnd - 1
        End If

        For X = StartTrace To EndTrace

            PrBar.Value = CInt(X)

            Counter_TR += 1

            If ConnectTrace <> 0 Then

                ' Uses the same divisibility pattern as SkipNewFileMulty: a trace is written only
                ' when Counter_TR is a multiple of neither JumpAhead nor ConnectTrace.
                If Counter_TR / JumpAhead <> Fix(Counter_TR / JumpAhead) Then

                    If Counter_TR / ConnectTrace <> Fix(Counter_TR / ConnectTrace) Then

                        Mstart = X * (Globals.SampleCount + 4) * 4 + 1

                        If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                            Exit For
                        End If

                        FileGet(DataFil, ArrViewFile, Mstart)

                        NextTrace()
                        TotalWritten = TotalWritten + 1

                    End If
                End If

                If Counter_TR / JumpAhead = Fix(Counter_TR / JumpAhead) And Counter_TR / ConnectTrace = Fix(Counter_TR / ConnectTrace) Then
                    X = X + 1
                End If

            End If

            If ConnectTrace = 0 Then

                If Counter_TR / JumpAhead <> Fix(Counter_TR / JumpAhead) Then

                    Mstart = X * (Globals.SampleCount + 4) * 4 + 1

                    If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                        Exit For
                    End If

                    'Get values from datafil
                    FileGet(DataFil, ArrViewFile, Mstart)

                    'write data to tempdata
                    NextTrace()
                    TotalWritten = TotalWritten + 1

                End If

            End If

        Next X

        FileClose(DataFil)

        StreamDat.Close()

        TotalTraceCount = TotalWritten

        ReDim ArrViewFile(0)

        SaveMarkers()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Stretches the file by writing each input trace once plus extra copies at the SkippStartRange
    ''' and SkippEndRange intervals, then places markers and closes the dialog with an OK result.
    ''' Before reading, it replaces WorkFilePath with lblPath and Globals.SampleCount with
    ''' lblMulSamp, so both the input stride and every later stride follow these labels.
    ''' </summary>
    Public Sub StretchFile_Multy()
        Dim X As Long
        Dim Mstart As Long
        Dim Calibration As Single
        Dim NewAmountOfSample As Long

        ActiveScanForm = MDIParent1.ActiveMdiChild

        NewTempFile = My.Computer.FileSystem.GetTempFileName()
        WorkFilePath = lblPath.Text

        Dim DataFil As Integer = FreeFile()
        FileOpen(DataFil, WorkFilePath, OpenMode.Binary)

        StreamDat = System.IO.File.OpenWrite(NewTempFile)

        ' Setting the shared SampleCount here changes the trace size for NextTrace, SaveMarkers
        ' and every other reader after this call.
        Globals.SampleCount = lblMulSamp.Text

        NewAmountOfSample = Globals.SampleCount + 4
        ReDim ArrViewFile(NewAmountOfSample - 1)

        Dim Count As Integer = 0
        Dim Tr_w_temp As Integer = 0
        Dim Counter_TR As Integer = 0

        OldTw = lblNewScan_Unit.Text
        OldTr = lblScan_Unit.Text

        If Calibration Then
            SkippStartRange = CInt(Fix(OldTw / OldTr))
        Else
            SkippStartRange = 0
        End If

        PrBar.Minimum = 0
        PrBar.Maximum = TotalTraceCount
        PrBar.Value = 0

        OldFileSize = TotalTraceCount * SkippStartRange

        NewFileSize = TotalTraceCount

        For X = 0 To TotalTraceCount - 1

            Count = Count + 1
            Counter_TR = Counter_TR + 1

            PrBar.Value = CInt(X)

            Mstart = X * (Globals.SampleCount + 4) * 4 + 1

            If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                Exit For
            End If

            'get values from datafil 
            FileGet(DataFil, ArrViewFile, Mstart)
            NextTrace()

            Tr_w_temp = Tr_w_temp + 1

            ' Counter_TR and Count run independently. Each adds one extra copy of the current
            ' trace when it reaches its range and then restarts at 0, so one trace can be written
            ' up to three times in a row.
            If Counter_TR >= SkippStartRange Then

                NextTrace()
                Counter_TR = 0

                Tr_w_temp = Tr_w_temp + 1

            End If

            If Count >= SkippEndRange Then

                NextTrace()

                Count = 0

                Tr_w_temp = Tr_w_temp + 1

            End If

        Next X
        FileClose(DataFil)
        StreamDat.Close()

        ' The counter covers the extra copies as well, so TotalTraceCount matches the number of traces in
        ' the new file.
        TotalTraceCount = Tr_w_temp

        SaveMarkers()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Writes one output trace of (SampleCount + 4) Singles, the same stride the readers use. The output
    ''' byte order is the machine order that BitConverter uses.
    ''' </summary>
    Private Sub NextTrace()
        Dim X As Long
        Dim _FloatV As Single

        ' The samples, and after them the three Singles at SampleCount to SampleCount + 2, are
        ' copied from the buffer unchanged.
        For X = 0 To Globals.SampleCount - 1

            _FloatV = ArrViewFile(X)
            FileDat = BitConverter.GetBytes(_FloatV)

            For Bytes = 0 To 3
                StreamDat.WriteByte(FileDat(Bytes))
            Next Bytes

        Next X

        X = Globals.SampleCount
        _FloatV = ArrViewFile(X)
        FileDat = BitConverter.GetBytes(_FloatV)

        For Bytes = 0 To 3
            StreamDat.WriteByte(FileDat(Bytes))
        Next Bytes

        X = Globals.SampleCount + 1
        _FloatV = ArrViewFile(X)
        FileDat = BitConverter.GetBytes(_FloatV)

        For Bytes = 0 To 3
            StreamDat.WriteByte(FileDat(Bytes))
        Next Bytes

        X = Globals.SampleCount + 2
        _FloatV = ArrViewFile(X)
        FileDat = BitConverter.GetBytes(_FloatV)

        For Bytes = 0 To 3
            StreamDat.WriteByte(FileDat(Bytes))
        Next Bytes

        ' The fourth trailer Single is always written as 0.0 in place of the buffer's value. Each
        ' output trace is 4 * (SampleCount + 4) bytes, which is 2064 with 512 samples.
        _FloatV = 0.0

        FileDat = BitConverter.GetBytes(_FloatV)

        For Bytes = 0 To 3
            StreamDat.WriteByte(FileDat(Bytes))
        Next Bytes

    End Sub

    ''' <summary>
    ''' Sorts the values and returns the middle one, or the mean of the two middle ones for an even
    ''' count. Because the array object itself is sorted, the caller's array ends up sorted too. The
    ''' result is also kept in MediumSample, and the edits that Sorts disabled are re-enabled. A
    ''' non-array input returns 0.
    ''' </summary>
    Public Function Median(ByVal NumericArray) As Double

        On Error Resume Next
        Dim MedianV As Double
        Dim Mid1 As Long
        Dim Mid2 As Long
        Dim b As Double

        NumericArray = Sorts(NumericArray)
        If Not IsArray(NumericArray) Then Exit Function

        Dim ArrLength As Long = UBound(NumericArray) - LBound(NumericArray) + 1

        ' Example with LBound 0: five values (UBound 4) give Mid1 2, and the result is element 2.
        ' Four values (UBound 3) give Mid1 2 and Mid2 3, and the result is the mean of elements 1
        ' and 2.
        If UBound(NumericArray) Mod 2 = 0 Then
            Mid1 = UBound(NumericArray) / 2 + LBound(NumericArray) / 2
        Else
            Mid1 = Int(UBound(NumericArray) / 2) + Int(LBound(NumericArray) / 2) + 1
        End If

        If ArrLength Mod 2 <> 0 Then
            MedianV = NumericArray(Mid1)
        Else
            Mid2 = Mid1 + 1
            b = NumericArray(Mid1 - 1) + NumericArray(Mid2 - 1)
            MedianV = b / 2
        End If

        MediumSample = MedianV

        PrBar.Value = 0

        Label8.Visible = False

        txtTr_u.Enabled = True
        txtMM.Enabled = True

    End Function

    ''' <summary>
    ''' Bubble sort used by Median. Each pass runs from the top index down and swaps neighbours that
    ''' are out of order, so the smallest remaining value moves to the front, and passes repeat
    ''' until one makes no swap; {3, 1, 2} takes three passes. A non-array input returns vbEmpty.
    ''' While it runs, the edits stay disabled and Label8 shows.
    ''' </summary>
    Private Function Sorts(Arr) As Object

        txtTr_u.Enabled = False
        txtMM.Enabled = False

        If Not IsArray(Arr) Then
            Sorts = vbEmpty
            Exit Function
        End If

        On Error Resume Next

        Dim i As Long
        Dim Lowb As Long
        Dim highb As Long
        Dim flag As Boolean
        Dim temp

        Lowb = LBound(Arr)
        highb = UBound(Arr)

        flag = False

        PrBar.Maximum = TotalTraceCount
        PrBar.Minimum = 0
        PrBar.Value = 0

        Label8.Visible = True

        Dim Value As Long
        Value = 0

        'Dirty sort!
        Do Until flag
            ' flag stays True only if the pass finds no pair out of order, which ends the loop.
            flag = True
            Value += 1

            ' The pass count is capped at TotalTraceCount so that the progress value never exceeds Maximum.
            If Value <= PrBar.Maximum Then
                PrBar.Value = Value
            End If

            For i = highb - 1 To Lowb Step -1

                If Arr(i + 1) < Arr(i) Then

                    Application.DoEvents()

                    flag = False
                    ' The swaps act on the caller's array object itself, since an array is a
                    ' reference type even when held in an Object.
                    temp = Arr(i)
                    Arr(i) = Arr(i + 1)
                    Arr(i + 1) = temp

                End If

            Next i

        Loop

        Sorts = Arr
    End Function

    ''' <summary>
    ''' Points the MainForm at NewTempFile. When Label3 differs from the "100" lookup, it rewrites
    ''' the first Single of each of the TotalTraceCount traces: all are zeroed, then every
    ''' TrSkipp-th one from trace 0 gets AmplitudeMax, the value InputTrSamp treats as a marker. It
    ''' then shows the trace and marker counts on the parent window and closes the dialog. StreamDat
    ''' must be closed first, and TotalTraceCount must already be the new file's trace count.
    ''' </summary>
    Private Sub SaveMarkers()
        Dim _Float As Single
        Dim Sampl As Long
        Dim t As Long
        Dim StreamData As Integer = FreeFile()

        ActiveScanForm = MDIParent1.ActiveMdiChild

        If TypeOf ActiveScanForm Is MainForm Then
            Dim participant2 As MainForm = CType(ActiveScanForm, MainForm)

            participant2.lblTempF.Text = NewTempFile

            StatusMessages.StatusText = "100"
            Show2()

            If Label3.Text <> StatusMessages.Value2 Then

                ' Example: txtMM 2.5 and txtTr_u 20 give TrSkipp 50. A 230-trace file then gets
                ' markers at traces 0, 50, 100, 150 and 200, and TrOffset ends at 5.
                TrSkipp = Val(txtMM.Text) * Val(txtTr_u.Text)
                ' The floor of 1 keeps the Step of the marker loop positive; a product below 1
                ' would otherwise be stored as 0, and a Step of 0 never ends a For loop.
                If TrSkipp < 1 Then TrSkipp = 1
                _Float = 0

                FileOpen(StreamData, NewTempFile, OpenMode.Binary)

                MDIParent1.pbSave.Maximum = TotalTraceCount
                MDIParent1.pbSave.Minimum = 0
                MDIParent1.pbSave.Value = 0
                MDIParent1.pbSave.Visible = True

                ' Clearing first means no earlier marker value survives in the first Single of a
                ' trace, so only the new evenly spaced markers remain.
                For t = 0 To TotalTraceCount - 1

                    MDIParent1.pbSave.Value = CInt(t)

                    Sampl = t * ((Globals.SampleCount + 4) * 4) + 1
                    FilePut(StreamData, _Float, Sampl)

                Next t

                TrOffset = 0
                _Float = AmplitudeMax

                MDIParent1.pbSave.Maximum = TotalTraceCount
                MDIParent1.pbSave.Minimum = 0
                MDIParent1.pbSave.Value = 0
                MDIParent1.pbSave.Visible = True

                For t = 0 To TotalTraceCount - 1 Step TrSkipp

                    MDIParent1.pbSave.Value = CInt(t)

                    Sampl = t * ((Globals.SampleCount + 4) * 4) + 1
                    FilePut(StreamData, _Float, Sampl)
                    TrOffset = TrOffset + 1
                Next t

                MDIParent1.pbSave.Visible = False
                participant2.picWattefall.Refresh()
                FileClose(StreamData)

            End If

            StatusMessages.StatusText = "100"
            Show2()

            ' In this branch the file is left as written and only the progress controls are
            ' toggled. TrOffset keeps whatever value it already had.
            If Label3.Text = StatusMessages.Value2 Then
                MDIParent1.pbSave.Maximum = TotalTraceCount
                MDIParent1.pbSave.Minimum = 0
                MDIParent1.pbSave.Value = 0

                MDIParent1.pbSave.Visible = True
                MDIParent1.lblPS.Visible = True

                MDIParent1.pbSave.Visible = False
                MDIParent1.lblPS.Visible = False
                participant2.picWattefall.Refresh()

            End If

            StatusMessages.StatusText = "/X"
            Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2

            StatusMessages.StatusText = "/XD"
            Show2()
            StatusMessages.LastMessage = StatusMessages.Value2

            MDIParent1.SampleAmount.Text = PreviousMessage & " " & CStr(TotalTraceCount)
            MDIParent1.MaxAmount.Text = StatusMessages.LastMessage & " " & CStr(TrOffset)

            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Puts the arctangent of ArcTanValue, in degrees, into ArcTanDegrees using the first 18 terms
    ''' of the series x - x^3/3 + x^5/5 and so on. Above 1 it uses atan(x) = pi/2 - atan(1/x), so
    ''' the series argument stays at or below 1. Example: ArcTanValue 2 gives Xv 0.5, Sum about
    ''' 0.4636 and about 63.43 degrees. The terms shrink more slowly as the argument nears 1, so
    ''' results there are less accurate.
    ''' </summary>
    Public Sub Arctan()
        Dim Xv As Double
        Dim Sum As Double

        If ArcTanValue > 1 Then
            Xv = 1 / ArcTanValue
            Sum = Xv - Xv ^ 3 / 3 + Xv ^ 5 / 5 - Xv ^ 7 / 7 + Xv ^ 9 / 9 - Xv ^ 11 / 11 + Xv ^ 13 / 13 - Xv ^ 15 / 15 + Xv ^ 17 / 17 - Xv ^ 19 / 19 + Xv ^ 21 / 21 - Xv ^ 23 / 23 + Xv ^ 25 / 25 - Xv ^ 27 / 27 + Xv ^ 29 / 29 - Xv ^ 31 / 31 + Xv ^ 33 / 33 - Xv ^ 35 / 35
            ArcTanDegrees = (Math.PI / 2 - Sum) * 180 / Math.PI
        Else
            Xv = ArcTanValue
            Sum = Xv - Xv ^ 3 / 3 + Xv ^ 5 / 5 - Xv ^ 7 / 7 + Xv ^ 9 / 9 - Xv ^ 11 / 11 + Xv ^ 13 / 13 - Xv ^ 15 / 15 + Xv ^ 17 / 17 - Xv ^ 19 / 19 + Xv ^ 21 / 21 - Xv ^ 23 / 23 + Xv ^ 25 / 25 - Xv ^ 27 / 27 + Xv ^ 29 / 29 - Xv ^ 31 / 31 + Xv ^ 33 / 33 - Xv ^ 35 / 35
            ArcTanDegrees = Val(Sum) * 180 / Math.PI
        End If
    End Sub

    ''' <summary>
    ''' Chooses between stretching and skipping. NewFileSize is set to the current trace count and
    ''' OldFileSize to that count scaled by Label4 and txtTr_u. Before branching it sets TrSkipp and
    ''' the skip range of traces 2 to TotalTraceCount - 1, which applies outside the "100" case.
    ''' When both sizes are equal no file is written, and in every case the dialog closes with an OK
    ''' result.
    ''' </summary>
    Public Sub NormMulty()

        FoundEnd = False

        Dim SamplGrans As Single
        Dim Multifac As Integer
        Dim newTraceSamp As Long
        Dim JumpAhead As Single
        Dim Tr_w As Long
        Dim Tr_w_temp As Long = 0
        Dim MedianVal As Integer = Val(Label4.Text)

        Temp_TrStart = 1
        Temp_TrEnd = TotalTraceCount

        Tr_w_temp = 1

        Tr_w = TotalTraceCount

        NewFileSize = TotalTraceCount

        If MedianVal <> 0 Then
            JumpAhead = Tr_w / MedianVal
            newTraceSamp = Tr_w_temp / MedianVal
        Else
            JumpAhead = 0.0
            newTraceSamp = 0
        End If

        Multifac = normalize - 2

        SamplGrans = TotalTraceCount * Val(Label4.Text)

        Dim help As Integer = Val(txtTr_u.Text)

        ' With TotalTraceCount = 1000, Label4 = 2 and txtTr_u = 3, OldFileSize is 6000, which is greater
        ' than NewFileSize = 1000, so the file is stretched.
        OldFileSize = SamplGrans * help
        TrSkipp = Val(txtMM.Text) * help

        If OldFileSize > NewFileSize Then StretchFile_Multy()
        ' With Label4 0.5, txtTr_u 1 and 1000 traces, OldFileSize is 500, so SkipNewFileMulty gets
        ' JumpAhead 2 and ConnectTrace 0 and drops every second trace.
        If OldFileSize < NewFileSize Then SkipNewFileMulty()

        Application.DoEvents()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' For each control on the form itself or inside GroupBox1 whose Tag contains an underscore,
    ''' replaces its text with the lookup result for that Tag. Controls with no Tag or an empty one
    ''' are passed over, and controls nested in any other container are not visited.
    ''' </summary>
    Private Sub TextLanguage_TAG()
        Dim temp2 As String

        On Error Resume Next
        For Each c As Control In Controls

            temp2 = c.Tag

            If temp2 = Nothing Then Continue For

            If temp2.Contains("_") Then
                StatusMessages.StatusText = c.Tag
                Show2()
                c.Text = StatusMessages.Value2
            End If

        Next c
        For Each c As Control In GroupBox1.Controls

            temp2 = c.Tag

            If temp2 = Nothing Then Continue For

            If temp2.Contains("_") Then
                StatusMessages.StatusText = c.Tag
                Show2()
                c.Text = StatusMessages.Value2
            End If

        Next c
    End Sub

    ''' <summary>
    ''' Validates txtTr_u (present, numeric, above 0) and txtMM (present, numeric) and shows the
    ''' "138" lookup text on each failure. A txtMM of 0 or less only updates traces per meter
    ''' through UpdateScanMeter. Otherwise temp_Tr_u is set and StretchFile rewrites the file.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        StatusMessages.StatusText = "100"
        Show2()

        ActiveScanForm = MDIParent1.ActiveMdiChild

        StatusMessages.StatusText = "138"
        Show2()

        If txtTr_u.Text = "" Then
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If

        Dim dresult As Boolean
        Dim Value As String = txtTr_u.Text

        dresult = IsNumeric(Value)

        If dresult = False Then
            MsgBox(StatusMessages.Value2)
            txtTr_u.Text = ""
            txtTr_u.Focus()
            Exit Sub
        End If

        If Val(txtTr_u.Text) <= 0 Then
            StatusMessages.StatusText = "138"
            Show2()

            MsgBox(StatusMessages.Value2)
            txtTr_u.Text = ""
            txtTr_u.Focus()
            Exit Sub
        End If

        If txtMM.Text = "" Then
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If
        Value = txtMM.Text

        dresult = IsNumeric(Value)

        If dresult = False Then
            MsgBox(StatusMessages.Value2)
            txtMM.Text = ""
            txtMM.Focus()
            Exit Sub
        End If

        If Val(txtMM.Text) <= 0 Then
            UpdateScanMeter()
            Exit Sub
        End If

        If TypeOf ActiveScanForm Is MainForm Then
            Dim participant2 As MainForm = CType(ActiveScanForm, MainForm)

            ' Value2 holds the "138" lookup here, not "100", so Label3 is compared with that text.
            ' Both branches set temp_Tr_u the same way, and only the first also fills lblMarkAm.
            If Label3.Text = StatusMessages.Value2 Then

                lblMarkAm.Text = UBound(SampleTimes)
                old_Tr_u = txtTr_u.Text
                temp_Tr_u = old_Tr_u * GPS_DistValue
                ' The second assignment decides temp_Tr_u: txtTr_u 20 and txtMM 2.5 give 50 traces
                ' per marker interval.
                temp_Tr_u = old_Tr_u * CSng(txtMM.Text)

                StretchFile()
            Else
                old_Tr_u = txtTr_u.Text
                temp_Tr_u = old_Tr_u * GPS_DistValue
                temp_Tr_u = old_Tr_u * CSng(txtMM.Text)

                StretchFile()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Applies txtTr_u as the new scans per meter to the shared value and the MainForm label,
    ''' redraws, and closes the dialog without touching the file.
    ''' </summary>
    Private Sub UpdateScanMeter()
        ActiveScanForm = MDIParent1.ActiveMdiChild

        If TypeOf ActiveScanForm Is MainForm Then
            Dim participant2 As MainForm = CType(ActiveScanForm, MainForm)

            ScansPerMeter = Val(txtTr_u.Text)
            participant2.lblScMet.Text = ScansPerMeter
            participant2.REDRAW_B()
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rewrites the file interval by interval between consecutive markers in TimeFile, so each
    ''' interval approaches temp_Tr_u traces. An interval of exactly that length is copied, a longer
    ''' one loses traces at a regular step, and a shorter one gets repeated traces. Traces up to and
    ''' including the first marker and after the last one are not copied. It then counts traces from
    ''' the new file's length, places markers and points the MainForm at the new file.
    ''' </summary>
    Private Sub StretchFile()
        ActiveScanForm = MDIParent1.ActiveMdiChild

        Dim x As Long
        Dim Mstart As Long
        Dim X_temp As Long
        Dim t As Long
        Dim GPSTimeDiff As Long
        Dim newTraceSamp As Integer
        Dim Tempex As Single
        Dim Helpex As Single
        Dim HelpStreTemp As Single

        If TypeOf ActiveScanForm Is MainForm Then
            Dim participant2 As MainForm = CType(ActiveScanForm, MainForm)

            NewTempFile = My.Computer.FileSystem.GetTempFileName()

            Dim DataFil As Integer = FreeFile()
            FileOpen(DataFil, WorkFilePath, OpenMode.Binary)

            StreamDat = System.IO.File.OpenWrite(NewTempFile)

            Dim NewAmountOfSample As Long = Globals.SampleCount + 4
            ReDim ArrViewFile(NewAmountOfSample - 1)

            ReDim TempArray(4)

            PrBar.Minimum = 0
            PrBar.Maximum = TotalTraceCount - 1
            PrBar.Value = 0

            Dim Counttex As Integer = 0
            Dim CountBuffert As Long = 0

            newTrInterval = Val(txtTr_u.Text) * CSng(txtMM.Text)

            Dim DataFileRead As Integer

            ' Each interval runs from the trace after marker t - 1 up to and including marker t,
            ' and exactly one of the three blocks below applies to it.
            For t = 1 To amountOfFiles - 1

                Application.DoEvents()

                GPSTimeDiff = TimeFile(t) - TimeFile(t - 1)

                If GPSTimeDiff = temp_Tr_u Then

                    For x = TimeFile(t - 1) + 1 To TimeFile(t)
                        Mstart = x * (Globals.SampleCount + 4) * 4 + 1

                        If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                            Exit For
                        End If

                        FileGet(DataFil, ArrViewFile, Mstart)
                        NextTrace()

                        PrBar.Value = CInt(x)
                    Next
                End If

                ' Longer gap: the first Helpex traces are written, then every Helpex-th trace is
                ' dropped. A gap of 60 with temp_Tr_u 50 gives Helpex 6, so traces 7, 13, 19 and
                ' on to 55 are dropped: 9 in all, with 51 written.
                If GPSTimeDiff > temp_Tr_u Then
                    Tempex = GPSTimeDiff / temp_Tr_u
                    Helpex = Math.Ceiling(GPSTimeDiff / (GPSTimeDiff - temp_Tr_u))
                    Counttex = 0
                    CountBuffert = 0

                    For x = TimeFile(t - 1) + 1 To TimeFile(t)

                        ' CountBuffert + (TimeFile(t) - x) stays equal to the gap minus 1 through
                        ' this loop. This reset therefore applies only when the gap is temp_Tr_u +
                        ' 1, and then no trace is dropped.
                        If CountBuffert + (TimeFile(t) - x) <= temp_Tr_u Then
                            Counttex = 0
                        End If

                        If Counttex >= Helpex Then
                            Counttex = 0
                        Else
                            Mstart = x * (Globals.SampleCount + 4) * 4 + 1

                            If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                                Exit For
                            End If

                            FileGet(DataFil, ArrViewFile, Mstart)

                            NextTrace()

                        End If

                        Counttex = Counttex + 1
                        CountBuffert = CountBuffert + 1

                        PrBar.Value = CInt(x)

                    Next
                End If

                ' Shorter gap: HelpStreTemp is the number of reads between repeats and
                ' newTraceSamp the number of copies each repeat adds. A gap of 40 with temp_Tr_u
                ' 50 gives 4 and 1: traces 5, 9 and on to 37 are repeated once, so 49 are written.
                ' A gap of 10 gives 1 and 4: from the 2nd trace on, each is followed by four
                ' copies, so 46 are written.
                If GPSTimeDiff < temp_Tr_u Then
                    HelpStreTemp = Math.Round(GPSTimeDiff / (temp_Tr_u - GPSTimeDiff))

                    If HelpStreTemp >= 1 Then
                        newTraceSamp = 1
                    End If

                    If HelpStreTemp < 1 Then
                        HelpStreTemp = 1

                        Dim dvalue As Decimal = Math.Round(CDec(temp_Tr_u - GPSTimeDiff))
                        Dim divisor As Decimal = Decimal.Divide(dvalue, CDec(GPSTimeDiff))
                        Dim intQuotient As Integer = System.Convert.ToInt32(divisor)
                        newTraceSamp = intQuotient

                    End If

                    If HelpStreTemp >= 1 Then
                        Counttex = 0
                        CountBuffert = 0

                        For x = TimeFile(t - 1) + 1 To TimeFile(t)

                            ' The sum is the gap minus 1 plus the copies written so far. Once it
                            ' exceeds temp_Tr_u, Counttex restarts on every trace and no further
                            ' copies are made.
                            If CountBuffert + (TimeFile(t) - x) > temp_Tr_u Then
                                Counttex = 0
                            End If

                            Mstart = x * (Globals.SampleCount + 4) * 4 + 1

                            If Mstart + (Globals.SampleCount + 4) * 4 - 1 > LOF(DataFil) Then
                                Exit For
                            End If

                            FileGet(DataFil, ArrViewFile, Mstart)
                            CountBuffert = CountBuffert + 1

                            NextTrace()

                            If Counttex >= HelpStreTemp Then
                                For X_temp = 0 To newTraceSamp - 1
                                    Counttex = 0
                                    CountBuffert = CountBuffert + 1
                                    NextTrace()
                                Next
                            End If

                            Counttex = Counttex + 1
                            PrBar.Value = CInt(x)
                        Next
                    End If
                End If
            Next

            FileClose(DataFil)
            StreamDat.Close()

            ReDim ArrViewFile(0)

            Text59 = NewTempFile
            CurrentSampleName = "Normalized"

            DataFileRead = FreeFile()
            FileOpen(DataFileRead, Text59, OpenMode.Binary)
            TraceFileLength = LOF(DataFileRead)
            FileClose(DataFileRead)

            ' Trace count taken from the file length. 206400 bytes / 4 / 516 gives 100 when SampleCount
            ' is 512.
            TotalTraceCount = Math.Round(TraceFileLength / 4 / (Globals.SampleCount + 4))

            ' TotalTraceCount has to be updated before this call, because SaveMarkers visits TotalTraceCount traces of
            ' the new file.
            SaveMarkers()

            Int04 = participant2.lblEnd.Text
            participant2.lblScMet.Text = Val(txtTr_u.Text)
            ScansPerMeter = Val(txtTr_u.Text)
            UpdateScanLists()
            participant2.SampleIntervalLabel.Text = txtMM.Text
            participant2.lblSampl.Text = Globals.SampleCount
            participant2.lblRange.Text = Format(TimeRangeNs, "#,0.00")
            participant2.lblScansBscanGSkip.Text = Long16
            participant2.lblAmScans.Text = TotalTraceCount
            participant2.lblTempF.Text = NewTempFile

            participant2.GetValue()
            participant2.lblPathName.Text = "Normalized"
            participant2.lblMinVal.Text = 0

            ' From here the shared WorkFilePath names the new temp file, so later conversions read
            ' the rewritten data.
            WorkFilePath = participant2.lblTempF.Text
            Application.DoEvents()

            ' amountOfFiles still counts the markers found before the rewrite, not the ones
            ' SaveMarkers just placed.
            participant2.lblRecMarker.Text = amountOfFiles
            participant2.UppdateMarkerInformation()

            ActivePaletteFilePath = participant2.lblPalette.Text

            participant2.lblTempF.Text = NewTempFile

            participant2.RedrawPalBMP()
            participant2.REDRAW_B()
            participant2.RedrawAscan_Processing()
            participant2.picWattefall.Refresh()

            participant2.SampleIntervalLabel.Text = txtMM.Text

            participant2.UppdateGPS_positions()

            Me.Cursor = System.Windows.Forms.Cursors.Default

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Runs once, after Load. It finds the markers, derives their mean gap and shows gap / traces
    ''' per meter, rounded to one decimal, in txtMM; MedianValue 48 and TracePerMeter 20 give 2.4.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False

        InputTrSamp()

        NormTrSamp()

        GPS_DistValue = Math.Round(MedianValue / TracePerMeter, 1)

        txtMM.Text = GPS_DistValue
        ' Reading the value back from the text box makes GPS_DistValue exactly the number shown in
        ' txtMM.
        GPS_DistValue = txtMM.Text

    End Sub

    ''' <summary>
    ''' Runs once in the "100" case. It calls GetNormArray on the MainForm, takes the distance from
    ''' its lblGPSDist, computes the spacing from SampleTimes through NormalizeTraceDistance, and
    ''' re-enables the edits that Load disabled.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ActiveScanForm = MDIParent1.ActiveMdiChild

        If TypeOf ActiveScanForm Is MainForm Then
            Dim participant2 As MainForm = CType(ActiveScanForm, MainForm)

            Timer1.Enabled = False
            participant2.GetNormArray()
            GPS_DistValue = participant2.lblGPSDist.Text

            NormalizeTraceDistance()

            txtMM.Enabled = True
            txtMM.Text = GPS_DistValue
            txtTr_u.Enabled = True
        End If
    End Sub

    Private Sub txtTr_u_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTr_u.TextChanged

    End Sub

End Class
End Namespace
