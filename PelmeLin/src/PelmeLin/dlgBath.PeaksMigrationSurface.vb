' Each routine handles one macro command held in _currentLine. It copies the text between
' _startIndex and the first delimiter, splits it on commas and stores the fields in RunFlags. When
' _listMode is True the command is only described in lstMacro2; otherwise FunctionLabel shows a
' caption and another form's method runs the step. Captions come from StatusMessages by setting
' StatusText, calling Show2 and reading Value2. The caller must set _startIndex first, and each
' call overwrites _endIndex.
Imports App

Namespace PelmeLin
Partial Public Class dlgBath
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Expects seven comma-separated fields. With fewer, sLine is indexed past its end. Fields 0,
	''' 3, 4, 5 and 6 must fit a Byte (0 to 255) or CByte throws.
	''' </summary>
	Private Sub ParseMacroSettings()

		Dim sParameters As String = Nothing
		Dim k As Char
		Dim n As Short
		Dim sLine() As String

		_endIndex = _currentLine.IndexOf(StringTable.DecodeString(17291))
		' With _startIndex 5 and the delimiter at 12, characters 6 through 11 are copied. If the
		' delimiter is missing (IndexOf gives -1) or directly follows _startIndex, the loop never
		' runs and sParameters stays Nothing.
		For n = _startIndex + 1 To _endIndex - 1
			k = _currentLine.Substring(n, 1)
			sParameters = sParameters & k
		Next
		sLine = sParameters.Split(","c)
		RunFlags.bAmplLocalMinMax = CByte(sLine(0))
		RunFlags.AmplMinLocalMinMax = CShort(sLine(1))
		RunFlags.AmplMaxLocalMinMax = CShort(sLine(2))
		RunFlags.TraceNumber = CByte(sLine(3))
		RunFlags.TraceLength = CByte(sLine(4))
		RunFlags.RangeLocalMinMax = CByte(sLine(5))
		RunFlags.iChopLocalMinMax = CByte(sLine(6))
		' List mode first adds a line with the caption. A second line with the trace values
		' follows only when iChopLocalMinMax is 0, 1 or 2, and each of these values picks a
		' different leading caption.
		If _listMode = True Then
			StatusMessages.StatusText = StringTable.DecodeString(18194)
			StatusMessages.Show2()
			StatusMessages.SelectedFolderDescription = StatusMessages.Value2
			lstMacro2.Items.Add(StatusMessages.SelectedFolderDescription)
			StatusMessages.StatusText = StringTable.DecodeString(18209)
			StatusMessages.Show2()
			StatusMessages.LastMessage = StatusMessages.Value2
			StatusMessages.StatusText = StringTable.DecodeString(18224)
			StatusMessages.Show2()
			StatusMessages.Code = StatusMessages.Value2
			StatusMessages.StatusText = StringTable.DecodeString(18239)
			StatusMessages.Show2()
			StatusMessages.Amount = StatusMessages.Value2
			If RunFlags.iChopLocalMinMax = 0 Then
				StatusMessages.StatusText = StringTable.DecodeString(18254)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				lstMacro2.Items.Add(StatusMessages.PreviousMessage & StringTable.DecodeString(17908) & StatusMessages.LastMessage & RunFlags.TraceNumber _
					 & StringTable.DecodeString(17908) & StatusMessages.Code & RunFlags.TraceLength _
					 & StringTable.DecodeString(18269) & StatusMessages.Amount & RunFlags.RangeLocalMinMax)
			End If
			If RunFlags.iChopLocalMinMax = 1 Then
				StatusMessages.StatusText = StringTable.DecodeString(18276)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				lstMacro2.Items.Add(StatusMessages.PreviousMessage & StringTable.DecodeString(17908) & StatusMessages.LastMessage & RunFlags.TraceNumber _
					 & StringTable.DecodeString(17908) & StatusMessages.Code & RunFlags.TraceLength _
					 & StringTable.DecodeString(18269) & StatusMessages.Amount & RunFlags.RangeLocalMinMax)
			End If
			If RunFlags.iChopLocalMinMax = 2 Then
				StatusMessages.StatusText = StringTable.DecodeString(18291)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				lstMacro2.Items.Add(StatusMessages.PreviousMessage & StringTable.DecodeString(17908) & StatusMessages.LastMessage & RunFlags.TraceNumber _
					 & StringTable.DecodeString(17908) & StatusMessages.Code & RunFlags.TraceLength _
					 & StringTable.DecodeString(18269) & StatusMessages.Amount & RunFlags.RangeLocalMinMax)
			End If
		End If
		' RunFlags already holds the parsed values when LocalPeaks.LoadSettings is called.
		If _listMode = False Then
			StatusMessages.StatusText = StringTable.DecodeString(18194)
			StatusMessages.Show2()
			StatusMessages.SelectedFolderDescription = StatusMessages.Value2
			FunctionLabel.Text = StatusMessages.SelectedFolderDescription
			My.Forms.LocalPeaks.LoadSettings()
		End If
	End Sub

	''' <summary>
	''' Reads three fields: a Single into MigrationExpect and two Short values. Only MigrationExpect
	''' appears in the listed text.
	''' </summary>
	Private Sub ParseScaleSettings()

		Dim sParameters As String = Nothing
		Dim k As Char
		Dim n As Short
		Dim sLine() As String

		_endIndex = _currentLine.IndexOf(StringTable.DecodeString(17291))
		For n = _startIndex + 1 To _endIndex - 1
			k = _currentLine.Substring(n, 1)
			sParameters = sParameters & k
		Next
		sLine = sParameters.Split(","c)
		RunFlags.MigrationExpect = CSng(sLine(0))
		RunFlags.MigrationAperture = CShort(sLine(1))
		RunFlags.MigrationGain = CShort(sLine(2))
		If _listMode = True Then
			StatusMessages.StatusText = StringTable.DecodeString(18306)
			StatusMessages.Show2()
			StatusMessages.PreviousMessage = StatusMessages.Value2
			StatusMessages.StatusText = StringTable.DecodeString(13554)
			StatusMessages.Show2()
			StatusMessages.LastMessage = StatusMessages.Value2
			lstMacro2.Items.Add(StatusMessages.PreviousMessage & StringTable.DecodeString(18321) & StatusMessages.LastMessage & StringTable.DecodeString(17901) & RunFlags.MigrationExpect)
		End If
		If _listMode = False Then
			StatusMessages.StatusText = StringTable.DecodeString(18306)
			StatusMessages.Show2()
			StatusMessages.PreviousMessage = StatusMessages.Value2
			FunctionLabel.Text = StatusMessages.PreviousMessage
			My.Forms.Migration.ResetAndRun()
		End If
	End Sub

	''' <summary>
	''' The first field picks the branch. With 0 the static caption is shown. With 1 the second
	''' field goes into dWideScan and the dynamic caption is shown. Any other value leaves
	''' FunctionLabel empty.
	''' </summary>
	Private Sub ShowResult()

		Dim sParameters As String = Nothing
		Dim k As Char
		Dim n As Short
		Dim sLine() As String
		Dim sStaticText, sDynamicText As String

		_endIndex = _currentLine.IndexOf(StringTable.DecodeString(17291))
		For n = _startIndex + 1 To _endIndex - 1
			k = _currentLine.Substring(n, 1)
			sParameters = sParameters & k
		Next
		sLine = sParameters.Split(","c)
		' Both captions are looked up before branching, so Show2 runs twice whichever branch is
		' taken.
		StatusMessages.StatusText = StringTable.DecodeString(18328)
		StatusMessages.Show2()
		sStaticText = StatusMessages.Value2
		StatusMessages.StatusText = StringTable.DecodeString(18343)
		StatusMessages.Show2()
		sDynamicText = StatusMessages.Value2
		' Clearing here means no earlier caption remains when the first field is neither 0 nor 1.
		FunctionLabel.Text = ""
		If CDbl(sLine(0)) = 0 Then
			If _listMode = True Then
				lstMacro2.Items.Add(sStaticText)
			End If
			If _listMode = False Then
				FunctionLabel.Text = sStaticText
				My.Forms.dlgSurface.MAstat()
			End If
		End If
		If CDbl(sLine(0)) = 1 Then
			' Only this branch reads sLine(1), so a command whose first field is 0 may carry a
			' single field.
			RunFlags.dWideScan = CSng(sLine(1))
			If _listMode = True Then
				StatusMessages.StatusText = StringTable.DecodeString(18358)
				StatusMessages.Show2()
				StatusMessages.PreviousMessage = StatusMessages.Value2
				lstMacro2.Items.Add(StatusMessages.PreviousMessage & StringTable.DecodeString(17908) & sDynamicText & StringTable.DecodeString(18373) & RunFlags.dWideScan & StringTable.DecodeString(18157))
			End If
			If _listMode = False Then
				FunctionLabel.Text = sDynamicText
				My.Forms.dlgSurfMan.RefreshSample()
			End If
		End If
	End Sub

End Class
End Namespace
