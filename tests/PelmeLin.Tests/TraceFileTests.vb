Imports System.IO
Imports System.Reflection

''' <summary>
''' Reading and writing traces: a file of N traces keeps N (FileGet positions count from 1, so a
''' record that ends at the end of the file is read), the program's own format saves and reopens
''' its traces and markers in place, and the loaders read the last trace of a correct file.
''' </summary>
Public Class TraceFileTests
    Inherits FolderTest

    Public Sub New()
        ResetRunFlags()
        App.Globals.StopRequested = False
        App.Globals.Flag41 = False
        App.AppSettings3.IsReady = False
    End Sub

    Private Shared Sub Run(target As Type, instance As Object, method As String)
        target.GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance).Invoke(instance, Nothing)
    End Sub

    ''' <summary>
    ''' Saves a working file through the main window's own save, behind both windows' Load, as
    ''' MDIParent1Tests does: the active scan's labels.
    ''' </summary>
    Private Shared Sub SaveFromScan(working As String, samples As String, markers As String, save As Action(Of PelmeLin.MDIParent1))
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = working
            scan.lblSampl.Text = samples
            scan.lblSystem.Text = "10"
            scan.lblAmountP.Text = "0"
            scan.lblMarkerAm.Text = markers
            ShowActive(main, scan)
            save(main)
            scan.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Writes the file and converts it to the working file work.tmp, as RunConversion does after
    ''' its culture (id 7128): the globals it sets, its header readers, then the conversion.
    ''' </summary>
    Private Sub ConvertSampleFile(data As Byte(), name As String)
        Dim fileName = Path.Combine(_folder, name)
        File.WriteAllBytes(fileName, data)
        App.Globals.InputFilePath = fileName
        App.Globals.OpenedFilePath = fileName
        App.Globals.LoadedFileLength = data.Length
        App.Globals.WorkFilePath = Path.Combine(_folder, "work.tmp")
        App.Globals.LoadSucceeded = True
        Dim converter = GetType(App.Globals).Assembly.GetType("App.SampleFileConverter")
        For Each reader In {"ReadBitsPerSample", "ReadChannelCount", "ReadSampleCount"}
            Run(converter, Nothing, reader)
        Next
        App.SampleFileConverter.ConvertWithProgress()
    End Sub

    ''' <summary>What the program's format's readers set before they read a saved file: records of SampleCount words behind a 40-byte head from byte 1500.</summary>
    Private Sub Reopen(saved As String, lastWord As Integer)
        App.Globals.InputFilePath = saved
        App.Globals.OpenedFilePath = saved
        App.Globals.WorkFilePath = Path.Combine(_folder, "reopened.tmp")
        App.Globals.Long04 = 1500
        App.Globals.LoadedFileLength = New FileInfo(saved).Length
        App.Globals.TotalTraceCount = CInt((App.Globals.LoadedFileLength - App.Globals.Long04) / (App.Globals.SampleCount * 2 + 40))
        App.Globals.AmplitudeMax = Short.MaxValue
        ReDim App.BinaryDataLoader.RawShortSamples(lastWord)
    End Sub

    <Fact>
    Public Sub FilterMacroKeepsEveryTrace()
        App.Globals.TimeRangeNs = 100
        App.Globals.AmplitudeMax = 1000
        WorkingFile(16, Enumerable.Range(0, 8).Select(Function(k) Enumerable.Range(0, 16).Select(Function(s) CSng(Math.Sin(s + k) * 100)).ToArray()).ToArray())
        ' 16 samples over 100 ns: the spectrum reaches 80 MHz; a band of 10 to 50 MHz.
        App.RunFlags.Width2 = 10
        App.RunFlags.Height2 = 50
        App.RunFlags.Style = 0

        Call New PelmeLin.dlgFilters().FMacro()

        Assert.False(App.RunFlags.Aborted)
        Assert.Equal(8, ReadTraces(App.Globals.WorkFilePath, 16).Length)
        Assert.Equal(8, App.Globals.TotalTraceCount)
    End Sub

    ''' <summary>
    ''' A 16-bit file of one channel: a 1024-byte header (samples at 5, bits at 7, channels at 53),
    ''' then per trace its unsigned words; word j of trace k is 32768 + 100k + j. The converter
    ''' reads from byte 1027, so output sample j is word j + 1; sample 0 of every trace is cleared for
    ''' the markers.
    ''' </summary>
    <Fact>
    Public Sub DztLoaderReadsTheLastTrace()
        Dim data(1024 + 5 * 16 - 1) As Byte
        BitConverter.GetBytes(8S).CopyTo(data, 4)
        BitConverter.GetBytes(16S).CopyTo(data, 6)
        BitConverter.GetBytes(1S).CopyTo(data, 52)
        For k = 0 To 4
            For j = 0 To 7
                BitConverter.GetBytes(CUShort(32768 + 100 * k + j)).CopyTo(data, 1024 + 16 * k + 2 * j)
            Next
        Next
        ConvertSampleFile(data, "line.dzt")

        Assert.Equal(5, App.Globals.TotalTraceCount)
        Dim traces = ReadTraces(App.Globals.WorkFilePath, 8)
        Assert.Equal(5, traces.Length)
        Assert.Equal({0.0F, 402.0F, 403.0F, 404.0F, 405.0F, 406.0F, 407.0F}, traces(4).Take(7).ToArray())
    End Sub

    ''' <summary>
    ''' A 32-bit file of one channel, its traces from byte 1024 * 128 (1-based) as the converter
    ''' reads them: three traces of four samples, sample j of trace k is 100k + j.
    ''' </summary>
    <Fact>
    Public Sub ConverterReadsThe32BitTracesOnly()
        Dim data(1024 * 128 - 1 + 3 * 16 - 1) As Byte
        BitConverter.GetBytes(4S).CopyTo(data, 4)
        BitConverter.GetBytes(32S).CopyTo(data, 6)
        BitConverter.GetBytes(1S).CopyTo(data, 52)
        For k = 0 To 2
            For j = 0 To 3
                BitConverter.GetBytes(100 * k + j).CopyTo(data, 1024 * 128 - 1 + 16 * k + 4 * j)
            Next
        Next
        ConvertSampleFile(data, "line32.dzt")

        Assert.Equal(3, App.Globals.TotalTraceCount)
        Dim traces = ReadTraces(App.Globals.WorkFilePath, 4)
        Assert.Equal(3, traces.Length)
        Assert.Equal({0.0F, 201.0F, 202.0F, 203.0F}, traces(2).Take(4).ToArray())
    End Sub

    ''' <summary>
    ''' Saves four traces, the second marked (+AmplitudeMax in its first sample), in the program's own
    ''' format and reads the file back as BinaryDataLoader.LoadSampleFile does after its culture
    ''' (id 7128): records of SampleCount words behind a 40-byte head from byte 1500, the marker word
    ''' at the head's start.
    ''' </summary>
    <Fact>
    Public Sub SavedFileReopensWithItsTracesAndMarker()
        App.Globals.AmplitudeMax = 1000
        App.Globals.SampleBitDepth = 16
        App.Globals.MarkerCount = 1
        Dim working = WorkingFile(16, Enumerable.Range(0, 4).Select(Function(k) Enumerable.Range(0, 16).Select(Function(s) If(k = 1 And s = 0, 1000.0F, CSng(100 * k + s))).ToArray()).ToArray())
        Dim saved = Path.Combine(_folder, "line.gsf")
        SaveFromScan(working, "16", "1", Sub(main) main.ResaveGSF(saved))
        Reopen(saved, 15)
        Dim loader = GetType(App.Globals).Assembly.GetType("App.BinaryDataLoader")
        Run(loader, Nothing, "ScanRecords")
        Run(loader, Nothing, "ExportTrackFile")

        Assert.Equal(4, App.Globals.TotalTraceCount)
        Dim traces = ReadTraces(App.Globals.WorkFilePath, 16)
        Assert.Equal(4, traces.Length)
        Assert.Equal({0.0F, 32767.0F, 0.0F, 0.0F}, traces.Select(Function(t) t(0)).ToArray())
        For k = 0 To 3
            Assert.Equal(CSng(100 * k + 5), traces(k)(5))
        Next
    End Sub

    ''' <summary>
    ''' Save As 52992 (WriteDztFile) of 6 samples, padded to 8 (SegmentIndex 0), the second trace
    ''' marked (+AmplitudeMax in its first sample): as the 8-bit DZT reader reads it (SampleFileConverter,
    ''' byte by byte from position 1025, the marker byte second), each trace lies 8 bytes apart right
    ''' behind the 1024-byte header, its marker in its first two bytes and its padding 128.
    ''' </summary>
    <Fact>
    Public Sub SavedAsDztPadsEachTraceInPlaceWithItsMarker()
        App.Globals.AmplitudeMax = 1000
        App.Globals.MarkerCount = 1
        App.SignalBuffers.SegmentIndex = 0
        App.SignalBuffers.Label = ""
        App.Globals.OpenedFilePath = Path.Combine(_folder, "line.gsf")
        Dim working = WorkingFile(6, Enumerable.Range(0, 3).Select(Function(k) Enumerable.Range(0, 6).Select(Function(s) If(k = 1 And s = 0, 1000.0F, CSng((10 * k + s) * 257))).ToArray()).ToArray())
        Dim saved = Path.Combine(_folder, "line.52992")
        SaveFromScan(working, "6", "1", Sub(main)
                                            Dim scan = CType(main.ActiveMdiChild, PelmeLin.MainForm)
                                            scan.lblBits.Text = "16"
                                            scan.lblScMet.Text = "10"
                                            scan.lblScansBscanGSkip.Text = "1"
                                            scan.SampleIntervalLabel.Text = "1"
                                            scan.lblRange.Text = "50"
                                            scan.lblDrawGPS_Markers.Text = "wNOTsave"
                                            SetField(main, "_outputFilePath", saved)
                                            Run(GetType(PelmeLin.MDIParent1), main, "WriteDztFile")
                                        End Sub)

        Dim data = File.ReadAllBytes(saved)
        Assert.Equal(8S, BitConverter.ToInt16(data, 4))
        Assert.Equal(New Byte() {255, 255, 130, 131, 132, 133, 128, 128}, data.Skip(1024).Take(8).ToArray())
        Assert.Equal(New Byte() {255, 100, 140, 141, 142, 143, 128, 128}, data.Skip(1032).Take(8).ToArray())
        Assert.Equal(New Byte() {255, 255, 150, 151, 152, 153, 128, 128}, data.Skip(1040).Take(8).ToArray())
    End Sub

    ''' <summary>
    ''' Save As 11753 (SaveScanToFile) at 16 bits, a sample of the first trace below -32768: the
    ''' save goes on, that sample is written as 0 and the later traces are written too, word j + 1
    ''' of trace k (the DZT reader reads from position 1027) holding sample j + 32768.
    ''' </summary>
    <Fact>
    Public Sub SavedAt16BitsKeepsTheTracesAfterASampleBelowTheRange()
        App.Globals.SampleBitDepth = 16
        App.Globals.MarkerCount = 0
        App.SignalBuffers.Label = ""
        App.Globals.OpenedFilePath = Path.Combine(_folder, "line.gsf")
        Dim working = WorkingFile(8, Enumerable.Range(0, 3).Select(Function(k) Enumerable.Range(0, 8).Select(Function(s) If(k = 0 And s = 2, -40000.0F, CSng(100 * k + s))).ToArray()).ToArray())
        Dim saved = Path.Combine(_folder, "line.11753")
        SaveFromScan(working, "8", "0", Sub(main)
                                            Dim scan = CType(main.ActiveMdiChild, PelmeLin.MainForm)
                                            scan.lblScMet.Text = "10"
                                            scan.lblScansBscanGSkip.Text = "1"
                                            scan.SampleIntervalLabel.Text = "1"
                                            scan.lblRange.Text = "50"
                                            scan.lblDrawGPS_Markers.Text = ""
                                            SetField(main, "_outputFilePath", saved)
                                            Run(GetType(PelmeLin.MDIParent1), main, "SaveScanToFile")
                                        End Sub)

        Dim data = File.ReadAllBytes(saved)
        Assert.Equal(0US, BitConverter.ToUInt16(data, 1024 + 2 * 3))
        Assert.Equal(CUShort(32768 + 203), BitConverter.ToUInt16(data, 1024 + 2 * (2 * 8 + 4)))
    End Sub

    ''' <summary>
    ''' A file with no markers opened from the recent files list (OpenRecentFile, OpenfileNow) after a
    ''' marked one: its loader (behind the culture id 7128) finds no markers, so it scans none, and
    ''' its working file gets none of the earlier file's.
    ''' </summary>
    <Fact>
    Public Sub FileOpenedAfterAMarkedOneCarriesNoneOfItsMarkers()
        App.Globals.AmplitudeMax = 1000
        App.Globals.SampleBitDepth = 16
        Dim marked = Path.Combine(_folder, "marked.gsf"), plain = Path.Combine(_folder, "plain.gsf")
        For Each saved In {marked, plain}
            Dim mark = If(saved = marked, 1000.0F, 0.0F)
            SaveFromScan(WorkingFile(16, Enumerable.Range(0, 8).Select(Function(k) New Single() {If(k = 1, mark, If(k = 6, -mark, 0.0F)), 5}).ToArray()), "16", "2", Sub(main) main.ResaveGSF(saved))
        Next
        Dim loader = GetType(App.Globals).Assembly.GetType("App.BinaryDataLoader")
        Reopen(marked, 15)
        Run(loader, Nothing, "ScanRecords")
        Assert.Equal(2, App.PlotSettings.LastDrawTicks + App.PlotSettings.StartTicks)

        App.Globals.Strings02 = {plain, "", "", ""}
        App.Globals.Strings01 = {"plain.gsf", "", "", ""}
        Using main As New PelmeLin.MDIParent1()
            WithoutLoad(main, "HandleFormLoad")
            FolderTest.Run(main, "OpenRecentFile", main.mnuFile1, EventArgs.Empty)
        End Using
        App.Globals.SampleCount = 16
        Reopen(plain, 15)
        Run(loader, Nothing, "ExportTrackFile")
        Dim traces = ReadTraces(App.Globals.WorkFilePath, 16)
        Assert.Equal(8, traces.Length)
        Assert.All(traces, Sub(t) Assert.Equal(0.0F, t(0)))
    End Sub

    ''' <summary>
    ''' dlgTimeDist's save (SaveNfilter) of 6 traces, + on trace 0 and − on trace 3, read back as the
    ''' program's format's loader reads it (ScanRecords): each marker is on its own trace.
    ''' </summary>
    <Fact>
    Public Sub TimeDistSaveWritesEachMarkerAtItsTrace()
        App.Globals.SampleBitDepth = 16
        App.Globals.MarkerCount = 2
        App.SignalBuffers.SegmentStarts = {1, 0, 0, 2, 0, 0, 0}
        Dim working = WorkingFile(16, Enumerable.Range(0, 6).Select(Function(k) New Single() {0, k}).ToArray())
        Dim saved = Path.Combine(_folder, "line.dztf")
        Dim boxes As New MessageBoxCloser()
        Using dialog As New PelmeLin.dlgTimeDist()
            SetField(dialog, "TmpFilter", working)
            SetField(dialog, "FlgTimeS", 1S)
            dialog.txtDist.Text = "6"
            dialog.SF.FileName = saved
            Run(GetType(PelmeLin.dlgTimeDist), dialog, "SaveNfilter")
        End Using
        App.Globals.SampleCount = 16
        Reopen(saved, 15)
        Run(GetType(App.Globals).Assembly.GetType("App.BinaryDataLoader"), Nothing, "ScanRecords")

        Assert.Equal(1, CInt(App.PlotSettings.LastDrawTicks))
        Assert.Equal({0L}, App.BinaryDataLoader.BlockFlags)
        Assert.Equal({3L}, App.BinaryDataLoader.ItemIds)
    End Sub

    ''' <summary>
    ''' Save As 11744 (SaveDataFile) of 20 traces, + on trace 5, − on trace 12 and on the last, read
    ''' back as DataConverter.LoadHeader does behind its signature (hidden text 21768): each marker
    ''' comes back on its trace with its sign (±AmplitudeMax in its first sample).
    ''' </summary>
    <Fact>
    Public Sub SavedAs11744ReopensWithItsMarkersAndSigns()
        App.Globals.AmplitudeMax = 1000
        App.Globals.SampleBitDepth = 16
        App.Globals.ReadStatus = 0
        Dim sign = Function(k As Integer) If(k = 4, 1, If(k = 11 Or k = 19, -1, 0))
        Dim working = WorkingFile(64, Enumerable.Range(0, 20).Select(Function(k) Enumerable.Range(0, 64).Select(Function(s) If(s = 0 And sign(k) <> 0, 1000.0F * sign(k), CSng(100 * k + s + 1))).ToArray()).ToArray())
        Dim saved = Path.Combine(_folder, "line.11744")
        SaveFromScan(working, "64", "3", Sub(main)
                                             SetField(main, "_outputFilePath", saved)
                                             Run(GetType(PelmeLin.MDIParent1), main, "SaveDataFile")
                                         End Sub)
        Reopen(saved, 59)
        Dim converter = GetType(App.Globals).Assembly.GetType("App.DataConverter")
        Run(converter, Nothing, "ScanMarkers")
        Run(converter, Nothing, "ConvertTraces")

        Dim traces = ReadTraces(App.Globals.WorkFilePath, 64)
        Assert.Equal(20, traces.Length)
        Assert.Equal(Enumerable.Range(0, 20).Select(Function(k) 32767.0F * sign(k)).ToArray(), traces.Select(Function(t) t(0)).ToArray())
        Assert.Equal(1906.0F, traces(19)(5))
    End Sub

    ''' <summary>
    ''' The binary export of the time-distance format (SaveFileTR) of 3 traces of 16 samples: the
    ''' channel block goes where the header's offset at 203 points (byte 961, as LoadFile reads it
    ''' from position 962), so the time range and sample count lie there and the header's fields
    ''' before it, such as the Single at byte 8, stay as written.
    ''' </summary>
    <Fact>
    Public Sub BinaryExportWritesItsChannelBlockAtTheHeaderOffset()
        App.Globals.TimeRangeNs = 50
        App.Globals.MarkerCount = 0
        ' The header's text at 14, as a loader leaves it.
        App.Globals.Text87 = "21039"
        Dim working = WorkingFile(16, Enumerable.Range(0, 3).Select(Function(k) Enumerable.Range(0, 16).Select(Function(s) CSng(100 * k + s)).ToArray()).ToArray())
        Dim saved = Path.Combine(_folder, "line.tr")
        SaveFromScan(working, "16", "0", Sub(main)
                                             SetField(main, "_textS", saved)
                                             Run(GetType(PelmeLin.MDIParent1), main, "ExportBinaryFile")
                                         End Sub)

        Dim data = File.ReadAllBytes(saved)
        Assert.Equal(6.7F, BitConverter.ToSingle(data, 8))
        Assert.Equal(961S, BitConverter.ToInt16(data, 203))
        Assert.Equal(50.0F, BitConverter.ToSingle(data, 961 + 1))
        Assert.Equal(16S, BitConverter.ToInt16(data, 961 + 5))
        Assert.Equal(3, BitConverter.ToInt32(data, 961 + 87))
    End Sub

    ''' <summary>
    ''' Format 15991 written by SaveAsDat over a longer old file, 2 of the 3 traces typed: the file
    ''' holds just those 2 traces of SampleCount words (the last with one more), and the open scan keeps
    ''' its 3 traces.
    ''' </summary>
    <Fact>
    Public Sub SavedAsDatHoldsTheTypedTraces()
        App.Globals.SampleBitDepth = 16
        WorkingFile(8, Enumerable.Range(0, 3).Select(Function(k) Enumerable.Range(0, 8).Select(Function(s) CSng(10 * k + s)).ToArray()).ToArray())
        App.Globals.Text09 = Path.Combine(_folder, "line_USAGI.dat")
        App.Globals.OpenedFilePath = App.Globals.Text09
        File.WriteAllBytes(App.Globals.Text09, New Byte(99) {})
        Using dialog As New PelmeLin.SaveAsDat()
            dialog.Show()
            dialog.txtAmTr.Text = "2"
            dialog.OK_Button.PerformClick()
        End Using

        Dim dat = File.ReadAllBytes(App.Globals.Text09)
        Assert.Equal((8 + 9) * 2, dat.Length)
        Assert.Equal(15S, BitConverter.ToInt16(dat, (8 + 5) * 2))
        Assert.Equal(3, App.Globals.TotalTraceCount)
    End Sub

    ''' <summary>
    ''' SaveAsDat of a working file that ends in the first half of a 4th trace, counted as a trace:
    ''' the 4th trace is written with what the file holds of it.
    ''' </summary>
    <Fact>
    Public Sub SavedAsDatKeepsAShortLastTrace()
        App.Globals.SampleBitDepth = 16
        Dim working = WorkingFile(8, Enumerable.Range(0, 4).Select(Function(k) Enumerable.Range(0, 8).Select(Function(s) CSng(10 * k + s)).ToArray()).ToArray())
        Using f As New FileStream(working, FileMode.Open)
            f.SetLength(3 * 12 * 4 + 6 * 4)
        End Using
        App.Globals.Text09 = Path.Combine(_folder, "short_USAGI.dat")
        App.Globals.OpenedFilePath = App.Globals.Text09
        Using dialog As New PelmeLin.SaveAsDat()
            dialog.Show()
            dialog.txtAmTr.Text = "4"
            dialog.OK_Button.PerformClick()
        End Using

        Dim dat = File.ReadAllBytes(App.Globals.Text09)
        Assert.Equal((3 * 8 + 9) * 2, dat.Length)
        Assert.Equal(35S, BitConverter.ToInt16(dat, (3 * 8 + 5) * 2))
    End Sub

    ''' <summary>
    ''' Format 15991 (ReportFormatInput): its traces are read in place, the last included, into a
    ''' working file that still holds 10 traces of an earlier, longer conversion, of which nothing
    ''' may stay.
    ''' </summary>
    <Fact>
    Public Sub ReportFormatReadsACorrectFile()
        ReportFormatInput(Enumerable.Range(0, 3 * 8).SelectMany(Function(v) BitConverter.GetBytes(CShort(10 * (v \ 8) + v Mod 8))).ToArray())
        File.WriteAllBytes(App.Globals.WorkFilePath, Enumerable.Repeat(CByte(255), 10 * (8 + 4) * 4).ToArray())
        App.Globals.LoadSucceeded = False

        App.ReportDataLoader.LoadReportData()

        Assert.True(App.Globals.LoadSucceeded)
        Dim traces = ReadTraces(App.Globals.WorkFilePath, 8)
        Assert.Equal(3, traces.Length)
        Assert.Equal({20.0F, 21.0F, 22.0F, 23.0F, 24.0F, 25.0F, 26.0F, 27.0F}, traces(2).Take(8).ToArray())
    End Sub

    ''' <summary>
    ''' A SEG-Y file of five traces of 256 samples each (3600-byte header; per trace a 240-byte head that
    ''' holds the coordinate 10 at byte 72 and its scalar -10 at byte 70, then the samples), sample j of
    ''' trace k being 100(k + 1) + j + 1, through each float converter as ReadHeader calls it once the
    ''' header is read (its hex texts are hidden ids): IBM floats in machine order and byte-swapped,
    ''' then IEEE floats byte-swapped and, through the dispatch for format code 5, in machine order,
    ''' and as the 16-bit and 32-bit converters read them, as Shorts
    ''' and Integers in machine order. The last trace ends at the file's last byte, and the working
    ''' file is a longer one of an earlier run.
    ''' </summary>
    <Fact>
    Public Sub SegyConvertersReadTheLastTrace()
        Const n = 256
        Dim reader = GetType(App.Globals).Assembly.GetType("App.SpectrumFileReader")
        For Each converter In {"ConvertIbmFloat", "ConvertIbmFloatDirect", "ConvertIeeeFloat", "ConvertByFormat", "Convert16Bit", "Convert32Bit"}
            Dim size = If(converter = "Convert16Bit", 2, 4)
            Dim data(3600 + 5 * (240 + size * n) - 1) As Byte
            For k = 0 To 4
                Dim head = 3600 + k * (240 + size * n)
                BitConverter.GetBytes(-10S).CopyTo(data, head + 70)
                BitConverter.GetBytes(10).CopyTo(data, head + 72)
                For j = 0 To n - 1
                    Dim value As Double = 100 * (k + 1) + j + 1
                    Dim sample = BitConverter.GetBytes(CSng(value))
                    Array.Reverse(sample)
                    If converter <> "ConvertIeeeFloat" Then
                        ' IBM: exponent 64 + 3 (base 16) and a 24-bit fraction of value / 4096.
                        Dim fraction = CInt(value / 4096 * 16777216)
                        sample = {67, CByte(fraction >> 16), CByte((fraction >> 8) And 255), CByte(fraction And 255)}
                        If converter = "ConvertIbmFloat" Then Array.Reverse(sample)
                    End If
                    If converter = "ConvertByFormat" Then sample = BitConverter.GetBytes(CSng(value))
                    If converter = "Convert16Bit" Then sample = BitConverter.GetBytes(CShort(value))
                    If converter = "Convert32Bit" Then sample = BitConverter.GetBytes(CInt(value))
                    sample.CopyTo(data, head + 240 + size * j)
                Next
            Next
            Dim fileName = Path.Combine(_folder, converter & ".sgy")
            File.WriteAllBytes(fileName, data)
            App.Globals.InputFilePath = fileName
            App.Globals.OpenedFilePath = fileName
            App.Globals.LoadedFileLength = data.Length
            App.Globals.WorkFilePath = Path.Combine(_folder, converter & ".tmp")
            File.WriteAllBytes(App.Globals.WorkFilePath, New Byte(2 * data.Length) {})
            reader.GetField("samplesPerTrace", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, CLng(n))
            reader.GetField("dataFormat", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, If(converter = "ConvertByFormat", 5, 1))
            App.SpectrumFileReader.SampleRate = n
            App.SpectrumFileReader.ComputeRecordCount()
            Run(reader, Nothing, converter)

            Assert.True(App.Globals.LoadSucceeded, converter)
            Assert.Equal(5, App.Globals.TotalTraceCount)
            ' Five whole records of SampleCount + 4 Singles and nothing after them.
            Dim bytes = File.ReadAllBytes(App.Globals.WorkFilePath)
            Assert.Equal(5 * 4 * (n + 4), bytes.Length)
            Assert.Equal({101.0F, 201.0F, 301.0F, 401.0F, 501.0F}, Enumerable.Range(0, 5).Select(Function(k) BitConverter.ToSingle(bytes, 4 * k * (n + 4))).ToArray())
            ' Convert16Bit passes ScansPerMeter through a format that is a hidden text.
            If converter <> "Convert16Bit" Then Assert.Equal(5.0F, App.Globals.ScansPerMeter)
        Next
    End Sub

    ''' <summary>
    ''' A SEG-Y file of 10000 traces of 8 samples (each 240-byte head holding the coordinate 10 at byte
    ''' 72, in the file's byte order) through the 16-bit, 32-bit and float converters, cancelled as the
    ''' Stop button does, during the loop's DoEvents once two traces are read, in a session where no
    ''' float converter has run yet: the conversion stops with nothing loaded.
    ''' </summary>
    <Fact>
    Public Sub SegyConvertersStopWhenCancelled()
        Const n = 8, traces = 10000
        Dim reader = GetType(App.Globals).Assembly.GetType("App.SpectrumFileReader")
        For Each converter In {"Convert16Bit", "Convert32Bit", "ConvertIbmFloat", "ConvertIeeeFloat", "Convert16BitExtended"}
            Dim size = If(converter.StartsWith("Convert16Bit"), 2, 4)
            Dim coordinate = BitConverter.GetBytes(10)
            If converter = "Convert16BitExtended" Then Array.Reverse(coordinate)
            Dim data(3601 + traces * (240 + size * n) - 1) As Byte
            For k = 0 To traces - 1
                coordinate.CopyTo(data, 3600 + k * (240 + size * n) + 72)
            Next
            Dim fileName = Path.Combine(_folder, converter & ".sgy")
            File.WriteAllBytes(fileName, data)
            App.Globals.InputFilePath = fileName
            App.Globals.OpenedFilePath = fileName
            App.Globals.LoadedFileLength = data.Length
            App.Globals.TotalTraceCount = traces
            App.Globals.WorkFilePath = Path.Combine(_folder, converter & ".tmp")
            App.Globals.LoadSucceeded = True
            reader.GetField("samplesPerTrace", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, CLng(n))
            reader.GetField("dataFormat", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, 1)
            reader.GetField("outputStream", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
            App.SpectrumFileReader.SampleRate = n
            App.SpectrumFileReader.ComputeRecordCount()
            Dim bar = My.Forms.MDIParent1.PrBar
            bar.Value = 0
            Using stopButton As New Timer() With {.Interval = 1}
                AddHandler stopButton.Tick, Sub() If bar.Value >= 2 Then App.Globals.StopRequested = True
                stopButton.Start()
                Try
                    Run(reader, Nothing, converter)
                Finally
                    App.Globals.StopRequested = False
                End Try
            End Using

            Assert.False(App.Globals.LoadSucceeded, converter)
            Assert.Equal("", App.Globals.WorkFilePath)
        Next
    End Sub
End Class
