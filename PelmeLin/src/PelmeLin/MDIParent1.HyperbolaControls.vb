' Handles the export-image commands and the hyperbola-fitting controls of the MDI parent form.
' Exporting shows the save dialog for a MainForm or RealMulti child, records a format code taken
' from the chosen extension, sets a wait cursor and enables Timer2 or Timer3 according to
' EncoderState.Short51; the tick handler then calls the child's GetImage or GetImageBscan, stops
' its timer and restores the cursor. The hyperbola handlers check the radius and width text boxes,
' write into the shared HyperbolaState and then call DonTDraw, CalculateHyperbola, FillCoff_array
' and the grid updates before redrawing the MainForm's picWattefall. EncoderState.ActiveScanForm
' is shared by all these handlers: some refresh it from ActiveMdiChild, others reuse whatever was
' stored last.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

#Region "Actions Menu"

#Region "Save Menu"

    Private Sub OpenMenuClick(ByVal eventSender As System.Object,
                              ByVal eventArgs As System.EventArgs) _
        Handles PictureToolStripMenuItem.Click
        OpenDataFile()
    End Sub

    ''' <summary>
    ''' Shared by the menu item and the toolbar button. The dialog's directory and filter are set
    ''' before the form-type checks, so if the active child is neither a MainForm nor a RealMulti,
    ''' nothing is shown and no timer starts.
    ''' </summary>
    Private Sub OpenDataFile()

        EncoderState.CaptureForPrint = False
        EncoderState.ActiveScanForm = ActiveMdiChild
        Dim txt As String

        Dim txt1 As String = StringTable.DecodeString(54310)
        Dim txt2 As String = StringTable.DecodeString(54337)
        Dim txt3 As String = StringTable.DecodeString(54364)
        Dim txt4 As String = StringTable.DecodeString(54391)
        Dim txt5 As String = StringTable.DecodeString(54418)
        FileSaveDialog.InitialDirectory = EncoderState.ImageSaveFolder

        ' When ShowGrid is set, this path replaces the ImageSaveFolder directory chosen just above.
        If TextSettings.ShowGrid Then FileSaveDialog.InitialDirectory = TextSettings.DisplayAuthor & StringTable.DecodeString(11907) & StatusMessages.SubFolder & StringTable.DecodeString(11907)
        ' The five parts are joined with one separator string between each pair; FilterIndex,
        ' which starts at 1, picks an entry from this combined list.
        FileSaveDialog.Filter = txt1 + StringTable.DecodeString(11732) +
                             txt2 + StringTable.DecodeString(11732) +
                             txt3 + StringTable.DecodeString(11732) +
                             txt4 + StringTable.DecodeString(11732) +
                             txt5
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim F3 As MainForm = EncoderState.ActiveScanForm
            ' Only the MainForm path preselects the second filter entry and calls
            ' GetGlobalSettings. The RealMulti path below does neither, and it does not store
            ' ImageSavePath.
            FileSaveDialog.FilterIndex = 2
            F3.GetGlobalSettings()

            If FileSaveDialog.ShowDialog() = DialogResult.OK Then
                txt = FileSaveDialog.FileName
                EncoderState.ImageSavePath = FileSaveDialog.FileName
                Dim Extension As String = IO.Path.GetExtension(txt)
                ' ImageExportFormat is set from the chosen extension, 0 to 4. An extension matching none of
                ' the five leaves ImageExportFormat at its previous value. The comparison is an ordinary
                ' string equality.
                If Extension = StringTable.DecodeString(54449) Then EncoderState.ImageExportFormat = 0
                If Extension = StringTable.DecodeString(54458) Then EncoderState.ImageExportFormat = 1
                If Extension = StringTable.DecodeString(54467) Then EncoderState.ImageExportFormat = 2
                If Extension = StringTable.DecodeString(54476) Then EncoderState.ImageExportFormat = 3
                If Extension = StringTable.DecodeString(54485) Then EncoderState.ImageExportFormat = 4
                FileSaveDialog.Dispose()
                Me.Cursor = Cursors.WaitCursor
                ' Short51 0 starts Timer2 and 1 starts Timer3. Any other value starts neither
                ' timer, and the wait cursor stays on.
                If EncoderState.Short51 = 0 Then Timer2.Enabled = True
                If EncoderState.Short51 = 1 Then Timer3.Enabled = True
            End If
        End If

        If TypeOf EncoderState.ActiveScanForm Is RealMulti Then
            If FileSaveDialog.ShowDialog() = DialogResult.OK Then
                txt = FileSaveDialog.FileName
                Dim Extension As String = IO.Path.GetExtension(txt)
                If Extension = StringTable.DecodeString(54449) Then EncoderState.ImageExportFormat = 0
                If Extension = StringTable.DecodeString(54458) Then EncoderState.ImageExportFormat = 1
                If Extension = StringTable.DecodeString(54467) Then EncoderState.ImageExportFormat = 2
                If Extension = StringTable.DecodeString(54476) Then EncoderState.ImageExportFormat = 3
                If Extension = StringTable.DecodeString(54485) Then EncoderState.ImageExportFormat = 4
                FileSaveDialog.Dispose()
                Me.Cursor = Cursors.WaitCursor
                If EncoderState.Short51 = 0 Then Timer2.Enabled = True
                If EncoderState.Short51 = 1 Then Timer3.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Because the grab runs from a tick, the click handler that closed the dialog returns first.
    ''' If the active child is neither type, Timer2 stays enabled and the check repeats on each
    ''' tick.
    ''' </summary>
    Private Sub GetImageClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles Timer2.Tick
        ' ActiveScanForm is read again from the active child at tick time, so a window switch during the
        ' save changes the target. Timer3 uses the stored ActiveScanForm instead.
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frmvP As MainForm = EncoderState.ActiveScanForm
            frmvP.GetImage()
            Timer2.Enabled = False
            Me.Cursor = Cursors.Default
        End If
        If TypeOf EncoderState.ActiveScanForm Is RealMulti Then
            ' This uses the default RealMulti instance, not the ActiveScanForm reference.
            My.Forms.RealMulti.GetImage()
            Timer2.Enabled = False
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the stored form is a MainForm. Otherwise Timer3 stays enabled and ticks again
    ''' without doing anything.
    ''' </summary>
    Private Sub GetBscanImageClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles Timer3.Tick
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim F3 As MainForm = EncoderState.ActiveScanForm
            F3.GetImageBscan()
            Timer3.Enabled = False
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' The PDF menu item and ToolStripButton4 both go to PrepareReport.
    ''' </summary>
    Private Sub ReloadDataClick(ByVal eventSender As System.Object,
                                ByVal eventArgs As System.EventArgs) _
        Handles PDFToolStripMenuItem.Click, ToolStripButton4.Click
        PrepareReport()
    End Sub

    Private Sub OpenToolbarClick(sender As Object, e As EventArgs) Handles ScanDisplayButton.Click
        OpenDataFile()
    End Sub

#End Region

    ''' <summary>
    ''' The StatusText is set and Show2 runs before validation, so StatusMessages.Value2 is ready
    ''' for the message box. An empty box shows the message and keeps its text; non-numeric or
    ''' negative input is also cleared and focused. For example, "-3" passes IsNumeric but Val gives
    ''' -3, so it is rejected, while "1e2" passes and Val gives 100.
    ''' </summary>
    Private Sub RadiusChanged(eventSender As Object, eventArgs As EventArgs) Handles Button1.Click
        StatusMessages.StatusText = StringTable.DecodeString(16344)

        StatusMessages.Show2()

        If txtR.Text = "" Then
            Dim Msgbox1 As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
            Exit Sub
        Else
            Dim _Value As String = txtR.Text
            If Not IsNumeric(_Value) Then
                Dim Msgbox1 As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                txtR.Text = ""
                txtR.Focus()
                Exit Sub
            End If

            If Val(txtR.Text) < 0 Then
                Dim Msgbox1 As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                txtR.Text = ""
                txtR.Focus()
                Exit Sub
            End If
        End If
        HyperbolaState.CurrentMode = 0
        ' ActiveScanForm is whatever was last stored, not necessarily the current active child.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim F3 As MainForm = EncoderState.ActiveScanForm
            If Val(txtR.Text) < 0 Then txtR.Text = 0
            ' AmplitudeScrolled uses the same sequence, with UpdateChartScale inserted before
            ' CalculateHyperbola.
            DonTDraw()
            CalculateHyperbola()
            FillCoff_array()
            F3.picWattefall.Refresh()
            UppdateDataGrid()
            txtM.Focus()
        End If

    End Sub

    Private Sub AmplitudeTrackBar_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles AmplitudeTrackBar.LostFocus

    End Sub

    ''' <summary>
    ''' Pressing the track bar calls DonTDraw before the value starts changing. Releasing it sends
    ''' focus back to txtM.
    ''' </summary>
    Private Sub RedrawOnMouse(ByVal eventSender As System.Object, ByVal eventArgs As MouseEventArgs) _
        Handles AmplitudeTrackBar.MouseDown
        DonTDraw()
    End Sub

    Private Sub FocusMainTextOnMouse(ByVal eventSender As System.Object, ByVal eventArgs As MouseEventArgs) _
        Handles AmplitudeTrackBar.MouseUp
        txtM.Focus()
    End Sub

    Private Sub AmplitudeScrolled(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles AmplitudeTrackBar.ValueChanged
        ' Any runtime error jumps to Err_ and skips every remaining step without a message. For
        ' example, an empty or non-numeric radius box makes the CType below raise, so nothing is
        ' updated; i is used only for this check.
        On Error GoTo Err_
        Dim i As Single
        i = CType(txtR.Text, Single)

        HyperbolaState.CurrentMode = 0
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            HyperbolaState.ActiveIndex = HyperbolaState.LastIndex
            Dim F3 As MainForm = EncoderState.ActiveScanForm
            ' Track bar units are hundredths: a value of 250 gives Scale 2.5.
            HyperbolaState.Scale = AmplitudeTrackBar.Value * 0.01
            DonTDraw()
            ' A scale below 1 is clamped to 1, and the bar is set back to 100. For example, a
            ' value of 40 gives 0.4, which becomes 1 and 100. Setting Value raises ValueChanged
            ' again, so this handler runs a second time with Scale already at 1.
            If HyperbolaState.Scale < 1 Then
                HyperbolaState.Scale = 1
                AmplitudeTrackBar.Value = HyperbolaState.Scale / 0.01
            End If
            ' If ActiveIndex is outside the list or grid rows, the selection raises, and the On
            ' Error jump ends the handler there.
            If lstHyp_amount.Items.Count > 0 Then lstHyp_amount.SelectedIndex = HyperbolaState.ActiveIndex
            UpdateChartScale()
            CalculateHyperbola()
            FillCoff_array()
            F3.PutLabel()
            If lstHyp_amount.Items.Count > 0 Then
                DataGrid.FirstDisplayedScrollingRowIndex = HyperbolaState.ActiveIndex
                DataGrid.Rows(HyperbolaState.ActiveIndex).Selected = True
            End If
            F3.picWattefall.Invalidate()
            UppdateDataGrid()
            F3.SelectLabels()
        End If
Err_:
    End Sub

    ''' <summary>
    ''' Uses the same three checks as the radius box. A valid width is only stored and repainted;
    ''' the hyperbola is not recalculated.
    ''' </summary>
    Private Sub WidthChanged(eventSender As Object, eventArgs As EventArgs) Handles Button2.Click
        StatusMessages.StatusText = StringTable.DecodeString(16344)
        StatusMessages.Show2()
        If txtWidth.Text = "" Then
            Dim Msgbox1 As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
            Exit Sub
        Else
            Dim _Value As String = txtWidth.Text
            If Not IsNumeric(_Value) Then
                MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                txtWidth.Text = ""
                txtWidth.Focus()
                Exit Sub
            End If

            If Val(txtWidth.Text) < 0 Then
                Dim Msgbox1 As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                txtWidth.Text = ""
                txtWidth.Focus()
                Exit Sub
            End If
        End If
        HyperbolaState.CurrentMode = 0
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim F3 As MainForm = EncoderState.ActiveScanForm
            DonTDraw()
            HyperbolaState.WidthValue = Val(txtWidth.Text)
            F3.picWattefall.Refresh()
            txtM.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the radius and width handlers, this one first refreshes ActiveScanForm from the
    ''' active child.
    ''' </summary>
    Private Sub AddHyperbolaEntry(eventSender As Object, eventArgs As EventArgs) Handles btnSet.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            DonTDraw()
            HyperbolaState.CurrentMode = 0
            ' The count is one more than the existing entries, so LastIndex is the zero-based row
            ' of the new entry. For example, 2 existing items give count 3 and index 2.
            HyperbolaState.HyperbolaCount = lsthepval_A.Items.Count + 1
            HyperbolaState.LastIndex = HyperbolaState.HyperbolaCount - 1
            HyperbolaState.ActiveIndex = HyperbolaState.LastIndex
            Dim XMax As MainForm = EncoderState.ActiveScanForm

            ' The trace is one fifth of the picture width, times the skip label, divided by the
            ' width minus 2, plus the horizontal scroll. For example, width 502 and skip 4 give
            ' 100.4 × 4 / 500 = 0.8032 plus the scroll value.
            HyperbolaState.TraceValue = ((XMax.picWattefall.Width / 5) * Val(XMax.lblScansBscanGSkip.Text) /
                        (XMax.picWattefall.Width - 2)) + XMax.HorizontalScroll.Value
            ' Half the span between the end and start labels: start 100 and end 300 give 100. The
            ' same value becomes PValue.
            HyperbolaState.SampleNumber = (Val(XMax.lblEnd.Text) - Val(XMax.lblStart.Text)) / 2
            HyperbolaState.PValue = HyperbolaState.SampleNumber
            ' CSng raises if lblDconst does not hold a number. This handler has no error trap.
            HyperbolaState.Scale = CSng(XMax.lblDconst.Text)

            CalculateHyperbola()

            Dim index As Integer
            ' Each list receives exactly one item per entry, so position i in every list describes
            ' the same hyperbola. FillDataGrid and the index-based selection rely on that
            ' alignment.
            index = lsthyp_samplNr.Items.Add(HyperbolaState.SampleNumber)
            index = lsthepval_A.Items.Add(HyperbolaState.HepValueA)
            lsthepval_B.Items.Add(HyperbolaState.HepValueB)
            index = lsta_hep.Items.Add(HyperbolaState.AHep)
            index = BHepList.Items.Add(HyperbolaState.BHep)
            lstHypTrace.Items.Add(HyperbolaState.TraceValue)
            ' The speed, Dc and T0 columns start with a fixed decoded string rather than a
            ' computed value.
            lstSpeed.Items.Add(StringTable.DecodeString(12172))
            DcList.Items.Add(StringTable.DecodeString(12172))
            PyList.Items.Add(HyperbolaState.PValue)
            T0List.Items.Add(StringTable.DecodeString(12172))
            Dim tempR As Single
            tempR = CSng(txtR.Text)
            index = RadiusList.Items.Add(tempR)
            lstHyp_amount.Items.Add(HyperbolaState.HyperbolaCount)

            FillCoff_array()

            XMax.picWattefall.Invalidate()
            FillDataGrid()
            ' Multiplying by 8100 / 81 is the same as multiplying by 100, the inverse of the 0.01
            ' factor in AmplitudeScrolled; for example, Scale 2.5 gives 250. The value must lie
            ' within the bar's Minimum and Maximum, or TrackBar raises. Setting it also fires
            ' ValueChanged, which runs AmplitudeScrolled.
            AmplitudeTrackBar.Value = HyperbolaState.Scale * 8100 / 81
            txtM.Focus()
        End If
    End Sub

    Public Sub DoneHyperbola()
        ' An ActiveIndex of -1 marks that no hyperbola is selected; the repaint that follows
        ' reflects this.
        HyperbolaState.ActiveIndex = -1

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim F3 As MainForm = EncoderState.ActiveScanForm
            F3.picWattefall.Refresh()
        End If
        txtM.Focus()
    End Sub

    Private Sub ResetHyperbolaClick(eventSender As Object, eventArgs As EventArgs) Handles UltraButton1.Click
        DoneHyperbola()
        HyperbolaState.CurrentMode = 0
        txtM.Focus()
    End Sub

#End Region


End Class
End Namespace
