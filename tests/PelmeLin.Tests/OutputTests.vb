Imports System.IO
Imports System.Reflection

''' <summary>
''' The outputs, each from its menu or button: the print of the active scan, the layer
''' report and the coordinate export.
''' </summary>
Public Class OutputTests
    Inherits FolderTest

    Public Sub New()
        App.Globals.ReversePolarity = 0
        App.Globals.MarkerCount = 0
        App.TextSettings.ShowGrid = False
    End Sub

    <Fact>
    Public Sub PrintShowsThePrintDialogWithTheCaptureOfTheActiveScan()
        ' A B-scan of one colour: every sample is -1000 at the amplitude scale 1000, palette index
        ' 0, which this palette (24-byte header, then R, G, B and a spare byte) makes pure blue.
        WorkingFile(32, Enumerable.Range(0, 40).Select(Function(t) Enumerable.Repeat(-1000.0F, 32).ToArray()).ToArray())
        App.Globals.AmplitudeMax = 1000
        Dim palette = Path.Combine(_folder, "blue.pal")
        Using w As New BinaryWriter(File.Create(palette))
            w.Write(New Byte(23) {})
            For i = 0 To 255
                w.Write(New Byte() {CByte(i), 0, CByte(255 - i), 0})
            Next
        End Using
        App.Globals.PrintCapturePath = Nothing
        App.RuntimeOptions.Locked = True
        Dim capture As Bitmap = Nothing
        Using main As New PelmeLin.MDIParent1()
            ' Behind the windows' Load (the installed folder; New CultureInfo(hidden string)),
            ' PrintB's among them: the dialog, once shown, takes the capture and closes.
            Dim scan = ChildScan(main)
            WithoutLoad(My.Forms.PrintB, "PrintB_Load")
            Dim shown As EventHandler = Sub()
                                            If App.Globals.PrintCapturePath IsNot Nothing Then capture = New Bitmap(App.Globals.PrintCapturePath)
                                            My.Forms.PrintB.Close()
                                        End Sub
            AddHandler My.Forms.PrintB.Shown, shown
            main.Show()
            scan.Show()
            scan.Activate()
            scan.SaveGlobalToMe()
            scan.lblPalette.Text = palette
            scan.lblStart.Text = "0"
            scan.lblEnd.Text = "32"
            scan.lblScansBscan.Text = "40"
            scan.RedrawPalBMP()
            scan.CreatBscan_Array()
            scan.picWattefall.Dock = DockStyle.Fill
            Application.DoEvents()

            main.PrintToolStripMenuItem.PerformClick()
            RemoveHandler My.Forms.PrintB.Shown, shown

            Assert.True(App.Globals.CaptureForPrint)
            Assert.NotNull(capture)
            Assert.Equal(scan.SplitContainer1.Panel1.Size, capture.Size)
            Dim blue = Color.FromArgb(255, 0, 0, 255)
            Assert.Contains(blue, Enumerable.Range(0, capture.Width * capture.Height).Select(Function(i) capture.GetPixel(i Mod capture.Width, i \ capture.Width)))
            scan.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LayerReportListsTheChosenLayerOverTheTraceRange()
        Dim lines = File.ReadAllLines(LayerReport(True))
        Assert.Equal("L1", lines(0))
        ' A row per trace of the range 1 to 19, after the title, level and column lines.
        Assert.Equal(Enumerable.Range(1, 19).Select(Function(i) CStr(i)).ToArray(), lines.Skip(3).Where(Function(l) l.Trim() <> "").Select(Function(l) l.Trim().Split(" "c)(0)).ToArray())
    End Sub

    <Fact>
    Public Sub LayerReportOverARangeLeftFromALongerScanStopsWithItsError()
        ' The range of a report on an earlier scan of 100 traces, not applied again for this one of
        ' 20: the report reads the layers past their last trace, so it stops and shows the error,
        ' and writes no rows of traces the scan does not have.
        TextSettings.TextMarginLeft = 0
        TextSettings.TextMarginTop = 100
        Dim boxes As New MessageBoxCloser()
        Assert.False(File.Exists(LayerReport(False)))
        Assert.Single(boxes.Texts)
    End Sub

    ''' <summary>
    ''' The layer report of three picked layers over 20 traces (unused layers are marked -100 at
    ''' trace 0), as the layer tools leave them, showing the trace number, time and depth columns,
    ''' made from the report dialog with its range applied for this scan first, or not. Gives the
    ''' report's path.
    ''' </summary>
    Private Function LayerReport(applyRange As Boolean) As String
        WorkingFile(64, Enumerable.Range(0, 20).Select(Function(t) New Single(63) {}).ToArray())
        App.Globals.TimeRangeNs = 100
        App.Globals.ScansPerMeter = 1
        App.Globals.ReportFormat = 0
        App.Globals.Short82 = 0 : App.Globals.ReportIncludeAmplitude = 0 : App.Globals.ReportIncludeThickness = 0 : App.Globals.ReportIncludeTimeInterval = 0
        App.Globals.ReportIncludeMinMax = 0 : App.Globals.ReportIncludeLatLon = 0 : App.Globals.ReportIncludeXY = 0 : App.Globals.ReportIncludeDistance = 0
        App.Globals.ReportIncludeTravelTime = 1 : App.Globals.ReportIncludeDepth = 1 : App.Globals.Short92 = 1
        ' Every trace of the range (the dialog's first option), not every Nth: an earlier test can
        ' leave the Nth-trace option stored, whose warning on a short range is cancelled.
        App.Globals.Short80 = 0
        ReDim RuntimeOptions.Matrix(99, 20)
        ReDim RuntimeOptions.Grid(99, 20)
        ReDim RuntimeOptions.Levels(99)
        ReDim RuntimeOptions.Names(99)
        For k = 0 To 99
            RuntimeOptions.Matrix(k, 0) = -100
            RuntimeOptions.Names(k) = "L" & (k + 1)
            RuntimeOptions.Levels(k) = 0.1F
        Next
        For k = 0 To 2
            For i = 0 To 20
                RuntimeOptions.Matrix(k, i) = 10 * (k + 1) + i
            Next
        Next
        RuntimeOptions.Offset = 3
        Dim scan As New PelmeLin.MainForm()
        scan.lblAmScans.Text = "20"
        App.Globals.ActiveScanForm = scan
        Dim target = Path.Combine(_folder, "reports")
        Directory.CreateDirectory(target)
        Using report As New PelmeLin.CustomReport()
            report.Show()
            If applyRange Then report.Button1.PerformClick()
            report.TargetDirectory.Text = target
            report.txtReportName.Text = "layers"
            report.GetType().GetMethod("GenerateReportClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(report, {report.btnCreateR1, EventArgs.Empty})
        End Using
        scan.Dispose()
        ' The file is the folder, separator and name joined with hidden strings (11907, 15173).
        Return target & StringTable.DecodeString(11907) & "layers" & StringTable.DecodeString(15173)
    End Function

    <Fact>
    Public Sub LayerReportDifferenceOfTheFirstLayerIsEachTraceOwnTime()
        ' Layer 1, the first in the report order (Gain below 0), over traces 0 to 3 of 10 samples
        ' in 100 ns, picked at samples 5, -, 6 and 7 (trace 1 has no pick, -100): only the
        ' difference column, in the delimited form. Its format is hidden text 55469, which has no
        ' digit place, so a cell shows that text with the sign of the value it formats.
        App.Globals.TotalTraceCount = 3
        App.Globals.SampleCount = 10
        App.Globals.TimeRangeNs = 100
        App.Globals.ScansPerMeter = 1
        App.Globals.UsesDecimalComma = False
        App.Globals.ReportFormat = 1
        App.Globals.Short92 = 0 : App.Globals.ReportIncludeDistance = 0 : App.Globals.ReportIncludeAmplitude = 0 : App.Globals.ReportIncludeTravelTime = 0
        App.Globals.ReportIncludeDepth = 0 : App.Globals.ReportIncludeThickness = 0 : App.Globals.ReportIncludeLatLon = 0 : App.Globals.ReportIncludeXY = 0
        App.Globals.ReportIncludeMinMax = 0 : App.Globals.ReportIncludeTimeInterval = 1
        App.AppSettings3.IsReady = False
        ReDim RuntimeOptions.Matrix(99, 3)
        ReDim RuntimeOptions.Grid(99, 3)
        ReDim RuntimeOptions.Levels(99)
        ReDim RuntimeOptions.Names(99)
        RuntimeOptions.Names(1) = "L2"
        RuntimeOptions.Levels(1) = 9
        RuntimeOptions.Matrix(1, 0) = 5 : RuntimeOptions.Matrix(1, 1) = -100 : RuntimeOptions.Matrix(1, 2) = 6 : RuntimeOptions.Matrix(1, 3) = 7
        ReDim RuntimeOptions.Volumes(3)
        ReDim RuntimeOptions.Ramp(3)
        ReDim RuntimeOptions.Curve(3)
        RuntimeOptions.Gain = -1
        RuntimeOptions.Decay = 1
        TextSettings.TextMarginLeft = 0
        TextSettings.TextMarginTop = 3
        App.Globals.Short76 = 1
        App.Globals.Short77 = 1
        App.Globals.Shorts01 = New Short() {1}
        RuntimeOptions.Header = Path.Combine(_folder, "layer.txt")
        Using main As New PelmeLin.MDIParent1()
            main.Createreport()
        End Using
        ' The report shows its progress on the program's own report window, made for it here: it goes with the test.
        My.Forms.CustomReport.Dispose()

        ' The title, level and column lines, then a row for each trace with a time (trace 1 has none).
        Dim lines = File.ReadAllLines(RuntimeOptions.Header)
        Assert.Equal("L2", lines(0))
        Assert.Equal(Enumerable.Repeat("55469" & StringTable.DecodeString(6616), 3).ToArray(), lines.Skip(3).ToArray())
    End Sub

    <Fact>
    Public Sub PdfPageImageOfASpanNotAMultipleOfFourKeepsEachTraceInItsColumn()
        ' Three traces of 30 samples, laid out 30 bytes to a trace, sample s at grey level 8 s: the
        ' image's stride steps down to 28, and each trace's column shows its samples 0 to 27 in order.
        Dim palette = New Bitmap(1, 1, Imaging.PixelFormat.Format8bppIndexed).Palette
        For i = 0 To 255
            palette.Entries(i) = Color.FromArgb(i, i, i)
        Next
        App.Globals.Palette01 = palette
        Using pdf As New PelmeLin.dlgPDF()
            SetField(pdf, "ImageBytes", Enumerable.Range(0, 3 * 30).Select(Function(i) CByte(8 * (i Mod 30))).ToArray())
            SetField(pdf, "DisplayHeight", 30)
            SetField(pdf, "DisplayWidth", 30)
            SetField(pdf, "DisplayRows", 3)
            SetField(pdf, "ScanCount", 3)
            pdf.BeginDraw()
            Dim image = CType(pdf.picImage.Image, Bitmap)
            Assert.Equal(New Size(3, 28), image.Size)
            For t = 0 To 2
                Assert.Equal(Enumerable.Range(0, 28).Select(Function(s) 8 * s), Enumerable.Range(0, 28).Select(Function(s) CInt(image.GetPixel(t, s).R)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ReportPositionsIncludeTheLastTraceOfTheFile()
        ' Three traces of 8 samples, each followed by its latitude, longitude and elevation; the
        ' last trace's record ends the file.
        WorkingFile(8, Enumerable.Range(0, 3).Select(Function(t) New Single() {0, 0, 0, 0, 0, 0, 0, 0, 10 + t, 20 + t, 30 + t}).ToArray())
        TextSettings.TextMarginLeft = 0
        TextSettings.TextMarginTop = 2
        Using report As New PelmeLin.CustomReport()
            Run(report, "LoadBinaryData")
        End Using
        Assert.Equal(New Double() {10, 11, 12}, AppSettings3.GridXValues.Take(3).ToArray())
        Assert.Equal(22.0, AppSettings3.GridYValues(2))
    End Sub

    <Fact>
    Public Sub CoordinateCsvCarriesTheGridCoordinatesOfEachPoint()
        ' Point 1 at 1 N 3 E (WGS 84, grid 4326) into UTM zone 31 N (grid 32631): on the central
        ' meridian, easting 500000 and northing the meridian arc 110574.39 m times 0.9996,
        ' truncated (Channel 0).
        App.Globals.TotalTraceCount = 2
        AppSettings3.GridXValues = {0, 1}
        AppSettings3.GridYValues = {0, 3}
        AppSettings3.TimeValues = {0, 5}
        SignalBuffers.SegmentStarts = {0, 1}
        AppSettings3.FilterMode = 0
        AppSettings3.DataIndexValue = 4326
        AppSettings3.SampleCount = 32631
        AppSettings3.Channel = 0
        Dim csv = Path.Combine(_folder, "track.csv")
        Using f As New GPSPos()
            f.IncludeGridCheckBox.Checked = True
            SetField(f, "_outputPath", csv)
            f.CreateReport_csv()
        End Using
        Assert.Equal("1,1,3,5,110530,500000,", File.ReadAllLines(csv)(1))
    End Sub

    <Fact>
    Public Sub PositionCsvKeepsDecimalPointsUnderACommaLocale()
        BinaryDataLoader.Longitudes = {0, 12.5}
        BinaryDataLoader.Latitudes = {0, 45.25}
        BinaryDataLoader.NoiseFloor = {0, 100.5}
        AppSettings3.Description = Path.Combine(_folder, "track.pos")
        Dim csv = Path.Combine(_folder, "track.csv")
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using f As New GPSPos()
                f.FormatComboBox.Items.AddRange(New Object() {"txt", "csv", "pos"})
                f.FormatComboBox.SelectedIndex = 2
                SetField(f, "_outputPath", csv)
                f.CreateReport_csv()
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Assert.Equal("1,12.5,45.25,100.5,", File.ReadAllLines(csv)(2))
    End Sub

    <Fact>
    Public Sub BatchConversionToTheThirdFormatWritesEveryTrace()
        ' 12 traces of 16 samples, trace t holding 100 t + s at sample s: each is written behind a
        ' 240-byte header from byte 3601 on, as 16-bit samples.
        WorkingFile(16, Enumerable.Range(0, 12).Select(Function(t) Enumerable.Range(0, 16).Select(Function(s) CSng(100 * t + s)).ToArray()).ToArray())
        App.Globals.SampleBitDepth = 16
        App.Globals.ScansPerMeter = 1
        Dim output = Path.Combine(_folder, "line.sgy")
        Using batch As New PelmeLin.SaveBatch()
            SetField(batch, "NewFileDim", output)
            Run(batch, "ConvertGSSI3200")
        End Using
        Dim bytes = File.ReadAllBytes(output)
        Assert.Equal(3600 + 12 * (240 + 32), bytes.Length)
        ' The last trace: its number in its header, then its samples 1100 to 1115.
        Dim last = 3600 + 11 * (240 + 32)
        Assert.Equal(12, BitConverter.ToInt32(bytes, last))
        Assert.Equal(Enumerable.Range(1100, 16).Select(Function(v) CShort(v)), Enumerable.Range(0, 16).Select(Function(s) BitConverter.ToInt16(bytes, last + 240 + 2 * s)))
    End Sub

    <Fact>
    Public Sub TopographyShiftStopsOnAMissingFileOrAShiftOutOfRange()
        ' 3 traces of 8 samples, heights 11.5 to 12 with 2 m for the full window, in both shift
        ' modes. A missing working file, then a trace with no height (0, a shift of 48 samples,
        ' past the room the export makes): each stops the export, and the file and sample count stay.
        App.Globals.Factor15 = 2
        App.Globals.TimeRangeNs = 100
        For Each export In {"ExportWaveform", "ExportWaveform2"}
            For Each heights As Double() In New Double()() {New Double() {0, 12, 11.5, 12}, New Double() {0, 12, 0, 11.5}}
                Dim source = WorkingFile(8, Enumerable.Range(0, 3).Select(Function(t) New Single() {1, 2, 3, 4, 5, 6, 7, 8, 10, 20, 30}).ToArray())
                If heights(2) <> 0 Then File.Delete(source)
                Using topography As New TopC()
                    SetField(topography, "_currentLevel", 12.0)
                    SetField(topography, "_minAltitude", 11.5)
                    SetField(topography, "_levelValues", heights)
                    Run(topography, export)
                End Using
                Assert.Equal(source, App.Globals.WorkFilePath)
                Assert.Equal(8L, App.Globals.SampleCount)
            Next
        Next
    End Sub

    <Fact>
    Public Sub TopographyShiftWritesEveryTrace()
        ' 3 traces of 8 samples, all at the same height, so nothing is shifted: in both shift
        ' modes the new working file holds the 3 traces, the last one included.
        App.Globals.Factor15 = 2
        App.Globals.TimeRangeNs = 100
        For Each export In {"ExportWaveform", "ExportWaveform2"}
            WorkingFile(8, Enumerable.Range(0, 3).Select(Function(t) New Single() {1, 2, 3, 4, 5, 6, 7, 8, 10 + t, 20 + t, 30 + t}).ToArray())
            Using topography As New TopC()
                SetField(topography, "_currentLevel", 12.0)
                SetField(topography, "_minAltitude", 12.0)
                SetField(topography, "_levelValues", New Double() {12, 12, 12, 12})
                Run(topography, export)
            End Using
            Dim traces = ReadTraces(App.Globals.WorkFilePath, 8)
            Assert.Equal(3, traces.Length)
            Assert.Equal(New Single() {12, 22, 32, 0}, traces(2).Skip(8).ToArray())
        Next
    End Sub

End Class
