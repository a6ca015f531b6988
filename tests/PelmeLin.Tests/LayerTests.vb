Imports System.IO

''' <summary>
''' The data view's layers and time crop, through MDIParent1's and MainForm's own code on a working
''' file the test writes (per trace SampleCount Singles plus latitude, longitude, elevation and a spare).
''' </summary>
Public Class LayerTests
    Inherits FolderTest

    <Fact>
    Public Sub ALayerDrawnWithTheMouseInTheChosenModeKeepsItsPickPerTrace()
        ' 3 traces of 4 samples; trace 1 holds 7 at sample 2.
        Dim file = WorkingFile(4, {New Single() {0, 0, 0, 0}, New Single() {0, 0, 7, 0}, New Single() {0, 0, 0, 0}})
        App.RuntimeOptions.Dirty = False
        App.RuntimeOptions.Priority = 0
        Using main As New PelmeLin.MDIParent1()
            ' Both windows' Load stop at hidden strings; the mode list's three items are the ids
            ' the main window's start lists.
            Dim scan = ChildScan(main)
            main.cmbLayerMode.Items.AddRange({"47391", "47406", "47421"})
            scan.lblTempF.Text = file
            scan.lblSampl.Text = "4"
            scan.lblAmScans.Text = "3"
            scan.lblStart.Text = "0"
            scan.lblEnd.Text = "4"
            scan.lblScansBscan.Text = "3"
            ShowActive(main, scan)
            scan.CreatBscan_Array()
            scan.ResizeMe()

            main.tsLayers.PerformClick()
            main.cmbLayerMode.SelectedIndex = 1
            main.btnAddLayer.PerformClick()
            ' A drag over trace 1, half way down the view: sample 2.
            Dim view = scan.picWattefall
            Dim x = CInt(view.Width * 2.5 / 3)
            GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(view, {New MouseEventArgs(MouseButtons.Left, 0, x, view.Height \ 2, 0)})

            Assert.Equal(2.0, App.RuntimeOptions.Matrix(App.RuntimeOptions.Height, 1))
            Assert.Equal(7L, App.RuntimeOptions.Grid(App.RuntimeOptions.Height, 1))
            scan.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ShiftToLayerKeepsEachTraceTrailerWhenTheSampleCountIsRoundedUp()
        ' 3 traces of 6 samples, each followed by its latitude, longitude and elevation; no start
        ' sample is set (-100) and no samples are cut, so the count is rounded up to 8. The run
        ' hands the new file back in WorkFilePath, as in a macro.
        Dim file = WorkingFile(6, Enumerable.Range(0, 3).Select(Function(k) New Single() {1, 2, 3, 4, 5, 6, 10 + k, 20 + k, 30 + k}).ToArray())
        App.RuntimeOptions.Retries = 0
        App.RuntimeOptions.Buffer = New Short() {-100, -100, -100, -100}
        ResetRunFlags()
        App.RunFlags.IsInteractive = True
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = file
            scan.lblSampl.Text = "6"
            ShowActive(main, scan)
            Run(main, "ExportWaveformFile", main, EventArgs.Empty)
        End Using
        ResetRunFlags()

        Assert.Equal(8L, App.Globals.SampleCount)
        Dim traces = ReadTraces(App.Globals.WorkFilePath, 8)
        Assert.Equal(New Single() {1, 2, 3, 4, 5, 6, 0, 0, 10, 20, 30, 0}, traces(0))
        Assert.Equal(New Single() {11, 21, 31, 0}, traces(1).Skip(8).ToArray())
        ' Every record is shifted, the last included.
        Assert.Equal(3, traces.Length)
        Assert.Equal(New Single() {1, 2, 3, 4, 5, 6, 0, 0, 12, 22, 32, 0}, traces(2))
    End Sub

    <Fact>
    Public Sub RaiseLayerPadsTheRoundedUpSamplesWithZeros()
        ' 3 traces of 6 samples, each followed by its latitude, longitude and elevation, the
        ' layer picked at sample 0 and no samples cut: the count is rounded up to 8, and the two
        ' samples past the source's end are 0, not its trailer.
        Dim file = WorkingFile(6, Enumerable.Range(0, 3).Select(Function(k) New Single() {1, 2, 3, 4, 5, 6, 10 + k, 20 + k, 30 + k}).ToArray())
        ReDim App.RuntimeOptions.Matrix(99, 3)
        ClickRaiseLayer(file, Sub(scan)
                                  Assert.NotEqual(file, scan.lblTempF.Text)
                                  Dim traces = ReadTraces(scan.lblTempF.Text, 8)
                                  Assert.Equal(New Single() {1, 2, 3, 4, 5, 6, 0, 0, 10, 20, 30, 0}, traces(0))
                                  ' Every record is copied, the last included.
                                  Assert.Equal(3, traces.Length)
                                  Assert.Equal(New Single() {1, 2, 3, 4, 5, 6, 0, 0, 12, 22, 32, 0}, traces(2))
                              End Sub)
    End Sub

    <Fact>
    Public Sub RaiseLayerOfAMissingWorkingFileLeavesTheProfileAsItWas()
        ' The working file is gone: the rebuild stops, and the file, sample count, trace count
        ' and layer picks stay.
        Dim file = Path.Combine(_folder, "gone.tmp")
        App.Globals.TotalTraceCount = 3
        ReDim App.RuntimeOptions.Matrix(99, 3)
        App.RuntimeOptions.Matrix(0, 1) = 2
        ClickRaiseLayer(file, Sub(scan)
                                  Assert.Equal(file, scan.lblTempF.Text)
                                  Assert.Equal("6", scan.lblSampl.Text)
                                  Assert.Equal(3, App.Globals.TotalTraceCount)
                                  Assert.Equal(2.0, App.RuntimeOptions.Matrix(0, 1))
                              End Sub)
    End Sub

    ''' <summary>
    ''' Clicks Raise Layer on a scan of 6 samples on the given working file, with one layer (its
    ''' picks in RuntimeOptions.Matrix) and no samples cut, then checks the scan.
    ''' </summary>
    Private Sub ClickRaiseLayer(file As String, check As Action(Of PelmeLin.MainForm))
        App.RuntimeOptions.Retries = 0
        App.RuntimeOptions.Offset = 1
        App.RuntimeOptions.Closed = False
        App.RuntimeOptions.Height = 0
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = file
            scan.lblSampl.Text = "6"
            ShowActive(main, scan)
            main.btnRaiseLayer.PerformClick()

            check(scan)
            scan.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TimeCropKeepsTheSamplesAboveTheEnteredTime()
        ' 2 traces of 8 samples over 40 ns: a crop at 20 ns keeps samples 0 to 3 and the trailer.
        ' No resampling has run since the start (it sets SampleCount).
        App.Globals.SampleCount = 0
        Dim file = WorkingFile(8, {New Single() {1, 2, 3, 4, 5, 6, 7, 8, 50, 60, 70}, New Single() {9, 10, 11, 12, 13, 14, 15, 16, 51, 61, 71}})
        App.Globals.TimeRangeNs = 40
        Using scan As New PelmeLin.MainForm()
            scan.lblTempF.Text = file
            scan.lblSampl.Text = "8"
            ' What an open puts in the labels that the view's refresh after the crop reads.
            For Each label In {scan.lblTsize, scan.lblTempSize}
                label.Text = CStr(New FileInfo(file).Length)
            Next
            scan.lblBits.Text = "32"
            scan.lblmin_y.Text = "0"
            scan.lblRange.Text = "40"
            scan.lblAmScans.Text = "2"
            scan.PFrLabel.Text = "1"
            scan.lblDconst.Text = "9"
            scan.GstLabel.Text = "0"
            scan.lblMaxAltitValue.Text = "0"
            scan.lblStart_samp.Text = "0"
            scan.lblEnd_Samp.Text = "8"
            scan.lblRange_start.Text = "0"
            scan.lblRange_end.Text = "40"
            App.Globals.ActiveScanForm = scan
            Using crop As New PelmeLin.dlgGorCrop()
                crop.Show()
                crop.txtTEnd.Text = "20"
                crop.OK_Button.PerformClick()
            End Using
            Assert.Equal(4L, App.Globals.SampleCount)
            Assert.Equal(New Single() {1, 2, 3, 4, 50, 60, 70, 0}, ReadTraces(scan.lblTempF.Text, 4)(0))
        End Using
    End Sub

End Class
