' Lays out and maintains one data view window inside the MDI parent, keeping that parent's toolbar
' and dialogs in step with it. ChangeView reads the view mode from label text and arranges the
' waterfall, wiggle or trace controls, enabling or disabling parent toolbar items to match.
' RefreshToolVisibility syncs shared dialogs whenever the window is activated. GetMarkers scans
' the temp file named in lblTempF for marker records. HandleFormClosed undoes per-view state,
' deletes that temp file, and restores the parent's tools once EncoderState.OpenViewCount reaches
' zero. Flags live in shared objects such as EncoderState, SignalBuffers and TextSettings, so
' every open view reads and writes the same values.
Imports System.Drawing.Drawing2D
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form


    ''' <summary>
    ''' Runs on every activation. Each view keeps its own on/off state for the gain and Google
    ''' dialogs as label text, compared against the string from StringTable.DecodeString(9950). The
    ''' shared dialogs are shown or hidden only while their feature flag is on. AktivateMe runs
    ''' last, after focus and visibility are settled.
    ''' </summary>
    Private Sub RefreshToolVisibility(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' ################################################################
        My.Forms.MDIParent1.txtM.Focus()
        If EncoderState.Flag48 = True Then
            If lblShowGain.Text = StringTable.DecodeString(9950) Then
                My.Forms.dlgGain.Visible = True
            Else
                My.Forms.dlgGain.Visible = False
            End If

        End If

        If AppSettings2.IsEnabled = True Then
            If lblShowGoogl.Text = StringTable.DecodeString(9950) Then
                My.Forms.UserGoogle.Visible = True
            Else
                My.Forms.UserGoogle.Visible = False
            End If

        End If

        If TextSettings.ShowGrid = False Then
            My.Forms.MDIParent1.DontShowTreeView()
        End If
        AktivateMe()

    End Sub

    Private Sub OnFormClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click

        ' ################################################################
        AktivateMe()


    End Sub

    ''' <summary>
    ''' Cleanup runs under On Error Resume Next. A failing step, such as Kill on a missing file or
    ''' CDbl on non-numeric label text, does not stop the steps after it. Answering Cancel to the
    ''' unsaved-changes prompt skips every step in the Else branch.
    ''' </summary>
    Private Sub HandleFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

        ' ################################################################
        On Error Resume Next
        ' ################################################################
        If My.Forms.MDIParent1.pbSave.Visible AndAlso MsgBox(StatusMessages.UnsavedChangesText, MsgBoxStyle.OkCancel, StringTable.DecodeString(3122)) = MsgBoxResult.Cancel Then
        Else
            My.Forms.MDIParent1.CleaseStatusBar()

            ' Releases the read-only state and calls back into the parent only when this view was
            ' in drawing mode.
            If lblDrawing.Text = StringTable.DecodeString(9950) Then
                Globals.IsReadOnly = False
                My.Forms.MDIParent1.CallObject()
            End If

            ' EncoderState.OpenViewCount counts the open views. The main window's tools are restored only
            ' when the last one closes.
            EncoderState.OpenViewCount -= 1
            If EncoderState.OpenViewCount = 0 Then
                My.Forms.MDIParent1.ShowAllTools()
                My.Forms.MDIParent1.tstTraceNr.Text = ""
                My.Forms.MDIParent1.StatusBar.Update()
                My.Forms.MDIParent1.ShowAllTools()
            End If

            ' HypLabel and LayerLabel hold "1" when this view owns the hyperbola or layer tool,
            ' and closing it switches that tool off.
            If CDbl(HypLabel.Text) = 1 Then
                My.Forms.MDIParent1.CallVelocityAnalysis()
                HyperbolaState.IsActive = False
            End If

            If CDbl(LayerLabel.Text) = 1 Then
                My.Forms.MDIParent1.toolLayers.Visible = False
                RuntimeOptions.Dirty = False
            End If

            If TextSettings.ShowGrid Then
                My.Forms.MDIParent1.ShowTreeView()
            End If

            ' Deletes the temp file whose path ChangeView and GetMarkers copied from
            ' lblTempF.Text, so those methods cannot run against it after this point.
            Kill(_tempFilePath)

            ' Point-info mode is global. Closing the dialog, clearing the flag and unchecking the
            ' button together keep it from carrying over to another view.
            If SignalBuffers.UseDecibels Then
                My.Forms.dlgPointInfo.Close()
                SignalBuffers.UseDecibels = False
                My.Forms.MDIParent1.btnPointInfo.Checked = False
            End If

            Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Writes the byte 255 at position 1 of the file named in EncoderState.WorkFilePath. The catch closes
    ''' the handle so a failed write leaves no file open.
    ''' </summary>
    Private Sub WriteSentinelByte()

        ' ####################################################################
        Dim y As Byte = 255

        Try

            ' The handle is kept in a field so the Catch block can close the same handle that
            ' FileOpen used.
            _fileHandle = FreeFile() + 10

            FileOpen(_fileHandle, EncoderState.WorkFilePath, OpenMode.Binary)
            FilePut(_fileHandle, y, 1)
            FileClose(_fileHandle)

        Catch en As System.Exception

            FileClose(_fileHandle)

        End Try

    End Sub

    ''' <summary>
    ''' Marks every record whose first value equals EncoderState.AmplitudeMax as a segment start in
    ''' SignalBuffers.SegmentStarts. Nothing is read when EncoderState.MarkerCount is zero or less.
    ''' </summary>
    Public Sub GetMarkers()

        ' ####################################################################
        On Error Resume Next
        ' ####################################################################
        Dim l_Bye As Long
        Dim m As Long
        Dim n3 As Integer
        Dim r_Eingabe As Single
        Dim l_pos As Long

        If EncoderState.MarkerCount <= 0 Then
            Exit Sub
        End If

        l_pos = 0

        n3 = FreeFile()
        _tempFilePath = lblTempF.Text

        FileOpen(n3, _tempFilePath, OpenMode.Binary)

        Cursor = Cursors.WaitCursor

        ' Each record is (_sampleCount + 4) Singles of 4 bytes, and binary file positions are
        ' 1-based. For example, with _sampleCount = 100, a record is 416 bytes and record m = 2
        ' starts at 2 * 104 * 4 + 1 = 833. SignalBuffers.SegmentStarts must hold at least
        ' _sampleCount3 entries.
        For m = 0 To _sampleCount3 - 1

            l_pos = (m * (_sampleCount + 4) * 4&) + 1&

            ' Each entry is cleared before the compare, so the array ends up holding only 0 or 1
            ' for every record scanned.
            SignalBuffers.SegmentStarts(m) = 0
            FileGet(n3, r_Eingabe, l_pos)
            ' The test is exact equality between Singles, so only a stored value identical to
            ' AmplitudeMax counts as a marker.
            If r_Eingabe = EncoderState.AmplitudeMax Then
                SignalBuffers.SegmentStarts(m) = 1
            End If

        Next

        FileClose(n3)

        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Chooses the layout from _displayMode, which comes from lblWigg.Text: 0 is the
    ''' depth/waterfall view, 1 is wiggle and 2 is trace. In mode 0, _ascanDisplayMode picks between
    ''' the waterfall alone (0) and the waterfall with the A-scan panel beside it (1). Every mode
    ''' ends by refreshing the status bar and calling ResizeMe.
    ''' </summary>
    Public Sub ChangeView()

        ' ################################################################
        On Error Resume Next
        ' ################################################################
        Dim s_TitlBar As String

        ' After Open
        _tempFilePath = lblTempF.Text

        EncoderState.Factor20 = -10.0
        EncoderState.WaterfallMouseY = -10

        _imageWidth = _windowSize
        _chunkIndex = _windowSize

        _displayMode = lblWigg.Text
        _ascanDisplayMode = lblShowAscan.Text
        ' ################################################################
        ' Position For Tree Depth  (any view mode)
        picWattefall.Top = G_Ruler.Top + G_Ruler.Height
        ' ################################################################

        ' ################################################################
        ' Depth 
        ' Bei der Umschaltung von Depth auf Wiggle muss die Horizontal Scroll von Tree auf 0 gesetzt werden.
        ' ################################################################
        _ascanDirty = 1

        If HorizontalScroll.Value > 0 Then
            HorizontalScroll.Value = 0
        End If


        ' The cursor labels, vertical palette, trace scroll bar and parent trace labels belong to
        ' trace mode only, so any other mode hides them first.
        If _displayMode <> 2 Then
            EncoderState.Flag04 = False
            labCur1.Visible = False
            labCur2.Visible = False
            picPalVert.Visible = False
            HSTrace.Visible = False
            My.Forms.MDIParent1.lbTraceInf.Visible = False
            My.Forms.MDIParent1.lblCurTrace.Visible = False
        End If

        If _displayMode = 0 Then

            My.Forms.MDIParent1.ToolStripButton5.Enabled = True
            My.Forms.MDIParent1.ToolStripButton3.Enabled = True
            My.Forms.MDIParent1.tspDepth.Enabled = True

            _isDrawing = False

            s_TitlBar = EncoderState.InstallFolder & StringTable.DecodeString(77764)
            Me.Icon = New Drawing.Icon(s_TitlBar)


            ' Leaves a margin of picWattefall.Left on both sides plus 10 pixels. For example, a
            ' panel 800 wide with Left 20 gives 800 - 40 - 10 = 750.
            picWattefall.Width = SplitContainer1.Panel1.Width - picWattefall.Left * 2 - 10

            picWattefall.Visible = True
            HorizontalScroll.Left = picWattefall.Left
            HorizontalScroll.Top = picWattefall.Top + picWattefall.Height + 2
            HorizontalScroll.Width = picWattefall.Width
            HorizontalScroll.Visible = True
            HS_Wigg.Visible = False
            picPalVert.Visible = False

            If HypLabel.Text = StringTable.DecodeString(9950) Then
                My.Forms.MDIParent1.ResizeHyp()
            End If

            EncoderState.Long15 = lblScansBscan.Text

            If _ascanDisplayMode = 0 Then

                REDRAW_B()
                _ascanVisible = False

                SplitContainer1.Panel2MinSize = 0
                SplitContainer1.Panel2Collapsed = True
                G_Ruler.Visible = True

                PalettePicture.Visible = True
                Pal_Ruller.Visible = True
                ' Places the palette below the scroll bar at half the waterfall width, capped at
                ' 256, and centred on the form. For example, a width of 750 gives 375, which is
                ' capped to 256; on a form 900 wide, Left becomes 450 - 128 = 322.
                PalettePicture.Top = picWattefall.Top + picWattefall.Height + HorizontalScroll.Height + 8
                PalettePicture.Width = picWattefall.Width / 2
                If PalettePicture.Width > 256 Then
                    PalettePicture.Width = 256
                End If

                PalettePicture.Left = Me.Width / 2 - PalettePicture.Width / 2

            End If

            If _ascanDisplayMode = 1 Then

                _ascanVisible = True

                s_TitlBar = EncoderState.InstallFolder & StringTable.DecodeString(77793)
                Me.Icon = New Drawing.Icon(s_TitlBar)

                REDRAW_B()

                SplitContainer1.Panel2Collapsed = False
                SplitContainer1.Panel1Collapsed = False

                picAscan.Left = 20
                ' The A-scan panel mirrors the waterfall's top and height so both plots line up
                ' row for row.
                picAscan.Width = SplitContainer1.Panel2.Width - picAscan.Left * 2
                picAscan.Top = picWattefall.Top
                picAscan.Height = picWattefall.Height

                SplitContainer1.SplitterWidth = 2

                picPalette.Top = picAscan.Top + picAscan.Height + 5
                picPalette.Left = picAscan.Left
                picPalette.Width = picAscan.Width
                picPalette.Height = HorizontalScroll.Height
                picPalette.Visible = True

                G_Ruler.Visible = True
                PalettePicture.Visible = False
                Pal_Ruller.Visible = False

            End If

            ' Wattefall
            _endFrame = picWattefall.Width
            ' These are read after the width has been set, so the frame range matches the final
            ' size of the picture box.
            _frameStep = picWattefall.Height

        End If

        ' #################################################
        If _displayMode = 1 Then      ' Wiggle

            My.Forms.MDIParent1.ToolStripButton5.Enabled = False
            My.Forms.MDIParent1.ToolStripButton3.Enabled = False
            My.Forms.MDIParent1.tspDepth.Enabled = False
            My.Forms.MDIParent1.lbTraceInf.Visible = False
            _isDrawing = True

            s_TitlBar = EncoderState.InstallFolder & StringTable.DecodeString(77824)
            Me.Icon = New Drawing.Icon(s_TitlBar)

            My.Forms.MDIParent1.ToolStripButton4.Enabled = True

            SplitContainer1.Panel2MinSize = 0            ' Damit der Limiter verschwindet
            SplitContainer1.Panel2Collapsed = True
            picWattefall.Visible = True


            HorizontalScroll.Visible = False
            ' HS_Wigg takes over HorizontalScroll's current position, so the wiggle bar sits where
            ' the depth scroll bar was last placed.
            HS_Wigg.Top = HorizontalScroll.Top
            HS_Wigg.Left = HorizontalScroll.Left
            HS_Wigg.Width = picWattefall.Width
            HS_Wigg.Visible = True
            G_Ruler.Visible = True
            ApplyWiggSettings()
            UppdateWiggle()

            PalettePicture.Visible = False
            Pal_Ruller.Visible = False

            ' Layer tools stay disabled in wiggle mode.
            My.Forms.MDIParent1.tbLayers.Enabled = False
            My.Forms.MDIParent1.tsLayers.Enabled = False


        End If

        ' #################################################
        If _displayMode = 2 Then      ' Trace

            My.Forms.MDIParent1.ToolStripButton5.Enabled = False
            My.Forms.MDIParent1.ToolStripButton3.Enabled = False
            My.Forms.MDIParent1.tspDepth.Enabled = False
            picPalette.Visible = False

            s_TitlBar = EncoderState.InstallFolder & StringTable.DecodeString(77853)
            Me.Icon = New Drawing.Icon(s_TitlBar)

            ' Trace mode collapses Panel1 and gives the whole window to Panel2.
            SplitContainer1.Panel1MinSize = 0
            SplitContainer1.Panel1Collapsed = True

            ' Leaves a 100-pixel top and left margin. For example, a Panel2 of 1000 × 700 gives an
            ' A-scan 850 wide and 500 high. picPalVert then sits 5 pixels to its right at the same
            ' height.
            picAscan.Top = 100
            picAscan.Height = SplitContainer1.Panel2.Height - 200
            picAscan.Left = 100
            picAscan.Width = SplitContainer1.Panel2.Width - 150
            ' ################################################################################
            EncoderState.Flag04 = True
            '
            _cursor1Position = -10.0F
            ' Both cursors start unplaced, and the cursor coordinates start at 0, so a new trace
            ' view begins with no cursor drawn.
            _markerX = -10.0F
            '
            _cursor1Placed = False
            _cursor2Placed = False
            '
            DrawState.CursorPosY = 0.0
            DrawState.CursorPosX = 0.0
            ' ################################################################################

            picPalVert.Top = picAscan.Top
            picPalVert.Left = picAscan.Left + picAscan.Width + 5
            picPalVert.Width = 24

            picPalVert.Height = picAscan.Height

            ' The vertical palette is shown only when EncoderState.ByteCode03 equals 1.
            If EncoderState.ByteCode03 = 1 Then
                picPalVert.Visible = True
            Else
                picPalVert.Visible = False
            End If

            HSTrace.Left = picAscan.Left
            HSTrace.Width = picAscan.Width
            HSTrace.Top = SplitContainer1.Panel2.Height - HSTrace.Height - 10

            HSTrace.Minimum = 1
            ' Trace numbers run from 1 to EncoderState.TotalTraceCount, and every new trace view starts at
            ' trace 1.
            HSTrace.Maximum = EncoderState.TotalTraceCount
            HSTrace.SmallChange = 1
            HSTrace.Value = 1
            HSTrace.Visible = True


            My.Forms.MDIParent1.lblCurTrace.Text = _captionSecond & StringTable.DecodeString(3773) & _ascanDirty
            My.Forms.MDIParent1.lblCurTrace.Visible = True
            My.Forms.MDIParent1.lblCurTrace.Text = ""

            My.Forms.MDIParent1.UpdateStatusBar()

            ' ################################################################################
            ' Init
            ' ################################################################################
            GorBMPVertic()

            ' GET farb Basis Berechnung
            _sampleIndexE = 255 - EncoderState.TraceBackRed
            ' Each grid colour channel is 255 minus the matching background channel, so the grid
            ' contrasts with the background. For example, a background of (30, 60, 200) gives a
            ' grid of (225, 195, 55), and white gives black.
            _sampleIndexF = 255 - EncoderState.TraceBackGreen
            _sampleIndexG = 255 - EncoderState.TraceBackBlue
            '
            _gridColor = Color.FromArgb(_sampleIndexE, _sampleIndexF, _sampleIndexG)
            '
            _cursorPen2 = New Pen(_gridColor, 1.0F)
            _axisPen = New Pen(_gridColor, 1.0F)
            '
            _cursorPen2.DashCap = Drawing2D.DashCap.Round
            ' Both pens are 1 pixel wide. The cursor pen draws dashes of 5 on and 3 off, while the
            ' axis pen alternates 1 on and 1 off for a dotted line.
            _cursorPen2.DashPattern = New Single() {5, 3, 5, 3}
            '
            _axisPen.DashCap = Drawing2D.DashCap.Round
            _axisPen.DashPattern = New Single() {1, 1, 1, 1}
            ' ################################################################################

            _ascanDirty = HSTrace.Value

        End If

        My.Forms.MDIParent1.UpdateStatusBar()
        ResizeMe()

        ' When the view was opened with the offset option, the wait cursor is set here and the
        ' timer is started.
        If lblOpenGof.Text = StringTable.DecodeString(9950) Then
            Cursor = Cursors.WaitCursor
            GOffsetTimer.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Restores the split container to a single visible Panel1 with a minimum size of 60 and a
    ''' 2-pixel splitter.
    ''' </summary>
    Private Sub ResetSplitLayout()

        ' ################################################################
        SplitContainer1.Panel1MinSize = 60
        SplitContainer1.Panel2MinSize = 0
        SplitContainer1.Panel2Collapsed = True
        SplitContainer1.SplitterWidth = 2
        ' ################################################################

    End Sub


End Class
End Namespace
