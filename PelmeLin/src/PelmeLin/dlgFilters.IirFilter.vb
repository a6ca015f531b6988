' Runs every trace of the binary work file through two IIR filter passes and writes the filtered
' records to a new temporary file. ApplyFiltersIIR reads each fixed-size record with FileGet. Its
' samples go through _signalProcessor.IIR_Filter, first with the txtLP value and then with the
' txtHP value. The result is clamped to ±AmplitudeMax and written back byte by byte with the
' record's trailing values. RunFlags chooses how progress, cancellation and the result are
' handled. Afterwards the temp file becomes the work file and the main form is refreshed, or on
' the error path the temp file is deleted and the main form redrawn from its own labels.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports App

Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form

    Public Sub ApplyFiltersIIR()

        ' With On Error Resume Next, a failing step is skipped and the loop carries on with
        ' whatever values it has. A non-numeric text box or a missing work file are examples.
        On Error Resume Next
        ' GetTempFileName creates an empty file, so the output holds only the records written
        ' below.
        _tempFilePath = My.Computer.FileSystem.GetTempFileName
        _tempFileName = My.Computer.FileSystem.GetName(_tempFilePath)

        Dim FileStr As Integer
        FileStr = FreeFile()
        FileOpen(FileStr, EncoderState.WorkFilePath, OpenMode.Binary)
        _outputStream = File.OpenWrite(_tempFilePath)

        Dim ii As Int16
        Dim ix As Long
        Dim offset_ As Long
        Dim Temp() As Single
        Dim jj As Long, kk As Long, mm As Long
        Dim ByteValue As Single

        ' Upper bound SampleCount + 3 gives SampleCount + 4 elements, which is exactly one record.
        ii = EncoderState.SampleCount + 4 - 1
        ' Temp's element count sets how many singles FileGet reads, so both buffers must stay
        ' exactly one record long.
        ReDim _copyBuffer(0 To ii)
        ReDim Temp(0 To ii)

        _elapsedTicks = 0

        _bandwidth = Trim(txtLP.Text)
        _highPassValue = Trim(txtHP.Text)
        ' The text box strings are converted implicitly because Option Strict is Off. For example,
        ' txtLP = 2 gives _endTime = 2000000, the value the first filter pass receives.
        _lowPassNormalized = _bandwidth * EncoderState.TimeRangeNs / 1024 * 0.001
        _averageValue = _highPassValue * EncoderState.TimeRangeNs / 1024 * 0.001
        _endTime = _bandwidth * 1000000
        _centerFrequency = _highPassValue * 1000000

        EncoderState.WrittenTraceCount = 0
        ' WrittenTraceCount is raised only after a whole record is written, so it always equals
        ' the number of complete records in the temp file.
        For ix = 0 To EncoderState.TotalTraceCount - 1
            Application.DoEvents()
            If RunFlags.IsInteractive Then
                My.Forms.dlgOpenMacro.pbFunction.Value = ix
                ' On cancel, both files are closed, the partial temp file is deleted and Aborted
                ' is set before leaving the loop.
                If RunFlags.CancelRequested Then
                    FileClose(FileStr)
                    _outputStream.Close()
                    Kill(_tempFilePath)
                    RunFlags.Aborted = True
                    Exit For
                End If
            End If

            ' Only a run that is neither interactive nor cancelled checks _hasError. It reports
            ' the error and jumps to DONE, skipping the result handling below.
            If (Not RunFlags.IsInteractive) And (Not RunFlags.IsCancelled) Then
                If _hasError Then
                    StatusMessages.StatusText = StringTable.DecodeString(26302)
                    StatusMessages.Show2()
                    MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                    FileClose(FileStr)
                    _outputStream.Close()
                    Kill(_tempFilePath)
                    GoTo DONE
                End If
                PrBar.Value = ix
            End If


            ' Each trace is one record of SampleCount + 4 singles, and FileGet offsets start at 1. For
            ' example, with SampleCount = 512 a record is 516 × 4 = 2064 bytes, so trace 2 starts at
            ' byte 4129.
            offset_ = ix * (EncoderState.SampleCount + 4) * 4 + 1

            ' This stops at the first record that would run past the end of the file, so a short
            ' tail is dropped. With 20640 bytes and 2064-byte records, trace 10 would end at byte
            ' 22704, so ten traces are kept.
            If (offset_ + (EncoderState.SampleCount + 4) * 4) - 1 > LOF(FileStr) Then
                EncoderState.WrittenTraceCount = ix
                Exit For
            End If
            FileGet(FileStr, Temp, offset_)
            ' Temp(0) is not a sample, so only samples 1 to SampleCount-1 go into _inputSamples, at
            ' the same positions.
            For jj = 1 To EncoderState.SampleCount - 1
                _inputSamples(jj) = Temp(jj)
            Next
            For jj = 0 To EncoderState.SampleCount - 1
                If jj = 0 Then

                    ' The first argument is 1 only for sample 0 of a trace, so each trace begins
                    ' its pass with that flag set.
                    kk = _signalProcessor.IIR_Filter(1, _inputSamples(jj), _endTime, _filterCoefficient, _filterOutput, _filterLastOutput)
                Else
                    kk = _signalProcessor.IIR_Filter(0, _inputSamples(jj), _endTime, _filterCoefficient, _filterOutput, _filterLastOutput)
                End If
                ' The first pass's _filterOutput becomes the input of the second pass.
                _doubleBuffer(jj) = _filterOutput
            Next

            For jj = 0 To EncoderState.SampleCount - 1
                If jj = 0 Then

                    kk = _signalProcessor.IIR_Filter(1, _doubleBuffer(jj), _centerFrequency, _filterCoefficient, _filterOutput, _filterLastOutput)
                Else
                    ' The second pass takes _filterLastOutput rather than _filterOutput as its
                    ' result.
                    kk = _signalProcessor.IIR_Filter(0, _doubleBuffer(jj), _centerFrequency, _filterCoefficient, _filterOutput, _filterLastOutput)
                End If
                ' limit output values
                If _filterLastOutput > EncoderState.AmplitudeMax Then _filterLastOutput = EncoderState.AmplitudeMax
                ' With AmplitudeMax = 32767, an output of 40000 is stored as 32767 and −40000 as
                ' −32767.
                If _filterLastOutput < -EncoderState.AmplitudeMax Then _filterLastOutput = -EncoderState.AmplitudeMax

                _copyBuffer(jj) = _filterLastOutput
                ' Slot 0 is overwritten with the input's first value on every step, so it passes
                ' through unfiltered.
                _copyBuffer(0) = Temp(0)
            Next

            ' The output record keeps the input size: SampleCount samples, then three trailing values
            ' copied unchanged, then a zero. This lets the same offset formula read the temp file.
            For mm = 0 To EncoderState.SampleCount - 1
                ByteValue = _copyBuffer(mm)
                ' BitConverter gives the machine's byte order, the same layout FileGet reads
                ' singles in.
                _valueBytes = BitConverter.GetBytes(ByteValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                Next _byteIndex
            Next mm


            ByteValue = Temp(EncoderState.SampleCount)
            _valueBytes = BitConverter.GetBytes(ByteValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next _byteIndex

            kk = EncoderState.SampleCount + 1
            ByteValue = Temp(kk)
            _valueBytes = BitConverter.GetBytes(ByteValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next _byteIndex

            kk = EncoderState.SampleCount + 2
            ByteValue = Temp(kk)
            _valueBytes = BitConverter.GetBytes(ByteValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next _byteIndex

            ByteValue = 0
            _valueBytes = BitConverter.GetBytes(ByteValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next _byteIndex

            EncoderState.WrittenTraceCount = EncoderState.WrittenTraceCount + 1
        Next

        FileClose(FileStr)
        _outputStream.Close()

        ' In an interactive run the temp file simply becomes the work file. The method then
        ' returns before the main form, Button3 or DialogResult are touched.
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            If Not RunFlags.SuppressResult Then
                EncoderState.WorkFilePath = _tempFilePath
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
        End If

        ' In batch mode the new work file path is also shown on dlgBath.
        If RunFlags.IsCancelled Then
            EncoderState.WorkFilePath = _tempFilePath
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
        End If


        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                With CType(EncoderState.ActiveScanForm, MainForm)

                    EncoderState.Text59 = _tempFilePath
                    RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)
                    Dim FileStr2 As Integer
                    FileStr2 = FreeFile()
                    FileOpen(FileStr2, EncoderState.Text59, OpenMode.Binary)
                    ' TraceFileLength is measured from the finished temp file, so it reflects only
                    ' the records actually written.
                    EncoderState.TraceFileLength = LOF(FileStr2)
                    FileClose(FileStr2)
                    ' TotalTraceCount is set from the file size while the scan lists update, and is then
                    ' replaced by WrittenTraceCount. For example, 20640 bytes / 4 / 516 gives 10 traces.
                    EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)
                    EncoderState.Int04 = .lblEnd.Text
                    ScanListUpdater.UpdateScanLists()
                    .lblSampl.Text = EncoderState.SampleCount
                    .lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
                    .lblAmScans.Text = EncoderState.WrittenTraceCount
                    EncoderState.TotalTraceCount = EncoderState.WrittenTraceCount
                    .lblTempF.Text = _tempFilePath
                    ' GetValue runs after lblTempF holds the temp path, and WorkFilePath is then
                    ' read back from that label.
                    Call .GetValue()
                    EncoderState.WorkFilePath = .lblTempF.Text
                    EncoderState.ActivePaletteFilePath = .lblPalette.Text

                    Call .REDRAW_B()
                    Call .RedrawAscan_Processing()


                End With
            End If
        End If

        Button3.Enabled = True
        ' DialogResult is set to OK only on this non-interactive, non-cancelled success path.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        ' Shrinking the buffers to one element releases the record-sized arrays between runs.
        ReDim _copyBuffer(0)
        ReDim _inputSamples(0)


        Exit Sub
' Reached only through the GoTo on _hasError.
DONE:

        ReDim _copyBuffer(0)
        ReDim _inputSamples(0)

        offset_ = 0
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With CType(EncoderState.ActiveScanForm, MainForm)
                .lblSampl.Text = EncoderState.SampleCount
                .lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
                ' WorkFilePath is taken from the main form's label, not from the temp file, before
                ' the views are redrawn.
                EncoderState.WorkFilePath = .lblTempF.Text
                Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = .lblPalette.Text
                Call .RedrawPalBMP()
                Call .REDRAW_B()
                Call .RedrawAscan_Processing()

            End With
        End If

        Button3.Enabled = True
        PrBar.Minimum = 0
        ' The progress bar is reset so that a later run starts from the beginning.
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 1
        _hasError = False

        FileClose(FileStr)
        _outputStream.Close()
        ' The temp file holds only part of the output at this point, so it is deleted.
        Kill(_tempFilePath)

        ReDim _copyBuffer(0)
        ReDim _inputSamples(0)

    End Sub

End Class
End Namespace
