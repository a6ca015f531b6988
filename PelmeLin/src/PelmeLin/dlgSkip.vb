' A dialog that thins a trace file by copying every Sk-th trace record from WorkFilePath into a
' new temp file. OK_Button_Click checks the step and runs the copy on the UI thread. The copy loop
' calls DoEvents, so the stop button, or closing the dialog mid-run, can set loop1; the loop
' checks loop1 before each trace and then drops the temp file. On success it updates the shared
' EncoderState counts and, when the active scan form is a MainForm, points that form at the new
' file and redraws it.
Option Explicit On

Imports System.IO
Imports System.io.File
Imports App

Namespace PelmeLin
Public Class dlgSkip
    ''' <summary>
    ''' Step between kept traces, taken from txtSkip by OK_Button_Click before the copy starts; it
    ''' is a divisor and the loop step, so it must be at least 1.
    ''' </summary>
    Private Sk As Integer
    Private TmpVT1() As Single
    Private Data1() As Single
    ''' <summary>
    ''' Path of the output file; it is deleted on stop or error, otherwise it becomes the new work
    ''' file.
    ''' </summary>
    Private TempF1 As String
    ''' <summary>
    ''' Stop request flag, set by Button1 or by closing the form while a copy runs, read once per
    ''' trace by the copy loop, and cleared in Load and after a stop.
    ''' </summary>
    Private loop1 As Boolean
    ''' <summary>
    ''' Write stream for the temp file, opened anew on each run.
    ''' </summary>
    Private fs As FileStream
    Private loop2 As Long
    Private BTs() As Byte

    ''' <summary>
    ''' Each caption is fetched the same way: put a key (a literal or the control's Tag) in
    ''' StatusText, call Show2, then read Value2.
    ''' </summary>
    Private Sub LoadDialogDanguageStrings()
        StatusMessages.StatusText = "FileSkip"
        StatusMessages.Show2()
        Text = StatusMessages.Value2
        ' This text goes into PreviousMessage, which OK_Button_Click shows for every rejected
        ' entry.
        StatusMessages.StatusText = "qb"
        StatusMessages.Show2()
        StatusMessages.PreviousMessage = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Label1.Tag)
        StatusMessages.Show2()
        Label1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button1.Tag)
        StatusMessages.Show2()
        Button1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(OK_Button.Tag)
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Cancel_Button.Tag)
        StatusMessages.Show2()
        Cancel_Button.Text = StatusMessages.Value2
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Only a number of one or more and below the trace count TotalTraceCount gets through.
        If txtSkip.Text = "" Then
            Dim A As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage, vbOKOnly, Nothing)
            Exit Sub
        ElseIf Not IsNumeric(txtSkip.Text) Then
            Dim A As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage, vbOKOnly, Nothing)
            Exit Sub
        ElseIf txtSkip.Text < 1 Or Val(txtSkip.Text) >= EncoderState.TotalTraceCount Then
            Dim A As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage, vbOKOnly, Nothing)
            Exit Sub
        End If
        ' Fix drops any fraction, so "2.7" gives a step of 2.
        Sk = Fix(txtSkip.Text)

        ' A disabled OK button marks a copy in progress; FormClosing relies on this to turn a
        ' close into a stop request.
        OK_Button.Enabled = False

        Button1_Click1()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub dlgSkip_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The copy loop sees this flag after its next DoEvents call.
        If Not OK_Button.Enabled Then loop1 = True
    End Sub
    ''' <summary>
    ''' Copies every Sk-th trace of WorkFilePath to a new temp file, then loads that file into the main
    ''' form.
    ''' </summary>
    Private Sub Button1_Click1()
        Dim vt1, TFSize, FPos_f1, i, TrPos, CoordJ, jj As Long
        Dim TraceNo As Long = 0
        Dim tdata1 As Single
        Dim J As Int16
        Dim Mdiform1 As MainForm
        Dim TempFF12 As Integer
        TempF1 = My.Computer.FileSystem.GetTempFileName

        Dim TempFF11 As Integer
        ' The source is opened in Binary mode so that FileGet can read at 1-based byte offsets and
        ' LOF gives its length.
        TempFF11 = FreeFile()


        FileOpen(TempFF11, EncoderState.WorkFilePath, OpenMode.Binary)

        Try
        ' GetTempFileName has already created the file empty, so writing starts at offset 0.
        fs = System.IO.File.OpenWrite(TempF1)
        ' Number of traces kept and the progress maximum. For example, TotalTraceCount = 1000 with Sk = 16
        ' gives 62.
        vt1 = EncoderState.TotalTraceCount \ Sk
        TFSize = vt1 * EncoderState.SampleCount
        ReDim TmpVT1(TFSize)
        ' Length of one trace record in singles: SampleCount samples plus 4 trailing values. Data1
        ' is sized to hold exactly one record, so each FileGet reads a whole record.
        FPos_f1 = EncoderState.SampleCount + 4
        ReDim Data1(FPos_f1 - 1)

        PrBar.Minimum = 0
        PrBar.Maximum = vt1
        PrBar.Value = 1

        ' Runs TotalTraceCount \ Sk times, so TraceNo stays below vt1 and PrBar.Value stays in range.
        For TrPos = 0 To EncoderState.TotalTraceCount - Sk Step Sk
            Dim loopf As Boolean = False
            Dim loopb As Boolean = False
            ' Lets Button1 and the close box run between traces, because the copy holds the UI
            ' thread.
            System.Windows.Forms.Application.DoEvents()
            PrBar.Value = TraceNo
            ' Stop path: closes both files and deletes the partial temp file. It points the main
            ' view back at WorkFilePath and closes without DialogResult.OK.
            If loop1 Then
                StatusMessages.StatusText = "fSaveInter"
                StatusMessages.Show2()
                Dim Q As MsgBoxResult = MsgBox(StatusMessages.Value2, vbOKOnly, Nothing)
                FileClose(TempFF11)
                fs.Close()
                Kill(TempF1)

                ReDim Data1(0)
                ReDim TmpVT1(0)
                If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                    Mdiform1 = CType(EncoderState.ActiveScanForm, MainForm)
                    Mdiform1.lblTempF.Text = EncoderState.WorkFilePath
                    Mdiform1.Cursor = Cursors.Default
                    ' The form is reloaded from the original WorkFilePath, which is written to
                    ' lblTempF just above.
                    Mdiform1.GetValue()
                    EncoderState.WorkFilePath = Mdiform1.lblTempF.Text
                    EncoderState.WorkFilePath = EncoderState.WorkFilePath
                    EncoderState.ActivePaletteFilePath = Mdiform1.lblPalette.Text
                    Mdiform1.RedrawPalBMP()
                    Mdiform1.REDRAW_B()
                    StatusMessages.StatusText = "Traces"
                    StatusMessages.Show2()
                    My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & " " & EncoderState.TotalTraceCount
                End If
                OK_Button.Enabled = True
                PrBar.Minimum = 0
                ' The progress bar goes back to the range set in Load, so the dialog can run
                ' again.
                PrBar.Maximum = EncoderState.TotalTraceCount + 1
                PrBar.Value = 0
                loop1 = False
                Me.Close()
                Exit Sub
            End If

            ' 1-based byte offset of the kept trace for FileGet. Each record is SampleCount + 4 singles
            ' of 4 bytes. For example, SampleCount = 512, Sk = 16 and TraceNo = 2 give 2*16*516*4+1 =
            ' 66049.
            i = TraceNo * Sk * (EncoderState.SampleCount + 4) * 4 + 1
            TraceNo = TraceNo + 1
            ' A record that would run past the end of the file ends the copy early. The output
            ' then holds fewer than vt1 traces, and the size-based count below reflects that.
            If i + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(TempFF11) Then
                Exit For
            End If

            ' With an array argument, FileGet fills all of Data1, that is SampleCount + 4 singles,
            ' starting at byte i.
            FileGet(TempFF11, Data1, i, False, False)

            If Data1(0) = EncoderState.AmplitudeMax Then
                loopf = True
            End If
            If Data1(0) = EncoderState.AmplitudeMax * -1 Then
                loopb = True
            End If

            For jj = 0 To Sk - 1
                If loopf Then Data1(0) = EncoderState.AmplitudeMax
                If loopb Then Data1(0) = EncoderState.AmplitudeMax * -1
            Next jj
            ' J is Int16, so SampleCount must not exceed 32768.
            For J = 0 To EncoderState.SampleCount - 1
                tdata1 = Data1(J)
                BTs = BitConverter.GetBytes(tdata1)
                For loop2 = 0 To 3
                    fs.WriteByte(BTs(loop2))
                Next
            Next J
            ' --------------------------------------- +  the coordinates - into the end
            CoordJ = EncoderState.SampleCount
            tdata1 = Data1(CoordJ)
            BTs = BitConverter.GetBytes(tdata1)
            For loop2 = 0 To 3
                fs.WriteByte(BTs(loop2))
            Next
            CoordJ = EncoderState.SampleCount + 1
            tdata1 = Data1(CoordJ)
            BTs = BitConverter.GetBytes(tdata1)
            For loop2 = 0 To 3
                fs.WriteByte(BTs(loop2))
            Next
            CoordJ = EncoderState.SampleCount + 2
            tdata1 = Data1(CoordJ)
            BTs = BitConverter.GetBytes(tdata1)
            For loop2 = 0 To 3
                fs.WriteByte(BTs(loop2))
            Next
            ' --------------------------------------

            tdata1 = 0
            BTs = BitConverter.GetBytes(tdata1)
            For loop2 = 0 To 3
                fs.WriteByte(BTs(loop2))
            Next

        Next TrPos
        Catch
            ' fs can still be Nothing if OpenWrite failed, hence the check; the exception is
            ' rethrown after cleanup.
            FileClose(TempFF11)
            If fs IsNot Nothing Then fs.Close()
            If File.Exists(TempF1) Then Kill(TempF1)
            Throw
        End Try

        Cursor = Cursors.WaitCursor
        ReDim TmpVT1(0)


        FileClose(TempFF11)
        fs.Close()

        ' Replaced by the size-based count below when ActiveScanForm is a MainForm.
        EncoderState.TotalTraceCount = EncoderState.TotalTraceCount \ Sk
        ' Long16 grows by the step, e.g. 1 becomes 16 for Sk = 16.
        EncoderState.Long16 = EncoderState.Long16 * Sk

        ReDim Data1(0)
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Mdiform1 = CType(EncoderState.ActiveScanForm, MainForm)
            EncoderState.Text59 = TempF1
            RuntimeState.CurrentSampleName = ""

            TempFF12 = FreeFile()
            ' The new file is opened only to read its length through LOF.
            FileOpen(TempFF12, EncoderState.Text59, OpenMode.Binary)

            EncoderState.TraceFileLength = LOF(TempFF12)

            FileClose(TempFF12)

            Mdiform1.lblTsize.Text = EncoderState.TraceFileLength
            EncoderState.LoadedFileLength = EncoderState.TraceFileLength

            ' Example: 62 kept traces with SampleCount = 512 give 62*516*4 = 127968 bytes, and
            ' 127968/4/516 = 62.
            EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))

            ' CInt throws if lblEnd does not hold a number.
            EncoderState.Int04 = CInt(Mdiform1.lblEnd.Text)

            ScanListUpdater.UpdateScanLists()

            Mdiform1.lblSampl.Text = EncoderState.SampleCount
            Mdiform1.lblRange.Text = Format(EncoderState.TimeRangeNs, "")
            Mdiform1.lblScansBscanGSkip.Text = EncoderState.Long16
            Mdiform1.lblAmScans.Text = EncoderState.TotalTraceCount

            ' From here, WorkFilePath reads back from lblTempF, so later loads use the thinned file.
            Mdiform1.lblTempF.Text = TempF1
            StatusMessages.StatusText = "Traces"
            StatusMessages.Show2()
            My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & " " & EncoderState.TotalTraceCount
            My.Forms.MDIParent1.UpdateStatusBar()

            Mdiform1.GetValue()

            ' WorkFilePath is read back from lblTempF after GetValue, so it now names the temp
            ' file.
            EncoderState.WorkFilePath = Mdiform1.lblTempF.Text

            System.Windows.Forms.Application.DoEvents()

            EncoderState.WorkFilePath = EncoderState.WorkFilePath
            EncoderState.ActivePaletteFilePath = Mdiform1.lblPalette.Text
            Mdiform1.RedrawPalBMP()
            Mdiform1.UppdateGPS_positions()

            Mdiform1.REDRAW_B()

            Mdiform1.RedrawAscan_Processing()

        End If
        Me.Cursor = Cursors.Default
        OK_Button.Enabled = True
        ' Only a finished copy closes the dialog with OK; the stop path closes without it.
        DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    Private Sub dlgSkip_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Shows the name of the opened file, not the work file being thinned.
        lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Label2.Text = ""
        LoadDialogDanguageStrings()
        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 0
        ' Sets en-US as the default culture for the application's threads, not only for this
        ' dialog.
        Dim c As New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = c
        loop1 = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only a flag is set here; the running loop stops at its next check, once DoEvents has let
        ' this handler run.
        loop1 = True

        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
End Namespace
