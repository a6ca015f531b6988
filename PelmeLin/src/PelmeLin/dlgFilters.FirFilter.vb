' Filters each trace of the binary work file through an FIR filter and writes the results to a
' temporary file, which then becomes the work file for the scan window or batch dialog.
' ApplyFiltersFIR reads one fixed-length record at a time and copies its samples into a
' zero-padded buffer. It builds coefficient flags from the cut-offs in txtLP and txtHP, runs every
' buffer value through _signalProcessor.FIR_Filter, clips the result and writes a record of the
' same length. State is shared through form fields and App globals. The two TextChanged handlers
' turn the same cut-off texts into marker positions on FftPictureBox.
Imports MathLibX
Imports System.IO

Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits Form

    Public Sub ApplyFiltersFIR()
        ' A failing statement is skipped and execution continues, so read or write errors do not
        ' stop the loop; the Quit path runs only when _hasError is set.
        On Error Resume Next

        Dim Start, StopAT As Single
        Dim i, J, L1, K As Long
        Dim M As Short
        Dim FileNum As Integer
        Dim N As Long
        Dim Fxx As Single
        Dim fn As Short
        Dim Dat() As Single
        Dim fmM As MainForm

        ' Output goes to a fresh temp file, which replaces the work file on success and is deleted
        ' on cancel or error.
        _tempFilePath = My.Computer.FileSystem.GetTempFileName()
        _tempFileName = My.Computer.FileSystem.GetName(_tempFilePath)

        ' _decimation is the last buffer index fed to the filter, so SampleCount = 512 gives
        ' filter steps 0 to 1024.
        _decimation = App.Globals.SampleCount * 2

        ' Static arrays keep their contents between calls; _spectrumData holds one coefficient
        ' flag for each index 0 to _tapCount.
        Static _spectrumData(App.Globals.SampleCount) As Double
        Static _cachedBuffer(_decimation) As Double

        _dataPosition = App.Globals.SampleCount
        _tapCount = 4

        FileNum = FreeFile()
        FileOpen(FileNum, App.Globals.WorkFilePath, OpenMode.Binary)

        _outputStream = File.OpenWrite(_tempFilePath)
        ' fn = SampleCount + 3 is the top index, so Dat holds SampleCount + 4 singles, exactly one
        ' record for each FileGet. SampleCount must stay small enough for fn to fit in a Short.
        fn = App.Globals.SampleCount + 4 - 1
        ReDim _copyBuffer(fn)
        ReDim Dat(fn)
        _elapsedTicks = 0
        ReDim App.SignalBuffers.InputSamples(App.SignalBuffers.WindowType)
        ' ReDim zeroes the buffer on every call. Index 0 and the indices above SampleCount are never
        ' written, so the filter runs over the trace followed by zero padding.
        ReDim _cachedBuffer(_decimation)
        ReDim _doubleBuffer(_decimation)
        ReDim _displayValues(_decimation)
        ' Each cut-off becomes half its ratio to MeanValue; txtLP = 150 with MeanValue = 100 gives
        ' Start = 0.75.
        Start = Val(txtLP.Text) * 0.5 / App.SignalBuffers.MeanValue
        StopAT = Val(txtHP.Text) * 0.5 / App.SignalBuffers.MeanValue

        ' With _tapCount = 4, M = 7 filter outputs are dropped later.
        M = _tapCount * 2 - 1
        App.Globals.WrittenTraceCount = 0

        For i = 0 To App.Globals.TotalTraceCount - 1
            Application.DoEvents()
            ' On an interactive cancel the temp file is removed and Aborted is set; after Exit For
            ' the closing code below still runs.
            If App.RunFlags.IsInteractive = True Then
                My.Forms.dlgOpenMacro.pbFunction.Value = i

                If App.RunFlags.CancelRequested = True Then
                    FileClose(FileNum)
                    Kill(_tempFilePath)
                    _outputStream.Close()
                    App.RunFlags.Aborted = True
                    Exit For
                End If
            End If

            ' Only when neither flag is set does this dialog's progress bar move and _hasError
            ' lead to Quit.
            If App.RunFlags.IsInteractive = False And App.RunFlags.IsCancelled = False Then

                PrBar.Value = i
                If _hasError = True Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(26302)
                    App.StatusMessages.Show2()
                    MsgBox(App.StatusMessages.Value2, MsgBoxStyle.OkOnly)
                    FileClose(FileNum)
                    Kill(_tempFilePath)
                    _outputStream.Close()
                    GoTo Quit
                End If
            End If

            If App.RunFlags.IsCancelled = True Then
                My.Forms.dlgBath.pbFunction.Value = i
            End If

            ' Each trace is SampleCount + 4 singles of 4 bytes, and FileGet counts bytes from 1. With
            ' SampleCount = 512, trace 2 starts at 2 * 516 * 4 + 1 = 4129.
            L1 = i * (App.Globals.SampleCount + 4) * 4 + 1

            ' A record that would end past the file length is not processed, and WrittenTraceCount
            ' becomes the number of full records read.
            If L1 + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(FileNum) Then
                App.Globals.WrittenTraceCount = i
                Exit For
            End If

            FileGet(FileNum, Dat, L1)

            ' Samples 1 to SampleCount-1 go in at the same positions; Dat(0) and the trailer stay out.
            For K = 1 To _dataPosition - 1
                _cachedBuffer(K) = Dat(K)
            Next

            ' A first set of FIR filter coefficients
            For K = 0 To _tapCount
                ' A flag is 1 only for K strictly between the two rounded bounds; StopAT = 0.25
                ' and Start = 0.75 give bounds 1 and 3, so only K = 2 is set.
                If K > CInt(StopAT * _tapCount) And K < CInt(Start * _tapCount) Then
                    _spectrumData(K) = 1
                Else
                    _spectrumData(K) = 0
                End If
            Next

            ' Perform FIR filtering
            For K = 0 To _decimation
                ' True is passed only for the first buffer value of each trace, and False for
                ' every later value.
                If K = 0 Then
                    J = _signalProcessor.FIR_Filter(True, _cachedBuffer(K), _tapCount, _spectrumData, _filterOutput)
                Else
                    J = _signalProcessor.FIR_Filter(False, _cachedBuffer(K), _tapCount, _spectrumData, _filterOutput)
                End If

                'limiter
                If _filterOutput > App.Globals.AmplitudeMax Then _filterOutput = App.Globals.AmplitudeMax
                ' Outputs are clipped to the range -AmplitudeMax to AmplitudeMax; with
                ' AmplitudeMax = 32767 an output of 40000 becomes 32767.
                If _filterOutput < -App.Globals.AmplitudeMax Then _filterOutput = -App.Globals.AmplitudeMax

                _displayValues(K) = _filterOutput
            Next

            ' The first M = 7 filter outputs, the filter's delay, are skipped. The offset plus
            ' SampleCount must fit in the 2 * SampleCount + 1 outputs, which needs SampleCount of at least 6.
            Array.Copy(_displayValues, M, _copyBuffer, 0, App.Globals.SampleCount)
            ' The first value of the record is taken from the input, not from the filter.
            _copyBuffer(0) = Dat(0)

            ' The output record keeps the input length of SampleCount + 4 singles: SampleCount filtered
            ' values, three raw values from Dat, then a zero. This keeps the trace count derived
            ' from the file size correct.
            For N = 0 To App.Globals.SampleCount - 1
                ' BitConverter.GetBytes gives the single's four bytes in machine byte order, which
                ' are written one at a time.
                Fxx = _copyBuffer(N)
                _valueBytes = BitConverter.GetBytes(Fxx)
                _byteIndex = 0
                Do
                    _outputStream.WriteByte(_valueBytes(_byteIndex))
                    _byteIndex = _byteIndex + 1
                Loop While _byteIndex <= 3
            Next
            ' The three values after the samples are copied unchanged from the input record.
            Fxx = Dat(App.Globals.SampleCount)
            _valueBytes = BitConverter.GetBytes(Fxx)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop While _byteIndex <= 3

            J = App.Globals.SampleCount + 1
            Fxx = Dat(J)
            _valueBytes = BitConverter.GetBytes(Fxx)
            _byteIndex = 0

            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop While _byteIndex <= 3

            J = App.Globals.SampleCount + 2
            Fxx = Dat(J)
            _valueBytes = BitConverter.GetBytes(Fxx)
            _byteIndex = 0

            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop While _byteIndex <= 3

            ' The last slot is written as zero, not copied from Dat(SampleCount + 3).
            Fxx = 0.0!
            _valueBytes = BitConverter.GetBytes(Fxx)
            _byteIndex = 0
            Do
                _outputStream.WriteByte(_valueBytes(_byteIndex))
                _byteIndex = _byteIndex + 1
            Loop While _byteIndex <= 3

            ' Counts only records fully written, which later sets TotalTraceCount.
            App.Globals.WrittenTraceCount = App.Globals.WrittenTraceCount + 1
        Next

        Me.Cursor = Cursors.WaitCursor

        FileClose(FileNum)
        _outputStream.Close()

        ' Large buffers are shrunk to one element once the pass is done.
        ReDim _displayValues(0)
        ReDim App.SignalBuffers.InputSamples(0)
        ReDim _copyBuffer(0)

        ' In an interactive run the temp file becomes the work file and the dialog closes without
        ' touching MainForm.
        If App.RunFlags.IsInteractive = True And App.RunFlags.SuppressResult = False Then
            If App.RunFlags.SuppressResult = False Then
                App.Globals.WorkFilePath = _tempFilePath

                Me.Cursor = Cursors.Default
                Me.Close()
                Exit Sub
            End If
        End If

        ' In a batch run the new path is shown in dlgBath.
        If App.RunFlags.IsCancelled = True Then
            App.Globals.WorkFilePath = _tempFilePath
            My.Forms.dlgBath.Label1.Text = App.Globals.WorkFilePath
        End If

        If App.RunFlags.IsCancelled = False Then
            ' When a MainForm is active, the temp file's length is read back to rebuild the trace
            ' counts and labels.
            If TypeOf App.Globals.ActiveScanForm Is MainForm Then
                fmM = CType(App.Globals.ActiveScanForm, MainForm)
                App.Globals.Text59 = _tempFilePath
                App.RuntimeState.CurrentSampleName = App.StringTable.DecodeString(18709)
                Dim F1 As Integer = FreeFile()
                FileOpen(F1, App.Globals.Text59, OpenMode.Binary)
                App.Globals.TraceFileLength = LOF(F1)
                FileClose(F1)
                ' The trace count comes from the file size: a 206400-byte file with SampleCount = 512
                ' gives 206400 / 4 / 516 = 100.
                App.Globals.TotalTraceCount = App.Globals.TraceFileLength / 4 / (App.Globals.SampleCount + 4)
                App.Globals.Int04 = fmM.lblEnd.Text
                App.ScanListUpdater.UpdateScanLists()
                fmM.lblSampl.Text = App.Globals.SampleCount
                fmM.lblRange.Text = Format(App.Globals.TimeRangeNs, App.StringTable.DecodeString(20620))

                fmM.lblAmScans.Text = App.Globals.WrittenTraceCount
                ' The count from the file length is replaced by the count of records written in
                ' this pass.
                App.Globals.TotalTraceCount = App.Globals.WrittenTraceCount
                fmM.lblTempF.Text = _tempFilePath
                fmM.GetValue()
                App.Globals.WorkFilePath = fmM.lblTempF.Text
                Application.DoEvents()
                App.Globals.WorkFilePath = App.Globals.WorkFilePath
                App.Globals.ActivePaletteFilePath = fmM.lblPalette.Text

                ' Palette, B-scan and A-scan views are redrawn from the new work file.
                fmM.RedrawPalBMP() : fmM.REDRAW_B() : fmM.RedrawAscan_Processing()
            End If
        End If

        Me.Cursor = Cursors.Default
        Button3.Enabled = True
        ' OK tells the caller that the filter pass completed.
        Me.DialogResult = DialogResult.OK
        Me.Close()
        Exit Sub

' Reached only from the _hasError branch. MainForm's paths are restored from lblTempF, so the
' previous work file stays active, and the temp file is removed.
Quit:
        FileClose(FileNum)
        ReDim _displayValues(0)
        ReDim _pendingBuffer(0)
        ReDim _copyBuffer(0)
        ReDim _cachedBuffer(0)

        L1 = 0

        If App.RunFlags.IsCancelled = False Then

            If TypeOf App.Globals.ActiveScanForm Is MainForm Then

                fmM = CType(App.Globals.ActiveScanForm, MainForm)
                fmM.lblSampl.Text = App.Globals.SampleCount
                fmM.lblRange.Text = Format(App.Globals.TimeRangeNs, App.StringTable.DecodeString(20620))

                App.Globals.WorkFilePath = fmM.lblTempF.Text

                Application.DoEvents()
                App.Globals.WorkFilePath = App.Globals.WorkFilePath
                App.Globals.ActivePaletteFilePath = fmM.lblPalette.Text

                fmM.RedrawPalBMP() : fmM.REDRAW_B()
                fmM.RedrawAscan_Processing()
            End If

            Button3.Enabled = True
            ' The progress bar is reset to span TotalTraceCount + 1 so a later run starts from 1.
            PrBar.Minimum = 0 : PrBar.Maximum = App.Globals.TotalTraceCount + 1

            PrBar.Value = 1
            _hasError = False

        End If

        _outputStream.Close()

        ' delete
        Kill(_tempFilePath)

        Me.Close()

    End Sub

    Private Sub OnHighPassChanged(sender As Object, e As EventArgs) Handles txtHP.TextChanged
        If Not _isDragging Then
            ' The cut-off is scaled to a pixel position; txtHP = 50 with MeanValue = 100 and a
            ' width of 400 gives x = 200. While _isDragging is set, typing does not move the
            ' marker.
            _highPassX = Val(txtHP.Text) * FftPictureBox.Width / App.SignalBuffers.MeanValue
            FftPictureBox.Invalidate()
            txtHP.BackColor = Color.White
        End If
    End Sub

    Private Sub OnLowPassChanged(sender As Object, e As EventArgs) Handles txtLP.TextChanged
        If Not _isDragging Then
            ' Same scaling as the high-pass marker; the filter itself uses half this ratio.
            _lowPassX = Val(txtLP.Text) * FftPictureBox.Width / App.SignalBuffers.MeanValue
            FftPictureBox.Invalidate()
            txtLP.BackColor = Color.White
        End If
    End Sub

End Class
End Namespace
