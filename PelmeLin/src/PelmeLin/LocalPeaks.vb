Imports System.Globalization
Imports System.IO
Imports App

Namespace PelmeLin
Public Class LocalPeaks

    ''' <summary>
    ''' Temporary output file created at the start of each run; on success it becomes the new work
    ''' file.
    ''' </summary>
    Dim FileTemp As String
    ''' <summary>
    ''' Set by Button1_Click and checked once per trace in CalcLocMaxMin, but only in the branch
    ''' taken when RunFlags.IsInteractive is off; frmProc_Load resets it to False.
    ''' </summary>
    Dim cancelF As Boolean
    ''' <summary>
    ''' Current input record: SampleCount samples followed by four trailing values, refilled by
    ''' FileGet for each trace.
    ''' </summary>
    Dim aN() As Single
    ''' <summary>
    ''' Output trace, rebuilt for each trace: it starts all zero, the peak routines copy the kept
    ''' windows into it, and CalcLocMaxMin then copies the samples outside iCh1..iCh2 back from aN.
    ''' </summary>
    Dim aNN() As Single
    ''' <summary>
    ''' Peak-count setting. When there are more than iUP + 1 candidates, the routines keep the iUP +
    ''' 1 largest; otherwise they keep them all.
    ''' </summary>
    Dim iUP As Integer
    ''' <summary>
    ''' Half-width of the window copied around each kept peak, in samples.
    ''' </summary>
    Dim iW As Integer
    Dim FSN As FileStream
    Dim i As Long
    Dim ByteArr() As Byte
    Dim k1 As Long
    Dim j As Long
    ''' <summary>
    ''' Index of the extreme found in the segment being scanned; 0 means none was found, and the
    ''' segment then adds no candidate.
    ''' </summary>
    Dim SampleChanged As Long
    Dim k3 As Long
    Dim index As Long
    Dim INT_CH As Integer = -32000
    Dim Ns As Integer = -32000
    Dim kMax As Long
    ''' <summary>
    ''' Extreme of the current trace over samples 3..SampleCount-3, from which AMPL is derived.
    ''' </summary>
    Dim MIN_F As Long = -32000
    ''' <summary>
    ''' Threshold set to the trace extreme times the percent, divided by 100; only samples that
    ''' reach it start a zero-crossing search in the peak routines.
    ''' </summary>
    Dim AMPL As Long
    ''' <summary>
    ''' Bounds of the processing window. aNN takes aN unchanged at indices 0..iCh1 and
    ''' iCh2..SampleCount-1.
    ''' </summary>
    Dim iCh1, iCh2 As Integer
    ''' <summary>
    ''' Number of candidates collected so far in a1, a3 and a4 for the current trace.
    ''' </summary>
    Dim Nap As Integer
    Dim MAX_F As Long = 0
    Dim k2 As Long
    Dim AMPLs() As Long
    ''' <summary>
    ''' Sample indices of the recorded zero crossings. The per-trace reset leaves Amp(0) = 0 until a
    ''' crossing is found.
    ''' </summary>
    Dim Amp() As Long
    ''' <summary>
    ''' Number of recorded crossings minus one. -1 means no crossing, and otherwise Amp(NN) is the
    ''' last crossing.
    ''' </summary>
    Dim NN As Short
    ''' <summary>
    ''' Candidate values: signed in LocalMax_Min and absolute in the other two routines, rounded by
    ''' CLng.
    ''' </summary>
    Dim a1() As Long
    ''' <summary>
    ''' Candidate sample positions, kept parallel to a1.
    ''' </summary>
    Dim a3() As Long
    ''' <summary>
    ''' Copy of a1 that is sorted ascending for the ranking.
    ''' </summary>
    Dim a4() As Long
    ''' <summary>
    ''' Candidate positions reordered to follow a4, so a2(0) is the weakest candidate and
    ''' a2(NapLast) the strongest.
    ''' </summary>
    Dim a2() As Long
    Dim NapLast As Integer
    ''' <summary>
    ''' Index in a2 of the first candidate whose window is kept.
    ''' </summary>
    Dim N1 As Integer
    Dim k As Long = 3

    ''' <summary>
    ''' Localized messages loaded in frmProc_Load; StrChopNg, StrChopBig and StrAmpl are the three
    ''' mode names offered in cmbChop and compared by text in CalcLocMaxMin.
    ''' </summary>
    Dim strTrNum As String
    Dim strNum As String
    Dim strNum1 As String
    Dim strWidth As String
    Dim StrAmpl As String
    Dim StrChopBig As String
    Dim StrChopNg As String

    Public Sub New()

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads every trace from WorkFilePath, runs the selected peak routine, and writes the result to a
    ''' new temp file. TotalTraceCount must hold the trace count and SampleCount the samples per trace.
    ''' </summary>
    Private Sub CalcLocMaxMin()
        ' Under On Error Resume Next a failing statement is skipped and execution goes on with the
        ' next one, so a runtime error neither stops the trace loop nor reaches the caller.
        On Error Resume Next
        FileTemp = My.Computer.FileSystem.GetTempFileName
        Dim step1, posStart, traceLen, kIdx, kOut As Long
        Dim s As Single

        ' The input file is read through legacy file-number I/O, while the output is written
        ' through a FileStream.
        Dim Ifc As Integer = FreeFile()  ' Get unused file number.

        FileOpen(Ifc, EncoderState.WorkFilePath, OpenMode.Binary)
        FSN = File.OpenWrite(FileTemp)
        ' traceLen counts Singles per record, not bytes.
        traceLen = EncoderState.SampleCount + 4
        ReDim aN(traceLen - 1)
        ' Percent used for the threshold; Val reads the leading number of the combo text.
        Dim SC As Short = CShort(Val(cmbTr.Text))
        Dim MDI As MainForm
        For step1 = 0 To EncoderState.TotalTraceCount - 1
            ' ReDim without Preserve gives a new all-zero aNN for each trace, so nothing from the
            ' previous trace survives outside the kept windows. aNN has traceLen + 1 elements, one
            ' more than aN.
            ReDim aNN(traceLen)
            ' Each candidate list is reset to a single zero element; the routines read Amp(0) = 0
            ' when no crossing was recorded.
            ReDim AMPLs(0), Amp(0), a3(0), a1(0), a4(0)
            ' NN = -1 marks that no crossing has been recorded yet.
            NN = -1
            Nap = 0
            ' SampleChanged too, so that a trace without crossings takes no candidate of the one before.
            SampleChanged = 0
            ' DoEvents lets clicks on Button1 and the other controls be handled while the loop
            ' runs.
            Application.DoEvents()
            If RunFlags.IsInteractive Then
                My.Forms.dlgOpenMacro.pbFunction.Value = CInt(traceLen)
                ' In this branch cancellation comes from RunFlags.CancelRequested; the partial
                ' temp file is deleted before the loop is left.
                If RunFlags.CancelRequested Then
                    FileClose(Ifc)
                    FSN.Close()
                    Kill(FileTemp)
                    Exit For
                End If
            End If
            If Not RunFlags.IsInteractive Then
                ' The cancelF path jumps to L0, which redraws MainForm from the file it already
                ' shows instead of taking the temp file.
                If cancelF Then
                    StatusMessages.StatusText = "338"
                    StatusMessages.Show2()
                    MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                    FileClose(Ifc)
                    FSN.Close()
                    Kill(FileTemp)
                    GoTo L0
                End If
                PrBar.Value = CInt(step1)
            End If

            ' Each trace record is SampleCount + 4 Singles of 4 bytes, and FileGet positions count from
            ' 1. With SampleCount = 512 a record is 516 * 4 = 2064 bytes, so trace 2 starts at byte 2 *
            ' 2064 + 1 = 4129.
            posStart = step1 * ((EncoderState.SampleCount + 4) * 4) + 1
            ' The loop stops at the first incomplete record. With SampleCount = 512 and a
            ' 5000-byte file, the record for step1 = 2 would end at byte 6192, so only traces 0
            ' and 1 are written.
            If posStart + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(Ifc) Then Exit For
            FileGet(Ifc, aN, posStart)
            ' Threshold from the largest sample; for example, a maximum of 1000 with SC = 40 gives
            ' AMPL = 400, so LocalMax_Min only starts from samples at or above 400.
            If cmbChop.Text = StrChopBig Then
                MIN_F = -32000
                k1 = 3
                Do While k1 <= EncoderState.SampleCount - 3
                    If aN(k1) >= MIN_F Then MIN_F = CLng(aN(k1))
                    k1 = k1 + 1
                Loop
                AMPL = CLng(MIN_F * SC / 100)
                LocalMax_Min()
            End If

            If cmbChop.Text = StrAmpl Then
                k1 = 3
                Do While k1 <= EncoderState.SampleCount - 3
                    If aN(k1) > MIN_F Then MIN_F = CLng(aN(k1))
                    k1 = k1 + 1
                Loop
                MIN_F = 32000
                k1 = 3
                Do While k1 <= EncoderState.SampleCount - 3
                    If aN(k1) <= MIN_F Then MIN_F = CLng(aN(k1))
                    k1 = k1 + 1
                Loop
                ' Here MIN_F holds the smallest sample, so AMPL is negative. A minimum of -800
                ' with SC = 50 gives AMPL = -400, and LocalMin_Max only starts from samples at or
                ' below -400.
                AMPL = CLng(MIN_F * SC / 100)
                LocalMin_Max()
            End If

            ' Threshold from the largest absolute value, so Amplitude can start from lobes of
            ' either sign.
            If cmbChop.Text = StrChopNg Then
                MIN_F = -32000
                k1 = 3
                Do While k1 <= EncoderState.SampleCount - 3
                    If Math.Abs(aN(k1)) > MIN_F Then MIN_F = CLng(Math.Abs(aN(k1)))
                    k1 = k1 + 1
                Loop
                AMPL = CLng(MIN_F * SC / 100)
                Amplitude()
            End If

            ' These copies overwrite whatever the routine wrote outside the window, so only
            ' indices iCh1+1..iCh2-1 keep filtered values. With iCh1 = 3 and iCh2 = 511 on 512
            ' samples, samples 4..510 are filtered.
            For k1 = 0 To iCh1
                aNN(k1) = aN(k1)
            Next
            For k1 = iCh2 To EncoderState.SampleCount - 1
                aNN(k1) = aN(k1)
            Next

            ' The output record keeps the input length of SampleCount + 4 Singles: SampleCount samples, the
            ' three values at SampleCount..SampleCount+2, and a zero in the last slot.
            For kOut = 0 To EncoderState.SampleCount - 1
                ' Each Single is written as the four bytes BitConverter gives for it.
                s = aNN(kOut)
                ByteArr = BitConverter.GetBytes(s)
                For i = 0 To 3
                    FSN.WriteByte(ByteArr(i))
                Next
            Next
            s = aN(EncoderState.SampleCount)
            ByteArr = BitConverter.GetBytes(s)
            For i = 0 To 3
                FSN.WriteByte(ByteArr(i))
            Next
            kIdx = EncoderState.SampleCount + 1
            s = aN(kIdx)
            ByteArr = BitConverter.GetBytes(s)
            For i = 0 To 3
                FSN.WriteByte(ByteArr(i))
            Next
            kIdx = EncoderState.SampleCount + 2
            s = aN(kIdx)
            ByteArr = BitConverter.GetBytes(s)
            For i = 0 To 3
                FSN.WriteByte(ByteArr(i))
            Next
            s = 0.0F
            ByteArr = BitConverter.GetBytes(s)
            For i = 0 To 3
                FSN.WriteByte(ByteArr(i))
            Next
        Next step1

        Cursor = Cursors.WaitCursor
        FileClose(Ifc)
        FSN.Close()

        ' In interactive runs the caller receives the result path through WorkFilePath and does the
        ' refresh itself.
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            If Not RunFlags.SuppressResult Then
                EncoderState.WorkFilePath = FileTemp
                Cursor = Cursors.Default
                Me.Close()
                Exit Sub
            End If
        End If

        ' When IsCancelled is set, the new path is only stored in WorkFilePath and shown in the
        ' dlgBath label; MainForm is not refreshed.
        If RunFlags.IsCancelled Then
            EncoderState.WorkFilePath = FileTemp
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
        End If

        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                MDI = CType(EncoderState.ActiveScanForm, MainForm)

                ' The trace count is recomputed from the new file's length: bytes / 4 /
                ' (SampleCount + 4). A 20640-byte file with 512 samples gives 20640 / 4 / 516 = 10
                ' traces.
                EncoderState.Text59 = FileTemp
                RuntimeState.CurrentSampleName = "Файл обробки"
                Dim F As Integer = FreeFile() ' Get unused file number.
                FileOpen(F, EncoderState.Text59, OpenMode.Binary)
                EncoderState.TraceFileLength = LOF(F)
                FileClose(F)
                EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))
                EncoderState.Int04 = CInt(MDI.lblEnd.Text)

                ScanListUpdater.UpdateScanLists()

                MDI.lblSampl.Text = CStr(EncoderState.SampleCount)
                MDI.lblRange.Text = Format(EncoderState.TimeRangeNs, "#")
                MDI.lblTempF.Text = FileTemp

                MDI.GetValue()

                ' MainForm.lblTempF was set to FileTemp above, so WorkFilePath is read back from
                ' it after GetValue.
                EncoderState.WorkFilePath = MDI.lblTempF.Text
                Application.DoEvents()

                EncoderState.ActivePaletteFilePath = MDI.lblPalette.Text

                MDI.RedrawPalBMP()
                MDI.REDRAW_B()

                ' The per-trace arrays are shrunk to one element once the file has been written.
                ReDim aNN(0)
                ReDim AMPLs(0), Amp(0), a3(0), a1(0), a4(0)
                ReDim aN(0)

                Cursor = Cursors.Default

                If RunFlags.Macro_Params Then
                    ' Mode codes 0, 1 and 2 match the order of the cmbChop items and the decoding
                    ' in LoadSettings.
                    If cmbChop.Text = StrChopNg Then RunFlags.iChopLocalMinMax = 0
                    If cmbChop.Text = StrChopBig Then RunFlags.iChopLocalMinMax = 1
                    If cmbChop.Text = StrAmpl Then RunFlags.iChopLocalMinMax = 2
                    RunFlags.AmplMinLocalMinMax = CShort(iCh1)
                    RunFlags.AmplMaxLocalMinMax = CShort(iCh2)
                    ' The window flag is 0 only when the window spans 1..SampleCount-1.
                    If Not (iCh2 = EncoderState.SampleCount - 1) Or Not (iCh1 = 1) Then
                        RunFlags.bAmplLocalMinMax = 1
                    Else
                        RunFlags.bAmplLocalMinMax = 0
                    End If

                    ' CByte needs each of these inputs to lie in 0..255.
                    RunFlags.TraceNumber = CByte(Val(txtInt.Text))
                    RunFlags.TraceLength = CByte(Val(txtW.Text))
                    RunFlags.RangeLocalMinMax = CByte(Val(cmbTr.Text))
                    ' Macro line layout: wait, window flag, window start, window end, peak count,
                    ' width, percent, chop code.
                    My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "wait)" & CStr(RunFlags.bAmplLocalMinMax) & "," & CStr(RunFlags.AmplMinLocalMinMax) & "," & CStr(RunFlags.AmplMaxLocalMinMax) & "," & CStr(RunFlags.TraceNumber) & "," & CStr(RunFlags.TraceLength) & "," & CStr(RunFlags.RangeLocalMinMax) & "," & CStr(RunFlags.iChopLocalMinMax) & ");")
                End If

            End If

        End If
        ' Re-enables the button that OK_Button_Click disabled when the run started.
        OK_Button.Enabled = True

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Exit Sub

L0:
        ' On the cancelF path the temp file has already been deleted; MainForm is redrawn from
        ' lblTempF and the progress bar is reset.
        ReDim aN(0)
        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                MDI = CType(EncoderState.ActiveScanForm, MainForm)
                MDI.lblSampl.Text = CStr(EncoderState.SampleCount)
                MDI.lblRange.Text = Format(EncoderState.TimeRangeNs, "#")
                MDI.GetValue()
                EncoderState.WorkFilePath = MDI.lblTempF.Text
                Application.DoEvents()
                EncoderState.ActivePaletteFilePath = MDI.lblPalette.Text
                MDI.RedrawPalBMP()
                MDI.REDRAW_B()
                MDI.CalluppdateRuller()
                MDI.RedrawAscan_Processing()
            End If
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount + 1
            PrBar.Value = 1
            Cursor = Cursors.Default
        End If
        Me.Close()

    End Sub

    Private Sub PrBar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Negative-peak routine. Candidates are segment minima, ranked by absolute value, so the iUP +
    ''' 1 deepest minima keep their windows and only samples at or below zero are copied.
    ''' </summary>
    Private Sub LocalMin_Max()

        k = 3
        index = 0
        ' The For bounds are read once, so every sample from 3 on is tested. Each sample at or
        ' below AMPL records the first later sample at or above zero (searching up to
        ' SampleCount-3), so several samples of one lobe record the same crossing.
        For k1 = k To EncoderState.SampleCount - 1
            If aN(k1) <= AMPL Then
                For k2 = k1 To EncoderState.SampleCount - 3
                    If aN(k2) >= 0 Then
                        ReDim Preserve Amp(index)
                        Amp(index) = k2
                        NN = CShort(NN + 1)
                        index = index + 1
                        k = k2 + 1
                        Exit For
                    End If
                Next
            End If
        Next

        Ns = 32000
        ' The first segment runs from 3 to the first crossing. With no crossing Amp(0) is 0, so
        ' the loop is empty and SampleChanged stays 0.
        For k1 = 3 To Amp(0) ' find global minimum
            If aN(k1) <= Ns Then
                Ns = CInt(aN(k1))
                SampleChanged = k1
            End If
        Next

        If SampleChanged <> 0 Then
            For k3 = 3 To Amp(0)
                aNN(k3) = 0
            Next
            ReDim Preserve a3(Nap)
            ReDim Preserve a4(Nap)
            ReDim Preserve a1(Nap)
            a3(Nap) = SampleChanged
            ' a1 holds the rounded absolute value, a4 a copy for sorting, and a3 the sample
            ' position.
            a1(Nap) = CLng(Math.Abs(aN(SampleChanged)))
            a4(Nap) = a1(Nap)
            Nap = Nap + 1
        End If
        '----------------
        For k1 = 0 To index - 2
            ' Segments run between consecutive crossings and share their end samples. With Amp =
            ' {10, 25, 40}, this loop scans 10..25 and 25..40, and the last-segment step scans
            ' 40..SampleCount-1.
            Ns = 32000
            SampleChanged = 0
            For k3 = Amp(k1) To Amp(k1 + 1)
                ' Using <= means that when values tie, the later sample becomes the candidate.
                If aN(k3) <= Ns Then
                    Ns = CInt(aN(k3))
                    SampleChanged = k3
                End If
            Next
            If SampleChanged <> 0 Then
                For k3 = Amp(k1) To Amp(k1 + 1)
                    aNN(k3) = 0
                Next
                ReDim Preserve a3(Nap)
                ReDim Preserve a1(Nap)
                ReDim Preserve a4(Nap)

                a3(Nap) = SampleChanged
                a1(Nap) = CLng(Math.Abs(aN(SampleChanged)))
                a4(Nap) = a1(Nap)
                Nap = Nap + 1
            End If
        Next

        'last minimum

        ' With no crossing the last segment is the whole trace from sample 3.
        If NN < 0 Then NN = 0 : Amp(0) = 3
        Ns = 32000

        SampleChanged = 0

        For k1 = Amp(NN) To EncoderState.SampleCount - 1 ' last crossing to end sample
            If aN(k1) <= Ns Then
                Ns = CInt(aN(k1))
                SampleChanged = k1
            End If
        Next

        If SampleChanged <> 0 Then
            For k3 = Amp(NN) To EncoderState.SampleCount - 1
                aNN(k3) = 0
            Next
            ReDim Preserve a3(Nap)
            ReDim Preserve a1(Nap)
            ReDim Preserve a4(Nap)
            a3(Nap) = SampleChanged
            a1(Nap) = CLng(Math.Abs(aN(SampleChanged)))
            a4(Nap) = a1(Nap)
            Nap = Nap + 1
        End If

        NapLast = Nap - 1

        ' Ranking: with a1 = {50, 20, 80} at a3 = {100, 200, 300}, a4 sorts to {20, 50, 80} and a2
        ' becomes {200, 100, 300}. When values are equal, the last matching j wins, so tied
        ' candidates map to one position.
        Array.Sort(Of Long)(a4)
        ReDim a2(NapLast)

        For k1 = 0 To NapLast
            kMax = a4(k1)
            For j = 0 To NapLast
                If a1(j) = kMax Then a2(k1) = a3(j)
            Next
        Next

        ' With five candidates (NapLast = 4) and iUP = 2, N1 = 2: the two weakest, a2(0) and
        ' a2(1), are zeroed, and a2(2)..a2(4), that is iUP + 1 peaks, keep their windows.
        N1 = NapLast - iUP
        '----------------
        If iUP < NapLast Then
            For k1 = 0 To N1 - 1
                j = a2(k1)
                aNN(j) = 0
            Next
        End If
        If iUP < NapLast Then
        Else
            N1 = 0
        End If
        For k1 = N1 To NapLast
            j = a2(k1)
            For index = j - iW To j + iW
                ' Windows are clipped to the trace; j = 5 with iW = 10 covers 0..15.
                If index < 0 Or index >= EncoderState.SampleCount Then Continue For
                If aN(index) <= 0 Then
                    aNN(index) = aN(index)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Two-sided routine. Crossings are recorded after samples whose absolute value reaches AMPL,
    ''' candidates are the segment samples with the largest absolute value, and each kept window
    ''' copies only samples with the same sign as its peak.
    ''' </summary>
    Private Sub Amplitude()

        k = 3
        index = 0
        For k1 = k To EncoderState.SampleCount - 1
            If Math.Abs(aN(k1)) >= AMPL Then
                ' A positive sample looks for the next sample at or below zero, and a negative one
                ' for the next at or above zero, so the crossing always follows a sign change.
                If aN(k1) >= 0 Then
                    For k2 = k1 To EncoderState.SampleCount - 3
                        If aN(k2) <= 0 Then
                            ReDim Preserve Amp(index)
                            Amp(index) = k2
                            NN = CShort(NN + 1)
                            index = index + 1
                            k = k2 + 1
                            Exit For
                        End If
                    Next
                End If
                If aN(k1) < 0 Then
                    For k2 = k1 To EncoderState.SampleCount - 3
                        If aN(k2) >= 0 Then
                            ReDim Preserve Amp(index)
                            Amp(index) = k2
                            NN = CShort(NN + 1)
                            index = index + 1
                            k = k2 + 1
                            Exit For
                        End If
                    Next
                End If
            End If
        Next

        ' Ns starts below any absolute value, so the first segment sample always sets
        ' SampleChanged when that segment is not empty.
        Ns = -32000
        For k1 = 3 To Amp(0)
            If Math.Abs(aN(k1)) >= Ns Then
                Ns = CInt(Math.Abs(aN(k1)))
                SampleChanged = k1
            End If
        Next

        If SampleChanged <> 0 Then
            For k3 = 3 To Amp(0)
                aNN(k3) = 0
            Next
            ReDim Preserve a3(Nap)
            ReDim Preserve a4(Nap)
            ReDim Preserve a1(Nap)
            a3(Nap) = SampleChanged
            a1(Nap) = CLng(Math.Abs(aN(SampleChanged)))
            a4(Nap) = a1(Nap)
            Nap = Nap + 1
        End If
        '----------------
        For k1 = 0 To index - 2
            Ns = -32000
            SampleChanged = 0
            For k3 = Amp(k1) To Amp(k1 + 1)
                If Math.Abs(aN(k3)) > Ns Then
                    Ns = CInt(Math.Abs(aN(k3)))
                    SampleChanged = k3
                End If
            Next
            If SampleChanged <> 0 Then
                For k3 = Amp(k1) To Amp(k1 + 1)
                    aNN(k3) = 0
                Next
                ReDim Preserve a3(Nap)
                ReDim Preserve a1(Nap)
                ReDim Preserve a4(Nap)
                a3(Nap) = SampleChanged
                a1(Nap) = CLng(Math.Abs(aN(SampleChanged)))
                a4(Nap) = a1(Nap)
                Nap = Nap + 1
            End If
        Next

        ' With no crossing the last segment is the whole trace from sample 3.
        If NN < 0 Then NN = 0 : Amp(0) = 3
        Ns = -32000
        SampleChanged = 0
        For k1 = Amp(NN) To EncoderState.SampleCount - 1 ' last crossing to end sample
            If Math.Abs(aN(k1)) > Ns Then
                Ns = CInt(Math.Abs(aN(k1)))
                SampleChanged = k1
            End If
        Next

        If SampleChanged <> 0 Then
            For k3 = Amp(NN) To EncoderState.SampleCount - 1
                aNN(k3) = 0
            Next
            ReDim Preserve a3(Nap)
            ReDim Preserve a1(Nap)
            ReDim Preserve a4(Nap)
            a3(Nap) = SampleChanged
            a1(Nap) = CLng(Math.Abs(aN(SampleChanged)))
            a4(Nap) = a1(Nap)
            Nap = Nap + 1
        End If

        NapLast = Nap - 1

        Array.Sort(Of Long)(a4)
        ReDim a2(NapLast)

        For k1 = 0 To NapLast
            kMax = a4(k1)
            For j = 0 To NapLast
                If a1(j) = kMax Then a2(k1) = a3(j)
            Next
        Next

        N1 = NapLast - iUP
        '----------------
        If iUP < NapLast Then
            For k1 = 0 To N1 - 1
                j = a2(k1)
                aNN(j) = 0
            Next
        End If
        If iUP < NapLast Then
        Else
            N1 = 0
        End If
        For k1 = N1 To NapLast
            j = a2(k1)
            ' A peak of exactly zero runs both branches, so its window copies samples of both
            ' signs that are not set to zero by neither…
            If aN(j) >= 0 Then
                For index = j - iW To j + iW
                    If index < 0 Or index >= EncoderState.SampleCount Then Continue For
                    If aN(index) >= 0 Then
                        aNN(index) = aN(index)
                    End If
                Next
            End If
            If aN(j) <= 0 Then
                For index = j - iW To j + iW
                    If index < 0 Or index >= EncoderState.SampleCount Then Continue For
                    If aN(index) <= 0 Then
                        aNN(index) = aN(index)
                    End If
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Positive-peak routine. Crossings follow samples at or above AMPL, candidates are segment
    ''' maxima stored with their sign, and the iUP + 1 highest maxima keep the non-negative samples
    ''' of their windows.
    ''' </summary>
    Private Sub LocalMax_Min()

        k = 3
        index = 0
        For k1 = k To EncoderState.SampleCount - 1
            If aN(k1) >= AMPL Then
                For k2 = k1 To EncoderState.SampleCount - 3
                    If aN(k2) <= 0 Then
                        ReDim Preserve Amp(index)
                        Amp(index) = k2
                        NN = CShort(NN + 1)
                        index = index + 1
                        k = k2 + 1
                        Exit For
                    End If
                Next
            End If
        Next

        Ns = -32000
        For k1 = 3 To Amp(0) ' find global maximum
            ' Using > keeps the first of several equal maxima in the first segment, whereas the
            ' segment loop below uses >= and keeps the last.
            If aN(k1) > Ns Then
                Ns = CInt(aN(k1))
                SampleChanged = k1
            End If
        Next

        If SampleChanged <> 0 Then
            For k3 = 3 To Amp(0)
                aNN(k3) = 0
            Next
            ReDim Preserve a3(Nap)
            ReDim Preserve a4(Nap)
            ReDim Preserve a1(Nap)
            a3(Nap) = SampleChanged
            ' Unlike the other two routines, the value is stored with its sign, so ranking is by
            ' height and a segment maximum below zero sorts lowest.
            a1(Nap) = CLng(aN(SampleChanged))
            a4(Nap) = a1(Nap)
            Nap = Nap + 1
        End If
        '----------------
        For k1 = 0 To index - 2
            Ns = -32000
            SampleChanged = 0

            For k3 = Amp(k1) To Amp(k1 + 1)
                If aN(k3) >= Ns Then
                    Ns = CInt(aN(k3))
                    SampleChanged = k3
                End If
            Next

            If SampleChanged <> 0 Then
                For k3 = Amp(k1) To Amp(k1 + 1)
                    aNN(k3) = 0
                Next
                ReDim Preserve a3(Nap)
                ReDim Preserve a1(Nap)
                ReDim Preserve a4(Nap)
                a3(Nap) = SampleChanged
                a1(Nap) = CLng(aN(SampleChanged))
                a4(Nap) = a1(Nap)
                Nap = Nap + 1
            End If
        Next

        'last maximum

        ' With no crossing the last segment is the whole trace from sample 3.
        If NN < 0 Then NN = 0 : Amp(0) = 3
        Ns = -32000
        SampleChanged = 0
        For k1 = Amp(NN) To EncoderState.SampleCount - 1 ' last crossing to end sample
            If aN(k1) > Ns Then
                Ns = CInt(aN(k1))
                SampleChanged = k1
            End If
        Next

        If SampleChanged <> 0 Then
            For k3 = Amp(NN) To EncoderState.SampleCount - 1
                aNN(k3) = 0
            Next
            ReDim Preserve a3(Nap)
            ReDim Preserve a1(Nap)
            ReDim Preserve a4(Nap)
            a3(Nap) = SampleChanged
            a1(Nap) = CLng(aN(SampleChanged))
            a4(Nap) = a1(Nap)
            Nap = Nap + 1
        End If

        NapLast = Nap - 1

        Array.Sort(Of Long)(a4)
        ReDim a2(NapLast)

        For k1 = 0 To NapLast
            kMax = a4(k1)
            For j = 0 To NapLast
                If a1(j) = kMax Then a2(k1) = a3(j)
            Next
        Next

        N1 = NapLast - iUP
        '----------------
        If iUP < NapLast Then
            For k1 = 0 To N1 - 1
                j = a2(k1)
                aNN(j) = 0
            Next
        End If
        If iUP < NapLast Then
        Else
            N1 = 0
        End If
        For k1 = N1 To NapLast
            j = a2(k1)
            ' The window is 2 * iW + 1 samples wide; OK_Button_Click limits iW to SampleCount / 2.
            For index = j - iW To j + iW
                If index < 0 Or index >= EncoderState.SampleCount Then Continue For
                If aN(index) >= 0 Then
                    aNN(index) = aN(index)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Runs the filter from stored RunFlags settings without showing the form, applying the same
    ''' limits that OK_Button_Click checks for typed input.
    ''' </summary>
    Public Sub LoadSettings()  ' Local Max or Min
        If Not RunFlags.IsCancelled Then
            RunFlags.IsInteractive = True
            EncoderState.Flag34 = False
        End If

        ' The width is capped at half the sample count; with 256 samples a stored width of 200
        ' becomes 128.
        If RunFlags.TraceLength > EncoderState.SampleCount / 2 Then RunFlags.TraceLength = CByte(EncoderState.SampleCount / 2)
        iW = RunFlags.TraceLength
        iUP = RunFlags.TraceNumber
        iCh1 = RunFlags.AmplMinLocalMinMax
        ' iCh2 is capped at SampleCount; at that value the trailing copy loop in CalcLocMaxMin
        ' does nothing.
        If RunFlags.AmplMaxLocalMinMax > EncoderState.SampleCount Then RunFlags.AmplMaxLocalMinMax = CShort(EncoderState.SampleCount)
        iCh2 = RunFlags.AmplMaxLocalMinMax

        ' Sample 3 is the first sample the peak routines scan, so the window never starts lower.
        If iCh1 < 3 Then iCh1 = 3
        If RunFlags.iChopLocalMinMax = 0 Then cmbChop.Text = StrChopNg
        If RunFlags.iChopLocalMinMax = 1 Then cmbChop.Text = StrChopBig
        If RunFlags.iChopLocalMinMax = 2 Then cmbChop.Text = StrAmpl

        Me.Visible = False
        CalcLocMaxMin()

    End Sub
    Private Sub frmProc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Visible = False
        Dim enUS As New CultureInfo("en-US")

        CultureInfo.DefaultThreadCurrentCulture = enUS

        ' Each localized text is fetched by setting a message code, calling Show2 and reading
        ' Value2.
        StatusMessages.StatusText = "009"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2

        ChangeLanguge()

        StatusMessages.StatusText = "085"
        StatusMessages.Show2()
        strTrNum = StatusMessages.Value2

        StatusMessages.StatusText = "086"
        StatusMessages.Show2()
        strNum = StatusMessages.Value2

        StatusMessages.StatusText = "087"
        StatusMessages.Show2()
        strNum1 = StatusMessages.Value2

        StatusMessages.StatusText = "821"
        StatusMessages.Show2()
        strWidth = StatusMessages.Value2

        StatusMessages.StatusText = "814"
        StatusMessages.Show2()
        ' PreviousMessage and LastMessage surround the numeric limit in the range error of
        ' OK_Button_Click.
        StatusMessages.PreviousMessage = StatusMessages.Value2

        StatusMessages.StatusText = "815"
        StatusMessages.Show2()
        StatusMessages.LastMessage = StatusMessages.Value2

        StatusMessages.StatusText = "335"
        StatusMessages.Show2()
        StrChopNg = StatusMessages.Value2

        StatusMessages.StatusText = "336"
        StatusMessages.Show2()
        StrChopBig = StatusMessages.Value2

        StatusMessages.StatusText = "337" 'Амп.
        StatusMessages.Show2()
        StrAmpl = StatusMessages.Value2

        cmbChop.Items.Clear()
        ' The items are added in the order of mode codes 0, 1 and 2, and the first one is the
        ' default.
        Dim i1 As Integer = cmbChop.Items.Add(StrChopNg)
        Dim i2 As Integer = cmbChop.Items.Add(StrChopBig)
        Dim i3 As Integer = cmbChop.Items.Add(StrAmpl)
        cmbChop.Text = StrChopNg

        rbSamp.Checked = True

        cmbTr.Text = "885"

        txtStart.Text = "1"
        ' The default window is the full sample range, numbered from 1.
        txtEnd.Text = CStr(EncoderState.SampleCount)
        lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 0
        cmbTr.Text = "885"

        cancelF = False
        OK_Button.Enabled = True
        Me.Visible = True
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If rbTime.Checked Then
            txtStart.Text = 0
            txtEnd.Text = Format(EncoderState.TimeRangeNs, "0.00")
        End If

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error GoTo L0
        If rbSamp.Checked Then
            txtStart.Text = 1
            txtEnd.Text = CStr(EncoderState.SampleCount)
        End If

L0:
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Controls directly on the form and directly inside GroupBox1 and GroupBox2 whose Tag contains
    ''' IDFN get their text from the message table, with the Tag itself as the code; controls nested
    ''' deeper are not visited.
    ''' </summary>
    Private Sub ChangeLanguge()    'Called from the form's Load handler
        Dim ctl As Control
        Dim strCtrl As String
        For Each ctl In Me.Controls
            On Error Resume Next
            strCtrl = ctl.Tag
            If strCtrl = vbNullString Then  'label has no tag.
                Continue For
            End If
            If strCtrl.Contains("IDFN") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If
        Next ctl
        For Each ctl In GroupBox1.Controls
            On Error Resume Next
            strCtrl = ctl.Tag
            If strCtrl = vbNullString Then  'label has no tag.
                Continue For
            End If
            If strCtrl.Contains("IDFN") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If
        Next ctl
        For Each ctl In GroupBox2.Controls
            On Error Resume Next
            strCtrl = ctl.Tag
            If strCtrl = vbNullString Then  'label has no tag.
                Continue For
            End If
            If strCtrl.Contains("IDFN") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If
        Next ctl
    End Sub
    ''' <summary>
    ''' The button stays disabled while a run is in progress; every rejected input enables it again
    ''' before returning.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        OK_Button.Enabled = False
        Dim SS As String
        SS = txtStart.Text
        If Not IsNumeric(SS) Then
            Dim resp1 As MsgBoxResult = MsgBox(strTrNum, vbCritical, "Error")
            OK_Button.Enabled = True
            Exit Sub
        End If

        SS = txtEnd.Text
        If Not IsNumeric(SS) Then
            Dim resp2 As MsgBoxResult = MsgBox(strNum, vbCritical, "Error")
            OK_Button.Enabled = True
            Exit Sub
        End If

        If rbSamp.Checked Then
            ' Sample numbers are 1-based here: start must lie in 1..SampleCount and end in
            ' start..SampleCount.
            If CDbl(txtStart.Text) <= 0 Or CDbl(txtStart.Text) > EncoderState.SampleCount Then
                Dim resp3 As MsgBoxResult = MsgBox(strTrNum, vbCritical, "Error")
                OK_Button.Enabled = True
                Exit Sub
            End If
            If CDbl(txtEnd.Text) < Val(txtStart.Text) Or CDbl(txtEnd.Text) > EncoderState.SampleCount Then
                Dim resp4 As MsgBoxResult = MsgBox(strNum, vbCritical, "Error")
                OK_Button.Enabled = True
                Exit Sub
            End If
        End If

        If rbSamp.Checked = False Then

            ' In time mode, start and end must lie in 0..TimeRangeNs, and end must not be less
            ' than start.
            If CDbl(txtStart.Text) < 0 Or CDbl(txtStart.Text) > EncoderState.TimeRangeNs Then
                MsgBox(strTrNum, vbCritical, "Error")
                OK_Button.Enabled = True
                Exit Sub
            End If

            If CDbl(txtEnd.Text) < Val(txtStart.Text) Or CDbl(txtEnd.Text) > EncoderState.TimeRangeNs Then
                Dim resp4 As MsgBoxResult = MsgBox(strNum, vbCritical, "Error")
                OK_Button.Enabled = True
                Exit Sub
            End If
        End If

        SS = txtInt.Text
        If Not IsNumeric(SS) Then
            Dim resp4 As MsgBoxResult = MsgBox(strNum1, vbCritical, "Error")
            OK_Button.Enabled = True
            Exit Sub
        End If

        SS = txtW.Text
        If Not IsNumeric(SS) Then
            MsgBox(strWidth, vbCritical, "Error")
            OK_Button.Enabled = True
            Exit Sub
        End If

        Dim itest As Integer

        itest = CInt(Val(txtInt.Text))
        If itest <= 0 Then
            MsgBox(strNum1, vbCritical, "Error")
            OK_Button.Enabled = True
            Exit Sub
        Else
            ' Interval and width must both lie in 1..SampleCount / 2.
            If itest > EncoderState.SampleCount / 2 Then
                Dim respi As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage & " " & CStr(EncoderState.SampleCount / 2 - 1) & " " & StatusMessages.LastMessage, vbCritical, "Error")
                OK_Button.Enabled = True
                Exit Sub
            End If
        End If

        itest = CInt(Val(txtW.Text))
        If itest <= 0 Then
            Dim resp3 As MsgBoxResult = MsgBox(strWidth, vbCritical, "Error")
            OK_Button.Enabled = True
            Exit Sub
        Else
            If itest > EncoderState.SampleCount / 2 Then
                Dim respi As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage & " " & CStr(EncoderState.SampleCount / 2 - 1) & " " & StatusMessages.LastMessage, vbCritical, "Error")
                OK_Button.Enabled = True
                Exit Sub
            End If
        End If

        ' Both values have passed the 1..SampleCount / 2 checks above.
        iW = CInt(Val(txtW.Text))
        iUP = CInt(Val(txtInt.Text))
        If rbSamp.Checked = True Then
            ' The start number is used directly as an index and the end is reduced by one. Start 1
            ' and end 512 give iCh1 = 1, raised to 3 below, and iCh2 = 511.
            iCh1 = CInt(Val(txtStart.Text))
            iCh2 = CInt(Val(txtEnd.Text) - 1)
        End If

        If rbTime.Checked = True Then
            ' Time converts to samples as SampleCount samples over the full range TimeRangeNs. With 512
            ' samples over 100, a start of 25 gives sample 128 and an end of 50 gives 255.
            iCh1 = CInt(Val(txtStart.Text) * EncoderState.SampleCount / EncoderState.TimeRangeNs)
            iCh2 = CInt(Val(txtEnd.Text) * EncoderState.SampleCount / EncoderState.TimeRangeNs - 1)

            ' A converted start outside 1..SampleCount-1 becomes 0 and is then raised to 3. An end
            ' outside 1..SampleCount-1 becomes SampleCount, and the text boxes show the clamped
            ' range.
            If iCh1 <= 0 Or iCh1 >= EncoderState.SampleCount Then
                iCh1 = 0
                txtStart.Text = CStr(0)
            End If
            If iCh2 >= EncoderState.SampleCount Or iCh2 <= 0 Then
                iCh2 = CInt(EncoderState.SampleCount)
                txtEnd.Text = CStr(EncoderState.TimeRangeNs)
            End If

        End If

        If iCh1 < 3 Then iCh1 = 3

        CalcLocMaxMin()
    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closes without running and reports Cancel to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only sets the flag; CalcLocMaxMin sees it on its next trace, because its DoEvents call lets
    ''' this click run during the loop.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        cancelF = True
        Application.DoEvents()
        OK_Button.Enabled = True

    End Sub

    ''' <summary>
    ''' Switching to time units fills the full range 0..TimeRangeNs.
    ''' </summary>
    Private Sub rbTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTime.CheckedChanged
        If rbTime.Checked Then
            txtStart.Text = 0
            txtEnd.Text = Format(EncoderState.TimeRangeNs, "0.00")
        End If

    End Sub

    ''' <summary>
    ''' Switching to sample units fills the full range 1..SampleCount.
    ''' </summary>
    Private Sub rbSamp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSamp.CheckedChanged
        On Error GoTo 10
        If rbSamp.Checked Then
            txtStart.Text = 1
            txtEnd.Text = CStr(EncoderState.SampleCount)
        End If

10:
    End Sub
End Class

End Namespace
