' Runs a two-pass envelope filter over a binary trace file from a dialog and leaves the result in
' a temporary file. DoEnvelope first copies a thinned set of traces to a temp file, averages their
' FFT magnitude spectra and picks a cutoff bin from the spectrum's decibel levels. It then
' rectifies every trace of the working file, runs it through two IIR_Filter passes and writes the
' records to that temp file. Last, it points EncoderState.WorkFilePath at the temp file.
' EnvelopeMemCon runs DoEnvelope twice, with AbortEnvelope choosing the cutoff rule, then reloads
' the main scan window from the result. UserCancel, set by the Cancel button, is polled once per
' trace while writing.
Option Strict Off

Imports System.IO
Imports App

Namespace PelmeLin
Public Class Envelope
    ''' <summary>
    ''' False makes DoEnvelope take the first bin within 10 dB of the peak. True, set between the
    ''' two passes, makes it take the first bin at least 20 dB away.
    ''' </summary>
    Private AbortEnvelope As Boolean = False
    ''' <summary>
    ''' Output stream on the temp file, opened and closed inside a single DoEnvelope call.
    ''' </summary>
    Private WriteBinFile As FileStream
    Private mySIG As New MAthLibX.SigProcX
    ''' <summary>
    ''' Used only as the 0 to 3 byte index when each single is written out byte by byte.
    ''' </summary>
    Private RecCount As Long
    Private BufferX() As Byte
    ''' <summary>
    ''' Set by Cancel_Button_Click and checked once per trace in the writing loop of DoEnvelope and
    ''' after each pass in EnvelopeMemCon. Envelope_Load resets it.
    ''' </summary>
    Private UserCancel As Boolean = False
    Private x() As Double, IndEx() As Double, OutY() As Double
    Private myFFTX As New MathLibX.FFTX
    ''' <summary>
    ''' Runs both passes with the dialog hidden, without waiting for the OK button.
    ''' </summary>
    Public Sub HideAndProcess()
        Me.Visible = False
        EnvelopeMemCon()
    End Sub
    Private Sub EnvelopeMemCon()
        ' Two passes run back to back. The first, with AbortEnvelope False, filters the original
        ' file. The second reads that output, because DoEnvelope ends by pointing
        ' EncoderState.WorkFilePath at its temp file. A cancel during the first pass skips both the
        ' second pass and the window refresh.
        Dim startFile As String = EncoderState.WorkFilePath
        DoEnvelope()
        AbortEnvelope = True
        If Not UserCancel Then DoEnvelope()
        ' A cancel in either pass puts back the working file the passes started from, so no partly
        ' written output takes the place of the data.
        If UserCancel Then EncoderState.WorkFilePath = startFile
        ' When macro recording is on, this appends a text line for this step to the macro list.
        If RunFlags.Macro_Params Then My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & StringTable.DecodeString(17654) & ");")
        ' With fewer than 12 traces neither pass writes a file, so the scan keeps its own.
        If EncoderState.TotalTraceCount < 12 Then Exit Sub
        If Not UserCancel Then
            ' Me.Close is inside this branch, so with any other kind of active form the dialog
            ' stays open.
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                With CType(EncoderState.ActiveScanForm, MainForm)
                    ' Text59 now names the temp file from the last pass, which is opened only to
                    ' read its byte length.
                    EncoderState.Text59 = PathSettings.LogFolder
                    RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)
                    Dim fnum As Integer = FreeFile()
                    FileOpen(fnum, EncoderState.Text59, OpenMode.Binary)
                    EncoderState.TraceFileLength = LOF(fnum)
                    FileClose(fnum)
                    ' This is the trace count from the file length. 2,064,000 bytes with SampleCount =
                    ' 512 gives 2,064,000 / 4 / 516 = 1000. The count DoEnvelope stored in WrittenTraceCount
                    ' replaces it below.
                    EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))
                    ' CInt throws if lblEnd does not hold a number.
                    EncoderState.Int04 = CInt(.lblEnd.Text)
                    ScanListUpdater.UpdateScanLists()

                    .lblSampl.Text = EncoderState.SampleCount
                    .lblRange.Text = Format(EncoderState.TimeRangeNs, "##,##0")
                    .lblAmScans.Text = EncoderState.WrittenTraceCount
                    EncoderState.TotalTraceCount = CInt(EncoderState.WrittenTraceCount)
                    .lblTempF.Text = PathSettings.LogFolder
                    .GetValue()
                    EncoderState.WorkFilePath = PathSettings.LogFolder
                    Application.DoEvents()
                    EncoderState.WorkFilePath = EncoderState.WorkFilePath
                    EncoderState.ActivePaletteFilePath = .lblPalette.Text
                    .RedrawPalBMP()
                    .REDRAW_B()
                    .RedrawAscan_Processing()
                    Me.Close()
                End With
            End If
        End If
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        EnvelopeMemCon()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' A click during DoEnvelope is handled inside its Application.DoEvents call. The flag is
        ' set and the form closes, and on the next trace the loop sees UserCancel and stops
        ' writing.
        UserCancel = True
        Application.DoEvents()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Public Sub DoEnvelope()

        Dim diff As Single
        Dim VIndex As Integer
        Dim Sample As Long
        Dim Pos As Long
        Dim HDel As Long
        Dim iX As Long
        Dim re As Long
        Dim WritePos As Long = 1
        ' CShort throws OverflowException when SampleCount exceeds 32768.
        Dim LastSample As Short = CShort(EncoderState.SampleCount - 1)
        Dim MinIndex As Long
        Dim MaxAmp, MinAmp As Single
        Dim InputfX(LastSample) As Single
        Me.Cursor = Cursors.WaitCursor

        MaxAmp = -EncoderState.AmplitudeMax
        MinAmp = EncoderState.AmplitudeMax

        Dim Ex, IIR_Filter1 As Double
        Dim IndexP, IndexQ As Integer
        Dim FftIn, FftOut As Double
        Dim FftFlags As Integer

        Dim pow As Long, NLvl As Long, NSwt As Long
        ' With fewer than 12 traces only a message is shown, no file is written and WorkFilePath is left
        ' unchanged.
        If EncoderState.TotalTraceCount < 12 Then
            StatusMessages.StatusText = StringTable.DecodeString(18408)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
        Else
            Dim i As Integer
            Dim M As Double
            ' These defaults are stored in SignalBuffers, so the second pass reuses whatever range
            ' the first pass left.
            If SignalBuffers.StartSample <= 0 Then SignalBuffers.StartSample = 1
            If SignalBuffers.EndSample <= 0 Then SignalBuffers.EndSample = EncoderState.TotalTraceCount - 2
            SignalBuffers.BlockSize = SignalBuffers.EndSample - SignalBuffers.StartSample
            ' WindowType becomes the FFT length. It is SampleCount itself when that is a power of two
            ' from 4 to 65536, otherwise the next power of two above it, so 500 gives 512.
            SignalBuffers.WindowType = 0
            '*****************************
            'Se selecciona el valor exponencial 2,3...16 del FFT
            For pow = 2 To 16
                NLvl = 2 ^ pow
                If NLvl = EncoderState.SampleCount Then
                    SignalBuffers.WindowType = CInt(EncoderState.SampleCount)
                    Exit For
                End If
            Next
            If SignalBuffers.WindowType = 0 Then
                For pow = 2 To 16
                    NLvl = 2 ^ pow
                    NSwt = 2 ^ (pow + 1)
                    If (EncoderState.SampleCount > NLvl) And (EncoderState.SampleCount < NSwt) Then
                        SignalBuffers.WindowType = CInt(NSwt)
                        Exit For
                    End If
                Next
            End If
            ' OverlapCount is half the FFT length, 256 for 512, and the spectrum arrays get
            ' indices 0 to OverlapCount.
            SignalBuffers.OverlapCount = CInt(SignalBuffers.WindowType / 2)
            ReDim SignalBuffers.DecibelValues(SignalBuffers.OverlapCount)
            Dim Y(SignalBuffers.OverlapCount) As Single
            ReDim SignalBuffers.SmoothedValues(SignalBuffers.OverlapCount)
            ReDim SignalBuffers.FilterCoefficients(SignalBuffers.OverlapCount)

            ' Each pass gets a new temp file. The first pass's file becomes the second pass's
            ' input.
            PathSettings.LogFolder = My.Computer.FileSystem.GetTempFileName
            Dim fnu As Integer = FreeFile()
            Dim fnu1 As Integer = FreeFile()

            FileOpen(fnu1, EncoderState.WorkFilePath, OpenMode.Binary)
            Dim fnu2 As Integer = FreeFile()
            FileOpen(fnu2, PathSettings.LogFolder, OpenMode.Binary)

            SignalBuffers.TotalSamples = 0

            Dim VDel As Long
            If EncoderState.TotalTraceCount > 600 Then
                ' This caps the spectrum average at roughly 600 traces. With TotalTraceCount = 1500, VDel =
                ' Fix(2.5) + 1 = 3, so every third trace is used.
                VDel = Fix(EncoderState.TotalTraceCount / 600) + 1
            Else
                VDel = 1
            End If

            ' Copies every VDel-th trace from StartSample to EndSample into the temp file packed
            ' one after another. The loop stops early if a record would run past the end of the
            ' input.
            For HDel = SignalBuffers.StartSample To SignalBuffers.EndSample Step VDel
                ' Each trace record is SampleCount + 4 singles of 4 bytes, and FileGet positions are
                ' 1-based. With SampleCount = 512 a record is 2064 bytes, and trace 3 starts at byte
                ' 4129.
                Pos = ((HDel - 1) * (EncoderState.SampleCount + 4) * 4) + 1
                If Pos + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(fnu1) Then Exit For
                FileGet(fnu1, InputfX, Pos)
                ' Only the SampleCount samples are copied, but WritePos advances a whole record. The
                ' temp file so keeps the input stride, and the loop below can reuse the same Pos
                ' formula.
                FilePut(fnu2, InputfX, WritePos)

                WritePos = WritePos + ((EncoderState.SampleCount + 4) * 4)
                SignalBuffers.TotalSamples = SignalBuffers.TotalSamples + 1
            Next

            FileClose(fnu1)
            ' The FFT buffers have WindowType + 1 slots, and the calls below pass element 1 as the
            ' start.
            ReDim SignalBuffers.InputSamples(SignalBuffers.WindowType)
            ReDim SignalBuffers.OutputReal(SignalBuffers.WindowType)
            Dim Samp_Fs As Long = SignalBuffers.TotalSamples - 1

            ' The last copied trace is not read here, because the bound is TotalSamples - 1.
            For HDel = 1 To Samp_Fs Step 1
                Application.DoEvents()
                Pos = ((HDel - 1) * (EncoderState.SampleCount + 4) * 4) + 1
                If Pos + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(fnu2) Then
                    Exit For
                End If
                FileGet(fnu2, InputfX, Pos)
                ' Samples 0 to 2 of each trace are left out of the FFT input.
                For iX = 3 To EncoderState.SampleCount - 1
                    SignalBuffers.InputSamples(iX) = InputfX(iX)
                Next
                ' A fresh FFT handle is created and closed for every trace.
                IndexP = EoFFTNative.Initialize(2, SignalBuffers.WindowType, 1, 0, 0, 1, 130, FftIn, FftOut, FftFlags)
                i = EoFFTNative.EoFFT(IndexP, SignalBuffers.InputSamples(1), SignalBuffers.OutputReal(1))
                For iX = 1 To CLng(SignalBuffers.WindowType / 2)
                    ' Twice the square root of the sum of squares of InputSamples and OutputReal
                    ' at bins 1 to WindowType/2 goes into DecibelValues(0 to WindowType/2 - 1).
                    ' These are linear magnitudes, not decibels yet.
                    SignalBuffers.DecibelValues(iX - 1) = CSng(Math.Pow(Math.Pow(SignalBuffers.InputSamples(iX), 2) + Math.Pow(SignalBuffers.OutputReal(iX), 2), 0.5) * 2)
                Next
                EoFFTNative.EoFFTClose(IndexP)
                IndexP = 0
                If HDel = 1 Then
                    For iX = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                        Y(iX) = Y(iX) + SignalBuffers.DecibelValues(iX)
                    Next
                End If
                ' Each later trace is averaged with the running value, so newer traces weigh more.
                ' Bin magnitudes 4, 8 and 12 over three traces give 4, then 6, then 9.
                If HDel > 1 Then
                    For iX = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                        Y(iX) = (Y(iX) + SignalBuffers.DecibelValues(iX)) / 2
                    Next
                End If
            Next
            ' Only bins 2 to OverlapCount - 1 get the average. Bins 0 and 1 keep the last trace's
            ' magnitudes.
            For iX = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                SignalBuffers.DecibelValues(iX) = Y(iX)
            Next
            ' Fills SmoothedValues(2 to WindowType/2 - 1) with levels in dB. SampleRate ends as
            ' the index of the bin with the largest averaged magnitude, because MaxAmp starts at
            ' -AmplitudeMax.
            For HDel = 3 To CLng(SignalBuffers.WindowType / 2)
                Application.DoEvents()
                M = SignalBuffers.DecibelValues(HDel - 1) / EncoderState.AmplitudeMax
                ' This gives decibels relative to AmplitudeMax. An amplitude of AmplitudeMax/10 gives -20
                ' dB, and a zero bin gives negative infinity.
                SignalBuffers.SmoothedValues(HDel - 1) = CSng(20 * Math.Log10(M))
                If SignalBuffers.DecibelValues(HDel - 1) > MaxAmp Then
                    MaxAmp = SignalBuffers.DecibelValues(HDel - 1)
                    SignalBuffers.SampleRate = HDel - 1
                End If
            Next
            For HDel = 2 To CLng(SignalBuffers.WindowType / 2 - 1)
                If SignalBuffers.DecibelValues(HDel) < MinAmp Then
                    MinAmp = SignalBuffers.DecibelValues(HDel)
                    ' MinIndex stays 0 when no bin falls below AmplitudeMax.
                    MinIndex = HDel
                End If
            Next
            ' GainDb, HighCutHz and MaxValue below all hold the same value, the dB level of the
            ' peak bin.
            M = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
            SignalBuffers.GainDb = CSng(20 * Math.Log10(M))

            FileClose(fnu2)
            M = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
            SignalBuffers.HighCutHz = CSng(20 * Math.Log10(M))

            M = SignalBuffers.DecibelValues(MinIndex) / EncoderState.AmplitudeMax
            SignalBuffers.LowCutHz = CSng(20 * Math.Log10(M))

            ' This is the peak level minus the minimum level, plus 5. A peak at -6 dB and a
            ' minimum at -46 dB give 45.
            SignalBuffers.FilterOrder = CInt(SignalBuffers.LowCutHz * -1 - SignalBuffers.HighCutHz * -1 + 5)

            M = SignalBuffers.DecibelValues(SignalBuffers.SampleRate) / EncoderState.AmplitudeMax
            SignalBuffers.MaxValue = CSng(20 * Math.Log10(M))

            ' Offset is the reciprocal of the trace time window in seconds, 1e7 for TimeRangeNs =
            ' 100.
            SignalBuffers.Offset = CSng(1 / (EncoderState.TimeRangeNs * 0.000000001))

            SignalBuffers.RmsValue = CSng(SignalBuffers.SampleRate * SignalBuffers.Offset * 0.000001)

            ' With SampleCount = 512 and TimeRangeNs = 100, Offset is 1e7 and MeanValue is 254.5 × 10 =
            ' 2545.
            SignalBuffers.MeanValue = CSng((EncoderState.SampleCount - 3) / 2 * SignalBuffers.Offset * 0.000001)

            ' This overwrites the value set just above. It maps the peak bin index onto the
            ' MeanValue scale: bin 20 with MeanValue 2545 and OverlapCount 256 gives 20 × 2545 /
            ' 255 ≈ 199.6.
            SignalBuffers.RmsValue = SignalBuffers.SampleRate * SignalBuffers.MeanValue / (SignalBuffers.OverlapCount - 1)

            EoFFTNative.EoFFTClose(IndexQ)
            EoFFTNative.EoFFTClose(IndexP)
            SignalBuffers.IsInverted = True
            SignalBuffers.IsNormalized = False
            Me.Cursor = Cursors.Default
            IndexP = 0
            IndexQ = 0
            ReDim SignalBuffers.InputSamples(0)
            ReDim SignalBuffers.OutputReal(0)
            ReDim Y(0)
            FftFlags = 0
            i = 0
            ReDim InputfX(0)

            EncoderState.Factor03 = SignalBuffers.RmsValue

            For Sample = 1 To UBound(SignalBuffers.SmoothedValues)
                diff = Math.Abs(SignalBuffers.SmoothedValues(Sample) - SignalBuffers.GainDb)
            Next
            ' Entries 0 and 1 of SmoothedValues are never filled and stay 0 from the ReDim. In the
            ' first pass, index 1 therefore matches whenever GainDb is within 10 dB of 0. If no
            ' bin matches, VIndex stays 0 and the cutoff below becomes 0.
            If AbortEnvelope = False Then
                For Sample = 1 To UBound(SignalBuffers.SmoothedValues)
                    diff = Math.Abs(SignalBuffers.SmoothedValues(Sample) - SignalBuffers.GainDb)
                    If diff <= 10 Then
                        VIndex = Sample
                        Exit For
                    End If
                Next
            Else
                For Sample = 3 To UBound(SignalBuffers.SmoothedValues)
                    diff = Math.Abs(SignalBuffers.SmoothedValues(Sample) - SignalBuffers.GainDb)
                    If diff >= 20 Then
                        VIndex = Sample
                        Exit For
                    End If
                Next
            End If

            Dim SampRange As Single
            ' This uses the same bin-to-scale mapping as RmsValue. VIndex = 30 with MeanValue 2545
            ' and OverlapCount 256 gives about 299.4. It is scaled by 1e6 below to form the cutoff
            ' passed to IIR_Filter.
            SampRange = VIndex * SignalBuffers.MeanValue / (SignalBuffers.OverlapCount - 1)

            System.GC.WaitForPendingFinalizers()
            Dim IIR_Signal_In(), IIR_Signal_Out() As Double
            ReDim IIR_Signal_In(SignalBuffers.WindowType), IIR_Signal_Out(SignalBuffers.WindowType)
            ' This divides the samples per trace by TimeRangeNs × 1e-9, so 512 samples with TimeRangeNs
            ' = 100 give 5.12e9.
            Dim SAM_RATE As Double = EncoderState.SampleCount / (EncoderState.TimeRangeNs * 0.000000001)

            Dim linX As Integer = FreeFile()
            FileOpen(linX, EncoderState.WorkFilePath, OpenMode.Binary)
            WriteBinFile = File.OpenWrite(PathSettings.LogFolder)

            ' CG is SampleCount + 3, so OutFX and InputfX each hold one whole record of
            ' SampleCount + 4 singles. Int16 overflows past 32767.
            Dim CG As Int16 = (EncoderState.SampleCount + 4) - 1

            ReDim InputfX(CG)
            Dim OutFX(CG) As Single
            Dim LS As Long
            Dim BX As Single

            Dim Cur_Fc0, Cur_FcM As Double
            Dim SigFc0, SigFcM As Double
            Dim SigFc0X, SigFcMX As Double
            Cur_Fc0 = SampRange
            Cur_FcM = 0

            SigFc0 = (Cur_Fc0 * EncoderState.TimeRangeNs) / 1024 * 0.001
            SigFcM = (Cur_FcM * EncoderState.TimeRangeNs) / 1024 * 0.001
            SigFc0X = Cur_Fc0 * 1000000
            ' Cur_FcM is 0, so the second filter pass always receives a cutoff of 0.
            SigFcMX = Cur_FcM * 1000000
            Me.Cursor = Cursors.Default
            ProgressIndicator.Minimum = 0
            ProgressIndicator.Maximum = EncoderState.TotalTraceCount
            ProgressIndicator.Value = 0
            ' Records are 0-based here. WrittenTraceCount is set only when the next record would
            ' pass the end of the file. A cancel, or a file longer than TotalTraceCount + 1
            ' records, leaves its earlier value.
            For RecCount1 As Long = 0 To EncoderState.TotalTraceCount
                Application.DoEvents()
                If UserCancel = True Then Exit For
                ProgressIndicator.Value = CInt(RecCount1)

                Pos = (RecCount1 * (EncoderState.SampleCount + 4) * 4) + 1
                If Pos + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(linX) Then
                    ' The main window later shows WrittenTraceCount as the scan count: the RecCount1 traces written.
                    EncoderState.WrittenTraceCount = RecCount1
                    Exit For
                End If

                FileGet(linX, OutFX, Pos)
                ' Rectifies the trace shifted down one place, so IIR_Signal_In(iX) = |OutFX(iX +
                ' 1)|. IIR_Signal_In(0) is never assigned and stays 0.
                For iX = 1 To EncoderState.SampleCount - 1
                    IIR_Signal_In(iX) = OutFX(iX + 1)
                    If IIR_Signal_In(iX) < 0 Then IIR_Signal_In(iX) *= -1
                Next
                For iX = 0 To EncoderState.SampleCount - 1
                    If iX = 0 Then
                        ' True is passed only for the first sample of each trace. The first pass
                        ' takes its output from Ex.
                        re = mySIG.IIR_Filter(True, IIR_Signal_In(iX), SigFc0X, SAM_RATE, Ex, IIR_Filter1)
                    Else
                        re = mySIG.IIR_Filter(False, IIR_Signal_In(iX), SigFc0X, SAM_RATE, Ex, IIR_Filter1)
                    End If

                    IIR_Signal_Out(iX) = Ex

                Next iX
                For iX = 0 To EncoderState.SampleCount - 1
                    If iX = 0 Then
                        ' The second pass filters the first pass's output with the zero cutoff and
                        ' takes its result from IIR_Filter1, not Ex.
                        re = mySIG.IIR_Filter(True, IIR_Signal_Out(iX), SigFcMX, SAM_RATE, Ex, IIR_Filter1)
                    Else
                        re = mySIG.IIR_Filter(False, IIR_Signal_Out(iX), SigFcMX, SAM_RATE, Ex, IIR_Filter1)
                    End If
                    Dim Ex1 As Single
                    ' 1.41 approximates √2, and the result is clipped to ±AmplitudeMax.
                    Ex1 = IIR_Filter1 * 1.41
                    If Ex1 > EncoderState.AmplitudeMax Then Ex1 = EncoderState.AmplitudeMax
                    If Ex1 < -EncoderState.AmplitudeMax Then Ex1 = -EncoderState.AmplitudeMax

                    InputfX(iX) = Ex1
                    ' The first sample of each output record is always the unfiltered input value,
                    ' whatever the filter produced for index 0.
                    InputfX(0) = OutFX(0)
                Next iX
                ' The output record matches the input layout: SampleCount filtered singles, then the
                ' original singles at SampleCount to SampleCount+2, then a zero in place of the last one.
                ' BitConverter gives the machine byte order.
                For LS = 0 To EncoderState.SampleCount - 1
                    ' Records are written one after another from the start of the temp file, so
                    ' byte offsets match the Pos formula used on read.
                    BX = InputfX(LS)
                    BufferX = BitConverter.GetBytes(BX)
                    RecCount = 0
                    Do While (RecCount <= 3)
                        WriteBinFile.WriteByte(BufferX(RecCount))
                        RecCount = RecCount + 1
                    Loop
                Next LS
                BX = OutFX(EncoderState.SampleCount)
                BufferX = BitConverter.GetBytes(BX)
                RecCount = 0
                Do While (RecCount <= 3)
                    WriteBinFile.WriteByte(BufferX(RecCount))
                    RecCount = RecCount + 1
                Loop
                LS = EncoderState.SampleCount + 1
                BX = OutFX(LS)
                BufferX = BitConverter.GetBytes(BX)
                RecCount = 0
                Do While (RecCount <= 3)
                    WriteBinFile.WriteByte(BufferX(RecCount))
                    RecCount = RecCount + 1
                Loop
                LS = EncoderState.SampleCount + 2
                BX = OutFX(LS)
                BufferX = BitConverter.GetBytes(BX)
                RecCount = 0
                Do While (RecCount <= 3)
                    WriteBinFile.WriteByte(BufferX(RecCount))
                    RecCount = RecCount + 1
                Loop
                BX = 0
                BufferX = BitConverter.GetBytes(BX)
                RecCount = 0
                Do While (RecCount <= 3)
                    WriteBinFile.WriteByte(BufferX(RecCount))
                    RecCount = RecCount + 1
                Loop
            Next RecCount1
            FileClose(linX)
            WriteBinFile.Close()
            linX = FreeFile()

            ' A cancelled pass also reaches this line, which is why EnvelopeMemCon restores its
            ' starting path afterwards.
            EncoderState.WorkFilePath = PathSettings.LogFolder
        End If

    End Sub

    Private Sub Envelope_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both flags are reset here, so each time the dialog opens it starts with the first-pass
        ' cutoff rule and no pending cancel.
        UserCancel = False
        StatusMessages.StatusText = StringTable.DecodeString(17661)
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        cLanguage()
        ' Sets the default culture of the application's threads to en-US.
        Dim fLoadCulture As New System.Globalization.CultureInfo("EN-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = fLoadCulture
        AbortEnvelope = False
        ProgressIndicator.Minimum = 0
        ProgressIndicator.Maximum = EncoderState.TotalTraceCount
        ProgressIndicator.Value = 0
        lblFileName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
    End Sub
    Private Sub cLanguage()
        ' Each button's Tag holds a text key. Setting StatusText, calling Show2 and reading Value2
        ' turns the key into the caption, the same pattern used in Envelope_Load and for the
        ' under-12-traces message.
        StatusMessages.StatusText = CStr(OK_Button.Tag)
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Cancel_Button.Tag)
        StatusMessages.Show2()
        Cancel_Button.Text = StatusMessages.Value2
    End Sub

End Class
End Namespace
