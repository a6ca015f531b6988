' Reads a binary trace file one record at a time, scales samples 3 to SampleCount - 1 of each
' record by the matching _gainValues entry with clipping to ±AmplitudeMax, and writes every record
' to a new temp file. ProcessGainFile is the only method here and works on state shared with the
' rest of dlgGain and the application: the _echoWeights record buffer, the _gainValues curve, the
' _readBuffer and _fileOffset byte-writing fields, and the EncoderState, RunFlags and
' SignalBuffers settings. After the loop, RunFlags decides where the new path goes: back to an
' interactive caller, to dlgBath, or into the MainForm labels and redraw calls. When macro
' recording is on, a macro line is built from the gain settings. A non-interactive stop jumps to
' GainStopped, which deletes the partial output and refreshes MainForm.
Imports System.IO
Imports App

Namespace PelmeLin
    Partial Public Class dlgGain
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Applies the gain curve to every trace of the file named by WorkFilePath and writes the result
        ''' to a new temp file. The result then goes to the caller, to ScanViewHost or to MainForm,
        ''' and the settings may be added as a macro line. On Error Resume Next below makes any
        ''' failing statement fall through to the next one.
        ''' </summary>
        Private Sub ProcessGainFile()
            ' The upper bound is SampleCount + 3, so the array holds SampleCount + 4 singles, which is
            ' exactly one trace record.
            Dim n As Long = EncoderState.SampleCount + 4 - 1
            ' Sizing the buffer once before the loop means each FileGet fills the whole array with
            ' one full record. Nothing from the previous trace is left in it when the next trace
            ' is scaled.
            ReDim _echoWeights(n)

            On Error Resume Next
            ' In non-interactive runs Button2 stays disabled while traces are processed. It is
            ' enabled again on both the finished path and the stopped path.
            If RunFlags.IsInteractive = False Then
                Button2.Enabled = False
            End If

            ' GetTempFileName creates a new empty file and returns its path.
            ' SignalBuffers.FileTitle keeps that path for the rest of the run: it is deleted on a
            ' stop and handed on as the result when the run finishes.
            SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName

            Dim Str$ = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

            ' FreeFile returns an unused VB file number. The input is opened in Binary mode so
            ' FileGet can read at any byte position. The output is a FileStream that is written in
            ' sequence, so output records follow the trace order of the loop.
            Dim F1% = FreeFile()
            FileOpen(F1%, EncoderState.WorkFilePath, OpenMode.Binary)
            _dataStream = File.OpenWrite(SignalBuffers.FileTitle)

            Dim FLen&

            FLen& = LOF(F1%) 'length of the file (bytes)

            Dim P&, Z&
            Dim Ch As Short
            Dim CurPos&
            Dim tmp As Single
            Dim MF As MainForm

            P = 0

            ' The dialog's own progress bar is used only for non-interactive runs. Interactive
            ' runs report progress on dlgOpenMacro.pbFunction instead.
            If RunFlags.IsInteractive = False Then
                PrBar.Minimum = 0
                ' The bar runs to TotalTraceCount + 1 while the loop sets values 0 to TotalTraceCount - 1, so it never
                ' reaches the maximum during the run.
                PrBar.Maximum = EncoderState.TotalTraceCount + 1
                PrBar.Value = 1
                PrBar.Visible = True
            End If
            Ch = EncoderState.SampleCount - 1
            Button5.Enabled = True

            P = 0
            Dim Nend As Integer
            Nend = CInt(EncoderState.SampleCount - 1)
            ' When IsCancelled is set, progress is also shown on dlgBath. That bar's maximum is
            ' TotalTraceCount, and the loop sets values up to TotalTraceCount - 1.
            If RunFlags.IsCancelled Then
                With My.Forms.dlgBath
                    .pbFunction.Minimum = 0
                    .pbFunction.Maximum = EncoderState.TotalTraceCount
                    .pbFunction.Value = 0
                End With
            End If

            ' One pass handles one trace record. With TotalTraceCount = 0 the loop does not run,
            ' and the temp file is left empty.
            For P = 0 To EncoderState.TotalTraceCount - 1
                ' DoEvents lets the form handle pending input on every trace, so the cancel flags
                ' checked below can change while the loop runs.
                Application.DoEvents()

                ' For interactive runs a cancel closes both files and deletes the partial temp
                ' file. It sets Aborted and closes the dialog, so WorkFilePath is never replaced.
                If RunFlags.IsInteractive = True Then
                    My.Forms.dlgOpenMacro.pbFunction.Value = P
                    If RunFlags.CancelRequested Then
                        _dataStream.Close()
                        FileClose(F1%)
                        Kill(SignalBuffers.FileTitle)
                        RunFlags.Aborted = True
                        Me.Close()
                        Exit Sub
                    End If
                End If
                ' For non-interactive runs a stop shows a message, discards the partial output and
                ' enables Button1 again. It then skips all result handling by jumping to
                ' GainStopped.
                If RunFlags.IsInteractive = False Then
                    PrBar.Value = P
                    If _cancelRequested = True Then
                        MsgBox(StringTable.DecodeString(65398))
                        _dataStream.Close()
                        FileClose(F1%)
                        Kill(SignalBuffers.FileTitle)
                        Button1.Enabled = True

                        GoTo GainStopped
                    End If
                End If

                If RunFlags.IsCancelled Then
                    With My.Forms.dlgBath
                        .pbFunction.Value = P
                    End With
                End If

                ' Each trace is SampleCount + 4 singles of 4 bytes, and FileGet positions start at 1.
                ' Example: with SampleCount = 512 a record is 2064 bytes, so trace P = 2 starts at byte
                ' 4129.
                CurPos& = P * ((EncoderState.SampleCount + 4) * 4) + 1

                ' FileGet reads as many singles as _echoWeights holds, starting at CurPos, which
                ' overwrites the buffer with trace P.
                FileGet(F1%, _echoWeights, CurPos&)

                Dim i1&, m2!
                ' Indices 0 to 2 and SampleCount to SampleCount + 2 are left unscaled. Sample i uses gain
                ' entry i - 1.
                For i1& = 3 To EncoderState.SampleCount - 1
                    ' Example: if sample 3 holds 200 and _gainValues(2) is 1.5, the stored value
                    ' becomes 300. The loop reads gain entries 2 through SampleCount - 2.
                    m2! = _echoWeights(i1&) * _gainValues(i1& - 1)

                    ' Clips to ±AmplitudeMax. Example: with AmplitudeMax = 1000, a product of 1500 becomes
                    ' 1000 and one of -1200 becomes -1000.
                    If m2! >= EncoderState.AmplitudeMax Then
                        m2! = EncoderState.AmplitudeMax
                    End If
                    If m2! <= -EncoderState.AmplitudeMax Then
                        m2! = -EncoderState.AmplitudeMax
                    End If

                    _echoWeights(i1&) = m2!
                Next i1&

                'Save the temp file
                For Z& = 0 To EncoderState.SampleCount - 1
                    ' Writes samples 0 to SampleCount - 1 as little-endian singles in the same layout
                    ' FileGet reads.
                    tmp = _echoWeights(Z&)
                    ' _readBuffer holds the four bytes of the current single. The field
                    ' _fileOffset is reused as the byte counter for each four-byte write below.
                    _readBuffer = BitConverter.GetBytes(tmp)
                    For _fileOffset = 0 To 3
                        _dataStream.WriteByte(_readBuffer(_fileOffset))
                    Next
                Next Z&
                ' The three trailing values at SampleCount to SampleCount + 2 are copied through unchanged.
                tmp = _echoWeights(EncoderState.SampleCount)
                _readBuffer = BitConverter.GetBytes(tmp)
                For _fileOffset = 0 To 3
                    _dataStream.WriteByte(_readBuffer(_fileOffset))
                Next

                Dim Dum1 As Short
                Dum1 = EncoderState.SampleCount + 1
                tmp = _echoWeights(Dum1)
                _readBuffer = BitConverter.GetBytes(tmp)
                For _fileOffset = 0 To 3
                    _dataStream.WriteByte(_readBuffer(_fileOffset))
                Next

                Dim Dum2 As Short
                Dum2 = EncoderState.SampleCount + 2
                tmp = _echoWeights(Dum2)
                _readBuffer = BitConverter.GetBytes(tmp)
                For _fileOffset = 0 To 3
                    _dataStream.WriteByte(_readBuffer(_fileOffset))
                Next

                ' The last slot of every output record is written as zero rather than copied. This
                ' keeps the record at SampleCount + 4 singles.
                tmp = 0
                _readBuffer = BitConverter.GetBytes(tmp)
                For _fileOffset = 0 To 3
                    _dataStream.WriteByte(_readBuffer(_fileOffset))
                Next

            Next P&

            ' After the last trace, _gainCurve is shrunk to a single element. _gainValues, which
            ' the loop read, is not changed here.
            ReDim _gainCurve(0)

            ' Closing the output stream flushes every record before the MainForm path reopens the
            ' file to measure its length.
            _dataStream.Close()
            FileClose(F1%)

            ' When SuppressResult is set, an interactive run does not return here. It continues to
            ' the dlgBath, MainForm and macro steps below.
            If RunFlags.IsInteractive = True And RunFlags.SuppressResult = False Then
                If RunFlags.SuppressResult = False Then
                    ' The interactive caller receives the temp file path through WorkFilePath, and the
                    ' dialog closes without touching MainForm or the macro list.
                    EncoderState.WorkFilePath = SignalBuffers.FileTitle
                    Me.Close()
                    Exit Sub
                End If
            End If

            ' For a dlgBath run the new file becomes the working file and its path is shown on
            ' dlgBath.Label1. The MainForm block below is skipped.
            If RunFlags.IsCancelled = True Then
                EncoderState.WorkFilePath = SignalBuffers.FileTitle
                My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
            End If

            If RunFlags.IsCancelled = False Then
                ' MainForm is refreshed only when the active scan form is a MainForm. Otherwise no
                ' display is updated, though the macro step still runs.
                If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                    MF = CType(EncoderState.ActiveScanForm, MainForm)
                    EncoderState.Text59 = SignalBuffers.FileTitle
                    RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)
                    ' The finished temp file is opened again only to read its byte length with
                    ' LOF. This works because the output stream was already closed.
                    Dim F1mf% = FreeFile()
                    FileOpen(F1mf%, EncoderState.Text59, OpenMode.Binary)
                    EncoderState.TraceFileLength = LOF(F1mf%)
                    FileClose(F1mf%)
                    ' The trace count is recomputed from the new file length. Example: 2,064,000
                    ' bytes / 4 / 516 = 1000 traces for SampleCount = 512.
                    EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)
                    ' Int04 takes the lblEnd text before the scan lists are updated and the labels
                    ' below are rewritten.
                    EncoderState.Int04 = MF.lblEnd.Text
                    Call ScanListUpdater.UpdateScanLists()
                    With MF
                        .lblSampl.Text = EncoderState.SampleCount
                        .lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
                        .lblAmScans.Text = EncoderState.TotalTraceCount
                        .lblTempF.Text = SignalBuffers.FileTitle
                        ' GetValue runs before WorkFilePath is read back from lblTempF, so WorkFilePath
                        ' follows whatever the form holds after GetValue.
                        .GetValue()
                        EncoderState.WorkFilePath = .lblTempF.Text
                        Application.DoEvents()

                        EncoderState.WorkFilePath = EncoderState.WorkFilePath
                        EncoderState.ActivePaletteFilePath = .lblPalette.Text

                        ' The palette, B-scan and A-scan redraws run only after WorkFilePath and
                        ' ActivePaletteFilePath have been set from the form.
                        .RedrawPalBMP()
                        .REDRAW_B()
                        .RedrawAscan_Processing()
                    End With
                End If
            End If

            ' Button2 is enabled again on every path that reaches this point, interactive or not.
            Button2.Enabled = True

            ' The gain settings are recorded as a macro line only while a macro is being recorded.
            If RunFlags.Macro_Params = True Then

                ' The point count comes from the combo box text. Only the values 1 to 10 are
                ' matched by the macro-line checks below; any other count adds no line.
                RunFlags.DIV_NGains = cmbGainPoints.Text

                ' The selected function name is mapped to a code from 0 to 4. If no name matches,
                ' Macro_Function keeps whatever value it held before.
                If cmbFunction.Text = _firstFunctionName Then
                    RunFlags.Macro_Function = 0
                End If
                If cmbFunction.Text = _dacFunctionName Then
                    RunFlags.Macro_Function = 1
                End If
                If cmbFunction.Text = _dacFunctionAltName Then
                    RunFlags.Macro_Function = 2
                End If
                If cmbFunction.Text = _averageModeName Then
                    RunFlags.Macro_Function = 3
                    ' In average mode the point count comes from GainSetPointCount instead of the combo box.
                    RunFlags.DIV_NGains = CByte(EncoderState.GainSetPointCount)
                End If
                If cmbFunction.Text = _secondFunctionName Then
                    RunFlags.Macro_Function = 4
                End If

                Dim tmpStr1 As String = ""
                Dim tmpStr As String

                ' The window text is stored with every occurrence of string 6080 replaced by
                ' string 4852. String 6080 is also the separator between macro fields, so without
                ' this the value could split into extra fields. tmpStr1 carries the converted text
                ' into the macro line and stays empty if the box is empty.
                If txtWS.Text <> "" Then
                    tmpStr = txtWS.Text
                    Dim tmpVal As String = tmpStr
                    If tmpStr.Contains(StringTable.DecodeString(6080)) Then
                        tmpVal = tmpStr.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                    End If

                    tmpStr1 = tmpVal
                    RunFlags.DIV_WindowStartSec = CSng(tmpVal)
                End If

                ' DIV_WindowStartSec is always set from the time range, replacing any value taken
                ' from txtWS. Example: TimeRangeNs = 200 gives 20. The text in tmpStr1 is still
                ' what goes into the macro line.
                RunFlags.DIV_WindowStartSec = EncoderState.TimeRangeNs / 10

                Dim S0 As String
                Dim S1 As String
                Dim S2 As String
                Dim S3 As String
                Dim S4 As String
                Dim S5 As String
                Dim S6 As String
                Dim S7 As String
                Dim S8 As String
                Dim S9 As String

                ' All ten factors use format 55469, except in average mode, where factors 0 to 7
                ' use format 30686 and factors 8 and 9 keep 55469.
                If RunFlags.Macro_Function <> 3 Then
                    S0 = Format(EncoderState.Factors10(0), StringTable.DecodeString(55469))
                    S1 = Format(EncoderState.Factors10(1), StringTable.DecodeString(55469))
                    S2 = Format(EncoderState.Factors10(2), StringTable.DecodeString(55469))
                    S3 = Format(EncoderState.Factors10(3), StringTable.DecodeString(55469))
                    S4 = Format(EncoderState.Factors10(4), StringTable.DecodeString(55469))
                    S5 = Format(EncoderState.Factors10(5), StringTable.DecodeString(55469))
                    S6 = Format(EncoderState.Factors10(6), StringTable.DecodeString(55469))
                    S7 = Format(EncoderState.Factors10(7), StringTable.DecodeString(55469))
                    S8 = Format(EncoderState.Factors10(8), StringTable.DecodeString(55469))
                    S9 = Format(EncoderState.Factors10(9), StringTable.DecodeString(55469))
                Else
                    S0 = Format(EncoderState.Factors10(0), StringTable.DecodeString(30686))
                    S1 = Format(EncoderState.Factors10(1), StringTable.DecodeString(30686))
                    S2 = Format(EncoderState.Factors10(2), StringTable.DecodeString(30686))
                    S3 = Format(EncoderState.Factors10(3), StringTable.DecodeString(30686))
                    S4 = Format(EncoderState.Factors10(4), StringTable.DecodeString(30686))
                    S5 = Format(EncoderState.Factors10(5), StringTable.DecodeString(30686))
                    S6 = Format(EncoderState.Factors10(6), StringTable.DecodeString(30686))
                    S7 = Format(EncoderState.Factors10(7), StringTable.DecodeString(30686))
                    S8 = Format(EncoderState.Factors10(8), StringTable.DecodeString(55469))
                    S9 = Format(EncoderState.Factors10(9), StringTable.DecodeString(55469))
                End If

                Dim tmp2 As String

                ' Each formatted factor gets the same separator replacement as the window text, so
                ' no factor can split the macro line.
                tmp2 = S0
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S0 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S1
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S1 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S2
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S2 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S3
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S3 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S4
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S4 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S5
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S5 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S6
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S6 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S7
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S7 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S8
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S8 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                tmp2 = S9
                If tmp2.Contains(StringTable.DecodeString(6080)) Then
                    S9 = tmp2.Replace(StringTable.DecodeString(6080), StringTable.DecodeString(4852))
                End If

                ' A single gain point is written with the count 2 and S0 repeated, so the line has
                ' the same shape as a two-point line.
                If RunFlags.DIV_NGains = 1 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(2) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(17291))
                End If

                ' Each line is string 65439, then the function code, the point count, the window
                ' text and the first N factors, joined by string 6080 and ended by string 17291.
                ' Example: with DIV_NGains = 3 the fields are code, 3, window, S0, S1 and S2.
                If RunFlags.DIV_NGains = 2 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(17291))
                End If

                If RunFlags.DIV_NGains = 3 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(17291))
                End If

                If RunFlags.DIV_NGains = 4 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(6080) _
                                                        & S3 & StringTable.DecodeString(17291))
                End If

                If RunFlags.DIV_NGains = 5 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(6080) _
                                                        & S3 & StringTable.DecodeString(6080) & S4 & StringTable.DecodeString(17291))
                End If

                If RunFlags.DIV_NGains = 6 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(6080) _
                                                        & S3 & StringTable.DecodeString(6080) & S4 & StringTable.DecodeString(6080) & S5 & StringTable.DecodeString(17291))
                End If

                If RunFlags.DIV_NGains = 7 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(6080) _
                                                        & S3 & StringTable.DecodeString(6080) & S4 & StringTable.DecodeString(6080) & S5 & StringTable.DecodeString(6080) & S6 & StringTable.DecodeString(17291))
                End If

                If RunFlags.DIV_NGains = 8 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(6080) _
                                                        & S3 & StringTable.DecodeString(6080) & S4 & StringTable.DecodeString(6080) & S5 & StringTable.DecodeString(6080) & S6 & StringTable.DecodeString(6080) _
                                                        & S7 & StringTable.DecodeString(17291))
                End If
                If RunFlags.DIV_NGains = 9 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(6080) _
                                                        & S3 & StringTable.DecodeString(6080) & S4 & StringTable.DecodeString(6080) & S5 & StringTable.DecodeString(6080) & S6 & StringTable.DecodeString(6080) _
                                                        & S7 & StringTable.DecodeString(6080) & S8 & StringTable.DecodeString(17291))
                End If

                ' Ten points is the largest count handled, and it uses every factor from S0 to S9.
                If RunFlags.DIV_NGains = 10 Then
                    My.Forms.MDIParent1.lstMacro.Items.Add(StringTable.DecodeString(65439) & CStr(RunFlags.Macro_Function) & StringTable.DecodeString(6080) & CStr(RunFlags.DIV_NGains) & StringTable.DecodeString(6080) _
                                                        & tmpStr1 & StringTable.DecodeString(6080) & S0 & StringTable.DecodeString(6080) & S1 & StringTable.DecodeString(6080) & S2 & StringTable.DecodeString(6080) _
                                                        & S3 & StringTable.DecodeString(6080) & S4 & StringTable.DecodeString(6080) & S5 & StringTable.DecodeString(6080) & S6 & StringTable.DecodeString(6080) _
                                                        & S7 & StringTable.DecodeString(6080) & S8 & StringTable.DecodeString(6080) & S9 & StringTable.DecodeString(17291))
                End If

            End If
            ' DialogResult is set to OK before closing, so a caller that showed the dialog modally
            ' can tell a finished run from a cancelled one.
            DialogResult = DialogResult.OK
            Me.Close()
            Exit Sub
' This label is reached only by the GoTo in the non-interactive stop branch. By then the partial
' temp file has already been deleted.
GainStopped:
            ' Both buffers are shrunk to one element, and the next run sizes _echoWeights again at
            ' its start.
            ReDim _echoWeights(0)
            ReDim _gainCurve(0)

            CurPos& = 0

            ' On this path lblTempF was never set to the temp file. WorkFilePath is read back from
            ' whatever the form holds after GetValue, and the display is redrawn from it, with an
            ' extra ruler update.
            If RunFlags.IsCancelled = False Then
                If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                    MF = CType(EncoderState.ActiveScanForm, MainForm)
                    With MF
                        .lblSampl.Text = EncoderState.SampleCount
                        .lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
                        .GetValue()
                        EncoderState.WorkFilePath = .lblTempF.Text
                        Application.DoEvents()

                        EncoderState.WorkFilePath = EncoderState.WorkFilePath
                        EncoderState.ActivePaletteFilePath = .lblPalette.Text

                        .RedrawPalBMP()
                        .REDRAW_B()
                        .CalluppdateRuller()
                        .RedrawAscan_Processing()
                    End With
                End If
                ' The progress bar is reset to its start values, so a later run begins from the
                ' same state.
                PrBar.Minimum = 0
                PrBar.Maximum = EncoderState.TotalTraceCount + 1
                PrBar.Value = 1
            End If
            Button2.Enabled = True

            FileClose(F1%)
            ' The stop flag is cleared, so the next run does not stop on its first trace.
            _cancelRequested = False
        End Sub
    End Class
End Namespace
