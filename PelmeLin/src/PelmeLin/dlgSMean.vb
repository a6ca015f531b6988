' Subtracts a sliding-window mean from every trace of the open scan and makes the filtered copy
' the scan's working data. The dialog proposes a time window when it loads. OK_Button_Click or
' MDewow turns that window into a sample width TL2 and its half MeanTrace. OKButtonClick then
' reads each trace from EncoderState.WorkFilePath into the shared Trace array, filters it in
' place, and streams it to a new temporary file. RunFlags decide which progress bar moves, how a
' stop is detected and which forms are refreshed afterwards, so TL2 and MeanTrace must be set
' before OKButtonClick runs.
Imports System.IO
Imports System.Globalization
Imports App

Namespace PelmeLin
Public Class dlgSMean

    ''' <summary>
    ''' OKButtonClick declares a local GroundWave that hides this field, so the filter never writes
    ''' to it.
    ''' </summary>
    Private GroundWave As Single 'Groundwave
    Private TW As Double 'Time Win
    Private TL2 As Integer 'TL2
    Private MeanTrace As Integer 'Mean Trace
    ''' <summary>
    ''' Holds one trace as read from the file: SampleCount samples followed by 4 trailing values.
    ''' The filter changes it in place before it is written out.
    ''' </summary>
    Private Trace() As Single
    Private TempData() As Single
    ''' <summary>
    ''' Mean of the current window. After the main sliding loop it still holds the last window's
    ''' mean, and the tail loop in OKButtonClick relies on that value.
    ''' </summary>
    Private Work As Single 'Work

    ''' <summary>
    ''' Checked once per trace in the non-interactive run. When it is True, processing stops and
    ''' control jumps to StopDose, which resets it to False.
    ''' </summary>
    Private BLN As Boolean

    Private Ttx As Single
    Private fs As FileStream
    Private mylong As Long
    Private myBytes() As Byte

    ''' <summary>
    ''' Each text is passed through StatusMessages.Show2 and read back from Value2. Label2 joins a
    ''' new text with the one saved in PreviousMessage.
    ''' </summary>
    Private Sub InitLanguage_DialogSMean()
        StatusMessages.StatusText = StringTable.DecodeString(18122)
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(18085)
        StatusMessages.Show2()
        StatusMessages.PreviousMessage = StatusMessages.Value2
        StatusMessages.StatusText = StringTable.DecodeString(63964)
        StatusMessages.Show2()
        Label2.Text = StatusMessages.Value2 & "  " & StatusMessages.PreviousMessage
        StatusMessages.StatusText = CStr(Label2.Tag)
        StatusMessages.Show2()
        Label2.Text = StatusMessages.Value2 & "  " & StatusMessages.PreviousMessage
        StatusMessages.StatusText = CStr(OK_Button.Tag)
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Cancel_Button.Tag)
        StatusMessages.Show2()
        Cancel_Button.Text = StatusMessages.Value2


    End Sub
     
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        StatusMessages.StatusText = StringTable.DecodeString(16344)
        StatusMessages.Show2()
        ' An empty window only shows the message and nothing is processed. A non-empty value must
        ' be numeric and greater than zero before the run starts.
        If txtTW.Text = "" = True Then
            Select Case MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly, )


                Case MsgBoxResult.Ok
            End Select
        Else
            Dim value As String = txtTW.Text
            If Not IsNumeric(value) Then
                StatusMessages.StatusText = StringTable.DecodeString(16344)
                StatusMessages.Show2()
                Select Case MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly, )


                    Case MsgBoxResult.Ok
                End Select
                Exit Sub
            End If
            ' The text is converted to a number implicitly for the comparison, so zero and
            ' negative windows are rejected here.
            If txtTW.Text <= 0 = True Then
                Select Case MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly, )

                    Case MsgBoxResult.Ok
                End Select
                Exit Sub
            End If

            TW = txtTW.Text
            ' Converts the window to a sample count using SampleCount samples over the range TimeRangeNs.
            ' Example: TW 5, SampleCount 512, TimeRangeNs 50 gives 512*5/50-1 = 50.2, stored as 50, so
            ' MeanTrace is 25.
            TL2 = (TW * EncoderState.SampleCount / EncoderState.TimeRangeNs - 1)
            ' The division yields a Double that is rounded into an Integer, so an odd TL2 such as
            ' 51 gives 26.
            MeanTrace = (TL2 / 2)
            ' Disabling OK prevents a second run from starting while DoEvents inside the loop lets
            ' clicks through.
            OK_Button.Enabled = False
            OKButtonClick()
        End If

    End Sub

   
    ''' <summary>
    ''' Runs the filter for a macro without showing the dialog and without the checks made by
    ''' OK_Button_Click. If Dewow_Window is not numeric, TW keeps whatever value it already had.
    ''' </summary>
    Public Sub MDewow()
        If RunFlags.IsCancelled = False Then RunFlags.IsInteractive = True
        txtTW.Text = RunFlags.Dewow_Window
        If IsNumeric(txtTW.Text) Then TW = txtTW.Text

        TL2 = (TW * EncoderState.SampleCount / EncoderState.TimeRangeNs - 1)
        MeanTrace = (TL2 / 2)
        Me.Visible = False
        OKButtonClick()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgFilter_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SGPRTime As Double = 0
        txtTW.Text = 0
        InitLanguage_DialogSMean()
        ' The filter works on whichever child window is active when the dialog loads, and every
        ' later refresh goes through EncoderState.ActiveScanForm.
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        Dim newCultureInfo As New CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = newCultureInfo
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim MFT0 As MainForm
            MFT0 = TryCast(EncoderState.ActiveScanForm, MainForm)

            With Me
                Label1.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
                PrBar.Minimum = 0
                PrBar.Maximum = EncoderState.TotalTraceCount
                PrBar.Value = 0
                EncoderState.Factor03 = MFT0.PFrLabel.Text
                ' Gives the default window in ns as twice the period of the PFrLabel value taken
                ' as MHz. Example: 250 gives 2/250e6 s = 8 ns. If that exceeds the range TimeRangeNs,
                ' a tenth of it is used.
                SGPRTime = ((1 / (EncoderState.Factor03 * 1000000)) * 2)

                SGPRTime = SGPRTime * 1000000000
                If SGPRTime > EncoderState.TimeRangeNs Then
                    SGPRTime = SGPRTime * 0.1
                End If
                txtTW.Text = Format(SGPRTime, "0.00")

            End With

        End If


    End Sub

    Private Sub OKButtonClick()
        Dim i As Integer
        Dim i0, Rg2, Rg1, j As Long
        Dim P0 As Single
        Dim GroundWave As Single
        Dim NTRR As Long
        Dim filelocation As Long
        Dim FNameRes As String

        ' GetTempFileName creates an empty file and returns its path. That file receives the
        ' output and becomes the new work file on success.
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()

        FNameRes = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

        Dim LastSample As Integer = EncoderState.SampleCount - 1
        ' Allocates room for SampleCount samples plus 4 trailing values, so a single FileGet reads
        ' exactly one trace record.
        ReDim Trace((EncoderState.SampleCount - 1 + 4))

        Dim iSingle As Single
        Dim Fnumb = FreeFile()
        FileOpen(Fnumb, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)


        fs = File.OpenWrite(SignalBuffers.FileTitle)
        NTRR = (EncoderState.SampleCount * EncoderState.TotalTraceCount)
        ReDim TempData(0 To (NTRR))
        Rg2 = 0
        'Open File and save the Mean data


        If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then
            PrBar.Minimum = 0
            ' The maximum is one more than the trace count, so the last value set in the loop,
            ' TotalTraceCount - 1, stays in range.
            PrBar.Maximum = EncoderState.TotalTraceCount + 1
            PrBar.Value = 0
            PrBar.Visible = True
        End If

        Rg2 = 0
        ' A runtime error anywhere below jumps to NextDose, which closes both files and continues
        ' as if the loop had finished.
        On Error GoTo NextDose

        For i0 = 0 To EncoderState.TotalTraceCount - 1
            Ttx = 0
            Work = 0
            Application.DoEvents()

            ' In the interactive run, progress goes to dlgOpenMacro's bar and
            ' RunFlags.CancelRequested is polled. A stop deletes the temporary file and leaves the
            ' loop for NextDose.
            If RunFlags.IsInteractive = True Then
                My.Forms.dlgOpenMacro.pbFunction.Value = i0
                If RunFlags.CancelRequested = True Then
                    fs.Close()

                    FileClose(Fnumb)
                    Kill(SignalBuffers.FileTitle)

                    Exit For
                End If
            End If


            ' In the non-interactive run, progress goes to this dialog's own bar and BLN is polled
            ' instead.
            If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then
                PrBar.Value = (i0)
                If BLN Then
                    StatusMessages.StatusText = StringTable.DecodeString(26302)
                    StatusMessages.Show2()
                    MsgBox(StatusMessages.Value2)


                    fs.Close()

                    FileClose(Fnumb)
                    Kill(SignalBuffers.FileTitle)

                    GoTo StopDose
                End If

            End If

            ' Each stored trace is SampleCount samples plus 4 trailing values, all 4-byte singles, and
            ' FileGet positions are 1-based. Example: with 512 samples, trace 2 starts at byte
            ' 2*516*4+1 = 4129.
            filelocation = (i0 * ((EncoderState.SampleCount + 4) * 4) + 1)
            FileGet(Fnumb, Trace, filelocation)
            'Find Mean
            Ttx = 0
            Work = 0
            P0 = 0
            ' Slides the window along the trace and writes the result only to the sample at its
            ' centre, so the first MeanTrace samples and sample 0 keep their values. Results are
            ' clamped to plus or minus AmplitudeMax.
            For Rg1 = 1 To EncoderState.SampleCount - TL2 - 1
                Ttx = 0
                Work = 0
                For i = Rg1 To Rg1 + TL2
                    Ttx = Ttx + Trace(i)
                Next
                Work = Ttx / (TL2 + 1)

                'Dewow
                i = (Rg1 + MeanTrace)
                GroundWave = (Trace(i) - Work)
                If GroundWave > EncoderState.AmplitudeMax Then GroundWave = EncoderState.AmplitudeMax
                If GroundWave < -EncoderState.AmplitudeMax Then GroundWave = -EncoderState.AmplitudeMax
                Trace(i) = GroundWave

            Next Rg1

            ' Covers the samples after the last centre using the final window's Work. With the
            ' same example, it runs from 512-50+25 = 487 to 511.
            For Rg1 = (EncoderState.SampleCount - TL2 + MeanTrace) To EncoderState.SampleCount - 1
                GroundWave = (Trace(Rg1) - Work)
                If GroundWave > EncoderState.AmplitudeMax Then GroundWave = EncoderState.AmplitudeMax
                If GroundWave < -EncoderState.AmplitudeMax Then GroundWave = -EncoderState.AmplitudeMax
                Trace(Rg1) = GroundWave
            Next Rg1

            'SAVE DEWOWED DATA


            For j = 0 To LastSample
                iSingle = CSng(Trace(j))
                myBytes = BitConverter.GetBytes(iSingle)
                For mylong = 0 To 3
                    fs.WriteByte(myBytes(mylong))
                Next
            Next

            'SAVE ALL DATA OR SKIP
            i = LastSample + 1
            iSingle = CSng(Trace(i))
            myBytes = BitConverter.GetBytes(iSingle)
            For mylong = 0 To 3
                fs.WriteByte(myBytes(mylong))
            Next
            i = LastSample + 2
            iSingle = CSng(Trace(i))
            myBytes = BitConverter.GetBytes(iSingle)
            For mylong = 0 To 3
                fs.WriteByte(myBytes(mylong))
            Next
            i = LastSample + 3
            iSingle = CSng(Trace(i))
            myBytes = BitConverter.GetBytes(iSingle)
            For mylong = 0 To 3
                fs.WriteByte(myBytes(mylong))
            Next
            iSingle = 0
            myBytes = BitConverter.GetBytes(iSingle)
            For mylong = 0 To 3
                fs.WriteByte(myBytes(mylong))
            Next
        
        Next i0


' Reached after the last trace, after an interactive stop, or on a runtime error.
NextDose:



        ReDim TempData(0 To 0)
        fs.Close()

        FileClose(Fnumb)
        ' An interactive run that does not suppress its result adopts the temporary file and
        ' closes at once. It skips the form refresh, the macro entry and DialogResult.
        If RunFlags.IsInteractive = True And RunFlags.SuppressResult = False Then
            If RunFlags.SuppressResult = False Then
                'ReName Temp file

                EncoderState.WorkFilePath = SignalBuffers.FileTitle
                Me.Cursor = Cursors.Default
                Me.Close()
                Exit Sub

            End If

        End If


        ' When IsCancelled is set, the new path is only recorded and shown in dlgBath's label. The
        ' main form is not redrawn.
        If RunFlags.IsCancelled = True Then

            EncoderState.WorkFilePath = SignalBuffers.FileTitle
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath

        End If


        If RunFlags.IsCancelled = False Then


            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                Dim MFT1 As MainForm
                MFT1 = TryCast(EncoderState.ActiveScanForm, MainForm)

                EncoderState.Text59 = SignalBuffers.FileTitle
                RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)
                MFT1.lblSampl.Text = EncoderState.SampleCount
                MFT1.lblRange.Text = Format(EncoderState.TimeRangeNs, "0.0000")
                MFT1.lblTempF.Text = SignalBuffers.FileTitle
                MFT1.GetValue()
                EncoderState.WorkFilePath = MFT1.lblTempF.Text
                Dim fnum = FreeFile()
                ' Reopens the output to get its length, from which the trace count is derived.
                ' Example: 100 traces of 512 samples give 100*516*4 = 206400 bytes, and
                ' 206400/4/516 = 100.
                FileOpen(fnum, EncoderState.Text59, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                EncoderState.TraceFileLength = LOF(fnum)
                FileClose(fnum)


                EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)
                ' TL2 is overwritten here with the main form's lblEnd value, so any later
                ' filtering must recompute it from the window.
                TL2 = MFT1.lblEnd.Text
                ScanListUpdater.UpdateScanLists()

                Call Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = MFT1.lblPalette.Text
                MFT1.RedrawPalBMP()

                MFT1.UppdateGPS_positions()


                MFT1.REDRAW_B()
                MFT1.RedrawAscan_Processing()

                Me.Cursor = Cursors.Default
            End If
            OK_Button.Enabled = True
        End If

        ' Appends a macro line carrying the window text, with any comma changed to a point.
        If RunFlags.Macro_Params = True Then
            Dim StrX As String
            Dim NewString As String
            Dim DemoString As String = ""

            If txtTW.Text <> "" = True Then
                StrX = (txtTW.Text)
                NewString = StrX
                If StrX.Contains(",") Then
                    NewString = StrX.Replace(",", ".")
                End If
                DemoString = NewString
            End If

            My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "preparebarcode)" & DemoString & ");")
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
        Exit Sub


' Reached only from the BLN check. It frees the buffers and redraws the main form from its own
' lblTempF path, leaving the previous work file in use. It also resets the progress bar and BLN.
StopDose:
        ReDim Trace(0)
        ReDim TempData(0)
        filelocation = 0

        If RunFlags.IsCancelled = False Then

            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                Dim MFT5 As MainForm
                MFT5 = TryCast(EncoderState.ActiveScanForm, MainForm)

                MFT5.lblSampl.Text = CStr(EncoderState.SampleCount)
                MFT5.lblRange.Text = Format(EncoderState.TimeRangeNs, "0.0000")
                EncoderState.WorkFilePath = MFT5.lblTempF.Text
                Application.DoEvents()

                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = MFT5.lblPalette.Text
                MFT5.RedrawPalBMP()

                MFT5.UppdateGPS_positions()


                MFT5.REDRAW_B()

                MFT5.CalluppdateRuller()

                MFT5.RedrawAscan_Processing()

            End If
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount + 1
            PrBar.Value = 1
            BLN = False
            OK_Button.Enabled = True
        End If

        FileClose(Fnumb)

        Me.Close()


    End Sub

    ''' <summary>
    ''' Sums the samples from MeanTrace+1 to the last sample and divides the total by TL2 into Work.
    ''' An error in the loop leaves Work at zero and the sum is discarded.
    ''' </summary>
    Private Sub CenterF()
        Dim i0 As Integer
        On Error GoTo NextDose
        Work = 0
        Ttx = 0
        For i0 = (MeanTrace + 1) To EncoderState.SampleCount - 1
            Ttx = Ttx + Trace(i0)
        Next

        Work = Ttx / (TL2)
        Exit Sub
NextDose:
        'ERROR
    End Sub

    Private Sub txtTW_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtTW.TextChanged


    End Sub
End Class
End Namespace
