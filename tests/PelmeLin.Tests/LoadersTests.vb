Imports System.IO

''' <summary>
''' The App loaders turn a data file into the working temp file (Globals.WorkFilePath: per trace SampleCount
''' Singles plus 4: latitude, longitude, elevation, spare; a marker is ±AmplitudeMax in the first
''' sample). Each test writes a small file of the loader's format and calls the loader as
''' MDIParent1.OpenfileNow does once the extension has matched.
''' </summary>
Public Class LoadersTests
    Inherits FolderTest

    ''' <summary>Puts bytes at a 1-based position, as FilePut counts.</summary>
    Private Shared Sub PutAt(buffer As Byte(), position As Integer, data As Byte())
        Array.Copy(data, 0, buffer, position - 1, data.Length)
    End Sub

    Private Shared Function ReadWorkingFile() As Single()
        Dim bytes = File.ReadAllBytes(App.Globals.WorkFilePath)
        Return Enumerable.Range(0, bytes.Length \ 4).Select(Function(i) BitConverter.ToSingle(bytes, i * 4)).ToArray()
    End Function

    ''' <summary>What OpenfileNow sets before it calls a reader.</summary>
    Private Sub PrepareOpen(fileName As String)
        App.Globals.WorkFilePath = Path.Combine(_folder, "work.tmp")
        File.WriteAllBytes(App.Globals.WorkFilePath, {})
        App.Globals.LoadSucceeded = True
        App.Globals.OpenedFilePath = fileName
        App.Globals.InputFilePath = fileName
        App.Globals.StopRequested = False
        App.AppSettings3.IsReady = False
        App.PlotSettings.StartTicks = 0
        App.PlotSettings.LastDrawTicks = 0
    End Sub

    <Fact>
    Public Sub DataConverter_RefusesWrongSignature()
        Dim fileName = Path.Combine(_folder, "other.dat")
        File.WriteAllBytes(fileName, Enumerable.Repeat(CByte(65), 2000).ToArray())
        PrepareOpen(fileName)
        App.Globals.LoadedFileLength = -1

        Dim closer As New MessageBoxCloser()
        App.DataConverter.LoadHeader()
        Assert.Equal(1, closer.Texts.Count)

        Assert.Equal(-1L, CLng(App.Globals.LoadedFileLength))
    End Sub

    <Fact>
    Public Sub DataConverter_ConvertTraces_ReplacesALongerWorkingFile()
        ' Two records of 8 Shorts behind 40-byte heads from byte 1501; the working file holds 1000 bytes of an earlier run.
        Dim fileName = Path.Combine(_folder, "saved.dat")
        File.WriteAllBytes(fileName, New Byte(1500 + 2 * 56 - 1) {})
        PrepareOpen(fileName)
        File.WriteAllBytes(App.Globals.WorkFilePath, Enumerable.Repeat(CByte(7), 1000).ToArray())
        App.Globals.SampleCount = 8
        App.Globals.TotalTraceCount = 2
        App.Globals.ReadStatus = 0
        ReDim App.BinaryDataLoader.RawShortSamples(3)

        GetType(App.DataConverter).GetMethod("ConvertTraces", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing)

        Assert.Equal(2 * 12, ReadWorkingFile().Length)
    End Sub

    ''' <summary>Profiles of a 128-byte header (Singles: columns at 9, bytes per sample at 21,
    ''' range at 33, tag at 97) and int16 samples.</summary>
    Private Function WriteProfileFile(bytesPerSample As Single) As String
        Dim data(3 * 144 - 1) As Byte
        PutAt(data, 9, BitConverter.GetBytes(8.0F))
        PutAt(data, 21, BitConverter.GetBytes(bytesPerSample))
        PutAt(data, 33, BitConverter.GetBytes(40.0F))
        PutAt(data, 97, BitConverter.GetBytes(1.0F))
        PutAt(data, 2 * 144 + 5, BitConverter.GetBytes(2.0F))
        For n = 0 To 2
            For j = 0 To 7
                PutAt(data, 129 + 144 * n + 2 * j, BitConverter.GetBytes(CShort(100 * n + j)))
            Next
        Next
        Dim fileName = Path.Combine(_folder, "profile.dat")
        File.WriteAllBytes(fileName, data)
        Return fileName
    End Function

    <Fact>
    Public Sub BinaryConverter_Convert_WritesProfilesAndTagMarker()
        PrepareOpen(WriteProfileFile(2.0F))
        App.Globals.SourceFormatCode = 5

        App.BinaryConverter.Convert()

        Assert.True(App.Globals.LoadSucceeded)
        Assert.Equal(8L, CLng(App.Globals.SampleCount))
        Assert.Equal(1, CInt(App.Globals.MarkerCount))
        ' Profiles 0 and 1 are written; the tag of profile 0 marks its own record.
        Dim traces = ReadWorkingFile()
        Assert.Equal(2 * 12, traces.Length)
        Assert.Equal({32768.0F, 1.0F, 2.0F, 3.0F, 4.0F, 5.0F, 6.0F, 7.0F, 0.0F, 0.0F, 0.0F, 0.0F}, traces.Take(12).ToArray())
        Assert.Equal(100.0F, traces(12))
        Assert.Equal(101.0F, traces(13))
    End Sub

    <Fact>
    Public Sub BinaryConverter_Convert_ReadsOneByteSamples()
        Dim data(3 * 136 - 1) As Byte
        PutAt(data, 9, BitConverter.GetBytes(8.0F))
        PutAt(data, 21, BitConverter.GetBytes(1.0F))
        PutAt(data, 33, BitConverter.GetBytes(40.0F))
        PutAt(data, 2 * 136 + 5, BitConverter.GetBytes(2.0F))
        PutAt(data, 129, New Byte() {5, 6, 7, 8, 253, 254, 255, 0})
        Dim fileName = Path.Combine(_folder, "profile8.dat")
        File.WriteAllBytes(fileName, data)
        PrepareOpen(fileName)

        App.BinaryConverter.Convert()

        Assert.True(App.Globals.LoadSucceeded)
        Assert.Equal(8, CInt(App.Globals.SampleBitDepth))
        Assert.Equal({5.0F, 6.0F, 7.0F, 8.0F, -3.0F, -2.0F, -1.0F, 0.0F}, ReadWorkingFile().Take(8).ToArray())
    End Sub

    <Fact>
    Public Sub BinaryDataLoader_LoadFile_ReadsMarkerCounts()
        ' Header: the start time text of 19 at byte 28 (year from its second character) and the
        ' two marker counts as Shorts at 68 and 70; one channel (byte 25), whose 100-byte record
        ' from byte 962 holds its sample count as a Short at 5, the 4-byte flags at 23 and its
        ' type byte at 27.
        Dim data(2999) As Byte
        PutAt(data, 25, {1})
        PutAt(data, 28, System.Text.Encoding.ASCII.GetBytes(" 2024-05-06 07:08:09"))
        PutAt(data, 68, BitConverter.GetBytes(2S))
        PutAt(data, 70, BitConverter.GetBytes(3S))
        PutAt(data, 962 + 5, BitConverter.GetBytes(8S))
        PutAt(data, 962 + 23, BitConverter.GetBytes(&H102))
        PutAt(data, 962 + 27, {5})
        Dim fileName = Path.Combine(_folder, "markers.dat")
        File.WriteAllBytes(fileName, data)
        PrepareOpen(fileName)

        Dim loader = GetType(App.Globals).Assembly.GetType("App.BinaryDataLoader")
        loader.GetMethod("LoadFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static, Nothing, Type.EmptyTypes, Nothing).Invoke(Nothing, Nothing)

        Assert.Equal(2L, App.PlotSettings.StartTicks)
        Assert.Equal(3L, App.PlotSettings.LastDrawTicks)
        Assert.Equal(CByte(5), CType(loader.GetField("ChannelTypes", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), Byte())(0))
    End Sub

    <Fact>
    Public Sub BinaryConverter_Convert_RefusesZeroSampleSize()
        PrepareOpen(WriteProfileFile(0.0F))

        Dim closer As New MessageBoxCloser()
        App.BinaryConverter.Convert()
        Assert.Equal(1, closer.Texts.Count)

        Assert.False(App.Globals.LoadSucceeded)
        Assert.Equal("", App.Globals.WorkFilePath)
    End Sub

    ''' <summary>
    ''' Text header: " H" 21 4 at byte 100, channel count 4 bytes later +13, eight 'E' then the
    ''' trace spacing text, the range "01.2500P-03", and records from two bytes before "R" 0 0 0.
    ''' </summary>
    Private Function WriteRecordFile() As String
        Dim data(197 + 3 * 20 - 1) As Byte
        For i = 0 To 196
            data(i) = 32
        Next
        PutAt(data, 100, New Byte() {32, CByte(Asc("H")), 21, 4})
        PutAt(data, 113, BitConverter.GetBytes(8))
        PutAt(data, 135, System.Text.Encoding.ASCII.GetBytes("EEEEEEEE"))
        PutAt(data, 149, System.Text.Encoding.ASCII.GetBytes("0.25"))
        PutAt(data, 165, System.Text.Encoding.ASCII.GetBytes("."))
        PutAt(data, 170, System.Text.Encoding.ASCII.GetBytes("01.2500P-03"))
        For k = 0 To 2
            For j = 0 To 7
                Dim sample As Short = CShort(10 * k + j + 1)
                If k = 0 And j = 1 Then sample = 82
                If k = 0 And j = 2 Then sample = 0
                PutAt(data, 198 + 20 * k + 2 * j, BitConverter.GetBytes(sample))
            Next
        Next
        Dim fileName = Path.Combine(_folder, "record.bin")
        File.WriteAllBytes(fileName, data)
        Return fileName
    End Function

    <Fact>
    Public Sub DataLoader_LoadDataFile_FindsHeaderAndWritesRecords()
        PrepareOpen(WriteRecordFile())
        App.Globals.UsesDecimalComma = True
        App.Globals.SourceFormatCode = 6

        App.DataLoader.LoadDataFile()

        Assert.Equal(8L, CLng(App.Globals.SampleCount))
        Assert.Equal(3, CInt(App.Globals.TotalTraceCount))
        Assert.Equal(1250000.0, CDbl(App.Globals.TimeRangeNs), 1)
        Assert.Equal(4.0, CDbl(App.Globals.ScansPerMeter), 3)
        Dim traces = ReadWorkingFile()
        Assert.Equal({1.0F, 82.0F, 0.0F, 4.0F, 5.0F, 6.0F, 7.0F, 8.0F}, traces.Take(8).ToArray())
        Assert.Equal({21.0F, 22.0F, 23.0F, 24.0F, 25.0F, 26.0F, 27.0F, 28.0F}, traces.Skip(24).Take(8).ToArray())
    End Sub

    <Fact>
    Public Sub DataLoader_LoadDataFile_CancelLeavesNothingLoaded()
        PrepareOpen(WriteRecordFile())
        App.Globals.UsesDecimalComma = True
        App.Globals.SourceFormatCode = 6
        App.Globals.StopRequested = True
        Try
            App.DataLoader.LoadDataFile()
        Finally
            App.Globals.StopRequested = False
        End Try

        Assert.False(App.Globals.LoadSucceeded)
        Assert.Equal("", App.Globals.WorkFilePath)
    End Sub

    ''' <summary>Sets one of BinaryDataLoader's own per-channel arrays.</summary>
    Private Shared Sub SetChannelArray(name As String, values As Array)
        Dim field = GetType(App.Globals).Assembly.GetType("App.BinaryDataLoader").GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim target = CType(field.GetValue(Nothing), Array)
        Array.Copy(values, target, values.Length)
    End Sub

    <Fact>
    Public Sub BinaryDataLoader_ConvertFile_CancelLeavesNothingLoaded()
        Dim fileName = Path.Combine(_folder, "antenna.dat")
        File.WriteAllBytes(fileName, New Byte(2999) {})
        PrepareOpen(fileName)
        App.Globals.TotalTraceCount = 7
        App.Globals.StopRequested = True
        Try
            App.BinaryDataLoader.ConvertFile()
        Finally
            App.Globals.StopRequested = False
        End Try

        Assert.False(App.Globals.LoadSucceeded)
        Assert.Equal("", App.Globals.WorkFilePath)
        Assert.Equal(7, App.Globals.TotalTraceCount)
    End Sub

    ''' <summary>
    ''' Two channels of 16 samples in one file of version 6 (40-byte record heads): the records from
    ''' byte 1361 (1-based) are 26 Integers behind their head, alternating channel 0 and 1 (channel
    ''' byte at the head's start, marker code as a Short 8 bytes on), sample j of record r is 100r + j.
    ''' Record 0, channel 0's first trace, and record 3, channel 1's second, carry the marker code;
    ''' channel 1's file holds only its own.
    ''' </summary>
    <Fact>
    Public Sub BinaryDataLoader_ConvertDataFile_MarksTheTraceInItsChannelFile()
        Dim data(1360 + 5 * 144 + 104 - 1) As Byte
        For r = 0 To 5
            Dim head = 1360 + 144 * r - 39
            data(head - 1) = CByte(r Mod 2)
            If r = 0 Or r = 3 Then PutAt(data, head + 8, BitConverter.GetBytes(App.BinaryDataLoader.MarkerCodeA))
            For j = 0 To 25
                PutAt(data, 1360 + 144 * r + 1 + 4 * j, BitConverter.GetBytes(100 * r + j))
            Next
        Next
        Dim fileName = Path.Combine(_folder, "channels.dat")
        File.WriteAllBytes(fileName, data)
        PrepareOpen(fileName)
        App.BinaryDataLoader.CurrentThreshold = 6
        App.BinaryDataLoader.ChannelCount = 26
        App.BinaryDataLoader.RecordCount = 6
        App.Globals.FileChannelCount = 2
        SetChannelArray("PeakLevels", New Short() {16, 16})

        App.BinaryDataLoader.ConvertDataFile()

        ' The working file is channel 1's: records 1, 3 and 5, the marker on its second trace.
        Assert.Equal(3, App.Globals.TotalTraceCount)
        Assert.Equal(1, CInt(App.Globals.MarkerCount))
        Dim traces = ReadWorkingFile()
        Assert.Equal(3 * 20, traces.Length)
        Assert.Equal({100.0F, 32767.0F, 500.0F}, {traces(0), traces(20), traces(40)})
        Assert.Equal(301.0F, traces(21))
    End Sub

    ''' <summary>
    ''' A file of version 4 with positions: records of 8 Shorts from byte 101 (1-based) behind 40-byte
    ''' heads, channel byte 0 at 12 bytes before the record and the two positions as Doubles at 11
    ''' and 20 bytes before it, as the track loader reads that version.
    ''' </summary>
    <Fact>
    Public Sub BinaryDataLoader_LoadFile_ReadsPositionsOfVersion4()
        Dim data(100 + 2 * 56 - 1) As Byte
        For r = 0 To 1
            PutAt(data, 101 + 56 * r - 20, BitConverter.GetBytes(48.5 + r))
            PutAt(data, 101 + 56 * r - 11, BitConverter.GetBytes(11.5 + r))
        Next
        Dim fileName = Path.Combine(_folder, "version4.dat")
        File.WriteAllBytes(fileName, data)
        PrepareOpen(fileName)
        App.AppSettings3.IsReady = True
        App.BinaryDataLoader.FileVersion2 = 4
        App.BinaryDataLoader.ChannelCount = 8
        App.BinaryDataLoader.RecordCount = 2
        App.Globals.Long04 = 101
        Try
            GetType(App.Globals).Assembly.GetType("App.BinaryDataLoader").GetMethod("LoadFile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static, Nothing, {GetType(String)}, Nothing).Invoke(Nothing, {fileName})
        Finally
            App.AppSettings3.IsReady = False
            App.BinaryDataLoader.FileVersion2 = 0
        End Try

        Assert.Equal({11.5, 12.5}, {App.BinaryDataLoader.Longitudes(1), App.BinaryDataLoader.Longitudes(2)})
        Assert.Equal({48.5, 49.5}, {App.BinaryDataLoader.Latitudes(1), App.BinaryDataLoader.Latitudes(2)})
    End Sub

    ''' <summary>An .LQG header whose numbers are range, offset, interval, -, -, samples, bits.</summary>
    Private Function WriteTrackFiles(fields As String, withData As Boolean) As String
        Dim header = New String("A"c, 143) & fields & vbCrLf
        Dim headerName = Path.Combine(_folder, "survey.LQG")
        File.WriteAllText(headerName, header)
        If withData Then
            ' Trace 0 is read from byte 1 and trace t from (t + 1) * 16 + t.
            Dim data(95) As Byte
            For t = 0 To 2
                Dim start = If(t = 0, 1, (t + 1) * 16 + t)
                For j = 0 To 7
                    PutAt(data, start + 2 * j, BitConverter.GetBytes(CShort((t + 1) * 10 + j)))
                Next
            Next
            File.WriteAllBytes(Path.Combine(_folder, "survey_GPRData"), data)
            File.WriteAllLines(Path.Combine(_folder, "survey.LQH"), {
                "$GPGGA,120000,4807.038,N,01131.000,E,1,08,0.9,545.4,M,4650.0,M,,",
                "$GPGGA,120002,4808.000,N,01132.000,E,1,08,0.9,545.4,M,4650.0,M,,"})
            File.WriteAllLines(Path.Combine(_folder, "survey.LQL"), {"0", "2"})
        End If
        Return headerName
    End Function

    <Fact>
    Public Sub TrackFileProcessor_Execute_WritesTracesPositionsAndMarkers()
        PrepareOpen(WriteTrackFiles("50;6;4;0;0;8;16;", True))
        App.Globals.SourceFormatCode = 12

        App.TrackFileProcessor.Execute()

        Assert.True(App.Globals.LoadSucceeded)
        Assert.Equal(5, CInt(App.Globals.TotalTraceCount))
        Assert.Equal(2, CInt(App.Globals.MarkerCount))
        Dim traces = ReadWorkingFile()
        Assert.Equal(3 * 12, traces.Length)
        ' Marked traces 0 and 2 start with minus the largest sample.
        Assert.Equal(-37.0F, traces(0))
        Assert.Equal(-37.0F, traces(24))
        Assert.Equal({20.0F, 21.0F, 22.0F}, traces.Skip(12).Take(3).ToArray())
        ' Trace 1 lies halfway between the fixes of the markers at traces 0 and 2.
        Assert.Equal((48.1173 + 48.133333) / 2, CDbl(traces(12 + 8)), 4)
        Assert.Equal(11.533333, CDbl(traces(24 + 9)), 4)
        Assert.Equal(0.0F, traces(24 + 11))
    End Sub

    <Fact>
    Public Sub TrackFileProcessor_Execute_RefusesMissingDataAndEmptyHeader()
        PrepareOpen(WriteTrackFiles("50;6;4;0;0;8;16;", False))
        Dim closer As New MessageBoxCloser()
        App.TrackFileProcessor.Execute()
        Assert.Equal(1, closer.Texts.Count)
        Assert.False(App.Globals.LoadSucceeded)

        WriteTrackFiles("0;6;4;0;0;8;16;", True)
        PrepareOpen(Path.Combine(_folder, "survey.LQG"))
        closer = New MessageBoxCloser()
        App.TrackFileProcessor.Execute()
        Assert.True(closer.Texts.Count >= 1)
        Assert.False(App.Globals.LoadSucceeded)
        Assert.Equal(0L, New FileInfo(App.Globals.WorkFilePath).Length)
    End Sub

    ''' <summary>
    ''' 16-bit and 32-bit surveys of 8 samples whose data files give TotalTraceCount 5, converted over a
    ''' 1000-byte working file of an earlier run: the working file holds just the 3 converted traces.
    ''' </summary>
    <Fact>
    Public Sub TrackFileProcessor_Execute_ReplacesALongerWorkingFile()
        For Each bits In {16, 32}
            Dim header = Path.Combine(_folder, "survey" & bits & ".LQG")
            File.WriteAllText(header, New String("A"c, 143) & "50;6;4;0;0;8;" & bits & ";" & vbCrLf)
            File.WriteAllBytes(Path.Combine(_folder, "survey" & bits & "_GPRData"), New Byte(If(bits = 16, 95, 239)) {})
            PrepareOpen(header)
            File.WriteAllBytes(App.Globals.WorkFilePath, Enumerable.Repeat(CByte(7), 1000).ToArray())

            App.TrackFileProcessor.Execute()

            Assert.True(App.Globals.LoadSucceeded)
            Assert.Equal(5, CInt(App.Globals.TotalTraceCount))
            Assert.Equal(3 * 12, ReadWorkingFile().Length)
        Next
    End Sub

    ''' <summary>
    ''' A palette file of the codec's with every stop active. The 24-byte header comes from hidden
    ''' strings, so the test writes a blank one.
    ''' </summary>
    Private Function NewPaletteFile(name As String) As String
        App.PaletteAssets.TempFileName = Path.Combine(_folder, "pal")
        App.Globals.Text20 = name
        Dim paletteFile = App.PaletteAssets.TempFileName & App.StringTable.DecodeString(11907) & App.Globals.Text20
        File.WriteAllBytes(paletteFile, New Byte(23) {})
        App.PaletteCodec.LoadedFilePath = paletteFile
        App.PaletteCodec.ActiveFlags = Enumerable.Repeat(CShort(1), 16).ToArray()
        Return paletteFile
    End Function

    <Fact>
    Public Sub Palette_WrittenByCodec_ReadsBack()
        Dim paletteFile = NewPaletteFile("test.pal")
        For i = 0 To 15
            App.PaletteCodec.PrimaryValues(i) = CByte(i * 17)
            App.PaletteCodec.SecondaryValues(i) = CByte(255 - i * 17)
            App.PaletteCodec.TertiaryValues(i) = 60
        Next
        App.Globals.PaletteTransform = 0
        App.PaletteCodec.BuildRowTables()

        App.PaletteCodec.WriteChannelsToFile()
        Array.Clear(App.PaletteCodec.PrimaryValues, 0, 16)
        App.PaletteCodec.ReadPaletteData()
        App.Globals.ActivePaletteFilePath = paletteFile
        App.PaletteAssets.LoadPalette()

        Assert.Equal(paletteFile, App.PaletteCodec.LoadedFilePath)
        Assert.Equal(0, CInt(App.PaletteCodec.PrimaryValues(0)))
        Assert.Equal(255, CInt(App.PaletteCodec.PrimaryValues(15)))
        Assert.Equal(Color.FromArgb(255, 0, 255, 60), App.PaletteAssets.GrayPalette.Entries(0))
        Assert.Equal(Color.FromArgb(255, 255, 0, 60), App.PaletteAssets.GrayPalette.Entries(255))
    End Sub

    <Fact>
    Public Sub Palette_CodecRampsReachEachStop()
        ' Profile 1's bands differ in width; with stop 1 off, stop 0 ramps straight to stop 2.
        Dim paletteFile = NewPaletteFile("ramp.pal")
        App.PaletteCodec.ActiveFlags(1) = 0
        For i = 0 To 15
            App.PaletteCodec.PrimaryValues(i) = CByte(i * 17)
        Next
        App.Globals.PaletteTransform = 1
        App.PaletteCodec.BuildRowTables()

        App.PaletteCodec.WriteChannelsToFile()

        ' Stop 2 starts at entry 67 and stop 7 at entry 127; the entry before each is one step short.
        Dim bytes = File.ReadAllBytes(paletteFile)
        Assert.Equal(33, CInt(bytes(24 + 4 * 66)))
        Assert.Equal(115, CInt(bytes(24 + 4 * 126)))
    End Sub

    Private Function HistoryForm(count As Integer, position As Integer) As PelmeLin.MainForm
        Dim form As New PelmeLin.MainForm()
        For i = 0 To count - 1
            Dim stepFile = Path.Combine(_folder, "step" & i)
            File.WriteAllText(stepFile, "")
            form.lstPath.Items.Add(stepFile)
            form.lstSampl.Items.Add(512)
            form.ScaleMarkerList.Items.Add(1)
            form.lstRange.Items.Add(50)
            form.lstScansB.Items.Add(0)
            form.SpectraList.Items.Add(100)
            form.lstEnd.Items.Add(99)
        Next
        form.UrLabel.Text = CStr(position)
        App.Globals.ActiveScanForm = form
        App.Globals.Text59 = Path.Combine(_folder, "new")
        App.Globals.ScansPerMeter = 2
        Return form
    End Function

    <Fact>
    Public Sub ScanListUpdater_AfterUndo_DropsLaterStepsAndAppends()
        App.SignalBuffers.ChannelCount = 10
        Dim form = HistoryForm(3, 0)

        App.ScanListUpdater.UpdateScanLists()

        Assert.Equal({Path.Combine(_folder, "step0"), Path.Combine(_folder, "new")}, form.lstPath.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray())
        Assert.Equal(2, form.ScaleMarkerList.Items.Count)
        Assert.Equal("1", form.UrLabel.Text)
        Assert.Equal(1, CInt(App.SignalBuffers.ChannelIndex))
        Assert.False(File.Exists(Path.Combine(_folder, "step1")))
        Assert.True(File.Exists(Path.Combine(_folder, "step0")))
    End Sub

    <Fact>
    Public Sub ScanListUpdater_FullHistory_DropsOldestAndKeepsListsInStep()
        App.SignalBuffers.ChannelCount = 3
        Dim form = HistoryForm(3, 2)

        App.ScanListUpdater.UpdateScanLists()

        Assert.False(File.Exists(Path.Combine(_folder, "step0")))
        Assert.Equal(Path.Combine(_folder, "step1"), CStr(form.lstPath.Items(0)))
        Assert.Equal(Path.Combine(_folder, "new"), CStr(form.lstPath.Items(2)))
        For Each list In {form.lstSampl, form.ScaleMarkerList, form.lstRange, form.lstScansB, form.SpectraList, form.lstEnd}
            Assert.Equal(3, list.Items.Count)
        Next
        Assert.Equal(2, CInt(form.ScaleMarkerList.Items(2)))
    End Sub
End Class
