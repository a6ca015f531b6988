' A dialog that, on load, hides itself, sets the default culture for new threads, clears its lists
' and fills a macro list from a folder before showing itself. Picked files go into lstFilePathReal
' as full paths and, through Button2, into lstFiles as bare names. ProcessSelectedFiles walks
' lstFilePathReal, picks a reader by each file's extension, and copies what that reader left in
' EncoderState into per-file arrays indexed like the list. The dialog and the readers exchange
' values through shared module objects such as EncoderState, StatusMessages and SignalBuffers, so
' a reader must finish before its values are copied.
Imports System.IO
Imports System.Globalization
Imports App

Namespace PelmeLin
Partial Public Class dlgBath
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles Load; the form stays hidden while its text, lists and progress bar are reset, and is
    ''' shown only after LoadMacroList has filled the macro list.
    ''' </summary>
    Private Sub ResetFormState(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Visible = False
        Label3.Text = ""

        StatusMessages.StatusText = StringTable.DecodeString(16959)
        StatusMessages.Show2()

        Dim ci As New CultureInfo(StringTable.DecodeString(7128))

        ' DefaultThreadCurrentCulture applies to threads started afterwards; it does not change
        ' the culture of the thread already running this handler.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = ci

        Me.Text = StatusMessages.Value2

        Call LocalizeControls()

        lstTempP.Items.Clear()
        lstMacro.Items.Clear()
        lstMacro2.Items.Clear()
        ListBox2.Items.Clear()
        lstFiles.Items.Clear()
        lstFilePathReal.Items.Clear()

        txtPath.Text = AppState.ProjectPath
        OK_Button.Enabled = True

        ' A ProgressBar throws if Value is set outside Minimum..Maximum, so code that later steps
        ' Value depends on the Maximum in force at that time.
        pbFunction.Maximum = 1
        pbFunction.Minimum = 0
        pbFunction.Value = 0

        lblFileN.Text = ""
        FunctionLabel.Text = ""


        ' If the stored project folder no longer exists, the path box is left empty rather than
        ' showing a stale path.
        If Not Directory.Exists(AppState.ProjectPath) Then
            txtPath.Text = ""
        End If

        Call LoadMacroList()

        Me.Visible = True

	End Sub

	Private Sub LoadMacroList()

		' RunFlags.MacroPath must name an existing folder, because GetFiles throws when it does
		' not, and nothing here catches that.
		Dim di As New DirectoryInfo(RunFlags.MacroPath)
		Dim aryFi As FileInfo() = di.GetFiles()
		Dim fi As FileInfo
		Dim strTemp As String, strFileN As String

		For Each fi In aryFi
			' For example, "Survey.Mac" is listed as "Survey", while "Survey.txt" is skipped.
			If Path.GetExtension(fi.Name) = ".Mac" Then
				strTemp = fi.Name
				' Replace removes every ".Mac" in the name, not only the extension.
				strFileN = strTemp.Replace(".Mac", "")
				Dim idx As Integer = lstMacro.Items.Add(strFileN)
			End If
		Next fi

		' With no macros there is nothing to select, and setting SelectedIndex to 0 on an empty
		' list would throw.
		If lstMacro.Items.Count < 1 Then Exit Sub

		lstMacro.SelectedIndex = 0


	End Sub

	Private Sub BrowseForFiles()

		OP.FileName = ""
		OP.Multiselect = True

		' If the dialog is cancelled, nothing is added, but the status text, label and OK button
		' are still refreshed below.
		If OP.ShowDialog = DialogResult.OK Then

			' After the loop, InputFilePath holds the last picked path.
			EncoderState.IsOpeningFiles = True
			Dim strFileN As String, i As Integer

			For Each strFileN In OP.FileNames

				EncoderState.InputFilePath = strFileN
				i = lstFilePathReal.Items.Add(strFileN)
				pbFunction.Value = pbFunction.Value + 1
			Next strFileN

		End If


		StatusMessages.StatusText = StringTable.DecodeString(16983)
		StatusMessages.Show2()
		StatusMessages.PreviousMessage = StatusMessages.Value2

		' The count comes from lstFiles, which this method never fills, so it does not include the
		' paths just added to lstFilePathReal.
		Label3.Text = StatusMessages.PreviousMessage & ": " & lstFiles.Items.Count

		pbFunction.Value = 0
		OK_Button.Enabled = True

	End Sub

	Private Sub ProcessSelectedFiles()

		AppState.IsLoaded = True

		' Declared as Short, so more than 32767 listed paths would overflow on the assignment
		' below.
		Dim i As Short
		Dim l1 As String
		Dim l2 As String
		Dim l3 As String
		Dim l4 As String
		Dim l41 As String
		Dim l5 As String
		Dim l6 As String
		Dim strFile As String

		l1 = StringTable.DecodeString(16998)
		l2 = StringTable.DecodeString(10991)
		l3 = StringTable.DecodeString(11038)
		l4 = StringTable.DecodeString(11085)
		l41 = StringTable.DecodeString(11148)
		l5 = StringTable.DecodeString(11193)
		l6 = StringTable.DecodeString(11242)

		'initialize variables
		i = lstFilePathReal.Items.Count - 1
		' ReDim takes an upper bound, so three paths give i = 2 and arrays indexed 0..2. An empty
		' list gives i = -1 and empty arrays. Earlier contents are discarded because Preserve is
		' not used.
		ReDim _counters(i)
		ReDim _byteBuffer(i)
		ReDim _fileTicks(i)
		ReDim _indexList(i)
		ReDim _maximums(i)
		ReDim _levels(i)
		ReDim _frameCounts(i)
		ReDim _counts(i)
		ReDim _lowLevels(i)
		ReDim _midLevels(i)
		ReDim _highLevels(i)
		ReDim _codeA(i)
		ReDim _codes(i)
		ReDim _gains(i)

		'get and read the selected files
		pbFunction.Maximum = lstFilePathReal.Items.Count
		'progressbar alle in der listbox stehenden Anzahl der Daten
		pbFunction.Minimum = 0
		' Maximum equals the number of listed paths, and Value rises once per existing file, so it
		' never passes Maximum. Missing files leave the bar short of full.
		pbFunction.Value = 0

		i = 0
		Dim ext As String

		For i = 0 To lstFilePathReal.Items.Count - 1

			strFile = lstFilePathReal.Items.Item(i)

			' A missing file is skipped entirely, and its slot in every per-file array keeps the
			' type's default value.
			If File.Exists(strFile) Then
				EncoderState.InputFilePath = strFile
				pbFunction.Value = pbFunction.Value + 1
				EncoderState.OpenedFilePath = strFile
				'figure out the type of the data from file extension
				ext = Path.GetExtension(strFile)
				' GetTempFileName creates an empty file on disk and returns its name, so each
				' existing file processed leaves one temp file behind.
				EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
				' The per-file values below are stored only if LoadSucceeded is still set after the
				' matching reader has run.
				EncoderState.LoadSucceeded = True
				' The extension is lowercased and tested against each decoded string with separate
				' If blocks, not ElseIf. Every branch sets all nine flags Flag07..Flag15 with
				' exactly one True. An extension matching none of them sets no flags and calls no
				' reader.
				If LCase(ext) = StringTable.DecodeString(11735) Then
					EncoderState.Flag07 = True
					EncoderState.Flag08 = False
					EncoderState.Flag09 = False
					EncoderState.Flag10 = False
					EncoderState.Flag11 = False
					EncoderState.Flag12 = False
					EncoderState.Flag13 = False
					EncoderState.Flag14 = False
					EncoderState.Flag15 = False
					' This branch and the next both use SourceFormatCode 0; only the Flag07/Flag08
					' pair tells them apart.
					EncoderState.SourceFormatCode = 0
					Call BinaryDataLoader.LoadSampleFile()
				End If
				If LCase(ext) = StringTable.DecodeString(11744) Then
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
					Call DataConverter.LoadHeader()
					' _isBusy is set only after LoadHeader has returned.
					DataConverter._isBusy = True
				End If
				If LCase(ext) = StringTable.DecodeString(11753) Then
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
					Call SampleFileConverter.RunConversion()
				End If
				If LCase(ext) = StringTable.DecodeString(11762) Then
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
					Call CalibrationData.Initialize()
				End If
				' Two different extensions share this branch and SourceFormatCode 3.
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
					Call SpectrumFileReader.Initialize()
				End If
				' This branch only sets the flags and SourceFormatCode; it calls no reader.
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
					Call BinaryConverter.Convert()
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
					Call DataLoader.LoadDataFile()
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
					Call TrackFileProcessor.Execute()
				End If


				If EncoderState.LoadSucceeded Then

					' lstTempP gains an entry only for files that exist and still have LoadSucceeded set,
					' so its indices match the per-file arrays only when no file was skipped.
					Dim a As Integer = lstTempP.Items.Add(EncoderState.WorkFilePath)

					' The narrowing conversions throw OverflowException when a value is out of
					' range; for example, a SampleBitDepth of 256 fails in CByte.
					_counters(i) = CInt(EncoderState.SampleCount)
					_byteBuffer(i) = CByte(EncoderState.SampleBitDepth)
					_fileTicks(i) = EncoderState.LoadedFileLength
					_indexList(i) = CInt(EncoderState.AmplitudeMax)
					_maximums(i) = EncoderState.TotalTraceCount
					_levels(i) = EncoderState.TimeRangeNs
					_frameCounts(i) = CInt(EncoderState.Long07)
					_counts(i) = CInt(EncoderState.ScansPerMeter)
					_lowLevels(i) = EncoderState.Factor08
					_midLevels(i) = EncoderState.Long11
					_highLevels(i) = EncoderState.Long10
					' Both arrays take SampleFileConverter.TraceCount, whichever reader ran for
					' this file.
					_codeA(i) = CShort(SampleFileConverter.TraceCount)
					_codes(i) = CShort(SampleFileConverter.TraceCount)
                    ' DoFastFFT runs before MeanValue is read, so _gains(i) holds the value that
                    ' call leaves in SignalBuffers for this file.
                    DoFastFFT()
					_gains(i) = SignalBuffers.MeanValue

				End If

			End If
		Next i
		Me.lblFileN.Text = ""

		StatusMessages.StatusText = StringTable.DecodeString(16983)
		StatusMessages.Show2()
		StatusMessages.PreviousMessage = StatusMessages.Value2

		' As in BrowseForFiles, the label counts lstFiles entries, not the files processed above.
		Label3.Text = StatusMessages.PreviousMessage & ": " & lstFiles.Items.Count

		pbFunction.Value = 0
		OK_Button.Enabled = True
	End Sub

	''' <summary>
	''' Handles Button2. Each picked file adds its full path to lstFilePathReal and its name without
	''' extension to lstFiles, so both lists grow by one per file.
	''' </summary>
	Private Sub ChooseFilesForListing(sender As Object, e As EventArgs) Handles Button2.Click

		AppState.IsLoaded = True

		Dim i As Short
		Dim l1 As String
		Dim l2 As String
		Dim l3 As String
		Dim l4 As String
		Dim l41 As String
		Dim l5 As String
		Dim l6 As String

		l1 = StringTable.DecodeString(16998)
		l2 = StringTable.DecodeString(10991)
		l3 = StringTable.DecodeString(11038)
		l4 = StringTable.DecodeString(11085)
		l41 = StringTable.DecodeString(11148)
		l5 = StringTable.DecodeString(11193)
		l6 = StringTable.DecodeString(11242)

		' The filter has to be set before ShowDialog for it to apply to this dialog.
		OP.Filter = StringTable.DecodeString(11542)
		OP.FileName = ""
		OP.Multiselect = True

		If OP.ShowDialog = DialogResult.OK Then

			EncoderState.IsOpeningFiles = True
			i = 0
			' OK stays disabled while names are added and is enabled again below, even when the
			' dialog is cancelled.
			OK_Button.Enabled = False
			' i is still 0 here, so the bar's Maximum is 0 and this loop never steps it.
			pbFunction.Maximum = i
			pbFunction.Minimum = 0
			pbFunction.Value = 0
			i = 0

			Dim ext As String, fName As String, strName As String
			Dim strFileN As String

			For Each strFileN In OP.FileNames

				EncoderState.InputFilePath = strFileN
				Dim idx As Integer = lstFilePathReal.Items.Add(strFileN)
				ext = Path.GetExtension(strFileN)
				' A fresh temp file name is taken per picked file, but only the last one stays in
				' WorkFilePath.
				EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
				fName = My.Computer.FileSystem.GetName(strFileN)
				' Replace removes every occurrence of the extension text, so "a.dat.dat" becomes
				' "a". A file with no extension gives an empty ext, and String.Replace throws on
				' an empty search string.
				strName = fName.Replace(ext, "")
				Dim idxName As Integer = lstFiles.Items.Add(strName)
				i += 1
			Next strFileN

		End If

		StatusMessages.StatusText = StringTable.DecodeString(16983)
		StatusMessages.Show2()
		StatusMessages.PreviousMessage = StatusMessages.Value2

		Label3.Text = StatusMessages.PreviousMessage & ": " & lstFiles.Items.Count

		pbFunction.Value = 0
		OK_Button.Enabled = True

	End Sub

End Class
End Namespace
