' Handles a side panel's buttons for two kinds of picks on the active scan window: hyperbola
' samples and velocity lines. Each kind is kept in parallel list boxes, one per attribute. The
' same data is mirrored into arrays on HyperbolaState, so a deletion removes one index from every
' list and then rebuilds the arrays from the lists, which makes list order the array order.
' Actions run only when EncoderState.ActiveScanForm is a MainForm. They call DonTDraw first, then
' have that form repaint or relabel, and finally give keyboard focus back to txtM.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes the hyperbola sample whose index is in the first cell of the selected DataGrid row.
    ''' A runtime error, such as no selected row or an index past the end of a list, jumps to the
    ''' end label and skips the remaining steps.
    ''' </summary>
    Private Sub HypSampleRowSelected(ByVal sender As Object, ByVal e As System.EventArgs) Handles UltraButton2.Click
        On Error GoTo error_Renamed

        Dim i As Short
        ' The grid value is used directly as a list position, so the grid's first column must
        ' match the order of the list boxes.
        HyperbolaState.ActiveIndex = DataGrid.SelectedRows(0).Cells(0).Value()

        ' checking for nothingness is important when handling events in MDI forms
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = EncoderState.ActiveScanForm
            DonTDraw()


            ' The same position is removed from every sample list in turn, so entry n of each list
            ' still describes the same sample afterward.
            lsthyp_samplNr.Items.RemoveAt(HyperbolaState.ActiveIndex)

            lsthyp_samplNr.EndUpdate()


            lstHyp_amount.Items.RemoveAt(HyperbolaState.ActiveIndex)
            lstHyp_amount.EndUpdate()


            lstHypTrace.Items.RemoveAt(HyperbolaState.ActiveIndex)
            lstHypTrace.EndUpdate()


            lsthepval_A.Items.RemoveAt(HyperbolaState.ActiveIndex)
            lsthepval_A.EndUpdate()

            lsthepval_B.Items.RemoveAt(HyperbolaState.ActiveIndex)
            lsthepval_B.EndUpdate()


            lsta_hep.Items.RemoveAt(HyperbolaState.ActiveIndex)
            lsta_hep.EndUpdate()

            BHepList.Items.RemoveAt(HyperbolaState.ActiveIndex)
            BHepList.EndUpdate()


            lstSpeed.Items.RemoveAt(HyperbolaState.ActiveIndex)
            lstSpeed.EndUpdate()


            DcList.Items.RemoveAt(HyperbolaState.ActiveIndex)
            DcList.EndUpdate()


            PyList.Items.RemoveAt(HyperbolaState.ActiveIndex)
            PyList.EndUpdate()


            T0List.Items.RemoveAt(HyperbolaState.ActiveIndex)
            T0List.EndUpdate()

            RadiusList.Items.RemoveAt(HyperbolaState.ActiveIndex)
            RadiusList.EndUpdate()

            ' LastIndex becomes the new highest index: five samples before deletion leave four,
            ' giving 3. An emptied list gives -1, so each ReDim below makes an empty array and its
            ' copy loop does not run.
            HyperbolaState.LastIndex = lstHyp_amount.Items.Count - 1

            ' Only the lists from HypTrace through PyList are copied back into arrays; T0List and
            ' RadiusList are trimmed above but not copied.
            ReDim HyperbolaState.HypTrace(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.HypTrace(i) = lstHypTrace.Items(i)
            Next i

            ReDim HyperbolaState.hepval_A(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.hepval_A(i) = lsthepval_A.Items(i)
            Next i

            ReDim HyperbolaState.hepval_B(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.hepval_B(i) = lsthepval_B.Items(i)
            Next i

            ReDim HyperbolaState.a_hep(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.a_hep(i) = lsta_hep.Items(i)
            Next i

            ReDim HyperbolaState.b_hep(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.b_hep(i) = BHepList.Items(i)
            Next i


            ReDim HyperbolaState.Speed(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.Speed(i) = lstSpeed.Items(i)
            Next i

            ReDim HyperbolaState.SpeedD(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.SpeedD(i) = DcList.Items(i)
            Next i

            ReDim HyperbolaState.P_y(HyperbolaState.LastIndex)
            For i = 0 To HyperbolaState.LastIndex
                HyperbolaState.P_y(i) = PyList.Items(i)
            Next i


            ' The waterfall picture is invalidated only after every array is rebuilt, so the
            ' repaint draws the shortened set.
            frm.picWattefall.Invalidate()

            frm.PutLabel()

            ' FillDataGrid rebuilds the grid, and the selection is then read again so ActiveIndex
            ' follows the row the rebuilt grid selects before toEditHyperbola uses it.
            FillDataGrid()

            HyperbolaState.ActiveIndex = DataGrid.SelectedRows(0).Cells(0).Value()

            toEditHyperbola()

            txtM.Focus()
        End If
error_Renamed:

    End Sub
    Private Sub DG_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

    End Sub
    ''' <summary>
    ''' Applies the DcList entry at ActiveIndex as the depth constant on the active MainForm, which
    ''' is refreshed from ActiveMdiChild first. Val turns text that does not start with a number
    ''' into 0.
    ''' </summary>
    Private Sub UpdateDconstFromList(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        On Error GoTo error_Renamed

        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = EncoderState.ActiveScanForm
            Dim dcValue As Single
            dcValue = Val(DcList.Items.Item(HyperbolaState.ActiveIndex))


            ' Order matters: Factor08 is set, the label shows it, Scale is read back from the
            ' label text, and only then are depth values, depth and rulers recalculated from the
            ' new constant.
            EncoderState.Factor08 = dcValue
            DonTDraw()
            frm.lblDconst.Text = EncoderState.Factor08
            HyperbolaState.Scale = frm.lblDconst.Text
            frm.CalculateDapthValue()
            frm.RecalculateDepth()
            frm.UpdateRulers()

            txtM.Focus()
        End If

' Reached after success and after an error alike, so focus returns to txtM in both cases.
error_Renamed:

        txtM.Focus()
    End Sub
    ''' <summary>
    ''' Pressing the angle control calls DonTDraw before its value changes.
    ''' </summary>
    Private Sub RedrawOnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles utAngle.MouseDown
        DonTDraw()
    End Sub
    ''' <summary>
    ''' Focus goes back to txtM when the angle control is released; the Boolean result is discarded.
    ''' </summary>
    Private Sub FocusTextOnMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles utAngle.MouseUp
        Dim res As Boolean

        res = txtM.Focus()
    End Sub
    ''' <summary>
    ''' Fires for user edits and also when CalculateAngleFromLine assigns utAngle.Value, so line
    ''' points are recomputed in mode 1 in both cases.
    ''' </summary>
    Private Sub RefreshOnValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles utAngle.ValueChanged
        HyperbolaState.CurrentMode = 1
        UpdateLinePoints()
    End Sub
    ''' <summary>
    ''' Handles Button4.Click and checks txtWidthL. Empty, non-numeric or negative input shows
    ''' StatusMessages.Value2; the last two also clear the box and refocus it. Zero passes the
    ''' checks.
    ''' </summary>
    Private Sub TxtWidthL_Validating(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        StatusMessages.StatusText = StringTable.DecodeString(&H3FD8I)
        StatusMessages.Show2()
        If txtWidthL.Text = "" Then
            MsgBox(StatusMessages.Value2)
        Else
            If IsNumeric(txtWidthL.Text) = False Then
                MsgBox(StatusMessages.Value2)
                txtWidthL.Text = ""
                txtWidthL.Focus()
            Else
                If Val(txtWidthL.Text) < 0 Then
                    MsgBox(StatusMessages.Value2)
                    txtWidthL.Text = ""
                    txtWidthL.Focus()
                Else
                    On Error GoTo ErrorMessage
                    HyperbolaState.CurrentMode = 1
                    If TypeOf EncoderState.ActiveScanForm Is MainForm Then

                        Dim frm As MainForm = EncoderState.ActiveScanForm
                        Dim xOff As Long

                        DonTDraw()
                        If frm.HorizontalScroll.Value < 0 Then
                            xOff = 0
                        Else
                            xOff = frm.HorizontalScroll.Value
                        End If
                        ' Converts the width from scans to picture pixels: 10 scans on an
                        ' 800-pixel picture showing 200 scans gives 10 * 800 / 200 = 40.
                        HyperbolaState.ZoomX1Label = txtWidthL.Text * frm.picWattefall.Width / frm.lblScansBscanGSkip.Text
                        UpdateLinePoints()
                        txtM.Focus()
                    End If
ErrorMessage:
                End If
            End If
        End If
    End Sub
    Private Sub LoadPanelEmpty(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Switches to mode 1 and asks the active MainForm to place a velocity line.
    ''' </summary>
    Private Sub ShowVelocityLine(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLSet.Click
        HyperbolaState.CurrentMode = 1
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            DonTDraw()
            Dim frm As MainForm = EncoderState.ActiveScanForm
            frm.SetVelocityLine()
            txtM.Focus()
        End If

    End Sub
    ''' <summary>
    ''' NextLineIndex -1 marks that no velocity line is selected after the hyperbola is finished.
    ''' </summary>
    Private Sub FinishHyperbola(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLDone.Click
        DoneHyperbola()
        HyperbolaState.CurrentMode = 1
        HyperbolaState.NextLineIndex = -1
        txtM.Focus()
    End Sub

    ''' <summary>
    ''' Deletes the velocity line whose index is in the selected LeftDataGrid row, using the same
    ''' remove-then-rebuild pattern as the sample deletion. An error jumps to the end label.
    ''' </summary>
    Private Sub DG1_RowSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UltraButton4.Click
        On Error GoTo error_Renamed

        HyperbolaState.CurrentMode = 1
        HyperbolaState.NextLineIndex = LeftDataGrid.SelectedRows(0).Cells(0).Value()

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = EncoderState.ActiveScanForm
            Dim i As Short
            DonTDraw()
            X1ListBox.Items.RemoveAt(HyperbolaState.NextLineIndex)
            X1ListBox.EndUpdate()

            lstX2.Items.RemoveAt(HyperbolaState.NextLineIndex)
            lstX2.EndUpdate()

            lstY1.Items.RemoveAt(HyperbolaState.NextLineIndex)
            lstY1.EndUpdate()

            lstY2.Items.RemoveAt(HyperbolaState.NextLineIndex)
            lstY2.EndUpdate()

            lstSpeedL.Items.RemoveAt(HyperbolaState.NextLineIndex)
            lstSpeedL.EndUpdate()
            DcLimitList.Items.RemoveAt(HyperbolaState.NextLineIndex)
            DcLimitList.EndUpdate()


            ' LineIndex is the new highest line index, and -1 when no lines remain.
            HyperbolaState.LineIndex = X1ListBox.Items.Count - 1

            ReDim HyperbolaState.pline_x1(HyperbolaState.LineIndex)
            ReDim HyperbolaState.pline_x2(HyperbolaState.LineIndex)
            ReDim HyperbolaState.pline_y1(HyperbolaState.LineIndex)
            ReDim HyperbolaState.pline_y2(HyperbolaState.LineIndex)
            ' The four endpoint arrays share one loop because they always have the same length.
            For i = 0 To HyperbolaState.LineIndex
                HyperbolaState.pline_x1(i) = X1ListBox.Items(i)
                HyperbolaState.pline_y1(i) = lstY1.Items(i)
                HyperbolaState.pline_x2(i) = lstX2.Items(i)
                HyperbolaState.pline_y2(i) = lstY2.Items(i)
            Next i

            ReDim HyperbolaState.Speed_line(HyperbolaState.LineIndex)
            For i = 0 To HyperbolaState.LineIndex
                HyperbolaState.Speed_line(i) = lstSpeedL.Items(i)
            Next i

            ReDim HyperbolaState.SpeedD_line(HyperbolaState.LineIndex)
            For i = 0 To HyperbolaState.LineIndex
                HyperbolaState.SpeedD_line(i) = DcLimitList.Items(i)
            Next i

            frm.picWattefall.Invalidate()

            frm.PutLabel_Line()

            ' Refreshes the line grid so its row indices match the shortened lists.
            InvalidateDataGridLine()

            txtM.Focus()
        End If

error_Renamed:
    End Sub
    Private Sub DG1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LeftDataGrid.CellContentClick

    End Sub
    ''' <summary>
    ''' Clicking a velocity-line row converts its stored endpoints to picture pixels, then derives
    ''' the line's on-screen length and its angle from horizontal, and shows that angle in utAngle.
    ''' </summary>
    Private Sub CalculateAngleFromLine(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftDataGrid.Click
        On Error GoTo error_Renamed

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = EncoderState.ActiveScanForm

            Dim x1 As Single
            Dim x2 As Single
            Dim y1 As Single
            Dim y2 As Single
            Dim y_start As Single
            Dim y_end As Single
            Dim x_off As Long

            HyperbolaState.NextLineIndex = LeftDataGrid.SelectedRows(0).Cells(0).Value()

            x_off = frm.HorizontalScroll.Value
            ' A negative scroll offset is replaced with 1 here, while the width handler uses 0.
            If x_off < 0 Then x_off = 1

            y_start = frm.lblStart.Text
            y_end = frm.lblEnd.Text

            ' x = (trace − offset) × picture width ÷ scans shown; for example trace 150, offset
            ' 50, width 800 and 400 scans give 100 × 2 = 200 pixels.
            x1 = (HyperbolaState.pline_x1(HyperbolaState.NextLineIndex) - x_off) * frm.picWattefall.Width / frm.lblScansBscan.Text
            x2 = (HyperbolaState.pline_x2(HyperbolaState.NextLineIndex) - x_off) * frm.picWattefall.Width / frm.lblScansBscan.Text
            ' Vertical pixels scale by height ÷ (end − start). y1 and y2 take the opposite stored
            ' endpoints, which leaves the length and cosine unchanged because both use squared or
            ' absolute differences.
            y2 = HyperbolaState.pline_y1(HyperbolaState.NextLineIndex) * frm.picWattefall.Height / (y_end - y_start)
            y1 = HyperbolaState.pline_y2(HyperbolaState.NextLineIndex) * frm.picWattefall.Height / (y_end - y_start)

            ' Euclidean length in pixels, stored in ZoomX1Label: dx 300 and dy 400 give 500.
            HyperbolaState.ZoomX1Label = ((x2 - x1) ^ 2 + (y1 - y2) ^ 2) ^ 0.5

            Dim ang As Double
            ' |dx| / length is the cosine of the angle from horizontal. Both branches give the
            ' same value, and when y1 equals y2 it is 1.
            If y1 = y2 Then ang = 1
            If y1 > y2 Then ang = Math.Abs(x1 - x2) / HyperbolaState.ZoomX1Label
            If y1 < y2 Then ang = Math.Abs(x2 - x1) / HyperbolaState.ZoomX1Label

            ' The ratio is non-negative, so Acos gives 0 to 90 degrees after multiplying by 180/π.
            ' With dx 300 and length 500 the ratio is 0.6, about 53.13 degrees. A horizontal or
            ' zero-length line takes the y1 = y2 branch and gives 0 with no division.
            HyperbolaState.Angle = Math.Acos(ang) * 57.29577951308232#
            ' SettingAngle stays True while utAngle is assigned and the form selects the line's
            ' labels, then is cleared.
            HyperbolaState.SettingAngle = True
            utAngle.Value = HyperbolaState.Angle

            frm.SelectLabelsLine()
            EndsAreSelected = True

            HyperbolaState.SettingAngle = False
            txtM.Focus()
        End If
error_Renamed:
    End Sub
    ''' <summary>
    ''' Calls DonTDraw on mouse release; no Handles clause attaches it here.
    ''' </summary>
    Private Sub RedrawOnMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        DonTDraw()
    End Sub
    ''' <summary>
    ''' Returns focus to txtM; the result is discarded.
    ''' </summary>
    Private Sub FocusOnMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim res As Boolean

        res = txtM.Focus()
    End Sub
End Class
End Namespace
