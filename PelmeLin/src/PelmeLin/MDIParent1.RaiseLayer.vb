' Rebuilds the active MainForm's trace file by shifting each trace up to the pick of the current
' layer, trimming samples, and switching the profile, layers-only and split views.
' RebuildProfileData reads the binary file named in lblTempF one record at a time. It writes a new
' temp file where each record is the shifted trace plus four trailing values. It then points the
' form, EncoderState and the labels at that file, rescales the time range and clears all 100
' layers. The three view handlers share RuntimeOptions.Closed and Locked: the split view sets
' Closed, and the other two views see it and collapse the layer panels before redrawing.
Option Strict Off
Option Explicit On
Imports Infragistics.Win
Imports App
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Does its work only when the active MDI child is a MainForm, after the optional confirm
    ''' prompt. For each trace it reads the pick at row RuntimeOptions.Height of Matrix and moves
    ''' the samples up by that many. It also drops RuntimeOptions.Retries samples from the count.
    ''' </summary>
    Private Sub RebuildProfileData(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRaiseLayer.Click

        ' Any runtime error skips only the failing statement, and the rest of the handler still
        ' runs.
        ' Only a failed open of the input file stops it (checked after the open).
        On Error Resume Next

        ' The active child is stored before the type check, so any child type ends up in
        ' ActiveScanForm.
        EncoderState.ActiveScanForm = ActiveMdiChild

        DonTDraw()

        ' An Offset above 1 asks for confirmation before the layer picks are thrown away. The
        ' rebuild ends by setting Offset back to 1.
        If RuntimeOptions.Offset > 1 Then
            StatusMessages.StatusText = StringTable.DecodeString(57090)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            If MsgBox(StatusMessages.SelectedFolderDescription, MsgBoxStyle.OkCancel, StringTable.DecodeString(4922)) = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        End If

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim RF As MainForm
            RF = CType(EncoderState.ActiveScanForm, MainForm)

            ' Closed is set by the split-window view. This block leaves that view the same way the
            ' profile and layers-only handlers do: it hides the layer panels and gives the
            ' waterfall the full picture height.
            If RuntimeOptions.Closed = True Then
                RuntimeOptions.Closed = False
                RuntimeOptions.Dropped = False
                RuntimeOptions.Locked = True

                RF.lblLayerFile.Visible = False

                RF.picWattefall.Height = RF.PictureBox1.Height
                RF.ResizeMe()
                RF.SplitContainer1.Refresh()

                RF.picLayers.Visible = False
                RF.picLayerG.Visible = False
                RF.Llayers.Visible = False
                RF.Rlayers.Visible = False
                RF.ChangeView()

                RF.picWattefall.Refresh()
            End If

            ' _counterB keeps the old sample count. It is the record stride of the input file and
            ' the divisor for rescaling the range, so it must be captured before SampleCount changes.
            _counterB = CInt(RF.lblSampl.Text)

            ' SampleCount starts at the form's label value. It is reduced and rounded below, then
            ' written back to the label.
            EncoderState.SampleCount = CLng(RF.lblSampl.Text)


            Dim ss As Long
            ' Each record is the sample count plus four trailing singles, so the buffers hold one
            ' full record at indexes 0 to count+3. For 512 samples that is 516 values.
            ss = EncoderState.SampleCount + 4 - 1
            ReDim _floatsC(ss)
            ReDim _floatsD(ss)
            _counterB = CInt(EncoderState.SampleCount)

            ' The output goes to a new temp file, and the input file is only read.
            SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()

            Dim ij As Integer, i As Long, k As Long
            Dim Vv As Single


            ij = FreeFile()

            EncoderState.WorkFilePath = RF.lblTempF.Text

            Err.Clear()
            ' Raising an error here sends a missing file to the Err check below, the same way a
            ' failed FileOpen gets there.
            If IO.File.Exists(EncoderState.WorkFilePath) Then FileOpen(ij, EncoderState.WorkFilePath, OpenMode.Binary) Else Err.Raise(53)
            ' A missing or unreadable input file stops the rebuild: the data, sample count, range
            ' and layers stay as they were.
            If Err.Number <> 0 Then
                MsgBox(Err.Description)
                Exit Sub
            End If


            _outputStream = IO.File.OpenWrite(SignalBuffers.FileTitle)

            ProgressBar2.Minimum = 0
            ProgressBar2.Maximum = EncoderState.TotalTraceCount + 1
            ProgressBar2.Value = 0
            ProgressBar2.Visible = True

            Dim LayBt As Short
            LayBt = CShort(EncoderState.SampleCount - 1)

            Dim InpLen As Integer

            Dim SS1 As Long, SS2 As Long, l As Long
            Dim sh3 As Short

            SS2 = 0
            ' InpLen is set again after rounding, so only the Retries subtraction on the next line
            ' carries forward.
            InpLen = CInt(EncoderState.SampleCount - RuntimeOptions.Retries - 1)

            EncoderState.SampleCount = EncoderState.SampleCount - RuntimeOptions.Retries

            ' Round the sample count up to a multiple of 4
            Dim St As Integer = 0
            Dim En As Integer = CInt(EncoderState.SampleCount)
            Dim Dif As Integer = En - St
            ' Example: 512 samples with Retries 10 gives 502. The loop steps to 503 and then 504
            ' and stops, so 504 samples are written. At most three steps are needed, well inside
            ' the 11 passes.
            If Not Dif / 4 = Fix(Dif / 4) Then
                For k = 0 To 10
                    En += 1
                    Dif = En - St
                    If Dif / 4 = Fix(Dif / 4) Then Exit For
                Next
            End If

            EncoderState.SampleCount = En
            ' Writing samples 0..InpLen gives En samples, which matches the new SampleCount.
            InpLen = En - 1

            ProgressBar2.Maximum = EncoderState.TotalTraceCount + 2
            ProgressBar2.Minimum = 0
            ProgressBar2.Value = 0
            For i = 1 To EncoderState.TotalTraceCount
                ProgressBar2.Value = i
                Application.DoEvents()

                ProgressBar2.Value = i

                ' FileGet positions are 1-based byte offsets. Trace i starts after i-1 old records
                ' of (_counterB+4) singles, so with 512 samples trace 2 starts at byte 516*4+1 =
                ' 2065.
                SS1 = (i - 1) * (_counterB + 4) * 4 + 1

                ' A short final record ends the loop early, which is why TotalTraceCount is
                ' recomputed from the new file's length afterward.
                If SS1 + (_counterB + 4) * 4 - 1 > LOF(ij) Then Exit For

                Dim StrAdd As Integer

                FileGet(ij, _floatsC, SS1, , )

                ' This is the current layer's pick on trace i, in samples, and -100 marks a trace
                ' with no pick.
                StrAdd = CInt(RuntimeOptions.Matrix(RuntimeOptions.Height, i))

                If StrAdd = -100 Then

                    ' An unpicked trace reuses the previous trace's pick. If that one is also
                    ' unpicked the shift is 0, since Nothing is 0 for an Integer. For i = 1 this
                    ' reads column 0, which the layer reset keeps at -100.
                    If Not RuntimeOptions.Matrix(RuntimeOptions.Height, i - 1) = -100 Then

                        StrAdd = CInt(RuntimeOptions.Matrix(RuntimeOptions.Height, i - 1))
                    Else

                        StrAdd = Nothing

                    End If
                End If

                ' A fresh zeroed buffer for each trace means samples past the shifted end are
                ' written as 0.
                ReDim _floatsD(ss)

                sh3 = 0
                ' Old sample StrAdd lands at index 0. With StrAdd 20 and 512 samples, old samples
                ' 20..511 fill indexes 0..491, and the rest stay 0.
                For k = StrAdd To _counterB - 1
                    _floatsD(sh3) = _floatsC(k)
                    sh3 += CShort(1)
                Next

                ' Whatever the shift, the first sample comes from the unshifted trace.
                _floatsD(0) = _floatsC(0) 'Bias beginning

                ' Each value is written as its four BitConverter bytes, the same single layout
                ' that FileGet read.
                For l = 0 To InpLen
                    Vv = _floatsD(l)

                    _floatBytes = BitConverter.GetBytes(Vv)

                    For _byteIndex = 0 To 3
                        _outputStream.WriteByte(_floatBytes(_byteIndex))
                    Next _byteIndex
                Next l

                'Time end
                Vv = _floatsC(_counterB)
                ' The three trailing values of the old record are copied unchanged. In the new
                ' file they sit right after the En samples, so they stay among the last four
                ' singles of each record.
                _floatBytes = BitConverter.GetBytes(Vv)
                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next _byteIndex

                ' ------------------------------------------------
                ' Percent of topographic cut
                sh3 = CShort(_counterB + 1)
                Vv = _floatsC(sh3)
                _floatBytes = BitConverter.GetBytes(Vv)

                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next _byteIndex

                '---------------------------------------------
                sh3 = CShort(_counterB + 2)
                Vv = _floatsC(sh3)
                _floatBytes = BitConverter.GetBytes(Vv)

                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next _byteIndex

                '------------------------------------------
                Vv = 0
                ' The fourth trailing value is written as zero, not copied.
                _floatBytes = BitConverter.GetBytes(Vv)

                For _byteIndex = 0 To 3
                    _outputStream.WriteByte(_floatBytes(_byteIndex))
                Next _byteIndex

            Next


            _outputStream.Close()

            FileClose(ij)

            ' From here on the form, the labels and EncoderState all describe the new file.
            RF.lblSampl.Text = CStr(EncoderState.SampleCount)

            ' The time window scales with the share of samples kept: 504 of 512 samples turns 100
            ' ns into 98.4375 ns. This relies on _counterB still holding the old count.
            EncoderState.TimeRangeNs = EncoderState.SampleCount * EncoderState.TimeRangeNs / _counterB



            RF.lblRange.Text = Format(EncoderState.TimeRangeNs, StringTable.DecodeString(20620))

            EncoderState.Text59 = SignalBuffers.FileTitle

            RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)

            '---------------------------------------
            Dim Jg As Integer

            Jg = FreeFile()
            ' The file is reopened only to measure its length. For example, 1000 traces of 504
            ' samples make 1000 × 508 × 4 = 2,032,000 bytes, and 2,032,000 / 4 / 508 gives back
            ' 1000.
            FileOpen(Jg, EncoderState.Text59, OpenMode.Binary)
            EncoderState.TraceFileLength = LOF(Jg)

            FileClose(Jg)
            EncoderState.TotalTraceCount = CInt(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4))


            ScanListUpdater.UpdateScanLists()

            RF.lblEnd.Text = CStr(EncoderState.SampleCount)
            RF.lblRange_end.Text = CStr(EncoderState.TimeRangeNs)

            ' The form's temp-file label now names the rebuilt file, and WorkFilePath is read back
            ' from it so the two agree.
            RF.lblTempF.Text = SignalBuffers.FileTitle

            RF.GetValue()

            EncoderState.WorkFilePath = RF.lblTempF.Text

            EncoderState.WorkFilePath = EncoderState.WorkFilePath

            EncoderState.ActivePaletteFilePath = RF.lblPalette.Text
            RF.RedrawPalBMP()

            RF.REDRAW_B()
            RF.RedrawAscan_Processing()

            RF.CalculateTimeRange()
            RF.CalculateDapthValue()

            RF.RecalculateDepth()
            RF.CalluppdateRuller()

            SignalBuffers.IsLooped = False
            RF.Ruler_Left.Invalidate()

            RF.picWattefall.Refresh()

            ProgressBar2.Value = 0

            txtM.Focus()

            RuntimeOptions.Dirty = True


            ' Clear layers array
            ReDim RuntimeOptions.Matrix(99, EncoderState.TotalTraceCount)

            ' The picks refer to old sample positions, so every layer is cleared. Column 0 of each
            ' of the 100 layers holds -100, the no-pick value that the shift loop checks on the
            ' first trace.
            For k = 0 To 99
                RuntimeOptions.Matrix(k, 0) = -100
            Next

            ReDim RuntimeOptions.Grid(99, EncoderState.TotalTraceCount)
            ReDim RuntimeOptions.Levels(99), RuntimeOptions.Durations(99)

            RuntimeOptions.Anchor = -100

            Dim s1 As Single


            cmbLayersN.Items.Clear()

            ' All 100 layers get one default level: Wavelength divided by the square root of
            ' Factor08, scaled by 10^-9, then rounded through a format string.
            s1 = CSng(HyperbolaState.Wavelength / (EncoderState.Factor08) ^ 0.5 * 10 ^ -9)

            For k = 0 To 99
                RuntimeOptions.Names(k) = StringTable.DecodeString(54565) & k + 1
                RuntimeOptions.Levels(k) = CSng(Format(s1, StringTable.DecodeString(54578)))
            Next

            ' After the reset, only the first layer's name is listed in the combo.
            cmbLayersN.Items.Add(RuntimeOptions.Names(0))
            cmbLayersN.Text = RuntimeOptions.Names(0)

            ' Setting Offset to 1 means the next rebuild skips the confirm prompt unless Offset is
            ' raised again.
            RuntimeOptions.Offset = 1

            RF.picWattefall.Refresh()
            ProgressBar2.Visible = False

            Exit Sub

        End If


    End Sub
    Private Sub HandleLayoutRefresh(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub HandleViewReset(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' The layers-only view clears Flag33 and collapses the split view if it is open. It then
    ''' clears Locked before REDRAW_B, while the profile view keeps Locked set.
    ''' </summary>
    Private Sub ShowOnlyLayersView2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyLayersT.Click

        ShowProfileT.Checked = False
        OnlyLayersT.Checked = True
        SplitWindowT.Checked = False

        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim RF As MainForm
            RF = CType(EncoderState.ActiveScanForm, MainForm)

            EncoderState.Flag33 = False

            If RuntimeOptions.Closed = True Then
                RuntimeOptions.Closed = False
                RuntimeOptions.Dropped = False
                RuntimeOptions.Locked = True

                RF.lblLayerFile.Visible = False

                RF.picWattefall.Height = RF.PictureBox1.Height
                RF.ResizeMe()
                RF.SplitContainer1.Refresh()

                RF.picLayers.Visible = False
                RF.picLayerG.Visible = False
                RF.Llayers.Visible = False
                RF.Rlayers.Visible = False
                RF.ChangeView()

                RF.picWattefall.Refresh()
            End If

            RuntimeOptions.Locked = False
            RF.REDRAW_B()

        End If

        Me.txtM.Focus()

    End Sub

    Private Sub ShowSplitWindowView(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SplitWindowT.Click

        ShowProfileT.Checked = False
        OnlyLayersT.Checked = False
        SplitWindowT.Checked = True


        ' Closed marks the split view as open, and the profile and layers-only handlers check it
        ' to collapse the layer panels. These flags and ShowOnlyBscan run even when no MainForm is
        ' active.
        RuntimeOptions.Closed = True
        RuntimeOptions.Locked = True
        ShowOnlyBscan()

        EncoderState.ActiveScanForm = ActiveMdiChild

        EncoderState.Flag33 = True

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim RF As MainForm
            RF = CType(EncoderState.ActiveScanForm, MainForm)

            RF.ResizeMe()
            RF.SplitContainer1.Refresh()
            RF.Pal_Ruller.Visible = False
            RF.PalettePicture.Visible = False

            RF.Rlayers.Refresh()


            ' All four layer controls are shown, and picLayerG is brought in front of Rlayers
            ' last.
            RF.picLayers.Visible = True
            RF.picLayerG.Visible = True
            RF.Llayers.Visible = True
            RF.Rlayers.Visible = True

            RF.Llayers.Refresh()
            RF.Rlayers.Refresh()

            RF.Rlayers.BringToFront()

            RF.picLayerG.BringToFront()
            RF.picLayers.Refresh()

        End If

        Me.txtM.Focus()

    End Sub

    ''' <summary>
    ''' Unlike in the split handler, the menu checks change here only when a MainForm is active.
    ''' Locked stays True through REDRAW_B.
    ''' </summary>
    Private Sub ShowProfileView(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowProfileT.Click

        EncoderState.ActiveScanForm = ActiveMdiChild

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim RF As MainForm
            RF = CType(EncoderState.ActiveScanForm, MainForm)

            EncoderState.Flag33 = True

            ShowProfileT.Checked = True
            OnlyLayersT.Checked = False
            SplitWindowT.Checked = False

            RuntimeOptions.Locked = True

            If RuntimeOptions.Closed = True Then
                RuntimeOptions.Closed = False
                RuntimeOptions.Dropped = False
                RuntimeOptions.Locked = True

                RF.lblLayerFile.Visible = False

                RF.picWattefall.Height = RF.PictureBox1.Height

                RF.ResizeMe()
                RF.SplitContainer1.Refresh()
                RF.picLayers.Visible = False
                RF.picLayerG.Visible = False
                RF.Llayers.Visible = False
                RF.Rlayers.Visible = False
                RF.ChangeView()

                RF.picWattefall.Refresh()
            End If

            RF.REDRAW_B()
        End If

        Me.txtM.Focus()

    End Sub


    ''' <summary>
    ''' Shows the LayerSettings form modally, but only when a MainForm is the active child, and then
    ''' returns focus to txtM.
    ''' </summary>
    Private Sub ShowLayerSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LayersSettings_b.Click

        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim RF As MainForm

            DonTDraw()
            RF = CType(EncoderState.ActiveScanForm, MainForm)
            Dim DR As DialogResult
            DR = My.Forms.LayerSettings.ShowDialog()

            Me.txtM.Focus()

        End If

    End Sub

    Private Sub cmbPhaseD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPhaseD.Click

    End Sub

    Private Sub HandleStatusUpdate(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class

End Namespace
