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

End Class
