' Builds a Google Earth KML point report from the loaded point arrays, then packs it with two
' companion files into a zip archive. GoogleEarthRepOldFormat writes the report line by line with
' the legacy FileOpen/Print API. Most markup comes from the resource string table through
' LoadResString, and style fragments come from form labels. AppSettings2.Prices,
' AppSettings2.Weights and EncoderState.Factors07 are read as parallel arrays sharing one index,
' and points are filtered, thinned and colored before they are written. The staging folder named
' by AppSettings3.Title is created fresh before writing and deleted again after zipping.
Imports System.Math
Imports System.IO
Imports Infragistics.Win.UltraWinTree

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports PelmeLin.TortaliaSoftware.SharpZipWrapper
Imports PelmeLin.TortaliaSoftware
Imports Microsoft.VisualBasic.FileIO
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the UI thread. The style fragments are read from labels once, up front, so every
    ''' point block uses the same markup.
    ''' </summary>
    Public Sub GoogleEarthRepOldFormat()
        Dim DotStyle As String = Me.lblDotStyle.Text
        Dim strBStyle As String = Me.lblBStyle.Text
        Dim strTrailHeigth As String = Me.lblTrailH.Text
        Dim strBalloon As String
        Dim strp1 As String = Me.lblPart1.Text
        Dim strp2 As String = Me.lblPart2.Text
        Dim strp3 As String = Me.lblPart3.Text



        ' The report needs the paths held in AppSettings3 (Title and Comment), so without them the
        ' method shows a status message and stops before touching any file or the progress bar.
        If AppSettings3.IsReady = False Then
            StatusMessages.StatusText = LoadResString(5101)
            StatusMessages.Show2()
            Dim MsgRes As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        Dim I As Long
        Dim fNum As Integer
        Dim J As Integer
        Dim r As Integer
        Dim blnMax As Boolean
        Dim overH As Single
        Dim hexR As Short
        Dim hexG As Short
        Dim hexB As Short
        Dim strFName As String
        Dim strRes As String
        Dim blnEofALL As Boolean

        UserGoogle.ProgressIndicator.Maximum = UBound(AppSettings2.Prices)
        UserGoogle.ProgressIndicator.Minimum = 0
        UserGoogle.ProgressIndicator.Value = 0
        UserGoogle.ProgressIndicator.Visible = True
        ' When Short94 is 1, Factor29 and Factor30 replace Factor25 and Factor26. Those two later
        ' serve as the top and bottom of the color scale, and Factor26 is also the threshold for
        ' labelled points.
        If EncoderState.Short94 = 1 Then
            EncoderState.Factor25 = EncoderState.Factor29
            EncoderState.Factor26 = EncoderState.Factor30
        End If
        Dim KBasePath As String
        Dim CreationPath As String = AppSettings3.Title
        ' The staging folder is emptied so the archive holds only this run's files. A failed
        ' delete is swallowed, and CreateDirectory then proceeds on whatever remains.
        If My.Computer.FileSystem.DirectoryExists(CreationPath) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(CreationPath, DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception

            End Try

        End If
        My.Computer.FileSystem.CreateDirectory(CreationPath)
        strFName = AppSettings3.Comment & LoadResString(5114)
        ' The output is opened in Append mode, so an earlier file must be removed first or the new
        ' report would follow the old one.
        If File.Exists(strFName) Then Kill(strFName)
        fNum = FreeFile()
        FileOpen(fNum, strFName, OpenMode.Append)
        strRes = Nothing
        strRes = Label7.Text
        ' Each Print adds an explicit CR LF, so every fragment lands on its own line. This header
        ' opens the document, styles and folder before any point is written.
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = Label6.Text
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(5133)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20658)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = strBStyle
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20731)
        Print(fNum, strRes & Chr(13) & Chr(10))

        strRes = LoadResString(20763)
        Print(fNum, strRes & Chr(13) & Chr(10))

        strRes = LoadResString(20794)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20823)
        Print(fNum, strRes & Chr(13) & Chr(10))

        strRes = LoadResString(20870)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20879)
        Print(fNum, strRes & Chr(13) & Chr(10))

        strRes = LoadResString(20904)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = "Folder" & Chr(13) & Chr(10)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20935)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20870)
        Print(fNum, strRes & Chr(13) & Chr(10))

        strRes = LoadResString(20823)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20870)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20996)
        Print(fNum, strRes & Chr(13) & Chr(10))

        strRes = LoadResString(6034)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = ShowNameLabel.Text
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = lblTrailHeadName.Text
        Print(fNum, strRes & Chr(13) & Chr(10))
        ' Short78 picks one of two resource fragments for this header position.
        If EncoderState.Short78 = 0 Then
            strRes = LoadResString(21025)
        Else
            strRes = LoadResString(21100)
        End If
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(6196)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = lblTrailL.Text
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = "<Style>"
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(6196)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = lblElevationG.Text
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(6534)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(6196)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(21138)
        Print(fNum, strRes & Chr(13) & Chr(10))
        ' The form's own caption text is wrapped between two resource fragments in the header.
        strBalloon = Me.Text
        strRes = LoadResString(6198) & strBalloon & LoadResString(6329)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(20065)
        Print(fNum, strRes & Chr(13) & Chr(10))
        Dim RScale As Short = 100
        Dim strr As String = Me.lblLineStTransporent.Text

        ' Points start at index 2. When Gamma is above 1, the start moves to the first entry with
        ' a non-zero price, and it stays at 2 if none is found.
        Dim SPoint As Integer = 2
        If RuntimeOptions.Gamma > 1 Then
            For I = 2 To UBound(AppSettings2.Prices) - 1
                If AppSettings2.Prices(I) <> 0 Then
                    SPoint = I
                    Exit For
                End If
            Next I
        End If

        ' diffX and diffY hold the weight and price of the last point written, used to spot
        ' repeats. Their starting 0 never matches, because all-zero points are skipped before the
        ' comparison.
        Dim diffY As Double = 0
        Dim diffX As Double = 0
        Dim sngElAvg As Double = 0
        ' CountEl starts at 0, so every run counts every repeat. For example, two repeats with
        ' depths 4 and 6 give a sum of 10
        ' and a count of 2, so the next distinct point gets depth 5. The average replaces that
        ' next point's own depth.
        Dim CountEl As Integer = 0

        If AppSettings2.IsReady = True Then
            J = 0
            ' The loop stops one short of the upper bound, so the last array entry is never
            ' written.
            For I = SPoint To UBound(AppSettings2.Prices) - 1
                UserGoogle.ProgressIndicator.Value = I
                ' DoEvents lets the form repaint the progress bar and stay responsive during a
                ' long export.
                System.Windows.Forms.Application.DoEvents()
                blnMax = False
                ' A point with both price and weight zero is treated as empty and produces
                ' nothing.
                If AppSettings2.Prices(I) = 0 And AppSettings2.Weights(I) = 0 Then
                    'do nothing
                Else
                    ' A repeat of the last written position writes nothing itself. Its Factors07
                    ' value only feeds the average applied to the next distinct point.
                    If AppSettings2.Weights(I) = diffX And AppSettings2.Prices(I) = diffY Then
                        CountEl = CountEl + 1
                        sngElAvg = sngElAvg + EncoderState.Factors07(I)
                    Else
                        ' From index 4 on, a coordinate is treated as a jump if it moved from the
                        ' previous entry by more than its own magnitude, and it is replaced by the
                        ' previous entry. This edits the AppSettings2 arrays in place. For
                        ' example, a price of 10 after 50 differs by 40, which exceeds 10, so the
                        ' price becomes 50.
                        If I > 3 Then
                            If Math.Abs(AppSettings2.Prices(I) - AppSettings2.Prices(I - 1)) > Math.Abs(AppSettings2.Prices(I)) Then
                                AppSettings2.Prices(I) = AppSettings2.Prices(I - 1)
                            End If
                            If Math.Abs(AppSettings2.Weights(I) - AppSettings2.Weights(I - 1)) > Math.Abs(AppSettings2.Weights(I)) Then
                                AppSettings2.Weights(I) = AppSettings2.Weights(I - 1)
                            End If

                        End If
                        If CountEl > 0 Then
                            EncoderState.Factors07(I) = sngElAvg / CountEl
                            sngElAvg = 0
                            CountEl = 0
                        End If
                        ' A point whose Factors07 value is at or below Factor26 counts as a max
                        ' point. Such points are always written and get a text label.
                        If (EncoderState.Factors07(I) <= EncoderState.Factor26) Then
                            blnMax = True
                        Else
                            blnMax = False
                        End If
                        ' J thins out the other points: each one raises J and is skipped while J
                        ' stays below Long23. With Long23 = 3, J values 1 and 2 are skipped, and
                        ' at 3 the point is written and J resets to -1. After that first write,
                        ' every fourth such point is written. Max points also advance J.
                        If blnMax Then
                            J = J + 1
                        Else
                            J = J + 1
                            If Not (J < EncoderState.Long23) Then
                                J = -1 : blnMax = False
                            ElseIf (J < EncoderState.Long23) And (blnMax = False) Then
                                GoTo nextNode
                            End If
                        End If
                        ' overH is the span of the color scale. A zero span is nudged to 0.001 so
                        ' the division below never divides by zero.
                        overH = EncoderState.Factor25 - EncoderState.Factor26
                        If overH = 0 Then overH = 0.001

                        If EncoderState.Flag38 = False Then
                            ' The value is scaled along the span to 0-255, clamped, then used as
                            ' an index into the three channel tables. For example, with Factor26 =
                            ' 10, Factor25 = 20 and a value of 16, r = 6 * 255 / 10 = 153. A value
                            ' below Factor26 gives 0, and one above Factor25 gives 255.
                            r = ((EncoderState.Factors07(I) - EncoderState.Factor26) * 255) / overH
                            If r > 255 Then r = 255
                            If r < 0 Then r = 0
                            hexR = EncoderState.Bytes03(r)
                            hexG = EncoderState.Bytes04(r)
                            hexB = EncoderState.Bytes05(r)
                        Else
                            ' When Flag38 is set, every point gets the same fixed color from
                            ' AppSettings2 instead of a color from the scale.
                            hexR = AppSettings2.RetryCount
                            hexG = AppSettings2.TimeoutSeconds
                            hexB = AppSettings2.MaxItems
                        End If

                        ' Each channel becomes two hex digits, and the three are joined in blue,
                        ' green, red order behind the fixed alpha 7D, which is the aabbggrr order
                        ' KML uses. For example, red 255, green 0 and blue 16 give "7D1000FF".
                        strr = Hex$(hexR)
                        If Len(strr) < 2 Then strr = "0" & strr
                        strBalloon = Hex$(hexG)
                        If Len(strBalloon) < 2 Then strBalloon = "0" & strBalloon
                        Dim strbb As String = Hex$(hexB)
                        If Len(strbb) < 2 Then strbb = "0" & strbb
                        AppSettings2.TitleText = "7D" & strbb & strBalloon & strr

                        strRes = LoadResString(20482)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(20808)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(20870)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(20893)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(20982)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21014)
                        Print(fNum, strRes & Chr(13) & Chr(10))

                        strRes = LoadResString(21065)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21093)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(28245)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21879)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = DotStyle
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21003)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        ' Only max points get a label line, and it carries their Factors07 value.
                        If blnMax Then

                            strRes = LoadResString(21108)
                            strRes = "<LabelStyle>" + CStr(EncoderState.Factors07(I)) + LoadResString(6329)

                            Print(fNum, strRes & Chr(13) & Chr(10))
                            blnMax = False
                        End If
                        strRes = LoadResString(82619)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        ' The color computed above is inserted into this point's style.
                        strRes = "<color>" & AppSettings2.TitleText & LoadResString(21119)
                        Print(fNum, strRes & Chr(13) & Chr(10))

                        strRes = LoadResString(21442)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21543)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21659)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21790)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21827)
                        Print(fNum, strRes & Chr(13) & Chr(10))

                        strRes = LoadResString(20072)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(20093)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21878)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21918)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21958)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21986)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = strTrailHeigth
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        ' These three lines join numbers with &, so the numbers follow the current
                        ' culture's format, unlike the coordinate line below.
                        strRes = strp1 & EncoderState.Factors07(I) & LoadResString(22015)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = strp2 & AppSettings2.Weights(I) & LoadResString(22015)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = strp3 & AppSettings2.Prices(I) & LoadResString(22042)
                        Print(fNum, strRes & Chr(13) & Chr(10))

                        ' The position is remembered only after a point is written, so repeats are
                        ' judged against the last written point, not against skipped ones.
                        diffX = AppSettings2.Weights(I)
                        diffY = AppSettings2.Prices(I)

                        strRes = LoadResString(22071)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21065)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(20870)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21338)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        ' Coordinates use the invariant culture, so the decimal separator is a dot
                        ' whatever the system locale. The price comes first, then the weight.
                        strBalloon = System.Convert.ToString(AppSettings2.Prices(I), System.Globalization.CultureInfo.InvariantCulture) & LoadResString(21316) & System.Convert.ToString(AppSettings2.Weights(I), System.Globalization.CultureInfo.InvariantCulture) & Chr(34) & LoadResString(21351)
                        strRes = LoadResString(21304) & strBalloon & LoadResString(21335)

                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21386)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                        strRes = LoadResString(21879)
                        Print(fNum, strRes & Chr(13) & Chr(10))
                    End If
                End If
' Skipped points jump here after they have already had the jump correction and any pending repeat
' average applied.
nextNode:
                strRes = Nothing
            Next I
        End If

        ' After the loop, the closing fragments finish the document.
        UserGoogle.ProgressIndicator.Value = 0
        strRes = LoadResString(22088)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22111)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22126)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22175)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22191)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22226)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(21065)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22088)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22111)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(21093)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22175)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22243)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(22279)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(21065)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(28716)
        Print(fNum, strRes & Chr(13) & Chr(10))
        strRes = LoadResString(6196)
        Print(fNum, strRes & Chr(13) & Chr(10))

        ' The file is closed before it is copied, so every printed line is on disk when the copy
        ' runs.
        FileClose(fNum)
        KBasePath = CreationPath & LoadResString(22292)

        ' The report and two companion files are copied from the location given by
        ' AppSettings3.Comment into the staging folder, under names taken from resources.
        FileCopy(strFName, KBasePath)
        strFName = AppSettings3.Comment & LoadResString(22325)
        KBasePath = CreationPath & LoadResString(22325)
        FileCopy(strFName, (KBasePath))
        strFName = AppSettings3.Comment & LoadResString(55616)
        KBasePath = CreationPath & LoadResString(55616)
        FileCopy(strFName, (KBasePath))

        Dim theZip As New ZipHelper()

        ' The whole staging folder is zipped into the path held in AppSettings2.OverrideText, and
        ' that path is shown to the user below.
        blnEofALL = theZip.AddFilesToZip(AppSettings2.OverrideText, CreationPath, LoadResString(22362), True, "")

        StatusMessages.StatusText = LoadResString(5107)
        StatusMessages.Show2()
        StatusMessages.StatusText = LoadResString(11024)
        StatusMessages.Show2()
        Dim MsrResu As MsgBoxResult = MsgBox(StatusMessages.Value2 & vbCrLf & AppSettings2.OverrideText)
        CustomReport.Button5.Enabled = True
        CustomReport.Button5.Refresh()
        CustomReport.ProgressBar.Visible = False
        ' Once the archive exists, the staging folder is deleted again, with any failure ignored
        ' as before.
        CreationPath = AppSettings3.Title
        If My.Computer.FileSystem.DirectoryExists(CreationPath) Then
            Try
                My.Computer.FileSystem.DeleteDirectory(CreationPath, DeleteDirectoryOption.DeleteAllContents)
            Catch ex As Exception

            End Try

        End If
        ' With ShowGrid on, the parent window's file tree is reloaded and redrawn.
        If TextSettings.ShowGrid = True Then
            MDIParent1.CallNodes()
            MDIParent1.treeFiles.Refresh()
        End If
    End Sub


End Class
End Namespace
