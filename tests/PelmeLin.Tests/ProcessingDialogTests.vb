Imports System.IO
Imports System.Reflection

''' <summary>
''' The processing dialogs on a small working file (Globals.WorkFilePath: per trace SampleCount
''' Singles plus 4 trailer Singles). Macro entries run as dlgOpenMacro calls them
''' (IsInteractive set, the result handed on in WorkFilePath); a batch run (IsCancelled) hands it on the
''' same way.
''' </summary>
Public Class ProcessingDialogTests
    Inherits FolderTest

    Public Sub New()
        ResetRunFlags()
        App.Globals.TimeRangeNs = 100
        App.Globals.AmplitudeMax = 1000
    End Sub

    Public Overrides Sub Dispose()
        App.RunFlags.Macro_Params = False
        MyBase.Dispose()
    End Sub

    ''' <summary>A trace whose sample i (from 1) is value(i); sample 0 is the marker slot.</summary>
    Private Shared Function MakeTrace(samples As Integer, value As Func(Of Integer, Single)) As Single()
        Return Enumerable.Range(0, samples).Select(Function(i) If(i = 0, 0.0F, value(i))).ToArray()
    End Function

    ''' <summary>The program's own default instance of a form (its My.Forms member).</summary>
    Private Shared Function DefaultForm(Of T As Form)() As T
        Dim project = GetType(PelmeLin.MDIParent1).Assembly.GetType("My.MyProject")
        Dim forms = project.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(GetType(T).Name).GetValue(forms), T)
    End Function

    <Fact>
    Public Sub DcRemovalSubtractsEachTraceMeanAndClips()
        App.Globals.AmplitudeMax = 2.5F
        WorkingFile(8, Enumerable.Range(0, 3).Select(Function(k) MakeTrace(8, Function(i) 5 + i + 10 * k)).ToArray())

        Call New PelmeLin.dlgSubDC().RunAsMacro()

        Dim result = ReadTraces(App.Globals.WorkFilePath, 8)
        Assert.Equal(App.Globals.TotalTraceCount, result.Length)
        For Each t In result
            ' Samples 1..7 have the mean 9 + 10k, so sample 5 becomes 1 and sample 1 (-3) is clipped.
            Assert.Equal(1.0F, t(5), 4)
            Assert.Equal(0.0F, t(4), 4)
            Assert.Equal(-2.5F, t(1), 4)
        Next
    End Sub

    <Fact>
    Public Sub StackAveragesEachGroupOfTraces()
        ' The fifth trace makes no full group and is left out.
        WorkingFile(8, {MakeTrace(8, Function(i) 2), MakeTrace(8, Function(i) 4), MakeTrace(8, Function(i) 6), MakeTrace(8, Function(i) 8), MakeTrace(8, Function(i) 10)})
        App.RunFlags.IsCancelled = True
        App.RunFlags.MacroStackCount = 2

        Call New PelmeLin.dlgStack().MStack()

        Dim result = ReadTraces(App.Globals.WorkFilePath, 8)
        Assert.Equal(2, result.Length)
        Assert.Equal(2, App.Globals.TotalTraceCount)
        Assert.Equal(3.0F, result(0)(3), 4)
        Assert.Equal(7.0F, result(1)(3), 4)
    End Sub

    ''' <summary>
    ''' A cancel asked for while a macro runs the stack or the DC removal leaves the working file and
    ''' its trace count as they were, not the removed partial output.
    ''' </summary>
    <Fact>
    Public Sub StackAndDcRemovalCancelledInAMacroKeepTheWorkingFile()
        Dim source = WorkingFile(8, Enumerable.Range(0, 4).Select(Function(k) MakeTrace(8, Function(i) CSng(k + 1))).ToArray())
        App.Globals.ActiveScanForm = New PelmeLin.MainForm()
        App.RunFlags.MacroStackCount = 2
        App.Globals.Long16 = 500
        App.RunFlags.CancelRequested = True
        Using stack As New PelmeLin.dlgStack(), dc As New PelmeLin.dlgSubDC()
            For Each run As Action In {New Action(AddressOf stack.MStack), New Action(AddressOf dc.RunAsMacro)}
                run()
                Assert.Equal(4, App.Globals.TotalTraceCount)
                Assert.Equal(500, App.Globals.Long16)
                Assert.Equal(source, App.Globals.WorkFilePath)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub StackInAMacroGrowsTheScanSpacingAsTheDialogDoes()
        WorkingFile(8, Enumerable.Range(0, 4).Select(Function(k) MakeTrace(8, Function(i) CSng(k + 1))).ToArray())
        Dim scan As New PelmeLin.MainForm()
        App.Globals.ActiveScanForm = scan
        App.RunFlags.MacroStackCount = 2
        App.Globals.Long16 = 500
        Using stack As New PelmeLin.dlgStack()
            stack.MStack()
        End Using
        Assert.Equal(2, App.Globals.TotalTraceCount)
        Assert.Equal(1000, App.Globals.Long16)
        Assert.Equal("1000", scan.lblScansBscanGSkip.Text)
    End Sub

    <Fact>
    Public Sub StackRefusesAFactorAboveTheTraceCount()
        ' 3 traces by 4 leave no whole group to write, asked for in the dialog or in a batch.
        Dim source = WorkingFile(8, Enumerable.Range(0, 3).Select(Function(k) MakeTrace(8, Function(i) 1)).ToArray())
        App.Globals.Long16 = 500
        Dim closer As New MessageBoxCloser()
        Using stack As New PelmeLin.dlgStack()
            stack.txtIndex.Text = "4"
            Run(stack, "OK_Button_Click", Nothing, EventArgs.Empty)
            App.RunFlags.IsCancelled = True
            App.RunFlags.MacroStackCount = 4
            stack.MStack()
        End Using
        Assert.Equal(1, closer.Texts.Count)
        Assert.Equal(3, App.Globals.TotalTraceCount)
        Assert.Equal(500, App.Globals.Long16)
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub DewowTakesTheWindowMeanFromTheCentreSample()
        App.Globals.TimeRangeNs = 16
        WorkingFile(16, {MakeTrace(16, Function(i) 7), MakeTrace(16, Function(i) 7)})
        ' 5 ns of 16 ns over 16 samples: TL2 4, a window of samples 1..5 centred on sample 3.
        App.RunFlags.Dewow_Window = 5

        Call New PelmeLin.dlgSMean().MDewow()

        Dim result = ReadTraces(App.Globals.WorkFilePath, 16)
        Assert.Equal(2, result.Length)
        Assert.Equal(0.0F, result(0)(3), 4)
        Assert.Equal(7.0F, result(0)(1), 4)
    End Sub

    <Fact>
    Public Sub BackgroundOfIdenticalTracesIsRemoved()
        WorkingFile(8, Enumerable.Range(0, 5).Select(Function(k) MakeTrace(8, Function(i) CSng(i))).ToArray())
        App.RunFlags.Macro_Count = 2
        App.RunFlags.txt_LeftTrace = 0
        App.RunFlags.txt_RightTrace = 0
        App.RunFlags.txt_PartialMode = 0

        Call New PelmeLin.dlgBkGr().MBackG()

        Dim result = ReadTraces(App.Globals.WorkFilePath, 8)
        Assert.NotEmpty(result)
        For Each t In result
            Assert.Equal(0.0F, t(5), 4)
            ' Samples 0 to 2 are written raw.
            Assert.Equal(2.0F, t(2), 4)
        Next
    End Sub

    <Fact>
    Public Sub GainRampsLinearlyBetweenTwoPoints()
        WorkingFile(10, {MakeTrace(10, Function(i) 1), MakeTrace(10, Function(i) 1)})
        App.RunFlags.GainFunctionIndex = 0
        App.RunFlags.SelectedGainPoints = 2
        App.Globals.Factors10 = New Single() {0, 20}

        Call New PelmeLin.dlgGain().MGain()

        ' 0 dB to 20 dB is a factor 1 to 10 over 10 samples; sample 5 takes the factor of index 4.
        Dim result = ReadTraces(App.Globals.WorkFilePath, 10)
        Assert.Equal(4.6F, result(1)(5), 3)
        Assert.Equal(1.0F, result(1)(2), 4)
    End Sub

    <Fact>
    Public Sub AutomaticGainEndsOnATraceSilentInItsLastSegment()
        ' Samples 80 to 99 are 0: the last two of the ten segments have no echo to raise.
        WorkingFile(100, {MakeTrace(100, Function(i) If(i < 80, 500.0F, 0.0F))})
        App.Globals.Long22 = 0
        App.Globals.Flag07 = False
        Dim gain As New PelmeLin.dlgGain()
        ' The gain array as the dialog's Load sizes it (SampleCount + 1 entries).
        gain.GetType().GetField("_gainValues", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(gain, New Single(100) {})

        Dim fit As New Threading.Thread(Sub() gain.LoadAscanData())
        fit.IsBackground = True
        fit.Start()

        Dim ended = fit.Join(TimeSpan.FromSeconds(20))
        ' A fit that does not end is let out through its limit, so that it leaves the next tests alone.
        If Not ended Then App.Globals.AmplitudeMax = 0 : fit.Join()
        Assert.True(ended, "the gain fit did not end")
    End Sub

    <Fact>
    Public Sub QuadraticGainRunsFromTheStartToTheEndPoint()
        WorkingFile(10, {MakeTrace(10, Function(i) 1), MakeTrace(10, Function(i) 1)})
        App.Globals.Int01 = 2
        App.RunFlags.GainFunctionIndex = 2
        App.RunFlags.SelectedGainPoints = 2
        App.Globals.GainValues = New Single() {0, 20}
        Dim gain As New PelmeLin.dlgGain()
        ' The function names and list, as the dialog's Load sets them.
        Run(gain, "LoadCaptionsAndItems")

        gain.MGain()

        ' 0 dB to 20 dB is a factor 1 at index 0 to 10 at index 9, as 1 + 9 (k² - 1) / 99 for k = index + 1;
        ' sample i takes the factor of index i - 1.
        Dim result = ReadTraces(App.Globals.WorkFilePath, 10)
        Assert.Equal(1 + 9 * (9 - 1) / 99.0F, result(1)(3), 3)
        Assert.Equal(1 + 9 * (81 - 1) / 99.0F, result(1)(9), 3)
    End Sub

    <Fact>
    Public Sub CropKeepsTheTracesFromStartToEnd()
        WorkingFile(8, Enumerable.Range(0, 5).Select(Function(k) MakeTrace(8, Function(i) CSng(k + 1))).ToArray())
        Dim dialog As New PelmeLin.dlgCrop()
        dialog.txtTStart.Text = "2"
        dialog.txtTEnd.Text = "3"

        Run(dialog, "OK_Button_Click_1", Nothing, EventArgs.Empty)

        ' Trace numbers count from 1, so traces 2 and 3 hold the values 2 and 3.
        Dim result = ReadTraces(App.SignalBuffers.FileTitle, 8)
        Assert.Equal(2, result.Length)
        Assert.Equal(2, App.Globals.TotalTraceCount)
        Assert.Equal(2.0F, result(0)(3), 4)
        Assert.Equal(3.0F, result(1)(3), 4)
    End Sub

    <Fact>
    Public Sub CutFromTheFirstTraceThroughTheLastKeepsTraceZero()
        WorkingFile(8, Enumerable.Range(0, 5).Select(Function(k) MakeTrace(8, Function(i) CSng(k + 1))).ToArray())
        Dim dialog As New PelmeLin.dlgCut()
        dialog.txtTStart.Text = "1"
        dialog.txtTEnd.Text = "5"

        Run(dialog, "OK_Button_Click", Nothing, EventArgs.Empty)

        ' Traces 1 to 4 are cut; trace 0 is kept, and it is the one trace counted.
        Dim result = ReadTraces(App.SignalBuffers.FileTitle, 8)
        Assert.Single(result)
        Assert.Equal(1, App.Globals.TotalTraceCount)
        Assert.Equal(1.0F, result(0)(3), 4)
    End Sub

    <Fact>
    Public Sub ManualSurfaceRemovalCutsTheShiftFromEachTrace()
        App.Globals.TimeRangeNs = 16
        WorkingFile(16, {MakeTrace(16, Function(i) CSng(i)), MakeTrace(16, Function(i) CSng(i)), MakeTrace(16, Function(i) CSng(i))})
        App.RunFlags.IsCancelled = True
        ' 4 ns of 16 ns over 16 samples: 4 samples are cut, leaving 12.
        App.RunFlags.dWideScan = 4

        Call New PelmeLin.dlgSurfMan().RefreshSample()

        Assert.Equal(12, App.Globals.SampleCount)
        Assert.Equal(12.0F, App.Globals.TimeRangeNs, 4)
        Dim result = ReadTraces(App.Globals.WorkFilePath, 12)
        Assert.NotEmpty(result)
        Assert.Equal(9.0F, result(0)(5), 4)
    End Sub

    <Fact>
    Public Sub SkipKeepsEveryNthTrace()
        WorkingFile(8, Enumerable.Range(0, 5).Select(Function(k) MakeTrace(8, Function(i) CSng(k + 1))).ToArray())
        Dim dialog As New PelmeLin.dlgSkip()
        dialog.txtSkip.Text = "2"

        Run(dialog, "OK_Button_Click", Nothing, EventArgs.Empty)

        Dim output = CStr(GetType(PelmeLin.dlgSkip).GetField("TempF1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
        Dim result = ReadTraces(output, 8)
        Assert.Equal(2, App.Globals.TotalTraceCount)
        Assert.Equal({1.0F, 3.0F}, result.Select(Function(t) t(3)).ToArray())
    End Sub

    <Fact>
    Public Sub SkipRefusesAStepOfTheWholeFile()
        Dim source = WorkingFile(8, Enumerable.Range(0, 3).Select(Function(k) MakeTrace(8, Function(i) 1)).ToArray())
        Dim dialog As New PelmeLin.dlgSkip()
        dialog.txtSkip.Text = "3"
        Dim closer As New MessageBoxCloser()
        Run(dialog, "OK_Button_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, closer.Texts.Count)
        Assert.Equal(3, App.Globals.TotalTraceCount)
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub SkipStackAndCompressRefuseACountBelowOne()
        ' A count below one would be rounded to 0, the step the trace count is divided by.
        Dim source = WorkingFile(8, Enumerable.Range(0, 3).Select(Function(k) MakeTrace(8, Function(i) 1)).ToArray())
        Dim closer As New MessageBoxCloser()
        For Each box As TextBox In {New PelmeLin.dlgSkip().txtSkip, New PelmeLin.dlgStack().txtIndex, New PelmeLin.dlgCompress().txtIndex}
            box.Text = CStr(0.4)
            Run(box.FindForm(), "OK_Button_Click", Nothing, EventArgs.Empty)
        Next
        Assert.Equal(3, closer.Texts.Count)
        Assert.Equal(3, App.Globals.TotalTraceCount)
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub CompressRefusesAFactorThatKeepsNothing()
        ' 3 traces of 16 samples by 5: by samples 3 would be kept, which the cut to a multiple of 4
        ' makes 0; by averaging there is no whole group of 5 traces.
        Dim source = WorkingFile(16, Enumerable.Range(0, 3).Select(Function(k) MakeTrace(16, Function(i) 1)).ToArray())
        App.Globals.OpenedFilePath = source
        Dim closer As New MessageBoxCloser()
        For Each method In {1, 0}
            Using compress As New PelmeLin.dlgCompress()
                Run(compress, "dlgCompress_Load", Nothing, EventArgs.Empty)
                compress.cmbDR.SelectedIndex = method
                compress.txtIndex.Text = "5"
                Run(compress, "OK_Button_Click", Nothing, EventArgs.Empty)
                Assert.True(compress.OK_Button.Enabled)
            End Using
        Next
        Assert.Equal(2, closer.Texts.Count)
        Assert.Equal(16, App.Globals.SampleCount)
        Assert.Equal(3, App.Globals.TotalTraceCount)
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub CompressByAveragingKeepsTheGroupThatEndsTheFile()
        ' 6 traces by 2: three groups, the last ending where the file ends.
        App.Globals.OpenedFilePath = WorkingFile(8, Enumerable.Range(0, 6).Select(Function(k) MakeTrace(8, Function(i) CSng(k + 1))).ToArray())
        Using compress As New PelmeLin.dlgCompress()
            Run(compress, "dlgCompress_Load", Nothing, EventArgs.Empty)
            compress.cmbDR.SelectedIndex = 0
            compress.txtIndex.Text = "2"
            Run(compress, "OK_Button_Click", Nothing, EventArgs.Empty)
            Dim output = CStr(GetType(PelmeLin.dlgCompress).GetField("TempFile", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(compress))
            ' Output sample i is the group's mean of input sample i + 1.
            Assert.Equal({1.5F, 3.5F, 5.5F}, ReadTraces(output, 8).Select(Function(t) t(2)).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Closing the skip or compress dialog while it runs stops the run as its Stop button does:
    ''' the scan, its trace count and its spacing stay, and the skip's output is removed.
    ''' </summary>
    <Fact>
    Public Sub SkipAndCompressClosedWhileRunningKeepTheScan()
        Dim source = WorkingFile(8, Enumerable.Range(0, 6).Select(Function(k) MakeTrace(8, Function(i) 1)).ToArray())
        App.Globals.OpenedFilePath = source
        App.Globals.Long16 = 500
        Dim closer As New MessageBoxCloser()
        Using skip As New PelmeLin.dlgSkip(), compress As New PelmeLin.dlgCompress()
            skip.txtSkip.Text = "2"
            compress.txtIndex.Text = "2"
            For Each dialog In {(Form:=CType(skip, Form), OK:=skip.OK_Button, Cancel:=skip.Cancel_Button), (compress, compress.OK_Button, compress.Cancel_Button)}
                Dim handle = dialog.Form.Handle
                dialog.Form.BeginInvoke(New MethodInvoker(AddressOf dialog.OK.PerformClick))
                dialog.Form.BeginInvoke(New MethodInvoker(AddressOf dialog.Cancel.PerformClick))
                dialog.Form.ShowDialog()
                Assert.Equal(6, App.Globals.TotalTraceCount)
                Assert.Equal(500, App.Globals.Long16)
                Assert.Equal(source, App.Globals.WorkFilePath)
            Next
            Assert.False(File.Exists(CStr(GetType(PelmeLin.dlgSkip).GetField("TempF1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(skip))))
        End Using
    End Sub

    <Fact>
    Public Sub EnvelopeCancelledInItsFirstPassKeepsTheWorkingFile()
        Dim source = WorkingFile(16, Enumerable.Range(0, 20).Select(Function(k) MakeTrace(16, Function(i) CSng(Math.Sin(i) * 500))).ToArray())
        App.SignalBuffers.StartSample = 0
        App.SignalBuffers.EndSample = 0
        Using envelope As New PelmeLin.Envelope()
            Dim handle = envelope.Handle
            envelope.BeginInvoke(New MethodInvoker(AddressOf envelope.OK_Button.PerformClick))
            envelope.BeginInvoke(New MethodInvoker(AddressOf envelope.Cancel_Button.PerformClick))
            envelope.ShowDialog()
        End Using
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub EnvelopeOfFewerThanTwelveTracesKeepsTheWorkingFile()
        ' The first envelope since the start (no output of an earlier one), of 5 traces: it only
        ' shows its message.
        App.PathSettings.LogFolder = Nothing
        Dim source = WorkingFile(16, Enumerable.Range(0, 5).Select(Function(k) MakeTrace(16, Function(i) 1)).ToArray())
        Dim closer As New MessageBoxCloser()
        Using scan As New PelmeLin.MainForm(), envelope As New PelmeLin.Envelope()
            App.Globals.ActiveScanForm = scan
            envelope.HideAndProcess()
        End Using
        Assert.NotEmpty(closer.Texts)
        Assert.Equal(source, App.Globals.WorkFilePath)
        Assert.Equal(5, App.Globals.TotalTraceCount)
    End Sub

    <Fact>
    Public Sub LocalPeaksKeepTheTracePositions()
        ' Each trace is followed by its latitude, longitude and elevation, as the loaders write them.
        WorkingFile(16, Enumerable.Range(0, 3).Select(Function(k) MakeTrace(16, Function(i) CSng(Math.Sin(i / 2.0) * 500)).Concat({48.5F + k, 11.25F + k, 300.0F + k}).ToArray()).ToArray())
        App.RunFlags.IsCancelled = True
        App.RunFlags.TraceLength = 1
        App.RunFlags.TraceNumber = 2
        App.RunFlags.AmplMinLocalMinMax = 3
        App.RunFlags.AmplMaxLocalMinMax = 16
        App.RunFlags.iChopLocalMinMax = 0
        Dim peaks As New PelmeLin.LocalPeaks()
        Run(peaks, "frmProc_Load", Nothing, EventArgs.Empty)

        peaks.LoadSettings()

        Dim result = ReadTraces(App.Globals.WorkFilePath, 16)
        Assert.Equal(3, result.Length)
        For k = 0 To 2
            Assert.Equal({48.5F + k, 11.25F + k, 300.0F + k}, result(k).Skip(16).Take(3).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub ImageViewerShowsTheSavedPicture()
        Dim picture = Path.Combine(_folder, "bscan.png")
        Using image As New Bitmap(20, 10)
            image.Save(picture, System.Drawing.Imaging.ImageFormat.Png)
        End Using
        App.Globals.ShownImagePath = picture
        Dim viewer As New PelmeLin.ShowImage()

        viewer.LoadConfiguredImage()

        Assert.Equal(New Size(20, 10), viewer.PictureBox1.Image.Size)
        Assert.Equal(picture, viewer.Text)
    End Sub

    <Fact>
    Public Sub FilterMacroRefusesALimitAboveTheSpectrum()
        App.Globals.SampleCount = 512
        ' TimeRangeNs 100 ns gives a spectrum up to 2560 MHz.
        App.RunFlags.Width2 = 5000
        App.RunFlags.Height2 = 100
        App.RunFlags.Style = 0
        Dim closer As New MessageBoxCloser()
        Call New PelmeLin.dlgFilters().FMacro()
        Assert.Equal(1, closer.Texts.Count)
        Assert.True(App.RunFlags.Aborted)
    End Sub

    <Fact>
    Public Sub DewowRefusesAnEmptyWindow()
        Dim source = WorkingFile(16, {MakeTrace(16, Function(i) 7)})
        Dim dialog As New PelmeLin.dlgSMean()
        dialog.txtTW.Text = ""
        Dim closer As New MessageBoxCloser()
        Run(dialog, "OK_Button_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, closer.Texts.Count)
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub SavingAnEmptyMacroWritesNoFile()
        App.RunFlags.MacroPath = _folder
        DefaultForm(Of PelmeLin.MDIParent1)().lstMacro.Items.Clear()
        Dim dialog As New PelmeLin.dlgSaveMacro()
        Dim closer As New MessageBoxCloser()
        Run(dialog, "SaveMacro_Load", Nothing, EventArgs.Empty)
        Run(dialog, "OK_Button_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, closer.Texts.Count)
        Assert.Empty(Directory.GetFiles(_folder, "*.Mac"))
    End Sub

    ''' <summary>
    ''' Records DC removal and dewow while recording is on, saves the macro, lists it and replays it
    ''' on a second copy of the file: the replay gives the same traces as the two recorded runs.
    ''' </summary>
    <Fact>
    Public Sub RecordedMacroIsSavedListedAndReplays()
        App.RunFlags.MacroPath = _folder
        App.Globals.TimeRangeNs = 16
        Dim data = Enumerable.Range(0, 3).Select(Function(k) MakeTrace(16, Function(i) CSng(i Mod 5 + k))).ToArray()
        DefaultForm(Of PelmeLin.MDIParent1)().lstMacro.Items.Clear()
        App.RunFlags.Macro_Params = True

        ' Recorded runs, as from the dialogs' own buttons; the next step reads the previous result.
        WorkingFile(16, data)
        Run(New PelmeLin.dlgSubDC(), "SubtractDC")
        App.Globals.WorkFilePath = App.SignalBuffers.FileTitle
        Dim dewow As New PelmeLin.dlgSMean()
        dewow.txtTW.Text = "5"
        Run(dewow, "OK_Button_Click", Nothing, EventArgs.Empty)
        Dim recorded = ReadTraces(App.SignalBuffers.FileTitle, 16)
        App.RunFlags.Macro_Params = False
        Assert.Equal({Chr(34) & "waitall);", Chr(34) & "preparebarcode)5);"}, DefaultForm(Of PelmeLin.MDIParent1)().lstMacro.Items.Cast(Of String)().ToArray())

        App.Globals.ActiveScanForm = New PelmeLin.MainForm()
        Dim save As New PelmeLin.dlgSaveMacro()
        Run(save, "SaveMacro_Load", Nothing, EventArgs.Empty)
        Run(save, "OK_Button_Click", Nothing, EventArgs.Empty)
        Dim lines = File.ReadAllLines(Path.Combine(_folder, "macro1.Mac"))
        Assert.Equal({Chr(34) & "waitall);", Chr(34) & "preparebarcode)5);", "QUIT"}, lines.Skip(1).Take(3).ToArray())

        Dim open = DefaultForm(Of PelmeLin.dlgOpenMacro)()
        Run(open, "rlgOpenMacro_Load", Nothing, EventArgs.Empty)
        Assert.Equal({"macro1"}, open.ListBox1.Items.Cast(Of String)().ToArray())
        Assert.Equal(2, open.ListBox3.Items.Count)

        WorkingFile(16, data)
        Run(open, "OK_Button_Click", Nothing, EventArgs.Empty)
        Dim replayed = ReadTraces(App.SignalBuffers.FileTitle, 16)
        Assert.Equal(recorded.Length, replayed.Length)
        For t = 0 To recorded.Length - 1
            Assert.Equal(recorded(t).Take(16), replayed(t).Take(16))
        Next
    End Sub

    ''' <summary>
    ''' A track survey's conversion, 16-bit and 32-bit, whose working file cannot be written (its
    ''' folder is missing), is reported as failed, and so is a 16-bit one whose data file another
    ''' program holds, whose error the opening window's On Error Resume Next passes over.
    ''' </summary>
    <Fact>
    Public Sub TrackConversionThatCannotWriteFails()
        For Each bits In {16, 32}
            Dim header = Path.Combine(_folder, "survey" & bits & ".LQG")
            File.WriteAllText(header, New String("A"c, 143) & "50;6;4;0;0;8;" & bits & ";" & vbCrLf)
            File.WriteAllBytes(Path.Combine(_folder, "survey" & bits & "_GPRData"), New Byte(159) {})
            App.Globals.OpenedFilePath = header
            App.Globals.InputFilePath = header
            App.Globals.WorkFilePath = Path.Combine(_folder, "missing", "work.tmp")
            App.Globals.StopRequested = False
            App.AppSettings3.IsReady = False
            App.PlotSettings.StartTicks = 0
            App.Globals.LoadSucceeded = True

            App.TrackFileProcessor.Execute()

            Assert.False(App.Globals.LoadSucceeded)
        Next

        App.Globals.OpenedFilePath = Path.Combine(_folder, "survey16.LQG")
        App.Globals.InputFilePath = App.Globals.OpenedFilePath
        App.Globals.WorkFilePath = Path.Combine(_folder, "work.tmp")
        App.Globals.LoadSucceeded = True
        Using held As New FileStream(Path.Combine(_folder, "survey16_GPRData"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Try
                App.TrackFileProcessor.Execute()
            Catch ex As IOException
            End Try
        End Using
        Assert.False(App.Globals.LoadSucceeded)
    End Sub

    <Fact>
    Public Sub BatchSpectrumOfManyTracesIsThatOfEachTrace()
        ' Sample 3 alone is 1: the transform from sample 1 on is a shifted impulse, 1/8 in every bin,
        ' so each bin shows 0.25 on every trace, the 300th as the first.
        WorkingFile(8, Enumerable.Repeat(New Single() {0, 0, 0, 1}, 300).ToArray())
        App.SignalBuffers.StartSample = 1
        App.SignalBuffers.EndSample = 300
        App.SignalBuffers.PeakIndex = 0

        Call New PelmeLin.dlgBath().DoFastFFT()

        Assert.Equal({0.25, 0.25}, App.SignalBuffers.DecibelValues.Skip(2).Take(2).Select(Function(v) Math.Round(CDbl(v), 4)).ToArray())
    End Sub

    <Fact>
    Public Sub FftFilterOfManyTracesFiltersTheLast()
        ' 200 traces of DC 100 over 64 ns through the 20 to 100 MHz band: on the last as on the first,
        ' only a ripple (under 20) is left after sample 0, which is not filtered.
        WorkingFile(64, Enumerable.Repeat(Enumerable.Repeat(100.0F, 64).ToArray(), 200).ToArray())
        App.Globals.TimeRangeNs = 64
        App.RunFlags.Style = 2
        App.RunFlags.Width2 = 20
        App.RunFlags.Height2 = 100

        Call New PelmeLin.dlgFilters().FMacro()

        Dim result = ReadTraces(App.Globals.WorkFilePath, 64)
        Assert.InRange(result(198).Skip(1).Take(63).Max(Function(v) Math.Abs(v)), 0, 50)
    End Sub

    ''' <summary>
    ''' The filter dialog's own Apply on a working file whose last record is cut short: the scan is
    ''' left with, and shows, the count of the records written.
    ''' </summary>
    <Fact>
    Public Sub FilterOfAFileWithACutLastRecordCountsTheTracesWritten()
        App.Globals.TimeRangeNs = 64
        For Each choice In {"rb1", "rb2", "rb3"}
            Dim source = WorkingFile(64, Enumerable.Repeat(Enumerable.Repeat(100.0F, 64).ToArray(), 4).ToArray())
            Using stream As New FileStream(source, FileMode.Open)
                stream.SetLength(stream.Length - 16)
            End Using
            Using scan As New PelmeLin.MainForm(), filters As New PelmeLin.dlgFilters()
                App.Globals.ActiveScanForm = scan
                ' The spectrum of 64 samples over 64 ns and the filter buffers, as the dialog's Load sets them.
                App.SignalBuffers.Offset = 1 / (64 * 10 ^ -9)
                App.SignalBuffers.WindowType = 64
                App.SignalBuffers.OverlapCount = 32
                App.SignalBuffers.MeanValue = 32 * App.SignalBuffers.Offset * 10 ^ -6
                SetField(filters, "_inputSamples", New Double(64) {})
                SetField(filters, "_doubleBuffer", New Double(64) {})
                SetField(filters, "_filterCoefficient", 64 / (64 * 10 ^ -9))
                filters.txtHP.Text = "20"
                filters.txtLP.Text = "100"
                CType(filters.Controls.Find(choice, True).Single(), RadioButton).Checked = True

                Run(filters, "HandleApplyClick", Nothing, EventArgs.Empty)

                Assert.Equal(3, ReadTraces(App.Globals.WorkFilePath, 64).Length)
                Assert.Equal(3, App.Globals.TotalTraceCount)
                Assert.Equal("3", scan.lblAmScans.Text)
            End Using
        Next
    End Sub
End Class
