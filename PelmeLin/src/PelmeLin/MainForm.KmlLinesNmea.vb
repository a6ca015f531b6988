' Builds a zipped map export from the NMEA-style position samples that are already loaded, and
' tells the user where the archive was saved. The method first checks that settings are ready and
' sets up an empty staging directory. It then writes a text file: a header, then one coloured
' segment for each sample whose _sampleBufferA value rises above every earlier one, then fixed
' trailing blocks. After the file is closed it is copied into the staging directory together with
' two companion files, the directory is zipped, and the staging directory is deleted. EncoderState
' supplies the colour range and palette, and AppSettings2 and AppSettings3 supply the paths.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports Infragistics.Win.UltraWinTree
Imports System.Math
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports PelmeLin.TortaliaSoftware.SharpZipWrapper
Imports App

Namespace PelmeLin
Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

    Sub GoogleEarthRepLinesNMEAFormat()
        Dim colorIndex As Integer
        Dim R As Short, G As Short, b As Short
        Dim rhex As String, ghex As String, bhex As String
        Dim m As String
        Dim j As Long
        Dim nm As String
        Dim i As Integer
        Dim i_loop As Long, k As Long

        ' The guard returns before any directory or file is touched, so nothing is left behind
        ' half-written when settings are not ready.
        If Not AppSettings3.IsReady Then
            StatusMessages.StatusText = StringTable.DecodeString(27165)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2)
            Exit Sub

        End If

        ' The bar's maximum is the last index of the latitude buffer, which is the same bound the
        ' main loop uses.
        My.Forms.UserGoogle.ProgressIndicator.Maximum = UBound(_sampleBufferB)
        My.Forms.UserGoogle.ProgressIndicator.Minimum = 0
        My.Forms.UserGoogle.ProgressIndicator.Value = 0
        My.Forms.UserGoogle.ProgressIndicator.Visible = True
        ' When Short94 is 1, the range from Factor29/Factor30 replaces Factor25/Factor26. This
        ' must happen before the loop, because the loop derives every segment colour from Factor25
        ' and Factor26.
        If EncoderState.Short94 = 1 Then
            EncoderState.Factor25 = EncoderState.Factor29
            EncoderState.Factor26 = EncoderState.Factor30
        End If

        Dim lng_Dir As String

        lng_Dir = AppSettings3.Title

        ' The staging directory is emptied and recreated so the archive holds only this run's
        ' files. A failed delete is ignored, and CreateDirectory then reuses whatever directory is
        ' already there.
        If My.Computer.FileSystem.DirectoryExists(lng_Dir) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(lng_Dir, FileIO.DeleteDirectoryOption.DeleteAllContents)

            Catch ex As Exception

            End Try

        End If
        My.Computer.FileSystem.CreateDirectory(lng_Dir)

        Dim whioole As String
        Dim which As String
        which = AppSettings3.Comment & StringTable.DecodeString(27343)

        ' The output is opened in Append mode, so an old copy must be deleted first; otherwise the
        ' new content would follow the previous export in the same file.
        If IO.File.Exists(which) Then

            Kill(which)

        End If

        i = FreeFile()

        FileOpen(i, which, OpenMode.Append)


        m = Nothing
        ' The header holds the text of two labels, a fixed line, and the form caption wrapped
        ' between two fixed strings.
        m = Label7.Text
        Print(i, m & vbCrLf)

        m = Label6.Text
        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(27356)
        Print(i, m & vbCrLf)


        nm = Text

        m = StringTable.DecodeString(27377) & nm & StringTable.DecodeString(27390)


        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(79042)
        Print(i, m & vbCrLf)

        Dim lineStyle As String
        ' The text of this label is written into every segment block below, so changing it changes
        ' the style of every line.
        lineStyle = Me.lblLineStTransporent.Text

        Dim HSDHead As Double, HSDHeadStar As Double
        Dim StartHead As Double = 0
        Dim StartHeadStar As Double = 0
        Dim strtColumn As Double = 0

        Dim LatDeg As Double, LonDeg As Double
        Dim LatGroup As Double, LonGroup As Double

        ' The loop starts at 1 and stops one short of the upper bound, so the first and last
        ' samples are never written.
        For i_loop = 1 To UBound(_sampleBufferB) - 1
            Application.DoEvents()
            ' A sample is written only when its column value is strictly greater than the running
            ' maximum. Repeated, falling or non-positive values (the maximum starts at 0) are
            ' skipped, so each column yields at most one segment.
            If _sampleBufferA(i_loop) > strtColumn Then

                Application.DoEvents()
                strtColumn = _sampleBufferA(i_loop)
                ' Converts ddmm.mmmm to decimal degrees by splitting off whole degrees and
                ' dividing the remaining minutes by 60. For example, 4530.6 becomes 45 + 30.6/60 =
                ' 45.51.
                LatGroup = Math.Floor(_sampleBufferB(i_loop) / 100)
                LatDeg = LatGroup + (_sampleBufferB(i_loop) - (LatGroup * 100)) / 60

                ' Format followed by CDbl rounds the value to five decimal places. Both calls use
                ' the current culture, so the value parses back correctly.
                HSDHeadStar = CDbl(Format(LatDeg, "0.00000"))
                LonGroup = Math.Floor(_sampleBufferC(i_loop) / 100)
                LonDeg = LonGroup + (_sampleBufferC(i_loop) - (LonGroup * 100)) / 60
                HSDHead = CDbl(Format(LonDeg, "0.00000"))
                ' The first accepted sample whose coordinates are not both zero becomes the
                ' reference point. If that sample is (0,0), the reference stays unset and the next
                ' accepted sample is tried.
                If StartHead = 0 And StartHeadStar = 0 Then
                    StartHead = HSDHead
                    StartHeadStar = HSDHeadStar
                End If

                ' A coordinate is replaced by the reference when its distance from the reference
                ' is larger than its own magnitude. For example, with a reference of 12.5 and a
                ' new value of -0.3, 12.8 > 0.3, so 12.5 is used. This check applies here only
                ' after index 3, but the inner loop repeats it for every index.
                If i_loop > 3 Then
                    If Math.Abs(HSDHead - StartHead) > Math.Abs(HSDHead) Then
                        HSDHead = StartHead
                    End If
                    If Math.Abs(HSDHeadStar - StartHeadStar) > Math.Abs(HSDHeadStar) Then
                        HSDHeadStar = StartHeadStar
                    End If
                End If

                m = StringTable.DecodeString(27756)
                Print(i, m & vbCrLf)
                m = StringTable.DecodeString(79270)
                Print(i, m & vbCrLf)
                m = lineStyle
                Print(i, m & vbCrLf)
                m = StringTable.DecodeString(27516)
                Print(i, m & vbCrLf)

                ' A zero range is replaced with 0.001 so the division cannot fail. With equal
                ' bounds, any value away from them is then clamped to 0 or 255.
                Dim colorRange As Single = EncoderState.Factor25 - EncoderState.Factor26
                If colorRange = 0 Then colorRange = 0.001F
                ' Maps the sample's value linearly onto palette indexes 0 to 255. For example,
                ' with Factor25 = 20, Factor26 = 10 and a value of 15, 5*255/10 = 127.5, which
                ' CInt rounds to the even number 128.
                colorIndex = CInt((EncoderState.Factors07(i_loop) - EncoderState.Factor26) * 255 / colorRange)
                If colorIndex > 255 Then colorIndex = 255
                If colorIndex < 0 Then colorIndex = 0
                R = EncoderState.Bytes03(colorIndex)
                G = EncoderState.Bytes04(colorIndex)
                b = EncoderState.Bytes05(colorIndex)

                ' Each channel is padded to two hex digits (10 becomes "0A"). The colour string is
                ' ordered alpha "FF", then blue, green, red, and it is stored in
                ' AppSettings2.TitleText before being written.
                rhex = Hex$(R)
                If Len(rhex) < 2 Then rhex = "0" & rhex
                ghex = Hex$(G)
                If Len(ghex) < 2 Then ghex = "0" & ghex
                bhex = Hex$(b)
                If Len(bhex) < 2 Then bhex = "0" & bhex
                AppSettings2.TitleText = "FF" & bhex & ghex & rhex

                m = StringTable.DecodeString(78859) & AppSettings2.TitleText & StringTable.DecodeString(78874)
                Print(i, m & vbCrLf)
                ' FooterText is written as set elsewhere; this method does not change it.
                m = StringTable.DecodeString(78891) & AppSettings2.FooterText & StringTable.DecodeString(78906)
                Print(i, m & vbCrLf)

                m = StringTable.DecodeString(27619)
                Print(i, m & vbCrLf)

                m = StringTable.DecodeString(27739)
                Print(i, m & vbCrLf)
                m = StringTable.DecodeString(28065)
                Print(i, m & vbCrLf)
                m = StringTable.DecodeString(28184)
                Print(i, m & vbCrLf)

                ' Each pass of k writes one coordinate line from the current sample, so a segment
                ' holds Long23 + 1 lines. If Long23 is negative, none are written.
                For k = 0 To EncoderState.Long23
                    j = i_loop + k

                    ' When both coordinates are zero, the segment is written with no coordinate
                    ' lines.
                    If HSDHead = 0 And HSDHeadStar = 0 Then
                        'do nothing

                    Else
                        If Math.Abs(HSDHead - StartHead) > Math.Abs(HSDHead) Then
                            HSDHead = StartHead
                        End If
                        If Math.Abs(HSDHeadStar - StartHeadStar) > Math.Abs(HSDHeadStar) Then
                            HSDHeadStar = StartHeadStar
                        End If

                        ' InvariantCulture keeps a period as the decimal separator on any machine
                        ' locale. The line holds the _sampleBufferC-derived value first, then the
                        ' _sampleBufferB-derived value, then the sample's NoiseFloor value, then
                        ' fixed trailing fields.
                        m = System.Convert.ToString(HSDHead, System.Globalization.CultureInfo.InvariantCulture) & ", " & System.Convert.ToString(HSDHeadStar, System.Globalization.CultureInfo.InvariantCulture) & ", " & System.Convert.ToString(BinaryDataLoader.NoiseFloor(i_loop), System.Globalization.CultureInfo.InvariantCulture) & ",0,0, 0.00"
                        Print(i, m & vbCrLf)
                    End If
                Next k

                ' With Flag38 off, each segment ends with its own closing block and a blank line.
                ' With it on, the closing block is written once after the loop instead.
                If EncoderState.Flag38 = False Then
                    'does not write pink blank spot
                    m = StringTable.DecodeString(28216)
                    Print(i, m & vbCrLf)
                    m = StringTable.DecodeString(28245)
                    Print(i, m & vbCrLf)
                    m = StringTable.DecodeString(28272)
                    Print(i, m & vbCrLf)
                    m = Nothing
                    Print(i, m & vbCrLf)
                End If
            End If
            m = Nothing
        Next i_loop

        My.Forms.UserGoogle.ProgressIndicator.Value = 0
        ' The closing block is followed by four marker blocks. Each one starts with a label's text
        ' and includes lblhotSpot's text; they differ only in the fixed strings chosen between and
        ' after the labels.
        If EncoderState.Flag38 = True Then
            My.Forms.UserGoogle.ProgressIndicator.Value = 0
            m = StringTable.DecodeString(28216)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28245)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28272)
            Print(i, m & vbCrLf)
            m = Lblpinkblank.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79301)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79324)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28328)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79361)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28400)
            Print(i, m & vbCrLf)

            m = lblhotSpot.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79503)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79528)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79551)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79572)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79720)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79743)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(27739)
            Print(i, m & vbCrLf)

            m = lblBliuB.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79301)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79324)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28328)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79768)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28400)
            Print(i, m & vbCrLf)

            m = lblhotSpot.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79503)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79528)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79551)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79908)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79720)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79743)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(27739)
            Print(i, m & vbCrLf)

            m = lblGreenStar.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79301)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(80054)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28328)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(80091)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28400)
            Print(i, m & vbCrLf)

            m = lblhotSpot.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79503)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79528)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79551)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(80231)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79720)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79743)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(27739)
            Print(i, m & vbCrLf)

            m = lblGreenP.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79301)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(80054)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28328)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(80377)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(28400)
            Print(i, m & vbCrLf)

            m = lblhotSpot.Text
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79503)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79528)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(79743)
            Print(i, m & vbCrLf)
            m = StringTable.DecodeString(27739)
            Print(i, m & vbCrLf)
        End If
        ' These fixed trailing blocks are written whatever Flag38 is set to, and they end the
        ' file.
        m = StringTable.DecodeString(28297)
        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(28328)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(28341)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(28400)
        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(28415)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(28551)
        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(28683)
        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(28297)
        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(28328)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(83077)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(28400)
        Print(i, m & vbCrLf)

        m = StringTable.DecodeString(83120)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(83258)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(28683)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(28716)
        Print(i, m & vbCrLf)
        m = StringTable.DecodeString(28739)
        Print(i, m & vbCrLf)

        ' The file is closed before FileCopy so the copy gets the complete content.
        FileClose(i)


        whioole = which
        Dim destDir As String = lng_Dir & StringTable.DecodeString(28752)

        FileCopy(whioole, destDir)

        ' The two companion files are taken from the same AppSettings3.Comment folder as the
        ' output file, and they keep their names in the staging directory.
        whioole = AppSettings3.Comment & StringTable.DecodeString(28785)
        destDir = lng_Dir & StringTable.DecodeString(28785)

        FileCopy(whioole, destDir)

        whioole = AppSettings3.Comment & StringTable.DecodeString(55616)
        destDir = lng_Dir & StringTable.DecodeString(55616)

        FileCopy(whioole, destDir)
        Dim zh As PelmeLin.TortaliaSoftware.SharpZipWrapper.ZipHelper = New PelmeLin.TortaliaSoftware.SharpZipWrapper.ZipHelper()

        ' Zips the whole staging directory into the path held in AppSettings2.OverrideText.
        Dim myVar As Boolean = zh.AddFilesToZip(AppSettings2.OverrideText, lng_Dir, StringTable.DecodeString(28818), True, "")

        ' Two status messages are set in turn, and only the second one's Value2 is shown, together
        ' with the archive path.
        StatusMessages.StatusText = StringTable.DecodeString(16395) : StatusMessages.Show2()
        StatusMessages.StatusText = StringTable.DecodeString(79027) : StatusMessages.Show2()
        MsgBox(StatusMessages.Value2 & ": " & AppSettings2.OverrideText)

        ' Re-enables the report form's button and hides its progress bar once the export has
        ' finished.
        My.Forms.CustomReport.Button5.Enabled = True
        My.Forms.CustomReport.Button5.Refresh()
        My.Forms.CustomReport.ProgressBar.Visible = False

        ' The staging directory is deleted again because its contents are now in the archive. As
        ' before, delete errors are ignored.
        lng_Dir = AppSettings3.Title
        If My.Computer.FileSystem.DirectoryExists(lng_Dir) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(lng_Dir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception
            End Try
        End If
        ' The file tree is reloaded only when TextSettings.ShowGrid is set.
        If TextSettings.ShowGrid Then

            'then reload the original file
            My.Forms.MDIParent1.CallNodes()
            My.Forms.MDIParent1.treeFiles.Refresh()

        End If

    End Sub
End Class
End Namespace
