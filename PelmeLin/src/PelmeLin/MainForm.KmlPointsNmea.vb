' Builds an export file from parallel sample arrays held by the form, then zips it together with
' two companion files. GoogleEarthRepNMEAFormat writes a fixed header from label texts and
' string-table entries. It then walks the samples, converting degree-minute values to decimal
' degrees, thinning and averaging them, and colouring each written point from its
' EncoderState.Factors07 value, before writing a fixed footer. Every written line is its text
' followed by string-table entry 6616. The work folder named by AppSettings3.Title is recreated at
' the start and deleted again after zipping, so no caller can rely on it afterwards.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Class MainForm
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' Reads and modifies shared EncoderState and AppSettings2 values, and overwrites entries of
	''' EncoderState.Factors07 while averaging. Every array indexed inside the loop must reach at
	''' least UBound(_sampleBufferB) - 1.
	''' </summary>
	Sub GoogleEarthRepNMEAFormat()
		Dim DotStyle As String = lblDotStyle.Text
		Dim BStyle As String = lblBStyle.Text
		Dim TrailHead As String = lblTrailH.Text
		Dim PointText As String
		Dim Part1 As String = lblPart1.Text
		Dim Part2 As String = lblPart2.Text
		Dim Part3 As String = lblPart3.Text

		' When AppSettings3 is not ready, the user sees a message, and no folder or file is
		' touched.
		If Not AppSettings3.IsReady Then
			StatusMessages.StatusText = StringTable.DecodeString(27165)
			StatusMessages.Show2()
			MsgBox(StatusMessages.Value2)
			Exit Sub
		End If
		Dim Green As Boolean = False
		' The bar's maximum comes from _sampleBufferA, while the loop runs to
		' UBound(_sampleBufferB) - 1. Setting Value = i therefore needs _sampleBufferA to be at
		' least that long.
		My.Forms.UserGoogle.ProgressIndicator.Maximum = UBound(_sampleBufferA)
		My.Forms.UserGoogle.ProgressIndicator.Minimum = 0
		My.Forms.UserGoogle.ProgressIndicator.Value = 0
		My.Forms.UserGoogle.ProgressIndicator.Visible = True

		' When Short94 is 1, Factor29 and Factor30 replace the upper and lower bounds (Factor25,
		' Factor26) that the colour scale and the Green test use later.
		If EncoderState.Short94 = 1 Then
			EncoderState.Factor25 = EncoderState.Factor29
			EncoderState.Factor26 = EncoderState.Factor30
		End If


		Dim i As Long, i3 As Integer
		Dim iR, iG, iB As Short
		Dim sR, sG, sB As String
		Dim FPath As String = AppSettings3.Title
		Dim GNMEAFile As String

		' Any failure to delete the old folder is swallowed, and CreateDirectory then works with
		' whatever remains.
		If My.Computer.FileSystem.DirectoryExists(FPath) Then
			Try
				My.Computer.FileSystem.DeleteDirectory(FPath,
				FileIO.DeleteDirectoryOption.DeleteAllContents)
			Catch ex As Exception

			End Try
		End If
		My.Computer.FileSystem.CreateDirectory(FPath)

		GNMEAFile = AppSettings3.Comment & StringTable.DecodeString(27343)
		' The file is deleted before it is opened in Append mode, so the output always starts
		' empty.
		If File.Exists(GNMEAFile) Then Kill(GNMEAFile)
		Dim ff As Integer = FreeFile()
		FileOpen(ff, GNMEAFile, OpenMode.Append)
		Dim s As String
		s = Nothing
		s = Label7.Text
		Print(ff, s & StringTable.DecodeString(6616))
		s = Label6.Text
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(27356)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81403)
		Print(ff, s & StringTable.DecodeString(6616))
		s = BStyle
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81476)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81505)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81536)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81591)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81612)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81621)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81797)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81808)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81895)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81906)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81591)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(81993)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(82014)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(27739)
		Print(ff, s & StringTable.DecodeString(6616))
		Dim ShN As String
		ShN = ShowNameLabel.Text
		s = ShN
		Print(ff, s & StringTable.DecodeString(6616))
		Dim TrailHeadName As String
		TrailHeadName = lblTrailHeadName.Text
		s = TrailHeadName
		Print(ff, s & StringTable.DecodeString(6616))
		' Short78 chooses which of two header entries is written; 0 selects entry 82045, any other
		' value selects 82156.
		If EncoderState.Short78 = 0 Then
			s = StringTable.DecodeString(82045)
		Else
			s = StringTable.DecodeString(82156)
		End If
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(82259)
		Print(ff, s & StringTable.DecodeString(6616))
		Dim TrailL As String
		TrailL = lblTrailL.Text
		s = TrailL
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(82288)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(82259)
		Print(ff, s & StringTable.DecodeString(6616))
		Dim Elevation As String
		Elevation = lblElevationG.Text
		s = Elevation
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(82397)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(82259)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(82508)
		Print(ff, s & StringTable.DecodeString(6616))
		Dim Width As String
		' The form's caption text is embedded between entries 27377 and 27390.
		Width = Me.Text
		s = StringTable.DecodeString(27377) & Width & StringTable.DecodeString(27390)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(79042)
		Print(ff, s & StringTable.DecodeString(6616))
		' These hold the running state between samples: the averaging accumulators, the last
		' accepted coordinates (PrevCE/PrevCN), the last written coordinates (PrevCEDeg/PrevCNDeg)
		' and the depth gate (PrevDepth).
		Dim AvSpeedInSector As Double = 0.0
		Dim AvCountInSector As Integer = 0
		Dim PrevCECoordinate As Double = 0.0
		Dim PrevCNCoordinate As Double = 0.0

		Dim CN0 As Double
		Dim CN0D As Double
		Dim CECoordinate As Double
		Dim CNCoordinate As Double
		Dim PrevCEDeg As Double = 0.0
		Dim PrevCNDeg As Double = 0.0
		Dim PrevDepth As Double = 0.0
		Dim CurSector As String = ""

		Dim j As Integer = 0
		' Index 0 and the last index are never visited. If UBound(_sampleBufferB) is below 2, only
		' the header and footer are written.
		For i = 1 To UBound(_sampleBufferB) - 1
			' A sample is processed only when its _sampleBufferA value strictly exceeds PrevDepth,
			' so repeated or falling values are skipped, and values at or below 0 are skipped
			' until a larger one has passed.
			If _sampleBufferA(i) > PrevDepth Then
				My.Forms.UserGoogle.ProgressIndicator.Value = i
				Application.DoEvents()
				Green = False
				' Converts a ddmm.mmmm value to decimal degrees. For 4530.5, Floor(45.305) = 45,
				' then 45 + 30.5/60 = 45.508333. The Format pattern from entry 29478 then sets the
				' rounding before the result is stored as a Double.
				CN0 = Math.Floor(_sampleBufferB(i) / 100)
				CN0D = CN0 + (_sampleBufferB(i) - CN0 * 100) / 60
				CNCoordinate = Format(CN0D, StringTable.DecodeString(29478))
				CN0 = Math.Floor(_sampleBufferC(i) / 100)
				CN0D = CN0 + (_sampleBufferC(i) - CN0 * 100) / 60
				CECoordinate = Format(CN0D, StringTable.DecodeString(29478))
				' The first processed sample seeds the previous coordinates, so the jump test
				' below has a reference point.
				If PrevCECoordinate = 0 And PrevCNCoordinate = 0 Then
					PrevCECoordinate = CECoordinate
					PrevCNCoordinate = CNCoordinate
				End If
				s = System.Convert.ToString(CECoordinate, System.Globalization.CultureInfo.InvariantCulture) & StringTable.DecodeString(6080) & System.Convert.ToString(CNCoordinate, System.Globalization.CultureInfo.InvariantCulture) & StringTable.DecodeString(6080) & System.Convert.ToString(_filterCoefficients(i), System.Globalization.CultureInfo.InvariantCulture) & StringTable.DecodeString(3773)
				CurSector += s
				PrevDepth = _sampleBufferA(i)
				' A sample whose position equals the last written point emits nothing; its
				' Factors07 value is only accumulated for averaging.
				If CNCoordinate = PrevCNDeg And CECoordinate = PrevCEDeg Then
					AvCountInSector += 1
					AvSpeedInSector += EncoderState.Factors07(i)
				Else
					If (i > 3) Then
						' This rejects jumps larger than the coordinate itself. With a previous
						' value of 45.5 and a current value of 0, |0 - 45.5| > 0, so 45.5 is kept;
						' a sign flip from 45 to -45 (90 > 45) is also reverted.
						If (Math.Abs(CECoordinate - PrevCECoordinate) > Math.Abs(CECoordinate)) Then CECoordinate = PrevCECoordinate
						If (Math.Abs(CNCoordinate - PrevCNCoordinate) > Math.Abs(CNCoordinate)) Then CNCoordinate = PrevCNCoordinate
					End If
					' The average of the accumulated duplicates overwrites Factors07(i), so this
					' sample is coloured and labelled with that average rather than its own value.
					If AvCountInSector > 0 Then
						EncoderState.Factors07(i) = CSng(AvSpeedInSector / AvCountInSector)
						AvSpeedInSector = 0.0
						AvCountInSector = 0
					End If
					' Green marks values at or below the lower bound Factor26; such points are
					' always written.
					If EncoderState.Factors07(i) <= EncoderState.Factor26 Then
						Green = True
					Else
						Green = False
					End If
					' Non-green points are thinned. With Long23 = 3, j goes 1 (skip), 2 (skip), 3
					' (write, reset to -1), then 0, 1, 2 (skip) and 3 (write), so after the first,
					' every fourth is written. Green points also advance j. A skipped point still
					' moves PrevDepth to BinaryDataLoader.Spectrum(i) and updates the previous
					' coordinates.
					If Green Then
						j += 1
					Else
						j += 1
						PrevDepth = BinaryDataLoader.Spectrum(i)
						PrevCECoordinate = CECoordinate
						PrevCNCoordinate = CNCoordinate
						If j >= EncoderState.Long23 Then
							j = (-1)
							Green = False
						Else
							If (j < EncoderState.Long23 And Not Green) Then Continue For
						End If
					End If
					Dim d As Single
					d = EncoderState.Factor25 - EncoderState.Factor26
					' When both bounds are equal, d is set to 0.001 so the division below cannot
					' be by zero.
					If d = 0.0 Then d = 0.001

					If Not EncoderState.Flag38 Then

						' Maps the value linearly onto 0..255 for the palette lookup. With
						' Factor26 = 2, Factor25 = 6 and a value of 4, 2*255/4 = 127.5, and CInt
						' rounds this to 128; out-of-range results are clamped.
						i3 = CInt((EncoderState.Factors07(i) - EncoderState.Factor26) * 255 / d)
						If i3 > 255 Then i3 = 255
						If i3 < 0 Then i3 = 0
						iR = EncoderState.Bytes03(i3)
						iG = EncoderState.Bytes04(i3)
						iB = EncoderState.Bytes05(i3)
					Else
						' When Flag38 is set, every point gets the fixed colour from AppSettings2
						' instead of a palette entry.
						iR = CShort(AppSettings2.RetryCount)
						iG = CShort(AppSettings2.TimeoutSeconds)
						iB = CShort(AppSettings2.MaxItems)
					End If
					' Each channel becomes at least two hex digits by prefixing entry 12172 to
					' single-digit results. The colour string is stored in blue, green, red order
					' in AppSettings2.TitleText.
					sR = Hex(iR)
					If Len(sR) < 2 Then sR = StringTable.DecodeString(12172) & sR
					sG = Hex(iG)
					If Len(sG) < 2 Then sG = StringTable.DecodeString(12172) & sG
					sB = Hex(iB)
					If Len(sB) < 2 Then sB = StringTable.DecodeString(12172) & sB
					AppSettings2.TitleText = StringTable.DecodeString(73523) & sB & sG & sR
					s = StringTable.DecodeString(27756)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(82527)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(82554)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28065)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28090)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28131)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28184)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28216)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28245)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28272)
					Print(ff, s & StringTable.DecodeString(6616))
					s = DotStyle
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(79301)
					Print(ff, s & StringTable.DecodeString(6616))
					' s starts as entry 82619. For green samples it is replaced by a line carrying
					' the Factors07 value, which is printed inside the If and printed again by the
					' Print after it.
					s = StringTable.DecodeString(82619)
					If Green Then
						s = StringTable.DecodeString(82656)
						s = StringTable.DecodeString(80523) & EncoderState.Factors07(i) & StringTable.DecodeString(27390)
						Print(ff, s & StringTable.DecodeString(6616))
						Green = False
					End If
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(78859) & AppSettings2.TitleText & StringTable.DecodeString(78874)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28328)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(82693)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28400)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(79503)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(79528)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(79743)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(27739)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(27756)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(82527)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(82835)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(82932)
					Print(ff, s & StringTable.DecodeString(6616))
					s = TrailHead
					Print(ff, s & StringTable.DecodeString(6616))
					s = Part1 & EncoderState.Factors07(i) & StringTable.DecodeString(82961)
					Print(ff, s & StringTable.DecodeString(6616))
					s = Part2 & CNCoordinate & StringTable.DecodeString(82961)
					Print(ff, s & StringTable.DecodeString(6616))
					s = Part3 & CECoordinate & StringTable.DecodeString(82988)
					Print(ff, s & StringTable.DecodeString(6616))
					' Only written points update PrevCNDeg and PrevCEDeg, so the duplicate test
					' compares against the last emitted position.
					PrevCNDeg = CNCoordinate
					PrevCEDeg = CECoordinate
					s = StringTable.DecodeString(83017)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(83046)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(82554)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(81338)
					Print(ff, s & StringTable.DecodeString(6616))
					' Invariant culture keeps '.' as the decimal separator whatever the machine
					' locale is.
					PointText = System.Convert.ToString(CECoordinate, System.Globalization.CultureInfo.InvariantCulture) & StringTable.DecodeString(6080) & System.Convert.ToString(CNCoordinate, System.Globalization.CultureInfo.InvariantCulture) & StringTable.DecodeString(28211)
					s = StringTable.DecodeString(28184) & PointText & StringTable.DecodeString(28216)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(81386)
					Print(ff, s & StringTable.DecodeString(6616))
					s = StringTable.DecodeString(28272)
					Print(ff, s & StringTable.DecodeString(6616))
				End If
			End If
			s = Nothing
		Next

		' The footer is written once after the loop, whether or not any point was emitted.
		s = StringTable.DecodeString(28297)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28328)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28341)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28400)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28415)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28551)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28683)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28297)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28328)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(83077)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28400)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(83120)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(83258)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28683)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28716)
		Print(ff, s & StringTable.DecodeString(6616))
		s = StringTable.DecodeString(28739)
		Print(ff, s & StringTable.DecodeString(6616))

		' The file must be closed before FileCopy reads it. FileCopy throws if any of the three
		' source files is missing.
		FileClose(ff)
		Dim NewName As String = GNMEAFile
		Dim NewD As String = FPath & StringTable.DecodeString(28752)
		FileCopy(NewName, NewD)
		NewName = AppSettings3.Comment & StringTable.DecodeString(28785)
		NewD = FPath & StringTable.DecodeString(28785)
		FileCopy(NewName, NewD)
		NewName = AppSettings3.Comment & StringTable.DecodeString(55616)
		NewD = FPath & StringTable.DecodeString(55616)
		FileCopy(NewName, NewD)
		' Everything in the work folder is zipped to the path in AppSettings2.OverrideText, and
		' that path is then shown to the user.
		With New TortaliaSoftware.SharpZipWrapper.ZipHelper

			.AddFilesToZip(AppSettings2.OverrideText, FPath, StringTable.DecodeString(28818), True, "")

			StatusMessages.StatusText = StringTable.DecodeString(16395)
			StatusMessages.Show2()
			StatusMessages.StatusText = StringTable.DecodeString(79027)
			StatusMessages.Show2()
			Dim dr As MsgBoxResult
			dr = MsgBox(StatusMessages.Value2 & StringTable.DecodeString(3768) & AppSettings2.OverrideText)
		End With
		' This re-enables the CustomReport button and hides its progress bar; the UserGoogle
		' indicator shown at the start is left as it is.
		My.Forms.CustomReport.Button5.Enabled = True
		My.Forms.CustomReport.Button5.Refresh()
		My.Forms.CustomReport.ProgressBar.Visible = False
		' The work folder is removed after zipping, so only the zip and the original file under
		' AppSettings3.Comment remain; deletion errors are ignored.
		FPath = AppSettings3.Title
		If My.Computer.FileSystem.DirectoryExists(FPath) Then
			Try
				My.Computer.FileSystem.DeleteDirectory(FPath,
				FileIO.DeleteDirectoryOption.DeleteAllContents)
			Catch ex As Exception

			End Try
		End If
		' The file tree is refreshed only when TextSettings.ShowGrid is set.
		If TextSettings.ShowGrid Then
			My.Forms.MDIParent1.CallNodes()
			My.Forms.MDIParent1.treeFiles.Refresh()
		End If
	End Sub


End Class
End Namespace
