' Opens a data file for the MDI parent window, picks a loader by the file's extension, and then
' opens a child window for it and updates the list of recent files. Shared load state sits in
' EncoderState and a few loader modules, and it is reset before any loader runs because the
' loaders and later code read it. The sequence is: reset the state, lock the menus, build the
' path, dispatch to a loader, and then act on LoadSucceeded. Recent files are kept in parallel
' arrays: Strings02 for paths, Strings01 for captions, and Shorts02 for a per-entry value.
' RecentFileCount indexes these arrays and is saved through SaveResentlyINI.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments, because the file path is built from settings values rather than passed
    ''' in. The reset steps at the top must run before any loader, since loaders read and write the
    ''' same shared fields.
    ''' </summary>
    Private Sub OpenFileAndRefreshMenu()

        ' Under this handler, an error in any statement or loader skips to the next line instead
        ' of leaving the method, so the code later in the method still runs after a failure.
        On Error Resume Next
        CleaseStatusBar()
        AppState.IsLoaded = False
        BinaryDataLoader.Depth = 0
        ' ReDim without Preserve leaves a single-element array and drops the flags from the
        ' previous load.
        ReDim BinaryDataLoader.BlockFlags(0)
        TextBox1.Text = ""
        SampleFileConverter.TextFlag = 0
        AppSettings3.IsReady = False
        EncoderState.StopRequested = False
        ' LoadSucceeded starts True and stays True unless a loader clears it; it decides at the end
        ' whether a child window is opened.
        EncoderState.LoadSucceeded = True
        ' IsOpeningFiles stays True for the whole load and is cleared only at the end of this method.
        EncoderState.IsOpeningFiles = True
        EncoderState.ReadOnlyCopyPath = ""
        EncoderState.WorkFilePath = ""
        ' Clearing ReadOnlyCopyPath here means the later Kill only deletes a file named during this load.
        EncoderState.OpenedFilePath = ""
        EncoderState.LoadedFileLength = 0
        EncoderState.SampleCount = 0
        EncoderState.SampleBitDepth = 0
        EncoderState.TotalTraceCount = 0
        EncoderState.AmplitudeMax = 0.0
        EncoderState.Factor07 = 0.0
        EncoderState.TimeRangeNs = 0.0
        tbStop.Visible = True
        ' Pumps pending messages so the cleared text box and the newly shown stop button repaint
        ' before the long-running loader blocks the UI thread.
        Application.DoEvents()

        Dim ndValue As Integer

        Cursor = Cursors.WaitCursor
        ' Menus and toolbars stay disabled during the load; both the LoadSucceeded and the Not LoadSucceeded
        ' branch enable them again.
        MenuStrip.Enabled = False
        ToolStrip.Enabled = False
        ToolStrip2.Enabled = False
        '获取文件类型
        EncoderState.Flag20 = False
        ' WorkFilePath gets a new temporary file name on every open.
        EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
        Dim strFilePath As String
        ' The full path is three settings values joined by the same decoded separator, and the
        ' last part supplies the file name and extension.
        strFilePath = TextSettings.DisplayAuthor & _
                      StringTable.DecodeString(11907) & StatusMessages.ScriptFolder & _
                      StringTable.DecodeString(11907) & TextSettings.DisplayUnits
        Dim extName As String '扩展名
        extName = System.IO.Path.GetExtension(strFilePath)
        EncoderState.OpenedFilePath = strFilePath
        EncoderState.InputFilePath = EncoderState.OpenedFilePath


        ' Text11 receives the folder that contains the input file.
        EncoderState.Text11 = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)

        Dim myFI As FileInfo

        myFI = My.Computer.FileSystem.GetFileInfo(EncoderState.OpenedFilePath)


        ' Each format test is a separate If rather than ElseIf, and each one lowercases the
        ' extension first. If no decoded string matches, no loader runs, LoadSucceeded stays True,
        ' and the success branch still opens a window.
        If LCase(extName) = StringTable.DecodeString(11735) Then

            ' Each branch sets exactly one of Flag07 to Flag16 and gives SourceFormatCode its own value, so
            ' later code can tell which loader ran.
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

        If LCase(extName) = StringTable.DecodeString(11744) Then

            ' This check applies only to this extension. When Int01 is 1 or 32, the method shows a
            ' message and returns after restoring only the cursor, which skips the child window,
            ' the recent-file update and the re-enabling at the end.
            If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then

                MsgBox(StringTable.DecodeString(47606), MsgBoxStyle.OkOnly, Nothing)
                Cursor = Cursors.Default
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
            ' _isBusy is set only after LoadHeader has returned.
            DataConverter._isBusy = True


        End If

        If LCase(extName) = StringTable.DecodeString(11753) Then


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
            ' Each format gets its own SourceFormatCode: 0 is shared by the first two branches,
            ' then 1 to 6 and 12 for the others.
            EncoderState.SourceFormatCode = 1
            SampleFileConverter.RunConversion()

        End If

        If LCase(extName) = StringTable.DecodeString(11762) Then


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

        ' Two extensions share this loader and SourceFormatCode value 3.
        If LCase(extName) = StringTable.DecodeString(11771) Or LCase(extName) = StringTable.DecodeString(11780) Then


            EncoderState.Flag09 = False
            EncoderState.Flag08 = False
            EncoderState.Flag10 = False
            EncoderState.Flag11 = True
            EncoderState.Flag12 = False
            EncoderState.Flag13 = False
            EncoderState.Flag14 = False
            EncoderState.Flag07 = False
            EncoderState.Flag08 = False
            EncoderState.SourceFormatCode = 3
            EncoderState.Flag15 = False
            EncoderState.Flag16 = False
            SpectrumFileReader.Initialize()

        End If

        If LCase(extName) = StringTable.DecodeString(11791) Then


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
            ' This branch records the format with code 4 but calls no loader, so LoadSucceeded
            ' keeps its initial True.
            EncoderState.SourceFormatCode = 4

        End If

        If LCase(extName) = StringTable.DecodeString(11800) Then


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
            BinaryConverter.Convert()

        End If

        If LCase(extName) = StringTable.DecodeString(11809) Then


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

        If LCase(extName) = StringTable.DecodeString(11816) Then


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
            ' This format uses code 12, not the next number in sequence.
            EncoderState.SourceFormatCode = 12
            TrackFileProcessor.Execute()

        End If

        If EncoderState.LoadSucceeded Then

            EncoderState.LastOpenedChildForm = New MainForm
            EncoderState.LastOpenedChildForm.MdiParent = Me
            ' The window title is only the file-name part of OpenedFilePath, without its folder.
            EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            EncoderState.LastOpenedChildForm.Show()
            ' A loader may put an intermediate file path in ReadOnlyCopyPath; it is removed once the window
            ' is shown.
            If EncoderState.ReadOnlyCopyPath <> "" Then
                ' Because of On Error Resume Next, a failed delete does not stop the window setup
                ' or the recent-file update.
                Kill(EncoderState.ReadOnlyCopyPath)
            End If

            MenuStrip.Enabled = True
            ToolStrip.Enabled = True
            ToolStrip2.Enabled = True

            ' This block must come before the RecentFileCount <= 3 block. Otherwise a fourth file would move
            ' RecentFileCount from 3 to 4 and be added a second time in the same call.
            If EncoderState.RecentFileCount > 3 Then

                ' Array.Copy handles an overlapping copy within the same array correctly. For
                ' example, paths [A,B,C,D] become [B,C,D,D], and the next line turns them into
                ' [B,C,D,E].
                Array.Copy(EncoderState.Strings02, 1, EncoderState.Strings02, 0, 3)
                EncoderState.Strings02(3) = EncoderState.OpenedFilePath
                Array.Copy(EncoderState.Strings01, 1, EncoderState.Strings01, 0, 3)
                ' Strings02 holds full paths, and Strings01 holds the menu captions taken from
                ' OpenedFileName.
                EncoderState.Strings01(3) = EncoderState.OpenedFileName
                Array.Copy(EncoderState.Shorts02, 1, EncoderState.Shorts02, 0, 3)
                ' ndValue is not assigned anywhere in this method, so it holds its default of 0
                ' here and the Else branch runs.
                If ndValue = 1 Then

                    EncoderState.Shorts02(3) = 1

                Else

                    EncoderState.Shorts02(3) = 0

                End If
                ' After the shift, all four menu captions are rewritten from Strings01, because
                ' each of them has moved down one slot.
                Me.mnuFile1.Text = EncoderState.Strings01(0)
                Me.mnuFile2.Text = EncoderState.Strings01(1)
                Me.mnuFile3.Text = EncoderState.Strings01(2)
                Me.mnuFile4.Text = EncoderState.Strings01(3)
                ' RecentFileCount stays above 3 (the save caps it at 4), so this shifting branch runs for
                ' every later file.
                EncoderState.RecentFileCount = EncoderState.RecentFileCount + 1
                SaveResentlyINI()
                ' Only the shifting branch moves focus back to txtM.
                txtM.Focus()

            End If

            ' The slot index comes from RecentFileCount. For example, with a count of 2, slot 2 is
            ' filled and mnuFile3 is shown, and the count then becomes 3, so the next file goes
            ' into slot 3 and mnuFile4.
            If EncoderState.RecentFileCount <= 3 Then

                ' While fewer than four files are listed, RecentFileCount is the next free slot (0 to 3),
                ' and only that slot's menu item is shown.
                EncoderState.Strings02(EncoderState.RecentFileCount) = EncoderState.OpenedFilePath
                EncoderState.Strings01(EncoderState.RecentFileCount) = EncoderState.OpenedFileName
                ' As in the shifting branch, ndValue is 0 here, so the new slot is set to 0.
                If ndValue = 1 Then

                    EncoderState.Shorts02(EncoderState.RecentFileCount) = 1

                Else

                    EncoderState.Shorts02(EncoderState.RecentFileCount) = 0

                End If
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
                ' The count is increased only after the slot has been written, and then the list
                ' is saved so the next start sees the new entry.
                EncoderState.RecentFileCount = EncoderState.RecentFileCount + 1
                SaveResentlyINI()

            End If

        End If

        ' A loader that clears LoadSucceeded ends up here. No child window is opened and the
        ' recent-file list is not changed, but the controls are unlocked and the status bar is
        ' cleared again.
        If Not EncoderState.LoadSucceeded Then

            EncoderState.Flag20 = True
            MenuStrip.Enabled = True
            ToolStrip.Enabled = True
            ToolStrip2.Enabled = True
            CleaseStatusBar()
            Application.DoEvents()

        End If

        ' These three buttons are enabled on both success and failure, while the earlier Exit Sub
        ' skips them.
        tbFileInfo.Enabled = True
        btRulerSettings.Enabled = True
        btnPalette.Enabled = True
        ' Clearing IsOpeningFiles here ends the open-in-progress state that was set at the start
        ' of the method.
        EncoderState.IsOpeningFiles = False
        Cursor = Cursors.Default

    End Sub


End Class
End Namespace
