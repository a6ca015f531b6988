' Rewrites the working scan file into a new temporary file, one record at a time, and then points
' the application at the result. Load sets the captions and the progress bar. Timer1, RunAsMacro
' or Button1 then starts SubtractDC. For each record, SubtractDC reads it into the bufferDCTrace
' field and calls MeanVal, which leaves that record's mean in the MeanV field. It then writes the
' shifted samples and the trailer through the filereading stream. btnStop sets StopLoad, which the
' loop checks after each DoEvents. The RunFlags values decide whether the end result only updates
' WorkFilePath, refreshes the active MainForm, or goes to the EndSub cleanup.
Imports VB = Microsoft.VisualBasic
Imports App
Namespace PelmeLin
''' <summary>
''' Dialog that subtracts each trace's mean from the current scan file and writes the result to a
''' temporary file. Each record is SampleCount samples plus 4 trailer values, all Singles, so it is
''' (SampleCount + 4) * 4 bytes; SampleCount = 512 gives 2064 bytes.
''' </summary>
Public Class dlgSubDC
    ''' <summary>
    ''' Holds one input record. It is reused for every trace and is shared with MeanVal, which reads
    ''' it.
    ''' </summary>
    Dim bufferDCTrace() As Single
    Dim GSample() As Single
    ''' <summary>
    ''' Written by MeanVal and read by the subtraction loop. It holds only the current record's
    ''' mean.
    ''' </summary>
    Dim MeanV As Single
    ''' <summary>
    ''' Set by btnStop. It is polled only in runs that are neither interactive nor cancelled. Load
    ''' and Button1 clear it.
    ''' </summary>
    Dim StopLoad As Boolean
    ''' <summary>
    ''' Write stream on the temporary output file. It is opened at the start of each SubtractDC run
    ''' and closed when the run finishes or stops.
    ''' </summary>
    Dim filereading As System.IO.FileStream
    Dim addr As Long
    ''' <summary>
    ''' The four bytes of one Single from BitConverter, in the machine's byte order.
    ''' </summary>
    Dim bytes() As Byte
    Dim GSampleDC() As Single
    Dim MedianV As Single
    ''' <summary>
    ''' Runs the subtraction at once, without waiting for the timer. IsInteractive is set when the
    ''' run is not cancelled, so the loop drives DlgOpenMacro.pbFunction instead of PrBar and skips
    ''' the StopLoad check.
    ''' </summary>
    Public Sub RunAsMacro()
        If Not RunFlags.IsCancelled Then RunFlags.IsInteractive = True
        Me.Visible = False
        SubtractDC()
    End Sub
    ''' <summary>
    ''' Each caption is fetched by putting a key in StatusText, calling Show2 and reading Value2.
    ''' The progress bar is sized from the current TotalTraceCount, before SubtractDC recounts it.
    ''' </summary>
    Private Sub dlgStandByToRecieveLine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        StatusMessages.StatusText = "Stand by to receive DC subtraction trace. Please wait!"
        StatusMessages.Show2()
        Text = StatusMessages.Value2
        StatusMessages.StatusText = "1000"
        StatusMessages.Show2()
        btnStop.Text = StatusMessages.Value2
        StatusMessages.StatusText = "0"
        StatusMessages.Show2()
        Button1.Text = StatusMessages.Value2

        Me.Label1.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Me.PrBar.Minimum = 0
        Me.PrBar.Maximum = EncoderState.TotalTraceCount
        Me.PrBar.Value = 0

        ' DefaultThreadCurrentCulture applies to threads created afterwards, not to the thread
        ' already running.
        Dim nci As New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = nci
        StopLoad = False

    End Sub
    Public Sub HideDialog()
        ' Stops the timer so that a pending tick cannot start SubtractDC after the dialog is
        ' hidden.
        Timer1.Enabled = False
        If Not RunFlags.IsCancelled Then
            RunFlags.IsInteractive = True
            EncoderState.Flag34 = False
        End If
        Me.Visible = False
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is disabled first so the tick fires only once. Otherwise the DoEvents calls
        ' inside SubtractDC could let another tick re-enter it.
        Me.Timer1.Enabled = False
        SubtractDC()

    End Sub
    Private Sub SubtractDC()
        Dim x As String
        Dim i As Long
        Dim strValue As Single
        Dim j As Long
        Dim FLn As Long
        Dim LPos As Long
        Dim LenChrTrace As Long
        Dim LenChr As Integer

        ' Each run gets a fresh temporary file name. Output goes there, and WorkFilePath is left
        ' unchanged until the run ends.
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName
        x = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)
        ' LenChr is the index of the last sample: SampleCount = 512 gives 511.
        LenChr = CInt(EncoderState.SampleCount - 1)
        Dim FileNum As Integer
        FileNum = FreeFile()
        ' The input is opened here only to measure its length, then closed and reopened for
        ' reading.
        FileOpen(FileNum, EncoderState.WorkFilePath, OpenMode.Binary)
        LenChrTrace = LOF(FileNum)
        EncoderState.TraceFileLength = LenChrTrace
        FileClose(FileNum)
        ' TotalTraceCount is the record count; a 206400-byte file with SampleCount = 512 gives 100.
        EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / ((EncoderState.SampleCount + 4) * 4))
        FileNum = FreeFile()
        FileOpen(FileNum, EncoderState.WorkFilePath, OpenMode.Binary)
        Dim LenChrArray As Short
        ' The buffer holds exactly one record (indices 0 to SampleCount + 3), so FileGet fills it with
        ' one whole trace.
        LenChrArray = CShort(EncoderState.SampleCount + 4 - 1)
        ReDim bufferDCTrace(LenChrArray)
        ' GetTempFileName has already created the file empty. Writes are sequential, so output
        ' records keep the input order.
        filereading = System.IO.File.OpenWrite(SignalBuffers.FileTitle)
        Dim dim2DC As Long
        dim2DC = EncoderState.SampleCount * EncoderState.TotalTraceCount

        ReDim GSample(dim2DC)
        FLn = 0
        Dim b As Single
        ' PrBar is shown only for runs that are neither interactive nor cancelled, with Maximum
        ' set to TotalTraceCount + 1.
        If Not RunFlags.IsInteractive And Not RunFlags.IsCancelled Then
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount + 1
            PrBar.Value = 0
            PrBar.Visible = True
        End If
        LPos = 1
        For j = 0 To EncoderState.TotalTraceCount - 1
            ' DoEvents lets a btnStop click be handled while the loop is running.
            Application.DoEvents()
            If RunFlags.IsInteractive Then
                My.Forms.DlgOpenMacro.pbFunction.Value = CInt(j)
                If RunFlags.CancelRequested Then
                    filereading.Close()
                    FileClose(FileNum)
                    Kill(SignalBuffers.FileTitle)
                    ' The removed output is not handed on: the working file stays.
                    Me.Close()
                    Exit Sub
                End If
            End If
            ' The stop path shows the S34 message and deletes the temporary file. It then jumps to
            ' EndSub, which redraws from the form's existing file.
            If Not RunFlags.IsInteractive And Not RunFlags.IsCancelled Then
                PrBar.Value = CInt(j)
                If StopLoad Then
                    StatusMessages.StatusText = "S34"
                    StatusMessages.Show2()
                    MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                    filereading.Close()
                    FileClose(FileNum)
                    Kill(SignalBuffers.FileTitle)
                    GoTo EndSub
                End If
            End If

            ' LPos is the 1-based byte offset for FileGet. With j = 2 and SampleCount = 512 it is
            ' 2 * 2064 + 1 = 4129.
            LPos = (j * ((EncoderState.SampleCount + 4) * 4)) + 1
            ' A trailing partial record ends the loop instead of being read. For example, 207500
            ' bytes / 2064 = 100.5, which CInt rounds to 101, and record 100 would end past the
            ' file, so the loop exits there.
            If LPos + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(FileNum) Then Exit For
            ' FileGet fills every element of the Single array, starting at byte LPos.
            FileGet(FileNum, bufferDCTrace, LPos)
            Call MeanVal() 'mv'>>mean

            ' Sample 0 is neither shifted nor clipped. With AmplitudeMax = 100 and a mean of 10, a
            ' sample of 130 becomes 120 and is clipped to 100.
            For i = 1 To LenChr
                b = bufferDCTrace(i) - MeanV
                If b > EncoderState.AmplitudeMax Then b = EncoderState.AmplitudeMax
                If b < -EncoderState.AmplitudeMax Then b = -EncoderState.AmplitudeMax
                bufferDCTrace(i) = b
                'end mean
            Next
            ' Writes samples 0 to LenChr. The three blocks after it copy trailer values
            ' SampleCount to SampleCount + 2 unchanged.
            For FLn = 0 To LenChr
                strValue = bufferDCTrace(FLn)

                bytes = BitConverter.GetBytes(strValue)
                For addr = 0 To 3
                    filereading.WriteByte(CByte(bytes(addr)))
                Next addr


            Next
            FLn = LenChr + 1
            strValue = bufferDCTrace(FLn)
            bytes = BitConverter.GetBytes(strValue)
            For addr = 0 To 3
                filereading.WriteByte(CByte(bytes(addr)))
            Next addr

            FLn = LenChr + 2
            strValue = bufferDCTrace(FLn)
            bytes = BitConverter.GetBytes(strValue)
            For addr = 0 To 3
                filereading.WriteByte(CByte(bytes(addr)))
            Next addr


            FLn = LenChr + 3
            strValue = bufferDCTrace(FLn)
            bytes = BitConverter.GetBytes(strValue)
            For addr = 0 To 3
                filereading.WriteByte(CByte(bytes(addr)))
            Next addr

            '>>AD_Time ---
            strValue = 0
            bytes = BitConverter.GetBytes(strValue)
            For addr = 0 To 3
                filereading.WriteByte(CByte(bytes(addr)))
            Next addr
            '--< AD-Time

        Next
        ReDim GSample(0)
        filereading.Close()
        FileClose(FileNum)
        '
        If RunFlags.Macro_Params = True Then
            My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "waitall);")
        End If

        ' An interactive run without SuppressResult hands over the temporary file through
        ' WorkFilePath and closes without refreshing any scan form.
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            If Not RunFlags.SuppressResult Then
                EncoderState.WorkFilePath = SignalBuffers.FileTitle
                Me.Cursor = Cursors.Default
                Me.Close()
                Exit Sub
            End If
        End If
        '

        '
        If RunFlags.IsCancelled Then
            EncoderState.WorkFilePath = SignalBuffers.FileTitle
            My.Forms.DlgBath.Label1.Text = EncoderState.WorkFilePath

        End If
        ' end> change to DC Trace

        '>>in Page Mode
        If Not RunFlags.IsCancelled Then
            ' The display is refreshed only when the active scan form is a MainForm. Otherwise the
            ' dialog closes with OK and this branch leaves WorkFilePath unchanged.
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim f As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                '>> change to DC Trace
                EncoderState.Text59 = SignalBuffers.FileTitle
                RuntimeState.CurrentSampleName = "S129"
                Dim FileNumOF As Integer
                FileNumOF = FreeFile()
                FileOpen(FileNumOF, EncoderState.Text59, OpenMode.Binary)
                Dim LenChrTrace_OF As Long
                LenChrTrace_OF = LOF(FileNumOF)  ' Length of file in bytes

                EncoderState.TraceFileLength = LenChrTrace_OF
                FileClose(FileNumOF)
                ' TotalTraceCount is recounted from the output file: 206400 bytes with SampleCount = 512 gives
                ' 100.
                EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))

                ' CInt fails if lblEnd does not hold a number.
                EncoderState.Int04 = CInt(f.lblEnd.Text)
                ScanListUpdater.UpdateScanLists()
                f.lblSampl.Text = CStr(EncoderState.SampleCount)
                f.lblRange.Text = Format(EncoderState.TimeRangeNs, "0.00")
                '-- change to DC Trace

                f.lblTempF.Text = SignalBuffers.FileTitle
                f.GetValue()
                ' WorkFilePath is read back from lblTempF after GetValue, so it follows whatever
                ' GetValue leaves there.
                EncoderState.WorkFilePath = f.lblTempF.Text
                Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = f.lblPalette.Text
                f.RedrawPalBMP()
                f.REDRAW_B()
                f.RedrawAscan_Processing()
                Me.Cursor = System.Windows.Forms.Cursors.[Default]

            End If

        End If
        ' The success path sets OK. Exit Sub keeps the EndSub block from running.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
        Exit Sub
        '--- End DC trace processing

EndSub:
        ' Reached only from the stop path. Because the temporary file is already deleted, the
        ' redraw uses the form's own lblTempF file.
        ReDim bufferDCTrace(0)
        ReDim GSample(0)
        LPos = 0
        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim f As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                f.lblSampl.Text = CStr(EncoderState.SampleCount)
                f.lblRange.Text = Format(EncoderState.TimeRangeNs, "0.00")

                EncoderState.WorkFilePath = f.lblTempF.Text
                Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = f.lblPalette.Text
                f.RedrawPalBMP()
                f.REDRAW_B()

                f.CalluppdateRuller()
                f.RedrawAscan_Processing()

            End If
            ' The bar and StopLoad are reset so that a rerun through Button1 starts from zero.
            With Me.PrBar
                .Minimum = 0
                .Maximum = EncoderState.TotalTraceCount + 1
                .Value = 0
            End With
            StopLoad = False
            Me.DialogResult = Windows.Forms.DialogResult.OK


        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Averages samples 1 to SampleCount - 1, which is SampleCount - 1 values with index 0 excluded. When
    ''' SampleCount = 1 the divisor is zero and MeanV becomes NaN.
    ''' </summary>
    Private Sub MeanVal()
        Dim i As Integer
        MeanV = 0
        Dim m As Single
        m = 0
        ' Example: SampleCount = 4 with samples 1 to 3 equal to 2, 4 and 6 gives m = 12 and MeanV
        ' = 12 / 3 = 4.
        For i = 1 To EncoderState.SampleCount - 1
            m = m + bufferDCTrace(i)
        Next
        MeanV = (m) / (EncoderState.SampleCount - 1)
    End Sub
    ''' <summary>
    ''' Works on the GSampleDC field, not on NumericArray, and sorts it in place. On Error Resume
    ''' Next makes a failing statement continue at the next one.
    ''' </summary>
    Public Function Median(ByVal NumericArray As Object) As Double
        Dim ArraySize As Long
        Dim MidArray As Long
        Dim Median0 As Double
        Dim Median1 As Double
        On Error Resume Next
        Array.Sort(GSampleDC)

        If Not IsArray(GSampleDC) Then
            Exit Function
        End If
        ArraySize = UBound(GSampleDC) - LBound(GSampleDC) + 1
        ' For indices 0 to 3, UBound is odd, so MidArray = 1 + 0 + 1 = 2. The size of 4 is even,
        ' so the result is (element 1 + element 2) / 2. For indices 0 to 4, MidArray = 2 and
        ' element 2 is returned. MedianV is set only on the even-size path.
        If UBound(GSampleDC) Mod 2 = 0 Then
            MidArray = UBound(GSampleDC) / 2 + LBound(GSampleDC) / 2
        Else
            MidArray = Int(UBound(GSampleDC) / 2) + Int(LBound(GSampleDC) / 2) + 1

        End If

        If (ArraySize Mod 2) <> 0 Then
            Median = GSampleDC(MidArray)
        Else
            Dim MidArray2 As Long
            MidArray2 = MidArray + 1
            Median1 = GSampleDC(MidArray - 1) + GSampleDC(MidArray2 - 1)
            Median0 = Median1 / 2
            Median = Median0
            MedianV = Median0
        End If

    End Function
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ' Only raises the flag. The loop notices it on its next pass.
        StopLoad = True
        Application.DoEvents()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Reruns the whole subtraction from the first record, writing to a new temporary file.
        StopLoad = False
        Call SubtractDC()
    End Sub


End Class
End Namespace
