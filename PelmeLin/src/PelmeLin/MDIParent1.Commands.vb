Imports System.IO

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

#Region "Dialogs of the processing menu and tool strip"

    Private Function ActiveScan() As MainForm
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            frm.GetGlobalSettings()
            EncoderState.WorkFilePath = frm.lblTempF.Text
            frm.lblDistCalc.Text = StringTable.DecodeString(12172)
            Return frm
        End If
        Return Nothing
    End Function

    Private Sub RemoveBackground()
        If ActiveScan() IsNot Nothing Then dlgBkGr.ShowDialog()
    End Sub

    Private Sub RunFastFftDialog()
        If ActiveScan() IsNot Nothing Then dlgSMean.ShowDialog()
    End Sub

    Private Sub ShowReportDialog()
        If ActiveScan() IsNot Nothing Then dlgSubDC.ShowDialog()
    End Sub

    Private Sub GetSurface()
        If ActiveScan() IsNot Nothing Then dlgSurface.ShowDialog()
    End Sub

    Private Sub ShowInfoDialog()
        If ActiveScan() IsNot Nothing Then dlgStack.ShowDialog()
    End Sub

    ''' <summary>
    ''' Reverse: writes the active scan's traces (SampleCount samples plus four trailing floats each) in
    ''' reverse order to a new temp file, adds it to the scan's history and redraws, as the other
    ''' processing steps do.
    ''' </summary>
    Private Sub ShowLoadingDialog()
        ' Reverses the trace order of the active scan's work file. When no scan is active, it
        ' returns before the cursor changes.
        Dim frm As MainForm = ActiveScan()
        If frm Is Nothing Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        EncoderState.SampleCount = CLng(frm.lblSampl.Text)
        ' Each trace record is SampleCount four-byte samples plus four trailing four-byte values.
        ' For example, 512 samples give (512 + 4) * 4 = 2064 bytes per trace.
        Dim record As Integer = CInt((EncoderState.SampleCount + 4) * 4)
        Dim data() As Byte = File.ReadAllBytes(EncoderState.WorkFilePath)
        ' Integer division drops any trailing partial record. A 5000-byte file with 2064-byte
        ' records gives 2 traces, and the last 872 bytes are not copied.
        Dim count As Integer = data.Length \ record
        ' An empty or short file gives count 0. This declares an empty array, so an empty file is
        ' written.
        Dim reversed(count * record - 1) As Byte
        ' Output trace t is input trace count-1-t. With 3 traces, output 0 takes input 2, output 1
        ' keeps input 1 and output 2 takes input 0.
        For t As Integer = 0 To count - 1
            System.Buffer.BlockCopy(data, (count - 1 - t) * record, reversed, t * record, record)
        Next
        ' GetTempFileName creates a new, uniquely named file, so each reversal writes a new file
        ' rather than overwriting the previous one.
        EncoderState.Text59 = My.Computer.FileSystem.GetTempFileName
        File.WriteAllBytes(EncoderState.Text59, reversed)
        ScanListUpdater.UpdateScanLists()
        frm.lblTempF.Text = EncoderState.Text59
        ' As in the undo step, a redraw that fails leaves the new step in place.
        On Error Resume Next
        ' GetValue runs before WorkFilePath is read back from lblTempF, so REDRAW_B draws from the
        ' reversed file.
        frm.GetValue()
        EncoderState.WorkFilePath = frm.lblTempF.Text
        frm.REDRAW_B()
        frm.picWattefall.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub PrepareReport()
        If ActiveScan() IsNot Nothing Then dlgPDF.ShowDialog()
    End Sub

    Private Sub ShowStitchDialog(sender As Object, e As EventArgs) Handles btnStitch.Click
        If ActiveScan() IsNot Nothing Then dlgStitch.ShowDialog()
    End Sub

    Private Sub ShowRulerSettings(sender As Object, e As EventArgs) Handles btRulerSettings.Click, RulerSettingsToolStripMenuItem.Click
        If ActiveScan() IsNot Nothing Then RulersSettings.ShowDialog()
    End Sub

    Private Sub ShowPaletteDialog(sender As Object, e As EventArgs) Handles btnPalette.Click, PaletteToolStripMenuItem.Click
        If ActiveScan() IsNot Nothing Then dlgPalette.ShowDialog()
    End Sub

    Private Sub PrintActiveScan(sender As Object, e As EventArgs) Handles PrintToolStripButton.Click, PrintToolStripMenuItem.Click
        ' No print dialog opens without an active scan. CaptureForPrint stays unchanged in that
        ' case.
        Dim scan As MainForm = ActiveScan()
        If scan Is Nothing Then Exit Sub
        ' PrintB prints the capture that GetImage keeps in PrintCapturePath when CaptureForPrint is set.
        EncoderState.CaptureForPrint = True
        scan.GetImage()
        PrintB.ShowDialog()
    End Sub

    ''' <summary>
    ''' _textS takes the output path before ExportBinaryFile runs.
    ''' </summary>
    Private Sub SaveFileTR()
        _textS = _outputFilePath
        ExportBinaryFile()
    End Sub

#End Region

#Region "Edit modes on the active scan"

    ''' <summary>
    ''' This calls neither ActiveScan nor GetGlobalSettings, so WorkFilePath is not refreshed before
    ''' the crop starts.
    ''' </summary>
    Private Sub CallCrop()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then CType(EncoderState.ActiveScanForm, MainForm).GetCrop()
    End Sub

    Private Sub CallGorCrop()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then CType(EncoderState.ActiveScanForm, MainForm).GetCropGor()
    End Sub

    ''' <summary>
    ''' Cut and crop buttons are toggled as a pair, so only cut shows as checked. IsSmoothed is set
    ''' only when a scan is active.
    ''' </summary>
    Private Sub ActivateCutMode()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            btnCrop.Checked = False
            btnCut.Checked = True
            CType(EncoderState.ActiveScanForm, MainForm).LeftCrop()
            SignalBuffers.IsSmoothed = True
        End If
    End Sub

#End Region

#Region "Views of the active scan"

    ''' <summary>
    ''' The two labels carry view codes that ChangeView reads. Wiggle is 0, 1 or 2 and the A-scan
    ''' flag is 0 or 1, as the four Show methods below pass them.
    ''' </summary>
    Private Sub SetView(wiggle As String, ascan As String)
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            frm.lblWigg.Text = wiggle
            frm.lblShowAscan.Text = ascan
            frm.ChangeView()
        End If
    End Sub

    Public Sub ShowOnlyBscan()
        SetView("0", "0")
        ' The toolbar update runs even when no scan is active, because SetView only skips the
        ' scan's labels.
        BScanAScan_BScanView()
    End Sub

    Public Sub ShowB_AScans()
        SetView("0", "1")
        BScanAScan_BScanView()
    End Sub

    Public Sub ShowWiggle()
        SetView("1", "0")
        ToolView_Wiggl()
    End Sub

    ''' <summary>
    ''' Only this view changes the scan's labels without a matching toolbar update call.
    ''' </summary>
    Public Sub ShowTraceViewOnly()
        SetView("2", "0")
    End Sub

    Private Sub OnlyBscanClick(sender As Object, e As EventArgs) Handles BToolStripMenuItem.Click, tbShowAscan1.Click
        ShowOnlyBscan()
    End Sub

    Private Sub WiggleClick(sender As Object, e As EventArgs) Handles WiggleTraceToolStripMenuItem.Click, tbShowWiggle.Click
        ShowWiggle()
    End Sub

    Public Sub DontShowTreeView()
        ' This runs only when there are at least two dock areas. It closes the first pane of the
        ' second area.
        If ToolB.DockAreas.Count > 1 Then CType(ToolB.DockAreas(1).Panes(0), Infragistics.Win.UltraWinDock.DockableControlPane).Closed = True
    End Sub

    ''' <summary>
    ''' The status fields mirror the active scan's labels, or are cleared by CleaseStatusBar when
    ''' the active child is not a MainForm.
    ''' </summary>
    Public Sub UpdateStatusBar()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            ' GetName keeps only the last path segment, so the status bar shows the temp file's
            ' name without its folder.
            FileNa.Text = My.Computer.FileSystem.GetName(frm.lblTempF.Text)
            SampleAmount.Text = frm.lblSampl.Text
            MaxAmount.Text = frm.lblAmScans.Text
            tstRange.Text = frm.lblRange.Text
        Else
            CleaseStatusBar()
        End If
        StatusBar.Update()
    End Sub

    ''' <summary>Rebuilds the project tree from the project folder.</summary>
    Public Sub CallNodes()
        ' Fill clears and refills the tree only when the project folder exists. Otherwise the old
        ' nodes stay, and Refresh just repaints them.
        If Directory.Exists(TextSettings.DisplayAuthor) Then Fill(New DirectoryInfo(TextSettings.DisplayAuthor), Nothing)
        treeFiles.Refresh()
    End Sub

    ''' <summary>Opens the recent file of the clicked item: Strings02 holds its path and Strings01 its caption at the item's slot.</summary>
    Private Sub OpenRecentFile(sender As Object, e As EventArgs) Handles mnuFile1.Click, mnuFile2.Click, mnuFile3.Click, mnuFile4.Click
        ' The slot follows the order of this array. For example, mnuFile3 gives slot 2, which
        ' reads the third entry of both string tables.
        Dim slot As Integer = Array.IndexOf(New Object() {mnuFile1, mnuFile2, mnuFile3, mnuFile4}, sender)
        EncoderState.FileToOpen = EncoderState.Strings02(slot)
        EncoderState.OpenedFileName = EncoderState.Strings01(slot)
        ' A missing file is not opened, but FileToOpen and OpenedFileName already hold the clicked
        ' entry.
        If File.Exists(EncoderState.FileToOpen) Then OpenfileNow()
    End Sub

    ''' <summary>Stops the file being read: the readers end their loop when StopRequested is set, as the import dialog's Cancel does.</summary>
    Private Sub StopReading(sender As Object, e As EventArgs) Handles tbStop.Click
        EncoderState.StopRequested = True
    End Sub

#End Region

#Region "Velocity panes"

    ''' <summary>Loads the selected hyperbola's values from the lists for editing.</summary>
    Public Sub toEditHyperbola()
        ' Resume Next skips any assignment whose item is missing or not numeric. That field keeps
        ' its previous value, yet isHypGivenParams still becomes True.
        On Error Resume Next
        ' ActiveIndex must be a valid index into all seven lists. They are read in parallel at the
        ' same position.
        Dim i As Integer = HyperbolaState.ActiveIndex
        HyperbolaState.HepValueA = CSng(lsthepval_A.Items(i))
        HyperbolaState.HepValueB = CSng(lsthepval_B.Items(i))
        HyperbolaState.AHep = CSng(lsta_hep.Items(i))
        HyperbolaState.BHep = CSng(BHepList.Items(i))
        HyperbolaState.TraceValue = CSng(lstHypTrace.Items(i))
        HyperbolaState.PValue = CSng(PyList.Items(i))
        txtR.Text = CStr(RadiusList.Items(i))
        HyperbolaState.isHypGivenParams = True
    End Sub

    ''' <summary>Writes the selected line's DC and speed back into the line grid.</summary>
    Sub UppdateDataGrid_Line()
        On Error Resume Next
        Dim i As Integer = HyperbolaState.NextLineIndex
        ' Val turns non-numeric text into 0 instead of failing.
        Dim speed As Single = CSng(Val(lstSpeedL.Items(i)))
        ' For length unit codes 2 and 3, the speed is multiplied by 3.2808399, the feet-per-metre
        ' factor. For example, 0.1 becomes about 0.328.
        If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then speed = CSng(speed * 3.2808399)
        ' If row i does not exist, Resume Next skips these writes and the grid stays unchanged.
        LeftDataGrid.Rows(i).Cells(1).Value = Format(CSng(Val(DcLimitList.Items(i))), StringTable.DecodeString(18673))
        LeftDataGrid.Rows(i).Cells(2).Value = Format(speed, StringTable.DecodeString(54205))
    End Sub

    ''' <summary>
    ''' This only delegates, so it writes the row at NextLineIndex.
    ''' </summary>
    Sub updateBoundaryback()
        UppdateDataGrid_Line()
    End Sub

    ''' <summary>
    ''' Clears the line grid and all six parallel line lists together. Both line indexes go to -1,
    ''' so the next line picked starts from an empty set.
    ''' </summary>
    Private Sub ResetLineClick(sender As Object, e As EventArgs) Handles UltraButton3.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            LeftDataGrid.Rows.Clear()
            X1ListBox.Items.Clear() : lstY1.Items.Clear() : lstX2.Items.Clear() : lstY2.Items.Clear()
            lstSpeedL.Items.Clear() : DcLimitList.Items.Clear()
            HyperbolaState.LineIndex = -1
            HyperbolaState.NextLineIndex = -1
            EndsAreSelected = False
            frm.DeleteLabelsLine()
            frm.picWattefall.Refresh()
        End If
        ' Focus returns to txtM even when no scan is active.
        txtM.Focus()
    End Sub

    ''' <summary>
    ''' The scan's work file label goes back to the path held in Label1 and the scan is redrawn.
    ''' EncoderState.WorkFilePath is not updated here.
    ''' </summary>
    Private Sub ResetSpeedClick(sender As Object, e As EventArgs) Handles UltraButton8.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            frm.lblTempF.Text = Label1.Text
            frm.REDRAW_B()
        End If
        txtM.Focus()
    End Sub

#End Region

#Region "Drawing tools"

    Public Sub DisactLayers()
        ' Dirty is cleared first, so SetLineWidth does not call this again for the same state.
        RuntimeOptions.Dirty = False
        toolLayers.Visible = False
        NoLayersNoHypView()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then CType(EncoderState.ActiveScanForm, MainForm).picWattefall.Refresh()
    End Sub

    Private Sub SetDrawMode(mode As Integer)
        DrawState.DrawMode = mode
    End Sub

    Private Sub CheckOutline(item As ToolStripMenuItem)
        ' The loop casts every drop-down entry to ToolStripMenuItem. A separator or other item
        ' type in this menu would throw.
        For Each it As ToolStripMenuItem In tsObjectsOutlineType.DropDownItems
            it.Checked = it Is item
        Next
        tsObjectsOutlineType.Text = item.Text
        ' Every outline choice clears bPenCurves. CallCurveOutLIne sets it again after this call,
        ' so that order must stay.
        DrawState.bPenCurves = False
    End Sub

    ''' <summary>Switches object mode on for the active scan, or off when it is on.</summary>
    Public Sub CallObject()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If Not TypeOf EncoderState.ActiveScanForm Is MainForm Then Exit Sub
        Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
        ' This toggles object mode. Turning it off hides ToolStrip3 and restores all tools, and
        ' turning it on shows the object buttons.
        If DrawState.IsDrawingMode Then
            DrawState.IsDrawingMode = False
            frm.lblDrawing.Text = StringTable.DecodeString(12172)
            ToolStrip3.Visible = False
            DT_O = False
            ShowAllTools()
        Else
            DT_O = True
            TransByHandOff = True
            InObjectMode()
            ' The outline, text, shape and none buttons, as the object-loading tick shows them.
            tsCallShaps.Visible = True
            tsCallOutLine.Visible = True
            tsCallText.Visible = True
            tbnNone.Visible = True
            DrawState.IsDrawingMode = True
            frm.lblDrawing.Text = StringTable.DecodeString(9950)
        End If
        frm.picWattefall.Refresh()
    End Sub

    ''' <summary>
    ''' Shows the outline tools (line type, width, colour) and hides the transparency and text
    ''' tools.
    ''' </summary>
    Public Sub CallOutlines()
        tsCallOutLine.Checked = True
        tsCallShaps.Checked = False
        tsCallText.Checked = False
        tbnNone.Checked = False
        tsObjectsOutlineType.Visible = True
        tsLineType.Visible = True
        btnLineW.Visible = True
        btnObjColor.Visible = True
        ToolStripSeparator15.Visible = True
        TransparencyDropDownButton.Visible = False
        tsTanspProz.Visible = False
        cboFont.Visible = False
        txtFSize.Visible = False
        btnBold.Visible = False
        btnItalic.Visible = False
        tsRender.Visible = False
        objRender.Visible = False
        ToolStripLabel2.Visible = False
    End Sub

    Public Sub CallLineOutline()
        CheckOutline(LineToolStripMenuItem)
        SetDrawMode(8)
    End Sub

    Public Sub CallEllipseOutline()
        CheckOutline(EToolStripMenuItem)
        SetDrawMode(1)
    End Sub

    Public Sub CallRectangelOutline()
        CheckOutline(RectangleToolStripMenuItem)
        SetDrawMode(5)
    End Sub

    Public Sub CallCurveOutLIne()
        CheckOutline(CurvesToolStripMenuItem)
        DrawState.bPenCurves = True
        SetDrawMode(2)
    End Sub

    ''' <summary>
    ''' Shows the fill tools (transparency and colour) and hides the outline and text tools. Render
    ''' controls keep their previous visibility.
    ''' </summary>
    Public Sub CallShaps()
        tsCallShaps.Checked = True
        tsCallOutLine.Checked = False
        tsCallText.Checked = False
        tbnNone.Checked = False
        TransparencyDropDownButton.Visible = True
        tsTanspProz.Visible = True
        btnObjColor.Visible = True
        ToolStripSeparator15.Visible = True
        tsObjectsOutlineType.Visible = False
        tsLineType.Visible = False
        btnLineW.Visible = False
        cboFont.Visible = False
        txtFSize.Visible = False
        btnBold.Visible = False
        btnItalic.Visible = False
    End Sub

    ''' <summary>
    ''' Filled shapes use draw modes 10 (ellipse) and 11 (rectangle). They toggle their own pair of
    ''' items instead of going through CheckOutline.
    ''' </summary>
    Public Sub CallShapeEllipse()
        EllipseToolStripMenuItem.Checked = True
        RectangleToolStripMenuItem1.Checked = False
        SetDrawMode(10)
    End Sub

    Public Sub CallShapeRec()
        EllipseToolStripMenuItem.Checked = False
        RectangleToolStripMenuItem1.Checked = True
        SetDrawMode(11)
    End Sub

    Public Sub CallArrayObject()
        CheckOutline(ArrowToolStripMenuItem)
        SetDrawMode(3)
    End Sub

    Public Sub CallNone()
        ' SetLineWidth reads mode 7 with TabStop -1 as no object selected.
        DrawState.DrawMode = 7
        tbnNone.Checked = True
        tsCallOutLine.Checked = False
        tsCallShaps.Checked = False
        tsCallText.Checked = False
    End Sub

    Private Sub SetLineStyle(style As Integer, item As ToolStripMenuItem)
        ' objType and LineStyle both take the same style code: 0 solid, 1 dots, 2 dash.
        DrawState.objType = style
        DrawState.LineStyle = CShort(style)
        SolidToolStripMenuItem1.Checked = item Is SolidToolStripMenuItem1
        DotsToolStripMenuItem1.Checked = item Is DotsToolStripMenuItem1
        DashToolStripMenuItem1.Checked = item Is DashToolStripMenuItem1
        tsLineType.Text = item.Text
        ' A selected object (None mode) takes the style in its row's field 4, as the width handlers write field 5,
        ' where its type takes a style (below 9, not text 4; there field 4 is the transparency or the font).
        If EncoderState.IsPrinting And TypeOf ActiveMdiChild Is MainForm Then
            If EncoderState.Grid(EncoderState.TabStop, 0) < 9 And EncoderState.Grid(EncoderState.TabStop, 0) <> 4 Then EncoderState.Grid(EncoderState.TabStop, 4) = CStr(style)
            CType(ActiveMdiChild, MainForm).SaveObjChanges()
        End If
    End Sub

    Public Sub CallSolid()
        SetLineStyle(0, SolidToolStripMenuItem1)
    End Sub

    Public Sub CallDots()
        SetLineStyle(1, DotsToolStripMenuItem1)
    End Sub

    Public Sub CallDash()
        SetLineStyle(2, DashToolStripMenuItem1)
    End Sub

    Private Sub OnSolidClick(sender As Object, e As EventArgs) Handles SolidToolStripMenuItem1.Click
        CallSolid()
    End Sub

    Private Sub OnDotsClick(sender As Object, e As EventArgs) Handles DotsToolStripMenuItem1.Click
        CallDots()
    End Sub

    Private Sub OnDashClick(sender As Object, e As EventArgs) Handles DashToolStripMenuItem1.Click
        CallDash()
    End Sub

    ''' <summary>Checks the width item that matches the drawing width and shows it on btnLineW.</summary>
    Public Sub CallLineWidth()
        Dim items() As ToolStripMenuItem = {ToolStripMenuItem2, ToolStripMenuItem3, ToolStripMenuItem4, ToolStripMenuItem5, ToolStripMenuItem6, ToolStripMenuItem7, ToolStripMenuItem8, ToolStripMenuItem9, ToolStripMenuItem10, ToolStripMenuItem21}
        ' Any width outside 1 to 10 resets to 1, so one of the ten items is always checked.
        If DrawState.lw < 1 Or DrawState.lw > 10 Then DrawState.lw = 1
        DrawState.LineWidth = CInt(DrawState.lw)
        For i As Integer = 0 To items.Length - 1
            ' Item i is checked when i + 1 equals the width. For example, width 3 checks items(2),
            ' which is ToolStripMenuItem4.
            items(i).Checked = (i + 1 = DrawState.LineWidth)
        Next
        btnLineW.Text = CStr(DrawState.LineWidth) & StringTable.DecodeString(50151)
    End Sub

    Private Sub SetLineWidth(width As Integer)
        If RuntimeOptions.Dirty Then DisactLayers()
        If HyperbolaState.IsDrawing Then DoneHyperbola()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If Not TypeOf EncoderState.ActiveScanForm Is MainForm Then Exit Sub
        ' In none mode with no object selected, a message is shown and the width stays unchanged.
        If DrawState.DrawMode = 7 And EncoderState.TabStop = -1 Then
            MsgBox(StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        DrawState.lw = width
        CallLineWidth()
        ' When an object is selected, its row's field 5 gets the width and is saved. The selection
        ' state is then reset (RecordCount, IsPrinting, FontSize and LineSpacing), so later
        ' changes no longer apply to that object.
        If EncoderState.IsPrinting Then
            Dim n As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            EncoderState.Grid(EncoderState.TabStop, 5) = CStr(DrawState.LineWidth)
            n.SaveObjChanges()
            EncoderState.RecordCount = -1
            EncoderState.IsPrinting = False
            EncoderState.FontSize = -1
            EncoderState.LineSpacing = -1
            n.picWattefall.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each width item passes its own width. Only widths 1 to 3 are handled here.
    ''' </summary>
    Private Sub OnLineWidth1Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        SetLineWidth(1)
    End Sub

    Private Sub OnLineWidth2Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        SetLineWidth(2)
    End Sub

    Private Sub OnLineWidth3Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        SetLineWidth(3)
    End Sub

    ''' <summary>Checks the transparency item of the current level (50 % when none is set).</summary>
    Public Sub CallTransp()
        ' A level outside 10 to 90 resets to 50 before matching.
        If DrawState.varTranspProz < 10 Or DrawState.varTranspProz > 90 Then DrawState.varTranspProz = 50
        For Each it As ToolStripItem In tsTanspProz.DropDownItems
            Dim item As ToolStripMenuItem = CType(it, ToolStripMenuItem)
            ' An item is checked when the numeric value of its text equals the level. If no item
            ' matches, tsTanspProz keeps its earlier text.
            item.Checked = Val(item.Text) = DrawState.varTranspProz
            If item.Checked Then tsTanspProz.Text = item.Text
        Next
    End Sub

    Private Sub OnTransparencyButtonClick(sender As Object, e As EventArgs) Handles tsTanspProz.ButtonClick
        ' Clicking the button part only opens the list; a level is picked from the list itself.
        tsTanspProz.ShowDropDown()
    End Sub

    Private Sub OnItalicClick(sender As Object, e As EventArgs) Handles btnItalic.Click
        btnItalic.Checked = Not btnItalic.Checked
        ' The italic state is applied to an object only while one is selected. Otherwise it just
        ' affects the next text.
        If EncoderState.IsPrinting Then ApplyFontChanges()
    End Sub

    Private Sub OnObjRenderClick(sender As Object, e As EventArgs) Handles objRender.Click
        ColorSelector.Color = DrawState.RenderColor
        ' On Cancel, the render colour and its three components keep their previous values.
        If ColorSelector.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        DrawState.RenderColor = ColorSelector.Color
        ' The colour's R, G and B bytes are stored separately, next to RenderColor.
        DrawState.RenderRed = ColorSelector.Color.R
        DrawState.RenderGreen = ColorSelector.Color.G
        DrawState.RenderBlue = ColorSelector.Color.B
    End Sub

    ''' <summary>Deletes the selected object: its line in the objects file goes, as SaveObjChanges removes it.</summary>
    Private Sub OnDeleteObjectClick(sender As Object, e As EventArgs) Handles tsDeletObject.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If Not TypeOf EncoderState.ActiveScanForm Is MainForm Then Exit Sub
        Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
        ' TabStop is the selected object's line in the objects file. For example, TabStop 2 in a
        ' five-line file removes the third line.
        If EncoderState.IsPrinting And EncoderState.TabStop >= 0 And File.Exists(EncoderState.FileName) Then
            Dim lines As New List(Of String)(File.ReadAllLines(EncoderState.FileName))
            ' An index beyond the file's last line removes nothing, but the file is still
            ' rewritten and reloaded.
            If EncoderState.TabStop < lines.Count Then lines.RemoveAt(EncoderState.TabStop)
            File.WriteAllLines(EncoderState.FileName, lines.ToArray())
            ' The scan reloads its objects from the shortened file, so its list matches the file
            ' again.
            frm.ReadOjectsFromFile()
        End If
        ' The selection is cleared whether or not a line was removed. CallNone then leaves the
        ' tools in none mode.
        EncoderState.IsPrinting = False
        EncoderState.TabStop = -1
        EncoderState.FontSize = -1
        frm.picWattefall.Refresh()
        CallNone()
    End Sub

#End Region

End Class
End Namespace
