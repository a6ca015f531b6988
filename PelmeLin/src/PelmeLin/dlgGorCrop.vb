' Crops the traces of the open scan in time: it keeps samples from zero up to an entered end depth
' and writes them to a temporary file, which then becomes the scan's working file. On load the
' dialog localizes its captions through StatusMessages and prefills the end from EncoderState when
' the active scan form is a MainForm. OK validates the entry and calls CropGor_old. That method
' reads each trace from WorkFilePath and writes the shortened trace with its headers. It then
' updates EncoderState, the MainForm labels and the MDI parent status fields before redrawing.
' Cancel clears the crop flags and calls LeftCropGor on the form.
Imports System.Globalization
Imports System.IO
Imports App
Namespace PelmeLin
Public Class dlgGorCrop
    
    
    Private Sub dlgGorCrop_Validating(ByVal sender As Object, ByVal e As System.EventArgs)
        
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private fstr As FileStream
    ''' <summary>
    ''' l and lbt are reused by CropGor_old as the byte loop counter and the 4-byte buffer for each
    ''' single written to fstr.
    ''' </summary>
    Private l As Long, lbt() As Byte, fStart_Samp As Integer, flength As Integer, SampRange As Single
    Private Sub dlgGorCrop_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each caption is localized the same way: set StatusText to a key (here taken from the
        ' control's Tag), call Show2, then read the translation from Value2.
        StatusMessages.StatusText = "Trace Start/Trace End"
        StatusMessages.Show2()
        Dim a As String
        a = StatusMessages.Value2
        StatusMessages.StatusText = Me.OK_Button.Tag
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2
        StatusMessages.StatusText = Me.Cancel_Button.Tag
        StatusMessages.Show2()
        Cancel_Button.Text = StatusMessages.Value2
        StatusMessages.StatusText = Me.GroupBox1.Tag
        StatusMessages.Show2()
        GroupBox1.Text = StatusMessages.Value2
        StatusMessages.StatusText = "aaa1381"
        StatusMessages.Show2()
        Label2.Text = StatusMessages.Value2

        Dim ci As New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = ci
        lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            ' Start is clamped to 0 and end to the full range TimeRangeNs. The box is only prefilled
            ' when the end exceeds the start.
            If EncoderState.Factor21 < 0 Then EncoderState.Factor21 = 0
            If EncoderState.Factor22 > EncoderState.TimeRangeNs Then EncoderState.Factor22 = EncoderState.TimeRangeNs
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            With frm
                If EncoderState.Factor22 > EncoderState.Factor21 Then txtTEnd.Text = Format(EncoderState.Factor22, "")
                fStart_Samp = CInt(.lblStart_samp.Text)
                ' The two label texts are converted to numbers and subtracted before CInt rounds
                ' the result.
                flength = CInt(.lblEnd_Samp.Text - .lblStart_samp.Text)
                SampRange = CSng(.lblRange_end.Text) - CSng(.lblRange_start.Text)
            End With

            PrBar.Minimum = 0
            PrBar.Maximum = 100
            PrBar.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Fix truncates toward zero, so an entry below 1 becomes 0 and is rejected. Entries at or
    ''' above TimeRangeNs are clamped and written back, because CropGor_old rereads the text.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' An empty entry shows a blank message box and leaves the dialog open.
        If txtTEnd.Text = "" Then Dim msgResult As MsgBoxResult = MsgBox("", MsgBoxStyle.OkOnly) : Exit Sub
        Dim a As String
        a = txtTEnd.Text
        If IsNumeric(a) = False Then Dim msgResult As MsgBoxResult = MsgBox("", MsgBoxStyle.OkOnly) : Exit Sub
        Dim t As Single
        t = Fix(txtTEnd.Text)
        If t <= 0.0! Then Dim msgResult As MsgBoxResult = MsgBox("", MsgBoxStyle.OkOnly) : Exit Sub
        If t >= EncoderState.TimeRangeNs Then
            t = EncoderState.TimeRangeNs
            txtTEnd.Text = CStr(t)
        End If
        ' CropGor_old turns the button back on, both after an error and after a successful crop.
        Me.OK_Button.Enabled = False
        CropGor_old()
        ' Runs after CropGor_old returns, whether the crop succeeded or stopped on an error.
        My.Forms.MDIParent1.HorizontalCropButton.Checked = False
        EncoderState.Flag36 = False
    End Sub

    Private Sub CropGor_old()
        Dim ch As Integer
        ' GetTempFileName creates an empty uniquely named file, which OpenWrite below then fills
        ' with the cropped traces.
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()
        Dim frm As MainForm
        Dim tn As String
        tn = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

        Dim ss As Long, ScCnt As Long, slen As Long, chEND_L As Integer
        Dim oHdr() As Single, CHBlkLth As Short
        Dim chStart As Long
        ' Each source trace is SampleCount samples followed by 4 header values, all 4-byte singles.
        CHBlkLth = EncoderState.SampleCount + 4
        ReDim oHdr(CHBlkLth - 1)
        chStart = 0
        chEND_L = EncoderState.SampleCount - 1

        ch = FreeFile()
        FileOpen(ch, EncoderState.WorkFilePath, OpenMode.Binary)

        fstr = File.OpenWrite(SignalBuffers.FileTitle)
        slen = SignalBuffers.EndSample - SignalBuffers.StartSample + 1
        EncoderState.Factor22 = CSng(txtTEnd.Text)
        Dim start As Integer = 0
        ' The entered depth is scaled to a sample index: depth 5 with SampleCount = 512 and TimeRangeNs =
        ' 10 gives 256.
        Dim end_ As Integer = CInt(EncoderState.Factor22 * EncoderState.SampleCount / (EncoderState.TimeRangeNs))
        Dim chlen As Integer = end_ - start
        ' The crop length is pushed up to a multiple of 4 by moving the end forward one sample at
        ' a time, with at most 11 extra steps. For example, SampleCount = 500, TimeRangeNs = 10
        ' and depth 3 give end_ = 150; 150 is not a multiple of 4, so end_ becomes 151 and then
        ' 152, where the loop stops.
        If (chlen / 4 <> Fix(chlen / 4)) Then
            Dim dd As Integer = 0
            Do
                end_ = end_ + 1
                If end_ > EncoderState.SampleCount Then end_ = CInt(EncoderState.SampleCount) : start = start - 1
                chlen = end_ - start
                If chlen / 4 = Fix(chlen / 4) Then Exit Do
                dd = dd + 1
                If dd > 10 Then Exit Do
            Loop
        End If
        EncoderState.Factor22 = CSng(txtTEnd.Text)
        ' Any start decrement made in the loop is discarded here, so the crop always begins at
        ' sample 0.
        start = 0
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            frm = CType(EncoderState.ActiveScanForm, MainForm)
            ' The chosen sample range is passed to the form so it can draw the crop line before
            ' any data is written.
            CropRange.LineRedGrad = start
            CropRange.Grad0 = end_
            frm.RedrowGorizCrop()
        End If

        ' Keeps end_ within the samples of a source trace, so the copy loop never reads into the
        ' four header slots.
        If end_ > EncoderState.SampleCount Then end_ = CInt(EncoderState.SampleCount)
        If start < 0 Then start = 0

        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Value = 1
        ' On any error the loop stops and the code from aaa still runs, closing both files and
        ' showing the error; the scan is left as it was.
        On Error GoTo aaa
        Dim ln As Long
        Dim tmp As Single
        ' ss runs from 0 to TotalTraceCount - 1, which stays within the progress bar range set
        ' just above.
        For ss = 0 To EncoderState.TotalTraceCount - 1
            ' DoEvents lets the progress bar repaint and other UI events run between traces.
            Application.DoEvents()
            PrBar.Value = CInt(ss)
            ' FileGet positions are 1-based bytes: with SampleCount = 512, trace 2 starts at 2 * 516 *
            ' 4 + 1 = 4129.
            ScCnt = ss * ((EncoderState.SampleCount + 4) * 4) + 1
            ' Fills the whole oHdr array, one trace's samples plus its four header values, from
            ' that byte position.
            FileGet(ch, oHdr, ScCnt)

            ' Only samples start to end_ - 1 are copied, so each output trace holds end_ - start
            ' samples followed by four header values.
            For ln = start To end_ - 1
                tmp = oHdr(ln)
                lbt = BitConverter.GetBytes(tmp)
                For l = 0 To 3 ' byte
                    fstr.WriteByte(lbt(l))
                Next
            Next
            'write time headers

            ' convert Acscan to SGY format
            tmp = oHdr(EncoderState.SampleCount)
            lbt = BitConverter.GetBytes(tmp)
            For l = 0 To 3 ' byte
                fstr.WriteByte(lbt(l))
            Next

            tmp = oHdr(EncoderState.SampleCount + 1)
            lbt = BitConverter.GetBytes(tmp)
            For l = 0 To 3 ' byte
                fstr.WriteByte(lbt(l))
            Next
            tmp = oHdr(EncoderState.SampleCount + 2)
            lbt = BitConverter.GetBytes(tmp)
            For l = 0 To 3 ' byte
                fstr.WriteByte(lbt(l))
            Next

            ' The fourth header slot is written as 0 rather than copied from the source trace.
            tmp = 0.0
            lbt = BitConverter.GetBytes(tmp)
            For l = 0 To 3 ' byte
                fstr.WriteByte(lbt(l))
            Next
        Next
aaa:
        ' Normal completion also falls through to aaa, but then Err.Number is 0 and this block is
        ' skipped.
        If Err.Number <> 0 Then
            fstr.Close()
            FileClose(ch)
            MsgBox(Err.Description)
            OK_Button.Enabled = True
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Dim dummy2(0) As Single
        fstr.Close()
        FileClose(ch)
        ' Drops the reference to the large trace buffer.
        oHdr = New Single() {0}
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            frm = CType(EncoderState.ActiveScanForm, MainForm)
            With frm
                .LeftCropGor()
                ' The temp file becomes the scan file; WorkFilePath is later set to the same path
                ' through lblTempF, so a second crop reads the already cropped data.
                EncoderState.Text59 = SignalBuffers.FileTitle
                RuntimeState.CurrentSampleName = ""
                .Cursor = Cursors.Default
                ' SampleCount must hold the new sample count before the labels and the scan count below
                ' use it.
                EncoderState.SampleCount = end_ - start

                .lblSampl.Text = CStr(end_ - start)
                ' The entered end depth becomes the new full range, matching the samples that were
                ' kept.
                EncoderState.TimeRangeNs = EncoderState.Factor22
                .lblStart_samp.Text = CStr(0)
                .lblEnd_Samp.Text = CStr(EncoderState.SampleCount)
                .lblStart.Text = CStr(0)
                .lblEnd.Text = CStr(EncoderState.SampleCount)
                .lblRange.Text = CStr(EncoderState.Factor22)
                .lblRange_start.Text = CStr(0)
                .lblRange_end.Text = CStr(EncoderState.Factor22)
                .lblTempF.Text = SignalBuffers.FileTitle
                ch = FreeFile()
                FileOpen(ch, EncoderState.Text59, OpenMode.Binary)
                ' LOF returns the file length in bytes.
                EncoderState.TraceFileLength = LOF(ch)
                FileClose(ch)
                ' Each trace is SampleCount + 4 singles of 4 bytes. For example, 1000 traces of
                ' 152 samples give 1000 × 156 × 4 = 624000 bytes, and 624000 / 4 / 156 = 1000.
                EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))
                EncoderState.Int04 = CInt(.lblEnd.Text)
                ScanListUpdater.UpdateScanLists()
                .lblAmScans.Text = CStr(EncoderState.TotalTraceCount)
                .GetValue()
                EncoderState.WorkFilePath = .lblTempF.Text
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = .lblPalette.Text
                .RedrawPalBMP()
                .UppdateGPS_positions()
                .REDRAW_B()
                .CalluppdateRuller()
                .RedrawAscan_Processing()
                StatusMessages.StatusText = "Number of scans"
                StatusMessages.Show2()
                ' The status bar caption is localized and then has the new trace count appended.
                My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & ":" & CStr(EncoderState.TotalTraceCount)
                StatusMessages.StatusText = "Start Trace/EndTrace"
                StatusMessages.Show2()
                My.Forms.MDIParent1.tstSamTrace.Text = StatusMessages.Value2 & ":" & CStr(EncoderState.SampleCount)
                'range(m)
                StatusMessages.StatusText = "Range(m)"
                StatusMessages.Show2()
                My.Forms.MDIParent1.tstRange.Text = StatusMessages.Value2 & ":" & CStr(EncoderState.Factor22)
            End With
        End If
        Me.Cursor = Cursors.Default
        Me.OK_Button.Enabled = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel leaves the data as it is: it marks SignalBuffers as not valid, clears Flag36 and
        ' the toolbar toggle, and lets the form undo its crop display through LeftCropGor.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            SignalBuffers.IsValid = False
            EncoderState.Flag36 = False
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            My.Forms.MDIParent1.HorizontalCropButton.Checked = False
            With frm
                .LeftCropGor()
                EncoderState.Flag36 = False
            End With
        End If
        Me.Close()
    End Sub

   
End Class
End Namespace
