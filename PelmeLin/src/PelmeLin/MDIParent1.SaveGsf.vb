' Exports the active scan window's recording as a binary file at _outputFilePath in two passes.
' The header pass runs only when the active MDI child is a MainForm. It copies label values, gains
' and the free text to fixed byte positions, and it checks that the working file of raw traces can
' be opened. The trace pass then reads the working file record by record and writes each trace as
' 16-bit Shorts from byte 1500. It then goes back to fill the 40-byte block before each trace with
' a marker code and extra values. EncoderState and BinaryDataLoader carry sizes, flags and the
' working file path from the header pass to the trace pass.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Public Sub CreateFileGSF()
        Dim k, i, l As Long
        ' c holds one raw record of Singles as read from the working file, and t holds one output
        ' trace of Shorts.
        Dim c() As Single
        Dim t() As Short

        Dim d As String
        Dim a As Short
        Dim b As Integer
        Dim y As Byte
        ' GainN has slots 0 to 6; only the first six go to the header, and any slot not filled
        ' from the gain list stays 0.
        Dim GainN(6) As Short
        Dim fd1, fd2 As Integer
        Dim fa As Integer
        Dim fGain As Single

        ReDim c(0)
        ReDim t(0)

        ' Any failing statement is skipped and the next one runs, so a failed open or conversion
        ' in the header does not stop the export; a missing working file or a failed trace does.
        On Error Resume Next
        d = Space(250)

        ' Deleting first matters because Binary mode writes over an existing file without
        ' shortening it, so old bytes past the new content would remain.
        If System.IO.File.Exists(_outputFilePath) Then
            Kill(_outputFilePath)
        End If
        ' The format string comes from the string table, and the resulting date text is written at
        ' byte 9.
        BinaryDataLoader.DataTitle = Date.Now.ToString(StringTable.DecodeString(18423))

        Dim DTHStart As Long = 1
        fd1 = FreeFile()

        EncoderState.ActiveScanForm = ActiveMdiChild
        ' With any other child active no header is written, and the trace pass runs on whatever
        ' WorkFilePath, SampleCount and flags EncoderState already holds.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With DirectCast(EncoderState.ActiveScanForm, MainForm)
                d = .txtText.Text
                FileOpen(fd1, _outputFilePath, OpenMode.Binary)
                EncoderState.WorkFilePath = .lblTempF.Text
                EncoderState.ByteCode01 = .lblSystem.Text
                BinaryDataLoader.ChannelMode = .lblSampl.Text

                fd2 = FreeFile()
                Err.Clear()
                ' Error 53 is the runtime's file-not-found code, so a missing working file takes
                ' the same exit as a failed open.
                If System.IO.File.Exists(EncoderState.WorkFilePath) Then FileOpen(fd2, EncoderState.WorkFilePath, OpenMode.Binary) Else Err.Raise(53)
                ' A missing or unreadable working file stops the export: the error is shown and
                ' no file is left at the target.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description)
                    FileClose(fd1)
                    Kill(_outputFilePath)
                    Exit Sub
                End If

                ' One stored trace record is SampleCount samples plus 4 extra Singles, so (SampleCount+4)*4
                ' bytes, e.g. 2064 bytes for 512 samples.
                a = EncoderState.SampleCount + 4 - 1
                ReDim c(a)
                ' This size of t does not reach the trace pass, which sizes t again from
                ' SampleCount.
                b = BinaryDataLoader.ChannelMode + 20
                ReDim t(b)

                ' ByteCode02 goes to byte 78 and tells a reader whether the IsReady pass at the
                ' end writes three extra values per trace.
                If AppSettings3.IsReady = True Then
                    EncoderState.ByteCode02 = 1
                Else
                    EncoderState.ByteCode02 = 0
                End If

                BinaryDataLoader.DisplayMode = .lblAmountP.Text
                ' A DisplayMode over 7 makes the assignments past GainN(6) fail, and they are
                ' skipped.
                If BinaryDataLoader.DisplayMode > 0 Then
                    For i = 0 To BinaryDataLoader.DisplayMode - 1
                        GainN(i) = .lstGain.Items(i)
                    Next
                End If

                BinaryDataLoader.Stride = .lblBackGr.Text
                BinaryDataLoader.TimeOffset = .lblDconst.Text
                BinaryDataLoader.Tolerance = 0.1


                'modes
                BinaryDataLoader.Signature = StringTable.DecodeString(54071)
                ' Header fields go to fixed byte positions counted from 1. Each value's type
                ' decides how many bytes it covers, and where two fields share bytes the later
                ' write remains.
                FilePut(fd1, BinaryDataLoader.Signature, 1, False)

                FilePut(fd1, BinaryDataLoader.Tolerance, 5)
                FilePut(fd1, BinaryDataLoader.DataTitle, 9)
                FilePut(fd1, BinaryDataLoader.ChannelMode, 30)
                ' fa is ScMet divided by (ScansBscanGSkip / Long15), rounded to an Integer: 100
                ' with a skip of 2 and a Long15 of 1 gives 50. A zero skip makes the conversion
                ' fail, so fa keeps 0.
                fa = .lblScMet.Text / (.lblScansBscanGSkip.Text / EncoderState.Long15)

                FilePut(fd1, fa, 32)

                If (EncoderState.Flag41 = True) Then
                    ' With Flag41 set the frame count is fixed at 33 instead of read from
                    ' lblScanSec.
                    BinaryDataLoader.FrameCount = 33
                    FilePut(fd1, BinaryDataLoader.FrameCount, 34)
                Else
                    BinaryDataLoader.FrameCount = .lblScanSec.Text
                    FilePut(fd1, BinaryDataLoader.FrameCount, 34)
                End If

                BinaryDataLoader.GainLeft = .lblRange.Text
                FilePut(fd1, BinaryDataLoader.GainLeft, 36)
                FilePut(fd1, EncoderState.Factor14, 40)

                BinaryDataLoader.MinLevel = .lblHPIIR.Text
                FilePut(fd1, BinaryDataLoader.MinLevel, 44)

                BinaryDataLoader.TimeOffset = EncoderState.Factor08
                FilePut(fd1, BinaryDataLoader.TimeOffset, 48)

                BinaryDataLoader.MaxLevel = .lblLPIIR.Text
                FilePut(fd1, BinaryDataLoader.MaxLevel, 52)

                BinaryDataLoader.RecordType = EncoderState.Factor11
                FilePut(fd1, BinaryDataLoader.RecordType, 56)

                ' TraceCount and the six gains are written only when TraceCount is positive, and
                ' each gain is widened to a 4-byte Single before it is written.
                If SampleFileConverter.TraceCount > 0 Then
                    FilePut(fd1, SampleFileConverter.TraceCount, 58)
                    fGain = GainN(0)
                    FilePut(fd1, fGain, 60)
                    fGain = GainN(1)
                    FilePut(fd1, fGain, 64)
                    fGain = GainN(2)
                    FilePut(fd1, fGain, 81)
                    fGain = GainN(3)
                    FilePut(fd1, fGain, 86)
                    fGain = GainN(4)
                    FilePut(fd1, fGain, 91)
                    fGain = GainN(5)
                    FilePut(fd1, fGain, 96)
                End If

                If (EncoderState.Flag41 = True) Then
                    y = 1
                    FilePut(fd1, y, 99)
                End If

                FilePut(fd1, BinaryDataLoader.Stride, 69)

                EncoderState.MarkerCount = .lblMarkerAm.Text
                FilePut(fd1, EncoderState.MarkerCount, 71)

                ' A system code of 255 puts the system name text at byte 76 in place of the
                ' numeric code.
                If EncoderState.ByteCode01 = 255 Then
                    BinaryDataLoader.WaveformName = .lblSystemU.Text
                    FilePut(fd1, BinaryDataLoader.WaveformName, 76, False)
                Else
                    FilePut(fd1, EncoderState.ByteCode01, 76)
                End If

                FilePut(fd1, EncoderState.ByteCode02, 78)

                ' Comparing a string with Nothing treats Nothing as an empty string, so the text
                ' block is written only for non-empty text.
                If d <> Nothing Then
                    Dim d1 As String
                    Dim iLenText As Byte
                    d1 = Nothing
                    ' The text is capped at 250 characters from byte 101, and the length byte at
                    ' 359 tells a reader how many are valid: a 40-character text stores 40.
                    If d.Length >= 250 Then
                        d1 = d.Substring(0, 250)
                        iLenText = 250
                    Else
                        d1 = d
                        iLenText = d1.Length
                    End If

                    FilePut(fd1, d1, 101, False)
                    FilePut(fd1, iLenText, 359)

                End If

                ' Flag41 sets byte 1450 to 1 and writes Title at byte 336 after the text, so
                ' Title's bytes remain where the two ranges meet.
                If (EncoderState.Flag41 = True) Then
                    y = 1
                    FilePut(fd1, y, 1450)
                    FilePut(fd1, BinaryDataLoader.Title, 336, False)
                End If

                FileClose(fd1)
                FileClose(fd2)

            End With
        End If

        Cursor = Cursors.WaitCursor

        Dim fd11, fd11w As Integer
        Dim g, j, f, q As Long
        Dim w As Integer
        Dim BitMS As Short
        Dim dVal As Double
        Err.Clear()
        fd11w = FreeFile()
        FileOpen(fd11w, EncoderState.WorkFilePath, OpenMode.Binary)

        f = LOF(fd11w)   'byte
        ' TotalTraceCount is the working file length over the record size: 20640 bytes with 512
        ' samples gives 20640 / 2064 = 10 traces.
        EncoderState.TotalTraceCount = f / ((EncoderState.SampleCount + 4) * 4)

        fd11 = FreeFile()

        FileOpen(fd11, _outputFilePath, OpenMode.Binary)

        b = EncoderState.SampleCount + 20
        ' t now holds SampleCount+20 Shorts, which is 2*SampleCount+40 bytes. Only the first
        ' SampleCount are filled, so each slot ends in 40 zero bytes for the later passes to fill.
        ReDim t(b - 1)

        ' One flag per trace, counted from 0 as the slots the marker loop writes.
        ReDim SignalBuffers.SegmentStarts(EncoderState.TotalTraceCount)
        pbSave.Maximum = EncoderState.TotalTraceCount + 1
        pbSave.Minimum = 0
        pbSave.Value = 0
        pbSave.Visible = True

        For i = 1 To EncoderState.TotalTraceCount
            If Err.Number <> 0 Then Exit For
            Application.DoEvents()

            pbSave.Value = i - 1
            UltraLabel8.Text = i
            ' j is the 1-based byte start of trace i in the working file: with 512 samples, trace
            ' 3 starts at 2*2064+1 = 4129.
            j = (i - 1) * ((EncoderState.SampleCount + 4) * 4) + 1
            ' When a record is cut short at the end of the file, c shrinks to roughly the number
            ' of Singles left before FileGet reads it.
            If j + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fd11w) Then
                g = (LOF(fd11w) - j) / 4 - 1
                ReDim c(g)
            End If

            FileGet(fd11w, c, j)

            If EncoderState.MarkerCount > 0 Then
                ' A first sample equal to +AmplitudeMax flags the trace as 1, and -AmplitudeMax flags it
                ' as 2.
                If c(0) = EncoderState.AmplitudeMax Then
                    SignalBuffers.SegmentStarts(i - 1) = 1
                End If
                If c(0) = EncoderState.AmplitudeMax * -1 Then
                    SignalBuffers.SegmentStarts(i - 1) = 2
                End If
            End If

            ' SampleBitDepth picks the scaling to 16 bits: 32 scales AmplitudeMax to 32767, 16 copies, and 8
            ' maps 127 to 32767 (64 gives about 16512). All results are clamped to ±32767.
            If EncoderState.SampleBitDepth = 32 Then
                ' h is the input step per output unit. With AmplitudeMax 1000, a sample of 250
                ' becomes about 8192, because q is a Long and the quotient is rounded.
                Dim h As Single = EncoderState.AmplitudeMax / 32767
                For k = 0 To EncoderState.SampleCount - 1
                    q = c(k) / h
                    If q > 32767 Then
                        q = 32767
                    End If
                    If q < -32767 Then
                        q = -32767
                    End If
                    t(k) = q
                Next
            End If

            If EncoderState.SampleBitDepth = 16 Then
                For k = 0 To EncoderState.SampleCount - 1
                    q = c(k)
                    If q > 32767 Then
                        q = 32767
                    End If
                    If q < -32767 Then
                        q = -32767
                    End If
                    t(k) = q
                Next
            End If

            If EncoderState.SampleBitDepth = 8 Then
                For k = 0 To EncoderState.SampleCount - 1
                    q = c(k) * 32767 / 127
                    If q > 32767 Then
                        q = 32767
                    End If
                    If q < -32767 Then
                        q = -32767
                    End If
                    t(k) = q
                Next
            End If

            ' Each trace slot steps by b*2 = SampleCount*2+40 bytes, the same stride used below for
            ' markers and extra values.
            FilePut(fd11, t, 1500 + (i - 1) * (b * 2))
            DTHStart = DTHStart + b

        Next

        BitMS = -32767
        BinaryDataLoader.MarkerCodeB = -16500
        w = 1500
        ' MarkerCount is numeric, so comparing it with Nothing tests for nonzero.
        If EncoderState.MarkerCount <> Nothing Then
            For g = 0 To EncoderState.TotalTraceCount - 1
                l = g
                If SignalBuffers.SegmentStarts(l) = 1 Then
                    ' w is where trace g's samples start in the output, and the marker Short goes
                    ' 40 bytes before it. That is in the zero tail of trace g-1, or at byte 1460
                    ' for g = 0. With 512 samples, trace 2 has w = 1500+1064*2 = 3628 and its
                    ' marker at 3588.
                    w = 1500 + (EncoderState.SampleCount * 2 + 40) * g
                    j = w - 40
                    FilePut(fd11, BinaryDataLoader.MarkerCodeA, j)
                End If
                If SignalBuffers.SegmentStarts(l) = 2 Then
                    w = 1500 + (EncoderState.SampleCount * 2 + 40) * g
                    j = w - 40
                    FilePut(fd11, BinaryDataLoader.MarkerCodeB, j)
                End If
            Next
        End If

        pbSave.Maximum = EncoderState.TotalTraceCount + 1
        pbSave.Minimum = 0
        pbSave.Value = 0
        pbSave.Visible = True


        ' With Flag41 set, the first extra Single of each record, c(SampleCount), is written as an
        ' 8-byte Double at w-38, right after the marker. The pass stops at the first record that
        ' is not wholly inside the working file.
        If EncoderState.Flag41 = True Then
            For i = 0 To EncoderState.TotalTraceCount - 1
                pbSave.Value = i
                Application.DoEvents()
                j = i * ((EncoderState.SampleCount + 4) * 4) + 1
                If j + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fd11w) Then Exit For
                FileGet(fd11w, c, j)
                w = 1500 + (EncoderState.SampleCount * 2 + 40) * i
                j = w - 38
                dVal = c(EncoderState.SampleCount)
                FilePut(fd11, dVal, j)
            Next
        End If

        ' The IsReady pass writes the first three extra values as Doubles at w-38, w-30 and w-22,
        ' 8 bytes apart inside the 40-byte block. When Flag41 is also set, it rewrites the same
        ' value at w-38.
        If AppSettings3.IsReady = True Then
            For i = 0 To EncoderState.TotalTraceCount - 1
                pbSave.Value = i
                Application.DoEvents()
                j = i * ((EncoderState.SampleCount + 4) * 4) + 1
                If j + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(fd11w) Then Exit For
                FileGet(fd11w, c, j)
                w = 1500 + (EncoderState.SampleCount * 2 + 40) * i
                j = w - 38
                dVal = c(EncoderState.SampleCount)
                FilePut(fd11, dVal, j)
                j = w - 30
                dVal = c(EncoderState.SampleCount + 1)
                FilePut(fd11, dVal, j)
                j = w - 22
                dVal = c(EncoderState.SampleCount + 2)
                FilePut(fd11, dVal, j)
            Next
        End If

        pbSave.Visible = False
        lblPS.Visible = False

        FileClose(fd11)
        FileClose(fd11w)
        ' A trace that fails, such as a record cut short within its samples, stops the export: the
        ' error is shown and the partly written file is deleted, not reported as saved.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Kill(_outputFilePath)
            Cursor = Cursors.Default
            Exit Sub
        End If

        ' Success is reported only after the error check above, through the status log and a
        ' message box.
        StatusMessages.StatusStr = StringTable.DecodeString(16395)
        StatusMessages.OutputToLog()
        StatusMessages.InformStr = StatusMessages.LogStr
        MsgBox(StatusMessages.InformStr)

        Cursor = Cursors.Default
        Exit Sub

    End Sub

End Class



End Namespace
