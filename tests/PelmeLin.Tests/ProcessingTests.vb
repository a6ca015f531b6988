Imports System.IO
Imports System.Reflection

''' <summary>
''' The processing jobs on small working files (Globals.WorkFilePath: per trace SampleCount
''' Singles plus 4 trailer Singles): stacking, a batch run with a saved macro, and resampling.
''' </summary>
Public Class ProcessingTests
    Inherits FolderTest

    Public Sub New()
        ResetRunFlags()
        App.Globals.TimeRangeNs = 100
        App.Globals.AmplitudeMax = 32767
    End Sub

    ''' <summary>Traces whose sample s holds value(trace, s).</summary>
    Private Shared Function MakeTraces(traces As Integer, samples As Integer, value As Func(Of Integer, Integer, Single)) As Single()()
        Return Enumerable.Range(0, traces).Select(Function(t) Enumerable.Range(0, samples).Select(Function(s) value(t, s)).ToArray()).ToArray()
    End Function

    <Fact>
    Public Sub StackOfTwoGivesTheMeanOfEachPairAtTheSameSample()
        WorkingFile(8, MakeTraces(4, 8, Function(t, s) If(s = 0, 0, 10 * s + 2 * t)))
        App.RunFlags.IsCancelled = True
        App.RunFlags.MacroStackCount = 2

        Call New PelmeLin.dlgStack().MStack()

        ' Traces 0 and 1 hold 10s and 10s + 2 at sample s: their mean is 10s + 1 there.
        Dim first = ReadTraces(App.Globals.WorkFilePath, 8)(0)
        For s = 1 To 7
            Assert.Equal(10.0F * s + 1, first(s), 3)
        Next
    End Sub

    ''' <summary>
    ''' Saves a recorded macro as dlgSaveMacro does, lists and loads it in the batch dialog and runs
    ''' the batch over two working files; the run starts behind the loaders (whose dispatch compares
    ''' extensions with hidden texts), with the working files as the batch's temp files.
    ''' </summary>
    <Fact>
    Public Sub BatchListsTheSavedMacroAndWritesAnOutputPerFile()
        App.RunFlags.MacroPath = _folder
        App.Globals.IniFilePath = Path.Combine(_folder, "PelmeLin.ini")
        Dim main = My.Forms.MDIParent1
        main.lstMacro.Items.Clear()
        main.lstMacro.Items.Add(Chr(34) & "waitall);")
        App.Globals.ActiveScanForm = New PelmeLin.MainForm()
        Dim save As New PelmeLin.dlgSaveMacro()
        Dim closer As New MessageBoxCloser()
        Run(save, "SaveMacro_Load", Nothing, EventArgs.Empty)
        Run(save, "OK_Button_Click", Nothing, EventArgs.Empty)
        App.Globals.ActiveScanForm = Nothing

        Dim output = Path.Combine(_folder, "out")
        Directory.CreateDirectory(output)
        App.Globals.SampleBitDepth = 16
        App.Globals.MarkerCount = 0
        App.AppState.IsBusy = False
        App.AppSettings3.IsReady = False
        Dim files = {WorkingFile(32, MakeTraces(3, 32, Function(t, s) 100 + s)), WorkingFile(32, MakeTraces(3, 32, Function(t, s) 200 + s))}
        Using batch As New PelmeLin.dlgBath()
            Run(batch, "LoadMacroList")
            Assert.Equal({"macro1"}, batch.lstMacro.Items.Cast(Of String)().ToArray())
            batch.txtPath.Text = output
            For Each name In {"lineA", "lineB"}
                batch.lstFiles.Items.Add(name)
            Next
            For Each f In files
                batch.lstFilePathReal.Items.Add(f)
                batch.lstTempP.Items.Add(f)
            Next
            Run(batch, "HandleProcessClick", Nothing, EventArgs.Empty)
        End Using

        ' Each output is named folder & string 11907 & file name & strings 16948 and 11735.
        For Each pair In {("lineA", 101S), ("lineB", 201S)}
            Dim gsf = File.ReadAllBytes(output & App.StringTable.DecodeString(11907) & pair.Item1 & App.StringTable.DecodeString(16948) & App.StringTable.DecodeString(11735))
            ' Header up to byte 1499, then the first trace's samples as Shorts.
            Assert.Equal(pair.Item2, BitConverter.ToInt16(gsf, 1499 + 2))
        Next
    End Sub

    <Fact>
    Public Sub DownSamplingByTwoKeepsSampleZeroAndEverySecondSample()
        WorkingFile(128, MakeTraces(4, 128, Function(t, s) s + 1))
        App.RunFlags.IsCancelled = True
        App.RunFlags.Category = 2
        App.RunFlags.Subtype = 0
        App.RunFlags.Extra = 2

        Using f As New PelmeLin.Resampling()
            f.ResR()
        End Using

        Dim first = ReadTraces(App.SignalBuffers.FileTitle, 64)(0)
        Assert.Equal(Enumerable.Range(0, 64).Select(Function(k) CSng(2 * k + 1)), first.Take(64))
    End Sub

    <Theory>
    <InlineData(2S)>
    <InlineData(3S)>
    Public Sub DownSamplingAndDecimationToALengthTakeSamplesToTheTraceEnd(category As Short)
        ' 500 samples to 250, which the job rounds up to 252: the last samples are taken one by one, the
        ' last of them into the last slot.
        WorkingFile(500, MakeTraces(2, 500, Function(t, s) s + 1))
        App.SignalBuffers.StartSample = 1
        App.SignalBuffers.EndSample = 2
        App.Globals.ClampLimit = 32767
        App.RunFlags.IsCancelled = True
        App.RunFlags.Category = category
        App.RunFlags.Subtype = 1
        App.RunFlags.Extra = 250

        Using f As New PelmeLin.Resampling()
            f.ResR()
        End Using

        Dim first = ReadTraces(App.SignalBuffers.FileTitle, 252)(0)
        Assert.NotEqual(0.0F, first(251))
    End Sub

    <Fact>
    Public Sub DownSamplingToTheCommonLengthSpreadsTheTargetOverTheWholeTrace()
        ' The multi-file resampling's last step, 512 samples to 256: every second sample is kept, to
        ' the trace's end.
        WorkingFile(512, MakeTraces(2, 512, Function(t, s) s + 1))
        App.AppSettings.newNsamples = 256

        Using f As New PelmeLin.Resampling()
            Run(f, "ResampleToTargetLength")
        End Using

        Dim first = ReadTraces(App.SignalBuffers.FileTitle, 256)(0)
        Assert.Equal(Enumerable.Range(0, 256).Select(Function(k) CSng(2 * k + 1)), first.Take(256))
    End Sub

    ''' <summary>
    ''' Runs local peaks as a batch step does on traces of 32 samples, with a peak count of 1, the
    ''' given width, 10 percent of the trace extreme as threshold and the window from sample 3 (mode 0
    ''' by amplitude, 1 maxima, 2 minima), and reads the result.
    ''' </summary>
    Private Function LocalPeaks(traces As Single()(), mode As Short, width As Byte) As Single()()
        WorkingFile(32, traces)
        App.RunFlags.IsCancelled = True
        App.RunFlags.TraceLength = width
        App.RunFlags.TraceNumber = 1
        App.RunFlags.AmplMinLocalMinMax = 3
        App.RunFlags.AmplMaxLocalMinMax = 32
        App.RunFlags.iChopLocalMinMax = mode
        Dim peaks As New PelmeLin.LocalPeaks()
        Run(peaks, "frmProc_Load", Nothing, EventArgs.Empty)
        peaks.cmbTr.Text = "10"

        peaks.LoadSettings()

        Return ReadTraces(App.Globals.WorkFilePath, 32)
    End Function

    ''' <summary>
    ''' A lone peak of 300 at sample 4 and ten samples of 100 from sample 12 (the minima mode takes
    ''' the trace negated).
    ''' </summary>
    <Theory>
    <InlineData(0S, 1.0F)>
    <InlineData(1S, 1.0F)>
    <InlineData(2S, -1.0F)>
    Public Sub LocalPeaksKeepTheStrongestPeak(mode As Short, sign As Single)
        Dim result = LocalPeaks(MakeTraces(1, 32, Function(t, s) sign * If(s = 4, 300, If(s >= 12 And s < 22, 100, 0))), mode, 1)

        Assert.Equal(sign * 300.0F, result(0)(4))
    End Sub

    ''' <summary>
    ''' Trace 0 crosses zero once, after its peak of 300 at sample 5, and has a peak of 100 at sample
    ''' 20 in the last segment; trace 1 (50 from sample 3, 300 at sample 10) never crosses zero.
    ''' </summary>
    <Theory>
    <InlineData(0S, 1.0F)>
    <InlineData(1S, 1.0F)>
    <InlineData(2S, -1.0F)>
    Public Sub LocalPeaksTakeTheLastSegmentsPeakAndThePeakOfATraceWithoutCrossings(mode As Short, sign As Single)
        Dim result = LocalPeaks(MakeTraces(2, 32, Function(t, s) sign * If(t = 0, If(s = 5, 300, If(s = 20, 100, If(s >= 15, 20, 0))), If(s < 3, 0, If(s = 10, 300, 50)))), mode, 1)

        ' The last segment runs from the crossing at sample 6, so its own peak is a candidate.
        Assert.Equal(sign * 100.0F, result(0)(20))
        ' Without crossings the whole trace is one segment: only its peak and the samples beside it
        ' are kept, and nothing of the trace before.
        Assert.Equal(Enumerable.Range(4, 28).Select(Function(s) sign * If(s = 10, 300.0F, If(s = 9 Or s = 11, 50.0F, 0.0F))), result(1).Skip(4).Take(28))
    End Sub

    ''' <summary>
    ''' Peaks of 300 at sample 4 and 200 at sample 28 of 32, at the dialog's width of 10: the window
    ''' of each reaches past an end of the trace.
    ''' </summary>
    <Theory>
    <InlineData(0S, 1.0F)>
    <InlineData(1S, 1.0F)>
    <InlineData(2S, -1.0F)>
    Public Sub LocalPeaksKeepPeaksNearTheTraceEnds(mode As Short, sign As Single)
        Dim result = LocalPeaks(MakeTraces(1, 32, Function(t, s) sign * If(s = 4, 300, If(s = 28, 200, 0))), mode, 10)

        Assert.Equal(sign * 300.0F, result(0)(4))
        Assert.Equal(sign * 200.0F, result(0)(28))
    End Sub

    ''' <summary>
    ''' Resamples traces of 64 samples as a batch step does (method category, factor (subtype 0) or
    ''' target length (1), value) and reads the result as traces of newSamples; the spectrum that
    ''' Resampling takes first covers all traces, as a view of the whole file sets it.
    ''' </summary>
    Private Function Resample(traces As Single()(), category As Short, subtype As Short, value As Short, newSamples As Integer) As Single()()
        WorkingFile(64, traces)
        App.SignalBuffers.StartSample = 1
        App.SignalBuffers.EndSample = traces.Length
        App.RunFlags.IsCancelled = True
        App.RunFlags.Category = category
        App.RunFlags.Subtype = subtype
        App.RunFlags.Extra = value
        Using f As New PelmeLin.Resampling()
            f.ResR()
        End Using
        Return ReadTraces(App.Globals.WorkFilePath, newSamples)
    End Function

    <Fact>
    Public Sub LinearResamplingRunsAfterAnObjectEditHasEnded()
        ' Ending an edit of a drawn object leaves the selected object row at -1.
        App.Globals.RecordCount = -1
        Dim result = Resample(MakeTraces(6, 64, Function(t, s) CSng(Math.Sin(s / 3.0) * 1000)), 1, 0, 2, 128)
        Assert.Equal(6, result.Length)
    End Sub

    <Fact>
    Public Sub LinearResamplingToATargetLengthInterpolatesAsByTheFactor()
        ' 64 samples to a target of 128 is the factor 2: each new slot lies between its two samples.
        Dim traces = MakeTraces(6, 64, Function(t, s) CSng(Math.Sin(s / 3.0) * 1000 * (1 + t Mod 3)))
        Dim byFactor = Resample(traces, 1, 0, 2, 128)
        Dim byLength = Resample(traces, 1, 1, 128, 128)
        Assert.Equal(6, byLength.Length)
        Assert.Equal(byFactor.SelectMany(Function(r) r), byLength.SelectMany(Function(r) r))
    End Sub

    <Theory>
    <InlineData(0S)>
    <InlineData(1S)>
    Public Sub ResamplingAFileOfOneTraceWritesThatTrace(category As Short)
        ' Upsampling (0) and linear resampling (1) by 2 of a file of one trace, its sample 0 at 5
        ' and its position values 10, 20, 30 behind the samples.
        Dim trace = Enumerable.Range(0, 64).Select(Function(s) If(s = 0, 5.0F, CSng(Math.Sin(s / 3.0) * 1000))).Concat({10.0F, 20.0F, 30.0F}).ToArray()
        Dim result = Resample({trace}, category, 0, 2, 128)
        Assert.Single(result)
        Assert.Equal(5.0F, result(0)(0))
        Assert.Equal(New Single() {10, 20, 30, 0}, result(0).Skip(128))
        ' The filtered samples come out at the gain measured on that trace, not zeroed.
        Assert.Contains(result(0).Skip(1).Take(127), Function(v) Math.Abs(v) > 500)
    End Sub

    <Fact>
    Public Sub DcRemovalKeepsEveryTraceToTheLast()
        ' Trace t holds 1000 t + (t + 1) s at sample s: its mean over samples 1 to 63 is 1000 t + 32 (t + 1).
        WorkingFile(64, MakeTraces(20, 64, Function(t, s) 1000 * t + (t + 1) * s))

        Run(New PelmeLin.dlgSubDC(), "Button1_Click", Nothing, EventArgs.Empty)

        Dim result = ReadTraces(App.SignalBuffers.FileTitle, 64)
        Assert.Equal(20, result.Length)
        ' The last trace keeps sample 0; the others lose its mean, leaving 20 (s - 32).
        Assert.Equal(19000.0F, result(19)(0))
        Assert.Equal(Enumerable.Range(1, 63).Select(Function(s) 20.0F * (s - 32)), result(19).Skip(1).Take(63))
    End Sub

    <Fact>
    Public Sub TopographyFilterWritesEveryTraceToTheLast()
        ' 5 traces of 64 samples, trace t with the trailer 100 + t, 200 + t, 300 + t behind its samples.
        WorkingFile(64, MakeTraces(5, 67, Function(t, s) If(s < 64, CSng(Math.Sin(s / 3.0) * 1000), 100 * (s - 63) + t)))
        Using topography As New PelmeLin.TopC()
            SetField(topography, "_channelCount", 1S)
            Run(topography, "ExportSpectrumFile")
        End Using

        ' Each trace comes out in its place with its own trailer, the last one included.
        Dim result = ReadTraces(App.Globals.WorkFilePath, 64)
        Assert.Equal(5, result.Length)
        Assert.Equal(New Single() {104, 204, 304, 0}, result(4).Skip(64))
    End Sub

    <Fact>
    Public Sub TopographyFilterTakesNothingOfThePreviousTraceIntoATrace()
        ' 2 traces of 64 samples spread over 3 slots each, as the dialog sets it for 64 samples: a
        ' sine, then a trace of zeros.
        WorkingFile(64, MakeTraces(2, 64, Function(t, s) If(t = 0, CSng(Math.Sin(s / 3.0) * 1000), 0)))
        Using topography As New PelmeLin.TopC()
            SetField(topography, "_channelCount", 3S)
            Run(topography, "ExportSpectrumFile")
        End Using

        ' The filtered trace of zeros is zeros.
        Dim result = ReadTraces(App.Globals.WorkFilePath, 192)
        Assert.Equal(Enumerable.Repeat(0.0F, 192), result(1).Take(192))
    End Sub

    <Fact>
    Public Sub HyperbolaSumOfApertureTwoAveragesEachTraceWithItsNeighbours()
        ' 5 traces of 8 samples, trace t holding 30 t and the trailer 100 + t, 200 + t, 300 + t; at
        ' 0.29 m/ns the hyperbola is flat over one trace, so each trace becomes its neighbours' mean.
        Dim file = WorkingFile(8, MakeTraces(5, 12, Function(t, s) If(s < 8, 30 * t, 100 * (s - 7) + t)))
        App.Globals.TimeRangeNs = 40
        App.Globals.ScansPerMeter = 1000
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = file
            scan.lblSampl.Text = "8"
            scan.lblScansBscanGSkip.Text = "4"
            ' The velocity pane's fields, and Label1: the active scan's working file, as activating
            ' the scan sets it.
            For Each box In {"txtSpeed|0.29", "txtGain|0", "txtApert|2", "Label1|" & file}
                CType(main.GetType().GetProperty(box.Split("|"c)(0), BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), Control).Text = box.Split("|"c)(1)
            Next
            ShowActive(main, scan)

            Run(main, "ValidateAndApplyInputs", Nothing, EventArgs.Empty)

            ' Trace 0 takes the mean of traces 0 and 1, traces 1 to 3 that of three, each with its own
            ' trailer.
            Dim result = ReadTraces(scan.lblTempF.Text, 8)
            Assert.Equal(New Single() {15, 30, 60, 90}, result.Take(4).Select(Function(r) r(4)))
            Assert.Equal(New Single() {101, 201, 301, 0}, result(1).Skip(8))
            scan.Close()
        End Using
    End Sub
End Class
