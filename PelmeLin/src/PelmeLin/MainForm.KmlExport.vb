' Builds a placemark markup document from localized resource fragments, packs it into a zip
' archive and reports where the archive went. GoogleEarth writes a working text file line by line.
' The header comes from form labels. The track then comes from one of two sources, chosen by the
' numeric version shown in lblSoftR: newer data from the _sampleBuffer arrays, or older data from
' the Prices, Weights and Ratios arrays on AppSettings2. Fixed style blocks and optional marker
' placemarks follow. The file is then copied with two companion files into a temporary directory,
' zipped, and that directory is deleted. The method reads and also modifies shared state on
' AppSettings2, EncoderState and other forms.
Imports App
Imports PelmeLin.TortaliaSoftware.SharpZipWrapper

Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Exports the current track. The readiness check on AppSettings3 must pass, or only a message
    ''' is shown and no file is touched. The Prices and Weights arrays may be changed in place while
    ''' the older-format track is written, so later readers see the smoothed values.
    ''' </summary>
    Public Sub GoogleEarth()

        ' When not ready, the localized message goes through StatusMessages and Value2 is shown in
        ' a box; the MsgBox result is not used further.
        If Not AppSettings3.IsReady Then

            StatusMessages.StatusText = LocRM.GetString("tcKmlNotReady")
            StatusMessages.Show2()
            Dim ck As MsgBoxResult = MsgBox(StatusMessages.Value2)

        Else

            ' The bar's range first follows the Prices array, because the older-format loop
            ' assigns each index i up to UBound(Prices) to Value. The newer-format branch widens
            ' it to the sample buffer's upper bound before its own loop.
            UserGoogle.ProgressIndicator.Maximum = UBound(AppSettings2.Prices, 1)
            UserGoogle.ProgressIndicator.Minimum = 0
            UserGoogle.ProgressIndicator.Value = 0
            UserGoogle.ProgressIndicator.Visible = True

            ' When Short94 is 1, Factor29 and Factor30 overwrite Factor25 and Factor26 on the
            ' shared EncoderState before the export starts.
            If EncoderState.Short94 = 1 Then

                EncoderState.Factor25 = EncoderState.Factor29
                EncoderState.Factor26 = EncoderState.Factor30

            End If

            Dim rizzi1 As Single
            Dim rizzi2 As Single
            Dim stur1 As Short
            Dim stur2 As Short
            Dim stur3 As Short
            Dim iStur1 As String
            Dim iStur2 As String
            Dim iStur3 As String

            ' The temporary directory named by AppSettings3.Title is emptied and recreated, so the
            ' archive holds only the three files copied in later. A failed delete is ignored, and
            ' CreateDirectory still succeeds when the folder already exists.
            Dim kmlDir As String = AppSettings3.Title
            Dim filePath As String
            Dim chk As Integer
            Dim strTrackName As String
            Dim i As Long
            Dim strBname As String
            Dim j As Long
            Dim k As Long

            If My.Computer.FileSystem.DirectoryExists(kmlDir) Then
                Try
                    My.Computer.FileSystem.DeleteDirectory(kmlDir, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                End Try
            End If
            My.Computer.FileSystem.CreateDirectory(kmlDir)

            ' The working file is deleted first because it is opened in Append mode; otherwise
            ' this export would be added after the previous one.
            filePath = AppSettings3.Comment & LocRM.GetString("tcPrjWrkBaseFile")
            If System.IO.File.Exists(filePath) Then
                Kill(filePath)
            End If
            ' FreeFile supplies an unused file number. The Try/Finally below closes it even when a
            ' write or a conversion throws.
            chk = FreeFile()
            FileOpen(chk, filePath, OpenMode.Append)
            Try

            strTrackName = Nothing
            ' The header is built from two label texts, a start fragment, the form's title wrapped
            ' between two resource fragments, and an object fragment, each on its own line.
            strTrackName = Label7.Text
            Print(chk, strTrackName & vbCrLf)

            strTrackName = Label6.Text
            Print(chk, strTrackName & vbCrLf)

            strTrackName = LocRM.GetString("tcstartedMf2")
            Print(chk, strTrackName & vbCrLf)

            strBname = Me.Text
            strTrackName = LocRM.GetString("tcFrom1Mf2") & strBname & LocRM.GetString("tcFrom2Mf2")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = LocRM.GetString("tcObject")
            Print(chk, strTrackName & vbCrLf)

            Dim iOffset As Short = 100
            Dim strEndLi As String
            ' The text of this label is written at the top of every older-format track block
            ' further down.
            strEndLi = lblLineStTransporent.Text

            ' iBeg is the first track index written. It defaults to 2. When Gamma exceeds 1, it
            ' moves to the first nonzero price between 2 and UBound-1, and stays 2 if none is
            ' found. For example, Prices(2..4) = 0, 0, 47.9 gives iBeg = 4.
            Dim iBeg As Integer = 2

            If RuntimeOptions.Gamma > 1 Then
                For i = 2 To UBound(AppSettings2.Prices, 1) - 1

                    If AppSettings2.Prices(i) <> 0.0 Then
                        iBeg = i
                        Exit For
                    End If

                Next
            End If

            Dim fSoftR As Single
            ' CSng uses the current culture, so the label text must be a number in that culture's
            ' format. Otherwise an exception leaves the method after Finally closes the file, and
            ' the temporary directory stays in place.
            fSoftR = CSng(lblSoftR.Text)

            ' Newer-format branch, for version 5.9 and above. The progress maximum moves to the
            ' upper bound of _sampleBufferA. Opening fragments and the track label are written
            ' first, then one coordinate block built from the sample buffers.
            If fSoftR >= 5.9 Then
                'Neue software  schon ab R 5.9

                UserGoogle.ProgressIndicator.Maximum = UBound(_sampleBufferA, 1)
                strTrackName = LocRM.GetString("tcPoi")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcFolder")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = lblTracks.Text
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcName")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcAudioFolder")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcFrom1Mf2") & strBname & LocRM.GetString("tcFrom2Mf2")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcTexture")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcIcons")
                Print(chk, strTrackName & vbCrLf)
                ' The three settings become two-digit uppercase hex and are appended after "7F" in
                ' reverse order. For example, MaxItems 255, TimeoutSeconds 16 and RetryCount 10
                ' give "FF", "10" and "0A", so TitleText is "7FFF100A". A value outside 0 to 255
                ' yields more than two digits and lengthens the string.
                stur1 = AppSettings2.RetryCount
                stur2 = AppSettings2.TimeoutSeconds
                stur3 = AppSettings2.MaxItems
                iStur1 = Hex(stur1)
                If Len(iStur1) < 2 Then iStur1 = "0" & iStur1
                iStur2 = Hex(stur2)
                If Len(iStur2) < 2 Then iStur2 = "0" & iStur2
                iStur3 = Hex(stur3)
                If Len(iStur3) < 2 Then iStur3 = "0" & iStur3
                AppSettings2.TitleText = "7F" & iStur3 & iStur2 & iStur1
                strTrackName = LocRM.GetString("tcNameBeg") & AppSettings2.TitleText & LocRM.GetString("tcNameEnd")
                Print(chk, strTrackName & vbCrLf)
                ' FooterText is wrapped in color tags as-is, with no escaping.
                strTrackName = "<color>" & AppSettings2.FooterText & "</color>"
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcIconsEnd")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcFolderEnd")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcAut")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcEbay")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcTypString")
                Print(chk, strTrackName & vbCrLf)

                ' sBliub gathers every coordinate line in memory and is written with a single
                ' Print after the loop. fLastAA holds the last accepted _sampleBufferA value.
                Dim dMin, Deg, dLat, dLng As Double
                Dim sBliub As String = ""
                Dim fLastAA As Double = 0.0

                ' The loop starts at iBeg, which was chosen from Prices, and runs to the end of
                ' _sampleBufferA. _sampleBufferB, _sampleBufferC and _filterCoefficients must
                ' therefore be at least as long as _sampleBufferA.
                For k = iBeg To UBound(_sampleBufferA, 1)

                    ' DoEvents lets the progress bar repaint and the UI respond during a long
                    ' export. Handlers that run here can see the half-written file and the
                    ' half-updated settings.
                    UserGoogle.ProgressIndicator.Value = k

                    Application.DoEvents()

                    ' A sample is kept only when _sampleBufferA strictly rises above the last kept
                    ' value. Because fLastAA starts at 0, values of 0 or below are never kept, and
                    ' repeats or backward steps are dropped. For example, 5, 5, 7, 6, 8 keeps the
                    ' rows at 5, 7 and 8.
                    If _sampleBufferA(k) > fLastAA Then

                        'Conversion from degrees/minutes to decimal degrees
                        Deg = Math.Floor(_sampleBufferB(k) / 100)
                        ' The degrees are the hundreds part and the remainder is minutes. For
                        ' example, 4830.5 gives Deg = 48 and dMin = 48 + 30.5/60 = 48.508333.
                        ' Formatting to "00.0000" and parsing back rounds this to 48.5083.
                        dMin = Deg + ((_sampleBufferB(k) - Deg * 100) / 60)
                        dLat = CDbl(Format(dMin, "00.0000"))

                        Deg = Math.Floor(_sampleBufferC(k) / 100)
                        dMin = Deg + ((_sampleBufferC(k) - Deg * 100) / 60)
                        dLng = CDbl(Format(dMin, "00.0000"))

                        ' Each line is written as longitude, latitude, third value, using the
                        ' invariant culture so the decimal separator is always a dot. For example:
                        ' "11.5,48.5083,520".
                        strTrackName = System.Convert.ToString(dLng, System.Globalization.CultureInfo.InvariantCulture) & "," & System.Convert.ToString(dLat, System.Globalization.CultureInfo.InvariantCulture) & "," & System.Convert.ToString(_filterCoefficients(k), System.Globalization.CultureInfo.InvariantCulture) & vbCrLf
                        sBliub = sBliub & strTrackName
                        fLastAA = _sampleBufferA(k)

                    End If
                Next
                Print(chk, sBliub & vbCrLf)

                ' Closing fragments for the track, folder and placemark of the newer branch, plus
                ' the line-string end fragment, which the older branch does not write.
                strTrackName = LocRM.GetString("tcTrackF")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcFolderF")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcPlF")
                Print(chk, strTrackName & vbCrLf)
                strTrackName = LocRM.GetString("tcLineStringF")
                Print(chk, strTrackName & vbCrLf)
            End If
            ' Older-format branch, the exact complement of the condition above, so exactly one of
            ' the two track sources runs. Nothing is written here unless AppSettings2.IsReady is
            ' set.
            If fSoftR < 5.9 Then
                'Software vor 5.9
                If AppSettings2.IsReady Then

                    For i = iBeg To UBound(AppSettings2.Prices, 1)
                        UserGoogle.ProgressIndicator.Value = i
                        Application.DoEvents()

                        ' An index where both price and weight are zero is skipped entirely, and
                        ' no block is written for it.
                        If AppSettings2.Prices(i) = 0.0 And AppSettings2.Weights(i) = 0.0 Then

                        Else
                            ' Jump smoothing from index 4 on: a value that differs from its
                            ' predecessor by more than its own magnitude is replaced by the
                            ' predecessor, in place. For example, 48.2 followed by 0.5 differs by
                            ' 47.7, which is more than 0.5, so 0.5 becomes 48.2. A following 48.3
                            ' differs by only 0.1 and is kept.
                            If i > 3 Then
                                If Math.Abs(AppSettings2.Prices(i) - AppSettings2.Prices(i - 1)) > Math.Abs(AppSettings2.Prices(i)) Then
                                    AppSettings2.Prices(i) = AppSettings2.Prices(i - 1)
                                End If
                                If Math.Abs(AppSettings2.Weights(i) - AppSettings2.Weights(i - 1)) > Math.Abs(AppSettings2.Weights(i)) Then
                                    AppSettings2.Weights(i) = AppSettings2.Weights(i - 1)
                                End If
                            End If

                            ' With IsActive set, a step larger than Prices(i-1) × (1 −
                            ' ScaleFactor) suppresses this block. For example, a previous value of
                            ' 48 and ScaleFactor 0.99 give a threshold of 0.48, so a step of 0.5
                            ' skips the index.
                            If AppSettings2.IsActive Then
                                If i > 3 Then

                                    rizzi1 = Math.Abs(AppSettings2.Prices(i) - AppSettings2.Prices(i - 1))
                                    rizzi2 = AppSettings2.Prices(i - 1) - AppSettings2.Prices(i - 1) * AppSettings2.ScaleFactor
                                    If rizzi1 > rizzi2 Then
                                        Continue For
                                    End If
                                End If
                            End If

                            ' Each index that passes the filters opens its own placemark block.
                            ' The block carries the label text captured above and the same
                            ' hex-coded name and color as the newer branch.
                            strTrackName = LocRM.GetString("tcAudioFolder")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcPoiTrack")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = strEndLi
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcIcons")
                            Print(chk, strTrackName & vbCrLf)
                            stur1 = AppSettings2.RetryCount
                            stur2 = AppSettings2.TimeoutSeconds
                            stur3 = AppSettings2.MaxItems
                            iStur1 = Hex(stur1)
                            If Len(iStur1) < 2 Then iStur1 = "0" & iStur1
                            iStur2 = Hex(stur2)
                            If Len(iStur2) < 2 Then iStur2 = "0" & iStur2
                            iStur3 = Hex(stur3)
                            If Len(iStur3) < 2 Then iStur3 = "0" & iStur3
                            AppSettings2.TitleText = "7F" & iStur3 & iStur2 & iStur1
                            strTrackName = LocRM.GetString("tcNameBeg") & AppSettings2.TitleText & LocRM.GetString("tcNameEnd")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = "<color>" & AppSettings2.FooterText & "</color>"
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcIconsEnd")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcFolderEnd")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcAut")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcTypString")
                            Print(chk, strTrackName & vbCrLf)

                            ' The block lists the rows from i to i + Long23. Rows past the array
                            ' end, or with zero price and weight, are skipped. Consecutive blocks
                            ' can therefore repeat the same rows.
                            For k = 0 To EncoderState.Long23

                                j = i + k
                                If j > UBound(AppSettings2.Prices, 1) Then
                                    Continue For
                                End If

                                If AppSettings2.Prices(j) = 0.0 And AppSettings2.Weights(j) = 0.0 Then
                                    Continue For
                                End If

                                ' This applies the same in-place smoothing to each listed row. It
                                ' always compares with row j−1, even when j is below 4.
                                If Math.Abs(AppSettings2.Prices(j) - AppSettings2.Prices(j - 1)) > Math.Abs(AppSettings2.Prices(j)) Then
                                    AppSettings2.Prices(j) = AppSettings2.Prices(j - 1)
                                End If
                                If Math.Abs(AppSettings2.Weights(j) - AppSettings2.Weights(j - 1)) > Math.Abs(AppSettings2.Weights(j)) Then
                                    AppSettings2.Weights(j) = AppSettings2.Weights(j - 1)
                                End If

                                ' Each row is written as price, weight, ratio, in invariant
                                ' culture.
                                strTrackName = System.Convert.ToString(AppSettings2.Prices(j), System.Globalization.CultureInfo.InvariantCulture) & "," & System.Convert.ToString(AppSettings2.Weights(j), System.Globalization.CultureInfo.InvariantCulture) & "," & System.Convert.ToString(AppSettings2.Ratios(j), System.Globalization.CultureInfo.InvariantCulture)
                                Print(chk, strTrackName & vbCrLf)
                            Next

                            strTrackName = LocRM.GetString("tcTrackF")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcFolderF")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcPlF")
                            Print(chk, strTrackName & vbCrLf)

                            ' Concatenating Nothing with vbCrLf prints an empty line that
                            ' separates the blocks.
                            strTrackName = Nothing
                            Print(chk, strTrackName & vbCrLf)
                        End If
                        strTrackName = Nothing
                    Next

                End If
            End If

            ' The progress bar goes back to zero once either track branch has finished.
            UserGoogle.ProgressIndicator.Value = 0


            UserGoogle.ProgressIndicator.Value = 0

            ' Four style sections follow. Each opens with a label's text and shares the hotspot
            ' label. They differ in their icon and width fragments, and the last one has no color
            ' or width lines.
            strTrackName = Lblpinkblank.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIcon")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcHref")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconf")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = lblhotSpot.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcLineStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcColor")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcWidth")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcLineStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcFolderEnd")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = lblBliuB.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIcon")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcHrefBlue")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconf")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = lblhotSpot.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcLineStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcColor")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcWidthBlue")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcLineStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcFolderEnd")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = lblGreenStar.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStyleGr")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIcon")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcHrefStar")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconf")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = lblhotSpot.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcLineStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcColor")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcWidthStar")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcLineStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcFolderEnd")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = lblGreenP.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStyleGr")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIcon")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcHrefGreen")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconf")
            Print(chk, strTrackName & vbCrLf)

            strTrackName = lblhotSpot.Text
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcLineStyle")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcStylef")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcFolderEnd")
            Print(chk, strTrackName & vbCrLf)

            ' With IsLocked set, up to five marker placemarks come from slots 0 to 4. A slot is
            ' written only when its flag is set and both its ErrorMessages and ItemKeys entries
            ' are non-empty. Each of these arrays needs at least five elements.
            If AppSettings2.IsLocked = True Then

                Dim Line_Green_Counts As Short
                For Line_Green_Counts = 0 To 4

                    If AppSettings2.FlagStates(Line_Green_Counts) = True Then
                        If AppSettings2.ErrorMessages(Line_Green_Counts) = "" Then
                            Continue For
                        Else
                            If AppSettings2.ItemKeys(Line_Green_Counts) = "" Then
                                Continue For
                            End If
                            strTrackName = LocRM.GetString("tcAudioFolder")
                            Print(chk, strTrackName & vbCrLf)

                            ' LabelNames supplies the placemark name, and the message and key are
                            ' placed into the description fragments.
                            strTrackName = LocRM.GetString("tcLineStarGr") & AppSettings2.LabelNames(Line_Green_Counts) & LocRM.GetString("tcFrom2Mf2")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcDescr")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcBeschreib") & AppSettings2.ErrorMessages(Line_Green_Counts) & LocRM.GetString("tcNrPos")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcBeschreib2") & AppSettings2.ItemKeys(Line_Green_Counts) & LocRM.GetString("tcAufz")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcDescrf")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcStyleUrl")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcGreenSt1")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcGreenSt2")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcGreenSt3")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcGreenSt4")
                            Print(chk, strTrackName & vbCrLf)

                            ' SlotValues 0 to 4 each select one color fragment. Any other value
                            ' writes no color line, but the rest of the block is still written.
                            If AppSettings2.SlotValues(Line_Green_Counts) = 0 Then
                                strTrackName = LocRM.GetString("tcGreen")
                                Print(chk, strTrackName & vbCrLf)
                            End If
                            If AppSettings2.SlotValues(Line_Green_Counts) = 1 Then
                                strTrackName = LocRM.GetString("tcYellow")
                                Print(chk, strTrackName & vbCrLf)
                            End If
                            If AppSettings2.SlotValues(Line_Green_Counts) = 2 Then
                                strTrackName = LocRM.GetString("tcPink")
                                Print(chk, strTrackName & vbCrLf)
                            End If
                            If AppSettings2.SlotValues(Line_Green_Counts) = 3 Then
                                strTrackName = LocRM.GetString("tcLiBlue")
                                Print(chk, strTrackName & vbCrLf)
                            End If

                            If AppSettings2.SlotValues(Line_Green_Counts) = 4 Then
                                strTrackName = LocRM.GetString("tcRed")
                                Print(chk, strTrackName & vbCrLf)
                            End If

                            strTrackName = LocRM.GetString("tcStyleUrlf")
                            Print(chk, strTrackName & vbCrLf)
                            ' The message and key are joined with a comma inside the point
                            ' fragment. This point-and-coordinate pair is written twice in a row
                            ' before the placemark closes.
                            strTrackName = LocRM.GetString("tcTypString") & AppSettings2.ErrorMessages(Line_Green_Counts) & "," & AppSettings2.ItemKeys(Line_Green_Counts) & LocRM.GetString("tcPointf")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcCoord")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcStyleUrlf")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcTypString") & AppSettings2.ErrorMessages(Line_Green_Counts) & "," & AppSettings2.ItemKeys(Line_Green_Counts) & LocRM.GetString("tcPointf")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcCoord")
                            Print(chk, strTrackName & vbCrLf)
                            strTrackName = LocRM.GetString("tcPlF")
                            Print(chk, strTrackName & vbCrLf)
                        End If
                    End If
                Next Line_Green_Counts
            End If

            ' Closing fragments end the document. They are written in every run, whichever
            ' branches were taken above.
            strTrackName = LocRM.GetString("tcPlMf")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIcon")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcPlM")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcIconf")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcCoordf")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcKmlEnd1")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcKmlEnd2")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcKmlEnd3")
            Print(chk, strTrackName & vbCrLf)
            strTrackName = LocRM.GetString("tcKmlEnd4")
            Print(chk, strTrackName & vbCrLf)

            Finally
                ' Closing here flushes the appended text, so the copy below sees the complete
                ' file.
                FileClose(chk)
            End Try

            Dim Infile As String
            Dim Outfile As String

            ' The finished file is copied into the temporary directory under the archive entry
            ' name. Two companion files are copied from the same base folder under unchanged
            ' names. FileCopy throws if any source file is missing.
            Infile = filePath
            Outfile = kmlDir & LocRM.GetString("tcKmlf")
            FileCopy(Infile, Outfile)

            Infile = AppSettings3.Comment & LocRM.GetString("tcKmld")
            Outfile = kmlDir & LocRM.GetString("tcKmld")
            FileCopy(Infile, Outfile)

            Infile = AppSettings3.Comment & LocRM.GetString("tcKmlImg")
            Outfile = kmlDir & LocRM.GetString("tcKmlImg")
            FileCopy(Infile, Outfile)

            Dim objZipHelper As ZipHelper

            objZipHelper = New ZipHelper()

            Dim SourceFiles As String = kmlDir
            Dim DirInKmzZip As String = ""
            ' The temporary directory's contents are zipped into the file named by OverrideText,
            ' and that path is shown to the user afterwards. The Boolean result is kept in bRes.
            Dim bRes As Boolean = objZipHelper.AddFilesToZip(AppSettings2.OverrideText, SourceFiles, LocRM.GetString("tcKmlf"), True, "")

            ' Two localized messages go through StatusMessages in turn. Value2, read after the
            ' second Show2, is shown with the archive path.
            StatusMessages.StatusText = LocRM.GetString("termMsg")
            StatusMessages.Show2()
            StatusMessages.StatusText = LocRM.GetString("termKmlSaved")
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2 & vbCrLf & vbCrLf & AppSettings2.OverrideText)

            ' Re-enables the report form's button and hides its progress bar.
            CustomReport.Button5.Enabled = True
            CustomReport.Button5.Refresh()
            CustomReport.ProgressBar.Visible = False

            ' After zipping, the temporary directory and its copies are deleted again, and any
            ' failure is ignored. The working file under AppSettings3.Comment is left in place.
            kmlDir = AppSettings3.Title

            'Kill the whole tmp folder/directory and the content
            If My.Computer.FileSystem.DirectoryExists(kmlDir) Then
                Try
                    My.Computer.FileSystem.DeleteDirectory(kmlDir, FileIO.DeleteDirectoryOption.DeleteAllContents)
                Catch ex As Exception
                End Try
            End If

            ' When ShowGrid is set, the parent window rebuilds its nodes and repaints the file
            ' tree.
            If TextSettings.ShowGrid Then
                MDIParent1.CallNodes()
                MDIParent1.treeFiles.Refresh()
            End If
        End If

    End Sub

End Class
End Namespace
