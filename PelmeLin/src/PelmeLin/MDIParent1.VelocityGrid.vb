' Builds the hyperbola velocity tables and keeps the hyperbola fit values in step with the active
' scan window. CalculateHyperbola and ResizeHyp both go through UpdateChartScale, which turns the
' stored sample position into a time (PixelY) from the active MainForm's labels and waterfall
' size. They also go through ComputeGridParameters, which turns the fit values into pixel offsets
' AHep and BHep. Results pass through the shared HyperbolaState and EncoderState and through
' parallel list boxes indexed by hyperbola number, which FillDataGrid and InvalidateDataGridLine
' read back to fill the two grids.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the grid with one row per entry 0 to LastIndex, read from DcList, lstSpeed, T0List
    ''' and RadiusList at the same index. With On Error Resume Next a failing read or conversion
    ''' only skips that statement, so a row can be added with values left from the previous entry.
    ''' </summary>
    Private Sub FillDataGrid()
        On Error Resume Next
        DataGrid.Rows.Clear()
        Dim T As Short

        Dim dcole, tnsecs, ralstn, SpeedL, SpeedLh, vmetersS, vfeetS, vmetersh, vmeters, tnecsText As Single
        Dim RadiusText As String

        For T = 0 To HyperbolaState.LastIndex
            dcole = Val(DcList.Items(T))
            SpeedL = Val(lstSpeed.Items(T))
            ' T0List values are multiplied by 1E+09, so 2E-08 becomes 20.
            tnsecs = Val(T0List.Items(T)) * 1000000000.0#
            vmetersS = Format(dcole, StringTable.DecodeString(18673))
            ' Example: dcole 9 gives 0.3 / 6 = 0.05; with tnsecs 20 the next line gives SpeedLh =
            ' 1.0.
            ralstn = 0.3 / (2 * dcole ^ 0.5)
            SpeedLh = tnsecs * ralstn
            ' For unit codes 2 and 3 both lengths are multiplied by the metre-to-feet factor;
            ' dcole and tnsecs are left unscaled.
            If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                SpeedL = SpeedL * 3.2808399
                SpeedLh = SpeedLh * 3.2808399
            Else
            End If
            ' Format returns text that is converted back to Single here, so the value placed in
            ' the row is the formatted one.
            vfeetS = Format(SpeedL, StringTable.DecodeString(54205))
            tnecsText = Format(tnsecs, StringTable.DecodeString(18673))
            vmetersh = SpeedLh
            vmeters = Format(vmetersh, StringTable.DecodeString(18673))
            RadiusText = RadiusList.Items(T)
            ' Cell order is index, dcole, speed, SpeedLh, tnsecs, radius; the DisplayIndex lines
            ' below keep the columns shown in that same order.
            Dim row As String() = New String() {T, vmetersS, vfeetS, vmeters, tnecsText, RadiusText}
            With DataGrid.Rows
                .Add(row)
            End With
            With DataGrid
                .Columns(0).DisplayIndex = 0
                .Columns(1).DisplayIndex = 1
                .Columns(2).DisplayIndex = 2
                .Columns(3).DisplayIndex = 3
                .Columns(4).DisplayIndex = 4
                .Columns(5).DisplayIndex = 5

            End With

            DataGrid.Refresh()

        Next

        ' After the loop the grid scrolls to and selects the row at ActiveIndex, which the
        ' selection handlers keep at 0 or above.
        DataGrid.FirstDisplayedScrollingRowIndex = HyperbolaState.ActiveIndex
        DataGrid.Rows(HyperbolaState.ActiveIndex).Selected = True

    End Sub
    ''' <summary>
    ''' Same pattern as FillDataGrid, for LeftDataGrid over entries 0 to LineIndex from DcLimitList
    ''' and lstSpeedL; only the speed is unit-converted. With no error handler, a bad list entry
    ''' raises to the caller.
    ''' </summary>
    Public Sub InvalidateDataGridLine()

        LeftDataGrid.Rows.Clear()

        Dim T As Short
        Dim step_r, SpeedL, vmetersS, SpeedLhf As Single

        For T = 0 To HyperbolaState.LineIndex
            step_r = Val(DcLimitList.Items(T))
            SpeedL = Val(lstSpeedL.Items(T))
            vmetersS = Format(step_r, StringTable.DecodeString(18673))
            If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                SpeedL = SpeedL * 3.2808399
            Else
            End If
            SpeedLhf = Format(SpeedL, StringTable.DecodeString(54205))
            Dim row As String() = New String() {T, vmetersS, SpeedLhf}
            With LeftDataGrid.Rows
                .Add(row)
            End With
            With LeftDataGrid
                .Columns(0).DisplayIndex = 0
                .Columns(1).DisplayIndex = 1
                .Columns(2).DisplayIndex = 2
            End With
            LeftDataGrid.Refresh()
        Next
    End Sub
    Private Sub UpdateChartScale()
        ' Stores the current MDI child in EncoderState.ActiveScanForm, which ComputeGridParameters
        ' and ResizeHyp then test; the scale is updated only when that child is a MainForm.
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim Start As Single
            Dim en As Single
            Dim y As Single

            Dim currGPRForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

            Start = currGPRForm.lblStart.Text
            en = currGPRForm.lblEnd.Text

            y = HyperbolaState.PValue
            ' PValue is a sample of the view (lblStart to lblEnd); MeterNs is the time window shown
            ' (ns) over those samples, times the waterfall height, so PixelY is its time in seconds.
            HyperbolaState.MeterNs = (currGPRForm.lblRange_end.Text - currGPRForm.lblRange_start.Text) * currGPRForm.picWattefall.Height / (en - Start)
            ' Example: range labels 0 and 100, waterfall height 500, lblStart 0 and lblEnd 250
            ' give MeterNs 200; PValue 50 then gives PixelY = 50 * 2E-07 / 500 = 2E-08.
            HyperbolaState.PixelY = y * (HyperbolaState.MeterNs * 1E-09) / currGPRForm.picWattefall.Height
        End If

    End Sub
    ''' <summary>
    ''' Turns the current fit into waterfall pixel positions. On any error it jumps to the end, so
    ''' values set before the failing step stay as written.
    ''' </summary>
    Private Sub ComputeGridParameters()
        On Error GoTo err_Renamed
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim currGPRForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

            HyperbolaState.TotalDepth = CInt(currGPRForm.lblEnd.Text - currGPRForm.lblStart.Text)

            ' Example: SampleNumber 100, height 500 and TotalDepth 250 give BHep 200.
            HyperbolaState.BHep = HyperbolaState.SampleNumber * currGPRForm.picWattefall.Height / HyperbolaState.TotalDepth
            Dim hyp_step As Single
            Dim samplnr As Integer = Val(currGPRForm.lblScansBscanGSkip.Text)
            ' The metres shown, fraction kept: 500 traces at 40 a metre give 12.5.
            hyp_step = samplnr / HyperbolaState.dScale
            ' Example: HepValueA 2, width 602 and hyp_step 12.5 give 2 * 600 / 12.5 = 96.
            HyperbolaState.AHep = HyperbolaState.HepValueA * (currGPRForm.picWattefall.Width - 2) / hyp_step
        End If
err_Renamed:
    End Sub
    ''' <summary>
    ''' UpdateChartScale must run first because both fit values use PixelY, and
    ''' ComputeGridParameters last because AHep is derived from the new HepValueA. A non-numeric
    ''' txtR raises from CType, as there is no handler here.
    ''' </summary>
    Public Sub CalculateHyperbola()

        Dim R As Single = CType(txtR.Text, Single)

        Call UpdateChartScale()

        ' Example: R 1, PixelY 2E-08, Wavelength 3E+08 and Scale 9 give HepValueA = 1 + 6 / 6 = 2
        ' and HepValueB = 2E-08 + 6 / 3E+08 = 4E-08.
        HyperbolaState.HepValueA = R + HyperbolaState.PixelY * (HyperbolaState.Wavelength / (2 * HyperbolaState.Scale ^ 0.5))
        HyperbolaState.HepValueB = HyperbolaState.PixelY + 2 * R * HyperbolaState.Scale ^ 0.5 / HyperbolaState.Wavelength

        Call ComputeGridParameters()

    End Sub
    Private Sub OnHypAmountSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        ' SelectedIndex is -1 when nothing is selected; clamping to 0 keeps ActiveIndex usable as
        ' a row index in FillDataGrid.
        HyperbolaState.ActiveIndex = lstHyp_amount.SelectedIndex
        If HyperbolaState.ActiveIndex < 0 Then HyperbolaState.ActiveIndex = 0
    End Sub

    Private Sub OnHypAmountIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        On Error Resume Next
        HyperbolaState.ActiveIndex = lstHyp_amount.SelectedIndex
        If HyperbolaState.ActiveIndex < 0 Then HyperbolaState.ActiveIndex = 0
    End Sub

    ''' <summary>
    ''' Recomputes every stored hyperbola: each pass loads that entry's saved values into
    ''' HyperbolaState, recomputes its pixel offsets and time, and writes the derived dcol and speed
    ''' back at that index. Any error jumps to the end, skipping the redraw.
    ''' </summary>
    Public Sub ResizeHyp()
        On Error GoTo err_Renamed
        Dim cnt As Integer
        Dim i As Integer
        Dim dcol As Single
        Dim R As Single = CType(txtR.Text, Single)

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim MainForm As MainForm
            Dim nsS As Single

            MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            For cnt = 0 To HyperbolaState.LastIndex

                HyperbolaState.HepValueA = CType(lsthepval_A.Items.Item(cnt), Single)
                HyperbolaState.HepValueB = CType(lsthepval_B.Items.Item(cnt), Single)
                HyperbolaState.ActiveIndex = cnt

                HyperbolaState.TraceValue = CType(lstHypTrace.Items.Item(HyperbolaState.ActiveIndex), Single)
                HyperbolaState.PValue = CType(PyList.Items.Item(HyperbolaState.ActiveIndex), Single)
                HyperbolaState.SampleNumber = CType(lsthyp_samplNr.Items.Item(HyperbolaState.ActiveIndex), Integer)

                ' This can run before UpdateChartScale because it needs only the loaded HepValueA
                ' and SampleNumber, not PixelY.
                Call ComputeGridParameters()
                lsta_hep.Items.Item(cnt) = HyperbolaState.AHep
                BHepList.Items.Item(cnt) = HyperbolaState.BHep
                Call UpdateChartScale()

                ' Solves CalculateHyperbola's HepValueA formula back for Scale: HepValueA 2, R 1,
                ' PixelY 2E-08 and Wavelength 3E+08 give (6 / 2) ^ 2 = 9.
                dcol = ((HyperbolaState.Wavelength * HyperbolaState.PixelY / (2 * (HyperbolaState.HepValueA - R))) ^ 2)
                ' With those numbers nsS = 3E+08 / 3 * 1E-09 = 0.1.
                nsS = HyperbolaState.Wavelength / dcol ^ 0.5 * 1E-09
                lstSpeed.Items(HyperbolaState.ActiveIndex) = nsS  'Point average velocity
                DcList.Items(HyperbolaState.ActiveIndex) = dcol
                ' Both arrays are resized and refilled from the whole lists on each pass, so after
                ' the last pass they match lstSpeed and DcList entry for entry.
                ReDim HyperbolaState.SpeedValues(HyperbolaState.LastIndex)
                ReDim HyperbolaState.DcValues(HyperbolaState.LastIndex)
                For i = 0 To HyperbolaState.LastIndex
                    HyperbolaState.SpeedValues(i) = CType(lstSpeed.Items(i), Single)
                Next
                For i = 0 To HyperbolaState.LastIndex
                    HyperbolaState.DcValues(i) = CType(DcList.Items(i), Single)
                Next
            Next
            ' TransX and TransZ receive every entry's AHep and BHep before the waterfall is
            ' invalidated and redrawn.
            ReDim HyperbolaState.TransX(HyperbolaState.LastIndex)
            For cnt = 0 To HyperbolaState.LastIndex
                HyperbolaState.TransX(cnt) = CType(lsta_hep.Items.Item(cnt), Single)
                HyperbolaState.TransZ(cnt) = CType(BHepList.Items.Item(cnt), Single)
            Next

            MainForm.picWattefall.Invalidate()
            MainForm.PutLabel()
        End If
err_Renamed:
    End Sub
   
    Private Sub OnDataGridCellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub


    ''' <summary>
    ''' Runs ValidateMarkerState when tstNorma is clicked.
    ''' </summary>
    Private Sub OnHypAmountRefreshed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tstNorma.Click
        ValidateMarkerState()
    End Sub
End Class
End Namespace
