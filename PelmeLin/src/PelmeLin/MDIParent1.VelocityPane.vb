' Links the velocity pane's speed, gain and aperture inputs to the hyperbola drawing state shared
' with the active MainForm child. Speed, in metres per nanosecond, is capped at 0.29 and turned
' into a scale equal to the square of (Wavelength times 1e-9 divided by speed); the trackbar sync,
' the apply button and the group-2 inversion all use this same relation. The explorer bar's active
' group sets CurrentMode, and expanding a group redraws hyperbola labels in mode 0 or line labels
' in mode 1. Closing the pane clears the grids and labels and collapses every group. _isDrawReady
' is raised only by a successful apply, and the expanding handler checks it before refreshing the
' speed display.
Imports System.IO
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinEditors
Imports App
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

#Region " Recommended/Required Procedures (Do not modify) "

    ' Can be modified with Design View.

#End Region

    ' #################################################################################################
    Private Sub SyncSpeedFromTrack(ByVal sender As Object, ByVal e As EventArgs)
        Dim St, SVT1 As String
        ' _isFftEnabled stays True only while this sync runs and is cleared at the end, whether or
        ' not a MainForm child is active.
        _isFftEnabled = True
        ActiveChild = ActiveMdiChild
        If TypeOf (ActiveChild) Is MainForm Then
            Dim ActiveChildX As MainForm = ActiveChild
            ActiveChildX.lblTempF.Text = Label1.Text
            Globals.DataFilePath = ActiveChildX.lblTempF.Text
            CurrentMode = 2
            ' One trackbar unit is 1e-4 of speed, so position 1000 gives 0.1 and the maximum of
            ' 3000 gives 0.3, which the cap below lowers to 0.29.
            SpeedTrackBar.MinValue = 1
            SpeedTrackBar.MaxValue = 3000
            txtSpeed.Text = CStr(SpeedTrackBar.Value * 0.0001)

            St = txtSpeed.Text
            ' Val reads only a period as the decimal separator, so a comma that CStr produces
            ' under some cultures is swapped before parsing.
            If St.Contains(",") Then
                SVT1 = St.Replace(",", ".")
            Else
                SVT1 = txtSpeed.Text
            End If

            _speedValue = Val(SVT1)
            ' The cap keeps speed at or below 0.29 and rewrites the box so that the shown value
            ' and the used value agree.
            If _speedValue > 0.29 Then
                txtSpeed.Text = "0.29"
                _speedValue = 0.29
            End If

            ' With Wavelength 0.3e9 and speed 0.1 this gives (0.3 / 0.1)^2 = 9, the same scale
            ' that Button5 stores in HyperbolaState.Scale; here it is only displayed.
            Dim SNX As Double = ((Wavelength * 0.000000001) / _speedValue) ^ 2
            RdpLabel.Text = Format(SNX, "#,##0.00000")
            ' DoEvents lets the label repaint before the handler returns.
            System.Windows.Forms.Application.DoEvents()
        End If

        _isFftEnabled = False
    End Sub
    ' #################################################################################################
    Private Sub ValidateAndApplyInputs(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' #################################################################################################
        On Error GoTo ApplyFailed
        ' Speed must be numeric and above zero, and gain must be numeric. Each failure shows the
        ' status message, focuses the field and leaves before anything is derived.
        CurrentMode = 2
        Dim StringX1 As String = txtSpeed.Text
        Dim StrA1, SVT1 As String
        ' A non-numeric speed also clears the box, while the zero-or-negative branch keeps the
        ' text for editing.
        If (IsNumeric(StringX1) = False) Then
            StatusMessages.StatusText = My.Resources.str0756
            Call Show2()
            MsgBox(Value2, MsgBoxStyle.Critical, My.Resources.str0754)
            txtSpeed.Text = ""
            txtSpeed.Focus()
            Exit Sub
        ElseIf txtSpeed.Text = "" Or Val(txtSpeed.Text.Replace(",", ".")) <= 0 Then
            StatusMessages.StatusText = My.Resources.str0756
            Call Show2()
            txtSpeed.Focus()
            MsgBox(Value2, MsgBoxStyle.Critical, My.Resources.str0754)
            Exit Sub
            ' #################################################################################################
        ElseIf (IsNumeric(txtGain.Text) = False) Then
            StatusMessages.StatusText = My.Resources.str0756
            Call Show2()
            MsgBox(Value2, MsgBoxStyle.Critical, My.Resources.str0754)
            txtGain.Text = ""
            txtGain.Focus()
            Exit Sub
        ElseIf txtGain.Text = "" Then
            StatusMessages.StatusText = My.Resources.str0756
            Call Show2()
            txtGain.Focus()
            MsgBox(Value2, MsgBoxStyle.Critical, My.Resources.str0754)
            Exit Sub
            ' #################################################################################################
        End If

        StrA1 = txtSpeed.Text
        If StrA1.Contains(",") Then
            SVT1 = StrA1.Replace(",", ".")
        Else
            SVT1 = txtSpeed.Text
        End If

        ' The comma swap and 0.29 cap match the trackbar sync, so both paths give the same
        ' _speedValue for the same text.
        _speedValue = Val(SVT1)
        If _speedValue > 0.29 Then

            txtSpeed.Text = "0.29"
            _speedValue = 0.29
        End If

        ' DonTDraw runs first, so the drawing toolbar state is reset before the new scale and
        ' tables are built.
        DonTDraw()

        HyperbolaState.Scale = System.Math.Pow((Wavelength * 0.000000001) / _speedValue, 2)
        ' For speed 0.1 and Wavelength 0.3e9 the scale is 9, so _halfWidth is Wavelength / (2 *
        ' 3), one sixth of Wavelength.
        _halfWidth = Wavelength / (2 * HyperbolaState.Scale ^ 0.5)
        RdpLabel.Text = Format(HyperbolaState.Scale, "#,##0.00000")

        '######################################
        _amplitudeScale = 10 ^ (Val(txtGain.Text) / 20)
        ' Gain is in decibels: 20 gives 10, 0 gives 1 and -20 gives 0.1. A result that underflows
        ' to zero falls back to 1.
        If _amplitudeScale <= 0 Then _amplitudeScale = 1
        ' A missing or non-positive aperture becomes 10, so Level, which is half the aperture,
        ' defaults to 5.
        If Val(txtApert.Text) <= 0 Then
            txtApert.Text = 10
        End If


        Level = Val(txtApert.Text) / 2


        ' The ready flag is raised before the tables are built, so an error in BuildDelayTables or
        ' ExportAscanData reaches ApplyFailed and lowers it again.
        _isDrawReady = True

        BuildDelayTables()
        ExportAscanData()

        txtM.Focus()
        Exit Sub
' Any runtime error after On Error, including one inside the called builders, lands here and
' leaves drawing disabled with the error text shown.
ApplyFailed:
        _isDrawReady = False
        MsgBox(Err.Description, MsgBoxStyle.Critical, My.Resources.str0754)
    End Sub
    '########################################################################################################
    Private Sub ResetAndFocusMeasure(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The speed display is refreshed from the current state, and then focus returns to the
        ' measure box.
        UpdateSpeedDisplay()
        Dim skffocus As Boolean
        skffocus = txtM.Focus()
    End Sub
    '########################################################################################################

    Private Sub OnVelocityGroupChanged(sender As Object, e As GroupEventArgs) Handles Velocity.ActiveGroupChanged
        ' The group text is stored so that the expanding handler can collapse every group with a
        ' different text.
        _selectedGroupText = Velocity.ActiveGroup.Text

        ' Keys 0 and 1 only switch CurrentMode; key 2 also derives the speed from the file and
        ' moves the trackbar.
        If (Velocity.ActiveGroup.Key = 0) Then
            CurrentMode = 0

            System.Windows.Forms.Application.DoEvents()
        End If

        If (Velocity.ActiveGroup.Key = 1) Then
            CurrentMode = 1

            System.Windows.Forms.Application.DoEvents()
        End If

        If (Velocity.ActiveGroup.Key = 2) Then
            ' This inverts the scale formula used at Button5 with the file's dielectric (TraceCount,
            ' Factor08) as the scale. For example, Wavelength 0.3e9 and dielectric 9 give 0.1 m/ns.
            Dim SN As Double = Wavelength / (Globals.TraceCount ^ 0.5) * 0.000000001
            txtSpeed.Text = Format(SN, "0.0000000E+0")
            Dim StrFl As String
            Dim StrFl1 As String

            Dim SPp As Single
            ' Without reversal, the trackbar moves only when the formatted speed contains a
            ' period; with reversal, it always moves.
            If Not IsReversed Then
                StrFl = txtSpeed.Text

                If StrFl.Contains(".") Then
                    StrFl1 = StrFl.Replace(".", ",")
                    SPp = CDbl(txtSpeed.Text) * 10000
                    If SPp > SpeedTrackBar.MaxValue Then SPp = SpeedTrackBar.MaxValue
                    SpeedTrackBar.Value = SPp
                End If
            End If
            '#######################################################################################################################
            If IsReversed = True Then
                ' SPp is speed times 10000, so 0.1 puts the trackbar at 1000. The value is clamped
                ' at the maximum but not at the minimum.
                SPp = CDbl(txtSpeed.Text) * 10000
                If SPp > SpeedTrackBar.MaxValue Then SPp = SpeedTrackBar.MaxValue
                SpeedTrackBar.Value = SPp
            End If
            '#######################################################################################################################

            CurrentMode = 2

            System.Windows.Forms.Application.DoEvents()

        End If
        txtM.Focus()
    End Sub
    '########################################################################################################
    Private Sub OnVelocityGroupChanging2(sender As Object, e As CancelableGroupEventArgs) Handles Velocity.GroupExpanding
        Dim FS2 As FileStream = Nothing
        Dim sfile As String
        sfile = BasePath & "AA_Hyper " + ".gpg"
        ActiveChild = ActiveMdiChild

        If TypeOf (ActiveChild) Is MainForm Then
            Dim ActiveChildX As MainForm = ActiveChild
            ' Turning ShowHyperbolas off and on, with a refresh between, removes the existing
            ' labels before they are placed again for the current mode.
            HyperbolaState.ShowHyperbolas = False
            ActiveChildX.HypLabel.Text = Chr(2) & Chr(4) & Chr(6) & Chr(8) & Chr(10)
            ActiveChildX.picWattefall.Refresh()

            ActiveChildX.DeleteLabels()
            ActiveChildX.DeleteLabelsLine()
            HyperbolaState.ShowHyperbolas = True
            ActiveChildX.HypLabel.Text = Chr(2) & Chr(4) & Chr(6) & Chr(8) & Chr(10)
            ActiveChildX.picWattefall.Refresh()

            ' Groups whose text matches the one stored by the group-changed handler keep their
            ' state; all others are collapsed.
            For i As Integer = 0 To Velocity.Groups.Count - 1
                If Velocity.Groups(i).Text <> _selectedGroupText Then
                    Velocity.Groups(i).Expanded = False
                End If
            Next

            ' The speed display is refreshed only after a successful apply has set _isDrawReady.
            If _isDrawReady = True Then
                UpdateSpeedDisplay()
            End If

            If CurrentMode = 0 Then

                ' LastIndex is the last item index, which is -1 for an empty list, so labels are
                ' placed only when lsthepval_A has items.
                HyperbolaCount = lsthepval_A.Items.Count
                HyperbolaState.LastIndex = HyperbolaCount - 1

                If HyperbolaState.LastIndex + 1 > 0 Then
                    ActiveChildX.PutLabel()
                End If

            End If
            '##########################################################################################################
            If CurrentMode = 1 Then

                ' LineIndex becomes -1 when X1ListBox is empty, and then no line labels are
                ' placed.
                LineIndex = X1ListBox.Items.Count - 1
                '*************************************************************************
                If LineIndex >= 0 Then

                    ActiveChildX.PutLabel_Line()

                End If

            End If
            '###########################################################################################################
        End If
    End Sub
    '########################################################################################################
    Private Sub UltraLabel3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UltraLabel3.Click
    End Sub
    '########################################################################################################
    Private Sub UltraLabel32_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UltraLabel32.Click
    End Sub
    '########################################################################################################

    Private Sub OnPaneButtonClicked(sender As Object, e As PaneButtonEventArgs)
        ' Only the pane's Close button acts here; other pane buttons fall through unchanged.
        If e.Button = PaneButton.Close Then

            ToolB.Visible = False

            ' This uses the value last stored in ActiveChild rather than reading ActiveMdiChild
            ' again.
            If TypeOf (ActiveChild) Is MainForm Then
                Dim ActiveChildX As MainForm = ActiveChild
                LeftDataGrid.Rows.Clear()
                DataGrid.Rows.Clear()
                ActiveChildX.DeleteLabels()
                ActiveChildX.HypLabel.Text = Chr(2) & Chr(4) & Chr(6) & Chr(8) & Chr(10)
                ' Hyperbola state is reset to hidden with LastIndex 0 before the refresh, so the
                ' waterfall repaints without hyperbolas.
                HyperbolaState.ShowHyperbolas = False
                HyperbolaState.LastIndex = 0
                ActiveChildX.picWattefall.Refresh()
                tbShowWiggle.Enabled = True
                WiggleTraceToolStripMenuItem.Enabled = True
                btZoom.Enabled = True

                ' In speed mode, the child's file label is restored from Label1 and the waterfall
                ' is fully redrawn.
                If CurrentMode = 2 Then
                    ActiveChildX.lblTempF.Text = Label1.Text
                    ActiveChildX.REDRAW_B()

                End If
                '_____________________________________
                Dim ll As Int16
                ' Every group is collapsed, including the one named in _selectedGroupText.
                For ll = 0 To Velocity.Groups.Count - 1
                    Velocity.Groups(ll).Expanded = False
                Next

            End If
            '_____________________________________
        End If
    End Sub
    '#############################################################################################################
    '#############################################################################################################
    Private Sub ConfirmOrShowDialog()

        ' While hyperbolas are shown, the dialog is not opened; status 50001 is set, and the text
        ' left in Value2 after Show2 runs is shown instead.
        If HyperbolaState.ShowHyperbolas = True Then
            StatusMessages.StatusText = 50001
            Call Show2()
            SelectedFolderDescription = Value2
            MsgBox(SelectedFolderDescription)
        Else
            ' Otherwise dlgBath opens modally, and this call waits until the dialog closes.
            My.Forms.dlgBath.ShowDialog()
        End If
    End Sub
    '#################################################################
    Public Sub DonTDraw()
        ' The method acts only when both DT_O and TransByHandOff are set. Because it clears
        ' TransByHandOff, repeated calls do nothing until that flag is set again.
        If DT_O = True Then
            If TransByHandOff = True Then
                TransByHandOff = False
                tsObjectsOutlineType.Visible = False
                btnObjColor.Visible = False

                tsLineType.Visible = False
                btnLineW.Visible = False

                ' The separator is the only item made visible, while the outline, line, font,
                ' render, size, bold, italic and transparency controls are hidden.
                ToolStripSeparator15.Visible = True
                cboFont.Visible = False
                objRender.Visible = False
                ToolStripLabel2.Visible = False
                tsRender.Visible = False
                txtFSize.Visible = False
                btnBold.Visible = False
                btnItalic.Visible = False
                TransparencyDropDownButton.Visible = False
                tsTanspProz.Visible = False

                ' The call-out, shape, text and none tools are unchecked, and DT_Selected_Index is
                ' set to -1, a value outside any list position.
                tsCallOutLine.Checked = False
                tsCallShaps.Checked = False
                tsCallText.Checked = False
                tbnNone.Checked = False

                bNONE = False
                DT_Selected_Index = -1

            End If
        End If
    End Sub
    '#############################################################################################################
    '#############################################################################################################
End Class
End Namespace
