' Computes wave speed and dielectric values for fitted hyperbolas and for line picks, writes them
' into list boxes, mirrors the lists into arrays on HyperbolaState and in the form, and shows them
' on the active MainForm and in the data grid. FillCoff_array stores a fit at ActiveIndex and
' rebuilds every array through HyperbolaState.LastIndex. FillCoff_utbA overwrites only the
' ActiveIndex slot, so it needs arrays and a T0List entry already set up by FillCoff_array.
' RecalculateLine does the same for line NextLineIndex. UppdateDataGrid copies the ActiveIndex
' list entries into grid cells.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Two picked points give two speeds, scaled by lblRange over (lblEnd - lblStart) and halved,
    ''' and their horizontal gap in lblScMet units is r_dyn. Te = (TY - NN) / r_dyn^2 is clamped to
    ''' 1..81, and speed = Wavelength / sqrt(Te) * 1e-9. For example, TY - NN = 400 and r_dyn = 2
    ''' give Te = 100, clamped to 81.
    ''' </summary>
    Sub RecalculateLine()

        ActiveChild = ActiveMdiChild()
        ' From here any runtime error, such as a label that does not convert to a number, skips
        ' the failing statement and execution continues with stale values.
        On Error Resume Next
        If TypeOf (ActiveChild) Is MainForm Then
            ' The local ActiveChild hides the one assigned above, so the labels are read from the
            ' form held in EncoderState.ActiveChild.
            Dim ActiveChild As MainForm = CType(EncoderState.ActiveChild, MainForm)
            Y1 = HyperbolaState.pline_y1(NextLineIndex)
            Y2 = HyperbolaState.pline_y2(NextLineIndex)
            Dim d_range, d_speedZ, d_speedY As Single
            ' Label texts convert implicitly to numbers, and equal lblEnd and lblStart divide by
            ' zero.
            d_speedZ = Y1 * ActiveChild.lblRange.Text / (ActiveChild.lblEnd.Text - ActiveChild.lblStart.Text)
            d_speedY = Y2 * ActiveChild.lblRange.Text / (ActiveChild.lblEnd.Text - ActiveChild.lblStart.Text)
            ' The larger speed always goes to v_hepZ. When the two speeds are equal, neither
            ' branch runs and both keep their previous values.
            If (d_speedZ > d_speedY) Then
                v_hepZ = d_speedZ / 2 'divide with 2 to change from two wayes to eco wave travelling one way and one reflects.
                v_hepY = d_speedY / 2
            End If

            If (d_speedZ < d_speedY) Then
                v_hepZ = d_speedY / 2 'divide with 2 to change from two wayes to eco wave travelling one way and one reflects.
                v_hepY = d_speedZ / 2
            End If

            X1 = HyperbolaState.pline_x1(NextLineIndex)
            X2 = HyperbolaState.pline_x2(NextLineIndex)
            Dim temp_rdy As Single, tempR_rdyn As Double
            Dim DR As Single
            ' t2 cancels, so for nonzero t2 this is X1 divided by lblScMet.
            temp_rdy = X1 * (t2 / ActiveChild.lblScMet.Text) / t2
            tempR_rdyn = X2 * (t2 / ActiveChild.lblScMet.Text) / t2
            DR = Math.Abs(tempR_rdyn - temp_rdy)
            r_dyn = DR
            Dim NN As Double
            NN = ((v_hepY * 0.000000001 * Wavelength)) ^ 2
            Dim TY As Double, TX As Long
            TY = ((v_hepZ * 0.000000001 * Wavelength)) ^ 2
            TX = (Wavelength) ^ 2

            Dim Te As Single
            Te = (TY - NN) / (r_dyn ^ 2)
            ' The clamp keeps Te, and so the speed below, within a fixed range even when r_dyn is
            ' tiny.
            If Te > 81 Then
                Te = 81
            End If

            If Te < 1 Then
                Te = 1
            End If

            Dim speed As Single
            speed = Wavelength / Te ^ 0.5 * 0.000000001

            lstSpeedL.Items(NextLineIndex) = speed
            DcLimitList.Items(NextLineIndex) = Te
            ' ReDim without Preserve clears the arrays, so the loops refill each entry
            ' 0..LineIndex from the list boxes. Those lists must hold at least LineIndex + 1
            ' items.
            ReDim HyperbolaState.LineSpeeds(LineIndex)
            ReDim HyperbolaState.LineDc(LineIndex)
            For L As Short = 0 To LineIndex
                HyperbolaState.LineSpeeds(L) = CSng(lstSpeedL.Items(L))
            Next
            For K As Short = 0 To LineIndex
                HyperbolaState.LineDc(K) = CSng(DcLimitList.Items(K))
            Next
            ActiveChild.PutLabel_Line()
            updateBoundaryback()
        End If
    End Sub

    ''' <summary>
    ''' Refreshes one hyperbola at ActiveIndex in both the lists and the arrays without resizing
    ''' them. The method has no error handler, so a bad index or text conversion raises to the
    ''' caller.
    ''' </summary>
    Public Sub FillCoff_utbA()
        lsthepval_A.Items(ActiveIndex) = HepValueA

        lsthepval_B.Items(ActiveIndex) = HepValueB

        lsta_hep.Items(ActiveIndex) = AHep

        BHepList.Items(ActiveIndex) = BHep

        lstHypTrace.Items(ActiveIndex) = TraceValue

        PyList.Items(ActiveIndex) = PValue


        ' Each array value is read back from its list box, so the array holds the same converted
        ' value the list shows.
        HyperbolaState.HypTrace(ActiveIndex) = CLng(lstHypTrace.Items(ActiveIndex))

        hepval_A(ActiveIndex) = CSng(lsthepval_A.Items(ActiveIndex))

        hepval_B(ActiveIndex) = CSng(lsthepval_B.Items(ActiveIndex))

        a_hep(ActiveIndex) = CSng(lsta_hep.Items(ActiveIndex))

        b_hep(ActiveIndex) = CSng(BHepList.Items(ActiveIndex))

        P_y(ActiveIndex) = CSng(PyList.Items(ActiveIndex))

        Dim r As Single

        ' txtR must parse as a number, or CSng raises an error.
        r = CSng(txtR.Text)

        RadiusList.Items(ActiveIndex) = r


        ' T0List is not written here, so this reads the PixelY stored by an earlier FillCoff_array.
        T0_hep(ActiveIndex) = CSng(T0List.Items(ActiveIndex))

        Dim Temp As Single

        Dim speed As Single

        Dim DC As Single

        ' Temp is stored as the dielectric constant and DC as the speed. For example, Wavelength *
        ' PixelY = 10 and HepValueA - r = 1 give Temp = 25 and DC = Wavelength / 5 * 1e-9. HepValueA
        ' equal to r divides by zero.
        Temp = (Wavelength * HyperbolaState.PixelY / (2 * (HepValueA - r))) ^ 2    'trace division
        DC = ((Wavelength / Temp ^ 0.5) * 0.000000001) 'enhets konversion
        lstSpeed.Items(ActiveIndex) = DC
        DcList.Items(ActiveIndex) = Temp


        HyperbolaState.HypSpeeds(ActiveIndex) = CSng(lstSpeed.Items(ActiveIndex))
        HyperbolaState.HypDc(ActiveIndex) = CSng(DcList.Items(ActiveIndex))
    End Sub


    Public Sub FillCoff_array()
        ActiveChild = ActiveMdiChild()
        ' Any error jumps to the label, which just returns, leaving lists and arrays partly
        ' updated.
        On Error GoTo FillCoff_arrayErr
        If TypeOf (ActiveChild) Is MainForm Then

            Dim ActiveChild As MainForm = CType(EncoderState.ActiveChild, MainForm)
            lsthyp_samplNr.Items(ActiveIndex) = SampleNumber
            lsthepval_A.Items(ActiveIndex) = HepValueA
            lsthepval_B.Items(ActiveIndex) = HepValueB
            lsta_hep.Items(ActiveIndex) = AHep
            BHepList.Items(ActiveIndex) = BHep
            lstHypTrace.Items(ActiveIndex) = TraceValue
            PyList.Items(ActiveIndex) = PValue

            ' Each array is recreated at size LastIndex + 1 and filled from its list, so every
            ' list needs that many items.
            ReDim HyperbolaState.HypTrace(HyperbolaState.LastIndex)
            For P As Short = 0 To HyperbolaState.LastIndex
                HyperbolaState.HypTrace(P) = CLng(lstHypTrace.Items(P))
            Next
            ReDim hepval_A(HyperbolaState.LastIndex)
            For S As Short = 0 To HyperbolaState.LastIndex
                hepval_A(S) = CSng(lsthepval_A.Items(S))
            Next
            ReDim hepval_B(HyperbolaState.LastIndex)
            For T As Short = 0 To HyperbolaState.LastIndex
                hepval_B(T) = CSng(lsthepval_B.Items(T))
            Next
            ReDim a_hep(HyperbolaState.LastIndex)
            For Z As Short = 0 To HyperbolaState.LastIndex
                a_hep(Z) = CSng(lsta_hep.Items(Z))
            Next
            ReDim b_hep(HyperbolaState.LastIndex)
            For Z As Short = 0 To HyperbolaState.LastIndex
                b_hep(Z) = CSng(BHepList.Items(Z))
            Next
            ReDim P_y(HyperbolaState.LastIndex)
            For Z As Short = 0 To HyperbolaState.LastIndex
                P_y(Z) = CSng(PyList.Items(Z))
            Next

            Dim r As Single

            r = CSng(txtR.Text)

            RadiusList.Items(ActiveIndex) = r
            UpdateChartScale()

            ' PixelY is kept as this entry's T0, which FillCoff_utbA and UppdateDataGrid read back
            ' later.
            T0List.Items(ActiveIndex) = HyperbolaState.PixelY
            ReDim T0_hep(HyperbolaState.LastIndex)
            For Z As Short = 0 To HyperbolaState.LastIndex
                T0_hep(Z) = CSng(T0List.Items(Z))
            Next
            Dim Temp As Single

            Dim speed As Single

            Dim DC As Single

            ' Same formula as in FillCoff_utbA: Temp is the dielectric value and DC the speed.
            Temp = (Wavelength * HyperbolaState.PixelY / (2 * (HepValueA - r))) ^ 2    'trace division
            DC = ((Wavelength / Temp ^ 0.5) * 0.000000001) 'enhets konversion
            lstSpeed.Items(ActiveIndex) = DC
            DcList.Items(ActiveIndex) = Temp


            ReDim HyperbolaState.HypSpeeds(HyperbolaState.LastIndex)
            ReDim HyperbolaState.HypDc(HyperbolaState.LastIndex)
            For Z As Short = 0 To HyperbolaState.LastIndex
                HyperbolaState.HypSpeeds(Z) = CSng(lstSpeed.Items(Z))
            Next
            For a As Short = 0 To HyperbolaState.LastIndex
                HyperbolaState.HypDc(a) = CSng(DcList.Items(a))
            Next
            ActiveChild.PutLabel()
        End If
        Return
FillCoff_arrayErr:
        Return
    End Sub


    ''' <summary>
    ''' Val turns non-numeric list text into 0, and Resume Next lets the remaining cells still be
    ''' written after a failing step.
    ''' </summary>
    Sub UppdateDataGrid()
        On Error Resume Next
        Dim Slope_X, Slope_Y As Single
        Slope_X = CSng(Val(DcList.Items(ActiveIndex)))
        Slope_Y = CSng(Val(lstSpeed.Items(ActiveIndex)))

        Dim R As Single
        R = RadiusList.Items(ActiveIndex)
        Dim temp_cit As Single
        ' T0 is scaled by 1e9 before it is used as a time.
        temp_cit = CSng(Val(T0List.Items(ActiveIndex)) * 1000000000)

        Dim ddX, ddY, r_dyn, V_x, V_y, CX, CY As Single

        ' Going through Format and back to Single rounds each value to the precision of the format
        ' strings from StringTable.
        ddX = CSng(Format(Slope_X, StringTable.DecodeString(18673)))

        ' In Mode 2 the factor 3.2808399 converts metres to feet.
        If Globals.Mode = 2 Then Slope_Y = CSng(Slope_Y * 3.2808399)  'Converting to ft/ns

        ddY = CSng(Format(Slope_Y, StringTable.DecodeString(54205)))
        r_dyn = CSng(Format(temp_cit, StringTable.DecodeString(18673)))
        ' For example, Slope_X = 9 gives V_x = 0.3 / 6 = 0.05. Slope_X = 0 gives a Single infinity
        ' rather than an error.
        V_x = CSng(0.3 / (2.0 * (Math.Pow(Slope_X, 0.5))))
        V_y = temp_cit * V_x

        CX = V_y
        If Globals.Mode = 2 Then CX = CSng(V_y * 3.2808399)   'Converting to ft/ns
        CY = CSng(Format(CX, StringTable.DecodeString(18673)))

        ' The grid row must already exist at ActiveIndex. DcColumn and the other column fields
        ' choose the cells.
        DataGrid.Rows(ActiveIndex).Cells(DcColumn).Value = ddX
        DataGrid.Rows(ActiveIndex).Cells(SpeedColumn).Value = ddY
        DataGrid.Rows(ActiveIndex).Cells(VelocityColumn).Value = CY
        DataGrid.Rows(ActiveIndex).Cells(FlowColumn).Value = r_dyn
        DataGrid.Rows(ActiveIndex).Cells(RadiusColumn).Value = R

        Exit Sub
    End Sub


End Class
End Namespace
