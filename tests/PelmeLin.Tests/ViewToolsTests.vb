Imports System.IO

''' <summary>
''' The data view's tools: the objects file of the opened scan, and migration from the main
''' window's Processing menu.
''' </summary>
Public Class ViewToolsTests
    Inherits FolderTest

    <Fact>
    Public Sub AnObjectOnANewlyOpenedScanIsWrittenToItsObjectsFileAndReadBack()
        ' An earlier scan's objects are still counted; the scan opened now (not the program's own
        ' format) brings none.
        App.AppState.IsLoaded = False
        App.Globals.ReadStatus = 2
        App.Globals.ColumnCount = 0
        App.Globals.FileName = Nothing
        App.Globals.HeaderLabels = Enumerable.Range(0, 18).Select(Function(i) "7" & i).ToArray()
        Using f As New PelmeLin.MainForm()
            ' MainForm's Load stops at New CultureInfo(hidden string) under Mono; the objects file
            ' is named before it.
            Dim load = GetType(PelmeLin.MainForm).GetMethod("InitializeView", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Assert.ThrowsAny(Of Exception)(Sub() load.Invoke(f, {f, EventArgs.Empty}))
            ' A text object, stored as the view stores it when its text is entered (without the
            ' live preview that places it on the view).
            RemoveHandler f.txtStringD.TextChanged, CType([Delegate].CreateDelegate(GetType(EventHandler), f, "HandleStringTextChanged"), EventHandler)
            f.txtStringD.Text = "label"
            f.SaveLastText()
        End Using
        Dim objects = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & App.StringTable.DecodeString(22125)
        Try
            Assert.Equal(objects, App.Globals.FileName)
            Assert.Equal(1, App.Globals.ReadStatus)
            Assert.Equal(1, File.ReadAllLines(objects).Length)
            Assert.StartsWith("70", App.Globals.Grid(0, 0))
        Finally
            File.Delete(objects)
        End Try
    End Sub

    <Fact>
    Public Sub DraggingAPolylineMovesItsPointsAndKeepsTheRowsEnd()
        ' A polyline of 3 points (field 6) with id 5 (field 10) stores 2 pairs from field 11, then
        ' the row's end mark. On a 100 x 100 view of 100 traces by 100 samples a pixel is a trace
        ' and a sample, so a drag from (40, 40) to (50, 45) moves each pair by 10 and 5.
        Dim row = {"2", "0", "0", "0", "0", "1", "3", "0", "0", "0", "5", "20", "30", "60", "70", StringTable.DecodeString(22142)}
        App.Globals.ColumnCount = 15
        App.Globals.FieldNames = CType(row.Clone(), String())
        App.Globals.ColumnValues = CType(row.Clone(), String())
        App.Globals.FontSize = 5
        App.Globals.PageIndex = 2
        App.Globals.Long15 = 100
        App.Globals.IsOpeningFiles = False
        App.RuntimeOptions.Dirty = False
        App.DrawState.DrawMode = 7
        App.DrawState.StartX = 40
        App.DrawState.StartY = 40
        App.DrawState.IsDrawingMode = True
        App.DrawState.MouseIsDown = True
        Try
            Using f As New PelmeLin.MainForm()
                f.picWattefall.Size = New Size(100, 100)
                Dim fields = {"PixelScale", "_windowSize", "_sampleCount3", "MaxIndex"}
                Dim values As Object() = {CShort(100), 100L, 100L, 100}
                For i = 0 To 3
                    SetField(f, fields(i), values(i))
                Next
                Run(f, "OnWaterfallMouse", f.picWattefall, New MouseEventArgs(MouseButtons.Left, 1, 50, 45, 0))
            End Using
        Finally
            App.DrawState.IsDrawingMode = False
            App.DrawState.MouseIsDown = False
        End Try
        Assert.Equal({"30", "35", "70", "75", StringTable.DecodeString(22142)}, App.Globals.FieldNames.Skip(11).ToArray())
    End Sub

    ''' <summary>
    ''' Clicks OK on the migration dialog once it has been shown for a while (it is opened
    ''' modally); closes it if OK was refused and the dialog is still open with OK enabled.
    ''' </summary>
    Private Shared Sub PressOk(ticks As Integer())
        For Each dialog In Application.OpenForms.OfType(Of PelmeLin.Migration)().Where(Function(d) d.Visible AndAlso d.OK_Button.Enabled).ToList()
            ticks(0) += 1
            If ticks(0) = 3 Then
                dialog.BeginInvoke(New MethodInvoker(Sub()
                                                          ' Sample mode takes a start of 1 or more; the dialog offers 0.
                                                          dialog.txtStart.Text = "1"
                                                          dialog.OK_Button.PerformClick()
                                                      End Sub))
            ElseIf ticks(0) = 15 Then
                dialog.BeginInvoke(New MethodInvoker(AddressOf dialog.Close))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The marker manager of a scan with a system marker on trace 2 and a user marker on trace 7,
    ''' then a user marker added on trace 5 (AddMarker, as the view's menu does): its list holds all
    ''' three in trace order, each with its type.
    ''' </summary>
    <Fact>
    Public Sub AMarkerAddedAfterTheManagerReadTheScanJoinsItsList()
        Dim working = MarkedWorkingFile()
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = working
            ShowActive(main, scan)
            App.Globals.ActiveScanForm = scan
            Using tools As New PelmeLin.MarkersTools()
                tools.ReadMarkers()
                App.PlotSettings.ElapsedTicks = 5
                App.PlotSettings.ZoomFactor = -1000
                tools.AddMarker()
            End Using
            scan.Close()
        End Using

        Assert.Equal({2L, 5L, 7L}, App.PlotSettings.TickMarks)
        Assert.Equal({0L, 1L, 1L}, App.PlotSettings.LabelTicks)
    End Sub

    <Fact>
    Public Sub HoveringAwayFromAPolylineDoesNotSelectIt()
        ' A black polyline (type 2) of 6 points, id 3, stored as the view stores it: the point
        ' count plus one in field 6 and the points as trace, sample pairs from field 11, on a view of
        ' 200 traces by 100 samples, 200 x 100 pixels (one trace and one sample per pixel).
        Dim row = {"2", "0", "0", "0", "0", "2", "7", StringTable.DecodeString(12172), StringTable.DecodeString(12172), StringTable.DecodeString(12172), "3",
                   "100", "50", "110", "55", "120", "60", "130", "65", "140", "70", "150", "75", StringTable.DecodeString(22142)}
        App.Globals.ColumnCount = 23
        App.Globals.Grid = New String(0, 23) {}
        For i = 0 To 23
            App.Globals.Grid(0, i) = row(i)
        Next
        App.Globals.ReadStatus = 1
        App.DrawState.DrawMode = 7
        App.DrawState.IsDrawingMode = True
        App.DrawState.MouseIsDown = True
        Dim hits As New List(Of Integer)
        Try
            Using f As New PelmeLin.MainForm()
                f.picWattefall.Size = New Size(200, 100)
                Dim fields = {"PixelScale", "_windowSize", "_sampleCount3", "MinIndex", "MaxIndex"}
                Dim values As Object() = {CShort(200), 200L, 200L, 0, 100}
                For i = 0 To 4
                    SetField(f, fields(i), values(i))
                Next
                ' The pointer on the first point (trace 100, sample 50), then near the top left
                ' corner, far from every point.
                For Each p In {New Point(101, 50), New Point(10, 10)}
                    Run(f, "OnWaterfallMouse", f.picWattefall, New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0))
                    hits.Add(App.Globals.FontSize)
                Next
            End Using
        Finally
            App.DrawState.IsDrawingMode = False
            App.DrawState.MouseIsDown = False
        End Try
        Assert.Equal({3, -1}, hits)
    End Sub

    <Fact>
    Public Sub MigrationFromTheProcessingMenuGivesAMigratedScanThatIsNotAllZero()
        ' 30 traces of 64 samples over 50 ns, a flat reflector at sample 30 (the first samples,
        ' which the migration copies as they are, stay 0).
        Dim trace(63) As Single
        trace(30) = 1000
        Dim working = WorkingFile(64, Enumerable.Repeat(trace, 30).ToArray())
        App.RunFlags.IsInteractive = False
        App.RunFlags.IsCancelled = False
        App.RunFlags.Macro_Params = False
        App.Globals.AmplitudeMax = 32768
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = working
            scan.lblSampl.Text = "64"
            scan.lblAmScans.Text = "30"
            scan.lblRange.Text = "50"
            scan.lblScMet.Text = "20"
            scan.lblDconst.Text = "9"
            ShowActive(main, scan)

            Dim ticks = {0}
            Using press As New Threading.Timer(Sub(s) PressOk(ticks), Nothing, 300, 300)
                main.MigrationToolStripMenuItem.PerformClick()
            End Using

            Assert.NotEqual(working, App.Globals.WorkFilePath)
            Dim migrated = ReadTraces(App.Globals.WorkFilePath, 64)
            Assert.Equal(30, migrated.Length)
            Assert.Contains(migrated, Function(t) t.Take(64).Any(Function(v) v <> 0))
            scan.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ATextIsNotStartedWithAnEmptyOrZeroFontSize()
        App.Globals.HeaderLabels = New String(17) {}
        Dim main = My.Forms.MDIParent1
        main.cboFont.Items.Clear()
        main.cboFont.SelectedIndex = main.cboFont.Items.Add("DejaVu Sans")
        Try
            Using f As New PelmeLin.MainForm()
                For Each size In {"", "0"}
                    main.txtFSize.Text = size
                    f.Updatetext()
                    Assert.False(f.tmrString.Enabled)
                Next
            End Using
        Finally
            main.cboFont.Items.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' The remove dialog of a scan with a system marker on trace 2 and a user marker on trace 7,
    ''' opened from the marker manager: the number typed (2, the user marker) or, with none typed, the
    ''' marker the manager shows (the system marker) is removed, and the main window's total falls by one
    ''' each time; a number that is not one removes none.
    ''' </summary>
    <Fact>
    Public Sub RemovingAMarkerTakesItOffTheTotalOnce()
        Dim working = MarkedWorkingFile()
        Dim boxes As New MessageBoxCloser()
        Dim totals As New List(Of String)
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = working
            ShowActive(main, scan)
            App.Globals.ActiveScanForm = scan
            My.Forms.MarkersTools.ReadMarkers()
            ' A number that is not one is refused, and nothing is removed.
            RemoveMarker("x", 7, 1)
            Assert.Equal({2L, 7L}, App.PlotSettings.TickMarks)
            totals.Add(RemoveMarker("2", 7, 1))
            Assert.Equal({2L}, App.PlotSettings.TickMarks)
            totals.Add(RemoveMarker("", 2, 0))
            Assert.All(ReadTraces(working, 8), Sub(t) Assert.Equal(0.0F, t(0)))
            My.Forms.MarkersTools = Nothing
            scan.Close()
        End Using

        Assert.Equal({"lng_Marker_manager 1", "lng_Marker_manager 0"}, totals)
    End Sub

    ''' <summary>
    ''' Presses Yes in a new remove dialog with the number typed, the manager having looked up the
    ''' marker on the trace given, of the type given (0 system, 1 user); gives back the main window's
    ''' marker total.
    ''' </summary>
    Private Shared Function RemoveMarker(number As String, trace As Long, type As Short) As String
        App.PlotSettings.ElapsedTicks = trace
        SetField(My.Forms.MarkersTools, "type_in_danger", type)
        Using remove As New PelmeLin.RemoveMarker()
            remove.Label4.Text = CStr(App.PlotSettings.TickMarks.Length)
            remove.txtSearch.Text = number
            Run(remove, "RemoveMarker_Load", Nothing, EventArgs.Empty)
            Run(remove, "OK_Button_Click", Nothing, EventArgs.Empty)
        End Using
        Return My.Forms.MDIParent1.MaxAmount.Text
    End Function

    ''' <summary>
    ''' A working file of 10 traces of 8 samples with a system marker on trace 2 and a user marker on
    ''' trace 7, with the plot's draw and start ticks at 1.
    ''' </summary>
    Private Function MarkedWorkingFile() As String
        App.Globals.AmplitudeMax = 1000
        Dim working = WorkingFile(8, Enumerable.Range(0, 10).Select(Function(k) New Single() {If(k = 2, 1000.0F, If(k = 7, -1000.0F, 0.0F))}).ToArray())
        App.PlotSettings.LastDrawTicks = 1
        App.PlotSettings.StartTicks = 1
        Return working
    End Function

End Class
