' Runs a band filter over every fixed-size trace record of the binary work file and writes the
' filtered records to a new temp file. Each record holds SampleCount + 4 four-byte singles.
' Samples 1 to SampleCount-1 go through a native transform, and bins outside a frequency band are
' zeroed. Two sine-shaped ramps weight the band edges, then a second native call turns the bins
' back into samples, which are clamped. After the loop, the temp path is either handed back
' through EncoderState.WorkFilePath or loaded into the active MainForm. The error branch at L0
' redraws MainForm from its existing lblTempF path instead.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With On Error Resume Next in force, a failing statement is skipped and execution carries on
    ''' at the next one, so no error leaves this method.
    ''' </summary>
    Public Sub ApplyFilters()
        Dim temp As Integer
        On Error Resume Next
        Dim filtersize As Integer
        Dim LP As String
        ' LP is reused for both boxes, txtHP first and then txtLP; a non-numeric entry is marked
        ' red and cleared, and the method leaves before any file is opened.
        LP = txtHP.Text
        If Not IsNumeric(LP) Then
            txtHP.BackColor = Color.Red
            txtHP.Text = ""
            StatusMessages.StatusText = StringTable.DecodeString(10046)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If
        LP = txtLP.Text
        If Not IsNumeric(LP) Then
            txtLP.BackColor = Color.Red
            txtLP.Text = ""
            StatusMessages.StatusText = StringTable.DecodeString(10046)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2)
            Exit Sub
        End If
        ' GetTempFileName creates an empty file under a new unique name, and the output stream
        ' below writes into it.
        _tempFilePath = My.Computer.FileSystem.GetTempFileName
        _tempFileName = My.Computer.FileSystem.GetName(_tempFilePath)
        Dim infile As Integer
        Dim index As Long

        'variable to track current value
        Dim CurValue As Single
        Dim offset As Long     'to read input records
        Dim count1 As Long
        Dim freq As Single
        Dim rad As Double
        Dim j As Long
        Dim k As Long
        Dim toInt As Short
        infile = FreeFile

        ' Binary mode makes FileGet take a 1-based byte position, which the offset arithmetic in
        ' the loop relies on.
        FileSystem.FileOpen(infile, EncoderState.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        _outputStream = File.OpenWrite(_tempFilePath)

        ' toInt is SampleCount + 3, so both buffers hold exactly SampleCount + 4 singles, one
        ' whole record; the sum must fit in a Short.
        toInt = EncoderState.SampleCount + 4 - 1
        ReDim _copyBuffer(toInt) : Dim inBuffer(toInt) As Single
        ' Each spectrum buffer gets upper bound WindowType, so the bin loop below can index 0 to
        ' WindowType - 1.
        ReDim SignalBuffers.InputSamples(SignalBuffers.WindowType)
        ReDim SignalBuffers.OutputReal(SignalBuffers.WindowType)
        ReDim SignalBuffers.OutputImaginary(SignalBuffers.WindowType)
        ReDim SignalBuffers.Magnitudes(SignalBuffers.WindowType)
        ReDim SignalBuffers.Phases(SignalBuffers.WindowType)
        ReDim SignalBuffers.PowerValues(SignalBuffers.WindowType)

        EncoderState.WrittenTraceCount = 0
        For index = 0 To EncoderState.TotalTraceCount - 1
            ' DoEvents lets a cancel click or other UI input be handled between records.
            System.Windows.Forms.Application.DoEvents()
            If RunFlags.IsInteractive Then

                My.Forms.dlgOpenMacro.pbFunction.Value = index

                If RunFlags.CancelRequested Then
                    ' Cancelling closes both native handles, closes both files and deletes the
                    ' temp file; Exit For then still runs the code after the loop.
                    Call EoFFTNative.EoFFTClose(temp)
                    Call EoFFTNative.EoFFTClose(Me.Handle.ToInt32)
                    FileClose(infile)
                    _outputStream.Close()
                    FileSystem.Kill(_tempFilePath)
                    RunFlags.Aborted = True

                    Exit For
                End If
            End If
            ' In non-interactive runs a set _hasError jumps to L0 after the same cleanup, skipping
            ' the normal finish.
            If Not RunFlags.IsInteractive And Not RunFlags.IsCancelled Then
                PrBar.Value = index
                If _hasError Then
                    MsgBox(StringTable.DecodeString(65911))
                    Call EoFFTNative.EoFFTClose(temp)
                    Call EoFFTNative.EoFFTClose(Me.Handle.ToInt32)
                    FileClose(infile)
                    _outputStream.Close()
                    FileSystem.Kill(_tempFilePath)

                    GoTo L0
                End If
            End If
            'read from input file
            offset = index * (EncoderState.SampleCount + 4) * 4 + 1

            ' Record index starts at byte index * (SampleCount + 4) * 4 + 1; with SampleCount =
            ' 512 and index 2 that is 4129, ending at 6192. If the file is shorter, the partial
            ' record is dropped and the count stops at index.
            If offset + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(infile) Then
                EncoderState.WrittenTraceCount = index
                Exit For
            End If


            ' FileGet fills the whole inBuffer, SampleCount + 4 singles, starting at offset.
            FileSystem.FileGet(infile, inBuffer, offset)

            ' Samples 1 to SampleCount-1 feed the transform at the same positions. inBuffer(0) stays
            ' out of filtering and is put back at the start of the output.
            For j = 1 To EncoderState.SampleCount - 1
                SignalBuffers.InputSamples(j) = inBuffer(j)
            Next

            ' The returned handle is used for one call and closed straight away, so a new one is
            ' made for every record.
            filtersize = EoFFTNative.Initialize(2, SignalBuffers.WindowType, 1, 0, 0, 1, 130, _lowCutoff, _highCutoff, _designStatus)

            Call EoFFTNative.EoFFT(filtersize, SignalBuffers.InputSamples(1), SignalBuffers.OutputReal(1))
            Call EoFFTNative.EoFFTClose(filtersize)

            ' Arrays are reference types, so these assignments alias the buffers: OutputImaginary
            ' and Phases become InputSamples, and Magnitudes and PowerValues become OutputReal.
            ' Every later write to one name shows in its alias.
            SignalBuffers.OutputImaginary = SignalBuffers.InputSamples : SignalBuffers.Magnitudes = SignalBuffers.OutputReal
            SignalBuffers.Phases = SignalBuffers.InputSamples : SignalBuffers.PowerValues = SignalBuffers.OutputReal
            ' Bin j stands for frequency j * Offset; with Offset 10, YMin 50 and _displayScale
            ' 500, bins 0 to 5 and 51 upward are zeroed.
            For j = 0 To SignalBuffers.WindowType - 1
                freq = j * SignalBuffers.Offset
                If freq <= SignalBuffers.YMin Then
                    SignalBuffers.InputSamples(j) = 0
                    SignalBuffers.OutputReal(j) = 0
                End If
                If freq > _displayScale Then
                    SignalBuffers.InputSamples(j) = 0
                    SignalBuffers.OutputReal(j) = 0
                End If
            Next

            count1 = 0
            ' The weight starts at sin(180°) = 0 and rises by FirstIndex degrees per bin; with
            ' FirstIndex 30 the weights run 0, 0.5, 0.87, 1.
            For j = SignalBuffers.ThresholdValue To SignalBuffers.ZoomFactor

                rad = (180 - SignalBuffers.FirstIndex * count1) * (Math.PI / 180)

                SignalBuffers.InputSamples(j) = Math.Sin(rad) * SignalBuffers.InputSamples(j)

                SignalBuffers.OutputReal(j) = Math.Sin(rad) * SignalBuffers.OutputReal(j)
                count1 = count1 + 1
            Next

            count1 = 0
            ' This ramp starts at sin(90°) = 1 and falls by LastIndex degrees per bin, reaching 0
            ' when count1 * LastIndex = 90.
            For j = SignalBuffers.PanOffset To SignalBuffers.AverageDelta

                rad = (90 - SignalBuffers.LastIndex * count1) * (Math.PI / 180)

                SignalBuffers.InputSamples(j) = Math.Sin(rad) * SignalBuffers.InputSamples(j)

                ' PowerValues is the same array as OutputReal here, so this scales OutputReal(j)
                ' like the line above does for InputSamples.
                SignalBuffers.OutputReal(j) = SignalBuffers.PowerValues(j) * Math.Sin(rad)
                count1 = count1 + 1
            Next


            ' The handle is kept in temp so the cancel and error paths can close it; setting it to
            ' 0 after closing marks it as released.
            temp = EoFFTNative.Initialize(2, SignalBuffers.WindowType, -1, 0, 0, 10, 130, 0, 0, _designFlag)

            Call EoFFTNative.EoFFT(temp, SignalBuffers.InputSamples(1), SignalBuffers.OutputReal(1))
            Call EoFFTNative.EoFFTClose(temp)
            temp = 0

            ' Filtered samples are clamped to the range minus AmplitudeMax to plus AmplitudeMax.
            For j = 1 To EncoderState.SampleCount - 1
                ' With AmplitudeMax 32767, a filtered 40000 becomes 32767 and -40000 becomes
                ' -32767.
                If SignalBuffers.InputSamples(j) > EncoderState.AmplitudeMax Then
                    SignalBuffers.InputSamples(j) = EncoderState.AmplitudeMax
                End If
                If SignalBuffers.InputSamples(j) < -EncoderState.AmplitudeMax Then
                    SignalBuffers.InputSamples(j) = -EncoderState.AmplitudeMax
                End If

                _copyBuffer(j) = SignalBuffers.InputSamples(j)
                ' Slot 0 always gets the untouched inBuffer(0).
                _copyBuffer(0) = inBuffer(0)
            Next

            'write to temp file
            For k = 0 To EncoderState.SampleCount - 1
                ' Slot 0 holds the unfiltered first sample and slots 1 to SampleCount-1 the
                ' filtered ones; each single is written as its 4 bytes in platform byte order.
                CurValue = _copyBuffer(k)
                _valueBytes = System.BitConverter.GetBytes(CurValue)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                Next
            Next


            ' The three values after the samples are copied through unchanged, and a zero takes
            ' the last slot, so each output record is as long as its input record.
            CurValue = inBuffer(EncoderState.SampleCount)
            _valueBytes = System.BitConverter.GetBytes(CurValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next

            toInt = EncoderState.SampleCount + 1
            CurValue = inBuffer(toInt)
            _valueBytes = System.BitConverter.GetBytes(CurValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next

            toInt = EncoderState.SampleCount + 2
            CurValue = inBuffer(toInt)
            _valueBytes = System.BitConverter.GetBytes(CurValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next

            CurValue = 0.0F
            _valueBytes = System.BitConverter.GetBytes(CurValue)
            For _byteIndex = 0 To 3
                _outputStream.WriteByte(_valueBytes(_byteIndex))
            Next

            EncoderState.WrittenTraceCount = EncoderState.WrittenTraceCount + 1
        Next

        FileSystem.FileClose(infile)

        ' Closing flushes the temp file before its length is measured below.
        _outputStream.Close()
        ReDim _copyBuffer(0)

        ' In interactive runs the temp path is handed back through WorkFilePath and the dialog closes
        ' without refreshing the main view.
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            If Not RunFlags.SuppressResult Then
                EncoderState.WorkFilePath = _tempFilePath
                Me.Cursor = Cursors.Default
                Me.Close()
                Exit Sub
            End If
        End If

        ' A cancelled run still publishes the temp path and shows it in dlgBath's label.
        If RunFlags.IsCancelled Then
            EncoderState.WorkFilePath = _tempFilePath
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath

        End If
        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim F As MainForm
                F = EncoderState.ActiveScanForm
                Dim filterHandle As Integer

                ' The file is reopened only to read its byte length; the handle is closed at once.
                EncoderState.Text59 = _tempFilePath
                RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)
                filterHandle = FileSystem.FreeFile()
                FileSystem.FileOpen(filterHandle, EncoderState.Text59, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
                EncoderState.TraceFileLength = FileSystem.LOF(filterHandle)
                FileSystem.FileClose(filterHandle)
                ' The record count comes from the output length. 206400 bytes with SampleCount = 512
                ' gives 206400 / 4 / 516 = 100. It is then replaced by WrittenTraceCount further down.
                EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)
                EncoderState.Int04 = F.lblEnd.Text
                Call ScanListUpdater.UpdateScanLists()
                F.lblSampl.Text = CStr(EncoderState.SampleCount)
                F.lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
                F.lblAmScans.Text = CStr(EncoderState.WrittenTraceCount)

                ' TotalTraceCount is overwritten with the number of records actually written,
                ' which is smaller when the input ended in a partial record.
                EncoderState.TotalTraceCount = EncoderState.WrittenTraceCount
                F.lblTempF.Text = _tempFilePath
                F.GetValue()
                ' WorkFilePath is read back from lblTempF after GetValue runs.
                EncoderState.WorkFilePath = F.lblTempF.Text
                Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = F.lblPalette.Text
                F.RedrawPalBMP()

                F.REDRAW_B()
                F.RedrawAscan_Processing()


            End If
        End If
        ' Normal finish: Button3 is enabled again and the dialog returns OK.
        Button3.Enabled = True
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Exit Sub

' Reached only from the error check in the loop; the temp file is already deleted, so the view is
' redrawn from lblTempF's existing path.
L0:
        ReDim _copyBuffer(0)

        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim F As MainForm
                F = EncoderState.ActiveScanForm

                F.lblSampl.Text = CStr(EncoderState.SampleCount)
                F.lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))
                EncoderState.WorkFilePath = F.lblTempF.Text
                Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = F.lblPalette.Text
                F.RedrawPalBMP()

                F.REDRAW_B()
                F.RedrawAscan_Processing()
            End If

            Button3.Enabled = True

            PrBar.Minimum = 0
            ' The bar maximum is reset to TotalTraceCount + 1 so a later run can set Value up to the last
            ' index.
            PrBar.Maximum = EncoderState.TotalTraceCount + 1
            PrBar.Value = 1
            ' Clearing the flag keeps the next run from stopping at its first record.
            _hasError = False
        End If
        Me.Close()

    End Sub


End Class
End Namespace
