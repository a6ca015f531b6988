' Collects report settings on the CustomReport form, checks them, and writes them into shared
' globals. Once an existing output folder is known, it hands off to StartReportGoogle.
' ReportDataLoader prepares input data. LoadReportData derives a companion text header path from
' EncoderState.InputFilePath, and ReadDistanceszz parses that header's key and value lines into
' EncoderState counts. ReadDhData then converts the binary 16-bit traces into a working file of
' Singles. ReadDistanceszz must run before ReadDhData, because the counts it fills size the trace
' buffer and drive the conversion loop.
Imports System.IO

Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overwrites txtReportName with the chosen entry's text on every selection change, so a name
    ''' typed earlier is lost on the next change.
    ''' </summary>
    Private Sub OnReportListChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReportLevelComboBox.SelectedIndexChanged
        txtReportName.Text = ReportLevelComboBox.Text
    End Sub


    Private Sub XYCheck_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles XYCheck.CheckedChanged


    End Sub

    ''' <summary>
    ''' Validates the step, stores the range, step and option choices in globals, and starts
    ''' StartReportGoogle only when TargetDirectory names an existing folder. The Cancel exit at the
    ''' span prompt leaves Long23 and the margins already written.
    ''' </summary>
    Private Sub RunReport(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        ' With TrackRadio on, a step below 1 is refused. Val gives 0 for text without a leading
        ' number, so such text fails here.
        If rbGcstep.Checked And TrackRadio.Checked Then
            If TextBox2.Text = "" Or Val(TextBox2.Text) < 1 Then
                Dim rezult As MsgBoxResult = MsgBox(Global.App.StringTable.DecodeString(15861), MsgBoxStyle.OkOnly)

                Exit Sub
            End If
        End If

        ' Without TrackRadio a step of 0 is allowed, so text that Val reads as 0 passes; only an
        ' empty box or a negative number is refused.
        If rbGcstep.Checked And TrackRadio.Checked = False Then
            If TextBox2.Text = "" Or Val(TextBox2.Text) < 0 Then
                MsgBox(Global.App.StringTable.DecodeString(15861), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        End If

        ' Long23 is replaced below: rbGall forces 1 and rbGcstep recomputes it. With neither
        ' checked, this value and the previous margins stay. CLng rounds half to even, so 2.5
        ' gives 2 and 3.5 gives 4.
        Global.App.Globals.Long23 = CLng(Val(TextBox2.Text))

        If rbGall.Checked = True Then

            Global.App.Globals.Long23 = 1
            ' Fix truncates toward zero before CLng, so a From of 12.9 gives 12 and -3.7 gives -3.
            Global.App.TextSettings.TextMarginLeft = CLng(Fix(Val(txtF.Text)))
            Global.App.TextSettings.TextMarginTop = CLng(Fix(Val(txtTo.Text)))

        End If

        If rbGcstep.Checked = True Then
            If rbGDist.Checked Then
                ' Distance mode turns a distance into a step count using ScansPerMeter from the scan
                ' header. For example, 2 * 50 gives 100.
                Global.App.Globals.Long23 = Val(TextBox2.Text) * Global.App.Globals.ScansPerMeter

                Global.App.TextSettings.TextMarginLeft = CLng(Fix(Val(txtF.Text)))
                Global.App.TextSettings.TextMarginTop = CLng(Fix(Val(txtTo.Text)))
            Else
                ' Step mode uses the entry directly as a count; assigning the Double to Long
                ' rounds it as CLng does.
                Global.App.Globals.Long23 = Val(TextBox2.Text)

                Global.App.TextSettings.TextMarginLeft = CLng(Fix(Val(txtF.Text)))
                Global.App.TextSettings.TextMarginTop = CLng(Fix(Val(txtTo.Text)))

            End If

        End If

        ' The span To minus From is divided by Gamma, and a ratio of 2 or less asks for
        ' confirmation. For example, From 10, To 20 and Gamma 5 give 10 / 5 = 2, which prompts,
        ' while To 30 gives 4 and skips the prompt. A reversed range gives a negative ratio, which
        ' also prompts when Gamma is positive.
        Dim di1 As Long
        di1 = Global.App.TextSettings.TextMarginTop - Global.App.TextSettings.TextMarginLeft

        If ((di1 / Global.App.RuntimeOptions.Gamma) <= 2) Then
            Dim kk0 As String
            kk0 = Global.App.StringTable.DecodeString(15486)
            Dim rezult As MsgBoxResult = MsgBox(kk0, MsgBoxStyle.OkCancel, Global.App.StringTable.DecodeString(15571))
            If rezult = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If

        If rbThik.Checked = True Then
            Global.App.Globals.Short78 = 0
        Else
            Global.App.Globals.Short78 = 1
        End If

        Global.App.Globals.Flag37 = False

        ' Blank limit boxes are filled with 0.5 and 0.1, which also stay visible on the form.
        ' Factor29 and Factor30 take the box text through implicit conversion, and Short94 records
        ' the checkbox as 1 or 0.
        If CmmCheckBox.Checked = True Then

            If txtMaxC.Text = "" Then
                txtMaxC.Text = 0.5
            End If
            Global.App.Globals.Factor29 = txtMaxC.Text

            If txtMinC.Text = "" Then txtMinC.Text = 0.1
            Global.App.Globals.Factor30 = txtMinC.Text

            Global.App.Globals.Short94 = 1

        Else

            Global.App.Globals.Short94 = 0

        End If


        Dim PathDirectory As String = TargetDirectory.Text

        ' A missing folder only prompts for one and returns, so the user has to click again to
        ' export. Cancelling the dialog leaves LayerFolder unchanged.
        If My.Computer.FileSystem.DirectoryExists(PathDirectory) = False Then

            ' StatusText is set before Show2, and Value2 is read after it, the same order
            ' ReadDhData uses. Here Value2 serves as both the stored folder description and the
            ' dialog prompt.
            Global.App.StatusMessages.StatusText = Global.App.StringTable.DecodeString(11862)
            Global.App.StatusMessages.Show2()
            Global.App.StatusMessages.SelectedFolderDescription = Global.App.StatusMessages.Value2
            FolderBrowserDialog2.Description = Global.App.StatusMessages.Value2

            If FolderBrowserDialog2.ShowDialog() = Windows.Forms.DialogResult.OK Then
                TargetDirectory.Text = FolderBrowserDialog2.SelectedPath
                Global.App.Globals.LayerFolder = TargetDirectory.Text & Global.App.StringTable.DecodeString(11907)

            End If

        Else

            ' Button5 is disabled before StartReportGoogle runs, so further clicks cannot start it
            ' again. Nothing in RunReport enables the button again.
            Global.App.Globals.Flag49 = True

            Global.App.AppSettings2.Separator = txtGoogDesc.Text

            ProgressBar.Visible = True



            Button5.Enabled = False
            StartReportGoogle()

        End If

    End Sub



    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

    End Sub

    Private Sub CmmCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmmCheckBox.CheckedChanged

    End Sub

    ''' <summary>
    ''' Lets the user choose the output folder ahead of RunReport. Cancelling leaves TargetDirectory
    ''' and LayerFolder unchanged.
    ''' </summary>
    Private Sub BrowseTargetDirectory(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        FolderBrowserDialog2.Description = Global.App.StringTable.DecodeString(15920)
        If FolderBrowserDialog2.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TargetDirectory.Text = FolderBrowserDialog2.SelectedPath
            ' LayerFolder is built the same way as in RunReport, so keep the two in step.
            Global.App.Globals.LayerFolder = TargetDirectory.Text & Global.App.StringTable.DecodeString(11907)

        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged

    End Sub

    ''' <summary>
    ''' GroupBox8 and the controls inside it are unavailable while FirstOptionRadio is checked.
    ''' </summary>
    Private Sub OnSkipRadioChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FirstOptionRadio.CheckedChanged
        If FirstOptionRadio.Checked Then
            GroupBox8.Enabled = False
        Else
            GroupBox8.Enabled = True
        End If
    End Sub
End Class
End Namespace

Namespace App
''' <summary>
''' LoadReportData sets filen3 and sizes Data before ReadDistanceszz and ReadDhData use them.
''' </summary>
Module ReportDataLoader

    Dim BinFileStreamDist As FileStream

    Dim LonDist As Long
    Dim Bytes() As Byte

    ''' <summary>
    ''' FileGet fills the whole array, so Data's length sets how many Shorts each read takes.
    ''' </summary>
    Dim Data() As Short

    Dim filen1 As String = Nothing
    Dim filen3 As String = Nothing

    ''' <summary>
    ''' Reads the input length, parses the companion header, then converts the samples only when the
    ''' header gave usable counts. The counts are not cleared first, so a header lacking a key keeps
    ''' that value from the previous load.
    ''' </summary>
    Public Sub LoadReportData()
        Dim handle As Integer
        Dim ParentDir As String

        handle = FreeFile()

        AppSettings3.Gain = 0

        ' The file is opened here only to read its length with LOF; ReadDhData opens it again to
        ' read the data.
        FileOpen(handle, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        EncoderState.LoadedFileLength = LOF(handle)
        FileClose(handle)

        ParentDir = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)
        filen1 = LCase(My.Computer.FileSystem.GetName(EncoderState.InputFilePath))
        ' filen3 joins the input's folder, a decoded separator, and the lowercased file name with
        ' one decoded substring replaced. LCase runs first, so the replacement matches only
        ' lowercase text.
        filen3 = ParentDir & StringTable.DecodeString(11907) & filen1.Replace(StringTable.DecodeString(15991), StringTable.DecodeString(11816))

        ' The header parse never sets bit depth or channel count, so they stay 16 and 1.
        EncoderState.SampleBitDepth = 16
        EncoderState.FileChannelCount = 1

        ReadDistanceszz()

        ' Conversion runs only when the header supplied a nonzero trace count, sample count and
        ' TimeRangeNs.
        If EncoderState.TotalTraceCount <> 0 And EncoderState.SampleCount <> 0 And (EncoderState.TimeRangeNs <> 0) Then
            ' ReDim sets the upper bound, so Data has SampleCount elements: one trace.
            ReDim Data(EncoderState.SampleCount - 1)
            ReadDhData()
        End If

    End Sub

    ''' <summary>
    ''' Each nonempty line is split at the first decoded separator. The part before it, with one
    ''' decoded string removed, is matched against five decoded names. The text after the separator
    ''' goes to TotalTraceCount, SampleCount, TimeRangeNs, Long07 or ScansPerMeter.
    ''' </summary>
    Private Sub ReadDistanceszz()


        Dim r1 As String
        Dim indexnr As Short
        Dim i As Short
        Dim u As Char
        Dim txt As String = Nothing


        ' StreamReader throws when filen3 does not exist, so LoadReportData stops before any
        ' conversion.
        Dim file As System.IO.StreamReader = New System.IO.StreamReader(filen3)
        Do While file.Peek() <> -1

            r1 = file.ReadLine()

            If r1 <> vbNullString Then

                txt = vbNullString

                ' When the separator is missing, IndexOf returns -1. The key loop then runs no
                ' times, and the value loops start at 0, taking the whole line.
                indexnr = r1.IndexOf(StringTable.DecodeString(16000))


                For i = 0 To indexnr - 1

                    u = r1.Substring(i, 1)
                    txt = txt & u

                Next i

                txt = Replace(txt, StringTable.DecodeString(3773), vbNullString)

                ' After a match, txt holds the value, so the later checks on the same line test
                ' the value text, not the key.
                If txt.Contains(StringTable.DecodeString(16003)) Then

                    txt = vbNullString

                    For i = indexnr + 1 To r1.Length - 1
                        u = r1.Substring(i, 1)
                        txt = txt & u
                    Next

                    ' CInt accepts surrounding spaces but throws on non-numeric text. The other
                    ' four keys convert through implicit assignment.
                    EncoderState.TotalTraceCount = CInt(txt)

                End If

                If txt.Contains(StringTable.DecodeString(16016)) Then

                    txt = vbNullString

                    For i = indexnr + 1 To r1.Length - 1
                        u = r1.Substring(i, 1)
                        txt = txt & u
                    Next

                    EncoderState.SampleCount = txt

                End If

                If txt.Contains(StringTable.DecodeString(16043)) Then

                    txt = vbNullString

                    For i = indexnr + 1 To r1.Length - 1
                        u = r1.Substring(i, 1)
                        txt = txt & u
                    Next

                    EncoderState.TimeRangeNs = txt

                End If

                If txt.Contains(StringTable.DecodeString(16054)) Then

                    txt = vbNullString

                    For i = indexnr + 1 To r1.Length - 1
                        u = r1.Substring(i, 1)
                        txt = txt & u
                    Next

                    EncoderState.Long07 = txt

                End If

                If txt.Contains(StringTable.DecodeString(16073)) Then

                    txt = vbNullString

                    For i = indexnr + 1 To r1.Length - 1
                        u = r1.Substring(i, 1)
                        txt = txt & u
                    Next

                    EncoderState.ScansPerMeter = txt

                End If

            End If

        Loop

        file.Close()

    End Sub


    ''' <summary>
    ''' Converts TotalTraceCount traces of SampleCount 16-bit samples from InputFilePath into 4-byte Singles in WorkFilePath,
    ''' and pads each trace with four zero floats. For example, 512 samples read 1024 bytes and
    ''' write 512 * 4 + 16 = 2064 bytes.
    ''' </summary>
    Private Sub ReadDhData()

        Dim handle As Integer, ii As Long, LonPos As Long, i As Integer, ll As Single

        handle = FreeFile()

        FileOpen(handle, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        ' LOF is read again on the open handle and replaces the length LoadReportData stored.
        EncoderState.LoadedFileLength = LOF(handle)

        ' The input must hold TotalTraceCount * SampleCount * 2 bytes. For example, 100 traces of 512 samples
        ' need 102400 bytes. A shorter file shows the message, clears LoadSucceeded and writes nothing.
        If EncoderState.LoadedFileLength < EncoderState.TotalTraceCount * (EncoderState.SampleCount * 2) Then

            Dim rezult As MsgBoxResult = MsgBox(StringTable.DecodeString(16094), MsgBoxStyle.OkOnly)
            EncoderState.LoadSucceeded = False

            FileClose(handle)

        Else

            ' Each trace sets the bar to ii + 1, so 100 traces move it from 1 to 100 on a maximum
            ' of 101.
            My.Forms.MDIParent1.PrBar.Minimum = 0
            My.Forms.MDIParent1.PrBar.Maximum = (EncoderState.TotalTraceCount + 1)
            My.Forms.MDIParent1.PrBar.Value = 1
            My.Forms.MDIParent1.PrBar.Visible = True

            StatusMessages.StatusText = StringTable.DecodeString(16123)
            StatusMessages.Show2()

            My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & StringTable.DecodeString(3773) & EncoderState.TotalTraceCount

            BinFileStreamDist = File.OpenWrite(EncoderState.WorkFilePath)
            ' OpenWrite does not truncate, so no bytes of a longer earlier working file may stay at its end.
            BinFileStreamDist.SetLength(0)

            For ii = 0 To (EncoderState.TotalTraceCount - 1)
                ' DoEvents lets UI events run during the loop, which is how StopRequested can become True
                ' between traces.
                Application.DoEvents()

                ' A stop clears WorkFilePath and closes both files, leaving the traces written so
                ' far in the output. StopRequested stays True, which the check after the loop
                ' relies on.
                If EncoderState.StopRequested = True Then

                    EncoderState.WorkFilePath = ""
                    FileClose(handle)
                    BinFileStreamDist.Close()
                    BinFileStreamDist.Dispose()

                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.PrBar.Visible = False
                    My.Forms.MDIParent1.Cursor = System.Windows.Forms.Cursors.Default
                    Exit For
                End If


                My.Forms.MDIParent1.PrBar.Value = ii + 1

                ' FileGet positions are 1-based, so trace ii starts at byte 2 * SampleCount * ii + 1.
                ' For example, with SampleCount = 512 and ii = 2 it starts at 2049.
                LonPos = ((EncoderState.SampleCount * 2) * ii) + 1
                ' FileGet reads SampleCount little-endian 16-bit values starting at LonPos.
                FileGet(handle, Data, LonPos)

                For i = 0 To (EncoderState.SampleCount - 1)
                    ' Every Short fits a Single exactly, so -300 becomes -300.0. GetBytes returns
                    ' the bytes in machine order, low byte first on little-endian hardware.
                    ll = Data(i)
                    Bytes = System.BitConverter.GetBytes(ll)
                    For LonDist = 0 To 3
                        BinFileStreamDist.WriteByte(Bytes(LonDist))
                    Next
                Next

                For i = 0 To 3
                    ll = 0
                    Bytes = System.BitConverter.GetBytes(ll)
                    For LonDist = 0 To 3
                        BinFileStreamDist.WriteByte(Bytes(LonDist))
                    Next
                Next

            Next

            ' A stopped conversion ends here, as the stop left it: not loaded, and nothing more is set.
            If EncoderState.StopRequested = True Then Exit Sub

            ' On success, only Flag16 is left set, and the amplitude range becomes plus or minus
            ' 32767, so Factor07 is -32767, not the Short minimum -32768.
            EncoderState.LoadSucceeded = True
            My.Forms.MDIParent1.PrBar.Visible = False

            FileClose(handle)
            BinFileStreamDist.Close()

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
            AppSettings3.IsReady = False

            EncoderState.SampleBitDepth = 16
            EncoderState.Factor08 = 9
            EncoderState.AmplitudeMax = 32767
            EncoderState.Factor07 = EncoderState.AmplitudeMax * (-1)
            SampleFileConverter.LowerBound = 0.0
            EncoderState.Int29 = EncoderState.SampleCount
            SampleFileConverter.TraceCount = 0

        End If

    End Sub

End Module
End Namespace
