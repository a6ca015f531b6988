' Handles the Open command of the MDI parent form. It first resets shared state in EncoderState,
' AppState, AppSettings3 and related classes, then builds the open dialog's filter list so that
' the entry chosen by EncoderState.Int03 comes first, and lets the user pick one or more files.
' For each chosen file, it clears the per-file fields, picks a reader by the lower-cased
' extension, and lets that reader fill EncoderState. While LoadSucceeded is still True, a file
' whose TotalTraceCount and SampleCount are both positive and whose FileChannelCount is 1 gets a
' new MainForm child window and a recent-files entry. Menus and toolbars are disabled while each
' file is read and enabled again after the loop.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for both the toolbar button and the menu item. The resets before the dialog happen even
    ''' if the user then cancels, so a cancelled Open still leaves the tick counters, MarkerCount,
    ''' Gain and Bias at their start values.
    ''' </summary>
    Private Sub OpenFilesClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenNewFile.Click, OpenToolStripMenuItem.Click
        'Open an existing file
        '=====================
        BinaryDataLoader.FileVersion2 = 0
        ' Zero the drawing tick counters and the marker count, so values from the previously
        ' opened file do not carry into the next one.
        PlotSettings.StartTicks = 0
        PlotSettings.LastDrawTicks = 0
        EncoderState.MarkerCount = 0
        AppState.IsReady = False
        ' Gain 0 and Bias 10000 are the start values. The loop writes the same pair again before
        ' each file, so every file in a multi-selection starts from them, whatever the previous
        ' reader stored.
        AppSettings3.Gain = 0
        AppSettings3.Bias = 10000
        ' Clears the status bar before the dialog appears. It is cleared again after the loop when
        ' the last checked file had no data.
        CleaseStatusBar()
        ' Text88 and Text87 receive the same decoded string.
        EncoderState.Text88 = StringTable.DecodeString(21039)
        EncoderState.Text87 = StringTable.DecodeString(21039)
        EncoderState.Flag40 = False
        AppState.IsLoaded = False
        ' The macro list is emptied once per Open command, not once per file.
        lstMacro.Items.Clear()
        ' tbStop is shown here and again at the start of each file, where DoEvents follows so the
        ' change is painted while the reader runs.
        tbStop.Visible = True

        ' The filter pieces are decoded once and reused in every ordering below. filterType9
        ' appears only in the orderings of the Else branch.
        Dim filterType0 As String = StringTable.DecodeString(10841)
        Dim filterType9 As String = StringTable.DecodeString(10916)
        Dim filterType1 As String = StringTable.DecodeString(10991)
        Dim filterType2 As String = StringTable.DecodeString(11038)
        Dim filterType5 As String = StringTable.DecodeString(11085)
        Dim filterType6 As String = StringTable.DecodeString(11148)
        Dim filterType7 As String = StringTable.DecodeString(11193)
        Dim filterType8 As String = StringTable.DecodeString(11242)
        Dim filterType10 As String = StringTable.DecodeString(47769)
        Dim filterType12 As String = StringTable.DecodeString(11495)
        Dim filterType13 As String = StringTable.DecodeString(48007)

        ' TextBox1 is emptied and the converter's TextFlag reset once per Open command, not per
        ' file.
        TextBox1.Text = ""
        SampleFileConverter.TextFlag = 0
        ' AppSettings3.IsReady and AppState.IsReady are both cleared here, and nothing in this
        ' handler sets either back to True.
        AppSettings3.IsReady = False
        ' StopRequested is cleared once for the whole batch, not before each file.
        EncoderState.StopRequested = False
        ' LoadSucceeded is set True only here, before the loop. Once any file clears it at 313, it stays
        ' False for the rest of the selection, so later files are read but never shown.
        EncoderState.LoadSucceeded = True

        ' Two filter tables follow. When Int01 is 1 or 32, the lists leave out filterType9;
        ' otherwise they include it. In both tables, the piece for the current Int03 is placed
        ' first, so it is the first entry of the dialog's filter list.
        If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
            ' With Int01 = 1 or 32, an Int03 of 9 is rewritten to 10 in EncoderState itself, so
            ' the change outlasts this handler. For example, Int01 = 32 and Int03 = 9 gives Int03
            ' = 10 and a Filter made of the single decoded string 48054.
            If EncoderState.Int03 = 9 Then EncoderState.Int03 = 10

            ' Int03 = 10 gets one string on its own instead of a joined list.
            If EncoderState.Int03 = 10 Then OpenDialog.Filter = StringTable.DecodeString(48054)

            ' Each ordering in this table joins ten pieces with the separator string from
            ' DecodeString(11732); only the leading piece and the order of the rest change between
            ' Int03 values. An Int03 not listed in either table, such as 3, 4 or 11, leaves
            ' OpenDialog.Filter unchanged.
            If EncoderState.Int03 = 0 Then OpenDialog.Filter = filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 1 Then OpenDialog.Filter = filterType1 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 2 Then OpenDialog.Filter = filterType2 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 5 Then OpenDialog.Filter = filterType5 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 6 Then OpenDialog.Filter = filterType6 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 7 Then OpenDialog.Filter = filterType7 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 8 Then OpenDialog.Filter = filterType8 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 12 Then OpenDialog.Filter = filterType12 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 13 Then OpenDialog.Filter = filterType13 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12
        Else

            ' In this table, Int03 = 10 sets the Filter to the same decoded string as
            ' filterType10. Int03 = 9 is not rewritten here and gets its own ordering with
            ' filterType9 first.
            If EncoderState.Int03 = 10 Then OpenDialog.Filter = StringTable.DecodeString(47769)

            ' Orderings in this table join eleven pieces, because filterType9 is included.
            If EncoderState.Int03 = 0 Then OpenDialog.Filter = filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 1 Then OpenDialog.Filter = filterType1 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 2 Then OpenDialog.Filter = filterType2 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 5 Then OpenDialog.Filter = filterType5 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 6 Then OpenDialog.Filter = filterType6 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 7 Then OpenDialog.Filter = filterType7 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 8 Then OpenDialog.Filter = filterType8 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 9 Then OpenDialog.Filter = filterType9 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType12 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 12 Then OpenDialog.Filter = filterType12 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType13
            If EncoderState.Int03 = 13 Then OpenDialog.Filter = filterType13 & StringTable.DecodeString(11732) & filterType0 & StringTable.DecodeString(11732) & filterType10 & StringTable.DecodeString(11732) & filterType2 & StringTable.DecodeString(11732) & filterType5 & StringTable.DecodeString(11732) & filterType6 & StringTable.DecodeString(11732) & filterType7 & StringTable.DecodeString(11732) & filterType8 & StringTable.DecodeString(11732) & filterType1 & StringTable.DecodeString(11732) & filterType9 & StringTable.DecodeString(11732) & filterType12

        End If
        ' Clearing FileName keeps the previous selection from being offered again in the dialog.
        OpenDialog.FileName = ""

        ' Multiselect lets one Open command load several files in a row; FileNames then holds
        ' every selected path.
        OpenDialog.Multiselect = True

        ' On Cancel the loop is skipped and LoadSucceeded stays True. The block at 341 is then skipped,
        ' but 350-361 still restore the menus and the cursor.
        If OpenDialog.ShowDialog = DialogResult.OK Then
            Dim CurPath As String
            ' IsOpeningFiles stays True for the whole batch and is cleared at 359.
            EncoderState.IsOpeningFiles = True
            ' Each pass handles one file completely (reset, read, check, optional window) before
            ' the next begins. All files share the same EncoderState fields, so a reader's results
            ' hold only until the next pass overwrites them.
            For Each CurPath In OpenDialog.FileNames

                ' Clear the values a reader fills in, so the check at 312 sees only this file's
                ' TotalTraceCount and SampleCount and not the previous file's.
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
                ' Gain and Bias are reset here per file, as well as once before the dialog.
                AppSettings3.Gain = 0
                AppSettings3.Bias = 10000

                tbStop.Visible = True
                ' DoEvents processes pending window messages, so tbStop and the earlier changes
                ' are painted before the reader runs on this same thread.
                Application.DoEvents()

                ' The wait cursor and disabled menus stay in place through the reader call. A
                ' successful single-channel load re-enables the menus right after showing its
                ' window, and the code after the loop re-enables them as well.
                Me.Cursor = Cursors.WaitCursor

                MenuStrip.Enabled = False
                ToolStrip.Enabled = False
                ToolStrip2.Enabled = False

                ' Flag20 is cleared for each file and set True only after the loop, when
                ' LoadSucceeded has ended up False.
                EncoderState.Flag20 = False

                ' GetTempFileName creates an empty temporary file and returns its path.
                ' WorkFilePath is set to such a path for every file, whatever its format.
                EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName
                Dim FileExt As String = System.IO.Path.GetExtension(CurPath)

                ' OpenedFilePath and InputFilePath both hold the full path of the current file,
                ' and Text11 holds its folder.
                EncoderState.OpenedFilePath = CurPath
                EncoderState.InputFilePath = EncoderState.OpenedFilePath
                EncoderState.Text11 = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)

                Dim objFileInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(EncoderState.OpenedFilePath)

                ' _isBusy is cleared before a reader is chosen. Only the branch that calls
                ' DataConverter.LoadHeader sets it True again.
                DataConverter._isBusy = False

                ' The extension includes the leading dot and is lower-cased, so matching ignores
                ' case. An extension that matches no branch runs no reader. TotalTraceCount and SampleCount then
                ' stay 0, and the file is not shown.
                If LCase(FileExt) = StringTable.DecodeString(11735) Then

                    ' Each branch sets exactly one of Flag07..Flag16 True and the rest False, then
                    ' sets SourceFormatCode to a format code. The later code uses these to know which reader
                    ' filled the state.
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
                    AppState.IsLoaded = False

                    ' LoadSampleFile runs synchronously. The TotalTraceCount and SampleCount it
                    ' leaves behind decide whether a window opens for this file.
                    BinaryDataLoader.LoadSampleFile()

                End If
                ' The extension tests are separate If blocks, not ElseIf, so every test is still
                ' evaluated for each file after the chosen reader has run.
                If LCase(FileExt) = StringTable.DecodeString(11744) Then


                    ' When Globals.IsReadOnly is True, this format is refused. The message is
                    ' shown, the cursor is restored and the handler returns at once, so this file
                    ' and any later files in the selection are not read, and the steps after the
                    ' loop do not run.
                    If Globals.IsReadOnly Then

                        Dim result As MsgBoxResult = MsgBox(StringTable.DecodeString(47689), MsgBoxStyle.OkOnly)
                        Me.Cursor = Cursors.Default
                        Exit Sub

                    End If

                    ' Same flag pattern as the branch above, but with Flag08 True.
                    ' SourceFormatCode is 0 for both formats, so Flag07 versus Flag08 is the only
                    ' difference between them in the shared state.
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
                    ' Only this branch sets AppState.IsLoaded True. The branch at 121 sets it
                    ' False, and the other branches leave it as it was.
                    AppState.IsLoaded = True

                    ' LoadHeader reads this format; _isBusy is set True only after it returns.
                    DataConverter.LoadHeader()
                    DataConverter._isBusy = True

                End If

                If LCase(FileExt) = StringTable.DecodeString(11753) Then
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
                    ' The codes used below are 1, 2, 3, 4, 5, 6, 12 and 13, so the numbers jump
                    ' between the last two readers.
                    EncoderState.SourceFormatCode = 1

                    SampleFileConverter.RunConversion()

                End If

                If LCase(FileExt) = StringTable.DecodeString(11762) Then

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

                    ' CalibrationData.Initialize reads this format. The rest of the loop depends
                    ' on it only through the values it leaves in EncoderState.
                    CalibrationData.Initialize()

                End If

                ' Two different extensions lead to the same flags, the same SourceFormatCode 3 and
                ' the same reader.
                If LCase(FileExt) = StringTable.DecodeString(11771) Or LCase(FileExt) = StringTable.DecodeString(11780) Then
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
                    ' The flags are plain assignments, so their order inside the block does not
                    ' matter.
                    EncoderState.Flag15 = False

                    SpectrumFileReader.Initialize()

                End If

                If LCase(FileExt) = StringTable.DecodeString(11791) Then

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
                    ' This branch calls no reader. TotalTraceCount and SampleCount stay at the 0 set at 90-92, so
                    ' such a file always clears LoadSucceeded at 313 and gets no window.
                    EncoderState.SourceFormatCode = 4

                End If

                If LCase(FileExt) = StringTable.DecodeString(11800) Then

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

                    ' BinaryConverter.Convert reads this format.
                    BinaryConverter.Convert()

                End If

                If LCase(FileExt) = StringTable.DecodeString(11809) Then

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

                    ' DataLoader.LoadDataFile reads this format.
                    DataLoader.LoadDataFile()

                End If

                If LCase(FileExt) = StringTable.DecodeString(11816) Then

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
                    EncoderState.SourceFormatCode = 12

                    ' TrackFileProcessor.Execute reads this format.
                    TrackFileProcessor.Execute()

                End If

                If LCase(FileExt) = StringTable.DecodeString(15991) Then

                    EncoderState.Flag07 = False
                    EncoderState.Flag08 = False
                    EncoderState.Flag09 = False
                    EncoderState.Flag10 = False
                    EncoderState.Flag11 = False
                    EncoderState.Flag12 = False
                    EncoderState.Flag13 = False
                    EncoderState.Flag14 = False
                    EncoderState.Flag15 = False
                    EncoderState.Flag16 = True
                    EncoderState.SourceFormatCode = 13

                    ' ReportDataLoader.LoadReportData reads this format. It is the last test, so
                    ' after it the counts are checked.
                    ReportDataLoader.LoadReportData()

                End If

                ' A file counts as holding data only when both TotalTraceCount and SampleCount are positive. For
                ' example, TotalTraceCount = 3 with SampleCount = 0 clears LoadSucceeded.
                If EncoderState.TotalTraceCount <= 0 Or EncoderState.SampleCount <= 0 Then
                    ' Example with three files: A with counts 5 and 100 gets a window, B with
                    ' counts 0 and 0 clears the flag, and C with counts 5 and 100 is read but gets
                    ' no window; Flag20 then ends up True.
                    EncoderState.LoadSucceeded = False
                End If

                If EncoderState.LoadSucceeded Then

                    ' A FileChannelCount of 0 is treated as 1. Any other value besides 1 opens no window,
                    ' and the menus stay off until 350.
                    If EncoderState.FileChannelCount = 0 Then EncoderState.FileChannelCount = 1

                    ' FileChannelCount is not cleared with the other per-file fields, so a value
                    ' left by an earlier file is used when this file's reader does not set it. For
                    ' example, a count of 2 opens no window and leaves the menus disabled until
                    ' after the loop.
                    If EncoderState.FileChannelCount = 1 Then

                        ' LastOpenedChildForm is replaced for each file. Windows from earlier files stay open
                        ' as MDI children of this form.
                        EncoderState.LastOpenedChildForm = New MainForm
                        ' Setting MdiParent before Show makes the window open inside this form's
                        ' client area.
                        EncoderState.LastOpenedChildForm.MdiParent = Me


                        ' The window title and OpenedFileName are the file name without its folder.
                        EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
                        ' OpenedFileName is set only when a window opens, so after a failed file
                        ' it still names the last file that was shown.
                        EncoderState.OpenedFileName = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
                        EncoderState.LastOpenedChildForm.Show()
                        ' BringToFront is called on this parent form, not on the new child.
                        Me.BringToFront()
                        ' ReadOnlyCopyPath was cleared at 86, so this deletes only a file that this file's
                        ' reader named.
                        If Not EncoderState.ReadOnlyCopyPath = "" Then Kill(EncoderState.ReadOnlyCopyPath)
                        ' The menus are enabled after each shown file, and the next pass disables
                        ' them again before its reader runs.
                        MenuStrip.Enabled = True
                        ToolStrip.Enabled = True
                        ToolStrip2.Enabled = True
                        ' AddToRecentFiles is called only for files that got a window.
                        AddToRecentFiles()

                    End If
                End If
            Next
        End If

        ' LoadSucceeded is False here when the last file it was checked for had no data. Flag20 then
        ' marks that state.
        If Not EncoderState.LoadSucceeded Then
            ' Flag20 True records that the batch ended with LoadSucceeded False. The menus are
            ' enabled and the status bar is cleared here, and DoEvents lets those changes paint.
            EncoderState.Flag20 = True
            MenuStrip.Enabled = True
            ToolStrip.Enabled = True
            ToolStrip2.Enabled = True
            CleaseStatusBar()

            Application.DoEvents()
        End If
        ' These steps run after a cancel, after a full loop and after failed files; they repeat
        ' the enables in the block above.
        MenuStrip.Enabled = True
        ToolStrip.Enabled = True
        ToolStrip2.Enabled = True

        ' tbFileInfo, btRulerSettings and btnPalette are enabled even when no file opened,
        ' including when the dialog was cancelled.
        tbFileInfo.Enabled = True

        btRulerSettings.Enabled = True
        btnPalette.Enabled = True

        ' IsOpeningFiles returns to False only here, after the whole batch.
        EncoderState.IsOpeningFiles = False

        ' The wait cursor set for each file stays in place until this point.
        Me.Cursor = Cursors.Default

    End Sub

End Class
End Namespace
