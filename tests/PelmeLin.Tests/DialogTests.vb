Imports System.IO

''' <summary>
''' The dialogs: each test builds a small working file (per trace SampleCount Singles plus 4,
''' as the loaders write App.Globals.WorkFilePath) or the lists a form fills, and drives the form through
''' its own handlers and entry points.
''' </summary>
Public Class DialogTests
    Inherits FolderTest

    Public Sub New()
        RunFlags.IsCancelled = False
        RunFlags.IsInteractive = False
        RunFlags.SuppressResult = False
        RunFlags.CancelRequested = False
        RunFlags.Macro_Params = False
        App.Globals.ActiveScanForm = Nothing
    End Sub

    ''' <summary>Writes traces of SampleCount samples, a sine scaled by the trace, as the working file.</summary>
    Private Function WriteTraces(traces As Integer, samples As Integer) As String
        Return WorkingFile(samples, Enumerable.Range(0, traces).Select(Function(t) Enumerable.Range(0, samples).Select(Function(s) CSng(Math.Sin(s / 3.0) * 1000 * (1 + t Mod 3))).ToArray()).ToArray())
    End Function

    <Fact>
    Public Sub GridNameAndDecimalsFeedTheCoordinateSettings()
        Using report As New CustomReport()
            SelectGrid(report.lstGridIndex, report.lstGridName, report.cmbDec)
            Assert.Equal("3021", report.Label4.Text)
        End Using
        Using coordinates As New GPSPos()
            SelectGrid(coordinates.lstGridIndex, coordinates.lstGridName, coordinates.cmbDec)
            Assert.Equal("3021", coordinates.Label4.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DataSetWithoutGridsLeavesTheGridNameBlank()
        ' A data set whose entry in the grid list holds no grids: the grid lists stay empty.
        AppSettings3.SelectedGridNameIndex = 0
        Using report As New CustomReport()
            report.cmbData.Items.Add("Area")
            report.cmbDataIndex.Items.Add("4326")
            report.cmbData.SelectedIndex = 0
            Assert.Equal("4326", report.Label8.Text)
            Assert.Empty(report.lstGridName.Items)
            Assert.Equal("", report.lstGridName.Text)
        End Using
        Using coordinates As New GPSPos()
            SetField(coordinates, "_gridFileText", "")
            coordinates.cmbData.Items.Add("Area")
            coordinates.cmbDataIndex.Items.Add("4326")
            coordinates.cmbData.SelectedIndex = 0
            Assert.Equal("4326", coordinates.Label8.Text)
            Assert.Empty(coordinates.lstGridName.Items)
        End Using
    End Sub

    Private Shared Sub SelectGrid(ids As ListBox, names As ComboBox, decimals As ComboBox)
        AppSettings3.SampleCount = 0
        ids.Items.AddRange(New Object() {"3031", "3021"})
        names.Items.AddRange(New Object() {"Polar", "Gauss"})
        names.SelectedIndex = 1
        Assert.Equal(1, AppSettings3.SelectedGridNameIndex)
        Assert.Equal(3021, AppSettings3.SampleCount)
        decimals.Items.AddRange(New Object() {"0", "1", "2", "3"})
        decimals.SelectedIndex = 3
        Assert.Equal(3S, AppSettings3.Channel)
    End Sub

    <Fact>
    Public Sub MigrationWritesANewFileOfTheSameTraces()
        Dim source = WriteTraces(20, 32)
        App.Globals.TimeRangeNs = 100
        App.Globals.Factor08 = 9
        App.Globals.ScansPerMeter = 1
        RunFlags.MigrationExpect = 0.1F
        RunFlags.MigrationAperture = 4
        RunFlags.MigrationGain = 0
        Using f As New Migration()
            f.ResetAndRun()
        End Using
        Assert.NotEqual(source, App.Globals.WorkFilePath)
        Assert.Equal(New FileInfo(source).Length, New FileInfo(App.Globals.WorkFilePath).Length)
    End Sub

    <Fact>
    Public Sub ResamplingDoublesTheSamplesOfABatchFile()
        WriteTraces(6, 64)
        App.Globals.TimeRangeNs = 100
        App.Globals.AmplitudeMax = 32767
        RunFlags.IsCancelled = True
        RunFlags.Category = 0
        RunFlags.Subtype = 1
        RunFlags.Extra = 128
        Using f As New Resampling()
            f.ResR()
        End Using
        Assert.Equal(128L, App.Globals.SampleCount)
        ' The writing pass takes records 0 to TotalTraceCount - 1, so all 6 traces come out.
        Assert.Equal(6L * (128 + 4) * 4, New FileInfo(App.Globals.WorkFilePath).Length)
    End Sub

    <Fact>
    Public Sub TopographyFilterOfAOneTraceFileHandsOnItsNewWorkingFile()
        ' A file of one trace stores a single gain ratio in the measuring pass.
        Dim source = WriteTraces(1, 64)
        App.Globals.TimeRangeNs = 100
        App.Globals.AmplitudeMax = 32767
        Using topography As New TopC()
            SetField(topography, "_channelCount", 1S)
            Run(topography, "ExportSpectrumFile")
        End Using
        Assert.NotEqual(source, App.Globals.WorkFilePath)
        Assert.Equal(App.SignalBuffers.FileTitle, App.Globals.WorkFilePath)
    End Sub

    ''' <summary>GPSPos's coordinate table of the positions set, without the grid columns: its non-blank lines.</summary>
    Private Function CoordinateTableRows() As String()
        Dim table = Path.Combine(_folder, "track.txt")
        Using f As New GPSPos()
            f.IncludeGridCheckBox.Checked = False
            SetField(f, "_outputPath", table)
            f.CreateReport_txt()
        End Using
        Return File.ReadAllLines(table).Where(Function(l) l.Trim() <> "").ToArray()
    End Function

    <Fact>
    Public Sub CoordinateTableListsTheSegmentStartsOfATrack()
        App.Globals.TotalTraceCount = 4
        AppSettings3.GridXValues = {0, 48.5, 48.6, 48.7}
        AppSettings3.GridYValues = {0, 11.25, 11.3, 11.35}
        AppSettings3.TimeValues = {0, 1, 2, 3}
        SignalBuffers.SegmentStarts = {0, 1, 0, 1}
        AppSettings3.FilterMode = 0
        Dim rows = CoordinateTableRows()
        Assert.Equal(3, rows.Length)
        Assert.StartsWith("1     48.5     11.25", rows(1))
        Assert.StartsWith("3     48.7     11.35", rows(2))
    End Sub

    <Fact>
    Public Sub CoordinateTableWritesNegativeDegreesFromTheWholeDegree()
        ' -12.5125 is 12 degrees 30 minutes 45 seconds south of the equator, not -13 degrees 29
        ' minutes.
        App.Globals.TotalTraceCount = 2
        AppSettings3.GridXValues = {0, -12.5125}
        AppSettings3.GridYValues = {0, -11.2625}
        AppSettings3.TimeValues = {0, 1}
        SignalBuffers.SegmentStarts = {0, 1}
        AppSettings3.FilterMode = 1
        Dim row = CoordinateTableRows()(1)
        Assert.StartsWith("1     -12" & ChrW(176) & "30'", row)
        Assert.Contains("     -11" & ChrW(176) & "15'", row)
    End Sub

    ''' <summary>The report dialog's settings for line7.gsf, all 40 traces, at this resolution and paper size.</summary>
    Private Sub PdfSettings(resolution As Short, paper As Short)
        App.Globals.TimeRangeNs = 100
        App.Globals.AmplitudeMax = 32767
        App.Globals.ScanViewMode = 0
        App.Globals.PdfResolutionDpi = resolution
        TextSettings.ShowGrid = False
        GeneralSettings.LastSaveTicks = 0
        GeneralSettings.LastOpenTicks = 40
        TimingSettings.TimingFlagA = 1
        TimingSettings.TimingFlagB = paper
        App.Globals.IniFilePath = Path.Combine(_folder, "settings.ini")
        ' The PDF is named folder & separator & name & extension (hidden strings): it lands in _folder.
        App.Globals.PdfOutputFolder = Path.Combine(_folder, "pdf")
        App.Globals.OpenedFilePath = Path.Combine(_folder, "line7.gsf")
    End Sub

    <Fact>
    Public Sub PdfReportOfAShortFileHasOnePage()
        WriteTraces(40, 32)
        PdfSettings(72, 5)
        Dim boxes As New MessageBoxCloser()
        Using f As New dlgPDF()
            f.Show()
            Assert.Equal(StringTable.DecodeString(61493), f.cmbF.Text)
            Assert.Equal(1, f.cmbO.SelectedIndex)
            Assert.Equal("line7", f.txtPDFName.Text)
            f.rbAll.Checked = True
            f.OK_Button.PerformClick()
            Assert.Empty(boxes.Texts)
        End Using
        Dim pdf = App.Globals.PdfOutputFolder & StringTable.DecodeString(11907) & "line7" & StringTable.DecodeString(62453)
        Dim content = File.ReadAllText(pdf, System.Text.Encoding.ASCII)
        Assert.StartsWith("%PDF", content)
        Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(content, "/Type\s*/Page[^s]").Count)
    End Sub

    <Fact>
    Public Sub PdfReportRulerLabelsPastShortRangeKeepTheirPlaces()
        ' At 2640 dpi the A3 page is about 43670 units wide, so the ruler's last labels lie past 32767.
        WriteTraces(40, 32)
        PdfSettings(2640, 1)
        ' Distances in metres, one per trace.
        App.Globals.HorizontalScaleMode = 0 : App.Globals.LengthUnitCode = 0 : App.Globals.ScansPerMeter = 1 : GeneralSettings.WindowHeight = 1
        App.Globals.ActiveScanForm = New MainForm()
        ' The scan has no GPS track (an earlier test may leave the GPS flags set; the report would then
        ' read the track of the new scan, which has none, and write no PDF).
        AppSettings3.IsReady = False
        AppSettings3.IsRecording = False
        Dim content = PdfReportOfAllTraces()
        ' The numbers shown on the line that holds the most of them, the ruler: each at its own x.
        Dim numbers = System.Text.RegularExpressions.Regex.Matches(content, "([-\d.]+) ([-\d.]+) Td\s*\(\d+\) Tj").Cast(Of System.Text.RegularExpressions.Match)()
        Dim ruler = numbers.GroupBy(Function(m) m.Groups(2).Value).OrderByDescending(Function(g) g.Count()).First()
        Assert.Equal(ruler.Count(), ruler.Select(Function(m) m.Groups(1).Value).Distinct().Count())
    End Sub

    <Fact>
    Public Sub DialogsRefuseEmptyAndWrongFields()
        WriteTraces(40, 32)
        Dim source = App.Globals.WorkFilePath
        RuntimeOptions.Height = 0
        RuntimeOptions.Names = {"Layer 1"}
        RuntimeOptions.Levels = {0.1F}
        App.Globals.PdfOutputFolder = Path.Combine(_folder, "pdf")
        App.Globals.OpenedFilePath = Path.Combine(_folder, "line7.gsf")
        Dim boxes As New MessageBoxCloser()
        Using layer As New LayerSettings()
            layer.Show()
            layer.txtVel.Text = "fast"
            layer.OK_Button.PerformClick()
            Assert.Contains("ErrorLayerVel", boxes.Texts.Last())
        End Using
        Using folder As New For3DDir()
            folder.Show()
            folder.TargetDirectory.Text = ""
            folder.OK_Button.PerformClick()
            Assert.Contains(StringTable.DecodeString(11862), boxes.Texts.Last())
            Assert.NotEqual(DialogResult.OK, folder.DialogResult)
        End Using
        Using migration As New Migration()
            migration.Show()
            migration.TextBox1.Text = "abc"
            migration.OK_Button.PerformClick()
            Assert.Contains("46", boxes.Texts.Last())
            Assert.True(migration.OK_Button.Enabled)
        End Using
        Using pdf As New dlgPDF()
            pdf.Show()
            pdf.rbFomTo.Checked = True
            pdf.txtFrom.Text = "50"
            pdf.OK_Button.PerformClick()
            Assert.Contains(StringTable.DecodeString(62462), boxes.Texts.Last())
        End Using
        Using topography As New TopC()
            App.Globals.OpenedFilePath = Path.Combine(_folder, "line7.gsf")
            topography.Show()
            topography.Visible = True
            AppSettings3.IsReady = False
            topography.RadioButton2.Checked = True
            topography.OK_Button.PerformClick()
            Assert.Contains(StringTable.DecodeString(27165), boxes.Texts.Last())
        End Using
        Using gps As New ImportGPS()
            gps.txtScSek.Text = ""
            gps.Show()
            Assert.False(gps.Button1.Enabled)
        End Using
        Assert.Equal(5, boxes.Texts.Count)
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub LayerVelocityWithADecimalCommaIsCappedAtTheLimit()
        ' One picked layer; the unused slots are marked -100, as the layer tools leave them.
        ReDim RuntimeOptions.Names(99)
        ReDim RuntimeOptions.Levels(99)
        ReDim RuntimeOptions.Matrix(99, 0)
        For k = 1 To 99
            RuntimeOptions.Matrix(k, 0) = -100
        Next
        RuntimeOptions.Height = 0
        RuntimeOptions.Names(0) = "Layer 1"
        RuntimeOptions.Levels(0) = 0.1F
        App.Globals.UsesDecimalComma = False
        ' A user whose culture reads "." as the decimal point types a comma.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Using layer As New LayerSettings()
                layer.Show()
                layer.txtVel.Text = "0,35"
                layer.OK_Button.PerformClick()
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal(0.29F, RuntimeOptions.Levels(0), 4)
    End Sub

    ''' <summary>
    ''' GPS import, OK with the track option, of three fixes south and west (as read_GPS_file_line
    ''' leaves them: degrees, south and west negative), one fix every 4 scans: the traces between
    ''' two fixes lie evenly between them in the working file's position values.
    ''' </summary>
    <Fact>
    Public Sub ImportedSouthWestTrackIsSpreadBetweenItsFixes()
        WorkingFile(4, Enumerable.Range(0, 9).Select(Function(t) New Single() {1, 2, 3, 4}).ToArray())
        App.Globals.Form02 = Nothing
        Using gps As New ImportGPS()
            SetField(gps, "tempGPSPos_Laenge", New Double() {-10.0, -10.4, -10.8})
            SetField(gps, "tempGPSPos_Breite", New Double() {-20.0, -20.8, -21.6})
            SetField(gps, "tempGPSPos_meter", New Double() {5.0, 5.0, 5.0})
            SetField(gps, "templ_gps", 2L)
            gps.txtScSek.Text = "4"
            gps.txtGPSUp.Text = "1"
            Run(gps, "OK_Button_Click", Nothing, EventArgs.Empty)
        End Using
        Dim rows = ReadTraces(App.SignalBuffers.FileTitle, 4)
        Assert.Equal(9, rows.Length)
        Assert.Equal(-10.1, CDbl(rows(1)(4)), 4)
        Assert.Equal(-21.2, CDbl(rows(6)(5)), 4)
        Assert.Equal(-10.8, CDbl(rows(8)(4)), 4)
    End Sub

    <Fact>
    Public Sub BatchWritesOneGsfFilePerWorkingFile()
        App.Globals.AmplitudeMax = 32767
        App.Globals.SampleBitDepth = 16
        App.Globals.MarkerCount = 0
        AppSettings3.IsReady = False
        Dim boxes As New MessageBoxCloser()
        Using batch As New dlgBath()
            For Each traces In {3, 5}
                batch.Label1.Text = WriteTraces(traces, 32)
                AppState.LastMessage = Path.Combine(_folder, "out" & traces & ".gsf")
                batch.CreateFileGSF()
                Dim gsf = File.ReadAllBytes(AppState.LastMessage)
                ' Header up to byte 1499, then one record per trace every SampleCount + 20 Shorts (the
                ' last one written with its SampleCount + 21 Shorts), every trace included.
                Assert.Equal(1499 + (traces - 1) * (32 + 20) * 2 + (32 + 21) * 2, gsf.Length)
                Assert.Equal(CShort(Math.Round(Math.Sin(1 / 3.0) * 1000)), BitConverter.ToInt16(gsf, 1499 + 2))
                Dim lastTrace = traces - 1
                Assert.Equal(CShort(Math.Round(Math.Sin(1 / 3.0) * 1000 * (1 + lastTrace Mod 3))), BitConverter.ToInt16(gsf, 1499 + lastTrace * (32 + 20) * 2 + 2))
            Next
            Assert.Empty(boxes.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub FileInformationListsTheHeaderOfAConvertedFile()
        App.Globals.OpenedFilePath = WriteTraces(40, 32)
        App.Globals.Flag07 = False : App.Globals.Flag09 = False : App.Globals.Flag10 = False : App.Globals.Flag11 = False
        App.Globals.Flag13 = False : App.Globals.Flag14 = False : App.Globals.Flag15 = False : App.Globals.Flag16 = False
        App.Globals.Flag08 = True
        Using scan As New MainForm(), info As New FileAbout()
            scan.lblTempSize.Text = "6"
            scan.lblYear.Text = "2024"
            scan.lblAmScans.Text = "40"
            scan.lblBits.Text = "16"
            scan.lblDconst.Text = "9"
            scan.lblMarkerAm.Text = "0"
            scan.lblMetrMark.Text = "0"
            App.Globals.ActiveScanForm = scan
            info.Show()
            Assert.Contains("Amount of scans 40", info.ListBox1.Items.Cast(Of Object)().Select(Function(i) CStr(i)))
        End Using
    End Sub

    <Fact>
    Public Sub ReportPalettesRestoreTheirDefaults()
        ' The program's folder holds the six palette slots and their defaults, as the build ships them.
        For Each name In {"Pal1", "Pal2", "Pal3", "Pal4", "Pal5", "Pal6", "palefault.bmp", "paHigh.bmp", "paLow.bmp", "paVHigh.bmp", "paVLow.bmp", "paStandard.bmp"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), Path.Combine(_folder, name))
        Next
        App.Globals.InstallFolder = _folder & Path.DirectorySeparatorChar
        File.WriteAllBytes(Path.Combine(_folder, "Pal2"), New Byte(1047) {})
        Using palettes As New PelmeLin.GoogPalette_dl()
            palettes.Show()
            Assert.Equal(Color.FromArgb(255, 0, 0, 0), DirectCast(palettes.pal2P.Image, Bitmap).GetPixel(200, 10))
            palettes.Button3.PerformClick()
            ' Slot 2 is the high-contrast default again: entry 200 of paHigh.bmp.
            Dim high = File.ReadAllBytes(Path.Combine(_folder, "paHigh.bmp"))
            Assert.Equal(Color.FromArgb(255, high(24 + 4 * 200), high(25 + 4 * 200), high(26 + 4 * 200)), DirectCast(palettes.pal2P.Image, Bitmap).GetPixel(200, 10))
        End Using
    End Sub

    <Fact>
    Public Sub ChosenReportPaletteColoursTheReportColourBar()
        ' The palette that GoogPalette_dl's OK hands to CustomReport.ChangePalette: a 24-byte header,
        ' then red, green, blue and a spare byte per entry; entry i is (i, 255 - i, 7).
        App.Globals.InstallFolder = _folder & Path.DirectorySeparatorChar
        App.Globals.Text72 = "report.pal"
        Using w As New BinaryWriter(File.Create(App.Globals.InstallFolder & App.StringTable.DecodeString(15191) & App.Globals.Text72))
            w.Write(New Byte(23) {})
            For i = 0 To 255
                w.Write(New Byte() {CByte(i), CByte(255 - i), 7, 0})
            Next
        End Using
        Using report As New PelmeLin.CustomReport()
            report.ChangePalette()
            ' The colour bar is the ramp 0 to 255 from left to right, in the chosen palette.
            Dim bar = App.PaletteAssets.BaseBitmap
            Assert.Equal(New Integer() {256, 50}, New Integer() {bar.Width, bar.Height})
            For Each x In {0, 100, 255}
                Assert.Equal(Color.FromArgb(255, x, 255 - x, 7), bar.GetPixel(x, 49))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ReportCancelWithAnEmptyStepBoxKeepsTheSettings()
        ' All traces: the step box is not used and may be left empty.
        Using report As New CustomReport()
            report.rbGall.Checked = True
            report.TextBox2.Text = ""
            report.TextBox1.Text = "2"
            Run(report, "OkButton_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal(0.0F, App.Globals.Factor27)
        Assert.Equal(2.0F, App.Globals.Factor28)
    End Sub

    <Fact>
    Public Sub CancelledMacroBackgroundStepKeepsTheWorkingFile()
        Dim source = WriteTraces(5, 8)
        RunFlags.Macro_Count = 2
        RunFlags.txt_LeftTrace = 0
        RunFlags.txt_RightTrace = 0
        RunFlags.txt_PartialMode = 0
        RunFlags.CancelRequested = True
        Call New dlgBkGr().MBackG()
        Assert.True(RunFlags.Aborted)
        Assert.Equal(source, App.Globals.WorkFilePath)
    End Sub

    <Fact>
    Public Sub CompressionByThreeKeepsTheTraceLayout()
        ' 512 samples by 3: the new sample count is the count each record holds.
        WriteTraces(10, 512)
        App.Globals.TimeRangeNs = 100
        App.Globals.AmplitudeMax = 32767
        Using scan As New MainForm(), f As New dlgCompress()
            ' The labels an open fills with numbers, which the view's refresh after the compression reads.
            For Each label In {scan.lblScMet, scan.lblAmScans, scan.lblScansBscan, scan.lblNgr, scan.lblRange_start, scan.lblDconst, scan.GstLabel, scan.lblMaxAltitValue}
                label.Text = "10"
            Next
            App.Globals.ActiveScanForm = scan
            f.txtIndex.Text = "3"
            SetField(f, "NewR", 3S)
            Run(f, "CompressDataYES")
        End Using
        Dim samples = CInt(App.Globals.SampleCount)
        Assert.Equal(0, samples Mod 4)
        Assert.Equal(10L * (samples + 4) * 4, New FileInfo(App.Globals.WorkFilePath).Length)
        Assert.Equal(10, CInt(App.Globals.TotalTraceCount))
        ' Every third sample kept: the new samples span the old time range.
        Assert.Equal(100.0 * samples * 3 / 512, App.Globals.TimeRangeNs, 2)
        ' Sample k of the new trace is sample 3k of the old one.
        Assert.Equal(CSng(Math.Sin(30 / 3.0) * 1000), ReadTraces(App.Globals.WorkFilePath, samples)(0)(10), 1)
    End Sub

    <Fact>
    Public Sub AppliedPaletteIsStoredWhereNoneWasBefore()
        Dim built = Path.Combine(_folder, "built.pal")
        File.WriteAllBytes(built, Enumerable.Range(0, 1048).Select(Function(i) CByte(i Mod 256)).ToArray())
        PaletteCodec.ReservedText = built
        App.Globals.ActivePaletteFilePath = Path.Combine(_folder, "first.pal")
        App.Globals.SelectedPaletteSlot = 0
        App.Globals.PaletteTransform = 0
        ReDim PaletteCodec.ActiveFlags(16)
        PaletteCodec.ActiveFlags(0) = 1
        PaletteCodec.ActiveFlags(15) = 1
        Using f As New dlgCreatePalette()
            f.cmbColorsAm.Text = "32"
            Run(f, "ApplyPaletteClick", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal(File.ReadAllBytes(built), File.ReadAllBytes(App.Globals.ActivePaletteFilePath))
    End Sub

    <Fact>
    Public Sub PdfWiggleReportOfThirtySamplesIsWritten()
        WriteTraces(40, 30)
        PdfSettings(72, 5)
        App.Globals.ScanViewMode = 1
        App.Globals.WiggleAmplitude = 5
        App.Globals.WiggleTraceSpacing = 4
        App.Globals.WiggleFillMode = 0
        Assert.StartsWith("%PDF", PdfReportOfAllTraces())
        ' The page's wiggle image holds the traces' lines (value 128).
        Assert.Contains(CByte(128), App.Globals.Bytes02)
    End Sub

    ''' <summary>Runs the report over all traces as its OK button does, asserts that no message box
    ''' was shown, and gives back the text of the PDF written.</summary>
    Private Function PdfReportOfAllTraces() As String
        Dim boxes As New MessageBoxCloser()
        Using f As New dlgPDF()
            f.Show()
            f.rbAll.Checked = True
            f.OK_Button.PerformClick()
        End Using
        Assert.Empty(boxes.Texts)
        Return File.ReadAllText(App.Globals.PdfOutputFolder & StringTable.DecodeString(11907) & "line7" & StringTable.DecodeString(62453), System.Text.Encoding.ASCII)
    End Function

    <Fact>
    Public Sub MacroNameTypedWithSpacesIsSavedUnderTheTrimmedName()
        App.RunFlags.MacroPath = _folder
        My.Forms.MDIParent1.lstMacro.Items.Clear()
        My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "waitall);")
        App.Globals.ActiveScanForm = New MainForm()
        Dim boxes As New MessageBoxCloser()
        Using save As New dlgSaveMacro()
            Run(save, "SaveMacro_Load", Nothing, EventArgs.Empty)
            save.TextBox1.Text = " survey "
            Run(save, "OK_Button_Click", Nothing, EventArgs.Empty)
        End Using
        My.Forms.MDIParent1.lstMacro.Items.Clear()
        Assert.Equal({"survey.Mac"}, Directory.GetFiles(_folder, "*.Mac").Select(Function(f) Path.GetFileName(f)).ToArray())
    End Sub

    <Fact>
    Public Sub InterpolatedTrackStartsOnTheTraceOfItsFirstFix()
        ' No fix on traces 0 to 2; longitude 10, 14 and 18 (latitude 50, 54, 58) fixed on traces 3,
        ' 7 and 11, repeated on the traces between. Three fixes are too few to average.
        WorkingFile(4, Enumerable.Range(0, 12).Select(Function(t) If(t < 3, New Single() {}, New Single() {0, 0, 0, 0, 10 + 4 * ((t - 3) \ 4), 50 + 4 * ((t - 3) \ 4)})).ToArray())
        Using google As New UserGoogle()
            google.CheckBox3.Checked = True
        End Using
        Assert.Equal(New Double() {0, 0, 0, 10, 11, 12, 13, 14, 15, 16, 17, 18}, App.AppSettings2.Weights.Take(12).ToArray())
        Assert.Equal(New Double() {0, 0, 0, 50, 51, 52, 53, 54, 55, 56, 57, 58}, App.AppSettings2.Prices.Take(12).ToArray())
    End Sub

    ''' <summary>
    ''' Applied on a scan in the wiggle view whose separation is the one the dialog opened with, so
    ''' that it is recomputed from the scan count: an empty undo/redo box applies the least depth of 2,
    ''' and an empty traces box keeps the scan count of the scans box.
    ''' </summary>
    <Fact>
    Public Sub ViewSettingsWithEmptyBoxesApplyTheLeastUndoDepthAndKeepTheScanCount()
        App.Globals.Text57 = Path.Combine(_folder, "wiggle.pal")
        Dim depth = SignalBuffers.ChannelCount
        Dim view = App.Globals.ScanViewMode
        ' A main window of its own, without the scans earlier tests left on the shared one.
        My.Forms.MDIParent1 = Nothing
        Dim main = My.Forms.MDIParent1
        Try
            SignalBuffers.ChannelCount = 7
            App.Globals.ScanViewMode = 1
            Dim scan = ChildScan(main)
            ' The scan's labels as a loaded file of 40 traces of 16 samples (50 ns) sets them.
            For Each label In {scan.lblScMet, scan.lblNgr, scan.lblStart, scan.lblRange_start}
                label.Text = "0"
            Next
            scan.lblRange.Text = "50"
            scan.lblRange_end.Text = "50"
            scan.lblAmScans.Text = "40"
            scan.lblSampl.Text = "16"
            scan.lblEnd.Text = "16"
            ShowActive(main, scan)
            Using settings As New ViewSettings()
                settings.txtW_Ampl.Text = "1"
                settings.txtW_Separation.Text = "5"
                SetField(settings, "_gainStep", 5S)
                settings.txtScansBscan.Text = "25"
                settings.txtUndoRedo.Text = ""
                settings.rbTraces.Checked = True
                settings.TextBox1.Text = ""
                settings.txtPr.Text = "50"
                ' The language stays as it is (an empty choice would match the language names, unset here).
                settings.cmbLang.SelectedIndex = settings.cmbLang.Items.Add("-")
                SetField(settings, "_fileName", StatusMessages.LanguageFile)
                ' ApplySettings() without arguments (the Button10 handler shares its name).
                GetType(ViewSettings).GetMethod("ApplySettings", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, Type.EmptyTypes, Nothing).Invoke(settings, Nothing)
            End Using
            Assert.Equal(2S, SignalBuffers.ChannelCount)
            Assert.Equal("25", scan.lblScansBscan.Text)
        Finally
            SignalBuffers.ChannelCount = depth
            App.Globals.ScanViewMode = view
            My.Forms.MDIParent1 = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub FilterScaleButtonsReadCutoffsTypedWithTheirUnitAsTheirNumbers()
        ' The spectrum of 64 samples over 64 ns: 500 MHz across the plot.
        App.SignalBuffers.Offset = 1 / (64 * 10 ^ -9)
        App.SignalBuffers.OverlapCount = 32
        App.SignalBuffers.MeanValue = 32 * App.SignalBuffers.Offset * 10 ^ -6
        Using filters As New PelmeLin.dlgFilters()
            Dim lowPassX = GetType(PelmeLin.dlgFilters).GetField("_lowPassX", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim width = filters.FftPictureBox.Width
            For Each button In {"LogScaleChecked", "LinearScaleChecked"}
                filters.txtHP.Text = "100 MHz"
                filters.txtLP.Text = "400 MHz"
                Run(filters, button, Nothing, EventArgs.Empty)
                Assert.Equal("100", filters.txtHP.Text)
                Assert.Equal("400", filters.txtLP.Text)
            Next
            ' Linear: 400 of 500 MHz is four fifths of the width.
            Assert.Equal(CSng(400 * width / 500), CSng(lowPassX.GetValue(filters)), 3)
        End Using
    End Sub

    <Fact>
    Public Sub GainOpenedOnAShorterFileStartsOnOneOfItsTraces()
        ' The trace shown last (index 5) lay in a file of 40 traces; the file open now has 5, 0 to 4.
        WriteTraces(5, 16)
        App.Globals.TotalTraceCount = 40
        App.Globals.Long22 = 5
        App.Globals.ActiveScanForm = New MainForm()
        Using gain As New dlgGain()
            Run(gain, "LoadGainDialog", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal(5, App.Globals.TotalTraceCount)
        Assert.Equal(1L, App.Globals.Long22)
    End Sub
End Class
