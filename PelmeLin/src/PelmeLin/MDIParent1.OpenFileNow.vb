' OpenfileNow loads the file named by EncoderState.FileToOpen and shows it in a new MDI child
' window. It first runs a gate check that can end the process. It then resets shared EncoderState,
' loader and settings fields, locks the menus and toolbars, and picks a reader by comparing the
' lowercased extension with strings from StringTable. Readers report back only through shared
' state: they may clear LoadSucceeded, set FileChannelCount or set ReadOnlyCopyPath. On success a
' MainForm is created, the four-slot recent-file list is shifted or filled and saved, and the
' controls are re-enabled. On a failed load or a runtime error, the OpenErr block restores the
' controls.
Option Strict Off
Option Explicit On
Imports Infragistics.Win.UltraWinTree
Imports System.IO
Imports System.Text
Imports Infragistics.Win
Imports ICSharpCode.SharpZipLib
Imports App
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The caller must set EncoderState.FileToOpen first. If it is empty, the method returns after
    ''' the gate check without touching any other state.
    ''' </summary>
    Public Sub OpenfileNow()
        ' Being a local, this starts at 0 on each call. It only chooses whether 1 or 0 is stored
        ' in Shorts02 for the new recent-file entry.
        Dim isCreatTemp As Integer
        ' A runtime error anywhere below jumps to OpenErr, which re-enables the menus and toolbars
        ' and restores the cursor. No message is shown.
        On Error GoTo OpenErr

        ' The gate runs only when Short01 is 4 or more. If IsOpenFile returns nonzero, Flag44 is
        ' set and RunKeyedTest decides what happens. A nonzero result runs End, which stops the
        ' whole process at once without reaching OpenErr. Zero leads to BuildDongleReport.
        If EncoderState.Short01 >= 4 Then
            EncoderState.Flag44 = False
            If TrialChecker.IsOpenFile() <> 0 Then
                EncoderState.Flag44 = True
            End If

            If EncoderState.Flag44 Then
                If Checks.RunKeyedTest() <> 0 Then
                    End
                Else
                    DongleInterop.BuildDongleReport()
                End If
            End If

        End If
        ' This return comes before any reset, so the previously loaded file's state is left as it
        ' was.
        If EncoderState.FileToOpen = "" Then Exit Sub

        Dim fileName, strExtension As String

        fileName = EncoderState.FileToOpen
        EncoderState.ReadOnlyCopyPath = ""
        EncoderState.WorkFilePath = ""
        EncoderState.OpenedFilePath = ""

        ' Every size, count and scale field is zeroed so that a reader that fails partway leaves
        ' no values from the previous file.
        BinaryDataLoader.Depth = 0
        EncoderState.LoadedFileLength = 0
        EncoderState.SampleCount = 0
        EncoderState.SampleBitDepth = 0
        EncoderState.TotalTraceCount = 0

        EncoderState.AmplitudeMax = 0.0!
        EncoderState.Factor07 = 0.0!
        EncoderState.TimeRangeNs = 0.0!
        AppSettings3.Gain = 0.0!

        ' Unlike the surrounding fields, Bias is reset to 10000 rather than 0.
        AppSettings3.Bias = 10000

        CleaseStatusBar()

        App.AppState.IsLoaded = False

        ' This keeps a single element and discards the previous file's block flags; both marker
        ' counts go back to 0, as File > Open sets them, so the working file gets no old markers.
        ReDim BinaryDataLoader.BlockFlags(0)
        PlotSettings.StartTicks = 0
        PlotSettings.LastDrawTicks = 0

        Me.TextBox1.Text = ""

        SampleFileConverter.TextFlag = 0

        AppSettings3.IsReady = False

        EncoderState.StopRequested = False
        EncoderState.LoadSucceeded = True

        EncoderState.ReadOnlyCopyPath = ""
        EncoderState.WorkFilePath = ""
        EncoderState.OpenedFilePath = ""
        EncoderState.LoadedFileLength = 0
        EncoderState.SampleCount = 0
        EncoderState.SampleBitDepth = 0
        EncoderState.TotalTraceCount = 0
        EncoderState.AmplitudeMax = 0.0!
        EncoderState.Factor07 = 0.0!
        EncoderState.TimeRangeNs = 0.0!

        ' DoEvents lets pending messages run before tbStop is shown and the wait cursor and locked
        ' menus take effect.
        Application.DoEvents()
        Me.tbStop.Visible = True
        Me.Cursor = Cursors.WaitCursor
        Me.MenuStrip.Enabled = False
        Me.ToolStrip.Enabled = False
        Me.ToolStrip2.Enabled = False
        EncoderState.Flag20 = False
        ' GetTempFileName creates an empty, uniquely named file and returns its path. Readers may
        ' write their output there.
        EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName
        ' LoadSucceeded enters the reader stage as True. If a reader clears it, the window and
        ' recent-files steps are skipped.
        EncoderState.LoadSucceeded = True
        ' GetExtension returns the extension with its leading dot. Only the file side is
        ' lowercased, so a StringTable entry containing capitals could never match.
        strExtension = Path.GetExtension(fileName)
        EncoderState.Flag45 = False
        EncoderState.OpenedFilePath = fileName
        ' InputFilePath and OpenedFilePath both hold the full path chosen by the caller.
        EncoderState.InputFilePath = EncoderState.OpenedFilePath
        Dim f As IO.FileInfo
        f = My.Computer.FileSystem.GetFileInfo(EncoderState.OpenedFilePath)
        EncoderState.StopRequested = False

        ' _isBusy is cleared for every open and set again only after LoadHeader returns in the
        ' branch below.
        DataConverter._isBusy = False
        ' These are separate Ifs, not ElseIf, so every test is evaluated. Each matching branch
        ' sets its own flag True, clears the others and stores a reader number in SourceFormatCode. Both this
        ' branch and the next store 0.
        If LCase(strExtension) = StringTable.DecodeString(11735) Then
            EncoderState.Flag07 = True
            EncoderState.Flag08 = False
            EncoderState.Flag09 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag15 = False
            EncoderState.Flag16 = False
            EncoderState.SourceFormatCode = 0
            BinaryDataLoader.LoadSampleFile()
        End If


        If LCase(strExtension) = StringTable.DecodeString(11744) Then
            ' When Int01 is 1 or 32, a message is shown and the method returns before any flag or
            ' SourceFormatCode is set. Only the cursor is restored on this path.
            If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
                MsgBox(StringTable.DecodeString(47606))
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            EncoderState.Flag07 = False
            EncoderState.Flag08 = True
            EncoderState.Flag09 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag15 = False
            EncoderState.Flag14 = False
            EncoderState.Flag16 = False
            EncoderState.SourceFormatCode = 0
            DataConverter.LoadHeader()
            DataConverter._isBusy = True
        End If


        If LCase(strExtension) = StringTable.DecodeString(11753) Then
            EncoderState.Flag09 = True
            EncoderState.Flag10 = False
            EncoderState.Flag08 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag15 = False
            EncoderState.Flag16 = False
            ' SourceFormatCode 1 makes RunConversion the reader for this extension.
            EncoderState.SourceFormatCode = 1
            SampleFileConverter.RunConversion()
        End If


        If LCase(strExtension) = StringTable.DecodeString(11762) Then
            EncoderState.Flag09 = False
            EncoderState.Flag10 = True
            EncoderState.Flag08 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag15 = False
            EncoderState.Flag16 = False
            EncoderState.SourceFormatCode = 2
            CalibrationData.Initialize()
        End If


        ' Two different extensions share one reader and the same SourceFormatCode 3.
        If (LCase(strExtension) = StringTable.DecodeString(11771) Or LCase(strExtension) = StringTable.DecodeString(11780)) Then
            EncoderState.Flag09 = False
            EncoderState.Flag08 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = True
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag16 = False
            EncoderState.SourceFormatCode = 3
            EncoderState.Flag15 = False
            SpectrumFileReader.Initialize()

        End If


        ' This branch only sets flags and SourceFormatCode; it calls no reader.
        If LCase(strExtension) = StringTable.DecodeString(11791) Then
            EncoderState.Flag09 = False
            EncoderState.Flag08 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = True
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag15 = False
            EncoderState.Flag16 = False
            EncoderState.SourceFormatCode = 4
        End If


        If LCase(strExtension) = StringTable.DecodeString(11800) Then
            EncoderState.Flag09 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = True
            EncoderState.Flag14 = False
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag15 = False
            EncoderState.Flag16 = False
            EncoderState.SourceFormatCode = 5
            ' BinaryConverter.Convert is the reader for SourceFormatCode 5.
            BinaryConverter.Convert()

        End If


        If LCase(strExtension) = StringTable.DecodeString(11809) Then
            EncoderState.Flag09 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = True
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag15 = False
            EncoderState.Flag16 = False
            EncoderState.SourceFormatCode = 6
            DataLoader.LoadDataFile()

        End If


        If LCase(strExtension) = StringTable.DecodeString(11816) Then
            EncoderState.Flag09 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag15 = True
            EncoderState.Flag16 = False
            ' After 6 the codes jump to 12 and 13; the values 7 to 11 are not assigned anywhere in
            ' this method.
            EncoderState.SourceFormatCode = 12
            TrackFileProcessor.Execute()

        End If

        If LCase(strExtension) = StringTable.DecodeString(15991) Then
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.Flag09 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = False
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag15 = False
            ' This is the only branch that sets Flag16 True.
            EncoderState.Flag16 = True
            EncoderState.SourceFormatCode = 13
            ReportDataLoader.LoadReportData()
        End If


        ' If no extension matched, no reader ran and LoadSucceeded is still True from before the
        ' reader stage, so a window is still opened. FileChannelCount is not reset in this method,
        ' so a value left by an earlier open carries over unless a reader sets it. A count of 0 is
        ' treated as 1.
        If EncoderState.LoadSucceeded = True Then
            If EncoderState.FileChannelCount = 0 Then
                EncoderState.FileChannelCount = 1
            End If

            ' A window and a recent-file entry are made only for a count of 1. For any other
            ' count, neither happens, but the controls are still re-enabled below because
            ' LoadSucceeded is True.
            If EncoderState.FileChannelCount = 1 Then
                EncoderState.LastOpenedChildForm = New MainForm()
                EncoderState.LastOpenedChildForm.MdiParent = Me

                ' The caption is only the last part of the path, as returned by GetName.
                EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

                EncoderState.LastOpenedChildForm.Show()

                ' This brings the MDI parent itself to the front after the child is shown.
                Me.BringToFront()

                ' ReadOnlyCopyPath was cleared before the readers ran, so it is non-empty only if a reader
                ' set it. That file is deleted once the window is shown.
                If (EncoderState.ReadOnlyCopyPath <> "") Then
                    ' If Kill raises an error, control jumps to OpenErr and the recent-file list
                    ' is not updated for this file.
                    Kill(EncoderState.ReadOnlyCopyPath)
                End If

                MenuStrip.Enabled = True
                ToolStrip.Enabled = True
                ToolStrip2.Enabled = True

                ' RecentFileCount counts files added to the list. Once four slots are filled, the oldest
                ' entry at index 0 is dropped and the new one goes in slot 3. For example, A,B,C,D
                ' becomes B,C,D,new. Strings02, Strings01 and Shorts02 must each have at least 4
                ' elements.
                If EncoderState.RecentFileCount > 3 Then
                    'danh sachMRU
                    Array.Copy(EncoderState.Strings02, 1, EncoderState.Strings02, 0, 3)
                    ' OpenedFileName is not set in this method, so the menu label comes from
                    ' whatever a reader or earlier code stored there.
                    EncoderState.Strings02(3) = EncoderState.OpenedFilePath
                    Array.Copy(EncoderState.Strings01, 1, EncoderState.Strings01, 0, 3)
                    EncoderState.Strings01(3) = EncoderState.OpenedFileName
                    Array.Copy(EncoderState.Shorts02, 1, EncoderState.Shorts02, 0, 3)

                    If isCreatTemp = 1 Then
                        EncoderState.Shorts02(3) = 1
                    Else
                        EncoderState.Shorts02(3) = 0
                    End If

                    ' Every entry moved down one slot, so all four menu labels are rewritten, not
                    ' just the last one.
                    Me.mnuFile1.Text = EncoderState.Strings01(0)
                    Me.mnuFile2.Text = EncoderState.Strings01(1)
                    Me.mnuFile3.Text = EncoderState.Strings01(2)
                    Me.mnuFile4.Text = EncoderState.Strings01(3)

                    ' RecentFileCount stays above 3 (the save caps it at 4). Only its comparison with 3
                    ' matters, so the block below does not also run in this call.
                    EncoderState.RecentFileCount += 1
                    Me.SaveResentlyINI()
                    Me.txtM.Focus()

                End If

                ' Here RecentFileCount is 0 to 3 and is used directly as the free slot index. For
                ' example, with a count of 2 the file goes into slot 2, mnuFile3 is labelled and
                ' shown, and the count becomes 3.
                If EncoderState.RecentFileCount <= 3 Then

                    EncoderState.Strings02(EncoderState.RecentFileCount) = EncoderState.OpenedFilePath
                    EncoderState.Strings01(EncoderState.RecentFileCount) = EncoderState.OpenedFileName

                    If isCreatTemp = 1 Then
                        EncoderState.Shorts02(EncoderState.RecentFileCount) = 1
                    Else
                        EncoderState.Shorts02(EncoderState.RecentFileCount) = 0
                    End If

                    ' Only the menu item for the slot just filled is changed. Items for earlier
                    ' slots keep their text and visibility.
                    If EncoderState.RecentFileCount = 0 Then
                        Me.mnuFile1.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                        Me.mnuFile1.Visible = True

                    End If

                    If EncoderState.RecentFileCount = 1 Then
                        Me.mnuFile2.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                        Me.mnuFile2.Visible = True

                    End If

                    If EncoderState.RecentFileCount = 2 Then
                        Me.mnuFile3.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                        Me.mnuFile3.Visible = True
                    End If

                    If EncoderState.RecentFileCount = 3 Then
                        Me.mnuFile4.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                        Me.mnuFile4.Visible = True
                    End If
                    EncoderState.RecentFileCount += 1

                    ' The list is saved after each addition, so the saved file holds the same
                    ' entries as the menus.
                    Me.SaveResentlyINI()

                End If
            End If


        End If
        ' If a reader cleared LoadSucceeded, control falls through into OpenErr. That block then serves
        ' as both the error handler and the failed-open path.
        If EncoderState.LoadSucceeded = True Then

            ' This is the success path. It re-enables the buttons and toolstrips, clears
            ' IsOpeningFiles and Short96, restores the cursor and exits so that OpenErr does not
            ' run.
            Me.tbFileInfo.Enabled = True
            Me.btRulerSettings.Enabled = True
            Me.btnPalette.Enabled = True
            EncoderState.IsOpeningFiles = False
            Me.Cursor = Cursors.Default
            EncoderState.Short96 = 0
            MenuStrip.Enabled = True
            ToolStrip.Enabled = True
            ToolStrip2.Enabled = True
            Me.tbFileInfo.Enabled = True
            Me.btRulerSettings.Enabled = True
            Me.btnPalette.Enabled = True
            EncoderState.IsOpeningFiles = False
            Me.Cursor = Cursors.Default

            Exit Sub
        End If

' OpenErr is reached by a runtime error or by falling through after a failed load. No Resume
' follows, so after an error the method simply ends here.
OpenErr:
        ' Short96 is cleared on this path as on the success path, so both exits leave the same
        ' flags and control states.
        EncoderState.Short96 = 0
        MenuStrip.Enabled = True
        ToolStrip.Enabled = True
        ToolStrip2.Enabled = True
        Me.tbFileInfo.Enabled = True
        Me.btRulerSettings.Enabled = True
        Me.btnPalette.Enabled = True

        EncoderState.IsOpeningFiles = False
        Me.Cursor = Cursors.Default

    End Sub
End Class
End Namespace
