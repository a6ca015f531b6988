' Switches the MDI parent's toolbars and menus between working modes and drives measurement and
' layer actions on the active scan child. The mode methods (hyperbola, layers, object) each
' disable a fixed set of controls. BackFromZoom, NoLayersNoHypView and ShowAllTools enable them
' again, each over a different scope. Most handlers first copy ActiveMdiChild into
' EncoderState.ActiveScanForm and do nothing unless it is a MainForm. Distance measurement is a
' two-state flag kept as the text "1" or "OFF" in the child's lblDistCalc. Layer state lives in
' the RuntimeOptions arrays: InitLayersAndColors sizes and fills them, and GetSelectedLayer_Index
' searches them, so it needs the init to have run first.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinDock.DockAreaPane
Imports QlmLicenseLib
Imports MathLibX
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits Form

#Region " Auxiliary Functions/Subs "
    ''' <summary>
    ''' Restores tools only once the child's lblZoom reads "OFF". While zoom is still on, nothing
    ''' changes and btZoom stays checked. Only the top-level menus are enabled here; their drop-down
    ''' entries keep whatever state they had, unlike ShowAllTools.
    ''' </summary>
    Public Sub BackFromZoom()
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim acChildForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            If acChildForm.lblZoom.Text = "OFF" Then
                For Each item As ToolStripItem In ToolStrip.Items
                    item.Enabled = True
                Next
                For Each item As ToolStripItem In ToolStrip2.Items
                    item.Enabled = True
                Next
                ProjectToolStripMenuItem.Enabled = True
                ToolsMenu.Enabled = True
                ViewMenu.Enabled = True
                EditMenu.Enabled = True
                FormatToolStripMenuItem.Enabled = True
                AnalysisToolStripMenuItem.Enabled = True
                Create3DToolStripMenuItem.Enabled = True
                SaveToolStripMenuItem.Enabled = True
                tsSaveAs.Enabled = True
                SaveBatchToolStripMenuItem.Enabled = True
                PrintToolStripMenuItem.Enabled = True
                GoogleEarthToolStripMenuItem.Enabled = True
                btZoom.Checked = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Enables the broadest set in this file: both tool strips with every item, the menu strip, the
    ''' listed menus and every drop-down entry under them. It is the full reset after any of the
    ''' mode methods.
    ''' </summary>
    Public Sub ShowAllTools()
        ToolStrip.Enabled = True
        For Each item As ToolStripItem In ToolStrip.Items
            item.Enabled = True
        Next

        ToolStrip2.Enabled = True
        For Each item As ToolStripItem In ToolStrip2.Items
            item.Enabled = True
        Next
        MenuStrip.Enabled = True
        FormatToolStripMenuItem.Enabled = True
        ProjectToolStripMenuItem.Enabled = True
        ViewMenu.Enabled = True
        EditMenu.Enabled = True
        AnalysisToolStripMenuItem.Enabled = True
        Create3DToolStripMenuItem.Enabled = True
        ToolsMenu.Enabled = True
        ' Each loop types its entries as ToolStripMenuItem, so these drop-down collections are
        ' expected to hold only menu items.
        For Each item As ToolStripMenuItem In ToolsMenu.DropDownItems
            item.Enabled = True
        Next
        For Each item As ToolStripMenuItem In ViewMenu.DropDownItems
            item.Enabled = True
        Next
        For Each item As ToolStripMenuItem In FormatToolStripMenuItem.DropDownItems
            item.Enabled = True
        Next
        For Each item As ToolStripMenuItem In AnalysisToolStripMenuItem.DropDownItems
            item.Enabled = True
        Next



        For Each item As ToolStripMenuItem In Create3DToolStripMenuItem.DropDownItems
            item.Enabled = True
        Next

        For Each item As ToolStripMenuItem In EditMenu.DropDownItems
            item.Enabled = True
        Next
        For Each item As ToolStripMenuItem In ProjectToolStripMenuItem.DropDownItems
            item.Enabled = True
        Next

    End Sub

    ''' <summary>
    ''' The controls are disabled before the layout file is checked. If Tools.xml is absent, the
    ''' method leaves with tools disabled but without showing the dock pane, enabling Velocity or
    ''' setting lblFN.
    ''' </summary>
    Public Sub InHyperbolaMode()

        tbBath.Enabled = False
        tbMacro.Enabled = False
        btnShowA.Enabled = False
        HorizontalCropButton.Enabled = False
        tstMultiview.Enabled = False
        tbShowWiggle.Enabled = False
        WiggleTraceToolStripMenuItem.Enabled = False
        btZoom.Enabled = False
        tbLayers.Enabled = False
        tsLayers.Enabled = False
        btnStitch.Enabled = False
        tbSkip.Enabled = False
        btnCut.Enabled = False
        btnCrop.Enabled = False
        tstNorma.Enabled = False
        btnReverseFile.Enabled = False
        tbSurface.Enabled = False
        tbStack.Enabled = False
        FormatToolStripMenuItem.Enabled = False
        ZoomToolStripMenuItem.Enabled = False
        EditMenu.Enabled = False
        ' These combo boxes sit on a separate settings form. NoLayersNoHypView does not enable
        ' them again.
        My.Forms.RulersSettings.cmbUnits.Enabled = False
        My.Forms.RulersSettings.cmbMetrik.Enabled = False
        Dim acControlPane As DockableControlPane
        Dim acStream As FileStream = Nothing
        Dim toolsFile As String = EncoderState.InstallFolder + "\Tools.xml"
        If Not File.Exists(toolsFile) Then Exit Sub
        ' There is no Catch, so an exception from opening or loading the layout goes to the caller
        ' after Finally has closed the stream.
        Try
            acStream = New FileStream(toolsFile, FileMode.Open, FileAccess.Read)
            ToolB.LoadFromXML(acStream)
            acControlPane = New DockableControlPane
            ' Takes the first pane of the group in dock area 1 of the freshly loaded layout and
            ' closes it. This relies on Tools.xml defining at least two dock areas, the second
            ' being a group pane with at least one pane.
            acControlPane = CType(CType(ToolB.DockAreas(1), DockableGroupPane).Panes(0), DockableControlPane)
            acControlPane.Closed = True
            ToolB.Visible = True
            ToolB.PinAll()

            Velocity.Enabled = True
            ' Shows only the file name part of OpenedFilePath, without its folder.
            lblFN.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Finally
            If Not (acStream Is Nothing) Then
                acStream.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Unlike InHyperbolaMode, this disables tsHyperbola and leaves tbLayers and tsLayers alone. It
    ''' loads no layout.
    ''' </summary>
    Public Sub InLayersMode()
        tsHyperbola.Enabled = False
        tbShowWiggle.Enabled = False
        WiggleTraceToolStripMenuItem.Enabled = False
        btZoom.Enabled = False
        tbStack.Enabled = False
        tbSkip.Enabled = False
        btnStitch.Enabled = False
        btnReverseFile.Enabled = False
        btnCrop.Enabled = False
        btnCut.Enabled = False
        tstNorma.Enabled = False
        tbSurface.Enabled = False
        btRulerSettings.Enabled = False
        FormatToolStripMenuItem.Enabled = False
        ZoomToolStripMenuItem.Enabled = False
        tstMultiview.Enabled = False
        btnShowA.Enabled = False
        HorizontalCropButton.Enabled = False
        tsResampling.Enabled = False
        tbBath.Enabled = False
        tbMacro.Enabled = False
        tsTime2Dist.Enabled = False
        tsObjects.Enabled = False
        EditMenu.Enabled = False

    End Sub
    ''' <summary>
    ''' Enables the union of what InLayersMode and InHyperbolaMode turn off, and hides the
    ''' toolLayers strip. It does not touch tsHyperbola, tsLayers or the RulersSettings combo boxes,
    ''' so those stay as the mode methods left them.
    ''' </summary>
    Public Sub NoLayersNoHypView()
        btZoom.Enabled = True
        tbShowWiggle.Enabled = True
        WiggleTraceToolStripMenuItem.Enabled = True
        tbStack.Enabled = True
        tbSkip.Enabled = True
        btnStitch.Enabled = True
        btnReverseFile.Enabled = True
        btnCrop.Enabled = True
        btnCut.Enabled = True
        tstNorma.Enabled = True
        tbSurface.Enabled = True
        btRulerSettings.Enabled = True
        ' tbStack and tbSurface are already enabled a few lines above; repeating them has no
        ' further effect.
        tbStack.Enabled = True
        tbSurface.Enabled = True
        FormatToolStripMenuItem.Enabled = True
        ZoomToolStripMenuItem.Enabled = True
        EditMenu.Enabled = True
        toolLayers.Visible = False
        tbLayers.Enabled = True
        btnShowA.Enabled = True
        tsResampling.Enabled = True
        tstMultiview.Enabled = True
        tsTime2Dist.Enabled = True
        HorizontalCropButton.Enabled = True
        tsObjects.Enabled = True
        tbBath.Enabled = True
        tbMacro.Enabled = True
    End Sub

    Private Sub OnToolStripItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles toolLayers.ItemClicked


    End Sub

    Private Sub InitLayersAndColors(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelAll.Click
        ' ActiveScanForm is not refreshed from ActiveMdiChild here, so this acts on whichever child the
        ' last handler stored.
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim acChildForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            Dim i As Short
            Dim acActiveProfLen As Long
            ' The trace count sets the column bound of Matrix and Grid below.
            acActiveProfLen = EncoderState.TotalTraceCount
            cmbLayersN.Items.Clear()
            ' Leaves the combo with a single entry, named the same way as Names(0) below.
            Dim newItem As Integer = cmbLayersN.Items.Add(ParLayer & 1)
            cmbLayersN.Text = ParLayer & 1
            RuntimeOptions.Offset = 1
            ' ReDim without Preserve drops any earlier layer data. Rows run 0..99 and columns
            ' 0..TotalTraceCount inclusive, so there is one more column than TotalTraceCount.
            ReDim RuntimeOptions.Matrix(99, acActiveProfLen)
            ' Column 0 of every row is set to -100 first. Row 0 is then set to 0 after the loops,
            ' so only layer 1 starts with 0 there.
            For i = 0 To 99
                RuntimeOptions.Matrix(i, 0) = -100
            Next i
            ReDim RuntimeOptions.Grid(99, acActiveProfLen)
            ReDim RuntimeOptions.Levels(99)
            ReDim RuntimeOptions.Names(99)
            ' In VB, 1 / 2 is floating division, so this is a square root. For example, Wavelength
            ' 3E8 and Factor08 9 give f = 3E8 / 3 * 1E-9 = 0.1. Every layer gets this same
            ' starting level.
            Dim f As Single = (HyperbolaState.Wavelength / Math.Pow(EncoderState.Factor08, 1 / 2)) * 10 ^ -9
            For i = 0 To 99
                ' The + binds tighter than &, so i + 1 is computed first. For i = 0 the name is
                ' ParLayer followed by "1", matching the combo entry.
                RuntimeOptions.Names(i) = ParLayer & i + 1
                RuntimeOptions.Levels(i) = Format(f, ParFramat) 'Defines initial velocity (m/ns)
            Next i
            ReDim RuntimeOptions.Durations(99)
            RuntimeOptions.Matrix(0, 0) = 0
            RuntimeOptions.Anchor = -100
            ' Codes is shrunk to a single element, and Height is reset so layer index 0 is
            ' current.
            ReDim RuntimeOptions.Codes(0)
            RuntimeOptions.Height = 0
            RuntimeOptions.Height = 0
            'Picbox Color for Layer Color
            Dim c As Color
            ' Lookup(0), Table(0) and Scratch(0) become the red, green and blue of layer 1's
            ' colour. Each must lie in 0..255, or FromArgb throws ArgumentException.
            c = System.Drawing.Color.FromArgb(RuntimeOptions.Lookup(0), RuntimeOptions.Table(0), RuntimeOptions.Scratch(0))
            picColor.BackColor = c
            ' The colour box is rendered into a 14×14 bitmap so the layer-colour button shows the
            ' same swatch.
            Dim backbuffer As Bitmap = New Bitmap(14, 14)
            picColor.DrawToBitmap(backbuffer, New Rectangle(0, 0, backbuffer.Width, backbuffer.Height))
            btnLayerColor.Image = backbuffer

            StatusMessages.StatusText = "Layers deleted"
            StatusMessages.Show2()

            ' Shows layer 1's starting level, the value just written to Levels(0).
            VelocityLabel.Text = StatusMessages.Value2 & ", Layer 1 => " & RuntimeOptions.Levels(0)
            ' Repaints the child view so the cleared layers disappear at once.
            acChildForm.picWattefall.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Turns distance measurement off before opening the modal view dialog, and passes it the
    ''' child's B-scan label text. The dialog result is not used.
    ''' </summary>
    Private Sub OpenDistanceCalcDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click

        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim Frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            Frm.lblDistCalc.Text = "OFF"
            My.Forms.ViewNew.lblTr.Text = Frm.lblScansBscan.Text
            Dim result As DialogResult = My.Forms.ViewNew.ShowDialog()


        End If
    End Sub

    ''' <summary>
    ''' GetGlobalSettings runs before the flags change. Depth mode is then set by writing 1 into
    ''' lblDoDepth, and measurement is turned off.
    ''' </summary>
    Private Sub SetDepthMode(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tspDepth.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim acChildForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            Call acChildForm.GetGlobalSettings()
            acChildForm.lblDistCalc.Text = "OFF"
            acChildForm.lblDoDepth.Text = 1
            tspDepth.Checked = True
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Toggles the lblDistCalc flag. The Exit Sub after switching off is needed: without it the
    ''' second If would see "OFF" and switch it straight back on. Any text other than "1" or "OFF"
    ''' leaves the flag alone.
    ''' </summary>
    Private Sub ToggleDistanceCalcWithButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click

        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim Frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            Call Frm.GetGlobalSettings()
            If Frm.lblDistCalc.Text = "1" Then
                Frm.lblDistCalc.Text = "OFF"
                ToolStripButton5.Checked = False
                Frm.picWattefall.Refresh()
                Exit Sub
            End If
            If Frm.lblDistCalc.Text = "OFF" Then
                ' The integer 1 is converted to the text "1", which the first test reads on the
                ' next click.
                Frm.lblDistCalc.Text = 1
                ToolStripButton5.Checked = True
                ' Turning measurement on also ends point-info decibel mode and closes its dialog,
                ' so the two modes are never active together.
                If SignalBuffers.UseDecibels Then
                    btnPointInfo.Checked = False
                    SignalBuffers.UseDecibels = False
                    My.Forms.dlgPointInfo.Close()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Has the same toggle logic as ToggleDistanceCalcWithButton. It skips GetGlobalSettings and
    ''' leaves ToolStripButton5's checked state as it is. No Handles clause is attached, so it runs
    ''' only when called or wired elsewhere.
    ''' </summary>
    Private Sub ResetDistanceCalc(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EncoderState.ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim Frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            If Frm.lblDistCalc.Text = "1" Then
                Frm.lblDistCalc.Text = "OFF"
                Frm.picWattefall.Refresh()
                Exit Sub
            End If
            If Frm.lblDistCalc.Text = "OFF" Then
                Frm.lblDistCalc.Text = 1
                If SignalBuffers.UseDecibels Then
                    btnPointInfo.Checked = False
                    SignalBuffers.UseDecibels = False
                    My.Forms.dlgPointInfo.Close()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The menu counterpart of SetDepthMode. It sets the same two child labels but neither calls
    ''' GetGlobalSettings nor checks tspDepth.
    ''' </summary>
    Private Sub ResetDistanceLabels(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DepthToolStripMenuItem.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim acChildForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

            acChildForm.lblDistCalc.Text = "OFF"
            acChildForm.lblDoDepth.Text = 1

        End If
    End Sub

    ''' <summary>
    ''' Does the same work as OpenDistanceCalcDialog, for the menu entry.
    ''' </summary>
    Private Sub ResetDistanceAndShowTrace(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeViewToolStripMenuItem.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim acChildForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            acChildForm.lblDistCalc.Text = "OFF"
            My.Forms.ViewNew.lblTr.Text = acChildForm.lblScansBscan.Text
            My.Forms.ViewNew.ShowDialog()

        End If
    End Sub


    Private Sub OnShowTraceViewClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TraceViewToolStripMenuItem.Click
        ShowTraceViewOnly()
    End Sub

    ''' <summary>
    ''' The menu counterpart of the toolbar toggle. It keeps ToolStripButton5's check mark in step
    ''' but does not call GetGlobalSettings first.
    ''' </summary>
    Private Sub ToggleDistanceCalcButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeasureDistanceToolStripMenuItem.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim Frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            If Frm.lblDistCalc.Text = "1" Then
                Frm.lblDistCalc.Text = "OFF"
                ToolStripButton5.Checked = False
                Frm.picWattefall.Refresh()
                Exit Sub
            End If
            If Frm.lblDistCalc.Text = "OFF" Then
                Frm.lblDistCalc.Text = 1
                ToolStripButton5.Checked = True
                If SignalBuffers.UseDecibels Then
                    btnPointInfo.Checked = False
                    SignalBuffers.UseDecibels = False
                    My.Forms.dlgPointInfo.Close()
                End If
            End If
        End If

    End Sub

    Private Sub ShowBas1907Dialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAS1907.Click
        Dim result As DialogResult = My.Forms.BAS1907_dlg.ShowDialog()

    End Sub

    ''' <summary>
    ''' Searches Names for the combo text. On a match, Height takes the array row and Rank takes the
    ''' combo position. For example, text ParLayer &amp; "3" gives Height 2. Names must already be
    ''' sized to at least 100 entries, as InitLayersAndColors does. With no match, Height keeps its
    ''' previous value, and the check below only raises a negative value to 0.
    ''' </summary>
    Public Sub GetSelectedLayer_Index()
        Dim iter As Short
        For iter = 0 To 99
            If RuntimeOptions.Names(iter) = cmbLayersN.Text Then
                RuntimeOptions.Height = iter
                RuntimeOptions.Rank = cmbLayersN.SelectedIndex
                Exit For
            End If
        Next
        If RuntimeOptions.Height < 0 Then RuntimeOptions.Height = 0
    End Sub

    ''' <summary>
    ''' Shows the third tool strip and disables most processing and editing tools and their menu
    ''' entries. There is no matching exit method in this file, so ShowAllTools or NoLayersNoHypView
    ''' restores the tools.
    ''' </summary>
    Public Sub InObjectMode()
        ToolStrip3.Visible = True
        btZoom.Enabled = False
        tbLayers.Enabled = False
        btnSM.Enabled = False
        SubDcButton.Enabled = False
        tbSurface.Enabled = False
        tsHyperbola.Enabled = False
        tbStack.Enabled = False
        btLockP.Enabled = False
        tbMigr.Enabled = False
        tsEnvelope.Enabled = False
        tbTopogCorr.Enabled = False
        tsResampling.Enabled = False
        tbLayers.Enabled = False
        tbBath.Enabled = False
        tbMacro.Enabled = False
        ZoomToolStripMenuItem.Enabled = False
        DewowToolStripMenuItem.Enabled = False
        DCToolStripMenuItem.Enabled = False
        SurfaceToolStripMenuItem.Enabled = False
        VelocityAnalysisToolStripMenuItem1.Enabled = False
        StackToolStripMenuItem.Enabled = False
        LokalPeaksToolStripMenuItem.Enabled = False
        MigrationToolStripMenuItem.Enabled = False
        EnvelopeToolStripMenuItem.Enabled = False
        TopographyToolStripMenuItem.Enabled = False
        ResamplingToolStripMenuItem.Enabled = False
        tsLayers.Enabled = False
        BatchToolStripMenuItem.Enabled = False
        MacroToolStripMenuItem.Enabled = False

        btnShowA.Enabled = False
        WiggleTraceToolStripMenuItem.Enabled = False
        tbShowWiggle.Enabled = False
        tstMultiview.Enabled = False
        tbSkip.Enabled = False
        btnStitch.Enabled = False
        btnCut.Enabled = False
        btnCrop.Enabled = False
        HorizontalCropButton.Enabled = False
        tstNorma.Enabled = False
        tsTime2Dist.Enabled = False
        btnReverseFile.Enabled = False
        MultiviewToolStripMenuItem.Enabled = False
        SkipToolStripMenuItem.Enabled = False
        JoinToolStripMenuItem.Enabled = False
        CutToolStripMenuItem.Enabled = False
        CropToolStripMenuItem.Enabled = False
        HorCropToolStripMenuItem.Enabled = False
        NormalizationToolStripMenuItem.Enabled = False
        SdfgsToolStripMenuItem.Enabled = False
        ReverseToolStripMenuItem.Enabled = False
    End Sub


#End Region

End Class
End Namespace
