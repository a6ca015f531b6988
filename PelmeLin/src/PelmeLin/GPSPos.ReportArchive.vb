' Stores a color picked for a highlight setting, and exports a report archive. ChooseColor writes
' the chosen color's red, green and blue channels into shared App.AppSettings3 fields and rebuilds
' the highlight color from them. If the active scan form is a MainForm, it refreshes that form,
' then saves the settings. ExportReportArchive recreates a working directory and writes a text
' data file line by line through a VB file number. It copies that file and a second file into the
' directory, zips the directory, shows a message, then deletes the directory and the data file.
Imports PelmeLin.TortaliaSoftware.SharpZipWrapper
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace PelmeLin
Partial Public Class GPSPos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The settings change only when the dialog returns OK; cancelling also skips the save.
    ''' </summary>
    Private Sub ChooseColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If (ColorDialog.ShowDialog() = DialogResult.OK) Then
            App.AppSettings3.StartIndex = ColorDialog.Color.R
            App.AppSettings3.EndIndex = ColorDialog.Color.G
            App.AppSettings3.StepCount = ColorDialog.Color.B

            App.AppSettings3.HighlightColor = Color.FromArgb(App.AppSettings3.StartIndex, App.AppSettings3.EndIndex, App.AppSettings3.StepCount)
            Button2.BackColor = App.AppSettings3.HighlightColor

            ' Only a MainForm gets its labels and waterfall picture updated. Any other form type,
            ' or Nothing, fails the TypeOf test and is skipped.
            If TypeOf (App.Globals.ActiveScanForm) Is MainForm Then
                Dim MainFormInstance As MainForm = DirectCast(App.Globals.ActiveScanForm, MainForm)
                MainFormInstance.lbluseRed_MGP.Text = App.AppSettings3.StartIndex
                MainFormInstance.lbluseGreen_MGP.Text = App.AppSettings3.EndIndex
                MainFormInstance.lbluseBlue_MGP.Text = App.AppSettings3.StepCount
                MainFormInstance.AktivateMe()
                MainFormInstance.picWattefall.Refresh()
            End If

            ' The current display mode is recorded before SaveToINI runs, so it is saved together
            ' with the new color.
            App.Globals.ReportFormat = _displayMode
            My.Forms.MDIParent1.SaveToINI()
        End If

    End Sub

    ''' <summary>
    ''' Order matters here: the data file must be closed before FileCopy reads it, and the directory
    ''' must be filled before it is zipped.
    ''' </summary>
    Private Sub ExportReportArchive()
        Dim OutDirName As String = App.AppSettings3.Title
        ' Clears a directory left by an earlier export. Failures to delete are ignored, so
        ' CreateDirectory then runs on whatever remains.
        If (My.Computer.FileSystem.DirectoryExists(OutDirName)) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(OutDirName, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try
        End If

        My.Computer.FileSystem.CreateDirectory(OutDirName)

        ' The data file path is the Comment setting plus a fixed suffix. Any old file is deleted
        ' first because Append mode would otherwise add to its old content.
        Dim DataFileName As String = App.AppSettings3.Comment & App.StringTable.DecodeString(27343)
        If (File.Exists(DataFileName)) Then
            Kill(DataFileName)
        End If

        ' FreeFile returns an unused VB file number. The Finally block closes it even if a Print
        ' throws.
        Dim F As Integer = FreeFile()
        FileOpen(F, DataFileName, OpenMode.Append)
        Try


        Dim strText As String = Nothing
        strText = Me.Label1.Text
        ' Each Print appends its text followed by the same terminator string.
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = Me.Label2.Text
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27356)

        Print(F, strText & App.StringTable.DecodeString(6616))

        Dim strStationName As String = ""
        strText = App.StringTable.DecodeString(27377) & strStationName & App.StringTable.DecodeString(27390)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27405)

        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = Me.Label3.Text
        Print(F, strText & App.StringTable.DecodeString(6616))

        strText = App.StringTable.DecodeString(27516)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27539)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27586)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27619)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27644)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27667)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27714)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27739)
        Print(F, strText & App.StringTable.DecodeString(6616))

        strText = App.StringTable.DecodeString(27756)
        Print(F, strText & App.StringTable.DecodeString(6616))

        strText = App.StringTable.DecodeString(27779)
        Print(F, strText & App.StringTable.DecodeString(6616))

        strText = App.StringTable.DecodeString(27840)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(27982)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28065)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28090)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28131)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28184)
        Print(F, strText & App.StringTable.DecodeString(6616))
        ' The loop runs from index 2 to one below the upper bound of PowerValues, so the first two
        ' entries and the last are skipped. With an upper bound of 5, n takes 2, 3 and 4.
        ' PowerSamples must reach at least the same index, or indexing throws.
        For n As Long = 2 To UBound(App.AppSettings3.PowerValues) - 1
            Dim MainString As String = App.AppSettings3.PowerSamples(n)
            Dim SubString As String

            ' In each sample and each value, one decoded substring is replaced by another. The
            ' pair is then joined using that first substring as the separator.
            If (MainString.Contains(App.StringTable.DecodeString(6080))) Then
                SubString = MainString.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
            Else
                SubString = App.AppSettings3.PowerSamples(n)
            End If

            Dim MainStringy As String = App.AppSettings3.PowerValues(n)
            Dim SubStringy As String

            If (MainStringy.Contains(App.StringTable.DecodeString(6080))) Then
                SubStringy = MainStringy.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
            Else
                SubStringy = App.AppSettings3.PowerValues(n)
            End If

            Dim StationNr As String = App.StringTable.DecodeString(12172)
            strText = SubString & App.StringTable.DecodeString(6080) & SubStringy & App.StringTable.DecodeString(28211)
            Print(F, strText & App.StringTable.DecodeString(6616))
            strText = Nothing
        Next n
        strText = App.StringTable.DecodeString(28216)

        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28245)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28272)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28297)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28328)
        Print(F, strText & App.StringTable.DecodeString(6616))

        strText = App.StringTable.DecodeString(28341)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28400)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28415)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28551)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28683)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28716)
        Print(F, strText & App.StringTable.DecodeString(6616))
        strText = App.StringTable.DecodeString(28739)
        Print(F, strText & App.StringTable.DecodeString(6616))

        Finally
            FileClose(F)
        End Try

        ' The copies run after FileClose, so the data file is complete. The second source file
        ' must already exist, or FileCopy throws.
        FileCopy(DataFileName, OutDirName & App.StringTable.DecodeString(28752))
        Dim SourceFileName As String = App.AppSettings3.Comment & App.StringTable.DecodeString(28785)
        FileCopy(SourceFileName, OutDirName & App.StringTable.DecodeString(28785))

        Dim MyZipHelper As New ZipHelper()
        ' Zips the output directory into the path held in _archiveName. This must come before the
        ' cleanup below, which deletes the directory.
        MyZipHelper.AddFilesToZip(Me._archiveName, OutDirName, App.StringTable.DecodeString(28818), True, "")
        Dim DirResult As DialogResult
        ' MessageBox.Show blocks until the user dismisses it, so the cleanup runs only after that.
        DirResult = MessageBox.Show(App.StringTable.DecodeString(28825))

        ' Title is read again rather than reusing the earlier value. The cleanup matches the one
        ' at the start, with errors ignored.
        OutDirName = App.AppSettings3.Title
        If (My.Computer.FileSystem.DirectoryExists(OutDirName)) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(OutDirName, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try
        End If

        ' Removes the data file from its Comment-based path; only the copies made at 163 remain
        ' for the zip.
        If (File.Exists(DataFileName)) Then
            Kill(DataFileName)
        End If
    End Sub

End Class
End Namespace
