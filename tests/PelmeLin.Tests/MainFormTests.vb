Imports System.IO

''' <summary>
''' MainForm's jobs that run without a screen, on a working file the test writes (per trace SampleCount
''' Singles plus latitude, longitude, elevation and a spare Single).
''' </summary>
Public Class MainFormTests
    Inherits FolderTest

    Public Sub New()
        App.Globals.ReversePolarity = 0
        App.Globals.MarkerCount = 0
        App.TextSettings.ShowGrid = False
    End Sub

    <Fact>
    Public Sub CreatBscan_Array_DrawsEachSampleInThePaletteColourOfItsScaledValue()
        ' With the amplitude scale 1000, -scale maps to palette index 0, zero to 127, +scale to
        ' 254, and more than that is clamped to 255.
        WorkingFile(4, {New Single() {-1000, 0, 600, 2000}, New Single() {1000, -600, 0, -3000}})
        App.Globals.AmplitudeMax = 1000
        ' A grey palette file (24-byte header, then R, G, B and a spare byte per entry), so a
        ' pixel's red value is its palette index.
        Dim palette = Path.Combine(_folder, "grey.pal")
        Using w As New BinaryWriter(File.Create(palette))
            w.Write(New Byte(23) {})
            For i = 0 To 255
                w.Write(New Byte() {CByte(i), CByte(i), CByte(i), 0})
            Next
        End Using
        App.RuntimeOptions.Locked = True
        Dim pixels As New List(Of Byte)
        Using f As New PelmeLin.MainForm()
            f.SaveGlobalToMe()
            f.lblPalette.Text = palette
            f.lblStart.Text = "0"
            f.lblEnd.Text = "4"
            f.lblScansBscan.Text = "2"
            f.RedrawPalBMP()
            f.CreatBscan_Array()
            ' Trace t is column t and sample s row s - 1: the radargram is drawn one row up.
            Dim image = CType(f.picWattefall.Image, Bitmap)
            For t = 0 To 1
                For y = 0 To 2
                    pixels.Add(image.GetPixel(t, y).R)
                Next
            Next
        End Using
        Assert.Equal(New Byte() {127, 203, 255, 51, 127, 0}, pixels.ToArray())
    End Sub

    <Fact>
    Public Sub AWiggleViewStartingPastSampleZeroDrawsEachSampleInItsOwnColumn()
        ' Two flat traces of 8 samples, the view's samples 2 to 5 (lblStart 2, lblEnd 6), one trace
        ' of amplitude 2 on screen: the trace lies on its centre row 3 (rows of 4 columns, from
        ' 1), so its four samples fill entries 8 to 11 of Bytes02.
        Dim file = WorkingFile(8, {New Single() {0}, New Single() {0}})
        App.Globals.WiggleAmplitude = 2
        App.Globals.WiggleTraceSpacing = 5
        App.Globals.WiggleFillMode = 0
        App.Globals.WiggleFillThreshold = 0
        Using f As New PelmeLin.MainForm()
            Dim fields = {"_gridMargin", "_sampleCount", "_sampleCount3", "_amplitudeScale"}
            Dim values As Object() = {CShort(1), 8L, 2L, 1000.0F}
            For i = 0 To 3
                SetField(f, fields(i), values(i))
            Next
            f.lblTempF.Text = file
            f.lblStart.Text = "2"
            f.lblEnd.Text = "6"
            f.UppdateWiggle()
        End Using
        Dim drawn = Enumerable.Range(0, App.Globals.Bytes02.Length).Where(Function(i) App.Globals.Bytes02(i) = 128).ToArray()
        Assert.Equal({8, 9, 10, 11}, drawn)
    End Sub

    <Fact>
    Public Sub AStoredTextFontThatIsTheFirstInTheFontListIsKept()
        ' A text row whose font name (column 19) is the first entry of the main window's font
        ' list, index 0; the default font name is the second entry.
        Dim fonts = {"DejaVu Sans", StringTable.DecodeString(3078)}
        App.Globals.Grid = New String(0, 19) {}
        App.Globals.Grid(0, 4) = "0"
        App.Globals.Grid(0, 5) = "0"
        App.Globals.Grid(0, 6) = "12"
        App.Globals.Grid(0, 19) = fonts(0)
        RunWithFonts(fonts, "ApplyFontFromList")
        Assert.Equal(fonts(0), App.Globals.Grid(0, 19))
        Assert.Equal("0", App.Globals.Grid(0, 4))
    End Sub

    <Fact>
    Public Sub AStoredInvertedTextFontIndexPastTheFontListTakesTheDefaultFont()
        ' A text row whose font index (column 4) is 2, one past the last of the two fonts in the
        ' main window's list: the default entry, index 1, is taken.
        Dim fonts = {"DejaVu Sans", "DejaVu Serif"}
        App.Globals.Grid = New String(0, 6) {}
        Dim row = {"4", "10", "200", "30", "2", "0", "12"}
        For i = 0 To 6
            App.Globals.Grid(0, i) = row(i)
        Next
        RunWithFonts(fonts, "LoadInvertedColorAndFont")
        Assert.Equal(fonts(1), App.DrawState.Step_TextFontName.Name)
        Assert.Equal("1", App.Globals.Grid(0, 4))
    End Sub

    ''' <summary>Runs a MainForm method on text row 0 of the grid with the given fonts in the main
    ''' window's font list, whose default entry is the second (index 1).</summary>
    Private Sub RunWithFonts(fonts As String(), method As String)
        Dim combo = My.Forms.MDIParent1.cboFont
        combo.Items.Clear()
        combo.Items.AddRange(fonts)
        App.DrawState.Step_Selected_Index = 0
        App.DrawState.ToolsCategory_Selected_Index = 1
        Try
            Using f As New PelmeLin.MainForm()
                Run(f, method)
            End Using
        Finally
            combo.Items.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub AStoredColourWithNoTransparencyIsOpaque()
        ' The selected row's colour (columns 1 to 3) with transparency 0 per cent.
        App.Globals.Grid = New String(0, 4) {}
        Dim row = {"4", "10", "200", "30", "0"}
        For i = 0 To 4
            App.Globals.Grid(0, i) = row(i)
        Next
        App.DrawState.SelectedRow = 0
        App.DrawState.varTranspProz = 0
        Using f As New PelmeLin.MainForm()
            Run(f, "ApplyStoredColor")
        End Using
        Assert.Equal(Color.FromArgb(255, 10, 200, 30).ToArgb(), App.DrawState.Color_Ruler.ToArgb())
    End Sub

    <Fact>
    Public Sub AStoredTextObjectIsDrawnOnTheView()
        ' A window of 4 traces by 4 samples on a 200 x 100 view: trace 1 lies at x 0 and sample 1
        ' at y 25.
        WorkingFile(4, {New Single() {0}, New Single() {0}})
        ' The font list the main window's Load fills.
        App.DrawState.fontsType = New Drawing.Text.InstalledFontCollection().Families.Select(Function(ff) ff.Name).ToArray()
        ' A text row as the view stores it: type 4, colour, font, style, size 20 at width 200,
        ' trace 1, sample 1, no border, id 0, font name, text.
        App.Globals.ColumnCount = 17
        App.Globals.Grid = New String(1, 17) {}
        Dim row = {"4", "10", "200", "30", "0", "0", "20", "1", "1", "0", "0", "0", "0", "0", "200", "0", StringTable.DecodeString(3078), "TEXT"}
        For i = 0 To 17
            App.Globals.Grid(0, i) = row(i)
        Next
        App.Globals.ReadStatus = 1
        App.Globals.IsInitialized = False
        Dim drawn As Integer
        Using f As New PelmeLin.MainForm()
            f.picWattefall.Size = New Size(200, 100)
            f.SaveGlobalToMe()
            f.lblStart.Text = "0"
            f.lblEnd.Text = "4"
            f.lblScansBscan.Text = "4"
            f.CreatBscan_Array()
            ' The objects view, as the Objects button marks it.
            f.lblDrawing.Text = StringTable.DecodeString(9950)
            Using view As New Bitmap(200, 100), g = Graphics.FromImage(view)
                Run(f, "PaintWaterfall", f.picWattefall, New PaintEventArgs(g, New Rectangle(0, 0, 200, 100)))
                For x = 0 To 199
                    For y = 0 To 99
                        If view.GetPixel(x, y).ToArgb() = Color.FromArgb(10, 200, 30).ToArgb() Then drawn += 1
                    Next
                Next
            End Using
        End Using
        Assert.True(drawn > 0)
    End Sub

    <Fact>
    Public Sub TransparencyFiftyGoesIntoTheSelectedObjectsRow()
        ' A filled rectangle (type 11, transparency 0 in field 4), the one row of the scan's
        ' objects file, selected in None mode as a press on it selects it.
        Dim sep = StringTable.DecodeString(6080)
        Dim row = {"11", "255", "0", "0", "0", "1", "1", "1", "3", "3", "0"}
        App.Globals.FileName = Path.Combine(_folder, "objects")
        File.WriteAllText(App.Globals.FileName, String.Join(sep, row) & sep & StringTable.DecodeString(22142) & vbCrLf)
        App.Globals.ColumnCount = 10
        App.Globals.Grid = New String(1, 10) {}
        For i = 0 To 10
            App.Globals.Grid(0, i) = row(i)
        Next
        App.Globals.ReadStatus = 1
        App.DrawState.DrawMode = 7
        App.Globals.TabStop = 0
        App.Globals.IsPrinting = True
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            ShowActive(main, scan)
            main.Transparency50MenuItem.PerformClick()
            scan.Close()
        End Using
        Dim saved = File.ReadAllLines(App.Globals.FileName).Single().Split({sep}, StringSplitOptions.None)
        Assert.Equal("50", saved(4))
    End Sub

    <Fact>
    Public Sub NormGPS_ProjectsTheTrackToUtmAndLatLonPrintHandsItOn()
        ' 120 traces on the meridian 3 E (central meridian of UTM zone 31): trace 100 lies at 1 N,
        ' the others on the equator. More traces than the progress bar's default maximum of 100.
        Dim traces = Enumerable.Range(0, 120).Select(Function(i) New Single() {0, 0, If(i = 100, 1.0F, 0.0F), 3.0F, 50.0F}).ToArray()
        Dim file = WorkingFile(2, traces)
        App.AppSettings3.DataIndexValue = 4326
        App.AppSettings3.SampleCount = 3031
        App.AppSettings3.Channel = 0
        App.AppSettings3.IsReady = True
        App.AppSettings3.IsRecording = True
        App.RuntimeState.SampleOffsets = New Long(120) {}
        Using f As New PelmeLin.MainForm()
            f.lblTempF.Text = file
            f.NormGPS()
            f.LatLonPrint()
        End Using
        Assert.Equal(1.0F, App.AppSettings3.ChannelA(100))
        Assert.Equal(3.0F, App.AppSettings3.ChannelB(100))
        ' Northing of 1 N on the central meridian: the meridian arc 110574.39 m times 0.9996,
        ' truncated (Channel 0).
        Assert.Equal(110530.0F, App.AppSettings3.ChannelC(100))
        Assert.Equal(500000.0F, App.AppSettings3.ChannelD(100))
    End Sub

    <Fact>
    Public Sub AReportFormatConversionStoppedByTheStopButtonIsNotTakenAsLoaded()
        ' Format 15991 (ReportFormatInput), three traces of zeros.
        ' The main window's Stop button is clicked while the conversion runs (its click waits in the
        ' message queue for the conversion's first DoEvents).
        ReportFormatInput(New Byte(3 * 8 * 2 - 1) {})
        App.Globals.StopRequested = False
        App.Globals.LoadSucceeded = False
        Using queue As New Control()
            queue.CreateControl()
            queue.BeginInvoke(New MethodInvoker(AddressOf My.Forms.MDIParent1.tbStop.PerformClick))
            App.ReportDataLoader.LoadReportData()
        End Using
        App.Globals.StopRequested = False
        Assert.False(App.Globals.LoadSucceeded)
    End Sub

    <Fact>
    Public Sub NormGPSAndTheGpsPositionsGiveTheSwedishGridCoordinatesOfTheTrack()
        ' Datum 4121 with grid 3021 (RT90 2.5 gon V), which the view converts itself: trace 1 of
        ' three at 59.3 N 18.0 E lies at northing 6577515.1 and easting 1625036.4, to within a
        ' metre, through both conversions (NormGPS, and the positions the GPS settings update).
        Dim traces = Enumerable.Range(0, 3).Select(Function(i) New Single() {0, 0, If(i = 1, 59.3F, 0.0F), If(i = 1, 18.0F, 0.0F), 20.0F}).ToArray()
        Dim file = WorkingFile(2, traces)
        App.AppSettings3.DataIndexValue = 4121
        App.AppSettings3.SampleCount = 3021
        App.AppSettings3.Channel = 0
        App.RuntimeState.SampleOffsets = New Long(3) {}
        For Each conversion In {"NormGPS", "UppdateGPS_positions"}
            App.AppSettings3.IsReady = True
            App.AppSettings3.IsRecording = True
            Using f As New PelmeLin.MainForm()
                f.lblTempF.Text = file
                f.lblUSEGPS.Text = "1"
                SetField(f, "_sampleCount", 2L)
                CallByName(f, conversion, CallType.Method)
                f.LatLonPrint()
            End Using
            Assert.InRange(App.AppSettings3.ChannelC(1), 6577514.1F, 6577516.1F)
            Assert.InRange(App.AppSettings3.ChannelD(1), 1625035.4F, 1625037.4F)
        Next
    End Sub

    <Fact>
    Public Sub GpsApplyShowsAMarkerDistanceThatIsNoNumberAndTakes2ForAnEmptyOne()
        ' Ten traces 10 m apart northward along 3 E, geodesic distances (the second mode). A marker
        ' distance of "5 m" is no number: the Apply stops and shows the error, and no marker
        ' distance reaches the view. An empty one falls back to 2.
        Dim d = 10 / 111195.08
        Dim file = WorkingFile(2, Enumerable.Range(0, 10).Select(Function(i) New Single() {0, 0, CSng(0.001 + i * d), 3.0F, 0}).ToArray())
        App.Globals.Flag07 = True
        App.AppSettings3.DataIndexValue = 4326
        App.AppSettings3.SampleCount = 32631
        For Each markers In {"5 m", ""}
            Dim boxes As New MessageBoxCloser()
            Using scan As New PelmeLin.MainForm()
                Dim labels = {scan.lblTempF, scan.lblAmScans, scan.lblSampl, scan.lblScMet, scan.lblRange, scan.lblScansBscan, scan.lblNgr, scan.lblRange_start, scan.lblRange_end}
                Dim texts = {file, "10", "2", "1", "100", "10", "1", "0", "100"}
                For i = 0 To 8
                    labels(i).Text = texts(i)
                Next
                App.Globals.ActiveScanForm = scan
                Using gps As New GPSPos()
                    gps.cmbDMode.Items.AddRange(New Object() {"27276", "27306"})
                    gps.cmbDMode.Text = "27306"
                    gps.lblMinV.Text = "1"
                    gps.optGPS.Checked = True
                    gps.txtMarkersD.Text = markers
                    Run(gps, "RecalculateGpsDistances")
                End Using
                Assert.Equal(If(markers = "", "2", "0"), scan.lblGPSDist.Text)
            End Using
            Assert.Equal(If(markers = "", 0, 1), boxes.Texts.Count)
        Next
        App.Globals.ActiveScanForm = Nothing
    End Sub

    <Fact>
    Public Sub ShowStepGPS_MarksTheTracesSpacedByTheStepAlongTheTrack()
        ' Ten traces 1 m apart northward along the meridian 10 E (1 degree is 111195.08 m on the
        ' toolkit's sphere), with a step of 1.5 m: trace 1 is the first mark, then every trace
        ' 2 m past the last mark.
        App.Globals.TotalTraceCount = 10
        App.AppSettings3.Offset1 = 1.5
        App.AppSettings3.GridXValues = New Double(10) {}
        App.AppSettings3.GridYValues = New Double(10) {}
        App.AppSettings3.TimeValues = New Double(10) {}
        App.SignalBuffers.SegmentStarts = New Long(10) {}
        Dim marks As Short()
        Using f As New PelmeLin.MainForm()
            SetField(f, "_latitudes", Enumerable.Range(0, 11).Select(Function(i) 50.0 + i / 111195.08).ToArray())
            SetField(f, "_longitudes", Enumerable.Repeat(10.0, 11).ToArray())
            SetField(f, "_elevations", New Double(10) {})
            f.ShowStepGPS()
            marks = CType(GetType(PelmeLin.MainForm).GetField("_channelBuffer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Short())
        End Using
        Assert.Equal({1, 3, 5, 7, 9}, Enumerable.Range(0, 11).Where(Function(i) marks(i) = 1).ToArray())
        Assert.Equal(50.0 + 9 / 111195.08, App.AppSettings3.GridXValues(9))
    End Sub

    <Fact>
    Public Sub FindMin_stepDist_SumsTheGapsBetweenConsecutiveTraces()
        ' Eight traces 0.6 m apart diagonally near 0 N 0 E (1 degree is 111195.08 m on the
        ' toolkit's sphere): from trace 1 the gaps reach the step of 2 m at trace 5, 2.4 m,
        ' shown as 3.
        Dim d = 0.6 / Math.Sqrt(2) / 111195.08
        WorkingFile(2, Enumerable.Range(0, 8).Select(Function(i) New Single() {0, 0, CSng(0.001 + i * d), CSng(0.001 + i * d), 0}).ToArray())
        Using f As New PelmeLin.MainForm()
            SetField(f, "_sampleCount", 2L)
            f.FindMin_stepDist()
            Assert.Equal("3", f.lblMinVal.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GetImageBscan_SavesTheBscanInTheChosenFileAndFormat()
        ' The file the save dialog returned (ImageSavePath) and its format (ImageExportFormat 2 = PNG).
        Dim png = Path.Combine(_folder, "bscan.png")
        App.Globals.ImageSavePath = png
        App.Globals.ImageExportFormat = 2
        Using f As New PelmeLin.MainForm()
            f.picBscan_Zoom.Size = New Size(40, 30)
            f.GetImageBscan()
        End Using
        App.Globals.LastOpenedChildForm.Close()
        Using saved = Image.FromFile(png)
            Assert.Equal(New Size(40, 30), saved.Size)
            Assert.Equal(Imaging.ImageFormat.Png, saved.RawFormat)
        End Using
    End Sub

    ''' <summary>
    ''' Points the KML export at track.kmz and at the template files shipped beside the program,
    ''' where the main window's start points AppSettings3.Comment: the program's folder joined to a
    ''' hidden string (49664). No layer, lock or gamma applies.
    ''' </summary>
    Private Function PrepareKmz() As String
        Dim kmz = Path.Combine(_folder, "track.kmz")
        App.AppSettings3.Comment = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, StringTable.DecodeString(49664))
        App.AppSettings3.Title = Path.Combine(_folder, "kml") & Path.DirectorySeparatorChar
        App.AppSettings2.OverrideText = kmz
        App.AppSettings3.IsReady = True
        App.AppSettings2.IsReady = True
        App.AppSettings2.IsActive = False
        App.AppSettings2.IsLocked = False
        App.RuntimeOptions.Gamma = 0
        Return kmz
    End Function

    Private Shared Function ReadKml(kmz As String) As String
        Using zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(kmz)
            Dim entry = zip.GetEntry(App.LocRM.GetString("tcKmlf"))
            Assert.NotNull(entry)
            Using reader As New StreamReader(zip.GetInputStream(entry))
                Return reader.ReadToEnd()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub GoogleEarth_WritesTheTrackIntoAKmz()
        Dim kmz = PrepareKmz()
        App.Globals.Long23 = 1
        App.AppSettings2.Prices = {0, 0, 18.5, 18.625}
        App.AppSettings2.Weights = {0, 0, 59.25, 59.5}
        App.AppSettings2.Ratios = {0, 0, 10, 11}
        Using f As New PelmeLin.MainForm()
            f.lblSoftR.Text = "5"
            f.GoogleEarth()
        End Using
        Dim kml = ReadKml(kmz)
        ' Each point is written as longitude, latitude, altitude.
        Assert.Contains("18.5,59.25,10" & vbCrLf & "18.625,59.5,11", kml)
        Assert.False(Directory.Exists(App.AppSettings3.Title))
    End Sub

    <Fact>
    Public Sub GoogleEarth_WritesTheNewerTrackWithDecimalPointsUnderACommaCulture()
        ' Revision 6 takes the newer branch: positions in degrees and minutes (4807.5 is 48.125)
        ' become longitude, latitude, altitude, with decimal points whatever the culture.
        Dim kmz = PrepareKmz()
        App.AppSettings2.Prices = {0, 0, 0, 0}
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Using f As New PelmeLin.MainForm()
                f.lblSoftR.Text = "6"
                ' Order (_sampleBufferA, rising), latitude, longitude and altitude of each point.
                Dim values = {New Double() {0, 0, 1, 2}, New Double() {0, 0, 4807.5, 4815}, New Double() {0, 0, 1130, 1145}, New Double() {0, 0, 10.5, 11.25}}
                Dim fields = {"_sampleBufferA", "_sampleBufferB", "_sampleBufferC", "_filterCoefficients"}
                For i = 0 To 3
                    SetField(f, fields(i), values(i))
                Next
                f.GoogleEarth()
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Dim kml = ReadKml(kmz)
        Assert.Contains("11.5,48.125,10.5" & vbCrLf & "11.75,48.25,11.25", kml)
    End Sub

    <Fact>
    Public Sub GoogleEarthRepOldFormat_WritesEachColourComponentAsTwoHexDigits()
        ' With Flag38 the placemark colour is the settings' red 5, green 200 and blue 10, written
        ' as alpha 7D, then blue, green, red: 7D0AC805.
        Dim comment = Path.Combine(_folder, "kml-")
        For Each id In {22325, 55616}
            File.WriteAllText(comment & StringTable.LoadResString(id), "")
        Next
        App.AppSettings3.Comment = comment
        App.AppSettings3.Title = Path.Combine(_folder, "kml") & Path.DirectorySeparatorChar
        App.AppSettings2.OverrideText = Path.Combine(_folder, "track.kmz")
        App.AppSettings3.IsReady = True
        App.AppSettings2.IsReady = True
        App.RuntimeOptions.Gamma = 0
        App.Globals.Short94 = 0
        App.Globals.Flag38 = True
        App.Globals.Factor25 = 20
        App.Globals.Factor26 = 10
        App.AppSettings2.RetryCount = 5
        App.AppSettings2.TimeoutSeconds = 200
        App.AppSettings2.MaxItems = 10
        App.AppSettings2.Prices = {0, 0, 18.5, 0}
        App.AppSettings2.Weights = {0, 0, 59.25, 0}
        App.Globals.Factors07 = {0, 0, 5, 0}
        Using f As New PelmeLin.MainForm()
            f.GoogleEarthRepOldFormat()
        End Using
        Dim kml = File.ReadAllText(comment & StringTable.LoadResString(5114))
        Assert.Contains("<color>7D0AC805" & StringTable.LoadResString(21119), kml)
    End Sub

    <Fact>
    Public Sub DoFastFFT_TransformsASingleTraceFromItsFirstSample()
        ' One trace of 8 samples, cosines of amplitude 1, 0.5 and 0.25 at bins 1, 2 and 3: the
        ' 8-point spectrum (twice each bin's magnitude over 8) gives them back, and 0 at bin 0.
        Dim file = WorkingFile(8, {New Single() {1.75, 0.5303301, -0.5, -0.5303301, -0.75, -0.5303301, -0.5, 0.5303301}})
        App.Globals.AmplitudeMax = 1000
        App.SignalBuffers.StartSample = 1
        App.SignalBuffers.EndSample = 1
        App.SignalBuffers.IsNormalized = False
        App.SignalBuffers.ScaleShift = 0
        App.SignalBuffers.PeakIndex = 0
        Using f As New PelmeLin.MainForm()
            f.lblTempF.Text = file
            f.lblSampl.Text = "8"
            ' The view's sample window, 0 to 8, as the labels lblStart and lblEnd set it.
            SetField(f, "MaxIndex", 8)
            f.DoFastFFT()
        End Using
        Assert.Equal({0.0, 1.0, 0.5, 0.25}, App.SignalBuffers.DecibelValues.Take(4).Select(Function(v) Math.Round(CDbl(v), 4)).ToArray())
    End Sub

    <Fact>
    Public Sub VelocityPaneSpeedIsThatOfTheFilesDielectric()
        ' The file's dielectric 9 gives 0.3 m/ns / 3 = 0.1 m/ns when the pane's speed group opens.
        App.Globals.Factor08 = 9
        Using main As New PelmeLin.MDIParent1()
            Dim velocity As Object = main.Controls.Find("Velocity", True)(0)
            velocity.ActiveGroup = velocity.Groups(2)
            Assert.Equal(0.1, CDbl(main.Controls.Find("txtSpeed", True)(0).Text), 6)
        End Using
    End Sub

End Class

''' <summary>
''' The GPS toolkit's utilities under the ProgId that the program's CreateObject asks for (a hidden
''' string, so its id's digits), as the toolkit's installer would register them; CreateObject under
''' Mono finds a type by its ProgId among the assemblies beside the program.
''' </summary>
<Runtime.InteropServices.ProgId("15089")>
Public Class GpsUtilitiesUnderTheProgramsProgId
    Inherits GpsToolkit.GpsUtilities
End Class
