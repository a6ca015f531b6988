' Runs a velocity-analysis mode on the active MainForm child and records the straight-line picks
' made in it. CallVelocityAnalysis works as a toggle: in hyperbola mode with no velocity picked it
' tears the mode down. Otherwise it clears all hyperbola and line state, loads the dock layout
' from a file under the install folder, fills the unit labels and speed controls, and sets
' bInHyperbolaMode. Each FillLineCoff call appends one line pick. It depends on
' CallVelocityAnalysis having reset LineIndex to -1 and emptied the list boxes, so that list items
' and HyperbolaState array elements stay index-aligned.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.ControlChars
Imports System.IO
Imports System.Math
Imports Infragistics.Win.UltraWinEditors
Imports VB = Microsoft.VisualBasic
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports QlmLicenseLib
Imports MathLibX.NumericalMethods.DifferentialEquations
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enters or leaves the velocity mode depending on HyperbolaState and the labels of the active
    ''' MainForm. Every early Exit Sub skips the PinAll call at the end.
    ''' </summary>
    Public Sub CallVelocityAnalysis()

        Dim fs As FileStream = Nothing
        Dim DockingFile As String
        ' Setup stops at the File.Exists check below when this layout file is missing, leaving the
        ' pane hidden.
        DockingFile = EncoderState.InstallFolder & StringTable.DecodeString(47451)

        ' Only a MainForm child is handled. For any other child the whole block is skipped, but
        ' PinAll at the end still runs.
        EncoderState.ActiveScanForm = ActiveMdiChild
        _selectedGroupText = Nothing

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim MyActiveForm As MainForm
            MyActiveForm = CType(EncoderState.ActiveScanForm, MainForm)

            MyActiveForm.GetGlobalSettings()

            MyActiveForm.lblDistCalc.Text = String.Empty

            If HyperbolaState.bInHyperbolaMode Then
                ' Setup stores this marker in HypLabel, so a second call made before any velocity
                ' is picked leaves the mode instead of re-entering it.
                If MyActiveForm.HypLabel.Text = "NO VELOCITY PICKED" Then

                    ToolB.Visible = False
                    MyActiveForm.DeleteLabels()
                    MyActiveForm.HypLabel.Text = String.Empty
                    HyperbolaState.bInHyperbolaMode = False

                    HyperbolaState.LastIndex = 0
                    HyperbolaState.LineIndex = -1

                    MyActiveForm.picWattefall.Refresh()
                    X1ListBox.Items.Clear()
                    lstX2.Items.Clear()
                    lstY1.Items.Clear()
                    lstY2.Items.Clear()

                    ' The picks are reset to one-element arrays rather than empty ones, and
                    ' LineIndex is set to -1 so the next FillLineCoff call writes slot 0.
                    HyperbolaState.pline_x1 = New Single(0) {}
                    HyperbolaState.pline_x2 = New Single(0) {}
                    HyperbolaState.pline_y1 = New Single(0) {}
                    HyperbolaState.pline_y2 = New Single(0) {}

                    LeftDataGrid.Rows.Clear()
                    DataGrid.Rows.Clear()

                    Dim i As Short

                    For i = 0 To Velocity.Groups.Count - 1
                        Velocity.Groups(i).Expanded = False
                    Next i

                    ' Label1 holds the lblTempF text copied on entry, and in mode 2 it is written
                    ' back before the redraw.
                    If HyperbolaState.CurrentMode = 2 Then
                        MyActiveForm.lblTempF.Text = Label1.Text
                        MyActiveForm.REDRAW_B()


                    End If
                    Call NoLayersNoHypView()

                    My.Forms.RulersSettings.cmbUnits.Enabled = True
                    My.Forms.RulersSettings.cmbMetrik.Enabled = True

                    Exit Sub
                ElseIf MyActiveForm.HypLabel.Text = String.Empty Then
                    StatusMessages.StatusText = My.Resources.IDS_STRING54121
                    StatusMessages.Show2()

                    Dim NoLayers As String = StatusMessages.Value2
                    StatusMessages.StatusText = My.Resources.IDS_STRING54136
                    StatusMessages.Show2()

                    Dim SelectCommonDepth As String = StatusMessages.Value2
                    StatusMessages.StatusText = My.Resources.IDS_STRING54151
                    StatusMessages.Show2()

                    Dim NoVelocityPicked As String = StatusMessages.Value2

                    Dim result = MsgBox(NoLayers + vbNewLine + SelectCommonDepth + vbNewLine + NoVelocityPicked, MsgBoxStyle.Information)
                    Exit Sub
                End If
            End If

            ' Any other HypLabel text, or not being in hyperbola mode at all, falls through to the
            ' full setup below.
            If Not File.Exists(DockingFile) Then Exit Sub

            HyperbolaState.LastIndex = 0

            DataGrid.Rows.Clear()

            ' All hyperbola and line arrays, together with the list boxes that feed them, are
            ' cleared together so FillLineCoff and the grids start from index 0.
            HyperbolaState.HypSampleNumbers = New Long(0) {}
            HyperbolaState.HypValuesA = New Single(0) {}
            HyperbolaState.HypValuesB = New Single(0) {}
            HyperbolaState.HypA = New Single(0) {}
            HyperbolaState.HypB = New Single(0) {}

            HyperbolaState.HypTraces = New Single(0) {}
            HyperbolaState.HypSpeeds = New Single(0) {}
            HyperbolaState.HypDc = New Single(0) {}
            HyperbolaState.LineSpeeds = New Single(0) {}
            HyperbolaState.LineDc = New Single(0) {}
            HyperbolaState.HypPy = New Single(0) {}

            lsthyp_samplNr.Items.Clear()
            lsthepval_A.Items.Clear()
            lsthepval_B.Items.Clear()
            lsta_hep.Items.Clear()
            BHepList.Items.Clear()
            lstHypTrace.Items.Clear()
            lstSpeed.Items.Clear()

            DcList.Items.Clear()
            lstSpeedL.Items.Clear()
            DcLimitList.Items.Clear()

            PyList.Items.Clear()
            T0List.Items.Clear()
            RadiusList.Items.Clear()


            X1ListBox.Items.Clear()
            lstX2.Items.Clear()
            lstY1.Items.Clear()
            lstY2.Items.Clear()

            HyperbolaState.pline_x1 = New Single(0) {}
            HyperbolaState.pline_x2 = New Single(0) {}
            HyperbolaState.pline_y1 = New Single(0) {}
            HyperbolaState.pline_y2 = New Single(0) {}

            HyperbolaState.LineIndex = -1

            ' Setup is refused when lblWigg carries the marker text; all state has already been
            ' cleared at this point.
            If MyActiveForm.lblWigg.Text = "NO VELOCITY PICKED" Then
                StatusMessages.StatusText = My.Resources.IDS_STRING54166
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                Dim result = MsgBox(StatusMessages.SelectedFolderDescription)
                Exit Sub
            End If

            UpdateRangeLabels()

            Try
                fs = New FileStream(DockingFile, FileMode.Open, FileAccess.Read)
                ToolB.LoadFromXML(fs)


                'Set pane text
                StatusMessages.StatusText = My.Resources.IDS_STRING43145
                StatusMessages.Show2()

                'Dock manager pane name

                ToolB.ControlPanes(Velocity).Text = StatusMessages.Value2

                ' With the grid hidden, the first pane of dock area 1 is closed after the layout
                ' load.
                If Not TextSettings.ShowGrid Then
                    Dim pane As New DockableControlPane
                    pane = CType(ToolB.DockAreas(1).Panes(0), DockableControlPane)
                    pane.Closed = True
                End If

                DonTDraw()


                EncoderState.Short52 = 0
                _isDrawReady = False

                ' The label text must be numeric. A failed conversion throws out of the Try, which
                ' has no Catch, after Finally closes the stream.
                EncoderState.LengthUnitCode = CType(MyActiveForm.lblUn_dp.Text, Short)

                ' Codes 0 and 1 take one label suffix and codes 2 and 3 take the other. Any other
                ' code leaves the three labels as they were.
                If EncoderState.LengthUnitCode = 0 Or EncoderState.LengthUnitCode = 1 Then
                    StatusMessages.StatusText = UltraLabel3.Tag
                    StatusMessages.Show2()


                    UltraLabel3.Text = StatusMessages.Value2 & My.Resources.IDS_STRING54181

                    StatusMessages.StatusText = UltraLabel9.Tag
                    StatusMessages.Show2()

                    UltraLabel9.Text = StatusMessages.Value2

                    StatusMessages.StatusText = UltraLabel10.Tag
                    StatusMessages.Show2()

                    UltraLabel10.Text = StatusMessages.Value2

                End If
                If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                    StatusMessages.StatusText = UltraLabel3.Tag
                    StatusMessages.Show2()
                    UltraLabel3.Text = StatusMessages.Value2 & My.Resources.IDS_STRING54190

                    StatusMessages.StatusText = UltraLabel9.Tag
                    StatusMessages.Show2()
                    UltraLabel9.Text = StatusMessages.Value2

                    StatusMessages.StatusText = UltraLabel10.Tag
                    StatusMessages.Show2()
                    UltraLabel10.Text = StatusMessages.Value2

                End If

                txtWidth.Text = CStr(HyperbolaState.WidthValue)


                AmplitudeTrackBar.Value = 1
                Label1.Text = MyActiveForm.lblTempF.Text


                HyperbolaState.iHyp = System.Drawing.Color.FromArgb(HyperbolaState.cRed, HyperbolaState.cGreen, HyperbolaState.cBlue)
                btnHColor.BackColor = HyperbolaState.iHyp
                btnLineColor.BackColor = HyperbolaState.iColor_Line

                ' With Option Strict Off, both label texts are converted to numbers before
                ' subtracting.
                HyperbolaState.nTraceLen = CInt(MyActiveForm.lblEnd.Text - MyActiveForm.lblStart.Text)
                HyperbolaState.dt_Range = MyActiveForm.lblRange_end.Text - MyActiveForm.lblRange_start.Text
                HyperbolaState.Scale = MyActiveForm.lblDconst.Text
                HyperbolaState.dScale = MyActiveForm.lblScMet.Text


                Dim speed As Double
                Dim dcdist As String

                ' Exponent binds first, so this is Wavelength divided by the square root of
                ' Factor08, then scaled by 1e-9. Example: Wavelength 3e8 and Factor08 9 give 1e8 *
                ' 1e-9 = 0.1.
                speed = HyperbolaState.Wavelength / EncoderState.Factor08 ^ 0.5 * 10 ^ -9
                If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                    ' For unit codes 2 and 3 the result is converted by the metre-to-foot factor,
                    ' e.g. 0.1 becomes about 0.328 and shows as "0.3".
                    speed = speed * 3.2808399 'ft/sek


                End If

                txtSpeed.Text = Format(speed, "#0.0")



                ' Without UsesDecimalComma, the trackbar moves only when the text holds a "."; with a comma
                ' decimal separator it keeps its old value.
                If Not EncoderState.UsesDecimalComma Then
                    dcdist = txtSpeed.Text
                    If dcdist.Contains(".") Then
                        Dim FixedCoff As String
                        FixedCoff = dcdist.Replace(".", ",")
                        Dim ONlyFOrNegatives As Single
                        ' The trackbar uses the rounded text, not speed, at a scale of 10000 per
                        ' unit: "0.3" gives 3000. Only the upper limit is clamped.
                        ONlyFOrNegatives = CDbl(txtSpeed.Text) * 10000
                        If ONlyFOrNegatives > SpeedTrackBar.MaxValue Then
                            ONlyFOrNegatives = SpeedTrackBar.MaxValue
                        End If

                        SpeedTrackBar.Value = ONlyFOrNegatives

                    End If

                End If

                If EncoderState.UsesDecimalComma Then
                    Dim ONlyFOrNegatives As Single
                    ONlyFOrNegatives = CDbl(txtSpeed.Text) * 10000
                    If ONlyFOrNegatives > SpeedTrackBar.MaxValue Then
                        ONlyFOrNegatives = SpeedTrackBar.MaxValue
                    End If


                    SpeedTrackBar.Value = ONlyFOrNegatives
                End If

                AmplitudeTrackBar.Value = 1

                StatusMessages.StatusText = My.Resources.IDS_STRING43145
                StatusMessages.Show2()
                ToolB.ControlPanes(Velocity).Text = StatusMessages.Value2

                ToolB.Visible = True
                btnHColor.BackColor = HyperbolaState.iHyp
                lblFN.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

                ' This marker makes the next call take the leave-mode branch unless a pick
                ' replaces the label text.
                MyActiveForm.HypLabel.Text = "NO VELOCITY PICKED"


                HyperbolaState.bInHyperbolaMode = True

                InHyperbolaMode()

                Velocity.Groups(0).Expanded = True
                ' If the shown end differs from SampleCount, the view is reset to the full range stored
                ' at the UrLabel index.
                If CDbl(MyActiveForm.lblEnd.Text) <> EncoderState.SampleCount Then
                    ' UrLabel holds an index into lstEnd and lstRange, which supply the full end
                    ' sample and range for the current data.
                    MyActiveForm.lblEnd.Text = MyActiveForm.lstEnd.Items.Item(CInt(MyActiveForm.UrLabel.Text))
                    MyActiveForm.lblStart.Text = CStr(0)
                    MyActiveForm.lblRange_start.Text = CStr(0)
                    MyActiveForm.lblRange_end.Text = MyActiveForm.lstRange.Items.Item(CInt(MyActiveForm.UrLabel.Text))
                    MyActiveForm.UpdateRulers()
                    MyActiveForm.REDRAW_B()
                End If

            Finally
                ' The stream is closed whether or not the layout load or the label setup threw.
                If fs IsNot Nothing Then fs.Close()
            End Try

        End If

        ' PinAll runs after setup and also when the active child is not a MainForm.
        ToolB.PinAll()

    End Sub
    ''' <summary>
    ''' Adds one line pick: the arrays are rebuilt from the coordinate list boxes, a coefficient and
    ''' speed are derived from mv, mtwt and VoFromV0, and the grid and labels are updated only when
    ''' the speed is positive.
    ''' </summary>
    Public Sub FillLineCoff()


        EncoderState.ActiveScanForm = ActiveMdiChild

        ' Any failing statement is skipped. For example, a list box with fewer than LineIndex+1
        ' items leaves that array element at zero instead of stopping the method.
        On Error Resume Next


        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim MyActiveForm As MainForm
            Dim i As Short
            MyActiveForm = CType(EncoderState.ActiveScanForm, MainForm)
            HyperbolaState.LineIndex = HyperbolaState.LineIndex + 1
            HyperbolaState.NextLineIndex = HyperbolaState.LineIndex
            ' New arrays replace the old ones without Preserve, so every element is refilled from
            ' the list boxes, which hold all picks so far.
            HyperbolaState.pline_x1 = New Single(HyperbolaState.LineIndex) {}
            HyperbolaState.pline_x2 = New Single(HyperbolaState.LineIndex) {}
            HyperbolaState.pline_y1 = New Single(HyperbolaState.LineIndex) {}
            HyperbolaState.pline_y2 = New Single(HyperbolaState.LineIndex) {}

            For i = 0 To HyperbolaState.LineIndex
                HyperbolaState.pline_x1(i) = CSng(X1ListBox.Items(i))

                HyperbolaState.pline_y1(i) = CSng(lstY1.Items(i))

                HyperbolaState.pline_x2(i) = CSng(lstX2.Items(i))

                HyperbolaState.pline_y2(i) = CSng(lstY2.Items(i))
            Next i

            Dim dc As Double
            Dim dcdist As Double

            Dim tre As Double
            Dim tre_kvadrat As Double
            Dim Vo_kvadrat As Double
            Dim dcc_kvadrad As Long


            ' Both terms are squared products of a time value, 1e-9 and Wavelength. Their
            ' difference drives dc below.
            tre = (HyperbolaState.mv * 10 ^ -9 * HyperbolaState.Wavelength) ^ 2
            tre_kvadrat = (HyperbolaState.mtwt * 10 ^ -9 * HyperbolaState.Wavelength) ^ 2

            dcc_kvadrad = (HyperbolaState.Wavelength ^ 2)
            Vo_kvadrat = HyperbolaState.VoFromV0 ^ 2

            ' A non-positive VoFromV0 rejects the pick and undoes the LineIndex increment, so the
            ' next call reuses the same slot.
            If HyperbolaState.VoFromV0 <= 0 Then
                HyperbolaState.LineIndex = HyperbolaState.LineIndex - 1
                Exit Sub
            ElseIf HyperbolaState.VoFromV0 > 0 Then


                ' Example with Wavelength 1e9, mv 3, mtwt 5 and VoFromV0 2: tre is 9 and
                ' tre_kvadrat is 25, so dc = 16/4 = 4 and dcdist = 1e9/2*1e-9 = 0.5.
                dc = (tre_kvadrat - tre) / Vo_kvadrat
                dcdist = HyperbolaState.Wavelength / dc ^ 0.5 * 10 ^ -9

                ' If mtwt is smaller in size than mv, dc is negative and ^0.5 gives NaN. NaN is not
                ' greater than zero, so the line is rejected and nothing is added to the lists.
                If Not (dcdist > 0) Then
                    HyperbolaState.LineIndex = HyperbolaState.LineIndex - 1
                    Exit Sub
                Else


                    ' Exactly one item is added per accepted line. This keeps the item count at
                    ' LineIndex+1, which the copy loops below rely on.
                    lstSpeedL.Items.Add(dcdist)
                    DcLimitList.Items.Add(dc)

                    ' These arrays are rebuilt in full from the list boxes, the same way as the
                    ' coordinate arrays above.
                    HyperbolaState.LineSpeeds = New Single(HyperbolaState.LineIndex) {}
                    HyperbolaState.LineDc = New Single(HyperbolaState.LineIndex) {}


                    For i = 0 To HyperbolaState.LineIndex
                        HyperbolaState.LineSpeeds(i) = CSng(lstSpeedL.Items(i))

                    Next i


                    For i = 0 To HyperbolaState.LineIndex
                        HyperbolaState.LineDc(i) = CSng(DcLimitList.Items(i))

                    Next i


                    ' The grid and the form labels are refreshed only after all arrays hold the
                    ' new line.
                    UppdateDataGrid_Line()
                    MyActiveForm.PutLabel_Line()

                End If
            End If
        End If


    End Sub
End Class
End Namespace
