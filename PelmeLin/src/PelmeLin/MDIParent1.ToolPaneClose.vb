' Handlers on the MDI parent that react to dock-pane close buttons, toolbar and menu clicks, and
' switch the active scan window between profile, layers-only and split layouts. Most handlers
' first store Me.ActiveMdiChild in App.Globals.ActiveScanForm and act only when that child is a
' MainForm, then drive it through its own methods (ResizeMe, ChangeView, REDRAW_B) and repaint its
' picWattefall picture. State is shared through App.RuntimeOptions, App.HyperbolaState,
' App.TextSettings and App.Globals, so one handler reads flags another set; for example the
' profile and layers-only handlers undo the split layout only when RuntimeOptions.Closed was set
' by OnSplitWindowSelected. Captions come from App.StringTable.DecodeString, go through
' App.StatusMessages.Show2 and are read back from Value2. Most handlers end by returning focus to
' txtM.
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the search mode from the combo text: mode 0 when the text equals the first item, mode
    ''' 1 when it equals the second, and any other text leaves Mode unchanged. Only mode 1 reads
    ''' txtTraces, and a non-numeric value there makes CLng throw before Dirty and Label are set.
    ''' </summary>
    Public Sub FindLayer()
        If cmbPhaseD.Text = cmbPhaseD.Items(0) Then App.RuntimeOptions.Mode = 0

        If cmbPhaseD.Text = cmbPhaseD.Items(1) Then
            App.RuntimeOptions.Mode = 1
            App.RuntimeOptions.Timestamp = CLng(txtTraces.Text)

        End If

        ' Dirty and Label are set before FindLyerN runs, so that call sees them. GetTempFileName
        ' creates an empty file in the temp folder and returns its path.
        App.RuntimeOptions.Dirty = True
        App.RuntimeOptions.Label = My.Computer.FileSystem.GetTempFileName
        FindLyerN()
    End Sub


    Private Sub OnSpareEventA(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Marks the search as running and swaps the button caption. DoEvents then processes pending
    ''' window messages, so the new caption and focus change take effect before the handler returns.
    ''' </summary>
    Private Sub OnFindLayerClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        App.RuntimeOptions.Running = True
        App.StatusMessages.StatusText = App.StringTable.DecodeString(47090)
        App.StatusMessages.Show2()
        cmdFindL.Text = App.StatusMessages.Value2

        ' Elapsed starts from the Hold value, not from zero.
        App.RuntimeOptions.Elapsed = App.RuntimeOptions.Hold
        cmdFindL.Enabled = True
        txtM.Focus()
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub OnSpareEventB(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Only the dock manager's Close button acts. It hides the whole ToolB. Then, for a MainForm
    ''' child, App.Globals.Short52 chooses the cleanup. With 0 it resets grids, labels and hyperbola
    ''' state, re-enables the tools and may reload the saved layout, then exits early. With 2 it
    ''' closes the first pane of the second dock area. Any value other than 0 falls through to the
    ''' shared re-enable block at the end.
    ''' </summary>
    Private Sub OnToolPaneButtonClicked2(ByVal eventSender As System.Object, ByVal eventArgs As Infragistics.Win.UltraWinDock.PaneButtonEventArgs) Handles ToolB.AfterPaneButtonClick
        Dim IniFile As System.IO.FileStream = Nothing
        Dim sIniFile As String
        sIniFile = App.Globals.InstallFolder & App.StringTable.DecodeString(47451)

        If eventArgs.Button = Infragistics.Win.UltraWinDock.PaneButton.Close Then
            Me.ToolB.Visible = False

            If TypeOf (App.Globals.ActiveScanForm) Is MainForm Then
                Dim I As Short
                Dim ACT1 As MainForm

                ACT1 = CType(App.Globals.ActiveScanForm, MainForm)

                ' Leaves hyperbola mode: clears both grids and the child's labels and resets
                ' LastIndex to 0 before repainting, so the next hyperbola pick starts from an
                ' empty state.
                If App.Globals.Short52 = 0 Then
                    Me.LeftDataGrid.Rows.Clear()
                    Me.DataGrid.Rows.Clear()
                    ACT1.DeleteLabels()
                    ACT1.HypLabel.Text = App.StringTable.DecodeString(12172)

                    App.HyperbolaState.bInHyperbolaMode = False
                    App.HyperbolaState.LastIndex = 0
                    ACT1.picWattefall.Refresh()

                    tbShowWiggle.Enabled = True
                    WiggleTraceToolStripMenuItem.Enabled = True
                    btZoom.Enabled = True

                    ' In mode 2 the child's lblTempF takes this form's Label1 text before
                    ' REDRAW_B, so the redraw uses that caption.
                    If App.HyperbolaState.CurrentMode = 2 Then
                        ACT1.lblTempF.Text = Me.Label1.Text
                        ACT1.REDRAW_B()
                    End If

                    For I = 0 To Velocity.Groups.Count - 1
                        Velocity.Groups(I).Expanded = False
                    Next

                    tbLayers.Enabled = True
                    tsHyperbola.Enabled = True
                    tbStack.Enabled = True
                    tbSkip.Enabled = True
                    btnStitch.Enabled = True
                    btnReverseFile.Enabled = True
                    btnCrop.Enabled = True
                    btnCut.Enabled = True
                    tstNorma.Enabled = True
                    tbSurface.Enabled = True
                    btRulerSettings.Enabled = True
                    tbStack.Enabled = True
                    tbSurface.Enabled = True
                    btZoom.Enabled = True
                    FormatToolStripMenuItem.Enabled = True
                    ZoomToolStripMenuItem.Enabled = True
                    EditMenu.Enabled = True
                    My.Forms.RulersSettings.cmbUnits.Enabled = True
                    My.Forms.RulersSettings.cmbMetrik.Enabled = True
                    App.Globals.Flag33 = True
                    ACT1.picWattefall.Refresh()

                    ' Rebuilds the pane layout only when ShowGrid is set. The XML file is opened
                    ' read-only, and Finally closes it even if LoadFromXML throws. With no Catch,
                    ' that exception still reaches the caller.
                    If App.TextSettings.ShowGrid = True Then
                        Try
                            IniFile = New System.IO.FileStream(sIniFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                            Me.ToolB.LoadFromXML(IniFile)
                            App.StatusMessages.StatusText = App.StringTable.DecodeString(43160)
                            App.StatusMessages.Show2()
                            ' The TreeView pane caption is set after the layout load, so this
                            ' value is the one that remains.
                            Me.ToolB.ControlPanes(TreeView).Text = App.StatusMessages.Value2
                            Dim PN As New Infragistics.Win.UltraWinDock.DockableControlPane
                            ' bInHyperbolaMode was cleared earlier in this branch. While it is
                            ' still False, the first pane of dock area 0 is closed.
                            If App.HyperbolaState.bInHyperbolaMode = False Then
                                PN = CType(ToolB.DockAreas(0).Panes(0), Infragistics.Win.UltraWinDock.DockableControlPane)
                                PN.Closed = True
                            End If
                            Dim CP2 As New Infragistics.Win.UltraWinDock.DockableControlPane
                            ' ToolB was hidden on entry. It is shown again here because the layout
                            ' has been reloaded.
                            Me.ToolB.Visible = True
                            App.TextSettings.ShowGrid = True

                        Finally
                            If IniFile IsNot Nothing Then IniFile.Close()
                        End Try
                    End If

                    txtM.Focus()
                    ' Returning here skips the shared re-enable block below, which this branch has
                    ' already done itself.
                    Exit Sub

                ElseIf App.Globals.Short52 = 2 Then
                    ' Clearing ShowGrid here means a later Short52 = 0 close will not reload the
                    ' layout. Panes(0) of DockAreas(1) needs at least two dock areas to exist.
                    App.TextSettings.ShowGrid = False
                    Dim PN As New Infragistics.Win.UltraWinDock.DockableControlPane
                    PN = CType(Me.ToolB.DockAreas(1).Panes(0), Infragistics.Win.UltraWinDock.DockableControlPane)
                    PN.Closed = True
                    txtM.Focus()
                End If

                tbShowWiggle.Enabled = True
                WiggleTraceToolStripMenuItem.Enabled = True
                tsHyperbola.Enabled = True
                tbStack.Enabled = True
                tbSkip.Enabled = True
                btnStitch.Enabled = True
                btnReverseFile.Enabled = True
                btnCrop.Enabled = True
                btnCut.Enabled = True
                tstNorma.Enabled = True
                tbSurface.Enabled = True
                btRulerSettings.Enabled = True
                tbStack.Enabled = True
                tbSurface.Enabled = True
                btZoom.Enabled = True
                FormatToolStripMenuItem.Enabled = True
                ZoomToolStripMenuItem.Enabled = True
                EditMenu.Enabled = True
                My.Forms.RulersSettings.cmbUnits.Enabled = True
                My.Forms.RulersSettings.cmbMetrik.Enabled = True
                App.Globals.Flag33 = True
                txtM.Focus()
            End If
        End If
    End Sub

    Private Sub OnShowSettingsDialog(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' ActiveScanForm is overwritten with the active MDI child on every call. With no child, or a child
        ' of another type, TypeOf is False and nothing else happens.
        App.Globals.ActiveScanForm = Me.ActiveMdiChild

        ' DonTDraw runs before the modal LayerSettings dialog opens. The dialog result is not
        ' inspected, and focus returns to txtM either way.
        If TypeOf (App.Globals.ActiveScanForm) Is MainForm Then
            DonTDraw()
            Dim acTive1 As MainForm
            acTive1 = CType(App.Globals.ActiveScanForm, MainForm)
            Dim RetVal As System.Windows.Forms.DialogResult = My.Forms.LayerSettings.ShowDialog()
            txtM.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Cancelling the colour dialog changes nothing.
    ''' </summary>
    Private Sub OnPickColor(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnHColor.Click

        App.Globals.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (App.Globals.ActiveScanForm) Is MainForm Then
            Dim ACT1 As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            DonTDraw()

            If ColorSelector.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The channels are stored separately and colorC is rebuilt from them with full
                ' alpha. For example, R=200, G=50, B=10 stores those three values and colorC =
                ' FromArgb(200, 50, 10). Invalidate queues a repaint of the child's picture in
                ' that colour instead of painting at once.
                App.HyperbolaState.rc = ColorSelector.Color.R
                App.HyperbolaState.gc = ColorSelector.Color.G
                App.HyperbolaState.bc = ColorSelector.Color.B
                App.HyperbolaState.colorC = Color.FromArgb(App.HyperbolaState.rc, App.HyperbolaState.gc, App.HyperbolaState.bc)
                btnHColor.BackColor = App.HyperbolaState.colorC
                ACT1.picWattefall.Invalidate()
                txtM.Focus()
            End If
        End If
    End Sub

    Private Sub txtM_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtM.TextChanged


    End Sub

    Private Sub OnSpareEventD(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub


    Private Sub OnFocusTextBox(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        txtM.Focus()
    End Sub

    Private Sub OnToolStripItemClicked2(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ToolStripItemClickedEventArgs)

    End Sub

    Private Sub OnSpareEventE(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Toggles RuntimeOptions.Failed and keeps btnDone in step with it. False becomes True and
    ''' shows the tbLayerOff image. True becomes False, calling DonTDraw first, and shows the btnon
    ''' image. So the first click after start-up, with Failed False, takes the first branch.
    ''' </summary>
    Private Sub ToggleDoneState()

        If App.RuntimeOptions.Failed = False Then
            App.RuntimeOptions.Failed = True
            ' DoEvents runs after the flag flips but before the caption changes, so pending
            ' messages are handled with the new flag value.
            System.Windows.Forms.Application.DoEvents()
            App.StatusMessages.StatusText = App.StringTable.DecodeString(47148)
            App.StatusMessages.Show2()
            btnDone.Text = App.StatusMessages.Value2
            btnDone.Image = tbLayerOff.Image
            txtM.Focus()
        Else
            If App.RuntimeOptions.Failed = True Then

                DonTDraw()

                App.RuntimeOptions.Failed = False
                System.Windows.Forms.Application.DoEvents()
                App.StatusMessages.StatusText = App.StringTable.DecodeString(46435)
                App.StatusMessages.Show2()
                btnDone.Text = App.StatusMessages.Value2

                btnDone.Image = btnon.Image
                txtM.Focus()
            End If
        End If
    End Sub

    Private Sub OnDoneButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ToggleDoneState()

    End Sub

    Private Sub OnSpareMouseEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)

    End Sub

    Private Sub OnSetAcceptButton(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)

        ' Makes Enter on the form click cmdFindL.
        AcceptButton = cmdFindL
    End Sub

    ''' <summary>
    ''' Checks ShowProfileT and unchecks the other two view items, so only one view item is checked.
    ''' Flag33 becomes True and Locked stays True afterwards.
    ''' </summary>
    Private Sub OnShowProfileSelected(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        App.Globals.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (App.Globals.ActiveScanForm) Is MainForm Then
            Dim ACT1 As MainForm
            ACT1 = CType(App.Globals.ActiveScanForm, MainForm)

            App.Globals.Flag33 = True
            ShowProfileT.Checked = True
            OnlyLayersT.Checked = False
            SplitWindowT.Checked = False
            App.RuntimeOptions.Locked = True

            ' Closed is set only by the split-window view. Here it undoes that layout: it hides
            ' the layer panels and label, sizes picWattefall to PictureBox1's height, and calls
            ' ResizeMe and ChangeView. REDRAW_B below runs whether or not this block ran.
            If App.RuntimeOptions.Closed = True Then
                App.RuntimeOptions.Closed = False
                App.RuntimeOptions.Dropped = False
                App.RuntimeOptions.Locked = True
                ACT1.lblLayerFile.Visible = False
                ACT1.picWattefall.Height = ACT1.PictureBox1.Height
                ACT1.ResizeMe()
                ACT1.SplitContainer1.Refresh()
                ACT1.picLayers.Visible = False
                ACT1.picLayerG.Visible = False
                ACT1.Llayers.Visible = False
                ACT1.Rlayers.Visible = False
                ACT1.ChangeView()
                ACT1.picWattefall.Refresh()
            End If

            ACT1.REDRAW_B()
        End If

        txtM.Focus()
    End Sub

    Private Sub OnSpareEventF(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Same restore as the profile view, but Flag33 becomes False and OnlyLayersT is the checked
    ''' item.
    ''' </summary>
    Private Sub OnOnlyLayersSelected(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        App.Globals.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (App.Globals.ActiveScanForm) Is MainForm Then
            Dim ACT1 As MainForm

            ACT1 = CType(App.Globals.ActiveScanForm, MainForm)
            App.Globals.Flag33 = False
            ShowProfileT.Checked = False
            OnlyLayersT.Checked = True
            SplitWindowT.Checked = False

            If App.RuntimeOptions.Closed = True Then
                App.RuntimeOptions.Closed = False
                App.RuntimeOptions.Dropped = False
                App.RuntimeOptions.Locked = True
                ACT1.lblLayerFile.Visible = False
                ACT1.picWattefall.Height = ACT1.PictureBox1.Height
                ACT1.ResizeMe()
                ACT1.SplitContainer1.Refresh()
                ACT1.picLayers.Visible = False
                ACT1.picLayerG.Visible = False
                ACT1.Llayers.Visible = False
                ACT1.Rlayers.Visible = False
                ACT1.ChangeView()
                ACT1.picWattefall.Refresh()
            End If

            ' Locked ends False for this view, even though the restore block sets it True.
            App.RuntimeOptions.Locked = False
            ACT1.REDRAW_B()
        End If

        txtM.Focus()
    End Sub

    Private Sub OnSpareEventG(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    Private Sub OnSpareEventH(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Closed and Locked are set, and ShowOnlyBscan runs, before the active child is checked. So
    ''' the flags change even when no MainForm child is open. Closed is what later tells the other
    ''' two view handlers to undo this layout.
    ''' </summary>
    Private Sub OnSplitWindowSelected(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        App.RuntimeOptions.Closed = True
        App.RuntimeOptions.Locked = True
        ShowProfileT.Checked = False
        OnlyLayersT.Checked = False
        SplitWindowT.Checked = True
        ShowOnlyBscan()
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        App.Globals.Flag33 = True

        If TypeOf (App.Globals.ActiveScanForm) Is MainForm Then
            Dim ACT1 As MainForm
            ACT1 = CType(App.Globals.ActiveScanForm, MainForm)
            ACT1.ResizeMe()
            ACT1.SplitContainer1.Refresh()
            ' Hides the palette and shows the four layer panels. BringToFront puts Rlayers and
            ' then picLayerG on top of their siblings, so picLayerG ends uppermost.
            ACT1.Pal_Ruller.Visible = False
            ACT1.PalettePicture.Visible = False
            ACT1.Rlayers.Refresh()
            ACT1.picLayers.Visible = True
            ACT1.picLayerG.Visible = True
            ACT1.Llayers.Visible = True
            ACT1.Rlayers.Visible = True
            ACT1.Llayers.Refresh()
            ACT1.Rlayers.Refresh()
            ACT1.Rlayers.BringToFront()
            ACT1.picLayerG.BringToFront()
        End If

        txtM.Focus()
    End Sub

    Private Sub OnCallLayersClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsLayers.Click
        CallLayers()
    End Sub

    Private Sub OnRefreshClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BatchToolStripMenuItem.Click
        ConfirmOrShowDialog()

    End Sub

    Private Sub OnShowMainDialog(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MacroToolStripMenuItem.Click

        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        Dim RetVal As System.Windows.Forms.DialogResult = My.Forms.dlgOpenMacro.ShowDialog()

    End Sub


    ''' <summary>
    ''' Opens a project file chosen by the user. The file's folder goes to DisplayAuthor, and its
    ''' name with every occurrence of sI removed goes to DisplayComment. The full path goes to
    ''' BackgroundName. The file tree is then rebuilt through CallNodes, and the pane layout is
    ''' reloaded. Cancelling only returns focus.
    ''' </summary>
    Private Sub OnOpenFileClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OpenProjectToolStripMenuItem.Click
        Dim OFiles As New System.Windows.Forms.OpenFileDialog
        Dim s, n, sI As String
        sI = App.StringTable.DecodeString(54626)
        Dim IniFile As System.IO.FileStream = Nothing
        Dim sIniFile As String
        sIniFile = App.Globals.InstallFolder & App.StringTable.DecodeString(47451)
        ' DisplayTitle is used as the starting folder for the dialog.
        OFiles.InitialDirectory = App.TextSettings.DisplayTitle

        OFiles.Filter = App.StringTable.DecodeString(54643)

        If OFiles.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            s = OFiles.FileName
            App.TextSettings.ShowGrid = True
            App.TextSettings.DisplayAuthor = My.Computer.FileSystem.GetParentPath(s)
            n = My.Computer.FileSystem.GetName(s)
            ' Replace removes sI anywhere in the name, not only at its end.
            App.TextSettings.DisplayComment = n.Replace(sI, "")
            App.ColorSettings.BackgroundName = OFiles.FileName

            Call CallNodes()
            treeFiles.Refresh()

            Try
                IniFile = New System.IO.FileStream(sIniFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ToolB.LoadFromXML(IniFile)
                App.StatusMessages.StatusText = App.StringTable.DecodeString(43160)
                App.StatusMessages.Show2()
                ToolB.ControlPanes(TreeView).Text = App.StatusMessages.Value2
                Dim PN As New Infragistics.Win.UltraWinDock.DockableControlPane

                ' Outside hyperbola mode the first pane of dock area 0 is closed. In hyperbola
                ' mode that pane stays open and the Velocity pane is retitled instead.
                If App.HyperbolaState.bInHyperbolaMode = False Then
                    PN = CType(ToolB.DockAreas(0).Panes(0), Infragistics.Win.UltraWinDock.DockableControlPane)
                    PN.Closed = True
                Else
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(43145)
                    App.StatusMessages.Show2()
                    ToolB.ControlPanes(Velocity).Text = App.StatusMessages.Value2
                End If

                ' TreeView's first group is captioned with the name computed above, so Groups(0)
                ' must exist after the layout load.
                TreeView.Groups(0).Text = App.TextSettings.DisplayComment
                Me.ToolB.Visible = True
                App.TextSettings.ShowGrid = True
            Finally

                If IniFile IsNot Nothing Then
                    IniFile.Close()
                End If
            End Try
        End If

        txtM.Focus()
    End Sub

    ''' <summary>
    ''' Linear search of lstFiles for _selectedFileName. _confirmOverwrite is reset first, so it
    ''' reflects only this call. It becomes True on the first exact match and the loop stops there.
    ''' An empty list leaves it False.
    ''' </summary>
    Private Sub FindFileInList()
        Dim sTemp As String
        Dim cF As Integer = lstFiles.Items.Count
        _confirmOverwrite = False

        For I As Integer = 0 To cF - 1
            sTemp = lstFiles.Items(I).ToString
            If _selectedFileName = sTemp Then
                _confirmOverwrite = True
                Exit For


            End If
        Next I

    End Sub


End Class
End Namespace
