Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This handler does not reload ActiveScanForm from ActiveMdiChild. It acts on whichever child was last
    ''' stored there.
    ''' </summary>
    Private Sub SelectLayerColor(sender As Object, e As System.EventArgs) Handles btnLayerColor.Click
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm
            ' The layer index is refreshed before the colour dialog opens and before the R, G and
            ' B arrays are indexed by RuntimeOptions.Height.
            Call GetSelectedLayer_Index()
            Dim dr = ColorSelector.ShowDialog()
            If dr = Windows.Forms.DialogResult.OK Then
                ' The chosen colour is stored per layer as separate R, G and B components in three
                ' parallel arrays.
                RuntimeOptions.Lookup(RuntimeOptions.Height) = ColorSelector.Color.R
                RuntimeOptions.Table(RuntimeOptions.Height) = ColorSelector.Color.G
                RuntimeOptions.Scratch(RuntimeOptions.Height) = ColorSelector.Color.B
                Dim c As Color = Color.FromArgb(RuntimeOptions.Lookup(RuntimeOptions.Height), RuntimeOptions.Table(RuntimeOptions.Height), RuntimeOptions.Scratch(RuntimeOptions.Height))
                picColor.BackColor = c
                ' The swatch is drawn into a 14x14 bitmap and used as the button icon, so the
                ' button shows the current layer colour.
                Dim bmp As Bitmap = New Bitmap(14, 14)
                Me.picColor.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                Dim oldImage As Image = btnLayerColor.Image
                btnLayerColor.Image = bmp
                If oldImage IsNot Nothing Then oldImage.Dispose()

            End If
        End If
    End Sub

    Private Sub ShowCustomReport(sender As Object, e As System.EventArgs) Handles btnReporter.Click
        EncoderState.ActiveScanForm = ActiveMdiChild

        Dim drs As System.Windows.Forms.DialogResult
        drs = My.Forms.CustomReport.ShowDialog
    End Sub

    Private Sub BeginTraceDrag(sender As Object, e As System.EventArgs) Handles RemoveSection_b.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm
            DonTDraw()
            ' When Closed is set, the layer panels are hidden before drag mode starts. The
            ' waterfall height is set before ResizeMe so the resize uses the new height.
            If RuntimeOptions.Closed = True Then
                RuntimeOptions.Closed = False
                RuntimeOptions.Dropped = False
                RuntimeOptions.Locked = True
                ChildMN.lblLayerFile.Visible = False
                ChildMN.picWattefall.Height = ChildMN.PictureBox1.Height
                ChildMN.ResizeMe()
                ChildMN.SplitContainer1.Refresh()
                ChildMN.picLayers.Visible = False
                ChildMN.picLayerG.Visible = False
                ChildMN.Llayers.Visible = False
                ChildMN.Rlayers.Visible = False
                ChildMN.ChangeView()
                ChildMN.picWattefall.Refresh()
            End If
            RuntimeOptions.Anchor = -100
            RuntimeOptions.Ready = True
            ' The layer selector stays disabled while the drag mode is active.
            cmbLayersN.Enabled = False
            ChildMN.picWattefall.Cursor = Cursors.SizeWE
            RuntimeOptions.Connected = True
            RuntimeOptions.Failed = False
            ' Focus moves to txtM so arrow keys keep reaching the scroll handler.
            Dim bl As Boolean = txtM.Focus
        Else

        End If
    End Sub

    Private Sub SetHandCursor(sender As Object, e As System.EventArgs) Handles btnLayerColor.MouseEnter
        Me.Cursor = Cursors.Hand

    End Sub

    Private Sub SetDefaultCursor(sender As Object, e As System.EventArgs) Handles btnLayerColor.MouseLeave
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub cmbLayersN_Click(sender As Object, e As System.EventArgs) Handles cmbLayersN.Click

    End Sub

    Private Sub RefreshLayerColorAndVelocity(sender As Object, e As System.EventArgs) Handles cmbLayersN.SelectedIndexChanged
        ' Any runtime error in this handler is skipped and execution continues, so a bad layer
        ' index still reaches the focus reset at the end.
        On Error Resume Next
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm
            Call GetSelectedLayer_Index()
            ChildMN.picWattefall.Refresh()
            ' Pending window messages are processed here, so other queued events can run before
            ' the colour is read.
            Application.DoEvents()
            Dim c As Color = Color.FromArgb(RuntimeOptions.Lookup(RuntimeOptions.Height), RuntimeOptions.Table(RuntimeOptions.Height), RuntimeOptions.Scratch(RuntimeOptions.Height))
            picColor.BackColor = c
            Dim bmp As Bitmap = New Bitmap(14, 14)
            Me.picColor.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            btnLayerColor.Image = bmp
            StatusMessages.StatusText = StringTable.DecodeString(43145)
            StatusMessages.Show2()
            VelocityLabel.Text = StatusMessages.Value2 & StringTable.DecodeString(54611) & CStr(RuntimeOptions.Levels(RuntimeOptions.Height))
        End If
        ' Focus goes back to txtM because its KeyDown handler drives the arrow-key scrolling.
        Me.txtM.Focus()

    End Sub

    Private Sub cmbLayersN_TextChanged(sender As Object, e As System.EventArgs) Handles cmbLayersN.TextChanged

    End Sub

    Private Sub HandleArrowKeyNavigation(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtM.KeyDown
        EncoderState.ActiveScanForm = ActiveMdiChild

        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm

            If e.KeyCode = Keys.Right Then

                ' ScanViewMode picks the control the arrows drive: 0 is HorizontalScroll, 1 is HS_Wigg
                ' and 2 is HSTrace.
                If EncoderState.ScanViewMode = 0 Then
                    If ChildMN.HorizontalScroll.Enabled = False Then Exit Sub
                    ' Each Right press moves a quarter of the scan count shown in lblScansBscan.
                    ' For example, with 400 scans and a value of 950 on a maximum of 1000, 950 +
                    ' 100 is clamped to 1000.
                    Dim NewPos As Long = (ChildMN.HorizontalScroll.Value + CDbl(ChildMN.lblScansBscan.Text) / 4)
                    If NewPos < ChildMN.HorizontalScroll.Maximum Then
                    Else
                        NewPos = ChildMN.HorizontalScroll.Maximum
                    End If

                    ChildMN.HorizontalScroll.Value = NewPos
                    ChildMN.HS_Change()

                End If
                If EncoderState.ScanViewMode = 1 Then

                    If ChildMN.HS_Wigg.Enabled = False Then Exit Sub
                    Dim NewPos As Long = ChildMN.HS_Wigg.Value + 1
                    If NewPos < ChildMN.HS_Wigg.Maximum Then
                    Else
                        NewPos = ChildMN.HS_Wigg.Maximum
                    End If

                    ChildMN.HS_Wigg.Value = NewPos
                    ChildMN.UppdateWiggle()

                End If
                If EncoderState.ScanViewMode = 2 Then
                    ' HSTrace has no Enabled check, and no redraw is called after the value
                    ' changes.
                    Dim NewPos As Long = ChildMN.HSTrace.Value + 1
                    If NewPos < ChildMN.HSTrace.Maximum Then
                    Else
                        NewPos = ChildMN.HSTrace.Maximum
                    End If
                    ChildMN.HSTrace.Value = NewPos

                End If

            End If

            If e.KeyCode = Keys.Left Then
                If EncoderState.ScanViewMode = 0 Then
                    If ChildMN.HorizontalScroll.Enabled = False Then Exit Sub

                    ' Any result of zero or below snaps to the scrollbar Minimum rather than to
                    ' zero.
                    Dim NewPos As Long = (ChildMN.HorizontalScroll.Value - CDbl(ChildMN.lblScansBscan.Text) / 4)
                    If NewPos > 0 Then
                    Else
                        NewPos = ChildMN.HorizontalScroll.Minimum
                    End If

                    ChildMN.HorizontalScroll.Value = NewPos
                    ChildMN.HS_Change()

                End If
                If EncoderState.ScanViewMode = 1 Then
                    If ChildMN.HS_Wigg.Enabled = False Then Exit Sub

                    ' On HS_Wigg, Left steps back ten positions while Right steps forward one.
                    Dim NewPos As Long = ChildMN.HS_Wigg.Value - 10
                    If NewPos > 0 Then
                    Else
                        NewPos = ChildMN.HS_Wigg.Minimum
                    End If

                    ChildMN.HS_Wigg.Value = NewPos
                    ChildMN.UppdateWiggle()

                End If
                If EncoderState.ScanViewMode = 2 Then
                    Dim NewPos As Long = ChildMN.HSTrace.Value - 1
                    If NewPos > 0 Then
                    Else
                        NewPos = ChildMN.HSTrace.Minimum
                    End If
                    ChildMN.HSTrace.Value = NewPos

                End If

            End If
        End If


        ' RealMulti children scroll through the My.Forms.RealMultiView default instance. The step
        ' is AppSettings.nn / 4.
        If TypeOf (EncoderState.ActiveScanForm) Is RealMulti Then
            If e.KeyCode = Keys.Right Then
                If My.Forms.RealMultiView.HS.Enabled = False Then Exit Sub

                Dim NewPos As Long = (My.Forms.RealMultiView.HS.Value + AppSettings.nn / 4)
                If NewPos < My.Forms.RealMultiView.HS.Maximum Then
                Else
                    NewPos = My.Forms.RealMultiView.HS.Maximum
                End If

                My.Forms.RealMultiView.HS.Value = NewPos
                My.Forms.RealMultiView.HS_Change()
            End If

            If e.KeyCode = Keys.Left Then
                If My.Forms.RealMultiView.HS.Enabled = False Then Exit Sub

                Dim NewPos As Long = (My.Forms.RealMultiView.HS.Value - AppSettings.nn / 4)
                If NewPos > 0 Then
                Else
                    NewPos = My.Forms.RealMultiView.HS.Minimum
                End If

                My.Forms.RealMultiView.HS.Value = NewPos
                My.Forms.RealMultiView.HS_Change()
            End If
        End If


    End Sub

    Private Sub ToggleHorizontalCrop(sender As Object, e As System.EventArgs) Handles HorCropToolStripMenuItem.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        ' btnCut is unchecked so only one crop mode is shown as checked.
        If Me.btnCut.Checked = True Then Me.btnCut.Checked = False
        Me.HorizontalCropButton.Checked = True
        Call CallGorCrop()

    End Sub

    Private Sub OnTraceViewClick(sender As Object, e As System.EventArgs) Handles btnShowA.Click
        ShowTraceViewOnly()
    End Sub

    Private Sub ShowAmplitudeDialog(sender As Object, e As System.EventArgs)
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm
            ' Both dialog fields start from the child's lblAmScans text.
            My.Forms.SaveAsDat.lblSpAm.Text = ChildMN.lblAmScans.Text
            My.Forms.SaveAsDat.txtAmTr.Text = ChildMN.lblAmScans.Text
            Dim aa = My.Forms.SaveAsDat.ShowDialog(Me)
        End If

    End Sub

    Private Sub OpenFileAndCreateForm(sender As Object, e As System.EventArgs)
        OpenDialog.Filter = StringTable.DecodeString(57105)
        OpenDialog.FileName = ""
        OpenDialog.Multiselect = False
        ' LoadSucceeded is cleared before the dialog opens, so a cancelled or failed load never creates a
        ' new window.
        EncoderState.LoadSucceeded = False
        Dim dr = OpenDialog.ShowDialog
        If dr = Windows.Forms.DialogResult.OK Then

            If OpenDialog.FileName <> "" Then
                Dim s As String
                s = OpenDialog.FileName
                EncoderState.OpenedFilePath = s
                EncoderState.InputFilePath = s
                ' GetTempFileName creates an empty file on disk and returns its path.
                EncoderState.WorkFilePath = My.Computer.FileSystem.GetTempFileName
                Call ReportDataLoader.LoadReportData()

            End If

        End If

        ' A child window is created only when the load sets LoadSucceeded to True.
        If EncoderState.LoadSucceeded = True Then

            EncoderState.FileChannelCount = 1
            EncoderState.LastOpenedChildForm = New MainForm

            EncoderState.LastOpenedChildForm.MdiParent = Me

            ' The window title is the file name without its folder.
            EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

            EncoderState.LastOpenedChildForm.Show()
            Me.BringToFront()

            ' Kill raises an error if the named file no longer exists.
            If EncoderState.ReadOnlyCopyPath <> "" Then
                Kill(EncoderState.ReadOnlyCopyPath)
            End If

            ' The menus and both toolbars are enabled once a file has loaded.
            MenuStrip.Enabled = True
            ToolStrip.Enabled = True
            ToolStrip2.Enabled = True
        End If

    End Sub

    Private Sub HandleNoOpLoad(sender As Object, e As System.EventArgs)
    End Sub

    Sub EnterZoom()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm

            ' When lblZoom shows this string, every toolbar item is disabled. Only opening a file,
            ' zoom and the scan display are turned back on.
            If ChildMN.lblZoom.Text = StringTable.DecodeString(9950) Then
                For Each tool As ToolStripItem In ToolStrip.Items
                    tool.Enabled = False
                Next
                For Each tool As ToolStripItem In ToolStrip2.Items
                    tool.Enabled = False
                Next

                OpenNewFile.Enabled = True
                btZoom.Enabled = True
                ScanDisplayButton.Enabled = True
                ProjectToolStripMenuItem.Enabled = False
                ToolsMenu.Enabled = False
                ViewMenu.Enabled = False
                EditMenu.Enabled = False
                FormatToolStripMenuItem.Enabled = False
                AnalysisToolStripMenuItem.Enabled = False
                Create3DToolStripMenuItem.Enabled = False
                SaveToolStripMenuItem.Enabled = False
                tsSaveAs.Enabled = False
                SaveBatchToolStripMenuItem.Enabled = False
                PrintToolStripMenuItem.Enabled = False
                GoogleEarthToolStripMenuItem.Enabled = False
            End If
        End If
    End Sub

    Sub BScanAScan_BScanView()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm
            If ChildMN.lblWigg.Text = StringTable.DecodeString(12172) Then

                For Each tool As ToolStripItem In ToolStrip.Items
                    tool.Enabled = True
                Next


                ' The strip itself is enabled first, because its items cannot be used while their
                ' owner is disabled.
                ToolStrip2.Enabled = True
                For Each tool As ToolStripItem In ToolStrip2.Items
                    tool.Enabled = True
                Next
                ToolStrip2.Refresh()

                ' Hyperbola and velocity analysis stay off while LayerLabel shows this string.
                If ChildMN.LayerLabel.Text = StringTable.DecodeString(9950) Then
                    tsHyperbola.Enabled = False
                    VelocityAnalysisToolStripMenuItem1.Enabled = False
                Else
                    tsHyperbola.Enabled = True
                    VelocityAnalysisToolStripMenuItem1.Enabled = True
                End If
                ' Layer tools stay off while HypLabel shows this string.
                If ChildMN.HypLabel.Text = StringTable.DecodeString(9950) Then
                    tbLayers.Enabled = False
                    tsLayers.Enabled = False
                Else
                    tbLayers.Enabled = True
                    tsLayers.Enabled = True
                End If

                ProjectToolStripMenuItem.Enabled = True
                MultiviewToolStripMenuItem.Enabled = True
                tsSaveAs.Enabled = True
                SaveBatchToolStripMenuItem.Enabled = True
                PrintToolStripMenuItem.Enabled = True
                GoogleEarthToolStripMenuItem.Enabled = True
                JoinToolStripMenuItem.Enabled = True
                CutToolStripMenuItem.Enabled = True
                CropToolStripMenuItem.Enabled = True
                HorCropToolStripMenuItem.Enabled = True
                NormalizationToolStripMenuItem.Enabled = True
                tsTime2Dist.Enabled = True
                MarkersToolStripMenuItem.Enabled = True
                ObjectsToolStripMenuItem.Enabled = True
                EnvelopeToolStripMenuItem.Enabled = True
                PaletteToolStripMenuItem.Enabled = True
                ZoomToolStripMenuItem.Enabled = True
                PartialToolStripMenuItem.Enabled = True
                CoordinatesToolStripMenuItem.Enabled = True
                FormatToolStripMenuItem.Enabled = True
                EditMenu.Enabled = True
                RenameProjectToolStripMenuItem.Enabled = True
                FFTToolStripMenuItem.Enabled = True
            End If


        End If
    End Sub

    Sub ToolView_Wiggl()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ChildMN As MainForm = EncoderState.ActiveScanForm
            ' In this state only the listed buttons stay usable, and the editing menus are
            ' switched off. ToolStrip2 is left as it was.
            If ChildMN.lblWigg.Text = StringTable.DecodeString(9950) Then
                For Each tool As ToolStripItem In ToolStrip.Items
                    tool.Enabled = False
                Next

                OpenNewFile.Enabled = True
                SaveToolStripButton.Enabled = True
                ScanDisplayButton.Enabled = True
                ToolStripButton4.Enabled = True
                bnSettings.Enabled = True
                btRulerSettings.Enabled = True
                tbFileInfo.Enabled = True
                tbShowAscan1.Enabled = True
                tbShowAscan2.Enabled = True
                btnShowA.Enabled = True
                tbShowWiggle.Enabled = True
                UndoButton.Enabled = True
                RedoButton.Enabled = True
                tbSkip.Enabled = True
                btnReverseFile.Enabled = True
                btnPointInfo.Enabled = True
                btnFFT.Enabled = True
                HelpToolStripButton.Enabled = True

                tsHyperbola.Enabled = False
                tbLayers.Enabled = False
                tsEnvelope.Enabled = False

                ProjectToolStripMenuItem.Enabled = False
                MultiviewToolStripMenuItem.Enabled = False
                tsSaveAs.Enabled = False
                SaveBatchToolStripMenuItem.Enabled = False
                PrintToolStripMenuItem.Enabled = False
                GoogleEarthToolStripMenuItem.Enabled = False
                JoinToolStripMenuItem.Enabled = False
                CutToolStripMenuItem.Enabled = False
                CropToolStripMenuItem.Enabled = False
                HorCropToolStripMenuItem.Enabled = False
                NormalizationToolStripMenuItem.Enabled = False
                tsTime2Dist.Enabled = False
                MarkersToolStripMenuItem.Enabled = False
                ObjectsToolStripMenuItem.Enabled = False
                VelocityAnalysisToolStripMenuItem1.Enabled = False
                EnvelopeToolStripMenuItem.Enabled = False
                tsLayers.Enabled = False
                PaletteToolStripMenuItem.Enabled = False
                ZoomToolStripMenuItem.Enabled = False
                PartialToolStripMenuItem.Enabled = False
                CoordinatesToolStripMenuItem.Enabled = False
            End If


        End If
    End Sub

End Class
End Namespace
