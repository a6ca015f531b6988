' Runs when the main MDI window loads and prepares the whole window before first use. It sets the
' default thread culture and hides menu items and toolbar buttons depending on EncoderState.Int01.
' It then initializes shared flags in AppState, EncoderState, DrawState, HyperbolaState,
' RuntimeOptions and RunFlags. Each header of the two data grids is built the same way: set
' StatusMessages.StatusText from StringTable.DecodeString, call Show2, then read Value2. The
' drawing-tool controls are synced to the DrawState values and filled with the installed fonts,
' and the toolbar layout is loaded from Menu.xml in the install folder before menu localization
' and file association run.
Imports System.IO
Imports System.Drawing.Text
Imports System.Globalization
Imports App

Namespace PelmeLin
    Partial Public Class MDIParent1
        Inherits System.Windows.Forms.Form

        Private Sub HandleFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim myCIintl As New CultureInfo("en-US")
            ' The culture is assigned as the default for threads, not to this thread's
            ' CurrentCulture, so conversions later in this method do not necessarily use en-US.
            CultureInfo.DefaultThreadCurrentCulture = myCIintl
            AppState.IsReady = False

            ' Create3D is made visible first, so it stays visible unless the branch below hides
            ' it.
            Create3DToolStripMenuItem.Visible = True
            ' A value of 32 passes this test and also the next one, so it hides the union of both
            ' lists. A value of 1 hides only this first list.
            If EncoderState.Int01 = 1 Or EncoderState.Int01 = 32 Then
                ProjectToolStripMenuItem.Visible = False
                Create3DToolStripMenuItem.Visible = False
                SaveBatchToolStripMenuItem.Visible = False
                tbBatchSaving.Visible = False
                GoogleEarthToolStripMenuItem.Visible = False
                tbGooglE.Visible = False
                MultiviewToolStripMenuItem.Visible = False
                tstMultiview.Visible = False
                CropToolStripMenuItem.Visible = False
                HorCropToolStripMenuItem.Visible = False
                btnCrop.Visible = False
                HorizontalCropButton.Visible = False
                NormalizationToolStripMenuItem.Visible = False
                tstNorma.Visible = False
                tsTime2Dist.Visible = False
                SdfgsToolStripMenuItem.Visible = False
                MarkersToolStripMenuItem.Visible = False
                MarkerTools.Visible = False
                ObjectsToolStripMenuItem.Visible = False
                tsObjects.Visible = False
                VelocityAnalysisToolStripMenuItem1.Visible = False
                tsHyperbola.Visible = False
                LokalPeaksToolStripMenuItem.Visible = False
                btLockP.Visible = False

                MigrationToolStripMenuItem.Visible = False
                tbMigr.Visible = False
                EnvelopeToolStripMenuItem.Visible = False
                tsEnvelope.Visible = False

                TopographyToolStripMenuItem.Visible = False
                tbTopogCorr.Visible = False
                ResamplingToolStripMenuItem.Visible = False
                tsResampling.Visible = False
                tsLayers.Visible = False
                tbLayers.Visible = False
                BatchToolStripMenuItem.Visible = False
                tbBath.Visible = False
                MacroToolStripMenuItem.Visible = False
                tbMacro.Visible = False
                CoordinatesToolStripMenuItem.Visible = False
                tsCoordinats.Visible = False
                btnShowA.Visible = False
                tbShowWiggle.Visible = False
                WiggleTraceToolStripMenuItem.Visible = False
                ChangeViewToolStripMenuItem.Visible = False
                ToolStripButton3.Visible = False
                MeasureDistanceToolStripMenuItem.Visible = False
                ToolStripButton5.Visible = False
                tspDepth.Visible = False
                DepthToolStripMenuItem.Visible = False
            End If

            ' Several controls here were already hidden by the block above when the value is 32.
            ' Setting them False again changes nothing; the controls new to this list are hidden
            ' only for 32.
            If EncoderState.Int01 = 32 Then
                ToolStripButton4.Visible = False
                PDFToolStripMenuItem.Visible = False
                SaveBatchToolStripMenuItem.Visible = False
                tbBatchSaving.Visible = False
                PrintToolStripMenuItem.Visible = False
                PrintToolStripButton.Visible = False
                bnSettings.Visible = False
                OptionsToolStripMenuItem.Visible = False
                RulerSettingsToolStripMenuItem.Visible = False
                btRulerSettings.Visible = False
                btnShowA.Visible = False
                TraceViewToolStripMenuItem.Visible = False
                ChangeViewToolStripMenuItem.Visible = False
                ToolStripButton3.Visible = False
                WiggleTraceToolStripMenuItem.Visible = False
                tbShowWiggle.Visible = False
                tspDepth.Visible = False
                DepthToolStripMenuItem.Visible = False
                ToolStripButton5.Visible = False
                MeasureDistanceToolStripMenuItem.Visible = False
                ToolStripButton1.Visible = False
                SubDcButton.Visible = False
                tbSurface.Visible = False
                tbBatchSaving.Visible = False
                SaveBatchToolStripMenuItem.Visible = False
                DCToolStripMenuItem.Visible = False
                SurfaceToolStripMenuItem.Visible = False
                AnalysisToolStripMenuItem.Visible = False
                tsSaveAs.Visible = False
                btnSM.Visible = False
                DewowToolStripMenuItem.Visible = False
                SaveToolStripButton.Visible = False
            End If

            PlotSettings.IsZoomed = True
            EncoderState.Short96 = -1
            SignalBuffers.IsPaused = False
            DrawState.iCloseScane = False
            Text = EncoderState.Text05
            ' A value of -1 cannot also be 1 or 32, so this suffixed title only applies when
            ' neither hiding block ran.
            If EncoderState.Int01 = -1 Then Text = EncoderState.Text05 + " - ENGLISH"
            ' CType uses the culture this thread has at this point, which need not be the en-US
            ' default set above. Example: 2.5 becomes "2.5" and leaves UsesDecimalComma False, while "2,5"
            ' sets it True.
            Dim ds As Single = 2.5
            Dim gg As String = CType(ds, String)
            ' Any result without a period, including an unexpected format, counts as a decimal
            ' comma.
            If gg.Contains(".") = True Then
                EncoderState.UsesDecimalComma = False
            Else
                EncoderState.UsesDecimalComma = True
            End If

            TextSettings.ShowGrid = False
            AppState.IsLoaded = False
            RunFlags.IsCancelled = False

            ' Called only after the flags above are reset and UsesDecimalComma is decided, so
            ' anything it reads from them sees these values.
            StartAplicationX()

            EncoderState.PdfResolutionDpi = 72
            DataGrid.ColumnCount = 6
            DataGrid.ReadOnly = True
            ' MinValue is set before Value, so Value = 1 is already within the 1 to 3000 range
            ' when it is assigned.
            SpeedTrackBar.MinValue = 1
            SpeedTrackBar.MaxValue = 3000
            SpeedTrackBar.Value = 1
            With DataGrid.ColumnHeadersDefaultCellStyle
                .BackColor = Color.Navy
                .ForeColor = Color.White
                .Font = New Font(DataGrid.Font, FontStyle.Regular)
            End With
            ToolB.UseDefaultContextMenus = False

            With DataGrid
                ' W, the grid width minus 4, is the space shared among the visible columns.
                Dim W As Integer = DataGrid.Width - 4
                Dim Ivalue As Boolean = DataGrid.CommitEdit(DataGridViewDataErrorContexts.Formatting)
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                Dim LL As Short = 24
                ' Each header follows the same three steps. Set StatusText, call Show2, then take
                ' Value2 as the name; reading Value2 before Show2 would give the previous header's
                ' text.
                StatusMessages.StatusText = StringTable.DecodeString(47514)
                StatusMessages.Show2()
                ' The header names are kept in fields of the form as well as on the columns, so
                ' other code in the class can refer to the same text.
                _textN = StatusMessages.Value2
                .Columns(0).Name = _textN
                ' Column 0 is narrowed to its minimum width and hidden, so it takes none of W.
                .Columns(0).Width = .Columns(0).MinimumWidth
                .Columns(0).ToolTipText = _textN
                .Columns(0).Visible = False

                StatusMessages.StatusText = StringTable.DecodeString(47529)
                StatusMessages.Show2()
                DcColumn = StatusMessages.Value2
                .Columns(1).Name = DcColumn
                ' Each of the five shown columns gets W/5. Example: W=500 gives 100 each, and
                ' column 0 is hidden at its minimum width.
                .Columns(1).Width = W / 5
                ' W / 5 is a floating division, and the result is rounded when stored as an
                ' Integer width. Example: W = 503 gives 100.6, so each column is 101 wide and the
                ' five columns total 505, slightly more than W.
                .Columns(1).ToolTipText = DcColumn

                StatusMessages.StatusText = StringTable.DecodeString(47544)
                StatusMessages.Show2()
                SpeedColumn = StatusMessages.Value2
                .Columns(2).Name = SpeedColumn
                .Columns(2).Width = W / 5
                .Columns(2).ToolTipText = SpeedColumn

                StatusMessages.StatusText = StringTable.DecodeString(47559)
                StatusMessages.Show2()
                VelocityColumn = StatusMessages.Value2
                .Columns(3).Name = VelocityColumn
                .Columns(3).Width = W / 5
                .Columns(3).ToolTipText = VelocityColumn

                StatusMessages.StatusText = StringTable.DecodeString(13468)
                StatusMessages.Show2()
                FlowColumn = StatusMessages.Value2
                .Columns(4).Name = FlowColumn
                .Columns(4).Width = W / 5
                .Columns(4).ToolTipText = FlowColumn

                StatusMessages.StatusText = StringTable.DecodeString(47576)
                StatusMessages.Show2()
                RadiusColumn = StatusMessages.Value2
                .Columns(5).Name = RadiusColumn
                .Columns(5).Width = W / 5
                .Columns(5).ToolTipText = RadiusColumn
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
            End With
            LeftDataGrid.ColumnCount = 3
            LeftDataGrid.ReadOnly = True
            With LeftDataGrid.ColumnHeadersDefaultCellStyle
                .BackColor = Color.Navy
                .ForeColor = Color.White
                .Font = New Font(DataGrid.Font, FontStyle.Regular)
            End With

            With LeftDataGrid
                ' The three columns share W in the ratio 2 : 4 : 5 out of LL = 11. Example: W =
                ' 220 gives 40, 80 and 100.
                Dim W As Integer = LeftDataGrid.Width - 4
                Dim Ivalue As Boolean = LeftDataGrid.CommitEdit(DataGridViewDataErrorContexts.Formatting)
                .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
                .CellBorderStyle = DataGridViewCellBorderStyle.Single
                .GridColor = Color.Black
                .RowHeadersVisible = False
                Dim LL As Short = 11
                StatusMessages.StatusText = StringTable.DecodeString(47514)
                StatusMessages.Show2()
                .Columns(0).Name = StatusMessages.Value2
                ' Rounding can make the total differ from W. Example: W = 100 gives 18.18, 36.36
                ' and 45.45, which round to 18, 36 and 45, a total of 99.
                .Columns(0).Width = W * 2 / LL

                StatusMessages.StatusText = StringTable.DecodeString(47529)
                StatusMessages.Show2()
                .Columns(1).Name = StatusMessages.Value2
                .Columns(1).Width = W * 4 / LL

                StatusMessages.StatusText = StringTable.DecodeString(47544)
                StatusMessages.Show2()
                .Columns(2).Name = StatusMessages.Value2
                .Columns(2).Width = W * 5 / LL
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False

            End With
            ' The numbers assigned to Text properties here are converted implicitly to strings, so
            ' this box shows "1".
            txtAmL.Text = 1
            HyperbolaState.WidthValue = 64
            ' The width is converted to Integer before it is shown, so a fractional value would
            ' appear rounded in the text box.
            txtWidth.Text = CType(HyperbolaState.WidthValue, Integer)
            AmplitudeTrackBar.Value = 1
            HyperbolaState.BaseOffset = 150
            txtWidthL.Text = CType(HyperbolaState.BaseOffset, Integer)
            ' Color.FromArgb throws an ArgumentException if any of the three components lies
            ' outside 0 to 255.
            HyperbolaState.lineColor = Color.FromArgb(HyperbolaState.colorRblX, HyperbolaState.colorGblX, HyperbolaState.colorBblX)
            btnHColor.BackColor = HyperbolaState.lineColor
            btnLineColor.BackColor = HyperbolaState.lineColorL
            HyperbolaState.mousemoveProcesson = False
            RunFlags.vbMotionEvent = False
            RuntimeOptions.FrameRate = 50
            tsTanspProz.Text = Transparency50MenuItem.Text
            txtTraces.Text = 100
            ' ReDim gives TotalTraceCount + 1 elements, at indices 0 to TotalTraceCount.
            ReDim RuntimeOptions.Buffer(EncoderState.TotalTraceCount)
            RuntimeOptions.Locked = True

            DrawState.linetype = 7
            ' Line is checked and the other three shape items are cleared, so exactly one shape
            ' starts selected.
            LineToolStripMenuItem.Checked = True
            EToolStripMenuItem.Checked = False
            CurvesToolStripMenuItem.Checked = False
            RectangleToolStripMenuItem.Checked = False

            ' The label text is chosen for objType 0, 1 or 2. Any other value leaves tsLineType
            ' showing its previous text.
            If DrawState.objType = 0 Then
                StatusMessages.StatusText = StringTable.DecodeString(30451)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                tsLineType.Text = StatusMessages.SelectedFolderDescription
            End If
            If DrawState.objType = 1 Then
                StatusMessages.StatusText = StringTable.DecodeString(30466)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                tsLineType.Text = StatusMessages.SelectedFolderDescription
            End If
            If DrawState.objType = 2 Then
                StatusMessages.StatusText = StringTable.DecodeString(30481)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                tsLineType.Text = StatusMessages.SelectedFolderDescription
            End If

            ' bfsE works like two flags: adding 1 sets bold and adding 2 sets italic, so 3 checks
            ' both. Values outside 0 to 3 leave both buttons as they were, and the font checks
            ' further down can still override these states.
            If DrawState.bfsE = 0 Then
                btnBold.Checked = False
                btnItalic.Checked = False
            End If
            If DrawState.bfsE = 1 Then
                btnBold.Checked = True
                btnItalic.Checked = False
            End If
            If DrawState.bfsE = 2 Then
                btnBold.Checked = False
                btnItalic.Checked = True
            End If
            If DrawState.bfsE = 3 Then
                btnBold.Checked = True
                btnItalic.Checked = True
            End If

            ' The three labels show the stored components before they are combined into ObjColor.
            RedObjectLabel.Text = DrawState.ObjR
            GreenObjectLabel.Text = DrawState.ObjG
            BlueObjectLabel.Text = DrawState.ObjB
            DrawState.ObjColor = Color.FromArgb(DrawState.ObjR, DrawState.ObjG, DrawState.ObjB)
            picColor.BackColor = DrawState.ObjColor
            ' The 14 by 14 bitmap captures picColor after it is painted with ObjColor, so the
            ' button image shows the current object color.
            Dim pic As New Bitmap(14, 14)
            picColor.DrawToBitmap(pic, New Rectangle(0, 0, pic.Width, pic.Height))
            btnObjColor.Image = pic
            CallLineWidth()

            ' This uses the same objType codes as the label text above. Here 1 selects dots and 2
            ' selects dash, and any other value calls none of the three style routines.
            If DrawState.objType = 0 Then
                CallSolid()
                SolidToolStripMenuItem1.Checked = True
                DashToolStripMenuItem1.Checked = False
                DotsToolStripMenuItem1.Checked = False
            End If
            If DrawState.objType = 1 Then
                CallDots()
                SolidToolStripMenuItem1.Checked = False
                DashToolStripMenuItem1.Checked = False
                DotsToolStripMenuItem1.Checked = True
            End If
            If DrawState.objType = 2 Then
                CallDash()
                SolidToolStripMenuItem1.Checked = False
                DashToolStripMenuItem1.Checked = True
                DotsToolStripMenuItem1.Checked = False
            End If

            ' The size is written here and again after clamping below, so the box ends up showing
            ' the clamped value.
            txtFSize.Text = DrawState.fontSizeA
            ' The line width is rounded to an Integer for display. Example: a width of 2.5 rounds
            ' to 2 and shows "2 pt.".
            btnLineW.Text = CType(DrawState.lw, Integer) & " pt."
            Dim installedFontCollection As New System.Drawing.Text.InstalledFontCollection
            ' Get the array of FontFamily objects.
            Dim fontFamilies() As System.Drawing.FontFamily = installedFontCollection.Families()
            ' count starts at -1, so the first family lands at index 0. countS stays -1 unless
            ' Arial is found.
            Dim count As Integer = -1
            Dim countS As Integer = -1
            ' If no font families are found, fontsType keeps a single empty element.
            ReDim DrawState.fontsType(0)
            For Each fontFamily As System.Drawing.FontFamily In fontFamilies
                count = count + 1
                ' ReDim Preserve grows the array by one on each pass and keeps the names already
                ' stored. Array indices match cboFont item indices as long as the combo box
                ' started empty.
                ReDim Preserve DrawState.fontsType(count)
                DrawState.fontsType(count) = fontFamily.Name
                Dim bb As Integer = cboFont.Items.Add(fontFamily.Name)
                If fontFamily.Name = "Times New Roman" Then
                    ' timesFontNr is set only when Times New Roman is installed; otherwise it
                    ' keeps its earlier value.
                    DrawState.timesFontNr = count
                End If
                If fontFamily.Name = "Arial" Then
                    countS = count
                End If
            Next
            ' A value of -1 means no saved font choice. Arial is preferred, and Times New Roman is
            ' the fallback. Example: Arial at index 5 gives cboFontNr = 5.
            If DrawState.cboFontNr = -1 Then
                If countS >= 0 Then DrawState.cboFontNr = countS
                If countS = -1 Then DrawState.cboFontNr = DrawState.timesFontNr
            End If
            ' The index must be -1 or lower than the item count. A larger stored value throws
            ' ArgumentOutOfRangeException.
            cboFont.SelectedIndex = DrawState.cboFontNr
            ' The family is built from the selected name, so the style checks below apply to the
            ' font now shown.
            Dim fntFamily As New System.Drawing.FontFamily(cboFont.Text)
            btnBold.Enabled = True
            btnItalic.Enabled = True
            ' These checks run after the bfsE states were applied, so an unavailable style
            ' overrides the saved choice.
            If fntFamily.IsStyleAvailable(System.Drawing.FontStyle.Italic) = False Then
                btnItalic.Enabled = False
                btnItalic.Checked = False
            End If
            If fntFamily.IsStyleAvailable(System.Drawing.FontStyle.Bold) = False Then
                btnBold.Enabled = False
                btnBold.Checked = False
            End If
            ' A family without a regular style can only be drawn bold, so Bold is forced on and
            ' locked.
            If fntFamily.IsStyleAvailable(System.Drawing.FontStyle.Regular) = False Then
                btnBold.Enabled = False
                btnBold.Checked = True
            End If
            CallTransp()
            ' Sizes outside 9 to 30 are reset to 14. Example: a stored 40 becomes 14, while 9 and
            ' 30 are kept.
            If DrawState.fontSizeA < 9 Or DrawState.fontSizeA > 30 Then DrawState.fontSizeA = 14
            ' Adds the 22 sizes from 9 to 30, the same range the clamp above allows.
            For n As Short = 9 To 30
                Dim j As Integer = txtFSize.Items.Add(n)
            Next
            txtFSize.Text = DrawState.fontSizeA

            ' Only objRenderType 0 and 1 update the render button. Any other value leaves the
            ' image and objRender visibility unchanged.
            If DrawState.objRenderType = 0 Then
                tsRender.Image = tsBorderNo.Image
                objRender.Visible = False
            End If
            If DrawState.objRenderType = 1 Then
                tsRender.Image = tsBorder.Image
                objRender.Visible = True
            End If

            CallCurveOutLIne()

            ' strme starts as Nothing, so Finally closes it only if it was opened. If Menu.xml
            ' cannot be opened, there is no Catch, so the exception leaves this Load handler.
            Dim strme As FileStream = Nothing
            Dim pathMenuXML As String
            pathMenuXML = EncoderState.InstallFolder & "\Menu.xml"
            Try
                strme = New FileStream(pathMenuXML, FileMode.Open, FileAccess.Read)
                ToolB.LoadFromXML(strme)
            Finally
                If strme IsNot Nothing Then strme.Close()
            End Try
            ' Localization runs only after the toolbar layout has been loaded from XML.
            LocalizeMenuText()
            FileAssociation()
            tstTraceNr.Text = ""
            ' Update forces any invalidated parts of the status bar to repaint immediately.
            StatusBar.Update()
        End Sub

    End Class

End Namespace
