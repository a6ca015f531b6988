' Lets the user pick one or more files and opens each one as a scan in the project, as part of the
' MDIParent1 form. OpenSelectedFiles builds the dialog filter from the current EncoderState.Int03
' mode. It then handles each chosen file in turn: it resets the per-file EncoderState fields,
' chooses a loader by file extension, and, while LoadSucceeded is True, copies the file into the
' project folder and opens a MainForm child window for it. The loaders and the later windows share
' state only through EncoderState flags and fields, so the order of resets, loader call and copy
' matters.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinExplorerBar
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs under On Error Resume Next, so any runtime error (a failing Kill, FileCopy or loader
    ''' call) is skipped and execution goes on with the next statement. For example, if FileCopy
    ''' fails, a child window is still created and titled for the copy path.
    ''' </summary>
    Private Sub OpenSelectedFiles()
        On Error Resume Next

        CleaseStatusBar()


        ' The loaded flag is cleared and the block-flag array is shrunk to a single element (index
        ' 0) before the dialog is shown, so the state from an earlier load is dropped even if the
        ' user then cancels.
        AppState.IsLoaded = False
        ReDim BinaryDataLoader.BlockFlags(0)

        Dim objExtension As String, OriginalFileName As String

        Dim filterEntry1 As String = StringTable.DecodeString(10841)
        Dim filterEntry2 As String = StringTable.DecodeString(10916)
        Dim filterEntry3 As String = StringTable.DecodeString(10991)
        Dim filterEntry4 As String = StringTable.DecodeString(11038)
        Dim filterEntry5 As String = StringTable.DecodeString(11085)
        Dim filterEntry6 As String = StringTable.DecodeString(11148)
        Dim filterEntry7 As String = StringTable.DecodeString(11193)
        Dim filterEntry8 As String = StringTable.DecodeString(11242)
        Dim filterEntry9 As String = StringTable.DecodeString(11281)
        Dim filterEntry10 As String = StringTable.DecodeString(11495)

        ' These resets run once per call, before the dialog, not once per file, so they only clear
        ' what was left by the previous call.
        TextBox1.Text = ""

        SampleFileConverter.TextFlag = 0
        AppSettings3.IsReady = False
        EncoderState.StopRequested = False
        ' LoadSucceeded starts True here. The copy-and-show block inside the loop and the cleanup after
        ' the loop both depend on its value once the loaders have run.
        EncoderState.LoadSucceeded = True

        ' The Int03 tests are separate Ifs on distinct constants, so at most one sets the filter.
        ' A mode outside 0, 1, 2, 5, 6, 7, 8, 9, 10 and 12 leaves OpenDialog.Filter as it was from
        ' the last call.
        If EncoderState.Int03 = 10 Then
            OpenDialog.Filter = StringTable.DecodeString(11542)
        End If

        ' Each mode lists the entries joined by the same separator string, with the mode's own
        ' entry first and filterEntry9 second. Mode 12 puts filterEntry10 first and filterEntry2
        ' last. Modes 6, 7 and 8 also reorder the entries that follow.
        If EncoderState.Int03 = 0 Then
            OpenDialog.Filter = filterEntry1 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry2 & StringTable.DecodeString(11732) & filterEntry4 & StringTable.DecodeString(11732) & _
                            filterEntry5 & StringTable.DecodeString(11732) & filterEntry6 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry8 & StringTable.DecodeString(11732) & _
                            filterEntry3 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 1 Then
            OpenDialog.Filter = filterEntry3 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry1 & StringTable.DecodeString(11732) & filterEntry2 & StringTable.DecodeString(11732) & _
                            filterEntry5 & StringTable.DecodeString(11732) & filterEntry6 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry8 & StringTable.DecodeString(11732) & _
                            filterEntry4 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 2 Then
            OpenDialog.Filter = filterEntry4 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry1 & StringTable.DecodeString(11732) & filterEntry2 & StringTable.DecodeString(11732) & _
                            filterEntry5 & StringTable.DecodeString(11732) & filterEntry6 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry8 & StringTable.DecodeString(11732) & _
                            filterEntry3 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 5 Then
            OpenDialog.Filter = filterEntry5 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry1 & StringTable.DecodeString(11732) & filterEntry2 & StringTable.DecodeString(11732) & _
                            filterEntry4 & StringTable.DecodeString(11732) & filterEntry6 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry8 & StringTable.DecodeString(11732) & _
                            filterEntry3 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 6 Then
            OpenDialog.Filter = filterEntry6 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry3 & StringTable.DecodeString(11732) & _
                            filterEntry4 & StringTable.DecodeString(11732) & filterEntry5 & StringTable.DecodeString(11732) & _
                            filterEntry1 & StringTable.DecodeString(11732) & filterEntry2 & StringTable.DecodeString(11732) & _
                            filterEntry8 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 7 Then
            OpenDialog.Filter = filterEntry7 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry6 & StringTable.DecodeString(11732) & filterEntry3 & StringTable.DecodeString(11732) & _
                            filterEntry4 & StringTable.DecodeString(11732) & filterEntry5 & StringTable.DecodeString(11732) & _
                            filterEntry1 & StringTable.DecodeString(11732) & filterEntry2 & StringTable.DecodeString(11732) & _
                            filterEntry8 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 8 Then
            OpenDialog.Filter = filterEntry8 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry6 & StringTable.DecodeString(11732) & _
                            filterEntry3 & StringTable.DecodeString(11732) & filterEntry4 & StringTable.DecodeString(11732) & _
                            filterEntry5 & StringTable.DecodeString(11732) & filterEntry1 & StringTable.DecodeString(11732) & _
                            filterEntry2 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 9 Then
            OpenDialog.Filter = filterEntry2 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry1 & StringTable.DecodeString(11732) & filterEntry4 & StringTable.DecodeString(11732) & _
                            filterEntry5 & StringTable.DecodeString(11732) & filterEntry6 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry8 & StringTable.DecodeString(11732) & _
                            filterEntry3 & StringTable.DecodeString(11732) & filterEntry10
        End If

        If EncoderState.Int03 = 12 Then
            OpenDialog.Filter = filterEntry10 & StringTable.DecodeString(11732) & filterEntry9 & StringTable.DecodeString(11732) & _
                            filterEntry1 & StringTable.DecodeString(11732) & filterEntry4 & StringTable.DecodeString(11732) & _
                            filterEntry5 & StringTable.DecodeString(11732) & filterEntry6 & StringTable.DecodeString(11732) & _
                            filterEntry7 & StringTable.DecodeString(11732) & filterEntry8 & StringTable.DecodeString(11732) & _
                            filterEntry3 & StringTable.DecodeString(11732) & filterEntry2
        End If

        ' Clearing FileName drops the previous selection, and Multiselect lets FileNames return
        ' several paths. Cancelling the dialog skips the loop and goes straight to the cleanup at
        ' the end.
        OpenDialog.FileName = ""
        OpenDialog.Multiselect = True
        If OpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then


            ' IsOpeningFiles stays True while the selected files are processed and is cleared after the
            ' loop.
            EncoderState.IsOpeningFiles = True


            ' Files are handled one at a time in the order the dialog returns them. Each pass goes
            ' through reset, loader, then copy-and-show before the next file starts.
            For Each sfilename As String In OpenDialog.FileNames

                ' The paths and the numeric scan fields are zeroed for each file, so a loader that
                ' does not set one of them leaves 0 or "" rather than the previous file's value.
                EncoderState.ReadOnlyCopyPath = ""
                EncoderState.WorkFilePath = ""
                EncoderState.OpenedFilePath = ""

                EncoderState.LoadedFileLength = 0
                EncoderState.SampleCount = 0
                EncoderState.SampleBitDepth = 0
                EncoderState.TotalTraceCount = 0

                EncoderState.AmplitudeMax = 0
                EncoderState.Factor07 = 0
                EncoderState.TimeRangeNs = 0

                ' DoEvents lets the stop button appear on screen before the cursor changes and the
                ' menus and toolbars are disabled for the load.
                tbStop.Visible = True

                System.Windows.Forms.Application.DoEvents()

                Me.Cursor = Cursors.WaitCursor
                MenuStrip.Enabled = False
                ToolStrip.Enabled = False
                ToolStrip2.Enabled = False

                ' Flag20 is cleared for each file and set True after the loop only when LoadSucceeded
                ' ended False.
                EncoderState.Flag20 = False

                ' GetTempFileName creates an empty file on disk and returns its path, so a real
                ' file exists at WorkFilePath from this point on.
                EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName 'temp file created
                ' _selectedFileName keeps only the name without its folder. It is the last part of
                ' both the overwrite-target path and the project copy path built below.
                OriginalFileName = sfilename

                _selectedFileName = My.Computer.FileSystem.GetName(OriginalFileName)

                ' _confirmOverwrite, tested below, is not assigned anywhere in this method.
                FindFileInList()

                ' Each message is shown through Show2 and its Value2 is saved, so PreviousMessage
                ' and LastMessage can be joined around a separator to form the overwrite question.
                StatusMessages.StatusText = StringTable.DecodeString(15369)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = StringTable.DecodeString(15384)
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2

                ' OK deletes the existing project copy so the copy below can take its place.
                ' Cancel leaves the sub at once. The remaining selected files are not opened, and
                ' the steps after the loop (IsOpeningFiles reset, enabling the toolbar buttons) do not
                ' run.
                If _confirmOverwrite = True Then
                    Dim MsgText As String
                    MsgText = StatusMessages.PreviousMessage & StringTable.DecodeString(15399) & StatusMessages.LastMessage
                    If MsgBox(MsgText, MsgBoxStyle.OkCancel, StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                        ' This path is built from the same three parts and separator as
                        ' newFileName below, so OK deletes exactly the file that FileCopy later
                        ' writes.
                        Dim str_Path As String = TextSettings.DisplayAuthor & StringTable.DecodeString(11907) & StatusMessages.ScriptFolder & StringTable.DecodeString(11907) & _selectedFileName
                        Kill(str_Path)
                    Else
                        ' On Cancel only the cursor and the menus and toolbars are restored.
                        ' tbStop stays visible and WorkFilePath keeps the temp file already
                        ' created for this file.
                        Me.Cursor = Cursors.Default
                        MenuStrip.Enabled = True
                        ToolStrip.Enabled = True
                        ToolStrip2.Enabled = True
                        Exit Sub
                    End If
                End If

                ' GetExtension returns the extension with its leading dot. It is lowercased before
                ' each comparison, so the match does not depend on letter case in the file name.
                objExtension = Path.GetExtension(OriginalFileName)

                EncoderState.OpenedFilePath = OriginalFileName

                ' Both fields hold the source path here. Only OpenedFilePath is later switched to
                ' the project copy, so InputFilePath keeps pointing at the file the user picked.
                EncoderState.InputFilePath = EncoderState.OpenedFilePath

                EncoderState.Text11 = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)

                Dim objFile_in As FileInfo = My.Computer.FileSystem.GetFileInfo(EncoderState.OpenedFilePath)

                ' Each extension branch sets exactly one of Flag07 to Flag15 True and sets SourceFormatCode
                ' to that type's code. The branches are separate Ifs. A file whose extension
                ' matches none of them keeps the flags and SourceFormatCode left by the previous file.
                If LCase(objExtension) = StringTable.DecodeString(11735) Then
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
                    ' The flags and format code are set before the loader is called, so the loader
                    ' sees the current file's type in EncoderState.
                    BinaryDataLoader.LoadSampleFile()
                End If

                If LCase(objExtension) = StringTable.DecodeString(11744) Then
                    ' Int01 values 1 and 32 refuse this file type. A message is shown and the sub
                    ' ends at once, the same way as a Cancel on the overwrite question: later
                    ' files are skipped and the cleanup after the loop does not run.
                    If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
                        Call MsgBox(StringTable.DecodeString(47606), MsgBoxStyle.OkOnly)
                        Me.Cursor = Cursors.Default
                        MenuStrip.Enabled = True
                        ToolStrip.Enabled = True
                        ToolStrip2.Enabled = True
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

                    ' _isBusy is set True only after LoadHeader returns, and only in this branch.
                    Call DataConverter.LoadHeader()
                    DataConverter._isBusy = True
                End If

                If LCase(objExtension) = StringTable.DecodeString(11753) Then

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
                    ' Flag08 is assigned False twice in this branch and in several of the branches
                    ' below. The second assignment changes nothing.
                    EncoderState.SourceFormatCode = 1

                    ' SourceFormatCode = 1 for this type.
                    Call SampleFileConverter.RunConversion()
                End If

                If LCase(objExtension) = StringTable.DecodeString(11762) Then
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

                    ' SourceFormatCode = 2 is set before the loader runs.
                    Call CalibrationData.Initialize()
                End If

                ' Two extensions share one loader and the same code, SourceFormatCode = 3.
                If LCase(objExtension) = StringTable.DecodeString(11771) Or LCase(objExtension) = StringTable.DecodeString(11780) Then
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

                    ' SourceFormatCode = 3 is set before this loader runs, for both extensions.
                    Call SpectrumFileReader.Initialize()
                End If

                ' This type only sets its flag and SourceFormatCode = 4. No loader is called before the file
                ' is copied and shown.
                If LCase(objExtension) = StringTable.DecodeString(11791) Then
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
                    ' With no loader in this branch, LoadSucceeded keeps the value left by the
                    ' previous file (True for the first file), and that value decides whether this
                    ' file is copied and shown.
                    EncoderState.SourceFormatCode = 4
                End If

                If LCase(objExtension) = StringTable.DecodeString(11800) Then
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
                    ' SourceFormatCode = 5 is set before BinaryConverter.Convert runs.
                    BinaryConverter.Convert()
                End If

                If LCase(objExtension) = StringTable.DecodeString(11809) Then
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
                    ' SourceFormatCode = 6 is set before DataLoader.LoadDataFile runs.
                    DataLoader.LoadDataFile()
                End If

                If LCase(objExtension) = StringTable.DecodeString(11816) Then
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
                    ' This type uses code 12, not the next number in sequence after 6.
                    EncoderState.SourceFormatCode = 12
                    TrackFileProcessor.Execute()
                End If

                ' ReadOnlyCopyPath is cleared at the start of each file. Only a path set while loading this
                ' file is deleted here.
                If EncoderState.LoadSucceeded = True Then
                    ' LoadSucceeded is set True only once, before the dialog. Once a loader leaves
                    ' it False, later files in the same selection never reach this block unless
                    ' their own loader sets it True again.
                    If EncoderState.ReadOnlyCopyPath <> "" Then
                        Kill(EncoderState.ReadOnlyCopyPath)
                    End If

                    ' The menus and toolbars are enabled here, but the cursor stays on wait until
                    ' the child window has been shown.
                    MenuStrip.Enabled = True
                    ToolStrip.Enabled = True
                    ToolStrip2.Enabled = True
                    Me.Cursor = Cursors.WaitCursor
                    Dim newFileName As String
                    ' The project copy path joins DisplayAuthor, the separator, ScriptFolder, the
                    ' separator again and the bare file name. Opening the same file twice
                    ' therefore aims at the same target path, which is why the overwrite question
                    ' above exists.
                    newFileName = TextSettings.DisplayAuthor & StringTable.DecodeString(11907) & StatusMessages.ScriptFolder & StringTable.DecodeString(11907) & _selectedFileName
                    ' From here OpenedFilePath points at the project copy rather than the source file, so
                    ' the window title and anything reading OpenedFilePath later refer to the copy.
                    EncoderState.OpenedFilePath = newFileName
                    ' The copy is made from the user's original path, not from WorkFilePath, so
                    ' any changes a loader wrote to the temp file are not part of the copy.
                    FileCopy(OriginalFileName, newFileName)

                    ' A new MainForm is created for every file. LastOpenedChildForm keeps only the most recent
                    ' one.
                    EncoderState.LastOpenedChildForm = New MainForm
                    ' Setting MdiParent to this form makes the new MainForm an MDI child inside
                    ' this window. Forms opened for earlier files in the same loop stay open; only
                    ' the reference to them is replaced.
                    EncoderState.LastOpenedChildForm.MdiParent = Me
                    ' The window's Tag takes whatever OpenViewCount holds after this file's loader ran.
                    EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
                    ' Because newFileName ends with _selectedFileName, the title is the selected
                    ' file's name without its folder.
                    EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

                    EncoderState.LastOpenedChildForm.Show()

                    Me.Cursor = Cursors.Default
                    ' CallNodes runs after every copy made in this block, and the tree is
                    ' repainted after it, so the new file appears in the tree before the next file
                    ' is loaded.
                    CallNodes()

                    treeFiles.Refresh()
                End If

            Next

        End If

        ' When LoadSucceeded ends False the loop never re-enabled the menus and toolbars, so they are
        ' enabled here.
        If EncoderState.LoadSucceeded = False Then
            EncoderState.Flag20 = True
            MenuStrip.Enabled = True
            ToolStrip.Enabled = True
            ToolStrip2.Enabled = True
            ' DoEvents lets the re-enabled controls and the cleared status bar repaint before the
            ' method returns.
            CleaseStatusBar()
            Application.DoEvents()
        End If

        ' These three buttons are enabled on every normal exit, including after the dialog was
        ' cancelled or no file was shown. They are not enabled on the early exits inside the loop.
        tbFileInfo.Enabled = True
        btRulerSettings.Enabled = True
        btnPalette.Enabled = True

        ' Reached only when the loop finished or the dialog was cancelled. The early Exit Sub
        ' paths above leave IsOpeningFiles True.
        EncoderState.IsOpeningFiles = False
        Me.Cursor = Cursors.Default
    End Sub

End Class
End Namespace
