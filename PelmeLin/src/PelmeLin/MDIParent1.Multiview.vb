' Lets the user pick some of the open scan windows and stack them on screen, and handles the
' parent window's toolbar and menu commands that act on the active scan window. CallMultiview
' finds the MDI children, copies each qualifying MainForm's label values into parallel AppSettings
' arrays and fills ExportDialog's source list from them. Indexes ties each OpenForms position to
' its list position, so after the dialog the chosen entries can be traced back to their windows.
' Most handlers first store ActiveMdiChild in EncoderState.ActiveScanForm and act only when it is
' a MainForm, and later helpers such as UpdateRangeLabels read that shared field.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Public entry point used by both Multiview commands. Nothing is shown unless at least one MDI
    ''' child is open and at least one of them is a MainForm that passes the lblWigg test.
    ''' </summary>
    Public Sub CallMultiview()
        Dim tform As MainForm
        Dim tt As Short
        Dim scount As Integer

        ' Counts every MDI child of any type, so n only decides whether the warning appears; the
        ' windows actually listed are filtered again further down.
        Dim n As Integer = 0
        For scount = My.Application.OpenForms.Count - 1 To 0 Step -1
            If My.Application.OpenForms.Item(scount).IsMdiChild Then
                n = n + 1
            End If
        Next

        If n = 0 Then
            StatusMessages.StatusText = "No profiles are visible for calculation. All G Scans must be visible, as Legend set up and Display Data set up."
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            MsgBox(StatusMessages.SelectedFolderDescription, vbOKOnly)
        Else
            Dim ss As Integer = 0
            ' The source list is always rebuilt, so its positions match the arrays filled from
            ' index 0 below. When layers exist, the results list is not cleared.
            My.Forms.ExportDialog.lstSource.Items.Clear()
            If AppSettings.HasLayers Then
                ss = n
            End If
            If AppSettings.HasLayers = False Then
                My.Forms.ExportDialog.lstRes.Items.Clear()
                ss = 0
            End If


            ' The arrays are sized from all open forms, not only MDI children, because Indexes is
            ' indexed by OpenForms position (scount), which is always below Count2. ReDim with
            ' Count2 as the upper bound gives Count2 + 1 slots.
            AppSettings.Count2 = My.Application.OpenForms.Count

            ReDim AppSettings.Ranges(AppSettings.Count2)
            ReDim AppSettings.Samples(AppSettings.Count2)
            ReDim AppSettings.ScaleMetrics(AppSettings.Count2)
            ReDim AppSettings.Flags(AppSettings.Count2)
            ReDim AppSettings.TempLabels(AppSettings.Count2)
            ReDim AppSettings.DConsts(AppSettings.Count2)
            ReDim AppSettings.AmScans(AppSettings.Count2)
            ReDim AppSettings.Titles(AppSettings.Count2)
            ReDim AppSettings.BitDepths(AppSettings.Count2)
            ReDim AppSettings.Tags(AppSettings.Count2)
            ReDim AppSettings.RecMarkerUsers(AppSettings.Count2)
            ReDim AppSettings.RecMarkers(AppSettings.Count2)
            ReDim AppSettings.Indexes(AppSettings.Count2)
            ReDim AppSettings.MaxBy(AppSettings.Count2)
            Dim d As Integer
            ' Marks every slot below Count2 as unused: -1 everywhere except BitDepths, which uses
            ' 0. Slot Count2 keeps the element type's default.
            For d = 0 To AppSettings.Count2 - 1
                AppSettings.Ranges(d) = -1
                AppSettings.Samples(d) = -1
                AppSettings.ScaleMetrics(d) = -1
                AppSettings.Flags(d) = -1
                AppSettings.TempLabels(d) = -1
                AppSettings.DConsts(d) = -1
                AppSettings.AmScans(d) = -1
                AppSettings.Titles(d) = -1
                AppSettings.BitDepths(d) = 0
                AppSettings.Tags(d) = -1
                AppSettings.RecMarkerUsers(d) = -1
                AppSettings.RecMarkers(d) = -1
                AppSettings.Indexes(d) = -1
                AppSettings.MaxBy(d) = -1
            Next d


            tt = 0

            ' Walks OpenForms from the last index down, so the first qualifying window in the list
            ' is the highest-indexed form. With forms at positions 1, 3 and 4 qualifying, position
            ' 4 gets list index 0, 3 gets 1 and 1 gets 2.
            For scount = My.Application.OpenForms.Count - 1 To 0 Step -1
                If My.Application.OpenForms.Item(scount).IsMdiChild Then
                    EncoderState.ActiveScanForm = My.Application.OpenForms.Item(scount)

                    If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                        tform = EncoderState.ActiveScanForm

                        ' Only a lblWigg value of 0 passes, so the "not 2" test adds nothing. Each
                        ' passing window takes the next list index tt, and every per-window array
                        ' below is written at that same index.
                        If Not (tform.lblWigg.Text = 2) And tform.lblWigg.Text = 0 Then

                            AppSettings.Titles(tt) = tform.Text
                            My.Forms.ExportDialog.lstSource.Items.Add(AppSettings.Titles(tt)) '!!!! List of sources with Index tt !!!
                            '  THIS INDEX NEED TO RETURN BACK AFTER CALCULATION
                            AppSettings.Indexes(scount) = tt

                            AppSettings.TempLabels(tt) = tform.lblTempF.Text

                            AppSettings.Tags(tt) = tform.Tag
                            AppSettings.Samples(tt) = tform.lblSampl.Text
                            AppSettings.Ranges(tt) = tform.lblRange.Text
                            AppSettings.DConsts(tt) = tform.lblDconst.Text
                            AppSettings.ScaleMetrics(tt) = tform.lblScMet.Text
                            AppSettings.BitDepths(tt) = tform.lblBits.Text

                            AppSettings.MaxBy(tt) = tform.lblMaxB_y.Text
                            AppSettings.AmScans(tt) = tform.lblAmScans.Text

                            AppSettings.RecMarkerUsers(tt) = tform.lblRecMarkerUser.Text
                            AppSettings.RecMarkers(tt) = tform.lblRecMarker.Text
                            tt = tt + 1

                        End If
                    End If

                End If
            Next


            ' LayerTotal records how many windows were listed, which is also the number of filled
            ' slots in each array.
            AppSettings.LayerTotal = tt

            ' If children are open but none qualify, nothing is shown and LayerTotal is 0. On OK the
            ' chosen windows (found by their list index through Indexes) are stacked in the order
            ' chosen, each the full width and an equal share of the height.
            If tt > 0 Then
                If My.Forms.ExportDialog.ShowDialog(Me) = DialogResult.OK Then
                    Dim area As Size = Controls.OfType(Of MdiClient)().First().ClientSize
                    Dim chosen As ListBox.ObjectCollection = My.Forms.ExportDialog.lstRes.Items
                    For d = 0 To chosen.Count - 1
                        ' The chosen entry's text is looked up in lstSource to get its list index,
                        ' and Array.IndexOf over Indexes turns that index back into the OpenForms
                        ' position that stored it. This depends on the open forms not changing
                        ' while the dialog is up.
                        tform = My.Application.OpenForms.Item(Array.IndexOf(AppSettings.Indexes, My.Forms.ExportDialog.lstSource.Items.IndexOf(chosen(d))))
                        tform.WindowState = FormWindowState.Normal
                        ' Rows are sized with integer division. With a client area 600 pixels high
                        ' and three windows chosen, they go at y = 0, 200 and 400, each 200 high;
                        ' with 7 chosen, each is 85 high and 5 pixels stay unused at the bottom.
                        tform.SetBounds(0, d * area.Height \ chosen.Count, area.Width, area.Height \ chosen.Count)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Goes from the last index down because Close removes the form from OpenForms, and a forward
    ''' loop would then skip the form that shifts into the closed one's place. Only MDI children
    ''' whose Tag equals 1 are closed.
    ''' </summary>
    Private Sub CloseTaggedForms(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim scount As Integer
        For scount = My.Application.OpenForms.Count - 1 To 0 Step -1
            If My.Application.OpenForms.Item(scount).IsMdiChild Then
                If My.Application.OpenForms.Item(scount).Tag = 1 Then
                    My.Application.OpenForms.Item(scount).Close()
                End If
            End If
        Next
    End Sub
    Private Sub HideLayersSeparator(sender As Object, e As EventArgs)
        ToolStripSeparator1.Visible = False
    End Sub
    Private Sub HideProfileSeparator(sender As Object, e As EventArgs)
        ToolStripSeparator2.Visible = False
    End Sub

    Private Sub ShowOptionsDialog(sender As Object, e As EventArgs) Handles tbBatchSaving.Click, SaveBatchToolStripMenuItem.Click
        My.Forms.SaveBatch.ShowDialog()
    End Sub
    ''' <summary>
    ''' Toolbar version of Multiview. Unlike the menu version, it first loads the global settings
    ''' into the active window and sets lblDistCalc, so it needs an active MainForm even though
    ''' CallMultiview looks at every child.
    ''' </summary>
    Private Sub ApplySettingsToActiveChild(sender As Object, e As EventArgs) Handles tstMultiview.Click
        EncoderState.ActiveScanForm = ActiveMdiChild

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim tform As MainForm = EncoderState.ActiveScanForm

            tform.GetGlobalSettings()

            tform.lblDistCalc.Text = "Multiview:"
            CallMultiview()

        End If
    End Sub

    ''' <summary>
    ''' While Globals.IsReadOnly is set, it shows only a warning and resets the cursor. Otherwise
    ''' CallObject runs before StartOutline, the same order the menu command uses.
    ''' </summary>
    Private Sub RunOutlineOrWarn(sender As Object, e As EventArgs) Handles tsObjects.Click
        If Globals.IsReadOnly Then
            MsgBox("Cannot change target while acquiring data in Autoscan mode...", vbOKOnly)
            Me.Cursor = Cursors.Default
        Else
            CallObject()
            StartOutline()
        End If
    End Sub
    Private Sub ReloadActiveView(sender As Object, e As EventArgs) Handles MarkerTools.Click
        OpenMarkerDialog()
    End Sub

    Private Sub OnMenuPopup(sender As Object, e As PopupEventArgs) Handles ToolTip3.Popup

    End Sub


    ''' <summary>
    ''' Runs when the speed slider gets focus. It copies Label1 into the active window's lblTempF
    ''' and EncoderState.WorkFilePath, then redraws. On Error sends any failure to the exit label
    ''' with no message.
    ''' </summary>
    Private Sub ApplyTempLabel(sender As Object, e As System.EventArgs) Handles SpeedTrackBar.GotFocus
        On Error GoTo ExitLined
        EncoderState.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim tform As MainForm = EncoderState.ActiveScanForm

            tform.lblTempF.Text = Label1.Text
            EncoderState.WorkFilePath = tform.lblTempF.Text

            tform.REDRAW_B()
        End If
ExitLined:

    End Sub
    Private Sub UpdateSpeedAndRdp(sender As System.Object, e As System.EventArgs) Handles SpeedTrackBar.ValueChanged
        ' The flag stays True only while this handler runs, and it is reset at the end even when
        ' the active child is not a MainForm.
        _isFftEnabled = True
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim tform As MainForm = EncoderState.ActiveScanForm

            tform.lblTempF.Text = Label1.Text
            EncoderState.WorkFilePath = tform.lblTempF.Text


            HyperbolaState.CurrentMode = 2
            SpeedTrackBar.MinValue = 1
            SpeedTrackBar.MaxValue = 3000
            ' The slider range is set again on every change, 1 to 3000, and scaled by 0.0001, so
            ' the text runs from 0.0001 to 0.3.
            txtSpeed.Text = SpeedTrackBar.Value * 0.0001

            Dim stxt As String
            Dim tmpV As String

            stxt = txtSpeed.Text

            ' Number-to-text conversion follows the current culture and may put a comma in the
            ' text, but Val reads only a dot as the decimal point. Without this swap, "0,15" would
            ' be read as 0.
            If stxt.Contains(",") = True Then
                tmpV = stxt.Replace(",", ".")
            Else
                tmpV = txtSpeed.Text
            End If

            _speedValue = Val(tmpV)

            ' Values from 2901 to 3000 give 0.2901 to 0.3. For these the box is cleared and 0.29
            ' is used, so the divisor below is never above 0.29 and never zero.
            If _speedValue > 0.29 Then
                txtSpeed.Text = ""
                _speedValue = 0.29
            End If

            ' Squares Wavelength times 1e-9 divided by the speed. With Wavelength 100 and slider
            ' 1000 (speed 0.1), this gives (1e-7 / 0.1)^2 = 1e-12, which the eight-decimal format
            ' shows as 0.00000000.
            Dim ds As Double = (HyperbolaState.Wavelength * 0.000000001 / _speedValue) ^ 2
            RdpLabel.Text = Format(ds, "0.00000000")

            ' Lets the label repaint while the slider is still being dragged.
            Application.DoEvents()

        End If
        _isFftEnabled = False

    End Sub

    Private Sub OnSpeedValidated(sender As Object, e As System.EventArgs)


    End Sub

    ''' <summary>
    ''' Shows the profile view. When RuntimeOptions.Closed is set (ShowSplitWindowView2 sets it), it
    ''' first hides the layer panels, gives the waterfall the same height as PictureBox1 and
    ''' switches the view back. Locked stays True afterwards, while the only-layers handler ends
    ''' with it False.
    ''' </summary>
    Private Sub ShowProfileView3(sender As Object, e As System.EventArgs)
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim tform As MainForm = EncoderState.ActiveScanForm

            EncoderState.Flag33 = True
            ShowProfileT.Checked = True
            OnlyLayersT.Checked = False
            SplitWindowT.Checked = False

            RuntimeOptions.Locked = True

            If RuntimeOptions.Closed = True Then
                RuntimeOptions.Closed = False
                RuntimeOptions.Dropped = False
                RuntimeOptions.Locked = True
                tform.lblLayerFile.Visible = False

                tform.picWattefall.Height = tform.PictureBox1.Height
                tform.ResizeMe()

                tform.SplitContainer1.Refresh()
                tform.picLayers.Visible = False
                tform.picLayerG.Visible = False
                tform.Llayers.Visible = False
                tform.Rlayers.Visible = False

                tform.ChangeView()
                tform.picWattefall.Refresh()
            End If
            tform.REDRAW_B()
        End If
        txtM.Focus()
    End Sub

    Private Sub OnProfileIdle(sender As Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Same restore steps as ShowProfileView3, but Flag33 becomes False and Locked is cleared at
    ''' the end, after the restore branch has set it.
    ''' </summary>
    Private Sub ShowOnlyLayersView(sender As Object, e As System.EventArgs)
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim tform As MainForm = EncoderState.ActiveScanForm

            EncoderState.Flag33 = False
            ShowProfileT.Checked = False
            OnlyLayersT.Checked = True
            SplitWindowT.Checked = False
            If RuntimeOptions.Closed = True Then
                RuntimeOptions.Closed = False
                RuntimeOptions.Dropped = False
                RuntimeOptions.Locked = True
                tform.lblLayerFile.Visible = False

                tform.picWattefall.Height = tform.PictureBox1.Height
                tform.ResizeMe()


                tform.SplitContainer1.Refresh()
                tform.picLayers.Visible = False
                tform.picLayerG.Visible = False
                tform.Llayers.Visible = False
                tform.Rlayers.Visible = False

                tform.ChangeView()
                tform.picWattefall.Refresh()
            End If
            RuntimeOptions.Locked = False
            tform.REDRAW_B()
        End If
        txtM.Focus()

    End Sub

    Private Sub OnOnlyLayersIdle(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Sets Closed so the next profile or only-layers command takes its restore branch.
    ''' ShowOnlyBscan runs before the active child is read, and picLayerG is brought to the front
    ''' last, so it ends up above Rlayers.
    ''' </summary>
    Private Sub ShowSplitWindowView2(sender As Object, e As EventArgs)
        RuntimeOptions.Closed = True
        RuntimeOptions.Locked = True
        ShowProfileT.Checked = False
        OnlyLayersT.Checked = False
        SplitWindowT.Checked = True

        ShowOnlyBscan()

        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        EncoderState.Flag33 = True
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim tform As MainForm = EncoderState.ActiveScanForm
            tform.ResizeMe()

            tform.SplitContainer1.Refresh()

            tform.Pal_Ruller.Visible = False
            tform.PalettePicture.Visible = False

            tform.Rlayers.Refresh()

            tform.picLayers.Visible = True
            tform.picLayerG.Visible = True

            tform.Llayers.Visible = True
            tform.Rlayers.Visible = True
            tform.Llayers.Refresh()
            tform.Rlayers.Refresh()
            tform.Rlayers.BringToFront()
            tform.picLayerG.BringToFront()
        End If
        txtM.Focus()
    End Sub


    ''' <summary>
    ''' The range start and view start are reset to 0 before UpdateRulers, so the rulers are rebuilt
    ''' from the new values before the redraw.
    ''' </summary>
    Private Sub UpdateRangeLabels()
        On Error GoTo ExitLined

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim tform As MainForm = EncoderState.ActiveScanForm

            ' UrLabel.Text is used as the item index. A bad index is caught by On Error and leaves
            ' the labels only partly updated. This uses whatever ActiveScanForm the caller last set.
            tform.lblEnd.Text = tform.lstEnd.Items(tform.UrLabel.Text)
            tform.lblStart.Text = 0
            tform.lblRange_start.Text = 0
            tform.lblRange_end.Text = tform.lstRange.Items(tform.UrLabel.Text)
            tform.UpdateRulers()
            tform.REDRAW_B()
        End If
ExitLined:

    End Sub

    Private Sub StartOutlineFromMenu(sender As Object, e As EventArgs) Handles ObjectsToolStripMenuItem.Click
        If Globals.IsReadOnly Then
            MsgBox("Cannot change target while acquiring data in Autoscan mode...", vbOKOnly)
            Me.Cursor = Cursors.Default
        Else
            CallObject()
            StartOutline()
        End If
    End Sub

    ''' <summary>
    ''' Menu version of Multiview. It checks for an active MainForm but, unlike the toolbar button,
    ''' leaves that window's global settings and lblDistCalc unchanged.
    ''' </summary>
    Private Sub ShowMultiviewForActive(sender As Object, e As EventArgs) Handles MultiviewToolStripMenuItem.Click
        EncoderState.ActiveScanForm = ActiveMdiChild

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim tform As MainForm = EncoderState.ActiveScanForm
            CallMultiview()
        End If
    End Sub

    Private Sub RefreshActiveView(sender As Object, e As EventArgs) Handles MarkersToolStripMenuItem.Click
        OpenMarkerDialog()
    End Sub

    ''' <summary>
    ''' Stores the active child without checking its type, so ShowChildSettingsDialog may find a
    ''' form that is not a MainForm, or Nothing.
    ''' </summary>
    Private Sub ApplyActiveChildChanges(sender As Object, e As EventArgs) Handles TopographyToolStripMenuItem.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        ShowChildSettingsDialog()
    End Sub

    Private Sub ToolTip1_Popup(sender As Object, e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup

    End Sub
End Class
End Namespace
