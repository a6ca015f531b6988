' Shifts each trace of the active scan so that a per-trace start sample becomes sample zero,
' writes the result to a new temporary trace file, and points the scan view at that file; it also
' manages layer rows used for picking. ExportWaveformFile reads fixed-size records from the file
' named on the active MainForm and takes each trace's shift from RuntimeOptions.Buffer. It then
' recomputes the sample count, time range and trace count, and refreshes the form. ResetLayers
' appends a layer row to RuntimeOptions.Matrix, where -100 in column 0 marks a free row, and
' rebuilds the layer list from the used rows. The remaining handlers refresh the layer colour
' swatch and switch the layer mode, keeping RuntimeOptions.Width and the mode list in step.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only when the active MDI child is a MainForm, otherwise it does nothing. lblSampl holds
    ''' the source sample count, which _counterB keeps as the source record stride after SampleCount
    ''' is changed below.
    ''' </summary>
    Private Sub ExportWaveformFile(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim iPixel As Integer
        Dim N_sampl4, t1, i, tPos, t, I_Low As Long
        Dim temp4 As Single
        Dim Name_of_real_file As String
        Dim j As Short
        Dim fV As Integer
        Dim ii1 As Short
        Dim Xt, TStep, Nt, TSt As Integer
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim FORM1 As MainForm
            FORM1 = EncoderState.ActiveScanForm
            _counterB = FORM1.lblSampl.Text
            EncoderState.SampleCount = FORM1.lblSampl.Text
            ' One source record is the samples plus four trailing floats; ReDim's upper bound
            ' N_sampl4 gives exactly SampleCount + 4 elements.
            N_sampl4 = EncoderState.SampleCount + 4 - 1
            ReDim _floatsC(N_sampl4)
            ReDim _floatsD(N_sampl4)

            _counterB = EncoderState.SampleCount
            SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName
            Name_of_real_file = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)
            fV = FreeFile()
            'read Data to Array
            EncoderState.WorkFilePath = FORM1.lblTempF.Text
            ' Source records are read at 1-based byte positions through FileGet, while output goes
            ' through a separate stream into the new temp file.
            FileOpen(fV, EncoderState.WorkFilePath, OpenMode.Binary)
            _outputStream = System.IO.File.OpenWrite(SignalBuffers.FileTitle)

            ProgressBar2.Minimum = 0
            ProgressBar2.Maximum = EncoderState.TotalTraceCount + 1
            ProgressBar2.Value = 0
            ProgressBar2.Visible = True


            ii1 = EncoderState.SampleCount - 1
            t1 = 0
            Xt = EncoderState.SampleCount - RuntimeOptions.Retries - 1

            ' The output length is the source count minus RuntimeOptions.Retries, rounded up by
            ' the loop below to a multiple of 4 in at most 11 steps. For example, 500 samples with
            ' Retries 3 give 497, then 498, 499 and 500, so Nt is 500.
            EncoderState.SampleCount = EncoderState.SampleCount - RuntimeOptions.Retries

            TStep = 0
            Nt = EncoderState.SampleCount
            TSt = Nt - TStep
            If TSt Mod 4 Then
                For t = 0 To 10
                    Nt = Nt + 1
                    TSt = Nt - TStep
                    If (TSt / 4) = Fix(TSt / 4) Then Exit For
                Next
            End If

            EncoderState.SampleCount = Nt

            ' Xt is the last output sample index, so each trace writes exactly Nt samples.
            Xt = Nt - 1
            ProgressBar2.Maximum = EncoderState.TotalTraceCount + 2
            ProgressBar2.Minimum = 0
            ProgressBar2.Value = 0

            For i = 1 To EncoderState.TotalTraceCount
                ProgressBar2.Value = i
                Application.DoEvents()
                ProgressBar2.Value = i

                ' This is the 1-based byte offset of trace i in the source. With _counterB 500 a
                ' record is 504 floats or 2016 bytes, so trace 2 starts at 2017. A record that
                ' would run past the end of the file stops the loop early.
                tPos = (i - 1) * (_counterB + 4) * 4 + 1
                If (tPos + (_counterB + 4) * 4) - 1 > LOF(fV) Then Exit For
                FileGet(fV, _floatsC, tPos)


                ' A value of -100 marks a trace with no shift set. It then takes the previous
                ' trace's shift if that one is set, and otherwise no shift.
                iPixel = RuntimeOptions.Buffer(i)
                If iPixel = -100 Then
                    If Not (RuntimeOptions.Buffer(i - 1) = -100) Then
                        iPixel = RuntimeOptions.Buffer(i - 1)
                    Else
                        iPixel = 0
                    End If
                End If
                ' Re-dimensioning clears the buffer for each trace, so the iPixel positions freed
                ' at the end are written as zeros.
                ReDim _floatsD(N_sampl4)
                j = 0
                ' Sample iPixel becomes sample 0, e.g. iPixel 20 moves source 20..499 into 0..479.
                For t = iPixel To _counterB - 1
                    _floatsD(j) = _floatsC(t)
                    j = j + 1
                Next

                For I_Low = 0 To Xt
                    temp4 = _floatsD(I_Low)

                    ' Each float is written as the four bytes BitConverter gives, in the machine's
                    ' byte order.
                    _floatBytes = BitConverter.GetBytes(temp4)

                    For _byteIndex = 0 To 3
                        _outputStream.WriteByte(_floatBytes(_byteIndex))
                    Next
                Next


                ' Each output record is Nt samples plus four trailing floats, the layout the trace
                ' count below divides by.
                ' The trailer is taken from where the source record holds it, behind its _counterB
                ' samples.
                temp4 = _floatsC(_counterB)
                _floatBytes = BitConverter.GetBytes(temp4)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next
                j = _counterB + 1
                temp4 = _floatsC(j)
                _floatBytes = BitConverter.GetBytes(temp4)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next


                j = _counterB + 2
                temp4 = _floatsC(j)
                _floatBytes = BitConverter.GetBytes(temp4)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next

                ' The fourth trailer float is written as zero rather than copied from the source.
                temp4 = 0
                _floatBytes = BitConverter.GetBytes(temp4)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next

            Next i

            ProgressBar2.Visible = False
            _outputStream.Close()

            FileClose(fV)

            ' In this mode the temp file path is handed back in WorkFilePath and the form closes without
            ' reloading the view.
            If RunFlags.IsInteractive = True And RunFlags.SuppressResult = False Then
                If RunFlags.SuppressResult = False Then
                    EncoderState.WorkFilePath = SignalBuffers.FileTitle
                    Me.Cursor = Cursors.Default
                    Close()
                    Exit Sub
                End If
            End If
            ' In the other case the form is pointed at the new file. The time range scales with
            ' the sample count, so 50 ns over 512 source samples becomes about 48.83 ns for 500
            ' output samples.
            FORM1.lblSampl.Text = EncoderState.SampleCount

            EncoderState.TimeRangeNs = EncoderState.SampleCount * EncoderState.TimeRangeNs / _counterB
            FORM1.lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))

            EncoderState.Text59 = SignalBuffers.FileTitle
            RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)

            fV = FreeFile()
            FileOpen(fV, EncoderState.Text59, OpenMode.Binary)
            EncoderState.TraceFileLength = LOF(fV)
            FileClose(fV)
            ' The trace count is recomputed from the new file's length divided by Nt + 4 floats
            ' per record, so traces skipped by the early exit drop out.
            EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)

            ScanListUpdater.UpdateScanLists()


            FORM1.lblEnd.Text = EncoderState.SampleCount
            FORM1.lblRange_end.Text = EncoderState.TimeRangeNs
            FORM1.lblTempF.Text = SignalBuffers.FileTitle

            FORM1.GetValue()
            EncoderState.WorkFilePath = FORM1.lblTempF.Text
            EncoderState.WorkFilePath = EncoderState.WorkFilePath
            EncoderState.ActivePaletteFilePath = FORM1.lblPalette.Text


            FORM1.RedrawPalBMP()

            FORM1.REDRAW_B()

            FORM1.RedrawAscan_Processing()
            FORM1.CalculateTimeRange()
            FORM1.CalculateDapthValue()
            FORM1.RecalculateDepth()
            FORM1.CalluppdateRuller()
            SignalBuffers.IsLooped = False


            FORM1.Ruler_Left.Invalidate()
            ' Shifts are now applied, so every entry is reset to -100 for the new trace count,
            ' which means no shift on a later run.
            ReDim RuntimeOptions.Buffer(EncoderState.TotalTraceCount)

            For t = 0 To EncoderState.TotalTraceCount
                RuntimeOptions.Buffer(t) = -100
            Next
            FORM1.picWattefall.Refresh()
            ProgressBar2.Value = 0
            RuntimeOptions.Dirty = False
            toolLayers.Visible = False
        Else
        End If

    End Sub

    Private Sub HandleStartupArguments(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFileToolStripMenuItem.Click
        ' Runs only when the process was started with command-line arguments.
        If Command() <> "" Then
            FileAssociation()
            WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub ResetLayers()
        DonTDraw()
        ' Offset counts the layers added and is shown in txtAmL. Offset - 1 becomes the fallback
        ' row below.
        RuntimeOptions.Offset = RuntimeOptions.Offset + 1
        Dim kL As Short
        Dim i As Short
        Dim SelectLayer As String
        Dim Layer_int As Single
        Dim flag As Boolean
        Dim jj As Long
        For i = 0 To 99
            If RuntimeOptions.Matrix(i, 0) = -100 Then kL = i : Exit For
        Next i
        txtAmL.Text = RuntimeOptions.Offset
        RuntimeOptions.Dirty = True

        kL = RuntimeOptions.Offset - 1

        Dim kN As Short
        kN = 1
' Counts up from Layer 1 past every name already in the layer list.
Const1:
        flag = False
        For i = 0 To cmbLayersN.Items.Count - 1
            If cmbLayersN.Items(i) = "Layer " & kN Then SelectLayer = "Layer " & kN : flag = True
        Next i
        If flag = True Then
            kN = kN + 1
            GoTo Const1
        End If

        ' The new row is the one after the highest used row. For example, rows 0 and 1 in use give
        ' kL 2, named "Layer 3". If no row is used, kL keeps Offset - 1.
        For i = 99 To 0 Step -1
            If Not RuntimeOptions.Matrix(i, 0) = -100 Then kL = i + 1 : Exit For
        Next
        RuntimeOptions.Names(kL) = "Layer " & kL + 1
        i = 0
        ' Column 0 stores the row's own index, which marks the row as used for the scans in this
        ' method.
        RuntimeOptions.Matrix(kL, i) = kL
        SelectLayer = "Layer " & kL + 1
        ' The level is Wavelength divided by the square root of Factor08, scaled by 1e-9, and
        ' stored as text with eight decimals.
        Layer_int = HyperbolaState.Wavelength / (Math.Pow((EncoderState.Factor08), 1 / 2)) * 10 ^ -9
        RuntimeOptions.Levels(kL) = Format(Layer_int, "0.00000000")
        StatusMessages.StatusText = StringTable.DecodeString(43145)
        StatusMessages.Show2()
        VelocityLabel.Text = StatusMessages.Value2 & StringTable.DecodeString(54611) & RuntimeOptions.Levels(kL)
        ReDim RuntimeOptions.Marks(0)
        cmbLayersN.Items.Clear()
        ' Only rows whose column 0 is not negative are listed, so free rows marked -100 stay out
        ' of the list.
        For i = 0 To 99
            If Not RuntimeOptions.Matrix(i, 0) < 0 Then cmbLayersN.Items.Add(RuntimeOptions.Names(i))
        Next
        cmbLayersN.Text = SelectLayer
        GetSelectedLayer_Index()
        ' Columns from 1 onward start at -100, meaning no pick exists yet for those traces.
        For jj = 1 To EncoderState.TotalTraceCount - 1
            RuntimeOptions.Matrix(kL, jj) = -100
        Next

        RuntimeOptions.Failed = False
        txtM.Focus()
    End Sub

    Private Sub OnUnusedEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub RefreshLayerColor(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Any error jumps to the end label and silently skips the remaining updates.
        On Error GoTo Const1
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim FORM1 As MainForm
            FORM1 = EncoderState.ActiveScanForm

            GetSelectedLayer_Index()
            FORM1.picWattefall.Refresh()
            Application.DoEvents()
            ' The colour channels come from three tables indexed by RuntimeOptions.Height, read
            ' after GetSelectedLayer_Index has run.
            Dim layerColor As System.Drawing.Color = System.Drawing.Color.FromArgb(RuntimeOptions.Lookup(RuntimeOptions.Height), RuntimeOptions.Table(RuntimeOptions.Height), RuntimeOptions.Scratch(RuntimeOptions.Height))
            picColor.BackColor = layerColor
            ' The swatch panel is rendered into a 14 by 14 bitmap, which becomes the button image.
            Dim bmp As New Bitmap(14, 14)
            picColor.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            btnLayerColor.Image = bmp
            StatusMessages.StatusText = StringTable.DecodeString(43145)
            StatusMessages.Show2()
            VelocityLabel.Text = StatusMessages.Value2 & StringTable.DecodeString(54611) & RuntimeOptions.Levels(RuntimeOptions.Height)
            txtM.Focus()

        End If
Const1:
    End Sub

    ''' <summary>
    ''' Each mode handler sets Width and selects the list item at the same index, so the two stay
    ''' aligned. DonTDraw runs first in each.
    ''' </summary>
    Private Sub SetLayerModeToZero(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DonTDraw()
        RuntimeOptions.Width = 0
        cmbLayerMode.Text = cmbLayerMode.Items(0)
        txtM.Focus()
    End Sub

    Private Sub SetLayerModeToTwo(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DonTDraw()
        RuntimeOptions.Width = 2
        cmbLayerMode.Text = cmbLayerMode.Items(2)
        txtM.Focus()
    End Sub

    Private Sub SetLayerModeToOne(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DonTDraw()
        RuntimeOptions.Width = 1

        cmbLayerMode.Text = cmbLayerMode.Items(1)
        txtM.Focus()
    End Sub
End Class
End Namespace
