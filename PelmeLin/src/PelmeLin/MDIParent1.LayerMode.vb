' Switches the active MainForm child into or out of a layer view, and starts layer detection on
' it, using the shared RuntimeOptions, EncoderState and StatusMessages state. CallLayers uses
' RuntimeOptions.Dirty as the mode flag. When it is True, the method restores the normal view and
' exits. When it is False and the layer toolbar is already showing, it only shows a message.
' Otherwise it allocates 100 layer slots per trace, configures the toolbar for the mode in
' Priority and sets Dirty to True. FindLyerN copies detection settings into MainForm labels and
' then calls MForm.GetLayer.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports Infragistics.Win.Misc
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Public Sub CallLayers()
        Dim filenum As FileStream = Nothing
        ' These flag assignments happen even when the active child is Nothing or not a MainForm;
        ' in that case the TypeOf test fails and nothing else runs.
        EncoderState.ActiveScanForm = ActiveMdiChild
        RuntimeOptions.Sequence = 1
        RuntimeOptions.Closed = False
        RuntimeOptions.Dropped = False
        RuntimeOptions.Locked = True

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then  ' umwandlung in Unterform
            Dim MForm As MainForm = EncoderState.ActiveScanForm
            MForm.GetGlobalSettings()
            MForm.lblDistCalc.Text = StringTable.DecodeString(12172)
            ' If Dirty is True, layer mode is on and this branch leaves it. The Exit Sub keeps the
            ' code from falling into the entry branch below and switching the mode straight back
            ' on.
            If RuntimeOptions.Dirty = True Then
                RuntimeOptions.Dirty = False
                toolLayers.Visible = False
                MForm.LayerLabel.Text = StringTable.DecodeString(12172)

                tsHyperbola.Enabled = True
                tbShowWiggle.Enabled = True
                WiggleTraceToolStripMenuItem.Enabled = True
                btZoom.Enabled = True
                RuntimeOptions.Locked = True
                MForm.picWattefall.Height = MForm.PictureBox1.Height
                RuntimeOptions.Closed = False
                MForm.picLayers.Visible = False
                MForm.picLayerG.Visible = False
                MForm.Llayers.Visible = False
                MForm.Rlayers.Visible = False
                MForm.lblLayerFile.Visible = False
                MForm.SplitContainer1.Refresh()
                MForm.ChangeView()
                MForm.picWattefall.Refresh()
                MForm.lblLayerFile.Visible = False
                NoLayersNoHypView()
                ' The current mode is saved into Priority so that the next entry restores it at
                ' the lines that copy Priority back to Width and select it in cmbLayerMode.
                RuntimeOptions.Priority = RuntimeOptions.Width
                RuntimeOptions.Dirty = False
                ' The integer is converted implicitly, so the label shows "0".
                MForm.LayerLabel.Text = 0
                MForm.picWattefall.Refresh()

                Exit Sub
            End If
            If RuntimeOptions.Dirty = False Then
                'Layerdaten anzeigen
                If toolLayers.Visible = True Then
                    StatusMessages.StatusText = StringTable.DecodeString(54520)
                    StatusMessages.Show2()
                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                    StatusMessages.PreviousMessage = StatusMessages.Value2
                    StatusMessages.StatusText = StringTable.DecodeString(54535)
                    StatusMessages.Show2()
                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                    StatusMessages.LastMessage = StatusMessages.Value2
                    StatusMessages.StatusText = StringTable.DecodeString(54550)
                    StatusMessages.Show2()
                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                    StatusMessages.Code = StatusMessages.Value2
                    Dim srezult As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage & StringTable.DecodeString(6616) & StatusMessages.LastMessage & StringTable.DecodeString(6616) & StatusMessages.Code, MsgBoxStyle.Information)
                    Exit Sub
                Else
                    toolLayers.Visible = True
                    ShowProfileT.Checked = True
                    OnlyLayersT.Checked = False
                    SplitWindowT.Checked = False
                    _selectedGroupText = Nothing

                    RuntimeOptions.Width = RuntimeOptions.Priority
                    RuntimeOptions.Dirty = True
                    RuntimeOptions.Ready = False
                    tsHyperbola.Enabled = False
                    RuntimeOptions.Offset = 1
                    Dim MaxTraces As Long = EncoderState.TotalTraceCount
                    ' The bounds are inclusive, giving 100 rows and MaxTraces+1 columns; for
                    ' example, 500 traces gives 100 by 501. Column 0 of every row is then set to
                    ' -100, while the Grid array allocated next stays zero-filled.
                    ReDim RuntimeOptions.Matrix(99, MaxTraces)
                    Dim Cz As Short
                    For Cz = 0 To 99
                        RuntimeOptions.Matrix(Cz, 0) = -100
                    Next
                    ReDim RuntimeOptions.Grid(99, MaxTraces)
                    ReDim RuntimeOptions.Levels(99)
                    ReDim RuntimeOptions.Names(99)
                    ReDim RuntimeOptions.Durations(99)

                    RuntimeOptions.Anchor = -100
                    Dim Ers As Single
                    ' Worked example: Wavelength 3e8 and Factor08 9 give 3e8 / 3 * 1e-9 = 0.1.
                    ' Every layer starts with this same formatted value.
                    Ers = HyperbolaState.Wavelength / Math.Pow(EncoderState.Factor08, 0.5) * 0.000000001
                    For Cz = 0 To 99
                        ' In VB, "+" binds tighter than "&", so Cz + 1 is computed first and the
                        ' names are numbered 1 to 100.
                        RuntimeOptions.Names(Cz) = StringTable.DecodeString(54565) & Cz + 1
                        RuntimeOptions.Levels(Cz) = Format(Ers, StringTable.DecodeString(54578))
                    Next

                    ReDim RuntimeOptions.Codes(0)
                    RuntimeOptions.Height = 0
                    cmbLayersN.Items.Clear()
                    cmbLayersN.Items.Add(StringTable.DecodeString(54565) & 1)
                    cmbLayersN.Text = StringTable.DecodeString(54565) & 1
                    ' Priority is used as an index into cmbLayerMode.Items, so it must be within
                    ' the item count or an exception is thrown.
                    cmbLayerMode.Text = cmbLayerMode.Items(RuntimeOptions.Priority)
                    RuntimeOptions.Width = RuntimeOptions.Priority

                    ' Mode 0 shows the detection controls; any other mode hides them and clears
                    ' the progress bar. Modes 1 and 2 also call DonTDraw, and any other nonzero
                    ' mode keeps the Width already copied from Priority.
                    If RuntimeOptions.Priority = 0 Then
                        ToolStripLabel4.Visible = True
                        txtSignalBred.Visible = True
                        cmbPhaseD.Visible = True
                        cmdFindL.Visible = True
                        txtTraces.Visible = True
                        RuntimeOptions.Width = 0
                    Else
                        ToolStripLabel4.Visible = False
                        txtSignalBred.Visible = False
                        cmbPhaseD.Visible = False
                        cmdFindL.Visible = False
                        btnStop.Visible = False
                        txtTraces.Visible = False
                        ProgressBar2.Value = 0
                    End If

                    If RuntimeOptions.Priority = 1 Then
                        DonTDraw()
                        RuntimeOptions.Width = 1
                    End If
                    If RuntimeOptions.Priority = 2 Then
                        DonTDraw()
                        RuntimeOptions.Width = 2
                    End If

                    MForm.lblLayerFile.Text = ""
                    RuntimeOptions.Dirty = True : RuntimeOptions.Ready = False
                    StatusMessages.StatusText = StringTable.DecodeString(54591)
                    StatusMessages.Show2()
                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                    cmbLayersN.Text = StatusMessages.Value2 & StringTable.DecodeString(54606)
                    ' Color.FromArgb(r, g, b) throws ArgumentException unless each of the three
                    ' table values is between 0 and 255.
                    Dim layerColor As Color = Color.FromArgb(RuntimeOptions.Lookup(0), RuntimeOptions.Table(0), RuntimeOptions.Scratch(0))
                    picColor.BackColor = layerColor
                    ' The swatch panel is rendered into a 14×14 bitmap, which becomes the button
                    ' image.
                    Dim bmp1 As New Bitmap(14, 14)
                    picColor.DrawToBitmap(bmp1, New Drawing.Rectangle(0, 0, bmp1.Width, bmp1.Height))
                    btnLayerColor.Image = bmp1
                    StatusMessages.StatusText = StringTable.DecodeString(13554)
                    StatusMessages.Show2()
                    VelocityLabel.Text = StatusMessages.Value2 & StringTable.DecodeString(54611) & RuntimeOptions.Levels(0)
                    RuntimeOptions.Latency = -1 : RuntimeOptions.Period = -1
                    ' SampleCount is set by implicit conversion from the label text, which must hold a
                    ' number.
                    EncoderState.SampleCount = MForm.lblSampl.Text 'sampling aus dem hauptfenster
                    ' The CDbl conversion throws if Pitch does not produce numeric text. A zero or
                    ' negative value is replaced with 0.3.
                    txtSignalBred.Text = RuntimeOptions.Pitch
                    If CDbl(txtSignalBred.Text) <= 0 Then
                        txtSignalBred.Text = 0.3
                    End If
                    MForm.LayerLabel.Text = StringTable.DecodeString(9950)
                    InLayersMode()
                    RuntimeOptions.Failed = False
                    MForm.picWattefall.Refresh()
                    DonTDraw()

                End If
            End If
            ' Focus is reached only when layer mode was just entered, because the other two paths
            ' exit early.
            txtM.Focus()
        End If
    End Sub

    Public Sub FindLyerN()

        Dim filenum As Integer = FreeFile()

        ' Like CallLayers, this does nothing unless the active MDI child is a MainForm.
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim MForm As MainForm = EncoderState.ActiveScanForm
            ' All of these labels are filled before MForm.GetLayer is called, so the values are
            ' already set when that call starts.
            MForm.lblSBrD.Text = RuntimeOptions.Threshold
            MForm.lblProz.Text = RuntimeOptions.FrameRate
            RuntimeOptions.Timestamp = txtTraces.Text
            MForm.lblTracesComp.Text = RuntimeOptions.Timestamp
            ' The integer 1 is stored as the text "1".
            MForm.lblDoLayers.Text = 1
            MForm.GetLayer()

        End If

    End Sub


End Class
End Namespace
