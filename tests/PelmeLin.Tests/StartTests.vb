Imports System.IO

''' <summary>
''' What the program meets at its start: the settings file it ships with, and the licence check,
''' which refuses without a dongle.
''' </summary>
Public Class StartTests
    Inherits FolderTest

    <Fact>
    Public Sub RunKeyedTestRefusesWithTheNoDongleAnswer()
        Dim boxes As New MessageBoxCloser()
        Assert.Equal(401, App.Checks.RunKeyedTest())
        ' The dongle's own message for 401, not the crypt routine's overflow.
        Assert.Contains(App.StringTable.DecodeString(8953), boxes.Texts.Single())
    End Sub

    <Fact>
    Public Sub TheShippedSettingsFileGivesAnUndoDepthTheHistoryCanUse()
        ' The settings file as the build puts it beside the program, read as the start reads it.
        App.Globals.IniFilePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, App.StringTable.DecodeString(49496))
        App.SignalBuffers.ChannelCount = 0
        Using main As New PelmeLin.MDIParent1()
            main.ReadINI()
        End Using
        Using scan As New PelmeLin.MainForm()
            scan.lstPath.Items.Add(Path.Combine(_folder, "step0"))
            For Each list In {scan.lstSampl, scan.ScaleMarkerList, scan.lstRange, scan.lstScansB, scan.SpectraList, scan.lstEnd}
                list.Items.Add(1)
            Next
            scan.UrLabel.Text = "0"
            App.Globals.ActiveScanForm = scan
            App.Globals.Text59 = Path.Combine(_folder, "step1")
            ' A processing step is kept as the next history entry, one Undo can go back to.
            App.ScanListUpdater.UpdateScanLists()
            Assert.Equal(2, scan.lstPath.Items.Count)
            Assert.Equal("1", scan.UrLabel.Text)
        End Using
    End Sub
End Class
