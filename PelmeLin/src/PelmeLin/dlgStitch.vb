' Lets the user join a second trace file onto the one already open, end to end, into a new
' temporary file that opens in a fresh child window. On load, the dialog copies the open file's
' data path, name and metrics from EncoderState. Button2 then picks a second file and loads it
' through the loader that matches its extension; whatever WorkFilePath and metrics the loader
' leaves behind are captured as the second file's. OK runs CompareFiles, which requires equal
' sample count, equal formatted time range and an equal SampleBitDepth value before StitchFiles
' copies both files' records in the order chosen by the radio buttons. The second file's fields
' are assigned only after a successful load in Button2_Click, so that load must come before OK has
' anything to compare.
Imports System.IO
Imports App
Namespace PelmeLin
Public Class dlgStitch
    ''' <summary>
    ''' Output stream for the stitched file. StitchFiles opens it on dirTemp2 and closes it after
    ''' both inputs are copied.
    ''' </summary>
    Dim typeFile As FileStream
    ''' <summary>
    ''' Byte index used by every four-byte write loop in StitchFiles, running from 0 to 3 over
    ''' abInt.
    ''' </summary>
    Dim tf As Long
    ''' <summary>
    ''' Holds the four bytes of one Single from BitConverter.GetBytes, rewritten before each value
    ''' is written.
    ''' </summary>
    Dim abInt() As Byte
    ''' <summary>
    ''' Data path of the file that was open when the dialog loaded, taken from WorkFilePath.
    ''' StitchFiles opens it as binary trace records.
    ''' </summary>
    Dim DirOriginal As String
    Dim DirTemp As String
    ''' <summary>
    ''' Trace counts that set the upper bound of each copy loop in StitchFiles. Their sum scales the
    ''' progress bar.
    ''' </summary>
    Dim tracesOriginal As Long
    Dim tracesTemp As Long
    ''' <summary>
    ''' samplesOriginal sets the record size for both input files in StitchFiles. CompareFiles only
    ''' lets the stitch run when samplesTemp equals it.
    ''' </summary>
    Dim samplesOriginal As Int16
    Dim samplesTemp As Int16
    ''' <summary>
    ''' Time range values. CompareFiles compares them after formatting, not as raw Singles.
    ''' </summary>
    Dim dzOriginal As Single
    Dim dzTemp As Single
    Dim nameOriginal As String
    Dim nameTemp As String
    ''' <summary>
    ''' Both fields hold EncoderState.SampleBitDepth and must match for CompareFiles to call
    ''' StitchFiles.
    ''' </summary>
    Dim ntracesOriginal As Int16
    Dim ntracesTemp As Int16
    ''' <summary>
    ''' Path of the stitched output temp file. After the copy it becomes EncoderState.WorkFilePath
    ''' for the new child window.
    ''' </summary>
    Dim dirTemp2 As String

    ''' <summary>
    ''' The open file's name, path and metrics must be copied here. Button2_Click clears WorkFilePath and
    ''' OpenedFilePath, and loading the second file rewrites SampleCount, TimeRangeNs, SampleBitDepth and TotalTraceCount.
    ''' </summary>
    Private Sub dlgStitch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Captions are localized first, so the dialog never shows its designer text.
        rtForm()

        ' Resets the bar to a 0–100 range. StitchFiles later rescales it to the combined trace
        ' count.
        PrBar.Minimum = 0
        PrBar.Maximum = 100
        PrBar.Value = 0
        ' Shows the file panel at its working position and parks the spinner off-screen.
        ' Button2_Click swaps the two while a load runs and swaps them back on success.
        Panel1.Left = 13
        Panel1.Top = 133
        Panel1.Visible = True


        PictureBox1.Visible = False
        PictureBox1.Left = -200
        PictureBox1.Top = 800

        Dim myCulture As New System.Globalization.CultureInfo("nl-BE")

        ' Makes nl-BE, whose decimal separator is a comma, the application-wide default thread
        ' culture. The Format and CSng calls in this dialog depend on the culture in effect.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = myCulture

        ' Snapshot of the open file, taken before Button2_Click clears and overwrites these shared
        ' values.
        DirOriginal = EncoderState.WorkFilePath
        Label1.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        nameOriginal = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        ' CShort raises an overflow error if SampleCount is outside the Int16 range, so counts
        ' above 32767 cannot reach this field.
        samplesOriginal = CShort(EncoderState.SampleCount)
        dzOriginal = EncoderState.TimeRangeNs
        ntracesOriginal = EncoderState.SampleBitDepth
        tracesOriginal = EncoderState.TotalTraceCount

    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Stops the spinner animation before the dialog closes.
        Timer1.Enabled = False
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The ten filter strings come from StringTable. The order in which they are concatenated
        ' below decides which one the file dialog offers first.
        Dim strFilter1 As String = StringTable.DecodeString(10841)
        Dim strFilter2 As String = StringTable.DecodeString(10916)
        Dim strFilter3 As String = StringTable.DecodeString(10991)
        Dim strFilter4 As String = StringTable.DecodeString(64457)
        Dim strFilter5 As String = StringTable.DecodeString(11085)
        Dim strFilter6 As String = StringTable.DecodeString(11148)
        Dim strFilter7 As String = StringTable.DecodeString(11193)
        Dim strFilter8 As String = StringTable.DecodeString(11242)
        Dim strFilter9 As String = StringTable.DecodeString(11281)
        Dim strFilter10 As String = StringTable.DecodeString(11495)


        ' Shared load state is reset so paths from the previously opened file do not carry into
        ' the new load. LoadSucceeded starts True and only a loader that fails sets it False.
        My.Forms.MDIParent1.TextBox1.Text = ""
        SampleFileConverter.TextFlag = 0
        EncoderState.ReadOnlyCopyPath = ""
        EncoderState.WorkFilePath = ""
        EncoderState.OpenedFilePath = ""
        EncoderState.StopRequested = False
        EncoderState.LoadSucceeded = True
        Dim ext As String


        Dim openDz As New OpenFileDialog()
        Dim strSep As String = StringTable.DecodeString(11732)
        ' Int03 chooses which filter is placed first and so is selected when the dialog opens.
        ' Value 10 uses a separate single filter. Any value not tested here leaves Filter at its
        ' default.
        If EncoderState.Int03 = 10 Then
            openDz.Filter = StringTable.DecodeString(11542)
        End If
        If EncoderState.Int03 = 0 Then
            openDz.Filter = strFilter1 & strSep & strFilter9 & strSep & strFilter2 & strSep & strFilter4 & strSep & strFilter5 & strSep & strFilter6 & strSep & strFilter7 & strSep & strFilter8 & strSep & strFilter3 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 1 Then
            openDz.Filter = strFilter3 & strSep & strFilter9 & strSep & strFilter1 & strSep & strFilter2 & strSep & strFilter5 & strSep & strFilter6 & strSep & strFilter7 & strSep & strFilter8 & strSep & strFilter4 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 2 Then
            openDz.Filter = strFilter4 & strSep & strFilter9 & strSep & strFilter1 & strSep & strFilter2 & strSep & strFilter5 & strSep & strFilter6 & strSep & strFilter7 & strSep & strFilter8 & strSep & strFilter3 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 5 Then
            openDz.Filter = strFilter5 & strSep & strFilter9 & strSep & strFilter1 & strSep & strFilter2 & strSep & strFilter4 & strSep & strFilter6 & strSep & strFilter7 & strSep & strFilter8 & strSep & strFilter3 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 6 Then
            openDz.Filter = strFilter6 & strSep & strFilter9 & strSep & strFilter7 & strSep & strFilter3 & strSep & strFilter4 & strSep & strFilter5 & strSep & strFilter1 & strSep & strFilter2 & strSep & strFilter8 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 7 Then

            openDz.Filter = strFilter7 & strSep & strFilter9 & strSep & strFilter6 & strSep & strFilter3 & strSep & strFilter4 & strSep & strFilter5 & strSep & strFilter1 & strSep & strFilter2 & strSep & strFilter8 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 8 Then
            openDz.Filter = strFilter8 & strSep & strFilter9 & strSep & strFilter7 & strSep & strFilter6 & strSep & strFilter3 & strSep & strFilter4 & strSep & strFilter5 & strSep & strFilter1 & strSep & strFilter2 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 9 Then
            openDz.Filter = strFilter2 & strSep & strFilter9 & strSep & strFilter1 & strSep & strFilter4 & strSep & strFilter5 & strSep & strFilter6 & strSep & strFilter7 & strSep & strFilter8 & strSep & strFilter3 & strSep & strFilter10
        End If
        If EncoderState.Int03 = 12 Then
            openDz.Filter = strFilter10 & strSep & strFilter9 & strSep & strFilter1 & strSep & strFilter4 & strSep & strFilter5 & strSep & strFilter6 & strSep & strFilter7 & strSep & strFilter8 & strSep & strFilter3 & strSep & strFilter2
        End If


        ' If the file dialog is cancelled, everything down to the LoadSucceeded check is skipped.
        ' LoadSucceeded is still True then, so only the final main-window enables and the cursor
        ' reset run, and WorkFilePath and OpenedFilePath stay cleared.
        If openDz.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Shows the main window's stop button and pumps messages so it paints before the
            ' possibly long load starts.
            My.Forms.MDIParent1.tbStop.Visible = True
            Application.DoEvents()

            Me.Cursor = Cursors.WaitCursor
            ' Menus and toolbar of the main window are disabled for the duration of the load. They
            ' are re-enabled in both the success and the failure paths below.
            My.Forms.MDIParent1.MenuStrip.Enabled = False
            My.Forms.MDIParent1.ToolStrip.Enabled = False

            EncoderState.Flag20 = False

            ' A fresh temp path is put in WorkFilePath before the loader runs. Whatever WorkFilePath holds
            ' after loading becomes DirTemp, which StitchFiles reads as the second file's trace
            ' data.
            EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName
            Dim tmFileN = My.Computer.FileSystem.GetName(EncoderState.WorkFilePath)

            ext = System.IO.Path.GetExtension(openDz.FileName)
            ' OpenedFilePath keeps the picked path for display. InputFilePath is the path the
            ' loaders read, and Text11 receives its parent folder.
            EncoderState.OpenedFilePath = openDz.FileName
            EncoderState.InputFilePath = EncoderState.OpenedFilePath
            EncoderState.Text11 = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)

            ' Check if the file is Read-Only
            Dim fooInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(EncoderState.OpenedFilePath)

            ' A read-only pick is copied to a fixed temp path, and the copy's ReadOnly is cleared.
            ' InputFilePath then points to the copy, while OpenedFilePath keeps the picked path whose name is
            ' shown. A failed copy is ignored.
            If fooInfo.IsReadOnly Then
                EncoderState.ReadOnlyCopyPath = EncoderState.StartupFolder & "\temp\tmpSelectedFile.dz"
                Try
                    System.IO.File.Copy(EncoderState.OpenedFilePath, EncoderState.ReadOnlyCopyPath, True)

                Catch ex As Exception

                End Try
                Dim newfooInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(EncoderState.ReadOnlyCopyPath)
                newfooInfo.IsReadOnly = False
                EncoderState.InputFilePath = EncoderState.ReadOnlyCopyPath

            End If

            ' Both buttons are disabled so a second load or a stitch cannot start while this load
            ' runs.
            Button2.Enabled = False
            OK_Button.Enabled = False


            ' Hides the file panel and moves the spinner into view. Timer1 then cycles its images.
            Panel1.Left = -200
            Panel1.Top = 800
            Panel1.Visible = False

            PictureBox1.Left = 87
            PictureBox1.Top = 128
            PictureBox1.Visible = True
            Timer1.Enabled = True

            ' Extensions are compared lowercased, so matching ignores case. Each branch sets one
            ' of Flag07–Flag15 True and a matching SourceFormatCode code before its loader runs.
            If LCase(ext) = ".dz" Then

                EncoderState.Flag07 = True
                EncoderState.Flag08 = False
                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag15 = False
                EncoderState.SourceFormatCode = 0
                BinaryDataLoader.LoadSampleFile()
            End If
            If LCase(ext) = ".dt" Then

                ' For .dt files, Int01 values 1 or 32 show a message and return from the handler
                ' immediately, skipping the metric capture and every restore step further down.
                If EncoderState.Int01 = 1 Or
                   EncoderState.Int01 = 32 Then
                    Dim iResp As MsgBoxResult
                    iResp = MsgBox(StringTable.DecodeString(47606), MsgBoxStyle.OkOnly)
                    Me.Cursor = Cursors.Default
                    Exit Sub
                Else
                    EncoderState.Flag07 = False
                    EncoderState.Flag08 = True
                    EncoderState.Flag09 = False
                    EncoderState.Flag10 = False
                    EncoderState.Flag11 = False
                    EncoderState.Flag12 = False
                    EncoderState.Flag13 = False
                    EncoderState.Flag15 = False
                    EncoderState.Flag14 = False
                    EncoderState.SourceFormatCode = 0
                    ' LoadHeader runs first, and _isBusy is set True after it returns.
                    DataConverter.LoadHeader()
                    DataConverter._isBusy = True
                End If
            End If
            If LCase(ext) = ".trd" Then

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
                EncoderState.SourceFormatCode = 1
                SampleFileConverter.RunConversion()
            End If

            If LCase(ext) = ".trd1" Then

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
                EncoderState.SourceFormatCode = 2
                CalibrationData.Initialize()
            End If

            If LCase(ext) = StringTable.DecodeString(11771) Or LCase(ext) = StringTable.DecodeString(11780) Then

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
                SpectrumFileReader.Initialize()
            End If

            ' This branch sets the flags and SourceFormatCode 4 but calls no loader, so the
            ' metrics read below are whatever EncoderState already holds.
            If LCase(ext) = StringTable.DecodeString(11791) Then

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
                EncoderState.SourceFormatCode = 4
            End If

            If LCase(ext) = StringTable.DecodeString(11800) Then

                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = True
                EncoderState.Flag14 = False
                EncoderState.Flag07 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
                EncoderState.SourceFormatCode = 5
                BinaryConverter.Convert()
            End If

            If LCase(ext) = StringTable.DecodeString(11809) Then

                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = True
                EncoderState.Flag07 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = False
                EncoderState.SourceFormatCode = 6
                DataLoader.LoadDataFile()
            End If

            If LCase(ext) = StringTable.DecodeString(11816) Then

                EncoderState.Flag09 = False
                EncoderState.Flag10 = False
                EncoderState.Flag11 = False
                EncoderState.Flag12 = False
                EncoderState.Flag13 = False
                EncoderState.Flag14 = False
                EncoderState.Flag07 = False
                EncoderState.Flag08 = False
                EncoderState.Flag15 = True
                EncoderState.SourceFormatCode = 12
                TrackFileProcessor.Execute()
            End If

            ' LoadSucceeded is set True before loading. Only if it is still True are the second file's
            ' metrics taken and OK enabled.
            If EncoderState.LoadSucceeded = True Then
                ' Metrics of the just-loaded file, read from the same EncoderState members that
                ' dlgStitch_Load read for the original file.
                samplesTemp = CShort(EncoderState.SampleCount)
                ' The time range is formatted with a StringTable pattern and parsed back with
                ' CSng. Both steps use the current culture, so dzTemp keeps only the precision
                ' that pattern prints.
                dzTemp = CSng(Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620)))
                ntracesTemp = EncoderState.SampleBitDepth
                tracesTemp = EncoderState.TotalTraceCount

                ' ReadOnlyCopyPath is non-empty only when a read-only copy was made, so the copy is deleted
                ' once its metrics are read.
                If EncoderState.ReadOnlyCopyPath <> "" Then FileSystem.Kill(EncoderState.ReadOnlyCopyPath)

                My.Forms.MDIParent1.MenuStrip.Enabled = True
                My.Forms.MDIParent1.ToolStrip.Enabled = True

                ' The loader's WorkFilePath now points at the second file's trace data, which
                ' StitchFiles reads.
                DirTemp = EncoderState.WorkFilePath
                Label2.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
                ' Obtener Nombre archivo cargado
                nameTemp = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

                Panel1.Left = 13
                Panel1.Top = 133
                Panel1.Visible = True

                PictureBox1.Left = -200
                PictureBox1.Top = 800
                PictureBox1.Visible = False
                ' Restores the panel and stops the spinner, then re-enables both buttons so OK can
                ' compare and stitch.
                Timer1.Enabled = False

                Button2.Enabled = True
                OK_Button.Enabled = True

            End If
        End If
        ' If LoadSucceeded is False, the panel stays hidden and Button2 and OK stay disabled. Only the
        ' main window's menus are restored.
        If EncoderState.LoadSucceeded = False Then
            EncoderState.Flag20 = True
            My.Forms.MDIParent1.MenuStrip.Enabled = True
            My.Forms.MDIParent1.ToolStrip.Enabled = True
        End If
        ' These three main-window controls are enabled whether the load succeeded, failed or was
        ' cancelled.
        My.Forms.MDIParent1.tbFileInfo.Enabled = True
        My.Forms.MDIParent1.btRulerSettings.Enabled = True
        My.Forms.MDIParent1.btnPalette.Enabled = True

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Localizes each caption by putting a key into StatusMessages.StatusText, calling Show2 and
    ''' reading Value2. Every control's key comes from its Tag, except the window title, which uses
    ''' a literal key. Value2 is shared, so each read must follow its own Show2.
    ''' </summary>
    Private Sub rtForm()

        StatusMessages.StatusText = "20411"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Label3.Tag)
        StatusMessages.Show2()
        Me.Label3.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Label4.Tag)
        StatusMessages.Show2()
        Me.Label4.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button2.Tag)
        StatusMessages.Show2()
        Me.Button2.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Order12Radio.Tag)
        StatusMessages.Show2()
        Me.Order12Radio.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Order21Radio.Tag)
        StatusMessages.Show2()
        Me.Order21Radio.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(OK_Button.Tag)
        StatusMessages.Show2()
        Me.OK_Button.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Cancel_Button.Tag)
        StatusMessages.Show2()
        Me.Cancel_Button.Text = StatusMessages.Value2

    End Sub
    ''' <summary>
    ''' OK does not close the dialog itself. StitchFiles closes it on success; on a mismatch the
    ''' dialog stays open.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        CompareFiles()

    End Sub

    ''' <summary>
    ''' Calls StitchFiles only when sample count, formatted time range and the SampleBitDepth fields
    ''' all agree. Otherwise it shows a critical message listing each attribute that differs.
    ''' </summary>
    Private Sub CompareFiles()
        Dim bMatch As Boolean = False
        If samplesOriginal = samplesTemp Then
            ' The time ranges are compared as strings formatted with the same pattern, so values
            ' that differ only below that pattern's precision count as equal.
            If Format(dzOriginal, StringTable.DecodeString(21587)) = Format(dzTemp, StringTable.DecodeString(21587)) Then
                If ntracesOriginal = ntracesTemp Then
                    bMatch = True
                    StitchFiles()
                    Exit Sub
                End If
            End If
        End If
        ' Each differing attribute appends its own localized line to strMsg, so the message can
        ' list one, two or three mismatches.
        Dim strMsg As String = ""
        Dim strLine As String
        If Not (samplesOriginal = samplesTemp) Then
            StatusMessages.StatusText = StringTable.DecodeString(64504)
            StatusMessages.Show2()
            strLine = StringTable.DecodeString(3773) & StatusMessages.Value2
            strMsg = strMsg & StringTable.DecodeString(3773) & strLine
        End If
        ' This check compares the raw Single values, not the formatted strings used in the match
        ' test above.
        If Not (dzOriginal = dzTemp) Then
            StatusMessages.StatusText = StringTable.DecodeString(64519)
            StatusMessages.Show2()
            strLine = StringTable.DecodeString(64534) & StatusMessages.Value2
            strMsg = strMsg & StringTable.DecodeString(3773) & strLine
        End If
        If Not (ntracesOriginal = ntracesTemp) Then
            StatusMessages.StatusText = StringTable.DecodeString(64539)
            StatusMessages.Show2()
            strLine = StringTable.DecodeString(64534) & StatusMessages.Value2
            strMsg = strMsg & StringTable.DecodeString(3773) & strLine
        End If
        StatusMessages.StatusText = StringTable.DecodeString(64554)
        StatusMessages.Show2()
        Dim iResp As MsgBoxResult = MsgBox(StatusMessages.Value2 & strMsg, MsgBoxStyle.Critical)
        ' Only the displayed name is cleared. DirTemp and the Temp metrics keep their values, so
        ' pressing OK again compares the same data.
        Label2.Text = ""
    End Sub

    ''' <summary>
    ''' Copies every whole record of the first file, then every whole record of the second, into a
    ''' new temp file. It then opens a child MainForm on that file and closes the dialog with OK.
    ''' </summary>
    Private Sub StitchFiles()
        ' Any runtime error from here on is skipped and execution continues with the next
        ' statement.
        On Error Resume Next
        Dim strFirst, strSecond As String
        Dim lTraces1, lTraces2 As Long
        Dim strTitle As String
        ' Order12Radio puts the original file first. Otherwise the newly loaded file comes first,
        ' and the title joins the two names in the same order.
        If Order12Radio.Checked Then
            strFirst = DirOriginal
            strSecond = DirTemp
            lTraces1 = tracesOriginal
            lTraces2 = tracesTemp
            strTitle = nameOriginal & StringTable.DecodeString(64569) & nameTemp
        Else
            strFirst = DirTemp
            strSecond = DirOriginal
            lTraces1 = tracesTemp
            lTraces2 = tracesOriginal
            strTitle = nameTemp & StringTable.DecodeString(64569) & nameOriginal
        End If
        Dim lTrace, lIndex, lPos, lTotalTraces As Long
        Dim lWritten As Long = 0
        ' A record is the sample values plus four trailing Singles. For 512 samples that is 516
        ' values (indices 0 to 515), or 2064 bytes.
        Dim iUpper As Integer = samplesOriginal + 4 - 1
        Dim sTrace(iUpper) As Single
        Dim j As Integer
        Dim fValue As Single
        Dim iFile1 As Integer = FreeFile()
        ' The first input is opened with legacy VB file I/O in Binary mode. Its 1-based positions
        ' are used with FileGet and LOF below.
        FileOpen(iFile1, strFirst, OpenMode.Binary)
        ' A fresh temp file receives the output; it later becomes WorkFilePath.
        dirTemp2 = My.Computer.FileSystem.GetTempFileName
        typeFile = File.OpenWrite(dirTemp2)
        lTotalTraces = tracesOriginal + tracesTemp
        PrBar.Minimum = 0
        ' The bar's maximum is twice the combined trace count. For 300 plus 200 traces it is 1000.
        PrBar.Maximum = CInt(lTotalTraces * 2)
        PrBar.Value = 1
        Dim iFile2 As Integer
        For lTrace = 0 To lTraces1 - 1
            Application.DoEvents()
            ' The bar is advanced only in this first-file loop.
            PrBar.Value = CInt(lWritten)
            ' 1-based byte offset of record lTrace. With 512 samples, record 2 starts at 2 × 2064
            ' + 1 = 4129.
            lPos = lTrace * ((samplesOriginal + 4) * 4) + 1
            ' Copying stops at the first record that would run past the end of the file, so a
            ' trailing partial record is never read.
            If lPos + (samplesOriginal + 4) * 4 - 1 > LOF(iFile1) Then
                Exit For
            End If
            ' Fills the whole sTrace array, one record, starting at lPos.
            FileGet(iFile1, sTrace, lPos)
            ' Each sample is written as four bytes in the machine's byte order from BitConverter.
            For j = 0 To samplesOriginal - 1
                fValue = sTrace(j)
                abInt = BitConverter.GetBytes(fValue)
                For tf = 0 To 3
                    typeFile.WriteByte(abInt(CInt(tf)))
                Next
            Next
            ' The first three trailing values are copied unchanged.
            lIndex = samplesOriginal
            fValue = sTrace(CInt(lIndex))
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            lIndex = samplesOriginal + 1
            fValue = sTrace(CInt(lIndex))
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            lIndex = samplesOriginal + 2
            fValue = sTrace(CInt(lIndex))
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            ' The fourth trailing value of every output record is written as zero instead of being
            ' copied.
            fValue = 0
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            ' Counts records actually written. The second loop continues this count.
            lWritten = lWritten + 1
        Next
        FileClose(iFile1)
        iFile2 = FreeFile()
        ' The second file is read with the same samplesOriginal record size; CompareFiles has
        ' already required samplesTemp to equal it.
        FileOpen(iFile2, strSecond, OpenMode.Binary)
        For lTrace = 0 To lTraces2 - 1
            Application.DoEvents()
            lPos = lTrace * ((samplesOriginal + 4) * 4) + 1
            If lPos + (samplesOriginal + 4) * 4 - 1 > LOF(iFile2) Then
                Exit For
            End If
            FileGet(iFile2, sTrace, lPos)
            For j = 0 To samplesOriginal - 1
                fValue = sTrace(j)
                abInt = BitConverter.GetBytes(fValue)
                For tf = 0 To 3
                    typeFile.WriteByte(abInt(CInt(tf)))
                Next
            Next
            lIndex = samplesOriginal
            fValue = sTrace(CInt(lIndex))
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            lIndex = samplesOriginal + 1
            fValue = sTrace(CInt(lIndex))
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            lIndex = samplesOriginal + 2
            fValue = sTrace(CInt(lIndex))
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            fValue = 0
            abInt = BitConverter.GetBytes(fValue)
            For tf = 0 To 3
                typeFile.WriteByte(abInt(CInt(tf)))
            Next
            lWritten = lWritten + 1
        Next
        Me.Cursor = Cursors.WaitCursor
        FileClose(iFile2)
        ' The output stream is closed before the child window is created, so all its bytes are
        ' written to the file first.
        typeFile.Close()
        ' lWritten counts records actually copied from both files, so TotalTraceCount can be smaller than
        ' lTotalTraces when a file was short.
        EncoderState.TotalTraceCount = CInt(lWritten)
        ' Shrinks the record buffer once copying is done.
        ReDim sTrace(0)
        ' The stitched temp file becomes the data path (WorkFilePath) before the new MDI child is shown.
        EncoderState.LastOpenedChildForm = New MainForm()
        EncoderState.WorkFilePath = dirTemp2
        EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
        ' The new child's Tag receives the current OpenViewCount.
        EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
        EncoderState.LastOpenedChildForm.Text = strTitle
        EncoderState.LastOpenedChildForm.Show()
        Me.Cursor = Cursors.Default
        OK_Button.Enabled = True
        ' Setting DialogResult to OK before Close is what the caller sees as a completed stitch.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Advances the loading spinner one frame per tick while Timer1 is enabled.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Static IMG_ID% = 0
        ' The static counter wraps with Mod. With 8 images, frame 7 is followed by frame 0.
        IMG_ID = (IMG_ID + 1) Mod SpinnerImages.Images.Count
        PictureBox1.Image = SpinnerImages.Images(IMG_ID)
    End Sub
End Class
End Namespace
