Imports System.IO
Imports System.Reflection

''' <summary>
''' The issue-16 outputs, each from its menu or button: the print of the active scan, the layer
''' report and the coordinate export.
''' </summary>
Public Class OutputTests
    Inherits FolderTest

    Public Sub New()
        App.Globals.Short48 = 0
        App.Globals.Int10 = 0
        App.TextSettings.ShowGrid = False
    End Sub

    Private Shared Sub WithoutLoad(form As Form, handler As String)
        Dim method = form.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic)
        RemoveHandler form.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), form, method), EventHandler)
    End Sub

    <Fact>
    Public Sub PrintShowsThePrintDialogWithTheCaptureOfTheActiveScan()
        ' A B-scan of one colour: every sample is -1000 at the amplitude scale 1000, palette index
        ' 0, which this palette (24-byte header, then R, G, B and a spare byte) makes pure blue.
        WorkingFile(32, Enumerable.Range(0, 40).Select(Function(t) Enumerable.Repeat(-1000.0F, 32).ToArray()).ToArray())
        App.Globals.Factor06 = 1000
        Dim palette = Path.Combine(_folder, "blue.pal")
        Using w As New BinaryWriter(File.Create(palette))
            w.Write(New Byte(23) {})
            For i = 0 To 255
                w.Write(New Byte() {CByte(i), 0, CByte(255 - i), 0})
            Next
        End Using
        App.Globals.Text86 = Nothing
        App.RuntimeOptions.Locked = True
        Dim capture As Bitmap = Nothing
        Using main As New PelmeLin.MDIParent1()
            Dim scan As New PelmeLin.MainForm()
            ' Behind the windows' Load (the installed folder; New CultureInfo(hidden string)),
            ' PrintB's among them: the dialog, once shown, takes the capture and closes.
            WithoutLoad(main, "HandleFormLoad")
            WithoutLoad(scan, "InitializeView")
            WithoutLoad(My.Forms.PrintB, "PrintB_Load")
            Dim shown As EventHandler = Sub()
                                            If App.Globals.Text86 IsNot Nothing Then capture = New Bitmap(App.Globals.Text86)
                                            My.Forms.PrintB.Close()
                                        End Sub
            AddHandler My.Forms.PrintB.Shown, shown
            main.IsMdiContainer = True
            scan.MdiParent = main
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

            Assert.True(App.Globals.Flag39)
            Assert.NotNull(capture)
            Assert.Equal(scan.SplitContainer1.Panel1.Size, capture.Size)
            Dim blue = Color.FromArgb(255, 0, 0, 255)
            Assert.Contains(blue, Enumerable.Range(0, capture.Width * capture.Height).Select(Function(i) capture.GetPixel(i Mod capture.Width, i \ capture.Width)))
            scan.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CoordinateCsvCarriesTheGridCoordinatesOfEachPoint()
        ' Point 1 at 1 N 3 E (WGS 84, grid 4326) into UTM zone 31 N (grid 32631): on the central
        ' meridian, easting 500000 and northing the meridian arc 110574.39 m times 0.9996,
        ' truncated (Channel 0).
        App.Globals.Int07 = 2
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
            GetType(GPSPos).GetField("_outputPath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, csv)
            f.CreateReport_csv()
        End Using
        Assert.Equal("1,1,3,5,110530,500000,", File.ReadAllLines(csv)(1))
    End Sub

End Class
