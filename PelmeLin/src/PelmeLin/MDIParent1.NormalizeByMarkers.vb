' Handlers on the MDI parent that drive the active MainForm child through marker normalization,
' tool-pane closing, velocity-group switching, line-angle editing and several dialog and menu
' commands. Most handlers first copy ActiveMdiChild into the shared ActiveScanForm field and act
' only when it is a MainForm, reading and writing that form's label texts as numeric state.
' CurrentMode is set when a velocity group is activated and is read later by the tool-pane close
' and group-changing handlers. Each localized message is produced by setting
' StatusMessages.StatusText, calling Show2 and then reading Value2, so those three steps stay in
' that order.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the marker source for the Normal dialog from the marker and GPS counts on the active
    ''' form. Both counts are parsed from label text, so non-numeric text throws.
    ''' </summary>
    Private Sub ValidateMarkerState()
        ActiveScanForm = ActiveMdiChild
        Dim WasMarkerMade As Boolean = False
        Dim WasGPSmake As Boolean = False
        If TypeOf ActiveScanForm Is MainForm Then
            With CType(ActiveScanForm, MainForm)
                Call .GetGlobalSettings()
                .lblDistCalc.Text = StringTable.GetString2(57) ' "0" 
                WorkFilePath = .lblTempF.Text
                Normal.lblMinV.Text = .lblMinVal.Text
                If CType(.lblMarkerAm.Text, Double) > 0 Then WasMarkerMade = True
                If CType(.lblGPSAm.Text, Double) > 0 Then WasGPSmake = True
                ' The run aborts when both lblRecMarker and lblGPSAm are below 2. For example, 1
                ' recorded marker and 0 GPS marks shows the message and returns before any dialog
                ' appears.
                If CType(.lblRecMarker.Text, Double) < 2 And CType(.lblGPSAm.Text, Double) < 2 Then
                    StatusMessages.StatusText = StringTable.GetString2(113) ' "Отсутствует ось АД"
                    Show2()
                    SelectedFolderDescription = Value2
                    MsgBox(SelectedFolderDescription)
                    Exit Sub
                End If
                ' GETFirstMarker_LastMarker runs before SampleEndTicks and SampleStartTicks are
                ' read. The GPS choice below later overwrites these two labels.
                If WasMarkerMade Then
                    .GETFirstMarker_LastMarker()
                    Normal.lblLastM.Text = SampleEndTicks
                    Normal.lblFirstM.Text = SampleStartTicks
                End If
                ' With both sources present, the user chooses between them. For example, markers 5
                ' and GPS 3: Yes checks the GPS count (3 ≥ 2) and fills Normal with 3 and the
                ' form's first and last labels, while No uses the marker count of 5.
                If WasGPSmake And WasMarkerMade Then
                    StatusMessages.StatusText = StringTable.GetString2(114) ' "Имеются и GPS и профильные отметки"
                    Show2()
                    PreviousMessage = Value2
                    StatusMessages.StatusText = StringTable.GetString2(115)
                    Show2()
                    StatusMessages.LastMessage = Value2
                    ' The prompt joins the two fetched messages with "GPS " between them.
                    ' PreviousMessage and LastMessage must both be set before this call.
                    If MsgBox(PreviousMessage & "GPS " & StatusMessages.LastMessage, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        If CType(.lblGPSAm.Text, Double) < 2 Then
                            StatusMessages.StatusText = StringTable.GetString2(116) ' "Слишком мало отметок"
                            Show2()
                            SelectedFolderDescription = Value2
                            MsgBox(SelectedFolderDescription)
                            Exit Sub
                        End If
                        StatusMessages.StatusText = StringTable.GetString2(19) ' "Вы выбрали"
                        Show2()
                        SelectedFolderDescription = Value2
                        Normal.Label3.Text = SelectedFolderDescription
                        Normal.lblMarkAm.Text = .lblGPSAm.Text
                        Normal.lblLastM.Text = .lblLastM.Text
                        Normal.lblFirstM.Text = .lblFirstM.Text
                    Else
                        If CType(.lblMarkerAm.Text, Double) < 2 Then
                            StatusMessages.StatusText = StringTable.GetString2(116) ' "Слишком мало отметок"
                            Show2()
                            SelectedFolderDescription = Value2
                            MsgBox(SelectedFolderDescription)
                            Exit Sub
                        Else
                            StatusMessages.StatusText = StringTable.GetString2(117) ' "Вы выбрали повторяющиеся реперы"
                            Show2()
                            SelectedFolderDescription = Value2
                            Normal.Label3.Text = SelectedFolderDescription
                            Normal.lblMarkAm.Text = .lblMarkerAm.Text
                        End If
                    End If
                    ' Normal is shown only after one of the two choices has passed its count
                    ' check, because a failed check exits the sub first.
                    Dim dialogResponse As DialogResult = Normal.ShowDialog()
                ElseIf (WasGPSmake = True And WasMarkerMade = False) Then
                    If CType(.lblGPSAm.Text, Double) < 2 Then
                        StatusMessages.StatusText = StringTable.GetString2(116) ' "Слишком мало отметок"
                        Show2()
                        SelectedFolderDescription = Value2
                        MsgBox(SelectedFolderDescription)
                        Exit Sub
                    Else
                        StatusMessages.StatusText = StringTable.GetString2(19) ' "Вы выбрали"
                        Show2()
                        SelectedFolderDescription = Value2
                        Normal.Label3.Text = SelectedFolderDescription
                        Normal.lblMarkAm.Text = .lblGPSAm.Text
                        Call .PutMarkersNorm()

                    End If
                    Normal.ShowDialog()

                ElseIf (WasGPSmake = False And WasMarkerMade = True) Then
                    If CType(.lblMarkerAm.Text, Double) < 2 Then
                        StatusMessages.StatusText = StringTable.GetString2(116) ' "Слишком мало отметок"
                        Show2()
                        SelectedFolderDescription = Value2
                        MsgBox(SelectedFolderDescription)
                        Exit Sub
                    Else
                        StatusMessages.StatusText = StringTable.GetString2(117) ' "Вы выбрали повторяющиеся реперы"
                        Show2()
                        SelectedFolderDescription = Value2
                        Normal.Label3.Text = SelectedFolderDescription
                        Normal.lblMarkAm.Text = .lblMarkerAm.Text
                    End If
                    Dim dialogResponse As DialogResult = Normal.ShowDialog()
                End If
            End With
        End If
    End Sub


    ''' <summary>
    ''' Only the pane's Close button has an effect. Closing hides the toolbar, clears both grids,
    ''' removes the hyperbola labels, resets the hyperbola state and re-enables the wiggle and zoom
    ''' controls.
    ''' </summary>
    Private Sub OnToolPaneButtonClicked(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinDock.PaneButtonEventArgs)
        If e.Button = Infragistics.Win.UltraWinDock.PaneButton.Close Then
            Me.ToolB.Visible = False
            If TypeOf ActiveScanForm Is MainForm Then
                Dim rid As Short = 0
                With CType(ActiveScanForm, MainForm)
                    Me.LeftDataGrid.Rows.Clear()
                    Me.DataGrid.Rows.Clear()
                    .DeleteLabels()
                    .HypLabel.Text = StringTable.GetString2(57)
                    HyperbolaState.ShowHyperbolas = False
                    HyperbolaState.LastIndex = 0
                    .picWattefall.Refresh()
                    Me.tbShowWiggle.Enabled = True
                    Me.WiggleTraceToolStripMenuItem.Enabled = True
                    Me.btZoom.Enabled = True
                    ' In mode 2, the temp-file label is restored from Label1, which
                    ' OnDConstDialogClick filled after the migration dialog, and the B-scan is
                    ' redrawn.
                    If CurrentMode = 2 Then
                        .lblTempF.Text = Me.Label1.Text
                        .REDRAW_B()
                    End If
                    ' Every velocity group is collapsed, so no mode panel stays open once the pane
                    ' is closed.
                    For rid = 0 To Velocity.Groups.Count - 1
                        Velocity.Groups(rid).Expanded = False
                    Next
                End With
            End If
        End If
    End Sub

    Private Sub OnVelocityAnalysisClick(ByVal sender As System.Object, ByVal e As EventArgs)
        CallVelocityAnalysis()
    End Sub

    ''' <summary>
    ''' Maps the activated group's numeric Key to CurrentMode (0, 1 or 2). Any other key leaves the
    ''' mode unchanged, and a non-numeric key throws. The group text is saved so that
    ''' OnVelocityGroupChanging can keep this group expanded.
    ''' </summary>
    Private Sub OnVelocityGroupActivated(sender As Object, e As GroupEventArgs)
        _selectedGroupText = Velocity.ActiveGroup.Text
        If CType(Velocity.ActiveGroup.Key, Double) = 0 Then
            CurrentMode = 0
            Application.DoEvents()
        End If
        If CType(Velocity.ActiveGroup.Key, Double) = 1 Then
            CurrentMode = 1
            Application.DoEvents()
        End If
        If CType(Velocity.ActiveGroup.Key, Double) = 2 Then
            CurrentMode = 2
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Rotates the current line (NextLineIndex) about its second endpoint to the angle in utAngle.
    ''' It does nothing until ends are selected, and also while SettingAngle is set.
    ''' </summary>
    Private Sub UpdateLinePoints()
        If Not EndsAreSelected Then Exit Sub
        If HyperbolaState.SettingAngle Then Exit Sub

        ' Any runtime error, such as non-numeric label text, jumps to err_ and leaves the sub
        ' without changes to the list boxes.
        On Error GoTo err_
        ActiveScanForm = ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            With CType(ActiveScanForm, MainForm)
                Dim LPU As Long = .HorizontalScroll.Value
                ' A negative scroll value is replaced with 1 before it is used as the first
                ' visible scan.
                If LPU < 0 Then LPU = 1
                Application.DoEvents()
                Dim zzz0 As Single = .lblStart.Text
                Dim zzz1 As Single = .lblEnd.Text
                ' Data coordinates become pixels: x = (scan − LPU) × width / scans per B-scan, and
                ' y = depth × height / (end − start).
                Dim xxx1_old As Single = (HyperbolaState.pline_x1(NextLineIndex) - LPU) * .picWattefall.Width / .lblScansBscan.Text
                Dim xxx2_old As Single = (HyperbolaState.pline_x2(NextLineIndex) - LPU) * .picWattefall.Width / .lblScansBscan.Text
                Dim yyy1_old As Single = HyperbolaState.pline_y1(NextLineIndex) * .picWattefall.Height / (zzz1 - zzz0)
                Dim yyy2_old As Single = HyperbolaState.pline_y2(NextLineIndex) * .picWattefall.Height / (zzz1 - zzz0)
                ' Begin: Only Deltaangle
                angle = 180 - utAngle.Value
                yyy1_old = yyy2_old - HyperbolaState.ZoomX1Label * Math.Sin(angle * (Math.PI / 180))
                xxx1_old = HyperbolaState.ZoomX1Label * Math.Cos(angle * (Math.PI / 180)) + xxx2_old

                ' Endpoint 1 is clamped inside the picture horizontally and kept below the top
                ' edge. There is no bottom clamp.
                If xxx1_old >= .picWattefall.Width Then xxx1_old = .picWattefall.Width - 2
                If xxx1_old <= 0 Then xxx1_old = 1
                If yyy1_old <= 0 Then yyy1_old = 1
                ' The pixel position is converted back to scan and depth units with the inverse of
                ' the formulas above. Only endpoint 1 is stored.
                HyperbolaState.pline_x1(NextLineIndex) = CType(xxx1_old * .lblScansBscan.Text / .picWattefall.Width + LPU, Single)
                HyperbolaState.pline_y1(NextLineIndex) = yyy1_old * (zzz1 - zzz0) / .picWattefall.Height
                ' End: Only DeltaAngle
                .picWattefall.Refresh()
                ' Every line from 0 through NextLineIndex is rewritten into the four list boxes.
                ' Each list box must already hold at least NextLineIndex + 1 items, because
                ' assigning Items.Item(i) replaces an existing entry.
                For i As Short = 0 To NextLineIndex
                    X1ListBox.Items.Item(i) = HyperbolaState.pline_x1(CType(i, Int16))
                    lstY1.Items.Item(i) = HyperbolaState.pline_y1(CType(i, Int16))
                    lstX2.Items.Item(i) = HyperbolaState.pline_x2(CType(i, Int16))
                    lstY2.Items.Item(i) = HyperbolaState.pline_y2(CType(i, Int16))
                Next
                RecalculateLine()
            End With
        End If
        Exit Sub
err_:

    End Sub

    Private Sub HandleEmptyEventA(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandleEmptyEventB(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' While hyperbolas are shown, switching groups toggles the display off and on so that old
    ''' labels are deleted and redrawn. It also collapses every group except the one last activated.
    ''' </summary>
    Private Sub OnVelocityGroupChanging(ByVal sender As System.Object, ByVal e As UltraWinExplorerBar.CancelableGroupEventArgs)
        Dim fs As System.IO.FileStream
        Dim strDtFileName As String = InstallFolder & StringTable.GetString2(239)  ' "\intpdata.int"

        ActiveScanForm = ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            With CType(ActiveScanForm, MainForm)
                If HyperbolaState.ShowHyperbolas Then
                    HyperbolaState.ShowHyperbolas = False
                    .HypLabel.Text = StringTable.GetString2(57)
                    .picWattefall.Refresh()
                    .DeleteLabels()
                    HyperbolaState.ShowHyperbolas = True
                    .HypLabel.Text = StringTable.GetString2(58)
                    .picWattefall.Refresh()
                    Dim rid As Integer = 0
                    For rid = 0 To Velocity.Groups.Count - 1
                        If Velocity.Groups(rid).Text <> _selectedGroupText Then
                            Velocity.Groups(rid).Expanded = False
                        End If
                    Next
                    If _isDrawReady Then UpdateSpeedDisplay()
                    ' CurrentMode here is whatever OnVelocityGroupActivated last set. Mode 0
                    ' rebuilds labels from lsthepval_A, and PutLabel runs only when that list is
                    ' non-empty.
                    If CurrentMode = 0 Then
                        HyperbolaCount = lsthepval_A.Items.Count
                        HyperbolaState.LastIndex = HyperbolaCount - 1
                        If HyperbolaState.LastIndex + 1 > 0 Then .PutLabel()
                    End If
                    ' In mode 1, LineIndex becomes the last X1ListBox index. With an empty list it
                    ' is −1, and no line labels are drawn.
                    If CurrentMode = 1 Then
                        LineIndex = X1ListBox.Items.Count - 1
                        If LineIndex >= 0 Then .PutLabel_Line()

                    End If
                End If


            End With
        End If
    End Sub

    ''' <summary>
    ''' Loads the form's global settings and resets the distance label before showing the LocalPeaks
    ''' dialog.
    ''' </summary>
    Private Sub OnSettingsClick()

        ' Display settings form
        ActiveScanForm = ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            With CType(ActiveScanForm, MainForm)
                .GetGlobalSettings()
                .lblDistCalc.Text = "0"
                Dim res As DialogResult = LocalPeaks.ShowDialog()
            End With
        End If


    End Sub

    ''' <summary>
    ''' Factor08 is read from the form's D-constant label before Migration opens. Afterward, the
    ''' form's temp-file path is copied into Label1 for the mode-2 redraw on tool-pane close.
    ''' </summary>
    Private Sub OnDConstDialogClick()
        ActiveScanForm = ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            With CType(ActiveScanForm, MainForm)
                .GetGlobalSettings()
                Factor08 = CType(.lblDconst.Text, Single)
                .lblDistCalc.Text = "0"
                WorkFilePath = .lblTempF.Text
                Dim res As DialogResult = Migration.ShowDialog()
                Label1.Text = .lblTempF.Text
            End With
        End If
    End Sub

    Private Sub OnFirstMenuClick(sender As Object, e As EventArgs) Handles SkipToolStripMenuItem.Click
        ShowSkipDialog()
    End Sub

    Private Sub OnSecondMenuClick(sender As Object, e As EventArgs)
        ShowAnalysisDialog()
    End Sub

    Private Sub OnThirdMenuClick(sender As Object, e As EventArgs) Handles JoinToolStripMenuItem.Click
        ShowBas1907Dialog(sender, e)
    End Sub

    Private Sub OnFourthMenuClick(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click, btnCut.Click
        ActivateCutMode()
    End Sub

    ''' <summary>
    ''' Cut and crop are toggled exclusively: cut is unchecked and crop checked before CallCrop runs
    ''' against the refreshed ActiveScanForm.
    ''' </summary>
    Private Sub OnCropMenuClick(sender As Object, e As EventArgs) Handles CropToolStripMenuItem.Click
        ActiveScanForm = ActiveMdiChild
        If btnCut.Checked Then btnCut.Checked = False
        btnCrop.Checked = True
        CallCrop()
    End Sub

End Class
End Namespace
