' Exports the loaded series as a text file written line by line, then packs that file and two
' companion files into a zip archive and reports the result. It first checks AppSettings3.IsReady.
' It then recreates the working folder named by AppSettings3.Title and writes a header to the file
' named by AppSettings3.Comment plus a suffix. Next it writes one section per block of
' AppSettings2 samples, colored through the EncoderState lookup tables, followed by closing
' sections chosen by EncoderState.Flag38. The smoothing step rewrites AppSettings2.Prices and
' Weights in place and leaves the last computed color in AppSettings2.TitleText, so later readers
' see those changed values. The order matters: the file is closed before it is copied, and the
' folder is zipped before it is deleted.
Imports App
Imports PelmeLin.TortaliaSoftware.SharpZipWrapper

Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Runs entirely on the UI thread and drives the progress indicator on the UserGoogle form, the
    ''' status messages, and the CustomReport and MDIParent1 forms, so those forms must be usable
    ''' when it is called.
    ''' </summary>
    Public Sub GoogleEarthRepLinesOld()
        ' Without the AppSettings3 data nothing can be exported, so the user gets a status message
        ' box and the method leaves before touching any folder or file.
        If Not AppSettings3.IsReady Then
            StatusMessages.StatusText = StringTable.DecodeString(27165)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If

        ' The indicator's range matches the array bounds because the block loop assigns the sample
        ' index j directly to Value, and j never exceeds UBound(Prices).
        My.Forms.UserGoogle.ProgressIndicator.Maximum = UBound(AppSettings2.Prices, 1)
        My.Forms.UserGoogle.ProgressIndicator.Minimum = 0
        My.Forms.UserGoogle.ProgressIndicator.Value = 0
        My.Forms.UserGoogle.ProgressIndicator.Visible = True

        ' When Short94 is 1, Factor29 and Factor30 replace Factor25 and Factor26. Those two values
        ' are the upper and lower bounds of the color scale computed inside the loop.
        If EncoderState.Short94 = 1 Then
            EncoderState.Factor25 = EncoderState.Factor29
            EncoderState.Factor26 = EncoderState.Factor30
        End If

        Dim TransColor As Integer
        Dim bred As Short
        Dim bgreen As Short
        Dim bblue As Short
        Dim sred As String
        Dim sgreen As String
        Dim sblue As String
        Dim sfoldername As String = AppSettings3.Title
        Dim sfilename As String
        Dim iFileNo As Integer
        Dim i As Long, j As Long
        Dim k As Long
        Dim sCaption As String
        Dim sSource As String
        Dim sTarget As String

        ' Any earlier copy of the working folder is removed with all its contents. A failed delete
        ' is swallowed, and CreateDirectory then leaves an existing folder in place, so stale
        ' files may remain in that case.
        If My.Computer.FileSystem.DirectoryExists(sfoldername) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(sfoldername, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch exep As Exception

            End Try
        End If
        My.Computer.FileSystem.CreateDirectory(sfoldername)

        ' A leftover output file is deleted first because FileOpen uses Append mode, which would
        ' otherwise add this export after the old content.
        sfilename = AppSettings3.Comment & StringTable.DecodeString(27343)
        If IO.File.Exists(sfilename) Then Kill(sfilename)
        ' FreeFile picks a file number not already in use. That number is the handle for every
        ' Print call until FileClose below.
        iFileNo = FreeFile()
        FileOpen(iFileNo, sfilename, OpenMode.Append)

        Dim stringData As String = Nothing
        stringData = Label7.Text
        ' Every record written by this method ends with the same decoded terminator string, so
        ' each Print call produces one complete record.
        Print(iFileNo, stringData & StringTable.DecodeString(6616))
        stringData = Label6.Text
        Print(iFileNo, stringData & StringTable.DecodeString(6616))
        stringData = StringTable.DecodeString(27356)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))
        sCaption = Text
        ' The form's own caption is wrapped between two fixed strings to form a header record.
        stringData = StringTable.DecodeString(27377) & sCaption & StringTable.DecodeString(27390)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))
        stringData = StringTable.DecodeString(79042)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        Dim stransparencyLines As Short = 100
        ' The text of this label is written unchanged as one record inside every block section.
        Dim sColorTransporent As String = lblLineStTransporent.Text
        ' first non-blank value
        Dim iFirst As Integer = 2
        ' Normally output starts at index 2. When Gamma exceeds 1, it starts at the first non-zero
        ' price from index 2 up to UBound-1. If every price there is zero, iFirst stays at 2.
        If RuntimeOptions.Gamma > 1.0! Then
            For j = 2 To UBound(AppSettings2.Prices, 1) - 1
                If AppSettings2.Prices(j) <> 0 Then
                    iFirst = j
                    Exit For
                End If
            Next j
        End If
        ' removing static or flagged bad data
        If AppSettings2.IsReady Then
            ' Long23 is both the step and the block length, so it must be positive for the loop to
            ' advance. Blocks share their boundary sample: with Long23 = 5 and iFirst = 2, the
            ' first block covers 2..7 and the next covers 7..12.
            For j = iFirst To UBound(AppSettings2.Prices, 1) - EncoderState.Long23 Step EncoderState.Long23
                My.Forms.UserGoogle.ProgressIndicator.Value = j
                ' DoEvents lets the window repaint the progress indicator and handle input while
                ' this long loop runs.
                System.Windows.Forms.Application.DoEvents()
                ' A sample whose price and weight are both zero produces no section at all.
                If AppSettings2.Prices(j) = 0 And AppSettings2.Weights(j) = 0 Then
                    ' do nothing
                Else
                    ' Spike filter. A value whose jump from its predecessor is larger than its own
                    ' magnitude is replaced by the predecessor. For example, a previous price of
                    ' 10 and a current price of 3 differ by 7, which is more than 3, so the
                    ' current price becomes 10. A current price of 8 differs by 2 and is kept. The
                    ' j > 3 guard keeps the earliest samples unfiltered.
                    If j > 3 Then
                        If Math.Abs(AppSettings2.Prices(j) - AppSettings2.Prices(j - 1)) > Math.Abs(AppSettings2.Prices(j)) Then
                            AppSettings2.Prices(j) = AppSettings2.Prices(j - 1)
                        End If
                        If Math.Abs(AppSettings2.Weights(j) - AppSettings2.Weights(j - 1)) > Math.Abs(AppSettings2.Weights(j)) Then
                            AppSettings2.Weights(j) = AppSettings2.Weights(j - 1)
                        End If
                    End If

                    stringData = StringTable.DecodeString(27756)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))
                    stringData = StringTable.DecodeString(79270)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))
                    stringData = sColorTransporent
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))
                    stringData = StringTable.DecodeString(27516)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))

                    ' The sample's Factors07 value is scaled linearly onto 0..255 between Factor26
                    ' and Factor25. With Factor26 = 0, Factor25 = 100 and a value of 40,
                    ' TransColor = 40*255/100 = 102. A zero range is replaced by 0.001 to avoid
                    ' dividing by zero.
                    Dim sngRange As Single = EncoderState.Factor25 - EncoderState.Factor26
                    If sngRange = 0 Then sngRange = 0.001!
                    TransColor = CInt((EncoderState.Factors07(j) - EncoderState.Factor26) * 255 / sngRange)

                    ' Values outside the two bounds are clamped so TransColor is always a valid
                    ' index into the three lookup tables.
                    If TransColor > 255 Then TransColor = 255
                    If TransColor < 0 Then TransColor = 0
                    ' The red, green and blue parts come from three parallel tables indexed by the
                    ' same scaled value.
                    bred = EncoderState.Bytes03(TransColor)

                    bgreen = EncoderState.Bytes04(TransColor)

                    bblue = EncoderState.Bytes05(TransColor)

                    ' Hex drops leading zeros, so a single-digit result gets a fixed prefix,
                    ' giving every channel the same width.
                    sred = Hex(bred)
                    If Len(sred) < 2 Then sred = StringTable.DecodeString(12172) & sred
                    sgreen = Hex(bgreen)
                    If Len(sgreen) < 2 Then sgreen = StringTable.DecodeString(12172) & sgreen
                    sblue = Hex(bblue)
                    If Len(sblue) < 2 Then sblue = StringTable.DecodeString(12172) & sblue
                    ' The channels are joined in blue, green, red order after a decoded prefix.
                    ' The result is kept in the shared AppSettings2.TitleText, which still holds
                    ' the last block's color after the loop ends.
                    AppSettings2.TitleText = StringTable.DecodeString(73523) & sblue & sgreen & sred

                    stringData = StringTable.DecodeString(78859) & AppSettings2.TitleText & StringTable.DecodeString(78874)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))

                    ' AppSettings2.FooterText is inserted unchanged into every block between two
                    ' fixed strings.
                    stringData = StringTable.DecodeString(78891) & AppSettings2.FooterText & StringTable.DecodeString(78906)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))

                    stringData = StringTable.DecodeString(27619)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))

                    stringData = StringTable.DecodeString(27739)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))

                    stringData = StringTable.DecodeString(28065)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))

                    stringData = StringTable.DecodeString(28184)
                    Print(iFileNo, stringData & StringTable.DecodeString(6616))

                    ' The inclusive upper bound gives each block Long23 + 1 samples, including the
                    ' shared boundary. Indices past the end of the arrays are skipped instead of
                    ' wrapping.
                    For i = 0 To EncoderState.Long23
                        k = j + i
                        If k > UBound(AppSettings2.Prices, 1) Then Continue For
                        If AppSettings2.Prices(k) = 0 And AppSettings2.Weights(k) = 0 Then
                            ' do nothing
                        Else
                            ' The same spike filter runs again for every sample in the block,
                            ' comparing it with the already corrected previous sample.
                            If Math.Abs(AppSettings2.Prices(k) - AppSettings2.Prices(k - 1)) > Math.Abs(AppSettings2.Prices(k)) Then
                                AppSettings2.Prices(k) = AppSettings2.Prices(k - 1)
                            End If
                            If Math.Abs(AppSettings2.Weights(k) - AppSettings2.Weights(k - 1)) > Math.Abs(AppSettings2.Weights(k)) Then
                                AppSettings2.Weights(k) = AppSettings2.Weights(k - 1)
                            End If

                            ' InvariantCulture keeps the decimal separator the same whatever the
                            ' user's regional settings. Price and weight are separated by a
                            ' decoded string, and the ratio follows immediately after the weight.
                            stringData = System.Convert.ToString(AppSettings2.Prices(k), System.Globalization.CultureInfo.InvariantCulture) & StringTable.DecodeString(6080) & System.Convert.ToString(AppSettings2.Weights(k), System.Globalization.CultureInfo.InvariantCulture) & System.Convert.ToString(AppSettings2.Ratios(k), System.Globalization.CultureInfo.InvariantCulture)
                            Print(iFileNo, stringData & StringTable.DecodeString(6616))
                        End If
                    Next i


                    ' When Flag38 is off, every block is closed here by three fixed records and a
                    ' record holding only the terminator. When it is on, that closing sequence is
                    ' written once after the loop instead.
                    If Not EncoderState.Flag38 Then
                        stringData = StringTable.DecodeString(28216)
                        Print(iFileNo, stringData & StringTable.DecodeString(6616))

                        stringData = StringTable.DecodeString(28245)
                        Print(iFileNo, stringData & StringTable.DecodeString(6616))

                        stringData = StringTable.DecodeString(28272)
                        Print(iFileNo, stringData & StringTable.DecodeString(6616))

                        stringData = Nothing
                        Print(iFileNo, stringData & StringTable.DecodeString(6616))
                    End If
                End If
                ' stringData is cleared on every iteration, including skipped zero samples.
                stringData = Nothing
            Next j
        End If

        ' Resets the progress indicator once all blocks have been written.
        My.Forms.UserGoogle.ProgressIndicator.Value = 0
        ' With Flag38 set, the shared closing records are followed by four fixed sections. Each
        ' section starts from a different label's text, reuses lblhotSpot's text, and ends with
        ' the same decoded record used by every block.
        If EncoderState.Flag38 Then
            My.Forms.UserGoogle.ProgressIndicator.Value = 0
            stringData = StringTable.DecodeString(28216)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28245)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28272)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            ' First section, built from Lblpinkblank's text.
            stringData = Lblpinkblank.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79301)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79324)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28328)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79361)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28400)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = lblhotSpot.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79503)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79528)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79551)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79572)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79720)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79743)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(27739)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            ' Second section, built from lblBliuB's text with the same surrounding records as the
            ' first except for its own distinct lines.
            stringData = lblBliuB.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79301)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79324)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28328)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79768)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28400)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = lblhotSpot.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79503)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79528)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79551)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79908)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79720)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79743)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(27739)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            ' Third section, built from lblGreenStar's text.
            stringData = lblGreenStar.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79301)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(80054)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28328)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(80091)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28400)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = lblhotSpot.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79503)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79528)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79551)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(80231)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79720)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79743)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(27739)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            ' Fourth section, built from lblGreenP's text. It is shorter than the others, having
            ' no record at the position where the earlier sections insert one.
            stringData = lblGreenP.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79301)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(80054)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28328)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(80377)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(28400)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = lblhotSpot.Text
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79503)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79528)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(79743)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))

            stringData = StringTable.DecodeString(27739)
            Print(iFileNo, stringData & StringTable.DecodeString(6616))
        End If

        ' A fixed trailer is written in every case, after the optional Flag38 sections, and then
        ' the file ends.
        stringData = StringTable.DecodeString(28297)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28328)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28341)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28400)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28415)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28551)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28683)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28297)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28328)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(83077)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28400)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(83120)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(83258)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28683)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28716)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        stringData = StringTable.DecodeString(28739)
        Print(iFileNo, stringData & StringTable.DecodeString(6616))

        ' The file must be closed before FileCopy so the copy sees all the records written through
        ' the file number.
        FileClose(iFileNo)

        ' The written file goes into the working folder under a fixed name. Two more files that
        ' share the AppSettings3.Comment prefix follow it under their own suffixes, and those
        ' files must already exist for FileCopy to succeed.
        sSource = sfilename
        sTarget = sfoldername & StringTable.DecodeString(28752)
        FileCopy(sSource, sTarget)

        sSource = AppSettings3.Comment & StringTable.DecodeString(28785)
        sTarget = sfoldername & StringTable.DecodeString(28785)
        FileCopy(sSource, sTarget)

        sSource = AppSettings3.Comment & StringTable.DecodeString(55616)
        sTarget = sfoldername & StringTable.DecodeString(55616)
        FileCopy(sSource, sTarget)

        Dim zfile As New ZipHelper
        Dim bZip As Boolean

        ' Everything in the working folder is packed into the archive whose path is
        ' AppSettings2.OverrideText. The folder is only deleted afterwards.
        bZip = zfile.AddFilesToZip(AppSettings2.OverrideText, sfoldername, StringTable.DecodeString(28818), True, "")

        ' Two status texts are shown in turn, and the message box then displays the latest Value2
        ' together with the archive path.
        StatusMessages.StatusText = StringTable.DecodeString(16395)
        StatusMessages.Show2()
        StatusMessages.StatusText = StringTable.DecodeString(79027)
        StatusMessages.Show2()

        MsgBox(StatusMessages.Value2 & StringTable.DecodeString(3768) & AppSettings2.OverrideText)


        ' Re-enables the CustomReport button and hides that form's progress bar.
        My.Forms.CustomReport.Button5.Enabled = True
        My.Forms.CustomReport.Button5.Refresh()
        My.Forms.CustomReport.ProgressBar.Visible = False

        ' The working folder is removed again once its contents are in the archive. A failure here
        ' is ignored, just like the cleanup at the start.
        sfoldername = AppSettings3.Title
        If My.Computer.FileSystem.DirectoryExists(sfoldername) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(sfoldername, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch exep As Exception

            End Try
        End If

        ' The file tree on MDIParent1 is rebuilt only when TextSettings.ShowGrid is set, so the
        ' new archive appears there.
        If TextSettings.ShowGrid Then
            My.Forms.MDIParent1.CallNodes()
            My.Forms.MDIParent1.treeFiles.Refresh()
        End If

    End Sub

End Class
End Namespace
