Imports System.IO

''' <summary>
''' The main window's jobs that run without a screen: the recent-files list kept in the INI file,
''' the undo / redo step through the active scan's history, saving in the own format, and the processing
''' it starts (migration).
''' </summary>
Public Class MDIParent1Tests
    Inherits FolderTest

    Public Sub New()
        App.Globals.IniFilePath = Path.Combine(_folder, "PelmeLin.ini")
        ClearRecentList()
    End Sub

    Private Shared Sub ClearRecentList()
        App.Globals.RecentFileCount = 0
        App.Globals.Strings01 = New String(3) {}
        App.Globals.Strings02 = New String(3) {}
        App.Globals.Shorts02 = New Short(3) {}
    End Sub

    Private Sub AddRecent(main As PelmeLin.MDIParent1, name As String)
        App.Globals.OpenedFilePath = Path.Combine(_folder, name)
        App.Globals.OpenedFileName = name
        main.AddToRecentFiles()
    End Sub

    <Fact>
    Public Sub RecentFilesAreListedOnceAndComeBackFromTheIni()
        Using main As New PelmeLin.MDIParent1()
            AddRecent(main, "a.gsf")
            AddRecent(main, "b.gsf")
            AddRecent(main, "a.gsf")
            Assert.Equal(2, App.Globals.RecentFileCount)
        End Using

        ClearRecentList()
        Using main As New PelmeLin.MDIParent1()
            main.ReadINI()
            Assert.Equal(2, App.Globals.RecentFileCount)
            Assert.Equal("a.gsf", main.mnuFile1.Text)
            Assert.Equal("b.gsf", main.mnuFile2.Text)
            Assert.Equal(Path.Combine(_folder, "b.gsf"), App.Globals.Strings02(1))
        End Using
    End Sub

    <Fact>
    Public Sub AFullRecentListDropsItsOldestEntry()
        Using main As New PelmeLin.MDIParent1()
            For Each name In {"a.gsf", "b.gsf", "c.gsf", "d.gsf", "e.gsf"}
                AddRecent(main, name)
            Next
            Assert.Equal({"b.gsf", "c.gsf", "d.gsf", "e.gsf"}, {main.mnuFile1.Text, main.mnuFile2.Text, main.mnuFile3.Text, main.mnuFile4.Text})
            Assert.Equal(Path.Combine(_folder, "e.gsf"), App.Globals.Strings02(3))
        End Using
    End Sub

    <Fact>
    Public Sub AFullRecentListComesBackFromTheIniAsLastSaved()
        Using main As New PelmeLin.MDIParent1()
            For Each name In {"a.gsf", "b.gsf", "c.gsf", "d.gsf", "e.gsf", "f.gsf"}
                AddRecent(main, name)
            Next
        End Using

        ClearRecentList()
        Using main As New PelmeLin.MDIParent1()
            main.ReadINI()
            Assert.Equal({"c.gsf", "d.gsf", "e.gsf", "f.gsf"}, {main.mnuFile1.Text, main.mnuFile2.Text, main.mnuFile3.Text, main.mnuFile4.Text})
            Assert.Equal(Path.Combine(_folder, "f.gsf"), App.Globals.Strings02(3))
        End Using
    End Sub

    <Fact>
    Public Sub UndoStepsBackThroughTheScanHistoryAndRedoForward()
        Using main As New PelmeLin.MDIParent1()
            ' The step begins behind both windows' Load (the main window's start reads the installed
            ' folder; MainForm's stops at New CultureInfo(hidden string) under Mono): the history it
            ' walks is the scan's own lists.
            Dim scan = ChildScan(main)
            For i As Integer = 0 To 1
                scan.lstPath.Items.Add(Path.Combine(_folder, "step" & i & ".tmp"))
                scan.lstSampl.Items.Add(256 * (i + 1))
                scan.ScaleMarkerList.Items.Add(1)
                scan.lstRange.Items.Add(50)
                scan.SpectraList.Items.Add(10 * (i + 1))
                scan.lstScansB.Items.Add(10 * (i + 1))
                scan.lstEnd.Items.Add(50)
            Next
            scan.UrLabel.Text = "1"
            ShowActive(main, scan)

            main.UndoButton.PerformClick()
            Assert.Equal("0", scan.UrLabel.Text)
            Assert.Equal(Path.Combine(_folder, "step0.tmp"), scan.lblTempF.Text)
            Assert.Equal(256L, App.Globals.SampleCount)

            main.RedoButton.PerformClick()
            Assert.Equal("1", scan.UrLabel.Text)
            Assert.Equal(Path.Combine(_folder, "step1.tmp"), scan.lblTempF.Text)
            Assert.Equal(512L, App.Globals.SampleCount)
            scan.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ReverseWritesTheTracesInReverseOrderAsANewHistoryStep()
        Dim working = Path.Combine(_folder, "work.tmp")
        Dim traces As Single() = {1, 2, 0, 0, 0, 0, 3, 4, 0, 0, 0, 0, 5, 6, 0, 0, 0, 0}
        Dim bytes(traces.Length * 4 - 1) As Byte
        Buffer.BlockCopy(traces, 0, bytes, 0, bytes.Length)
        File.WriteAllBytes(working, bytes)
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblSampl.Text = "2"
            scan.lblTempF.Text = working
            scan.lblTsize.Text = CStr(bytes.Length)
            scan.lblAmScans.Text = "3"
            ShowActive(main, scan)

            main.ReverseToolStripMenuItem.PerformClick()

            Assert.NotEqual(working, scan.lblTempF.Text)
            Dim result = File.ReadAllBytes(scan.lblTempF.Text)
            Dim reversed(result.Length \ 4 - 1) As Single
            Buffer.BlockCopy(result, 0, reversed, 0, result.Length)
            Assert.Equal(New Single() {5, 6, 0, 0, 0, 0, 3, 4, 0, 0, 0, 0, 1, 2, 0, 0, 0, 0}, reversed)
            scan.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SaveInOwnFormatWritesEveryTraceOrStopsOnAMissingWorkingFile()
        ' 3 traces of 8 samples (32-bit, full scale 32767, so each sample is written as it is): a
        ' whole working file is saved, its last trace included; one that is gone stops the save
        ' with its error, no file is left at the target, and none is made in the working file's place.
        App.Globals.SampleBitDepth = 32
        App.Globals.AmplitudeMax = 32767
        App.Globals.Flag41 = False
        App.AppSettings3.IsReady = False
        For Each gone In {False, True}
            Dim working = WorkingFile(8, Enumerable.Range(0, 3).Select(Function(t) Enumerable.Range(1, 8).Select(Function(s) CSng(100 * t + s)).ToArray()).ToArray())
            If gone Then File.Delete(working)
            Dim target = Path.Combine(_folder, "saved.gsf")
            Assert.Single(SaveScan(working, target, Sub(main) main.CreateFileGSF()))
            Assert.Equal(Not gone, File.Exists(target))
            Assert.Equal(Not gone, File.Exists(working))
            If Not gone Then
                AssertLastTraceSaved(target)
            End If
        Next
    End Sub

    <Fact>
    Public Sub SaveInDataFormatWritesEveryTraceOrStopsOnAMissingOrCutWorkingFile()
        ' 3 traces of 8 samples (32-bit, full scale 32767, so each sample is written as it is): a
        ' whole working file is saved, its last trace included; one that is gone, or one cut short
        ' within its last trace's samples, stops the save with its error, and no file is left at
        ' the target.
        App.Globals.SampleBitDepth = 32
        App.Globals.AmplitudeMax = 32767
        App.Globals.MarkerCount = 0
        App.Globals.ReadStatus = 0
        App.AppSettings3.IsReady = False
        For Each state In {"whole", "gone", "cut"}
            Dim working = WorkingFile(8, Enumerable.Range(0, 3).Select(Function(t) Enumerable.Range(1, 8).Select(Function(s) CSng(100 * t + s)).ToArray()).ToArray())
            If state = "gone" Then File.Delete(working)
            ' Two and a half records and 4 bytes: the last one ends after its seventh sample.
            If state = "cut" Then File.WriteAllBytes(working, File.ReadAllBytes(working).Take(2 * 48 + 28).ToArray())
            Dim target = Path.Combine(_folder, "saved.dat")
            Assert.Single(SaveScan(working, target, Sub(main) Run(main, "SaveDataFile")))
            Assert.Equal(state = "whole", File.Exists(target))
            Assert.Equal(state <> "gone", File.Exists(working))
            If state = "whole" Then
                AssertLastTraceSaved(target)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves the working file of a scan of 8 samples to the target through the given save of the
    ''' main window, and gives the messages shown.
    ''' </summary>
    Private Function SaveScan(working As String, target As String, save As Action(Of PelmeLin.MDIParent1)) As List(Of String)
        Dim boxes As New MessageBoxCloser()
        Using main As New PelmeLin.MDIParent1()
            Dim scan = ChildScan(main)
            scan.lblTempF.Text = working
            scan.lblSampl.Text = "8"
            ShowActive(main, scan)
            SetField(main, "_outputFilePath", target)
            save(main)
            scan.Close()
        End Using
        Return boxes.Texts
    End Function

    ''' <summary>
    ''' Checks that the saved file's last trace slot (8 + 20 Shorts from byte 1500 on, 1-based) holds
    ''' the third trace's samples, 201 to 208, and deletes the file.
    ''' </summary>
    Private Sub AssertLastTraceSaved(target As String)
        Dim saved = File.ReadAllBytes(target)
        Assert.Equal(Enumerable.Range(201, 8).Select(Function(v) CShort(v)), Enumerable.Range(0, 8).Select(Function(s) BitConverter.ToInt16(saved, 1499 + 2 * 56 + 2 * s)))
        File.Delete(target)
    End Sub

    <Fact>
    Public Sub MigrationOfAMissingWorkingFileStopsWithItsError()
        ' A macro's migration step on a working file that is gone: the error is shown, no file is
        ' made in its place, and the working file stays.
        Dim gone = Path.Combine(_folder, "gone.tmp")
        App.Globals.SampleCount = 32
        App.Globals.TotalTraceCount = 20
        Dim boxes As New MessageBoxCloser()
        RunMigrationStep(gone, 4)
        Assert.Equal(gone, App.Globals.WorkFilePath)
        Assert.False(File.Exists(gone))
        Assert.NotEmpty(boxes.Texts)
    End Sub

    <Fact>
    Public Sub MigrationStepsOfOneApertureGiveTheSameScanWhateverRanBefore()
        ' 20 traces of 32 samples. A macro's migration of 12 traces, then two of 4 on the same
        ' file: both of 4 give the same scan, not the first one the tables of 12.
        Dim source = WorkingFile(32, Enumerable.Range(0, 20).Select(Function(t) Enumerable.Range(0, 32).Select(Function(s) CSng(Math.Sin(s / 3.0) * 1000 * (1 + t Mod 3))).ToArray()).ToArray())
        Dim results As New List(Of Byte())
        For Each aperture In {12, 4, 4}
            RunMigrationStep(source, aperture)
            Assert.NotEqual(source, App.Globals.WorkFilePath)
            results.Add(File.ReadAllBytes(App.Globals.WorkFilePath))
        Next
        Assert.Equal(results(1), results(2))
    End Sub

    ''' <summary>Runs a macro's migration step (first value 0.1, no gain) of the given aperture on the working file.</summary>
    Private Sub RunMigrationStep(file As String, aperture As Short)
        ResetRunFlags()
        App.Globals.WorkFilePath = file
        App.Globals.TimeRangeNs = 100
        App.Globals.ScansPerMeter = 1
        App.Globals.AmplitudeMax = 32767
        App.RunFlags.MigrationExpect = 0.1F
        App.RunFlags.MigrationAperture = aperture
        App.RunFlags.MigrationGain = 0
        Using f As New PelmeLin.Migration()
            f.ResetAndRun()
        End Using
        ResetRunFlags()
    End Sub

End Class
