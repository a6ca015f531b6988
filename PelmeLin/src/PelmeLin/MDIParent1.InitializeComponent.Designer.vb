' MDIParent1's view: every control the Designer files declare, created and placed on the form.
Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then _components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Me.utAngle = New Infragistics.Win.UltraWinEditors.UltraTrackBar()
        Me.BAS1907 = New System.Windows.Forms.ToolStripMenuItem()
        Me.sfBAS = New System.Windows.Forms.SaveFileDialog()
        Me.SurfaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LokalPeaksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MigrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MacroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NormalizationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DewowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReverseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CropToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FormatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiltersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackgroundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GaineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsLayers = New System.Windows.Forms.ToolStripMenuItem()
        Me.BatchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileVerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileHorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Create3DProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Create3DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PaletteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLayers = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FFTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FullToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DcLimitList = New System.Windows.Forms.ListBox()
        Me.lstSpeedL = New System.Windows.Forms.ListBox()
        Me.lstY2 = New System.Windows.Forms.ListBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.lstY1 = New System.Windows.Forms.ListBox()
        Me.lstX2 = New System.Windows.Forms.ListBox()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.btnHColor = New System.Windows.Forms.Button()
        Me.btnLineColor = New System.Windows.Forms.Button()
        Me.LeftDataGrid = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RdpLabel = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me._components)
        Me.UltraFormattedTextEditor1 = New Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor()
        Me.txtM = New System.Windows.Forms.TextBox()
        Me.X1ListBox = New System.Windows.Forms.ListBox()
        Me.RadiusList = New System.Windows.Forms.ListBox()
        Me.T0List = New System.Windows.Forms.ListBox()
        Me.PyList = New System.Windows.Forms.ListBox()
        Me.DcList = New System.Windows.Forms.ListBox()
        Me.lstSpeed = New System.Windows.Forms.ListBox()
        Me.lstHypTrace = New System.Windows.Forms.ListBox()
        Me.lsthepval_A = New System.Windows.Forms.ListBox()
        Me.lsthepval_B = New System.Windows.Forms.ListBox()
        Me.lsta_hep = New System.Windows.Forms.ListBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.BHepList = New System.Windows.Forms.ListBox()
        Me.lstHyp_amount = New System.Windows.Forms.ListBox()
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnLastG = New System.Windows.Forms.ToolStripButton()
        Me.btnFastEndG = New System.Windows.Forms.ToolStripButton()
        Me.tbFramG = New System.Windows.Forms.ToolStripButton()
        Me.tbStopG = New System.Windows.Forms.ToolStripButton()
        Me.tbBackG = New System.Windows.Forms.ToolStripButton()
        Me.btnFastBackG = New System.Windows.Forms.ToolStripButton()
        Me.btnFirstG = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbStop = New System.Windows.Forms.ToolStripButton()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PDFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRecentFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RulerSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HeaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineTraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WiggleTraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SkipToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.JoinToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.FileNa = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SampleAmount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MaxAmount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DeleteDataFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmData = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.AddDataFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer3 = New System.Windows.Forms.Timer(Me._components)
        Me.FileSaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Timer2 = New System.Windows.Forms.Timer(Me._components)
        Me.tmRec = New System.Windows.Forms.Timer(Me._components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.ColorSelector = New System.Windows.Forms.ColorDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me._components)
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.BgrButton = New System.Windows.Forms.ToolStripButton()
        Me.btnGain = New System.Windows.Forms.ToolStripButton()
        Me.btnSM = New System.Windows.Forms.ToolStripButton()
        Me.SubDcButton = New System.Windows.Forms.ToolStripButton()
        Me.tbSurface = New System.Windows.Forms.ToolStripButton()
        Me.tsHyperbola = New System.Windows.Forms.ToolStripButton()
        Me.tbStack = New System.Windows.Forms.ToolStripButton()
        Me.btLockP = New System.Windows.Forms.ToolStripButton()
        Me.tbMigr = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbBath = New System.Windows.Forms.ToolStripButton()
        Me.tbLayers = New System.Windows.Forms.ToolStripButton()
        Me.tbMacro = New System.Windows.Forms.ToolStripButton()
        Me.tbStopMacro = New System.Windows.Forms.ToolStripButton()
        Me.lblRec = New System.Windows.Forms.ToolStripLabel()
        Me.lstMacro = New System.Windows.Forms.ListBox()
        Me.CreateNewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.tsEnvelope = New System.Windows.Forms.ToolStripButton()
        Me.EnvelopeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveBatchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.MacroToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbTopogCorr = New System.Windows.Forms.ToolStripButton()
        Me.ResamplingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsResampling = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.TopographyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDep = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsLabPath = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.pbSave = New System.Windows.Forms.ToolStripProgressBar()
        Me.PrBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblPS = New System.Windows.Forms.ToolStripLabel()
        Me.dlgSR = New System.Windows.Forms.SaveFileDialog()
        Me.picColor = New System.Windows.Forms.PictureBox()
        Me.picColor2 = New System.Windows.Forms.PictureBox()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.tsCallOutLine = New System.Windows.Forms.ToolStripButton()
        Me.tsCallText = New System.Windows.Forms.ToolStripButton()
        Me.tsCallShaps = New System.Windows.Forms.ToolStripButton()
        Me.tbnNone = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsObjectsOutlineType = New System.Windows.Forms.ToolStripSplitButton()
        Me.LineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RectangleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CurvesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnObjColor = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.objRender = New System.Windows.Forms.ToolStripButton()
        Me.tsLineType = New System.Windows.Forms.ToolStripSplitButton()
        Me.SolidToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DotsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DashToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnLineW = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsRender = New System.Windows.Forms.ToolStripButton()
        Me.TransparencyDropDownButton = New System.Windows.Forms.ToolStripDropDownButton()
        Me.EllipseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RectangleToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsTanspProz = New System.Windows.Forms.ToolStripSplitButton()
        Me.Transparency10MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency20MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency30MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency40MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency50MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency60MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency70MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency80MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Transparency90MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.cboFont = New System.Windows.Forms.ToolStripComboBox()
        Me.btnBold = New System.Windows.Forms.ToolStripButton()
        Me.txtFSize = New System.Windows.Forms.ToolStripComboBox()
        Me.btnItalic = New System.Windows.Forms.ToolStripButton()
        Me.txtObLW = New System.Windows.Forms.ToolStripComboBox()
        Me.tsBorderNo = New System.Windows.Forms.ToolStripButton()
        Me.tsBorder = New System.Windows.Forms.ToolStripButton()
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me._components)
        Me.ToolTip3 = New System.Windows.Forms.ToolTip(Me._components)
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.tbBatchSaving = New System.Windows.Forms.ToolStripButton()
        Me.PointInfoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CoordinatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ObjectsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MultiviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tstMultiview = New System.Windows.Forms.ToolStripButton()
        Me.MarkerTools = New System.Windows.Forms.ToolStripButton()
        Me.tsObjects = New System.Windows.Forms.ToolStripButton()
        Me.tstRange = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tstSamTrace = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tstTotDepth = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tstTraceNr = New System.Windows.Forms.ToolStripStatusLabel()
        Me.DataGrid = New System.Windows.Forms.DataGridView()
        Me.tbGooglE = New System.Windows.Forms.ToolStripButton()
        Me.tsTime2Dist = New System.Windows.Forms.ToolStripButton()
        Me.SdfgsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GoogleEarthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedObjectLabel = New System.Windows.Forms.Label()
        Me.BlueObjectLabel = New System.Windows.Forms.Label()
        Me.GreenObjectLabel = New System.Windows.Forms.Label()
        Me.ArrowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.toolLayers = New System.Windows.Forms.ToolStrip()
        Me.btnLayerColor = New System.Windows.Forms.ToolStripButton()
        Me.VelocityLabel = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtAmL = New System.Windows.Forms.Label()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.cmbLayerMode = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.txtSignalBred = New System.Windows.Forms.ToolStripTextBox()
        Me.cmbPhaseD = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.txtTraces = New System.Windows.Forms.ToolStripTextBox()
        Me.cmdFindL = New System.Windows.Forms.ToolStripButton()
        Me.btnStop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.btnDone = New System.Windows.Forms.ToolStripButton()
        Me.ProgressBar2 = New System.Windows.Forms.ToolStripProgressBar()
        Me.btnLoadL = New System.Windows.Forms.ToolStripButton()
        Me.btnReporter = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbLayerOff = New System.Windows.Forms.ToolStripButton()
        Me.btnRaiseLayer = New System.Windows.Forms.ToolStripButton()
        Me.btnDeletelayer = New System.Windows.Forms.ToolStripButton()
        Me.btnAddLayer = New System.Windows.Forms.ToolStripButton()
        Me.RemoveSection_b = New System.Windows.Forms.ToolStripButton()
        Me.btnViewL = New System.Windows.Forms.ToolStripDropDownButton()
        Me.OnlyLayersT = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitWindowT = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowProfileT = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayersSettings_b = New System.Windows.Forms.ToolStripButton()
        Me.btnon = New System.Windows.Forms.ToolStripButton()
        Me.cmbLayersN = New System.Windows.Forms.ToolStripComboBox()
        Me.HorizontalCropButton = New System.Windows.Forms.ToolStripButton()
        Me.btnShowA = New System.Windows.Forms.ToolStripButton()
        Me.HorCropToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbTraceInf = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblCurTrace = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnDelAll = New System.Windows.Forms.ToolStripButton()
        Me.lsthyp_samplNr = New System.Windows.Forms.ListBox()
        Me.tsDeletObject = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.tspDepth = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.DepthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TraceViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MeasureDistanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Velocity = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.UltraExplorerBarContainerControl1 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.Button3 = New Infragistics.Win.Misc.UltraButton()
        Me.UltraButton2 = New Infragistics.Win.Misc.UltraButton()
        Me.UltraButton1 = New Infragistics.Win.Misc.UltraButton()
        Me.btnSet = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel5 = New Infragistics.Win.Misc.UltraLabel()
        Me.Button2 = New Infragistics.Win.Misc.UltraButton()
        Me.txtWidth = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel4 = New Infragistics.Win.Misc.UltraLabel()
        Me.AmplitudeTrackBar = New Infragistics.Win.UltraWinEditors.UltraTrackBar()
        Me.UltraLabel32 = New Infragistics.Win.Misc.UltraLabel()
        Me.Button1 = New Infragistics.Win.Misc.UltraButton()
        Me.lblFN = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraExplorerBarContainerControl2 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.UltraButton3 = New Infragistics.Win.Misc.UltraButton()
        Me.UltraButton4 = New Infragistics.Win.Misc.UltraButton()
        Me.btnLDone = New Infragistics.Win.Misc.UltraButton()
        Me.btnLSet = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel8 = New Infragistics.Win.Misc.UltraLabel()
        Me.Button4 = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel7 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel6 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraExplorerBarContainerControl3 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.UltraButton8 = New Infragistics.Win.Misc.UltraButton()
        Me.Button6 = New Infragistics.Win.Misc.UltraButton()
        Me.Button5 = New Infragistics.Win.Misc.UltraButton()
        Me.txtGain = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtApert = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtSpeed = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel13 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel12 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel11 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraExplorerBarContainerControl6 = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl()
        Me.ToolB = New Infragistics.Win.UltraWinDock.UltraDockManager(Me._components)
        Me._MDIParent1AutoHideControl = New Infragistics.Win.UltraWinDock.AutoHideControl()
        Me.WindowDockingArea3 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.DockableWindow1 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.DockableWindow2 = New Infragistics.Win.UltraWinDock.DockableWindow()
        Me.WindowDockingArea1 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me._MDIParent1UnpinnedTabAreaTop = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._MDIParent1UnpinnedTabAreaBottom = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._MDIParent1UnpinnedTabAreaLeft = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me._MDIParent1UnpinnedTabAreaRight = New Infragistics.Win.UltraWinDock.UnpinnedTabArea()
        Me.WindowDockingArea4 = New Infragistics.Win.UltraWinDock.WindowDockingArea()
        Me.UltraFontNameEditor2 = New Infragistics.Win.UltraWinEditors.UltraFontNameEditor()
        Me.txtR = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel()
        Me.txtWidthL = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.UltraLabel10 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel9 = New Infragistics.Win.Misc.UltraLabel()
        Me.SpeedTrackBar = New Infragistics.Win.UltraWinEditors.UltraTrackBar()
        Me.treeFiles = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.TreeView = New Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.bnSettings = New System.Windows.Forms.ToolStripButton()
        Me.ScanDisplayButton = New System.Windows.Forms.ToolStripButton()
        Me.btRulerSettings = New System.Windows.Forms.ToolStripButton()
        Me.tbShowAscan1 = New System.Windows.Forms.ToolStripButton()
        Me.tbFileInfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.DefToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.OpenNewFile = New System.Windows.Forms.ToolStripButton()
        Me.tbShowAscan2 = New System.Windows.Forms.ToolStripButton()
        Me.tbShowWiggle = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.UndoButton = New System.Windows.Forms.ToolStripButton()
        Me.RedoButton = New System.Windows.Forms.ToolStripButton()
        Me.tbSkip = New System.Windows.Forms.ToolStripButton()
        Me.btnStitch = New System.Windows.Forms.ToolStripButton()
        Me.btnCut = New System.Windows.Forms.ToolStripButton()
        Me.btnCrop = New System.Windows.Forms.ToolStripButton()
        Me.tstNorma = New System.Windows.Forms.ToolStripButton()
        Me.btnReverseFile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPalette = New System.Windows.Forms.ToolStripButton()
        Me.btZoom = New System.Windows.Forms.ToolStripButton()
        Me.btnPointInfo = New System.Windows.Forms.ToolStripButton()
        Me.tsCoordinats = New System.Windows.Forms.ToolStripButton()
        Me.btnFFT = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.VelocityAnalysisToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip.SuspendLayout()
        Me.StatusBar.SuspendLayout()
        Me.SuspendLayout()
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.ProjectToolStripMenuItem, Me.EditMenu, Me.ViewMenu, Me.ToolsMenu, Me.FormatToolStripMenuItem, Me.AnalysisToolStripMenuItem, Me.Create3DToolStripMenuItem, Me.WindowsMenu, Me.HelpMenu})
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.OpenFileToolStripMenuItem, Me.ToolStripSeparator3, Me.SaveToolStripMenuItem, Me.tsSaveAs, Me.SaveBatchToolStripMenuItem, Me.ToolStripSeparator4, Me.PrintToolStripMenuItem, Me.PDFToolStripMenuItem, Me.PictureToolStripMenuItem, Me.ToolStripSeparator5, Me.mnuRecentFile, Me.ExitToolStripMenuItem})
        Me.mnuRecentFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile1, Me.mnuFile2, Me.mnuFile3, Me.mnuFile4})
        Me.ProjectToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenProjectToolStripMenuItem, Me.CreateProjectToolStripMenuItem, Me.PopToolStripMenuItem, Me.RenameProjectToolStripMenuItem})
        Me.EditMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.SkipToolStripMenuItem, Me.JoinToolStripMenuItem, Me.CutToolStripMenuItem, Me.CropToolStripMenuItem, Me.HorCropToolStripMenuItem, Me.NormalizationToolStripMenuItem, Me.ReverseToolStripMenuItem, Me.MarkersToolStripMenuItem, Me.ObjectsToolStripMenuItem, Me.SdfgsToolStripMenuItem})
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LineTraceToolStripMenuItem, Me.BToolStripMenuItem, Me.WiggleTraceToolStripMenuItem, Me.MultiviewToolStripMenuItem, Me.TraceViewToolStripMenuItem, Me.ChangeViewToolStripMenuItem, Me.MeasureDistanceToolStripMenuItem, Me.DepthToolStripMenuItem, Me.mnuLayers})
        Me.ToolsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem, Me.RulerSettingsToolStripMenuItem, Me.HeaderToolStripMenuItem, Me.BAS1907, Me.DefToolStripMenuItem})
        Me.FormatToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FiltersToolStripMenuItem, Me.BackgroundToolStripMenuItem, Me.GaineToolStripMenuItem, Me.DewowToolStripMenuItem, Me.DCToolStripMenuItem, Me.SurfaceToolStripMenuItem, Me.VelocityAnalysisToolStripMenuItem1, Me.StackToolStripMenuItem, Me.LokalPeaksToolStripMenuItem, Me.MigrationToolStripMenuItem, Me.EnvelopeToolStripMenuItem, Me.MacroToolStripMenuItem, Me.tsLayers, Me.BatchToolStripMenuItem, Me.ResamplingToolStripMenuItem, Me.TopographyToolStripMenuItem})
        Me.AnalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PaletteToolStripMenuItem, Me.ZoomToolStripMenuItem, Me.PointInfoToolStripMenuItem1, Me.FFTToolStripMenuItem, Me.CoordinatesToolStripMenuItem, Me.GoogleEarthToolStripMenuItem})
        Me.FFTToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FullToolStripMenuItem, Me.PartialToolStripMenuItem})
        Me.Create3DToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Create3DProjectToolStripMenuItem})
        Me.WindowsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CascadeToolStripMenuItem, Me.TileVerticalToolStripMenuItem, Me.TileHorizontalToolStripMenuItem, Me.CloseAllToolStripMenuItem})
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.cmData.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateNewToolStripMenuItem, Me.AddDataFileToolStripMenuItem, Me.DeleteDataFileToolStripMenuItem, Me.MacroToolStripMenuItem1})
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenNewFile, Me.SaveToolStripButton, Me.tbBatchSaving, Me.PrintToolStripButton, Me.ToolStripButton4, Me.ToolStripSeparator1, Me.ScanDisplayButton, Me.bnSettings, Me.btRulerSettings, Me.tbFileInfo, Me.tbShowAscan1, Me.tbShowAscan2, Me.tbShowWiggle, Me.btnShowA, Me.ToolStripSeparator2, Me.UndoButton, Me.RedoButton, Me.ToolStripSeparator9, Me.tbSkip, Me.btnStitch, Me.btnCut, Me.btnCrop, Me.HorizontalCropButton, Me.tstNorma, Me.btnReverseFile, Me.ToolStripSeparator12, Me.btnPalette, Me.btZoom, Me.btnPointInfo, Me.tsCoordinats, Me.btnFFT, Me.tbGooglE, Me.tsTime2Dist, Me.ToolStripButton3, Me.ToolStripButton5, Me.tspDepth, Me.ToolStripSeparator7, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator8, Me.HelpToolStripButton})
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BgrButton, Me.btnGain, Me.btnSM, Me.SubDcButton, Me.tbSurface, Me.tsHyperbola, Me.tbStack, Me.btLockP, Me.tbMigr, Me.tsEnvelope, Me.tbTopogCorr, Me.tsResampling, Me.tbLayers, Me.MarkerTools, Me.tsObjects, Me.tstMultiview, Me.tbBath, Me.ToolStripSeparator13, Me.tbMacro, Me.tbStopMacro, Me.lblRec})
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsCallOutLine, Me.tsCallText, Me.tsCallShaps, Me.tbnNone, Me.tsDeletObject, Me.ToolStripSeparator15, Me.tsObjectsOutlineType, Me.btnObjColor, Me.ToolStripLabel2, Me.tsRender, Me.objRender, Me.tsLineType, Me.btnLineW, Me.TransparencyDropDownButton, Me.tsTanspProz, Me.ToolStripLabel1, Me.cboFont, Me.txtFSize, Me.btnBold, Me.btnItalic, Me.txtObLW, Me.tsBorderNo, Me.tsBorder})
        Me.tsObjectsOutlineType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LineToolStripMenuItem, Me.EToolStripMenuItem, Me.RectangleToolStripMenuItem, Me.CurvesToolStripMenuItem, Me.ArrowToolStripMenuItem})
        Me.tsLineType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SolidToolStripMenuItem1, Me.DotsToolStripMenuItem1, Me.DashToolStripMenuItem1})
        Me.btnLineW.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem21})
        Me.TransparencyDropDownButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EllipseToolStripMenuItem, Me.RectangleToolStripMenuItem1})
        Me.tsTanspProz.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Transparency10MenuItem, Me.Transparency20MenuItem, Me.Transparency30MenuItem, Me.Transparency40MenuItem, Me.Transparency50MenuItem, Me.Transparency60MenuItem, Me.Transparency70MenuItem, Me.Transparency80MenuItem, Me.Transparency90MenuItem})
        Me.toolLayers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnLayerColor, Me.VelocityLabel, Me.ToolStripSeparator14, Me.ToolStripLabel3, Me.cmbLayerMode, Me.ToolStripLabel4, Me.txtSignalBred, Me.cmbPhaseD, Me.ToolStripSeparator16, Me.txtTraces, Me.cmdFindL, Me.btnStop, Me.btnDone, Me.btnon, Me.ProgressBar2, Me.ToolStripSeparator18, Me.btnLoadL, Me.ToolStripButton12, Me.btnReporter, Me.ToolStripSeparator19, Me.cmbLayersN, Me.btnAddLayer, Me.btnRaiseLayer, Me.btnDeletelayer, Me.btnDelAll, Me.tbLayerOff, Me.RemoveSection_b, Me.btnViewL, Me.LayersSettings_b})
        Me.btnViewL.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OnlyLayersT, Me.SplitWindowT, Me.ShowProfileT})
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnFirstG, Me.btnFastBackG, Me.tbBackG, Me.tbStopG, Me.tbFramG, Me.btnFastEndG, Me.btnLastG, Me.ToolStripSeparator10, Me.tbStop, Me.lblPS, Me.pbSave})
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileNa, Me.tsLabPath, Me.SampleAmount, Me.MaxAmount, Me.lblDep, Me.tstRange, Me.tstSamTrace, Me.tstTotDepth, Me.tstTraceNr, Me.lbTraceInf, Me.lblCurTrace, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ProgressBar, Me.PrBar})
        Me.utAngle.Name = "utAngle"
        Me.utAngle.Location = New System.Drawing.Point(4, 4)
        Me.utAngle.Size = New System.Drawing.Size(230, 45)
        Me.BAS1907.Name = "BAS1907"
        Me.BAS1907.Text = "BAS1907"
        Me.BAS1907.Tag = "BAS1907"
        Me.SurfaceToolStripMenuItem.Name = "SurfaceToolStripMenuItem"
        Me.SurfaceToolStripMenuItem.Text = "Surface"
        Me.SurfaceToolStripMenuItem.Tag = "Surface"
        Me.LokalPeaksToolStripMenuItem.Name = "LokalPeaksToolStripMenuItem"
        Me.LokalPeaksToolStripMenuItem.Text = "Lokal Peaks"
        Me.LokalPeaksToolStripMenuItem.Tag = "Lokal Peaks"
        Me.MigrationToolStripMenuItem.Name = "MigrationToolStripMenuItem"
        Me.MigrationToolStripMenuItem.Text = "Migration"
        Me.MigrationToolStripMenuItem.Tag = "Migration"
        Me.DCToolStripMenuItem.Name = "DCToolStripMenuItem"
        Me.DCToolStripMenuItem.Text = "DC"
        Me.DCToolStripMenuItem.Tag = "DC"
        Me.MacroToolStripMenuItem.Name = "MacroToolStripMenuItem"
        Me.MacroToolStripMenuItem.Text = "Macro"
        Me.MacroToolStripMenuItem.Tag = "Macro"
        Me.NormalizationToolStripMenuItem.Name = "NormalizationToolStripMenuItem"
        Me.NormalizationToolStripMenuItem.Text = "Normalization"
        Me.NormalizationToolStripMenuItem.Tag = "Normalization"
        Me.DewowToolStripMenuItem.Name = "DewowToolStripMenuItem"
        Me.DewowToolStripMenuItem.Text = "Dewow"
        Me.DewowToolStripMenuItem.Tag = "Dewow"
        Me.ReverseToolStripMenuItem.Name = "ReverseToolStripMenuItem"
        Me.ReverseToolStripMenuItem.Text = "Reverse"
        Me.ReverseToolStripMenuItem.Tag = "Reverse"
        Me.CropToolStripMenuItem.Name = "CropToolStripMenuItem"
        Me.CropToolStripMenuItem.Text = "Crop"
        Me.CropToolStripMenuItem.Tag = "Crop"
        Me.FormatToolStripMenuItem.Name = "FormatToolStripMenuItem"
        Me.FormatToolStripMenuItem.Text = "P&rocessing"
        Me.FormatToolStripMenuItem.Tag = "Processing"
        Me.FiltersToolStripMenuItem.Name = "FiltersToolStripMenuItem"
        Me.FiltersToolStripMenuItem.Text = "Filters"
        Me.FiltersToolStripMenuItem.Tag = "Filters"
        Me.BackgroundToolStripMenuItem.Name = "BackgroundToolStripMenuItem"
        Me.BackgroundToolStripMenuItem.Text = "Background"
        Me.BackgroundToolStripMenuItem.Tag = "Background"
        Me.GaineToolStripMenuItem.Name = "GaineToolStripMenuItem"
        Me.GaineToolStripMenuItem.Text = "Gain"
        Me.GaineToolStripMenuItem.Tag = "Gain"
        Me.tsLayers.Name = "tsLayers"
        Me.tsLayers.Text = "Layers"
        Me.tsLayers.Tag = "Layers"
        Me.BatchToolStripMenuItem.Name = "BatchToolStripMenuItem"
        Me.BatchToolStripMenuItem.Text = "Batch"
        Me.BatchToolStripMenuItem.Tag = "Batch"
        Me.TileVerticalToolStripMenuItem.Name = "TileVerticalToolStripMenuItem"
        Me.TileVerticalToolStripMenuItem.Text = "Tile Vertical"
        Me.TileVerticalToolStripMenuItem.Tag = "Tile Vertical"
        Me.TileHorizontalToolStripMenuItem.Name = "TileHorizontalToolStripMenuItem"
        Me.TileHorizontalToolStripMenuItem.Text = "Tile Horizontal"
        Me.TileHorizontalToolStripMenuItem.Tag = "Tile Horizontal"
        Me.CascadeToolStripMenuItem.Name = "CascadeToolStripMenuItem"
        Me.CascadeToolStripMenuItem.Text = "Cascade"
        Me.CascadeToolStripMenuItem.Tag = "Cascade"
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseAllToolStripMenuItem.Text = "Close All"
        Me.CloseAllToolStripMenuItem.Tag = "Close All"
        Me.Create3DProjectToolStripMenuItem.Name = "Create3DProjectToolStripMenuItem"
        Me.Create3DProjectToolStripMenuItem.Text = "Create3DProject"
        Me.Create3DProjectToolStripMenuItem.Tag = "Create3DProject"
        Me.WindowsMenu.Name = "WindowsMenu"
        Me.WindowsMenu.Text = "&Window"
        Me.WindowsMenu.Tag = "Window"
        Me.Create3DToolStripMenuItem.Name = "Create3DToolStripMenuItem"
        Me.Create3DToolStripMenuItem.Text = "Create3D"
        Me.Create3DToolStripMenuItem.Tag = "Create3D"
        Me.PaletteToolStripMenuItem.Name = "PaletteToolStripMenuItem"
        Me.PaletteToolStripMenuItem.Text = "Palette"
        Me.PaletteToolStripMenuItem.Tag = "Palette"
        Me.mnuLayers.Name = "mnuLayers"
        Me.mnuLayers.Text = "Layers"
        Me.mnuLayers.Tag = "Layers"
        Me.mnuLayers.Visible = False
        Me.ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem"
        Me.ZoomToolStripMenuItem.Text = "Zoom"
        Me.ZoomToolStripMenuItem.Tag = "Zoom"
        Me.AnalysisToolStripMenuItem.Name = "AnalysisToolStripMenuItem"
        Me.AnalysisToolStripMenuItem.Text = "&Analysis"
        Me.AnalysisToolStripMenuItem.Tag = "Analysis"
        Me.FFTToolStripMenuItem.Name = "FFTToolStripMenuItem"
        Me.FFTToolStripMenuItem.Text = "FFT"
        Me.FFTToolStripMenuItem.Tag = "FFT"
        Me.FullToolStripMenuItem.Name = "FullToolStripMenuItem"
        Me.FullToolStripMenuItem.Text = "Full"
        Me.FullToolStripMenuItem.Tag = "Full"
        Me.PartialToolStripMenuItem.Name = "PartialToolStripMenuItem"
        Me.PartialToolStripMenuItem.Text = "Partial"
        Me.PartialToolStripMenuItem.Tag = "Partial"
        Me.DcLimitList.Name = "DcLimitList"
        Me.DcLimitList.Size = New System.Drawing.Size(120, 95)
        Me.DcLimitList.Visible = False
        Me.lstSpeedL.Name = "lstSpeedL"
        Me.lstSpeedL.Size = New System.Drawing.Size(120, 95)
        Me.lstSpeedL.Visible = False
        Me.lstY2.Name = "lstY2"
        Me.lstY2.Size = New System.Drawing.Size(120, 95)
        Me.lstY2.Visible = False
        Me.lstY1.Name = "lstY1"
        Me.lstY1.Size = New System.Drawing.Size(120, 95)
        Me.lstY1.Visible = False
        Me.lstX2.Name = "lstX2"
        Me.lstX2.Size = New System.Drawing.Size(120, 95)
        Me.lstX2.Visible = False
        Me.btnHColor.Name = "btnHColor"
        Me.btnHColor.Text = "HColor"
        Me.btnHColor.Tag = "HColor"
        Me.btnHColor.Location = New System.Drawing.Point(4, 4)
        Me.btnHColor.Size = New System.Drawing.Size(23, 23)
        Me.btnLineColor.Name = "btnLineColor"
        Me.btnLineColor.Text = "Line Color"
        Me.btnLineColor.Tag = "Line Color"
        Me.btnLineColor.Location = New System.Drawing.Point(4, 53)
        Me.btnLineColor.Size = New System.Drawing.Size(23, 23)
        Me.LeftDataGrid.Name = "LeftDataGrid"
        Me.LeftDataGrid.Location = New System.Drawing.Point(4, 80)
        Me.LeftDataGrid.Size = New System.Drawing.Size(230, 150)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Label1"
        Me.Label1.Tag = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 18)
        Me.Label1.Visible = False
        Me.RdpLabel.Name = "RdpLabel"
        Me.RdpLabel.Text = "Rdp Label"
        Me.RdpLabel.Tag = "Rdp Label"
        Me.RdpLabel.Location = New System.Drawing.Point(4, 4)
        Me.RdpLabel.Size = New System.Drawing.Size(100, 18)
        Me.UltraFormattedTextEditor1.Name = "UltraFormattedTextEditor1"
        Me.UltraFormattedTextEditor1.Size = New System.Drawing.Size(100, 20)
        Me.UltraFormattedTextEditor1.Visible = False
        Me.txtM.Name = "txtM"
        Me.txtM.Size = New System.Drawing.Size(100, 20)
        Me.X1ListBox.Name = "X1ListBox"
        Me.X1ListBox.Size = New System.Drawing.Size(120, 95)
        Me.X1ListBox.Visible = False
        Me.RadiusList.Name = "RadiusList"
        Me.RadiusList.Size = New System.Drawing.Size(120, 95)
        Me.RadiusList.Visible = False
        Me.T0List.Name = "T0List"
        Me.T0List.Size = New System.Drawing.Size(120, 95)
        Me.T0List.Visible = False
        Me.PyList.Name = "PyList"
        Me.PyList.Size = New System.Drawing.Size(120, 95)
        Me.PyList.Visible = False
        Me.DcList.Name = "DcList"
        Me.DcList.Size = New System.Drawing.Size(120, 95)
        Me.DcList.Visible = False
        Me.lstSpeed.Name = "lstSpeed"
        Me.lstSpeed.Size = New System.Drawing.Size(120, 95)
        Me.lstSpeed.Visible = False
        Me.lstHypTrace.Name = "lstHypTrace"
        Me.lstHypTrace.Size = New System.Drawing.Size(120, 95)
        Me.lstHypTrace.Visible = False
        Me.lsthepval_A.Name = "lsthepval_A"
        Me.lsthepval_A.Size = New System.Drawing.Size(120, 95)
        Me.lsthepval_A.Visible = False
        Me.lsthepval_B.Name = "lsthepval_B"
        Me.lsthepval_B.Size = New System.Drawing.Size(120, 95)
        Me.lsthepval_B.Visible = False
        Me.lsta_hep.Name = "lsta_hep"
        Me.lsta_hep.Size = New System.Drawing.Size(120, 95)
        Me.lsta_hep.Visible = False
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.Visible = False
        Me.BHepList.Name = "BHepList"
        Me.BHepList.Size = New System.Drawing.Size(120, 95)
        Me.BHepList.Visible = False
        Me.lstHyp_amount.Name = "lstHyp_amount"
        Me.lstHyp_amount.Size = New System.Drawing.Size(120, 95)
        Me.lstHyp_amount.Visible = False
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(120, 95)
        Me.lstFiles.Visible = False
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnLastG.Name = "btnLastG"
        Me.btnLastG.Text = "Last G"
        Me.btnLastG.Tag = "Last G"
        Me.btnFastEndG.Name = "btnFastEndG"
        Me.btnFastEndG.Text = "Fast End G"
        Me.btnFastEndG.Tag = "Fast End G"
        Me.tbFramG.Name = "tbFramG"
        Me.tbFramG.Text = "Fram G"
        Me.tbFramG.Tag = "Fram G"
        Me.tbStopG.Name = "tbStopG"
        Me.tbStopG.Text = "Stop G"
        Me.tbStopG.Tag = "Stop G"
        Me.tbBackG.Name = "tbBackG"
        Me.tbBackG.Text = "Back G"
        Me.tbBackG.Tag = "Back G"
        Me.btnFastBackG.Name = "btnFastBackG"
        Me.btnFastBackG.Text = "Fast Back G"
        Me.btnFastBackG.Tag = "Fast Back G"
        Me.btnFirstG.Name = "btnFirstG"
        Me.btnFirstG.Text = "First G"
        Me.btnFirstG.Tag = "First G"
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.tbStop.Name = "tbStop"
        Me.tbStop.Text = "Stop"
        Me.tbStop.Tag = "Stop"
        Me.tbStop.Visible = False
        Me.MenuStrip.Name = "MenuStrip"
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Text = "&File"
        Me.FileMenu.Tag = "File"
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Text = "Open"
        Me.OpenToolStripMenuItem.Tag = "Open"
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Text = "Save"
        Me.SaveToolStripMenuItem.Tag = "Save"
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Text = "Print"
        Me.PrintToolStripMenuItem.Tag = "Print"
        Me.PDFToolStripMenuItem.Name = "PDFToolStripMenuItem"
        Me.PDFToolStripMenuItem.Text = "PDF"
        Me.PDFToolStripMenuItem.Tag = "PDF"
        Me.PictureToolStripMenuItem.Name = "PictureToolStripMenuItem"
        Me.PictureToolStripMenuItem.Text = "Picture"
        Me.PictureToolStripMenuItem.Tag = "Picture"
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.mnuRecentFile.Name = "mnuRecentFile"
        Me.mnuRecentFile.Text = "Recent Files"
        Me.mnuRecentFile.Tag = "Recent Files"
        Me.mnuFile4.Name = "mnuFile4"
        Me.mnuFile4.Text = "File4"
        Me.mnuFile4.Tag = "File4"
        Me.mnuFile4.Visible = False
        Me.mnuFile3.Name = "mnuFile3"
        Me.mnuFile3.Text = "File3"
        Me.mnuFile3.Tag = "File3"
        Me.mnuFile3.Visible = False
        Me.mnuFile2.Name = "mnuFile2"
        Me.mnuFile2.Text = "File2"
        Me.mnuFile2.Tag = "File2"
        Me.mnuFile2.Visible = False
        Me.mnuFile1.Name = "mnuFile1"
        Me.mnuFile1.Text = "File1"
        Me.mnuFile1.Tag = "File1"
        Me.mnuFile1.Visible = False
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "Exit"
        Me.ExitToolStripMenuItem.Tag = "Exit"
        Me.ProjectToolStripMenuItem.Name = "ProjectToolStripMenuItem"
        Me.ProjectToolStripMenuItem.Text = "&Project"
        Me.ProjectToolStripMenuItem.Tag = "Project"
        Me.OpenProjectToolStripMenuItem.Name = "OpenProjectToolStripMenuItem"
        Me.OpenProjectToolStripMenuItem.Text = "Open Project"
        Me.OpenProjectToolStripMenuItem.Tag = "Open Project"
        Me.CreateProjectToolStripMenuItem.Name = "CreateProjectToolStripMenuItem"
        Me.CreateProjectToolStripMenuItem.Text = "Create Project"
        Me.CreateProjectToolStripMenuItem.Tag = "Create Project"
        Me.ToolsMenu.Name = "ToolsMenu"
        Me.ToolsMenu.Text = "&Tools"
        Me.ToolsMenu.Tag = "Tools"
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Text = "Options"
        Me.OptionsToolStripMenuItem.Tag = "Options"
        Me.RulerSettingsToolStripMenuItem.Name = "RulerSettingsToolStripMenuItem"
        Me.RulerSettingsToolStripMenuItem.Text = "Ruler Settings"
        Me.RulerSettingsToolStripMenuItem.Tag = "Ruler Settings"
        Me.HeaderToolStripMenuItem.Name = "HeaderToolStripMenuItem"
        Me.HeaderToolStripMenuItem.Text = "Header"
        Me.HeaderToolStripMenuItem.Tag = "Header"
        Me.ViewMenu.Name = "ViewMenu"
        Me.ViewMenu.Text = "&View"
        Me.ViewMenu.Tag = "View"
        Me.LineTraceToolStripMenuItem.Name = "LineTraceToolStripMenuItem"
        Me.LineTraceToolStripMenuItem.Text = "Line Trace"
        Me.LineTraceToolStripMenuItem.Tag = "Line Trace"
        Me.BToolStripMenuItem.Name = "BToolStripMenuItem"
        Me.BToolStripMenuItem.Text = "B-Scan"
        Me.BToolStripMenuItem.Tag = "B-Scan"
        Me.WiggleTraceToolStripMenuItem.Name = "WiggleTraceToolStripMenuItem"
        Me.WiggleTraceToolStripMenuItem.Text = "Wiggle Trace"
        Me.WiggleTraceToolStripMenuItem.Tag = "Wiggle Trace"
        Me.EditMenu.Name = "EditMenu"
        Me.EditMenu.Text = "&Edit"
        Me.EditMenu.Tag = "Edit"
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.Text = "Undo"
        Me.UndoToolStripMenuItem.Tag = "Undo"
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.Text = "Redo"
        Me.RedoToolStripMenuItem.Tag = "Redo"
        Me.SkipToolStripMenuItem.Name = "SkipToolStripMenuItem"
        Me.SkipToolStripMenuItem.Text = "Skip"
        Me.SkipToolStripMenuItem.Tag = "Skip"
        Me.JoinToolStripMenuItem.Name = "JoinToolStripMenuItem"
        Me.JoinToolStripMenuItem.Text = "Join"
        Me.JoinToolStripMenuItem.Tag = "Join"
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Text = "Cut"
        Me.CutToolStripMenuItem.Tag = "Cut"
        Me.StatusBar.Name = "StatusBar"
        Me.FileNa.Name = "FileNa"
        Me.FileNa.Text = "File Na"
        Me.FileNa.Tag = "File Na"
        Me.SampleAmount.Name = "SampleAmount"
        Me.SampleAmount.Text = ""
        Me.MaxAmount.Name = "MaxAmount"
        Me.MaxAmount.Text = ""
        Me.DeleteDataFileToolStripMenuItem.Name = "DeleteDataFileToolStripMenuItem"
        Me.DeleteDataFileToolStripMenuItem.Text = "Delete Data File"
        Me.DeleteDataFileToolStripMenuItem.Tag = "Delete Data File"
        Me.cmData.Name = "cmData"
        Me.AddDataFileToolStripMenuItem.Name = "AddDataFileToolStripMenuItem"
        Me.AddDataFileToolStripMenuItem.Text = "Add Data File"
        Me.AddDataFileToolStripMenuItem.Tag = "Add Data File"
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.BgrButton.Name = "BgrButton"
        Me.BgrButton.Text = "Bgr Button"
        Me.BgrButton.Tag = "Bgr Button"
        Me.btnGain.Name = "btnGain"
        Me.btnGain.Text = "Gain"
        Me.btnGain.Tag = "Gain"
        Me.btnSM.Name = "btnSM"
        Me.btnSM.Text = "SM"
        Me.btnSM.Tag = "SM"
        Me.SubDcButton.Name = "SubDcButton"
        Me.SubDcButton.Text = "Sub Dc Button"
        Me.SubDcButton.Tag = "Sub Dc Button"
        Me.tbSurface.Name = "tbSurface"
        Me.tbSurface.Text = "Surface"
        Me.tbSurface.Tag = "Surface"
        Me.tsHyperbola.Name = "tsHyperbola"
        Me.tsHyperbola.Text = "Hyperbola"
        Me.tsHyperbola.Tag = "Hyperbola"
        Me.tbStack.Name = "tbStack"
        Me.tbStack.Text = "Stack"
        Me.tbStack.Tag = "Stack"
        Me.btLockP.Name = "btLockP"
        Me.btLockP.Text = "Lock P"
        Me.btLockP.Tag = "Lock P"
        Me.tbMigr.Name = "tbMigr"
        Me.tbMigr.Text = "Migr"
        Me.tbMigr.Tag = "Migr"
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.tbBath.Name = "tbBath"
        Me.tbBath.Text = "Bath"
        Me.tbBath.Tag = "Bath"
        Me.tbLayers.Name = "tbLayers"
        Me.tbLayers.Text = "Layers"
        Me.tbLayers.Tag = "Layers"
        Me.tbMacro.Name = "tbMacro"
        Me.tbMacro.Text = "Macro"
        Me.tbMacro.Tag = "Macro"
        Me.tbStopMacro.Name = "tbStopMacro"
        Me.tbStopMacro.Text = "Stop Macro"
        Me.tbStopMacro.Tag = "Stop Macro"
        Me.tbStopMacro.Visible = False
        Me.lblRec.Name = "lblRec"
        Me.lblRec.Text = "Rec"
        Me.lblRec.Tag = "Rec"
        Me.lblRec.Visible = False
        Me.lstMacro.Name = "lstMacro"
        Me.lstMacro.Size = New System.Drawing.Size(120, 95)
        Me.lstMacro.Visible = False
        Me.CreateNewToolStripMenuItem.Name = "CreateNewToolStripMenuItem"
        Me.CreateNewToolStripMenuItem.Text = "Create New"
        Me.CreateNewToolStripMenuItem.Tag = "Create New"
        Me.RenameProjectToolStripMenuItem.Name = "RenameProjectToolStripMenuItem"
        Me.RenameProjectToolStripMenuItem.Text = "Rename Project"
        Me.RenameProjectToolStripMenuItem.Tag = "Rename Project"
        Me.tsEnvelope.Name = "tsEnvelope"
        Me.tsEnvelope.Text = "Envelope"
        Me.tsEnvelope.Tag = "Envelope"
        Me.EnvelopeToolStripMenuItem.Name = "EnvelopeToolStripMenuItem"
        Me.EnvelopeToolStripMenuItem.Text = "Envelope"
        Me.EnvelopeToolStripMenuItem.Tag = "Envelope"
        Me.SaveBatchToolStripMenuItem.Name = "SaveBatchToolStripMenuItem"
        Me.SaveBatchToolStripMenuItem.Text = "Save Batch"
        Me.SaveBatchToolStripMenuItem.Tag = "Save Batch"
        Me.MacroToolStripMenuItem1.Name = "MacroToolStripMenuItem1"
        Me.MacroToolStripMenuItem1.Text = "Macro"
        Me.MacroToolStripMenuItem1.Tag = "Macro"
        Me.PopToolStripMenuItem.Name = "PopToolStripMenuItem"
        Me.PopToolStripMenuItem.Text = "Open Report"
        Me.PopToolStripMenuItem.Tag = "Open Report"
        Me.tbTopogCorr.Name = "tbTopogCorr"
        Me.tbTopogCorr.Text = "Topog Corr"
        Me.tbTopogCorr.Tag = "Topog Corr"
        Me.ResamplingToolStripMenuItem.Name = "ResamplingToolStripMenuItem"
        Me.ResamplingToolStripMenuItem.Text = "Resampling"
        Me.ResamplingToolStripMenuItem.Tag = "Resampling"
        Me.tsResampling.Name = "tsResampling"
        Me.tsResampling.Text = "Resampling"
        Me.tsResampling.Tag = "Resampling"
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar.Visible = False
        Me.TopographyToolStripMenuItem.Name = "TopographyToolStripMenuItem"
        Me.TopographyToolStripMenuItem.Text = "Topography"
        Me.TopographyToolStripMenuItem.Tag = "Topography"
        Me.lblDep.Name = "lblDep"
        Me.lblDep.Text = ""
        Me.tsSaveAs.Name = "tsSaveAs"
        Me.tsSaveAs.Text = "Save As"
        Me.tsSaveAs.Tag = "Save As"
        Me.tsLabPath.Name = "tsLabPath"
        Me.tsLabPath.Text = ""
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Text = ""
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Text = ""
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.pbSave.Name = "pbSave"
        Me.pbSave.Size = New System.Drawing.Size(100, 16)
        Me.pbSave.Visible = False
        Me.PrBar.Name = "PrBar"
        Me.PrBar.Size = New System.Drawing.Size(100, 16)
        Me.PrBar.Visible = False
        Me.lblPS.Name = "lblPS"
        Me.lblPS.Text = "PS"
        Me.lblPS.Tag = "PS"
        Me.lblPS.Visible = False
        Me.picColor.Name = "picColor"
        Me.picColor.Size = New System.Drawing.Size(14, 14)
        Me.picColor.Visible = False
        Me.picColor2.Name = "picColor2"
        Me.picColor2.Size = New System.Drawing.Size(14, 14)
        Me.picColor2.Visible = False
        Me.ToolStrip3.Name = "ToolStrip3"
        Me.ToolStrip3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip3.Visible = False
        Me.tsCallOutLine.Name = "tsCallOutLine"
        Me.tsCallOutLine.Text = "Call Out Line"
        Me.tsCallOutLine.Tag = "Call Out Line"
        Me.tsCallText.Name = "tsCallText"
        Me.tsCallText.Text = "Call Text"
        Me.tsCallText.Tag = "Call Text"
        Me.tsCallShaps.Name = "tsCallShaps"
        Me.tsCallShaps.Text = "Call Shaps"
        Me.tsCallShaps.Tag = "Call Shaps"
        Me.tbnNone.Name = "tbnNone"
        Me.tbnNone.Text = "None"
        Me.tbnNone.Tag = "None"
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.tsObjectsOutlineType.Name = "tsObjectsOutlineType"
        Me.tsObjectsOutlineType.Text = "Objects Outline Type"
        Me.tsObjectsOutlineType.Tag = "Objects Outline Type"
        Me.LineToolStripMenuItem.Name = "LineToolStripMenuItem"
        Me.LineToolStripMenuItem.Text = "Line"
        Me.LineToolStripMenuItem.Tag = "Line"
        Me.EToolStripMenuItem.Name = "EToolStripMenuItem"
        Me.EToolStripMenuItem.Text = "Ellipse"
        Me.EToolStripMenuItem.Tag = "Ellipse"
        Me.RectangleToolStripMenuItem.Name = "RectangleToolStripMenuItem"
        Me.RectangleToolStripMenuItem.Text = "Rectangle"
        Me.RectangleToolStripMenuItem.Tag = "Rectangle"
        Me.CurvesToolStripMenuItem.Name = "CurvesToolStripMenuItem"
        Me.CurvesToolStripMenuItem.Text = "Curves"
        Me.CurvesToolStripMenuItem.Tag = "Curves"
        Me.btnObjColor.Name = "btnObjColor"
        Me.btnObjColor.Text = "Obj Color"
        Me.btnObjColor.Tag = "Obj Color"
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Text = "Tool Strip Label2"
        Me.ToolStripLabel2.Tag = "Tool Strip Label2"
        Me.objRender.Name = "objRender"
        Me.objRender.Text = "obj Render"
        Me.objRender.Tag = "obj Render"
        Me.tsLineType.Name = "tsLineType"
        Me.tsLineType.Text = "Line Type"
        Me.tsLineType.Tag = "Line Type"
        Me.SolidToolStripMenuItem1.Name = "SolidToolStripMenuItem1"
        Me.SolidToolStripMenuItem1.Text = "Solid"
        Me.SolidToolStripMenuItem1.Tag = "Solid"
        Me.DotsToolStripMenuItem1.Name = "DotsToolStripMenuItem1"
        Me.DotsToolStripMenuItem1.Text = "Dots"
        Me.DotsToolStripMenuItem1.Tag = "Dots"
        Me.DashToolStripMenuItem1.Name = "DashToolStripMenuItem1"
        Me.DashToolStripMenuItem1.Text = "Dash"
        Me.DashToolStripMenuItem1.Tag = "Dash"
        Me.btnLineW.Name = "btnLineW"
        Me.btnLineW.Text = "1 pt."
        Me.btnLineW.Tag = "1 pt."
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Text = "1 pt."
        Me.ToolStripMenuItem2.Tag = "1 pt."
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Text = "2 pt."
        Me.ToolStripMenuItem3.Tag = "2 pt."
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Text = "3 pt."
        Me.ToolStripMenuItem4.Tag = "3 pt."
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Text = "4 pt."
        Me.ToolStripMenuItem5.Tag = "4 pt."
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Text = "5 pt."
        Me.ToolStripMenuItem6.Tag = "5 pt."
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Text = "6 pt."
        Me.ToolStripMenuItem7.Tag = "6 pt."
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Text = "7 pt."
        Me.ToolStripMenuItem8.Tag = "7 pt."
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Text = "8 pt."
        Me.ToolStripMenuItem9.Tag = "8 pt."
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Text = "9 pt."
        Me.ToolStripMenuItem10.Tag = "9 pt."
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Text = "10 pt."
        Me.ToolStripMenuItem21.Tag = "10 pt."
        Me.tsRender.Name = "tsRender"
        Me.tsRender.Text = "Render"
        Me.tsRender.Tag = "Render"
        Me.TransparencyDropDownButton.Name = "TransparencyDropDownButton"
        Me.TransparencyDropDownButton.Text = "Transparency Drop Down Button"
        Me.TransparencyDropDownButton.Tag = "Transparency Drop Down Button"
        Me.EllipseToolStripMenuItem.Name = "EllipseToolStripMenuItem"
        Me.EllipseToolStripMenuItem.Text = "Ellipse"
        Me.EllipseToolStripMenuItem.Tag = "Ellipse"
        Me.RectangleToolStripMenuItem1.Name = "RectangleToolStripMenuItem1"
        Me.RectangleToolStripMenuItem1.Text = "Rectangle"
        Me.RectangleToolStripMenuItem1.Tag = "Rectangle"
        Me.tsTanspProz.Name = "tsTanspProz"
        Me.tsTanspProz.Text = "50 %"
        Me.tsTanspProz.Tag = "50 %"
        Me.Transparency10MenuItem.Name = "Transparency10MenuItem"
        Me.Transparency10MenuItem.Text = "10 %"
        Me.Transparency10MenuItem.Tag = "10 %"
        Me.Transparency20MenuItem.Name = "Transparency20MenuItem"
        Me.Transparency20MenuItem.Text = "20 %"
        Me.Transparency20MenuItem.Tag = "20 %"
        Me.Transparency30MenuItem.Name = "Transparency30MenuItem"
        Me.Transparency30MenuItem.Text = "30 %"
        Me.Transparency30MenuItem.Tag = "30 %"
        Me.Transparency40MenuItem.Name = "Transparency40MenuItem"
        Me.Transparency40MenuItem.Text = "40 %"
        Me.Transparency40MenuItem.Tag = "40 %"
        Me.Transparency50MenuItem.Name = "Transparency50MenuItem"
        Me.Transparency50MenuItem.Text = "50 %"
        Me.Transparency50MenuItem.Tag = "50 %"
        Me.Transparency60MenuItem.Name = "Transparency60MenuItem"
        Me.Transparency60MenuItem.Text = "60 %"
        Me.Transparency60MenuItem.Tag = "60 %"
        Me.Transparency70MenuItem.Name = "Transparency70MenuItem"
        Me.Transparency70MenuItem.Text = "70 %"
        Me.Transparency70MenuItem.Tag = "70 %"
        Me.Transparency80MenuItem.Name = "Transparency80MenuItem"
        Me.Transparency80MenuItem.Text = "80 %"
        Me.Transparency80MenuItem.Tag = "80 %"
        Me.Transparency90MenuItem.Name = "Transparency90MenuItem"
        Me.Transparency90MenuItem.Text = "90 %"
        Me.Transparency90MenuItem.Tag = "90 %"
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Text = "Tool Strip Label1"
        Me.ToolStripLabel1.Tag = "Tool Strip Label1"
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(140, 23)
        Me.btnBold.Name = "btnBold"
        Me.btnBold.Text = "Bold"
        Me.btnBold.Tag = "Bold"
        Me.txtFSize.Name = "txtFSize"
        Me.txtFSize.Size = New System.Drawing.Size(60, 23)
        Me.btnItalic.Name = "btnItalic"
        Me.btnItalic.Text = "Italic"
        Me.btnItalic.Tag = "Italic"
        Me.txtObLW.Name = "txtObLW"
        Me.txtObLW.Size = New System.Drawing.Size(60, 23)
        Me.tsBorderNo.Name = "tsBorderNo"
        Me.tsBorderNo.Text = "Border No"
        Me.tsBorderNo.Tag = "Border No"
        Me.tsBorder.Name = "tsBorder"
        Me.tsBorder.Text = "Border"
        Me.tsBorder.Tag = "Border"
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Text = "Tool Strip Button2"
        Me.ToolStripButton2.Tag = "Tool Strip Button2"
        Me.tbBatchSaving.Name = "tbBatchSaving"
        Me.tbBatchSaving.Text = "Batch Saving"
        Me.tbBatchSaving.Tag = "Batch Saving"
        Me.PointInfoToolStripMenuItem1.Name = "PointInfoToolStripMenuItem1"
        Me.PointInfoToolStripMenuItem1.Text = "Point Info"
        Me.PointInfoToolStripMenuItem1.Tag = "Point Info"
        Me.CoordinatesToolStripMenuItem.Name = "CoordinatesToolStripMenuItem"
        Me.CoordinatesToolStripMenuItem.Text = "Coordinates"
        Me.CoordinatesToolStripMenuItem.Tag = "Coordinates"
        Me.MarkersToolStripMenuItem.Name = "MarkersToolStripMenuItem"
        Me.MarkersToolStripMenuItem.Text = "Markers"
        Me.MarkersToolStripMenuItem.Tag = "Markers"
        Me.ObjectsToolStripMenuItem.Name = "ObjectsToolStripMenuItem"
        Me.ObjectsToolStripMenuItem.Text = "Objects"
        Me.ObjectsToolStripMenuItem.Tag = "Objects"
        Me.MultiviewToolStripMenuItem.Name = "MultiviewToolStripMenuItem"
        Me.MultiviewToolStripMenuItem.Text = "Multiview"
        Me.MultiviewToolStripMenuItem.Tag = "Multiview"
        Me.tstMultiview.Name = "tstMultiview"
        Me.tstMultiview.Text = "Multiview"
        Me.tstMultiview.Tag = "Multiview"
        Me.MarkerTools.Name = "MarkerTools"
        Me.MarkerTools.Text = "Marker Tools"
        Me.MarkerTools.Tag = "Marker Tools"
        Me.tsObjects.Name = "tsObjects"
        Me.tsObjects.Text = "Objects"
        Me.tsObjects.Tag = "Objects"
        Me.tstRange.Name = "tstRange"
        Me.tstRange.Text = ""
        Me.tstSamTrace.Name = "tstSamTrace"
        Me.tstSamTrace.Text = ""
        Me.tstTotDepth.Name = "tstTotDepth"
        Me.tstTotDepth.Text = ""
        Me.tstTraceNr.Name = "tstTraceNr"
        Me.tstTraceNr.Text = ""
        Me.DataGrid.Name = "DataGrid"
        Me.DataGrid.Location = New System.Drawing.Point(4, 31)
        Me.DataGrid.Size = New System.Drawing.Size(230, 150)
        Me.tbGooglE.Name = "tbGooglE"
        Me.tbGooglE.Text = "Googl E"
        Me.tbGooglE.Tag = "Googl E"
        Me.tsTime2Dist.Name = "tsTime2Dist"
        Me.tsTime2Dist.Text = "Time2Dist"
        Me.tsTime2Dist.Tag = "Time2Dist"
        Me.SdfgsToolStripMenuItem.Name = "SdfgsToolStripMenuItem"
        Me.SdfgsToolStripMenuItem.Text = "Time to Distance"
        Me.SdfgsToolStripMenuItem.Tag = "Time to Distance"
        Me.GoogleEarthToolStripMenuItem.Name = "GoogleEarthToolStripMenuItem"
        Me.GoogleEarthToolStripMenuItem.Text = "Google Earth"
        Me.GoogleEarthToolStripMenuItem.Tag = "Google Earth"
        Me.RedObjectLabel.Name = "RedObjectLabel"
        Me.RedObjectLabel.Text = "Red Object Label"
        Me.RedObjectLabel.Tag = "Red Object Label"
        Me.RedObjectLabel.Size = New System.Drawing.Size(100, 18)
        Me.RedObjectLabel.Visible = False
        Me.BlueObjectLabel.Name = "BlueObjectLabel"
        Me.BlueObjectLabel.Text = "Blue Object Label"
        Me.BlueObjectLabel.Tag = "Blue Object Label"
        Me.BlueObjectLabel.Size = New System.Drawing.Size(100, 18)
        Me.BlueObjectLabel.Visible = False
        Me.GreenObjectLabel.Name = "GreenObjectLabel"
        Me.GreenObjectLabel.Text = "Green Object Label"
        Me.GreenObjectLabel.Tag = "Green Object Label"
        Me.GreenObjectLabel.Size = New System.Drawing.Size(100, 18)
        Me.GreenObjectLabel.Visible = False
        Me.ArrowToolStripMenuItem.Name = "ArrowToolStripMenuItem"
        Me.ArrowToolStripMenuItem.Text = "Arrow"
        Me.ArrowToolStripMenuItem.Tag = "Arrow"
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(14, 14)
        Me.PictureBox3.Visible = False
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(14, 14)
        Me.picIcon.Visible = False
        Me.toolLayers.Name = "toolLayers"
        Me.toolLayers.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolLayers.Visible = False
        Me.btnLayerColor.Name = "btnLayerColor"
        Me.btnLayerColor.Text = "Layer Color"
        Me.btnLayerColor.Tag = "Layer Color"
        Me.VelocityLabel.Name = "VelocityLabel"
        Me.VelocityLabel.Text = "Velocity Label"
        Me.VelocityLabel.Tag = "Velocity Label"
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.txtAmL.Name = "txtAmL"
        Me.txtAmL.Text = "Am L"
        Me.txtAmL.Tag = "Am L"
        Me.txtAmL.Location = New System.Drawing.Point(4, 185)
        Me.txtAmL.Size = New System.Drawing.Size(100, 18)
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Text = "Tool Strip Label3"
        Me.ToolStripLabel3.Tag = "Tool Strip Label3"
        Me.cmbLayerMode.Name = "cmbLayerMode"
        Me.cmbLayerMode.Size = New System.Drawing.Size(60, 23)
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Text = "Tool Strip Label4"
        Me.ToolStripLabel4.Tag = "Tool Strip Label4"
        Me.txtSignalBred.Name = "txtSignalBred"
        Me.txtSignalBred.Size = New System.Drawing.Size(60, 23)
        Me.cmbPhaseD.Name = "cmbPhaseD"
        Me.cmbPhaseD.Size = New System.Drawing.Size(60, 23)
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.txtTraces.Name = "txtTraces"
        Me.txtTraces.Size = New System.Drawing.Size(60, 23)
        Me.cmdFindL.Name = "cmdFindL"
        Me.cmdFindL.Text = "Find L"
        Me.cmdFindL.Tag = "Find L"
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Text = "Stop"
        Me.btnStop.Tag = "Stop"
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Text = "Tool Strip Button12"
        Me.ToolStripButton12.Tag = "Tool Strip Button12"
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Text = "Done"
        Me.btnDone.Tag = "Done"
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar2.Visible = False
        Me.btnLoadL.Name = "btnLoadL"
        Me.btnLoadL.Text = "Load L"
        Me.btnLoadL.Tag = "Load L"
        Me.btnReporter.Name = "btnReporter"
        Me.btnReporter.Text = "Reporter"
        Me.btnReporter.Tag = "Reporter"
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.tbLayerOff.Name = "tbLayerOff"
        Me.tbLayerOff.Text = "Layer Off"
        Me.tbLayerOff.Tag = "Layer Off"
        Me.btnRaiseLayer.Name = "btnRaiseLayer"
        Me.btnRaiseLayer.Text = "Raise Layer"
        Me.btnRaiseLayer.Tag = "Raise Layer"
        Me.btnDeletelayer.Name = "btnDeletelayer"
        Me.btnDeletelayer.Text = "Deletelayer"
        Me.btnDeletelayer.Tag = "Deletelayer"
        Me.btnAddLayer.Name = "btnAddLayer"
        Me.btnAddLayer.Text = "Add Layer"
        Me.btnAddLayer.Tag = "Add Layer"
        Me.RemoveSection_b.Name = "RemoveSection_b"
        Me.RemoveSection_b.Text = "Remove Section b"
        Me.RemoveSection_b.Tag = "Remove Section b"
        Me.btnViewL.Name = "btnViewL"
        Me.btnViewL.Text = "View L"
        Me.btnViewL.Tag = "View L"
        Me.OnlyLayersT.Name = "OnlyLayersT"
        Me.OnlyLayersT.Text = "Only Layers"
        Me.OnlyLayersT.Tag = "Only Layers"
        Me.SplitWindowT.Name = "SplitWindowT"
        Me.SplitWindowT.Text = "Split Window"
        Me.SplitWindowT.Tag = "Split Window"
        Me.ShowProfileT.Name = "ShowProfileT"
        Me.ShowProfileT.Text = "Show Profile"
        Me.ShowProfileT.Tag = "Show Profile"
        Me.LayersSettings_b.Name = "LayersSettings_b"
        Me.LayersSettings_b.Text = "Layers Settings b"
        Me.LayersSettings_b.Tag = "Layers Settings b"
        Me.btnon.Name = "btnon"
        Me.btnon.Text = "btnon"
        Me.btnon.Tag = "btnon"
        Me.btnon.Visible = False
        Me.cmbLayersN.Name = "cmbLayersN"
        Me.cmbLayersN.Size = New System.Drawing.Size(60, 23)
        Me.HorizontalCropButton.Name = "HorizontalCropButton"
        Me.HorizontalCropButton.Text = "Horizontal Crop Button"
        Me.HorizontalCropButton.Tag = "Horizontal Crop Button"
        Me.btnShowA.Name = "btnShowA"
        Me.btnShowA.Text = "Show A"
        Me.btnShowA.Tag = "Show A"
        Me.HorCropToolStripMenuItem.Name = "HorCropToolStripMenuItem"
        Me.HorCropToolStripMenuItem.Text = "Hor Crop"
        Me.HorCropToolStripMenuItem.Tag = "Hor Crop"
        Me.lbTraceInf.Name = "lbTraceInf"
        Me.lbTraceInf.Text = ""
        Me.lblCurTrace.Name = "lblCurTrace"
        Me.lblCurTrace.Text = ""
        Me.btnDelAll.Name = "btnDelAll"
        Me.btnDelAll.Text = "Del All"
        Me.btnDelAll.Tag = "Del All"
        Me.lsthyp_samplNr.Name = "lsthyp_samplNr"
        Me.lsthyp_samplNr.Size = New System.Drawing.Size(120, 95)
        Me.lsthyp_samplNr.Visible = False
        Me.tsDeletObject.Name = "tsDeletObject"
        Me.tsDeletObject.Text = "Delet Object"
        Me.tsDeletObject.Tag = "Delet Object"
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Text = "Tool Strip Button3"
        Me.ToolStripButton3.Tag = "Tool Strip Button3"
        Me.tspDepth.Name = "tspDepth"
        Me.tspDepth.Text = "Depth"
        Me.tspDepth.Tag = "Depth"
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Text = "Tool Strip Button5"
        Me.ToolStripButton5.Tag = "Tool Strip Button5"
        Me.DepthToolStripMenuItem.Name = "DepthToolStripMenuItem"
        Me.DepthToolStripMenuItem.Text = "Depth"
        Me.DepthToolStripMenuItem.Tag = "Depth"
        Me.ChangeViewToolStripMenuItem.Name = "ChangeViewToolStripMenuItem"
        Me.ChangeViewToolStripMenuItem.Text = "Change View"
        Me.ChangeViewToolStripMenuItem.Tag = "Change View"
        Me.TraceViewToolStripMenuItem.Name = "TraceViewToolStripMenuItem"
        Me.TraceViewToolStripMenuItem.Text = "Trace View"
        Me.TraceViewToolStripMenuItem.Tag = "Trace View"
        Me.MeasureDistanceToolStripMenuItem.Name = "MeasureDistanceToolStripMenuItem"
        Me.MeasureDistanceToolStripMenuItem.Text = "Measure Distance"
        Me.MeasureDistanceToolStripMenuItem.Tag = "Measure Distance"
        Me.Velocity.Name = "Velocity"
        Me.Velocity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraExplorerBarContainerControl1.Name = "UltraExplorerBarContainerControl1"
        Me.Button3.Name = "Button3"
        Me.Button3.Text = "Button3"
        Me.Button3.Tag = "Button3"
        Me.Button3.Location = New System.Drawing.Point(4, 207)
        Me.Button3.Size = New System.Drawing.Size(100, 23)
        Me.UltraButton2.Name = "UltraButton2"
        Me.UltraButton2.Text = "Ultra Button2"
        Me.UltraButton2.Tag = "Ultra Button2"
        Me.UltraButton2.Location = New System.Drawing.Point(4, 234)
        Me.UltraButton2.Size = New System.Drawing.Size(100, 23)
        Me.UltraButton1.Name = "UltraButton1"
        Me.UltraButton1.Text = "Ultra Button1"
        Me.UltraButton1.Tag = "Ultra Button1"
        Me.UltraButton1.Location = New System.Drawing.Point(4, 261)
        Me.UltraButton1.Size = New System.Drawing.Size(100, 23)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Text = "Set"
        Me.btnSet.Tag = "Set"
        Me.btnSet.Location = New System.Drawing.Point(4, 288)
        Me.btnSet.Size = New System.Drawing.Size(100, 23)
        Me.UltraLabel5.Name = "UltraLabel5"
        Me.UltraLabel5.Text = "Ultra Label5"
        Me.UltraLabel5.Tag = "Ultra Label5"
        Me.UltraLabel5.Location = New System.Drawing.Point(4, 315)
        Me.UltraLabel5.Size = New System.Drawing.Size(100, 18)
        Me.Button2.Name = "Button2"
        Me.Button2.Text = "Button2"
        Me.Button2.Tag = "Button2"
        Me.Button2.Location = New System.Drawing.Point(4, 337)
        Me.Button2.Size = New System.Drawing.Size(100, 23)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Location = New System.Drawing.Point(4, 364)
        Me.txtWidth.Size = New System.Drawing.Size(100, 20)
        Me.UltraLabel4.Name = "UltraLabel4"
        Me.UltraLabel4.Text = "Ultra Label4"
        Me.UltraLabel4.Tag = "Ultra Label4"
        Me.UltraLabel4.Location = New System.Drawing.Point(4, 388)
        Me.UltraLabel4.Size = New System.Drawing.Size(100, 18)
        Me.AmplitudeTrackBar.Name = "AmplitudeTrackBar"
        Me.AmplitudeTrackBar.Location = New System.Drawing.Point(4, 410)
        Me.AmplitudeTrackBar.Size = New System.Drawing.Size(230, 45)
        Me.UltraLabel32.Name = "UltraLabel32"
        Me.UltraLabel32.Text = "Ultra Label32"
        Me.UltraLabel32.Tag = "Ultra Label32"
        Me.UltraLabel32.Location = New System.Drawing.Point(4, 459)
        Me.UltraLabel32.Size = New System.Drawing.Size(100, 18)
        Me.Button1.Name = "Button1"
        Me.Button1.Text = "Button1"
        Me.Button1.Tag = "Button1"
        Me.Button1.Location = New System.Drawing.Point(4, 481)
        Me.Button1.Size = New System.Drawing.Size(100, 23)
        Me.lblFN.Name = "lblFN"
        Me.lblFN.Text = "FN"
        Me.lblFN.Tag = "FN"
        Me.lblFN.Location = New System.Drawing.Point(4, 508)
        Me.lblFN.Size = New System.Drawing.Size(100, 18)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Text = "Ultra Label1"
        Me.UltraLabel1.Tag = "Ultra Label1"
        Me.UltraLabel1.Location = New System.Drawing.Point(4, 530)
        Me.UltraLabel1.Size = New System.Drawing.Size(100, 18)
        Me.UltraExplorerBarContainerControl2.Name = "UltraExplorerBarContainerControl2"
        Me.UltraButton3.Name = "UltraButton3"
        Me.UltraButton3.Text = "Ultra Button3"
        Me.UltraButton3.Tag = "Ultra Button3"
        Me.UltraButton3.Location = New System.Drawing.Point(4, 234)
        Me.UltraButton3.Size = New System.Drawing.Size(100, 23)
        Me.UltraButton4.Name = "UltraButton4"
        Me.UltraButton4.Text = "Ultra Button4"
        Me.UltraButton4.Tag = "Ultra Button4"
        Me.UltraButton4.Location = New System.Drawing.Point(4, 261)
        Me.UltraButton4.Size = New System.Drawing.Size(100, 23)
        Me.btnLDone.Name = "btnLDone"
        Me.btnLDone.Text = "LDone"
        Me.btnLDone.Tag = "LDone"
        Me.btnLDone.Location = New System.Drawing.Point(4, 288)
        Me.btnLDone.Size = New System.Drawing.Size(100, 23)
        Me.btnLSet.Name = "btnLSet"
        Me.btnLSet.Text = "LSet"
        Me.btnLSet.Tag = "LSet"
        Me.btnLSet.Location = New System.Drawing.Point(4, 315)
        Me.btnLSet.Size = New System.Drawing.Size(100, 23)
        Me.UltraLabel8.Name = "UltraLabel8"
        Me.UltraLabel8.Text = "Ultra Label8"
        Me.UltraLabel8.Tag = "Ultra Label8"
        Me.UltraLabel8.Location = New System.Drawing.Point(4, 342)
        Me.UltraLabel8.Size = New System.Drawing.Size(100, 18)
        Me.Button4.Name = "Button4"
        Me.Button4.Text = "Button4"
        Me.Button4.Tag = "Button4"
        Me.Button4.Location = New System.Drawing.Point(4, 364)
        Me.Button4.Size = New System.Drawing.Size(100, 23)
        Me.UltraLabel7.Name = "UltraLabel7"
        Me.UltraLabel7.Text = "Ultra Label7"
        Me.UltraLabel7.Tag = "Ultra Label7"
        Me.UltraLabel7.Location = New System.Drawing.Point(4, 391)
        Me.UltraLabel7.Size = New System.Drawing.Size(100, 18)
        Me.UltraLabel6.Name = "UltraLabel6"
        Me.UltraLabel6.Text = "Ultra Label6"
        Me.UltraLabel6.Tag = "Ultra Label6"
        Me.UltraLabel6.Location = New System.Drawing.Point(4, 413)
        Me.UltraLabel6.Size = New System.Drawing.Size(100, 18)
        Me.UltraExplorerBarContainerControl3.Name = "UltraExplorerBarContainerControl3"
        Me.UltraButton8.Name = "UltraButton8"
        Me.UltraButton8.Text = "Ultra Button8"
        Me.UltraButton8.Tag = "Ultra Button8"
        Me.UltraButton8.Location = New System.Drawing.Point(4, 26)
        Me.UltraButton8.Size = New System.Drawing.Size(100, 23)
        Me.Button6.Name = "Button6"
        Me.Button6.Text = "Button6"
        Me.Button6.Tag = "Button6"
        Me.Button6.Location = New System.Drawing.Point(4, 53)
        Me.Button6.Size = New System.Drawing.Size(100, 23)
        Me.Button5.Name = "Button5"
        Me.Button5.Text = "Button5"
        Me.Button5.Tag = "Button5"
        Me.Button5.Location = New System.Drawing.Point(4, 80)
        Me.Button5.Size = New System.Drawing.Size(100, 23)
        Me.txtGain.Name = "txtGain"
        Me.txtGain.Location = New System.Drawing.Point(4, 107)
        Me.txtGain.Size = New System.Drawing.Size(100, 20)
        Me.txtApert.Name = "txtApert"
        Me.txtApert.Location = New System.Drawing.Point(4, 131)
        Me.txtApert.Size = New System.Drawing.Size(100, 20)
        Me.txtSpeed.Name = "txtSpeed"
        Me.txtSpeed.Location = New System.Drawing.Point(4, 155)
        Me.txtSpeed.Size = New System.Drawing.Size(100, 20)
        Me.UltraLabel13.Name = "UltraLabel13"
        Me.UltraLabel13.Text = "Ultra Label13"
        Me.UltraLabel13.Tag = "Ultra Label13"
        Me.UltraLabel13.Location = New System.Drawing.Point(4, 179)
        Me.UltraLabel13.Size = New System.Drawing.Size(100, 18)
        Me.UltraLabel12.Name = "UltraLabel12"
        Me.UltraLabel12.Text = "Ultra Label12"
        Me.UltraLabel12.Tag = "Ultra Label12"
        Me.UltraLabel12.Location = New System.Drawing.Point(4, 201)
        Me.UltraLabel12.Size = New System.Drawing.Size(100, 18)
        Me.UltraLabel11.Name = "UltraLabel11"
        Me.UltraLabel11.Text = "Ultra Label11"
        Me.UltraLabel11.Tag = "Ultra Label11"
        Me.UltraLabel11.Location = New System.Drawing.Point(4, 223)
        Me.UltraLabel11.Size = New System.Drawing.Size(100, 18)
        Me.UltraExplorerBarContainerControl6.Name = "UltraExplorerBarContainerControl6"
        Me._MDIParent1AutoHideControl.Name = "_MDIParent1AutoHideControl"
        Me._MDIParent1AutoHideControl.Visible = False
        Me.WindowDockingArea3.Name = "WindowDockingArea3"
        Me.DockableWindow1.Name = "DockableWindow1"
        Me.DockableWindow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DockableWindow2.Name = "DockableWindow2"
        Me.DockableWindow2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WindowDockingArea1.Name = "WindowDockingArea1"
        Me._MDIParent1UnpinnedTabAreaTop.Name = "_MDIParent1UnpinnedTabAreaTop"
        Me._MDIParent1UnpinnedTabAreaBottom.Name = "_MDIParent1UnpinnedTabAreaBottom"
        Me._MDIParent1UnpinnedTabAreaLeft.Name = "_MDIParent1UnpinnedTabAreaLeft"
        Me._MDIParent1UnpinnedTabAreaRight.Name = "_MDIParent1UnpinnedTabAreaRight"
        Me.WindowDockingArea4.Name = "WindowDockingArea4"
        Me.UltraFontNameEditor2.Name = "UltraFontNameEditor2"
        Me.UltraFontNameEditor2.Size = New System.Drawing.Size(100, 21)
        Me.UltraFontNameEditor2.Visible = False
        Me.txtR.Name = "txtR"
        Me.txtR.Location = New System.Drawing.Point(4, 552)
        Me.txtR.Size = New System.Drawing.Size(100, 20)
        Me.UltraLabel3.Name = "UltraLabel3"
        Me.UltraLabel3.Text = "Ultra Label3"
        Me.UltraLabel3.Tag = "Ultra Label3"
        Me.UltraLabel3.Location = New System.Drawing.Point(4, 576)
        Me.UltraLabel3.Size = New System.Drawing.Size(100, 18)
        Me.txtWidthL.Name = "txtWidthL"
        Me.txtWidthL.Location = New System.Drawing.Point(4, 435)
        Me.txtWidthL.Size = New System.Drawing.Size(100, 20)
        Me.UltraLabel10.Name = "UltraLabel10"
        Me.UltraLabel10.Text = "Ultra Label10"
        Me.UltraLabel10.Tag = "Ultra Label10"
        Me.UltraLabel10.Location = New System.Drawing.Point(4, 245)
        Me.UltraLabel10.Size = New System.Drawing.Size(100, 18)
        Me.UltraLabel9.Name = "UltraLabel9"
        Me.UltraLabel9.Text = "Ultra Label9"
        Me.UltraLabel9.Tag = "Ultra Label9"
        Me.UltraLabel9.Location = New System.Drawing.Point(4, 267)
        Me.UltraLabel9.Size = New System.Drawing.Size(100, 18)
        Me.SpeedTrackBar.Name = "SpeedTrackBar"
        Me.SpeedTrackBar.Location = New System.Drawing.Point(4, 289)
        Me.SpeedTrackBar.Size = New System.Drawing.Size(230, 45)
        Me.treeFiles.Name = "treeFiles"
        Me.treeFiles.Location = New System.Drawing.Point(4, 4)
        Me.treeFiles.Size = New System.Drawing.Size(230, 300)
        Me.treeFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView.Name = "TreeView"
        Me.TreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.bnSettings.Name = "bnSettings"
        Me.bnSettings.Text = "Settings"
        Me.bnSettings.Tag = "Settings"
        Me.ScanDisplayButton.Name = "ScanDisplayButton"
        Me.ScanDisplayButton.Text = "Scan Display Button"
        Me.ScanDisplayButton.Tag = "Scan Display Button"
        Me.btRulerSettings.Name = "btRulerSettings"
        Me.btRulerSettings.Text = "Ruler Settings"
        Me.btRulerSettings.Tag = "Ruler Settings"
        Me.tbShowAscan1.Name = "tbShowAscan1"
        Me.tbShowAscan1.Text = "Show Ascan1"
        Me.tbShowAscan1.Tag = "Show Ascan1"
        Me.tbFileInfo.Name = "tbFileInfo"
        Me.tbFileInfo.Text = "File Info"
        Me.tbFileInfo.Tag = "File Info"
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Text = "Tool Strip Button4"
        Me.ToolStripButton4.Tag = "Tool Strip Button4"
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "Help"
        Me.HelpToolStripMenuItem.Tag = "Help"
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        Me.PrintToolStripButton.Text = "Print"
        Me.PrintToolStripButton.Tag = "Print"
        Me.DefToolStripMenuItem.Name = "DefToolStripMenuItem"
        Me.DefToolStripMenuItem.Text = "Def"
        Me.DefToolStripMenuItem.Tag = "Def"
        Me.DefToolStripMenuItem.Visible = False
        Me.OpenFileToolStripMenuItem.Name = "OpenFileToolStripMenuItem"
        Me.OpenFileToolStripMenuItem.Text = "Open File"
        Me.OpenFileToolStripMenuItem.Tag = "Open File"
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "About"
        Me.AboutToolStripMenuItem.Tag = "About"
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Text = "Save"
        Me.SaveToolStripButton.Tag = "Save"
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Dock = System.Windows.Forms.DockStyle.Top
        Me.OpenNewFile.Name = "OpenNewFile"
        Me.OpenNewFile.Text = "Open New File"
        Me.OpenNewFile.Tag = "Open New File"
        Me.tbShowAscan2.Name = "tbShowAscan2"
        Me.tbShowAscan2.Text = "Show Ascan2"
        Me.tbShowAscan2.Tag = "Show Ascan2"
        Me.tbShowWiggle.Name = "tbShowWiggle"
        Me.tbShowWiggle.Text = "Show Wiggle"
        Me.tbShowWiggle.Tag = "Show Wiggle"
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.UndoButton.Name = "UndoButton"
        Me.UndoButton.Text = "Undo Button"
        Me.UndoButton.Tag = "Undo Button"
        Me.RedoButton.Name = "RedoButton"
        Me.RedoButton.Text = "Redo Button"
        Me.RedoButton.Tag = "Redo Button"
        Me.tbSkip.Name = "tbSkip"
        Me.tbSkip.Text = "Skip"
        Me.tbSkip.Tag = "Skip"
        Me.btnStitch.Name = "btnStitch"
        Me.btnStitch.Text = "Stitch"
        Me.btnStitch.Tag = "Stitch"
        Me.btnCut.Name = "btnCut"
        Me.btnCut.Text = "Cut"
        Me.btnCut.Tag = "Cut"
        Me.btnCrop.Name = "btnCrop"
        Me.btnCrop.Text = "Crop"
        Me.btnCrop.Tag = "Crop"
        Me.tstNorma.Name = "tstNorma"
        Me.tstNorma.Text = "Norma"
        Me.tstNorma.Tag = "Norma"
        Me.btnReverseFile.Name = "btnReverseFile"
        Me.btnReverseFile.Text = "Reverse File"
        Me.btnReverseFile.Tag = "Reverse File"
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.btnPalette.Name = "btnPalette"
        Me.btnPalette.Text = "Palette"
        Me.btnPalette.Tag = "Palette"
        Me.btZoom.Name = "btZoom"
        Me.btZoom.Text = "Zoom"
        Me.btZoom.Tag = "Zoom"
        Me.btnPointInfo.Name = "btnPointInfo"
        Me.btnPointInfo.Text = "Point Info"
        Me.btnPointInfo.Tag = "Point Info"
        Me.tsCoordinats.Name = "tsCoordinats"
        Me.tsCoordinats.Text = "Coordinats"
        Me.tsCoordinats.Tag = "Coordinats"
        Me.btnFFT.Name = "btnFFT"
        Me.btnFFT.Text = "FFT"
        Me.btnFFT.Tag = "FFT"
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Text = "Tool Strip Button1"
        Me.ToolStripButton1.Tag = "Tool Strip Button1"
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Text = "Help"
        Me.HelpToolStripButton.Tag = "Help"
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Text = "&Help"
        Me.HelpMenu.Tag = "Help"
        Me.VelocityAnalysisToolStripMenuItem1.Name = "VelocityAnalysisToolStripMenuItem1"
        Me.VelocityAnalysisToolStripMenuItem1.Text = "Velocity Analysis"
        Me.VelocityAnalysisToolStripMenuItem1.Tag = "Velocity Analysis"
        Me.StackToolStripMenuItem.Name = "StackToolStripMenuItem"
        Me.StackToolStripMenuItem.Text = "Stack"
        Me.StackToolStripMenuItem.Tag = "Stack"
        '
        'Placement
        '
        Me.DataGrid.ColumnCount = 6
        Me.LeftDataGrid.ColumnCount = 3
        Me.txtM.Location = New System.Drawing.Point(-200, -200)
        Me.txtM.Size = New System.Drawing.Size(10, 20)
        Me.treeFiles.ContextMenuStrip = Me.cmData
        Me.MenuStrip.MdiWindowListItem = Me.WindowsMenu
        Me.WindowDockingArea1.Dock = System.Windows.Forms.DockStyle.Left
        Me.WindowDockingArea1.Size = New System.Drawing.Size(250, 600)
        Me.WindowDockingArea4.Dock = System.Windows.Forms.DockStyle.Right
        Me.WindowDockingArea4.Size = New System.Drawing.Size(250, 600)
        Me.WindowDockingArea3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.WindowDockingArea3.Size = New System.Drawing.Size(600, 0)
        Me._MDIParent1UnpinnedTabAreaTop.Dock = System.Windows.Forms.DockStyle.Top
        Me._MDIParent1UnpinnedTabAreaTop.Size = New System.Drawing.Size(600, 0)
        Me._MDIParent1UnpinnedTabAreaBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._MDIParent1UnpinnedTabAreaBottom.Size = New System.Drawing.Size(600, 0)
        Me._MDIParent1UnpinnedTabAreaLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me._MDIParent1UnpinnedTabAreaLeft.Size = New System.Drawing.Size(0, 600)
        Me._MDIParent1UnpinnedTabAreaRight.Dock = System.Windows.Forms.DockStyle.Right
        Me._MDIParent1UnpinnedTabAreaRight.Size = New System.Drawing.Size(0, 600)
        Me.AmplitudeTrackBar.MinValue = 1
        Me.AmplitudeTrackBar.MaxValue = 8100
        Me.utAngle.MinValue = 0
        Me.utAngle.MaxValue = 90
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.DataGrid)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.lblFN)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel1)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.txtR)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel3)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Button1)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.txtWidth)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel4)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Button2)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.AmplitudeTrackBar)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel32)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.txtAmL)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraLabel5)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.btnHColor)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.btnSet)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraButton1)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.UltraButton2)
        Me.UltraExplorerBarContainerControl1.Controls.Add(Me.Button3)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.LeftDataGrid)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.txtWidthL)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.UltraLabel6)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.Button4)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.utAngle)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.UltraLabel7)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.UltraLabel8)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.btnLineColor)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.btnLSet)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.btnLDone)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.UltraButton4)
        Me.UltraExplorerBarContainerControl2.Controls.Add(Me.UltraButton3)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.txtSpeed)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.UltraLabel9)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.SpeedTrackBar)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.RdpLabel)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.UltraLabel10)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.txtGain)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.UltraLabel11)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.txtApert)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.UltraLabel12)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.UltraLabel13)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.Button5)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.Button6)
        Me.UltraExplorerBarContainerControl3.Controls.Add(Me.UltraButton8)
        Me.UltraExplorerBarContainerControl6.Controls.Add(Me.treeFiles)
        Me.DockableWindow1.Controls.Add(Me.Velocity)
        Me.DockableWindow2.Controls.Add(Me.TreeView)
        Me.WindowDockingArea1.Controls.Add(Me.DockableWindow1)
        Me.WindowDockingArea4.Controls.Add(Me.DockableWindow2)
        Me.UltraExplorerBarContainerControl1.Size = New System.Drawing.Size(240, 598)
        Me.UltraExplorerBarContainerControl2.Size = New System.Drawing.Size(240, 459)
        Me.UltraExplorerBarContainerControl3.Size = New System.Drawing.Size(240, 338)
        Me.UltraExplorerBarContainerControl6.Size = New System.Drawing.Size(240, 500)
        '
        'MDIParent1
        '
        Me.ClientSize = New System.Drawing.Size(1184, 761)
        Me.Controls.Add(Me.WindowDockingArea3)
        Me.Controls.Add(Me._MDIParent1UnpinnedTabAreaTop)
        Me.Controls.Add(Me._MDIParent1UnpinnedTabAreaBottom)
        Me.Controls.Add(Me._MDIParent1UnpinnedTabAreaLeft)
        Me.Controls.Add(Me._MDIParent1UnpinnedTabAreaRight)
        Me.Controls.Add(Me._MDIParent1AutoHideControl)
        Me.Controls.Add(Me.txtM)
        Me.Controls.Add(Me.DcLimitList)
        Me.Controls.Add(Me.lstSpeedL)
        Me.Controls.Add(Me.lstY2)
        Me.Controls.Add(Me.lstY1)
        Me.Controls.Add(Me.lstX2)
        Me.Controls.Add(Me.X1ListBox)
        Me.Controls.Add(Me.RadiusList)
        Me.Controls.Add(Me.T0List)
        Me.Controls.Add(Me.PyList)
        Me.Controls.Add(Me.DcList)
        Me.Controls.Add(Me.lstSpeed)
        Me.Controls.Add(Me.lstHypTrace)
        Me.Controls.Add(Me.lsthepval_A)
        Me.Controls.Add(Me.lsthepval_B)
        Me.Controls.Add(Me.lsta_hep)
        Me.Controls.Add(Me.BHepList)
        Me.Controls.Add(Me.lstHyp_amount)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.lsthyp_samplNr)
        Me.Controls.Add(Me.lstMacro)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RedObjectLabel)
        Me.Controls.Add(Me.GreenObjectLabel)
        Me.Controls.Add(Me.BlueObjectLabel)
        Me.Controls.Add(Me.picColor)
        Me.Controls.Add(Me.picColor2)
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.PictureBox3)
        Me.Controls.Add(Me.UltraFormattedTextEditor1)
        Me.Controls.Add(Me.UltraFontNameEditor2)
        Me.Controls.Add(Me.WindowDockingArea1)
        Me.Controls.Add(Me.WindowDockingArea4)
        Me.Controls.Add(Me.toolLayers)
        Me.Controls.Add(Me.ToolStrip3)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MenuStrip)
        Me.IsMdiContainer = True
        '
        'Velocity groups: 0 hyperbola, 1 line, 2 speed
        '
        Me.Velocity.Groups.Add("0", "Hyperbola").Container = Me.UltraExplorerBarContainerControl1
        Me.Velocity.Groups.Add("1", "Line").Container = Me.UltraExplorerBarContainerControl2
        Me.Velocity.Groups.Add("2", "Speed").Container = Me.UltraExplorerBarContainerControl3
        Me.TreeView.Groups.Add("0", "Project").Container = Me.UltraExplorerBarContainerControl6
        '
        'ToolB: dock area 0 holds Velocity, 1 the project TreeView, 2 the bottom area
        '
        Dim velocityPane As New Infragistics.Win.UltraWinDock.DockableControlPane()
        velocityPane.Control = Me.Velocity
        velocityPane.Text = "Velocity"
        Dim treePane As New Infragistics.Win.UltraWinDock.DockableControlPane()
        treePane.Control = Me.TreeView
        treePane.Text = "Project"
        Dim leftArea As New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedLeft)
        leftArea.Panes.Add(velocityPane)
        Dim rightArea As New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedRight)
        rightArea.Panes.Add(treePane)
        Dim bottomArea As New Infragistics.Win.UltraWinDock.DockAreaPane(Infragistics.Win.UltraWinDock.DockedLocation.DockedBottom)
        Me.ToolB.DockAreas.Add(leftArea)
        Me.ToolB.DockAreas.Add(rightArea)
        Me.ToolB.DockAreas.Add(bottomArea)
        Me.ToolB.HostControl = Me
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "MDIParent1"
        Me.Text = "MDIParent1"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
