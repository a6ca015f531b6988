Namespace PelmeLin
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.lblWScanB = New System.Windows.Forms.Label()
        Me.lblTracks = New System.Windows.Forms.Label()
        Me.lblLine2 = New System.Windows.Forms.Label()
        Me.lblLine1 = New System.Windows.Forms.Label()
        Me.lblBAS_ID = New System.Windows.Forms.Label()
        Me.lblBAS_Model = New System.Windows.Forms.Label()
        Me.lblGoog1 = New System.Windows.Forms.Label()
        Me.lblNMEA_tempFile = New System.Windows.Forms.Label()
        Me.lblEnkT = New System.Windows.Forms.Label()
        Me.lblSerialN = New System.Windows.Forms.Label()
        Me.lblPRF = New System.Windows.Forms.Label()
        Me.lblMaxSamplAmount = New System.Windows.Forms.Label()
        Me.lblShowAscan = New System.Windows.Forms.Label()
        Me.lblOpenGof = New System.Windows.Forms.Label()
        Me.lblUserMarker = New System.Windows.Forms.Label()
        Me.lblDistCalc = New System.Windows.Forms.Label()
        Me.lstPath = New System.Windows.Forms.ListBox()
        Me.SpectraList = New System.Windows.Forms.ListBox()
        Me.lblDoDepth = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblPart3 = New System.Windows.Forms.Label()
        Me.lblPart2 = New System.Windows.Forms.Label()
        Me.lblPart1 = New System.Windows.Forms.Label()
        Me.lblTrailH = New System.Windows.Forms.Label()
        Me.lblElevationG = New System.Windows.Forms.Label()
        Me.lblTrailL = New System.Windows.Forms.Label()
        Me.lblTrailHeadName = New System.Windows.Forms.Label()
        Me.ShowNameLabel = New System.Windows.Forms.Label()
        Me.lblBStyle = New System.Windows.Forms.Label()
        Me.lblDotStyle = New System.Windows.Forms.Label()
        Me.lblScanM_clon = New System.Windows.Forms.Label()
        Me.lblSoftR = New System.Windows.Forms.Label()
        Me.ReverseNameLabel = New System.Windows.Forms.Label()
        Me.HorizontalGridLabel = New System.Windows.Forms.Label()
        Me.lblTraceStyle = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.lblMulty = New System.Windows.Forms.Label()
        Me.GoogleSecondLabel = New System.Windows.Forms.Label()
        Me.lblCretedU = New System.Windows.Forms.Label()
        Me.lblRemder = New System.Windows.Forms.Label()
        Me.lblBliuB = New System.Windows.Forms.Label()
        Me.lblGreenP = New System.Windows.Forms.Label()
        Me.lblhotSpot = New System.Windows.Forms.Label()
        Me.Lblpinkblank = New System.Windows.Forms.Label()
        Me.lblShowGoogl = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblFontFace = New System.Windows.Forms.Label()
        Me.lblFcol = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblGPSDist = New System.Windows.Forms.Label()
        Me.ScaleMarkerList = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStrText_G_Lng = New System.Windows.Forms.Label()
        Me.lblStrText_Right_Lng = New System.Windows.Forms.Label()
        Me.lblStrText_Left_Lng = New System.Windows.Forms.Label()
        Me.UpperBlueLabel = New System.Windows.Forms.Label()
        Me.UpperGreenLabel = New System.Windows.Forms.Label()
        Me.UpperRedLabel = New System.Windows.Forms.Label()
        Me.SecondRedLabel = New System.Windows.Forms.Label()
        Me.RightGreenLabel = New System.Windows.Forms.Label()
        Me.RightRedLabel = New System.Windows.Forms.Label()
        Me.lblMinAltitValue = New System.Windows.Forms.Label()
        Me.lblInMarker = New System.Windows.Forms.Label()
        Me.lblRecMarkerUser = New System.Windows.Forms.Label()
        Me.lblRecMarker = New System.Windows.Forms.Label()
        Me.lstEnd = New System.Windows.Forms.ListBox()
        Me.lblShapeInd = New System.Windows.Forms.Label()
        Me.lblOutInd = New System.Windows.Forms.Label()
        Me.lblShOut = New System.Windows.Forms.Label()
        Me.ObjectLabel = New System.Windows.Forms.Label()
        Me.OffsetGreenLabel = New System.Windows.Forms.Label()
        Me.OffsetRedLabel = New System.Windows.Forms.Label()
        Me.BlueLabel = New System.Windows.Forms.Label()
        Me.GreenLabel = New System.Windows.Forms.Label()
        Me.RedLabel = New System.Windows.Forms.Label()
        Me.lblSelIndex = New System.Windows.Forms.Label()
        Me.lblDPI = New System.Windows.Forms.Label()
        Me.PdfFileLabel = New System.Windows.Forms.Label()
        Me.lblPDFO = New System.Windows.Forms.Label()
        Me.lblPDFHeader = New System.Windows.Forms.Label()
        Me.lblPDFFooter = New System.Windows.Forms.Label()
        Me.picLayerG = New System.Windows.Forms.PictureBox()
        Me.lblDrawGPS = New System.Windows.Forms.Label()
        Me.lblRealSampl = New System.Windows.Forms.Label()
        Me.lblUserMarkers = New System.Windows.Forms.Label()
        Me.lblNewString = New System.Windows.Forms.Label()
        Me.lblString = New System.Windows.Forms.Label()
        Me.lblMaxAltitValue = New System.Windows.Forms.Label()
        Me.lblDrawing = New System.Windows.Forms.Label()
        Me.txtMd = New System.Windows.Forms.TextBox()
        Me.txtStringD = New System.Windows.Forms.TextBox()
        Me.txtText = New System.Windows.Forms.TextBox()
        Me.lblUseAtltit = New System.Windows.Forms.Label()
        Me.lblGCrop = New System.Windows.Forms.Label()
        Me.lblSurf = New System.Windows.Forms.Label()
        Me.lblShowGain = New System.Windows.Forms.Label()
        Me.lblAmountSteps_Time = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblLayerFile = New System.Windows.Forms.Label()
        Me.Llayers = New System.Windows.Forms.PictureBox()
        Me.picLayers = New System.Windows.Forms.PictureBox()
        Me.SourcePicture = New System.Windows.Forms.PictureBox()
        Me.LayerLabel = New System.Windows.Forms.Label()
        Me.picWattefall = New System.Windows.Forms.PictureBox()
        Me.picBscan_Zoom = New PelmeLin.PictureBox_Zoom()
        Me.lblRev = New System.Windows.Forms.Label()
        Me.lblShowGrid = New System.Windows.Forms.Label()
        Me.lblRange_end = New System.Windows.Forms.Label()
        Me.lblRange_start = New System.Windows.Forms.Label()
        Me.lblEnd = New System.Windows.Forms.Label()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.lblMinVal = New System.Windows.Forms.Label()
        Me.lblSt = New System.Windows.Forms.Label()
        Me.lblDrawGPS_Markers = New System.Windows.Forms.Label()
        Me.lblPathName = New System.Windows.Forms.Label()
        Me.lblEndLon = New System.Windows.Forms.Label()
        Me.lblEndLat = New System.Windows.Forms.Label()
        Me.lblStLon = New System.Windows.Forms.Label()
        Me.lblStLat = New System.Windows.Forms.Label()
        Me.lblFirstM = New System.Windows.Forms.Label()
        Me.lblLastM = New System.Windows.Forms.Label()
        Me.lstMarkers = New System.Windows.Forms.ListBox()
        Me.lblUgps = New System.Windows.Forms.Label()
        Me.lblMetrMark = New System.Windows.Forms.Label()
        Me.lblGPSAm = New System.Windows.Forms.Label()
        Me.SampleIntervalLabel = New System.Windows.Forms.Label()
        Me.HypLabel = New System.Windows.Forms.Label()
        Me.lblUn_dp = New System.Windows.Forms.Label()
        Me.lblSma = New System.Windows.Forms.Label()
        Me.lblShowFed = New System.Windows.Forms.Label()
        Me.lblUpD = New System.Windows.Forms.Label()
        Me.lbluseBlue_MGP = New System.Windows.Forms.Label()
        Me.lbluseGreen_MGP = New System.Windows.Forms.Label()
        Me.lbluseRed_MGP = New System.Windows.Forms.Label()
        Me.lblAmWig = New System.Windows.Forms.Label()
        Me.lblNgr = New System.Windows.Forms.Label()
        Me.lblDMo = New System.Windows.Forms.Label()
        Me.lblMarkV = New System.Windows.Forms.Label()
        Me.lblGPSN = New System.Windows.Forms.Label()
        Me.lblPathE = New System.Windows.Forms.Label()
        Me.lblPathN = New System.Windows.Forms.Label()
        Me.lblPathLon = New System.Windows.Forms.Label()
        Me.lblPathLat = New System.Windows.Forms.Label()
        Me.lblTrN = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblScansBscan = New System.Windows.Forms.Label()
        Me.lblSystemU = New System.Windows.Forms.Label()
        Me.lblUSEGPS = New System.Windows.Forms.Label()
        Me.lblGEnd = New System.Windows.Forms.Label()
        Me.lblGStart = New System.Windows.Forms.Label()
        Me.FftProgressBar = New System.Windows.Forms.ProgressBar()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.lblLayerB_color = New System.Windows.Forms.Label()
        Me.lblLayerG_color = New System.Windows.Forms.Label()
        Me.lblAmpVal = New System.Windows.Forms.Label()
        Me.lblLayerLastTrace = New System.Windows.Forms.Label()
        Me.lblSelectedSamp = New System.Windows.Forms.Label()
        Me.lblTracesComp = New System.Windows.Forms.Label()
        Me.lblProz = New System.Windows.Forms.Label()
        Me.lblSBrD = New System.Windows.Forms.Label()
        Me.lblInterp = New System.Windows.Forms.Label()
        Me.lblCleanLayer = New System.Windows.Forms.Label()
        Me.lblStartEditLayer = New System.Windows.Forms.Label()
        Me.chLayers = New System.Windows.Forms.CheckBox()
        Me.lblTr_do = New System.Windows.Forms.Label()
        Me.lblS_do = New System.Windows.Forms.Label()
        Me.lblLTrNr = New System.Windows.Forms.Label()
        Me.lblLSamN = New System.Windows.Forms.Label()
        Me.lblDoLayers = New System.Windows.Forms.Label()
        Me.lblLPointCounter = New System.Windows.Forms.Label()
        Me.lblLayersPoints = New System.Windows.Forms.Label()
        Me.lblLayerMethod = New System.Windows.Forms.Label()
        Me.XdLabel = New System.Windows.Forms.Label()
        Me.UrLabel = New System.Windows.Forms.Label()
        Me.PalettePicture = New System.Windows.Forms.PictureBox()
        Me.lblScansBscanGSkip = New System.Windows.Forms.Label()
        Me.lstScansB = New System.Windows.Forms.ListBox()
        Me.lblDepZoom = New System.Windows.Forms.Label()
        Me.Pal_Ruller = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProVLabel = New System.Windows.Forms.Label()
        Me.lblChop = New System.Windows.Forms.Label()
        Me.lblWiggVal = New System.Windows.Forms.Label()
        Me.LastAmplitudeLabel = New System.Windows.Forms.Label()
        Me.AmplitudeSdLabel = New System.Windows.Forms.Label()
        Me.DepthLabel = New System.Windows.Forms.Label()
        Me.lstRange = New System.Windows.Forms.ListBox()
        Me.lblDepthCoff = New System.Windows.Forms.Label()
        Me.lblWigg = New System.Windows.Forms.Label()
        Me.lstSampl = New System.Windows.Forms.ListBox()
        Me.lblDoZoom = New System.Windows.Forms.Label()
        Me.lblScanStart = New System.Windows.Forms.Label()
        Me.lblScan_Show = New System.Windows.Forms.Label()
        Me.lblEnd_Samp = New System.Windows.Forms.Label()
        Me.lblStart_samp = New System.Windows.Forms.Label()
        Me.lblStartTime = New System.Windows.Forms.Label()
        Me.RvLabel = New System.Windows.Forms.Label()
        Me.lblZoom = New System.Windows.Forms.Label()
        Me.lblLoad = New System.Windows.Forms.Label()
        Me.PFrLabel = New System.Windows.Forms.Label()
        Me.lblSystem = New System.Windows.Forms.Label()
        Me.GpsLabel = New System.Windows.Forms.Label()
        Me.lblPos = New System.Windows.Forms.Label()
        Me.lblBackGr = New System.Windows.Forms.Label()
        Me.MBiLabel = New System.Windows.Forms.Label()
        Me.lbldistans = New System.Windows.Forms.Label()
        Me.lblMarkerAm = New System.Windows.Forms.Label()
        Me.lblTempF = New System.Windows.Forms.Label()
        Me.lblSelColor = New System.Windows.Forms.Label()
        Me.GstLabel = New System.Windows.Forms.Label()
        Me.LstLabel = New System.Windows.Forms.Label()
        Me.RstLabel = New System.Windows.Forms.Label()
        Me.lblGRuller = New System.Windows.Forms.Label()
        Me.ChannelLabel = New System.Windows.Forms.Label()
        Me.SpanLabel = New System.Windows.Forms.Label()
        Me.WidthLabel = New System.Windows.Forms.Label()
        Me.lblW_b_c_B = New System.Windows.Forms.Label()
        Me.lblW_b_c_G = New System.Windows.Forms.Label()
        Me.ScaleRatioLabel = New System.Windows.Forms.Label()
        Me.lblW_l_c_B = New System.Windows.Forms.Label()
        Me.lblW_l_c_R = New System.Windows.Forms.Label()
        Me.lblW_l_c_G = New System.Windows.Forms.Label()
        Me.lblNoPath = New System.Windows.Forms.Label()
        Me.lblPalette = New System.Windows.Forms.Label()
        Me.lblDRF = New System.Windows.Forms.Label()
        Me.lblRRuler = New System.Windows.Forms.Label()
        Me.lblScMet = New System.Windows.Forms.Label()
        Me.G_Ruler = New System.Windows.Forms.PictureBox()
        Me.HS_Wigg = New System.Windows.Forms.HScrollBar()
        Me.lblTsize = New System.Windows.Forms.Label()
        Me.lblPlayBack = New System.Windows.Forms.Label()
        Me.picVit = New System.Windows.Forms.PictureBox()
        Me.HorizontalScroll = New System.Windows.Forms.HScrollBar()
        Me.lblHS = New System.Windows.Forms.Label()
        Me.lblAscan = New System.Windows.Forms.Label()
        Me.lstGain = New System.Windows.Forms.ListBox()
        Me.lblAmountP = New System.Windows.Forms.Label()
        Me.lblOpenFile = New System.Windows.Forms.Label()
        Me.lblSec = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblHour = New System.Windows.Forms.Label()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.lblMonth = New System.Windows.Forms.Label()
        Me.lblmin_y = New System.Windows.Forms.Label()
        Me.lblMaxB_y = New System.Windows.Forms.Label()
        Me.lblChan = New System.Windows.Forms.Label()
        Me.lblIsFile = New System.Windows.Forms.Label()
        Me.lblTempSize = New System.Windows.Forms.Label()
        Me.lblStack = New System.Windows.Forms.Label()
        Me.lblHPFR = New System.Windows.Forms.Label()
        Me.lblLPFR = New System.Windows.Forms.Label()
        Me.lblLPIIR = New System.Windows.Forms.Label()
        Me.lblHPIIR = New System.Windows.Forms.Label()
        Me.lblAmScans = New System.Windows.Forms.Label()
        Me.lblSampRate = New System.Windows.Forms.Label()
        Me.lblDconst = New System.Windows.Forms.Label()
        Me.lblRange = New System.Windows.Forms.Label()
        Me.lblScanSec = New System.Windows.Forms.Label()
        Me.lblBits = New System.Windows.Forms.Label()
        Me.lblSampl = New System.Windows.Forms.Label()
        Me.Ruler_Right = New System.Windows.Forms.PictureBox()
        Me.Ruler_Left = New System.Windows.Forms.PictureBox()
        Me.lblSignW = New System.Windows.Forms.Label()
        Me.labCur2 = New System.Windows.Forms.Label()
        Me.labCur1 = New System.Windows.Forms.Label()
        Me.HSTrace = New System.Windows.Forms.HScrollBar()
        Me.picPalVert = New System.Windows.Forms.PictureBox()
        Me.picPalette = New System.Windows.Forms.PictureBox()
        Me.picAscan = New System.Windows.Forms.PictureBox()
        Me.lblGreenStar = New System.Windows.Forms.Label()
        Me.tmrString = New System.Windows.Forms.Timer(Me._components)
        Me.MarkersStrip = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMarkerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GTimer = New System.Windows.Forms.Timer(Me._components)
        Me.EditText = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblLineStTransporent = New System.Windows.Forms.Label()
        Me.GOffsetTimer = New System.Windows.Forms.Timer(Me._components)
        Me.tmrDepth = New System.Windows.Forms.Timer(Me._components)
        Me.Rlayers = New System.Windows.Forms.PictureBox()
        Me.tmrDoDist = New System.Windows.Forms.Timer(Me._components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.picLayerG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Llayers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SourcePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWattefall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBscan_Zoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PalettePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pal_Ruller, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.G_Ruler, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picVit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ruler_Right, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ruler_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPalVert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPalette, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAscan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MarkersStrip.SuspendLayout()
        Me.EditText.SuspendLayout()
        CType(Me.Rlayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblWScanB)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTracks)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLine2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLine1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblBAS_ID)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblBAS_Model)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGoog1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblNMEA_tempFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblEnkT)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSerialN)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPRF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMaxSamplAmount)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblShowAscan)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblOpenGof)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblUserMarker)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDistCalc)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstPath)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SpectraList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDoDepth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPart3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPart2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPart1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTrailH)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblElevationG)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTrailL)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTrailHeadName)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ShowNameLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblBStyle)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDotStyle)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScanM_clon)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSoftR)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ReverseNameLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.HorizontalGridLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTraceStyle)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMode)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMulty)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GoogleSecondLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblCretedU)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRemder)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblBliuB)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGreenP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblhotSpot)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Lblpinkblank)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblShowGoogl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label9)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblFontFace)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblFcol)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label8)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label6)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label7)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGPSDist)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ScaleMarkerList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStrText_G_Lng)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStrText_Right_Lng)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStrText_Left_Lng)
        Me.SplitContainer1.Panel1.Controls.Add(Me.UpperBlueLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.UpperGreenLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.UpperRedLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SecondRedLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RightGreenLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RightRedLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMinAltitValue)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblInMarker)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRecMarkerUser)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRecMarker)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstEnd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblShapeInd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblOutInd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblShOut)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ObjectLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OffsetGreenLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OffsetRedLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.BlueLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GreenLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RedLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSelIndex)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDPI)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PdfFileLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPDFO)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPDFHeader)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPDFFooter)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picLayerG)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDrawGPS)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRealSampl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblUserMarkers)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblNewString)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblString)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMaxAltitValue)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDrawing)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtMd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtStringD)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtText)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblUseAtltit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGCrop)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSurf)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblShowGain)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAmountSteps_Time)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PictureBox1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayerFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Llayers)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picLayers)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SourcePicture)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LayerLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picWattefall)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picBscan_Zoom)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRev)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblShowGrid)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRange_end)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRange_start)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblEnd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMinVal)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDrawGPS_Markers)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPathName)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblEndLon)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblEndLat)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStLon)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStLat)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblFirstM)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLastM)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstMarkers)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblUgps)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMetrMark)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGPSAm)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SampleIntervalLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.HypLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblUn_dp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSma)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblShowFed)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblUpD)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbluseBlue_MGP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbluseGreen_MGP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbluseRed_MGP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAmWig)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblNgr)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDMo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMarkV)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGPSN)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPathE)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPathN)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPathLon)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPathLat)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTrN)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScansBscan)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSystemU)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblUSEGPS)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGEnd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGStart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.FftProgressBar)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblWidth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayerB_color)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayerG_color)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAmpVal)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayerLastTrace)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSelectedSamp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTracesComp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblProz)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSBrD)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblInterp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblCleanLayer)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStartEditLayer)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chLayers)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTr_do)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblS_do)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLTrNr)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLSamN)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDoLayers)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLPointCounter)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayersPoints)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLayerMethod)
        Me.SplitContainer1.Panel1.Controls.Add(Me.XdLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.UrLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PalettePicture)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScansBscanGSkip)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstScansB)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDepZoom)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Pal_Ruller)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ProVLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblChop)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblWiggVal)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LastAmplitudeLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.AmplitudeSdLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DepthLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstRange)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDepthCoff)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblWigg)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstSampl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDoZoom)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScanStart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScan_Show)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblEnd_Samp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStart_samp)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStartTime)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RvLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblZoom)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLoad)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PFrLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSystem)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GpsLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPos)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblBackGr)
        Me.SplitContainer1.Panel1.Controls.Add(Me.MBiLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lbldistans)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMarkerAm)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTempF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSelColor)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GstLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LstLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.RstLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblGRuller)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ChannelLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.SpanLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.WidthLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblW_b_c_B)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblW_b_c_G)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ScaleRatioLabel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblW_l_c_B)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblW_l_c_R)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblW_l_c_G)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblNoPath)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPalette)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDRF)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRRuler)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScMet)
        Me.SplitContainer1.Panel1.Controls.Add(Me.G_Ruler)
        Me.SplitContainer1.Panel1.Controls.Add(Me.HS_Wigg)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTsize)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblPlayBack)
        Me.SplitContainer1.Panel1.Controls.Add(Me.picVit)
        Me.SplitContainer1.Panel1.Controls.Add(Me.HorizontalScroll)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblHS)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAscan)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstGain)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAmountP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblOpenFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSec)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMin)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblHour)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDay)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblYear)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMonth)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblmin_y)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblMaxB_y)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblChan)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblIsFile)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblTempSize)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblStack)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblHPFR)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLPFR)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblLPIIR)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblHPIIR)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblAmScans)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSampRate)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblDconst)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblRange)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblScanSec)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblBits)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSampl)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Ruler_Right)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Ruler_Left)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lblSignW)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Panel2.Controls.Add(Me.labCur2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.labCur1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.HSTrace)
        Me.SplitContainer1.Panel2.Controls.Add(Me.picPalVert)
        Me.SplitContainer1.Panel2.Controls.Add(Me.picPalette)
        Me.SplitContainer1.Panel2.Controls.Add(Me.picAscan)
        Me.SplitContainer1.Size = New System.Drawing.Size(821, 429)
        Me.SplitContainer1.SplitterDistance = 665
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
        '
        'lblWScanB
        '
        Me.lblWScanB.AutoSize = True
        Me.lblWScanB.Location = New System.Drawing.Point(55, 34)
        Me.lblWScanB.Name = "lblWScanB"
        Me.lblWScanB.Size = New System.Drawing.Size(25, 13)
        Me.lblWScanB.TabIndex = 418
        Me.lblWScanB.Text = "123"
        Me.lblWScanB.Visible = False
        '
        'lblTracks
        '
        Me.lblTracks.AutoSize = True
        Me.lblTracks.Location = New System.Drawing.Point(440, 420)
        Me.lblTracks.Name = "lblTracks"
        Me.lblTracks.Size = New System.Drawing.Size(108, 13)
        Me.lblTracks.TabIndex = 417
        Me.lblTracks.Text = "Amount of Tracks: "
        Me.lblTracks.Visible = False
        '
        'lblLine2
        '
        Me.lblLine2.AutoSize = True
        Me.lblLine2.Location = New System.Drawing.Point(404, 420)
        Me.lblLine2.Name = "lblLine2"
        Me.lblLine2.Size = New System.Drawing.Size(903, 13)
        Me.lblLine2.TabIndex = 416
        Me.lblLine2.Text = "шш}ц<lqMarkers LBOX!! шII I JK  M78ОЂЃљДKњка~øa jАq? D€þýь%D шł†8Беыýy`ыoy("
        Me.lblLine2.Visible = False
        '
        'lblLine1
        '
        Me.lblLine1.AutoSize = True
        Me.lblLine1.Location = New System.Drawing.Point(428, 417)
        Me.lblLine1.Name = "lblLine1"
        Me.lblLine1.Size = New System.Drawing.Size(207, 13)
        Me.lblLine1.TabIndex = 415
        Me.lblLine1.Text = " j 44В4Ь4Ц4«4ђ4љ4Д4йKa iс¬]q шјt"
        Me.lblLine1.Visible = False
        '
        'lblBAS_ID
        '
        Me.lblBAS_ID.AutoSize = True
        Me.lblBAS_ID.Location = New System.Drawing.Point(560, 9)
        Me.lblBAS_ID.Name = "lblBAS_ID"
        Me.lblBAS_ID.Size = New System.Drawing.Size(31, 13)
        Me.lblBAS_ID.TabIndex = 414
        Me.lblBAS_ID.Text = "Label"
        Me.lblBAS_ID.Visible = False
        '
        'lblBAS_Model
        '
        Me.lblBAS_Model.AutoSize = True
        Me.lblBAS_Model.Location = New System.Drawing.Point(495, 2)
        Me.lblBAS_Model.Name = "lblBAS_Model"
        Me.lblBAS_Model.Size = New System.Drawing.Size(31, 13)
        Me.lblBAS_Model.TabIndex = 413
        Me.lblBAS_Model.Text = "Label"
        Me.lblBAS_Model.Visible = False
        '
        'lblGoog1
        '
        Me.lblGoog1.AutoSize = True
        Me.lblGoog1.Location = New System.Drawing.Point(475, 415)
        Me.lblGoog1.Name = "lblGoog1"
        Me.lblGoog1.Size = New System.Drawing.Size(108, 13)
        Me.lblGoog1.TabIndex = 412
        Me.lblGoog1.Text = "Amount of Tracks: 0"
        Me.lblGoog1.Visible = False
        '
        'lblNMEA_tempFile
        '
        Me.lblNMEA_tempFile.AutoSize = True
        Me.lblNMEA_tempFile.Location = New System.Drawing.Point(238, 10)
        Me.lblNMEA_tempFile.Name = "lblNMEA_tempFile"
        Me.lblNMEA_tempFile.Size = New System.Drawing.Size(31, 13)
        Me.lblNMEA_tempFile.TabIndex = 411
        Me.lblNMEA_tempFile.Text = "Label"
        Me.lblNMEA_tempFile.Visible = False
        '
        'lblEnkT
        '
        Me.lblEnkT.AutoSize = True
        Me.lblEnkT.Location = New System.Drawing.Point(622, 383)
        Me.lblEnkT.Name = "lblEnkT"
        Me.lblEnkT.Size = New System.Drawing.Size(13, 13)
        Me.lblEnkT.TabIndex = 410
        Me.lblEnkT.Text = "0"
        Me.lblEnkT.Visible = False
        '
        'lblSerialN
        '
        Me.lblSerialN.AutoSize = True
        Me.lblSerialN.Location = New System.Drawing.Point(590, 392)
        Me.lblSerialN.Name = "lblSerialN"
        Me.lblSerialN.Size = New System.Drawing.Size(13, 13)
        Me.lblSerialN.TabIndex = 409
        Me.lblSerialN.Text = "0"
        Me.lblSerialN.Visible = False
        '
        'lblPRF
        '
        Me.lblPRF.AutoSize = True
        Me.lblPRF.Location = New System.Drawing.Point(-100, 377)
        Me.lblPRF.Name = "lblPRF"
        Me.lblPRF.Size = New System.Drawing.Size(39, 13)
        Me.lblPRF.TabIndex = 408
        Me.lblPRF.Text = "Label2"
        Me.lblPRF.Visible = False
        '
        'lblMaxSamplAmount
        '
        Me.lblMaxSamplAmount.AutoSize = True
        Me.lblMaxSamplAmount.Location = New System.Drawing.Point(638, 403)
        Me.lblMaxSamplAmount.Name = "lblMaxSamplAmount"
        Me.lblMaxSamplAmount.Size = New System.Drawing.Size(13, 13)
        Me.lblMaxSamplAmount.TabIndex = 407
        Me.lblMaxSamplAmount.Text = "0"
        Me.lblMaxSamplAmount.Visible = False
        '
        'lblShowAscan
        '
        Me.lblShowAscan.AutoSize = True
        Me.lblShowAscan.Location = New System.Drawing.Point(11, 40)
        Me.lblShowAscan.Name = "lblShowAscan"
        Me.lblShowAscan.Size = New System.Drawing.Size(13, 13)
        Me.lblShowAscan.TabIndex = 406
        Me.lblShowAscan.Text = "0"
        Me.lblShowAscan.Visible = False
        '
        'lblOpenGof
        '
        Me.lblOpenGof.AutoSize = True
        Me.lblOpenGof.Location = New System.Drawing.Point(4, 414)
        Me.lblOpenGof.Name = "lblOpenGof"
        Me.lblOpenGof.Size = New System.Drawing.Size(13, 13)
        Me.lblOpenGof.TabIndex = 405
        Me.lblOpenGof.Text = "0"
        Me.lblOpenGof.Visible = False
        '
        'lblUserMarker
        '
        Me.lblUserMarker.AutoSize = True
        Me.lblUserMarker.Location = New System.Drawing.Point(50, 26)
        Me.lblUserMarker.Name = "lblUserMarker"
        Me.lblUserMarker.Size = New System.Drawing.Size(13, 13)
        Me.lblUserMarker.TabIndex = 404
        Me.lblUserMarker.Text = "0"
        Me.lblUserMarker.Visible = False
        '
        'lblDistCalc
        '
        Me.lblDistCalc.AutoSize = True
        Me.lblDistCalc.Location = New System.Drawing.Point(8, 17)
        Me.lblDistCalc.Name = "lblDistCalc"
        Me.lblDistCalc.Size = New System.Drawing.Size(13, 13)
        Me.lblDistCalc.TabIndex = 403
        Me.lblDistCalc.Text = "0"
        Me.lblDistCalc.Visible = False
        '
        'lstPath
        '
        Me.lstPath.FormattingEnabled = True
        Me.lstPath.Location = New System.Drawing.Point(0, 281)
        Me.lstPath.Name = "lstPath"
        Me.lstPath.Size = New System.Drawing.Size(17, 4)
        Me.lstPath.TabIndex = 34
        Me.lstPath.Visible = False
        '
        'SpectraList
        '
        Me.SpectraList.FormattingEnabled = True
        Me.SpectraList.Location = New System.Drawing.Point(-16, 403)
        Me.SpectraList.Name = "lstSp_a"
        Me.SpectraList.Size = New System.Drawing.Size(36, 17)
        Me.SpectraList.TabIndex = 278
        Me.SpectraList.Visible = False
        '
        'lblDoDepth
        '
        Me.lblDoDepth.AutoSize = True
        Me.lblDoDepth.Location = New System.Drawing.Point(37, 33)
        Me.lblDoDepth.Name = "lblDoDepth"
        Me.lblDoDepth.Size = New System.Drawing.Size(13, 13)
        Me.lblDoDepth.TabIndex = 402
        Me.lblDoDepth.Text = "0"
        Me.lblDoDepth.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(33, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 13)
        Me.Label4.TabIndex = 401
        Me.Label4.Text = "0"
        Me.Label4.Visible = False
        '
        'lblPart3
        '
        Me.lblPart3.AutoSize = True
        Me.lblPart3.Location = New System.Drawing.Point(110, 15)
        Me.lblPart3.Name = "lblPart3"
        Me.lblPart3.Size = New System.Drawing.Size(184, 13)
        Me.lblPart3.TabIndex = 400
        Me.lblPart3.Text = "Get all intersaction Crossing РґР°С‚Рёт"
        Me.lblPart3.Visible = False
        '
        'lblPart2
        '
        Me.lblPart2.AutoSize = True
        Me.lblPart2.Location = New System.Drawing.Point(111, -50)
        Me.lblPart2.Name = "lblPart2"
        Me.lblPart2.Size = New System.Drawing.Size(171, 13)
        Me.lblPart2.TabIndex = 399
        Me.lblPart2.Text = "Revers and Reset all Crossing"
        Me.lblPart2.Visible = False
        '
        'lblPart1
        '
        Me.lblPart1.AutoSize = True
        Me.lblPart1.Location = New System.Drawing.Point(73, 50)
        Me.lblPart1.Name = "lblPart1"
        Me.lblPart1.Size = New System.Drawing.Size(192, 13)
        Me.lblPart1.TabIndex = 398
        Me.lblPart1.Text = "Get Each Section and Del aday if needs"
        Me.lblPart1.Visible = False
        '
        'lblTrailH
        '
        Me.lblTrailH.AutoSize = True
        Me.lblTrailH.Location = New System.Drawing.Point(75, -50)
        Me.lblTrailH.Name = "lblTrailH"
        Me.lblTrailH.Size = New System.Drawing.Size(236, 13)
        Me.lblTrailH.TabIndex = 397
        Me.lblTrailH.Text = "Tralil Head and Latitude Longitude Path "
        Me.lblTrailH.Visible = False
        '
        'lblElevationG
        '
        Me.lblElevationG.AutoSize = True
        Me.lblElevationG.Location = New System.Drawing.Point(90, -50)
        Me.lblElevationG.Name = "lblElevationG"
        Me.lblElevationG.Size = New System.Drawing.Size(233, 13)
        Me.lblElevationG.TabIndex = 396
        Me.lblElevationG.Text = "Elevation Grad and Partition Lv and tr Path"
        Me.lblElevationG.Visible = False
        '
        'lblTrailL
        '
        Me.lblTrailL.AutoSize = True
        Me.lblTrailL.Location = New System.Drawing.Point(85, -50)
        Me.lblTrailL.Name = "lblTrailL"
        Me.lblTrailL.Size = New System.Drawing.Size(241, 13)
        Me.lblTrailL.TabIndex = 395
        Me.lblTrailL.Text = "Tralil Length and lat lonLngth and tearing Path"
        Me.lblTrailL.Visible = False
        '
        'lblTrailHeadName
        '
        Me.lblTrailHeadName.AutoSize = True
        Me.lblTrailHeadName.Location = New System.Drawing.Point(4, -50)
        Me.lblTrailHeadName.Name = "lblTrailHeadName"
        Me.lblTrailHeadName.Size = New System.Drawing.Size(262, 13)
        Me.lblTrailHeadName.TabIndex = 394
        Me.lblTrailHeadName.Text = "Tralil Name and Height and Head gir and Path"
        Me.lblTrailHeadName.Visible = False
        '
        'ShowNameLabel
        '
        Me.ShowNameLabel.AutoSize = True
        Me.ShowNameLabel.Location = New System.Drawing.Point(7, -50)
        Me.ShowNameLabel.Name = "lblShN"
        Me.ShowNameLabel.Size = New System.Drawing.Size(209, 13)
        Me.ShowNameLabel.TabIndex = 393
        Me.ShowNameLabel.Text = "Shader Number & AggShader Generator"
        Me.ShowNameLabel.Visible = False
        '
        'lblBStyle
        '
        Me.lblBStyle.AutoSize = True
        Me.lblBStyle.Location = New System.Drawing.Point(14, -50)
        Me.lblBStyle.Name = "lblBStyle"
        Me.lblBStyle.Size = New System.Drawing.Size(189, 13)
        Me.lblBStyle.TabIndex = 392
        Me.lblBStyle.Text = "Band Style and To Grid on off select"
        Me.lblBStyle.Visible = False
        '
        'lblDotStyle
        '
        Me.lblDotStyle.AutoSize = True
        Me.lblDotStyle.Location = New System.Drawing.Point(187, -50)
        Me.lblDotStyle.Name = "lblDotStyle"
        Me.lblDotStyle.Size = New System.Drawing.Size(125, 13)
        Me.lblDotStyle.TabIndex = 391
        Me.lblDotStyle.Text = "Path Style and Path alpha"
        Me.lblDotStyle.Visible = False
        '
        'lblScanM_clon
        '
        Me.lblScanM_clon.AutoSize = True
        Me.lblScanM_clon.Location = New System.Drawing.Point(552, 420)
        Me.lblScanM_clon.Name = "lblScanM_clon"
        Me.lblScanM_clon.Size = New System.Drawing.Size(13, 13)
        Me.lblScanM_clon.TabIndex = 390
        Me.lblScanM_clon.Text = "0"
        Me.lblScanM_clon.Visible = False
        '
        'lblSoftR
        '
        Me.lblSoftR.AutoSize = True
        Me.lblSoftR.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSoftR.Location = New System.Drawing.Point(471, 8)
        Me.lblSoftR.Name = "lblSoftR"
        Me.lblSoftR.Size = New System.Drawing.Size(18, 20)
        Me.lblSoftR.TabIndex = 389
        Me.lblSoftR.Text = "0"
        Me.lblSoftR.Visible = False
        '
        'ReverseNameLabel
        '
        Me.ReverseNameLabel.AutoSize = True
        Me.ReverseNameLabel.Location = New System.Drawing.Point(136, 9)
        Me.ReverseNameLabel.Name = "lblRevN"
        Me.ReverseNameLabel.Size = New System.Drawing.Size(0, 13)
        Me.ReverseNameLabel.TabIndex = 388
        Me.ReverseNameLabel.Visible = False
        '
        'HorizontalGridLabel
        '
        Me.HorizontalGridLabel.AutoSize = True
        Me.HorizontalGridLabel.Location = New System.Drawing.Point(32, 55)
        Me.HorizontalGridLabel.Name = "lblHGn"
        Me.HorizontalGridLabel.Size = New System.Drawing.Size(13, 13)
        Me.HorizontalGridLabel.TabIndex = 387
        Me.HorizontalGridLabel.Text = "0"
        Me.HorizontalGridLabel.Visible = False
        '
        'lblTraceStyle
        '
        Me.lblTraceStyle.AutoSize = True
        Me.lblTraceStyle.Location = New System.Drawing.Point(7, 59)
        Me.lblTraceStyle.Name = "lblTraceStyle"
        Me.lblTraceStyle.Size = New System.Drawing.Size(13, 13)
        Me.lblTraceStyle.TabIndex = 386
        Me.lblTraceStyle.Text = "0"
        Me.lblTraceStyle.Visible = False
        '
        'lblMode
        '
        Me.lblMode.AutoSize = True
        Me.lblMode.Location = New System.Drawing.Point(120, 8)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(13, 13)
        Me.lblMode.TabIndex = 384
        Me.lblMode.Text = "0"
        Me.lblMode.Visible = False
        '
        'lblMulty
        '
        Me.lblMulty.AutoSize = True
        Me.lblMulty.Location = New System.Drawing.Point(22, 344)
        Me.lblMulty.Name = "lblMulty"
        Me.lblMulty.Size = New System.Drawing.Size(13, 13)
        Me.lblMulty.TabIndex = 382
        Me.lblMulty.Text = "0"
        Me.lblMulty.Visible = False
        '
        'GoogleSecondLabel
        '
        Me.GoogleSecondLabel.AutoSize = True
        Me.GoogleSecondLabel.Location = New System.Drawing.Point(18, 71)
        Me.GoogleSecondLabel.Name = "lblGoo2"
        Me.GoogleSecondLabel.Size = New System.Drawing.Size(143, 13)
        Me.GoogleSecondLabel.TabIndex = 381
        Me.GoogleSecondLabel.Text = "NMEAGOOGLE. file temp.nem"
        Me.GoogleSecondLabel.Visible = False
        '
        'lblCretedU
        '
        Me.lblCretedU.AutoSize = True
        Me.lblCretedU.Location = New System.Drawing.Point(54, -200)
        Me.lblCretedU.Name = "lblCretedU"
        Me.lblCretedU.Size = New System.Drawing.Size(0, 13)
        Me.lblCretedU.TabIndex = 380
        '
        'lblRemder
        '
        Me.lblRemder.AutoSize = True
        Me.lblRemder.Location = New System.Drawing.Point(4, 393)
        Me.lblRemder.Name = "lblRemder"
        Me.lblRemder.Size = New System.Drawing.Size(13, 13)
        Me.lblRemder.TabIndex = 379
        Me.lblRemder.Text = "0"
        Me.lblRemder.Visible = False
        '
        'lblBliuB
        '
        Me.lblBliuB.AutoSize = True
        Me.lblBliuB.Location = New System.Drawing.Point(4, 466)
        Me.lblBliuB.Name = "lblBliuB"
        Me.lblBliuB.Size = New System.Drawing.Size(129, 13)
        Me.lblBliuB.TabIndex = 378
        Me.lblBliuB.Text = "blue band  process algred"
        Me.lblBliuB.Visible = False
        '
        'lblGreenP
        '
        Me.lblGreenP.AutoSize = True
        Me.lblGreenP.Location = New System.Drawing.Point(3, 467)
        Me.lblGreenP.Name = "lblGreenP"
        Me.lblGreenP.Size = New System.Drawing.Size(141, 13)
        Me.lblGreenP.TabIndex = 377
        Me.lblGreenP.Text = "green band  process algred"
        Me.lblGreenP.Visible = False
        '
        'lblhotSpot
        '
        Me.lblhotSpot.AutoSize = True
        Me.lblhotSpot.Location = New System.Drawing.Point(9, 472)
        Me.lblhotSpot.Name = "lblhotSpot"
        Me.lblhotSpot.Size = New System.Drawing.Size(271, 13)
        Me.lblhotSpot.TabIndex = 375
        Me.lblhotSpot.Text = "red band upper left tie-red band  process algorithm"
        Me.lblhotSpot.Visible = False
        '
        'Lblpinkblank
        '
        Me.Lblpinkblank.AutoSize = True
        Me.Lblpinkblank.Location = New System.Drawing.Point(4, 464)
        Me.Lblpinkblank.Name = "Lblpinkblank"
        Me.Lblpinkblank.Size = New System.Drawing.Size(135, 13)
        Me.Lblpinkblank.TabIndex = 374
        Me.Lblpinkblank.Text = " shader process algorithm"
        Me.Lblpinkblank.Visible = False
        '
        'lblShowGoogl
        '
        Me.lblShowGoogl.AutoSize = True
        Me.lblShowGoogl.Location = New System.Drawing.Point(29, 9)
        Me.lblShowGoogl.Name = "lblShowGoogl"
        Me.lblShowGoogl.Size = New System.Drawing.Size(13, 13)
        Me.lblShowGoogl.TabIndex = 373
        Me.lblShowGoogl.Text = "0"
        Me.lblShowGoogl.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(0, 468)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(166, 13)
        Me.Label9.TabIndex = 372
        Me.Label9.Text = "Search in Ruler leftleft or righttop"
        Me.Label9.Visible = False
        '
        'lblFontFace
        '
        Me.lblFontFace.AutoSize = True
        Me.lblFontFace.Location = New System.Drawing.Point(-4, 470)
        Me.lblFontFace.Name = "lblFontFace"
        Me.lblFontFace.Size = New System.Drawing.Size(208, 13)
        Me.lblFontFace.TabIndex = 371
        Me.lblFontFace.Text = "Font Face setup and & font color setups"
        Me.lblFontFace.Visible = False
        '
        'lblFcol
        '
        Me.lblFcol.AutoSize = True
        Me.lblFcol.Location = New System.Drawing.Point(600, -300)
        Me.lblFcol.Name = "lblFcol"
        Me.lblFcol.Size = New System.Drawing.Size(293, 13)
        Me.lblFcol.TabIndex = 370
        Me.lblFcol.Text = "Search base on string search and move results"
        Me.lblFcol.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(-597, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(167, 13)
        Me.Label8.TabIndex = 369
        Me.Label8.Text = "Change infolayers  status to true"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(-539, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(234, 13)
        Me.Label6.TabIndex = 368
        Me.Label6.Text = "Free Or True PDF   and Open Close for file"
        Me.Label6.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(-550, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(285, 13)
        Me.Label7.TabIndex = 367
        Me.Label7.Text = "GPRContctroll  Click all backup pictures and labels using"
        Me.Label7.Visible = False
        '
        'lblGPSDist
        '
        Me.lblGPSDist.AutoSize = True
        Me.lblGPSDist.Location = New System.Drawing.Point(8, 42)
        Me.lblGPSDist.Name = "lblGPSDist"
        Me.lblGPSDist.Size = New System.Drawing.Size(13, 13)
        Me.lblGPSDist.TabIndex = 366
        Me.lblGPSDist.Text = "0"
        Me.lblGPSDist.Visible = False
        '
        'ScaleMarkerList
        '
        Me.ScaleMarkerList.FormattingEnabled = True
        Me.ScaleMarkerList.Location = New System.Drawing.Point(2, 438)
        Me.ScaleMarkerList.Name = "lstScM"
        Me.ScaleMarkerList.Size = New System.Drawing.Size(47, 17)
        Me.ScaleMarkerList.TabIndex = 365
        Me.ScaleMarkerList.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 454)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 364
        Me.Label1.Text = "0"
        Me.Label1.Visible = False
        '
        'lblStrText_G_Lng
        '
        Me.lblStrText_G_Lng.AutoSize = True
        Me.lblStrText_G_Lng.Location = New System.Drawing.Point(-6, 516)
        Me.lblStrText_G_Lng.Name = "lblStrText_G_Lng"
        Me.lblStrText_G_Lng.Size = New System.Drawing.Size(39, 13)
        Me.lblStrText_G_Lng.TabIndex = 363
        Me.lblStrText_G_Lng.Text = "Label6"
        Me.lblStrText_G_Lng.Visible = False
        '
        'lblStrText_Right_Lng
        '
        Me.lblStrText_Right_Lng.AutoSize = True
        Me.lblStrText_Right_Lng.Location = New System.Drawing.Point(5, 497)
        Me.lblStrText_Right_Lng.Name = "lblStrText_Right_Lng"
        Me.lblStrText_Right_Lng.Size = New System.Drawing.Size(39, 13)
        Me.lblStrText_Right_Lng.TabIndex = 362
        Me.lblStrText_Right_Lng.Text = "Label6"
        Me.lblStrText_Right_Lng.Visible = False
        '
        'lblStrText_Left_Lng
        '
        Me.lblStrText_Left_Lng.AutoSize = True
        Me.lblStrText_Left_Lng.Location = New System.Drawing.Point(1, 474)
        Me.lblStrText_Left_Lng.Name = "lblStrText_Left_Lng"
        Me.lblStrText_Left_Lng.Size = New System.Drawing.Size(39, 13)
        Me.lblStrText_Left_Lng.TabIndex = 361
        Me.lblStrText_Left_Lng.Text = "Label6"
        Me.lblStrText_Left_Lng.Visible = False
        '
        'UpperBlueLabel
        '
        Me.UpperBlueLabel.AutoSize = True
        Me.UpperBlueLabel.Location = New System.Drawing.Point(146, 468)
        Me.UpperBlueLabel.Name = "lblU_b"
        Me.UpperBlueLabel.Size = New System.Drawing.Size(13, 13)
        Me.UpperBlueLabel.TabIndex = 360
        Me.UpperBlueLabel.Text = "0"
        Me.UpperBlueLabel.Visible = False
        '
        'UpperGreenLabel
        '
        Me.UpperGreenLabel.AutoSize = True
        Me.UpperGreenLabel.Location = New System.Drawing.Point(101, 469)
        Me.UpperGreenLabel.Name = "lblU_g"
        Me.UpperGreenLabel.Size = New System.Drawing.Size(13, 13)
        Me.UpperGreenLabel.TabIndex = 359
        Me.UpperGreenLabel.Text = "0"
        Me.UpperGreenLabel.Visible = False
        '
        'UpperRedLabel
        '
        Me.UpperRedLabel.AutoSize = True
        Me.UpperRedLabel.Location = New System.Drawing.Point(63, 469)
        Me.UpperRedLabel.Name = "lblU_r"
        Me.UpperRedLabel.Size = New System.Drawing.Size(13, 13)
        Me.UpperRedLabel.TabIndex = 358
        Me.UpperRedLabel.Text = "0"
        Me.UpperRedLabel.Visible = False
        '
        'SecondRedLabel
        '
        Me.SecondRedLabel.AutoSize = True
        Me.SecondRedLabel.Location = New System.Drawing.Point(3, 466)
        Me.SecondRedLabel.Name = "lblR_b"
        Me.SecondRedLabel.Size = New System.Drawing.Size(13, 13)
        Me.SecondRedLabel.TabIndex = 357
        Me.SecondRedLabel.Text = "0"
        Me.SecondRedLabel.Visible = False
        '
        'RightGreenLabel
        '
        Me.RightGreenLabel.AutoSize = True
        Me.RightGreenLabel.Location = New System.Drawing.Point(41, 466)
        Me.RightGreenLabel.Name = "lblR_g"
        Me.RightGreenLabel.Size = New System.Drawing.Size(13, 13)
        Me.RightGreenLabel.TabIndex = 356
        Me.RightGreenLabel.Text = "0"
        Me.RightGreenLabel.Visible = False
        '
        'RightRedLabel
        '
        Me.RightRedLabel.AutoSize = True
        Me.RightRedLabel.Location = New System.Drawing.Point(19, 466)
        Me.RightRedLabel.Name = "lblR_r"
        Me.RightRedLabel.Size = New System.Drawing.Size(13, 13)
        Me.RightRedLabel.TabIndex = 355
        Me.RightRedLabel.Text = "0"
        Me.RightRedLabel.Visible = False
        '
        'lblMinAltitValue
        '
        Me.lblMinAltitValue.AutoSize = True
        Me.lblMinAltitValue.Location = New System.Drawing.Point(-1, 466)
        Me.lblMinAltitValue.Name = "lblMinAltitValue"
        Me.lblMinAltitValue.Size = New System.Drawing.Size(13, 13)
        Me.lblMinAltitValue.TabIndex = 353
        Me.lblMinAltitValue.Text = "0"
        Me.lblMinAltitValue.Visible = False
        '
        'lblInMarker
        '
        Me.lblInMarker.AutoSize = True
        Me.lblInMarker.Location = New System.Drawing.Point(12, 452)
        Me.lblInMarker.Name = "lblInMarker"
        Me.lblInMarker.Size = New System.Drawing.Size(13, 13)
        Me.lblInMarker.TabIndex = 351
        Me.lblInMarker.Text = "0"
        Me.lblInMarker.Visible = False
        '
        'lblRecMarkerUser
        '
        Me.lblRecMarkerUser.AutoSize = True
        Me.lblRecMarkerUser.Location = New System.Drawing.Point(-1, 461)
        Me.lblRecMarkerUser.Name = "lblRecMarkerUser"
        Me.lblRecMarkerUser.Size = New System.Drawing.Size(13, 13)
        Me.lblRecMarkerUser.TabIndex = 347
        Me.lblRecMarkerUser.Text = "0"
        Me.lblRecMarkerUser.Visible = False
        '
        'lblRecMarker
        '
        Me.lblRecMarker.AutoSize = True
        Me.lblRecMarker.Location = New System.Drawing.Point(14, 459)
        Me.lblRecMarker.Name = "lblRecMarker"
        Me.lblRecMarker.Size = New System.Drawing.Size(13, 13)
        Me.lblRecMarker.TabIndex = 346
        Me.lblRecMarker.Text = "0"
        Me.lblRecMarker.Visible = False
        '
        'lstEnd
        '
        Me.lstEnd.FormattingEnabled = True
        Me.lstEnd.Location = New System.Drawing.Point(-100, 10)
        Me.lstEnd.Name = "lstEnd"
        Me.lstEnd.Size = New System.Drawing.Size(14, 30)
        Me.lstEnd.TabIndex = 337
        Me.lstEnd.Visible = False
        '
        'lblShapeInd
        '
        Me.lblShapeInd.AutoSize = True
        Me.lblShapeInd.Location = New System.Drawing.Point(10, 436)
        Me.lblShapeInd.Name = "lblShapeInd"
        Me.lblShapeInd.Size = New System.Drawing.Size(13, 13)
        Me.lblShapeInd.TabIndex = 332
        Me.lblShapeInd.Text = "0"
        Me.lblShapeInd.Visible = False
        '
        'lblOutInd
        '
        Me.lblOutInd.AutoSize = True
        Me.lblOutInd.Location = New System.Drawing.Point(8, 446)
        Me.lblOutInd.Name = "lblOutInd"
        Me.lblOutInd.Size = New System.Drawing.Size(13, 13)
        Me.lblOutInd.TabIndex = 331
        Me.lblOutInd.Text = "0"
        Me.lblOutInd.Visible = False
        '
        'lblShOut
        '
        Me.lblShOut.AutoSize = True
        Me.lblShOut.Location = New System.Drawing.Point(1, 441)
        Me.lblShOut.Name = "lblShOut"
        Me.lblShOut.Size = New System.Drawing.Size(13, 13)
        Me.lblShOut.TabIndex = 330
        Me.lblShOut.Text = "0"
        Me.lblShOut.Visible = False
        '
        'ObjectLabel
        '
        Me.ObjectLabel.AutoSize = True
        Me.ObjectLabel.Location = New System.Drawing.Point(10, 455)
        Me.ObjectLabel.Name = "lblOb"
        Me.ObjectLabel.Size = New System.Drawing.Size(13, 13)
        Me.ObjectLabel.TabIndex = 329
        Me.ObjectLabel.Text = "0"
        Me.ObjectLabel.Visible = False
        '
        'OffsetGreenLabel
        '
        Me.OffsetGreenLabel.AutoSize = True
        Me.OffsetGreenLabel.Location = New System.Drawing.Point(10, 26)
        Me.OffsetGreenLabel.Name = "lblOg"
        Me.OffsetGreenLabel.Size = New System.Drawing.Size(13, 13)
        Me.OffsetGreenLabel.TabIndex = 328
        Me.OffsetGreenLabel.Text = "0"
        Me.OffsetGreenLabel.Visible = False
        '
        'OffsetRedLabel
        '
        Me.OffsetRedLabel.AutoSize = True
        Me.OffsetRedLabel.Location = New System.Drawing.Point(8, 10)
        Me.OffsetRedLabel.Name = "lblOr"
        Me.OffsetRedLabel.Size = New System.Drawing.Size(13, 13)
        Me.OffsetRedLabel.TabIndex = 327
        Me.OffsetRedLabel.Text = "0"
        Me.OffsetRedLabel.Visible = False
        '
        'BlueLabel
        '
        Me.BlueLabel.AutoSize = True
        Me.BlueLabel.Location = New System.Drawing.Point(6, 465)
        Me.BlueLabel.Name = "lblB"
        Me.BlueLabel.Size = New System.Drawing.Size(13, 13)
        Me.BlueLabel.TabIndex = 326
        Me.BlueLabel.Text = "0"
        Me.BlueLabel.Visible = False
        '
        'GreenLabel
        '
        Me.GreenLabel.AutoSize = True
        Me.GreenLabel.Location = New System.Drawing.Point(4, 465)
        Me.GreenLabel.Name = "lblG"
        Me.GreenLabel.Size = New System.Drawing.Size(13, 13)
        Me.GreenLabel.TabIndex = 325
        Me.GreenLabel.Text = "0"
        Me.GreenLabel.Visible = False
        '
        'RedLabel
        '
        Me.RedLabel.AutoSize = True
        Me.RedLabel.Location = New System.Drawing.Point(8, 458)
        Me.RedLabel.Name = "lblR"
        Me.RedLabel.Size = New System.Drawing.Size(13, 13)
        Me.RedLabel.TabIndex = 324
        Me.RedLabel.Text = "0"
        Me.RedLabel.Visible = False
        '
        'lblSelIndex
        '
        Me.lblSelIndex.AutoSize = True
        Me.lblSelIndex.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelIndex.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblSelIndex.Location = New System.Drawing.Point(-487, 4)
        Me.lblSelIndex.Name = "lblSelIndex"
        Me.lblSelIndex.Size = New System.Drawing.Size(16, 18)
        Me.lblSelIndex.TabIndex = 323
        Me.lblSelIndex.Text = "0"
        Me.lblSelIndex.Visible = False
        '
        'lblDPI
        '
        Me.lblDPI.AutoSize = True
        Me.lblDPI.Location = New System.Drawing.Point(-4, 454)
        Me.lblDPI.Name = "lblDPI"
        Me.lblDPI.Size = New System.Drawing.Size(19, 13)
        Me.lblDPI.TabIndex = 322
        Me.lblDPI.Text = "124"
        Me.lblDPI.Visible = False
        '
        'PdfFileLabel
        '
        Me.PdfFileLabel.AutoSize = True
        Me.PdfFileLabel.Location = New System.Drawing.Point(-1, 463)
        Me.PdfFileLabel.Name = "lblPDFF"
        Me.PdfFileLabel.Size = New System.Drawing.Size(13, 13)
        Me.PdfFileLabel.TabIndex = 321
        Me.PdfFileLabel.Text = "0"
        Me.PdfFileLabel.Visible = False
        '
        'lblPDFO
        '
        Me.lblPDFO.AutoSize = True
        Me.lblPDFO.Location = New System.Drawing.Point(3, 468)
        Me.lblPDFO.Name = "lblPDFO"
        Me.lblPDFO.Size = New System.Drawing.Size(13, 13)
        Me.lblPDFO.TabIndex = 320
        Me.lblPDFO.Text = "0"
        Me.lblPDFO.Visible = False
        '
        'lblPDFHeader
        '
        Me.lblPDFHeader.AutoSize = True
        Me.lblPDFHeader.Location = New System.Drawing.Point(2, 465)
        Me.lblPDFHeader.Name = "lblPDFHeader"
        Me.lblPDFHeader.Size = New System.Drawing.Size(39, 13)
        Me.lblPDFHeader.TabIndex = 319
        Me.lblPDFHeader.Text = "Label1"
        Me.lblPDFHeader.Visible = False
        '
        'lblPDFFooter
        '
        Me.lblPDFFooter.AutoSize = True
        Me.lblPDFFooter.Location = New System.Drawing.Point(-1, 469)
        Me.lblPDFFooter.Name = "lblPDFFooter"
        Me.lblPDFFooter.Size = New System.Drawing.Size(39, 13)
        Me.lblPDFFooter.TabIndex = 318
        Me.lblPDFFooter.Text = "Label1"
        Me.lblPDFFooter.Visible = False
        '
        'picLayerG
        '
        Me.picLayerG.BackColor = System.Drawing.Color.Transparent
        Me.picLayerG.Location = New System.Drawing.Point(35, 450)
        Me.picLayerG.Name = "picLayerG"
        Me.picLayerG.Size = New System.Drawing.Size(561, 29)
        Me.picLayerG.TabIndex = 286
        Me.picLayerG.TabStop = False
        Me.picLayerG.Visible = False
        '
        'lblDrawGPS
        '
        Me.lblDrawGPS.AutoSize = True
        Me.lblDrawGPS.Location = New System.Drawing.Point(-1, 470)
        Me.lblDrawGPS.Name = "lblDrawGPS"
        Me.lblDrawGPS.Size = New System.Drawing.Size(13, 13)
        Me.lblDrawGPS.TabIndex = 317
        Me.lblDrawGPS.Text = "0"
        Me.lblDrawGPS.Visible = False
        '
        'lblRealSampl
        '
        Me.lblRealSampl.AutoSize = True
        Me.lblRealSampl.Location = New System.Drawing.Point(2, 468)
        Me.lblRealSampl.Name = "lblRealSampl"
        Me.lblRealSampl.Size = New System.Drawing.Size(39, 13)
        Me.lblRealSampl.TabIndex = 316
        Me.lblRealSampl.Text = "Label1"
        Me.lblRealSampl.Visible = False
        '
        'lblUserMarkers
        '
        Me.lblUserMarkers.AutoSize = True
        Me.lblUserMarkers.Location = New System.Drawing.Point(100, 10)
        Me.lblUserMarkers.Name = "lblUserMarkers"
        Me.lblUserMarkers.Size = New System.Drawing.Size(13, 13)
        Me.lblUserMarkers.TabIndex = 315
        Me.lblUserMarkers.Text = "0"
        Me.lblUserMarkers.Visible = False
        '
        'lblNewString
        '
        Me.lblNewString.AutoSize = True
        Me.lblNewString.Location = New System.Drawing.Point(-464, -600)
        Me.lblNewString.Name = "lblNewString"
        Me.lblNewString.Size = New System.Drawing.Size(39, 13)
        Me.lblNewString.TabIndex = 314
        Me.lblNewString.Text = "Label7"
        '
        'lblString
        '
        Me.lblString.AutoSize = True
        Me.lblString.Location = New System.Drawing.Point(2, -200)
        Me.lblString.Name = "lblString"
        Me.lblString.Size = New System.Drawing.Size(39, 13)
        Me.lblString.TabIndex = 310
        Me.lblString.Text = "Label8"
        '
        'lblMaxAltitValue
        '
        Me.lblMaxAltitValue.AutoSize = True
        Me.lblMaxAltitValue.Location = New System.Drawing.Point(-1, 465)
        Me.lblMaxAltitValue.Name = "lblMaxAltitValue"
        Me.lblMaxAltitValue.Size = New System.Drawing.Size(13, 13)
        Me.lblMaxAltitValue.TabIndex = 293
        Me.lblMaxAltitValue.Text = "0"
        Me.lblMaxAltitValue.Visible = False
        '
        'lblDrawing
        '
        Me.lblDrawing.AutoSize = True
        Me.lblDrawing.Location = New System.Drawing.Point(6, 366)
        Me.lblDrawing.Name = "lblDrawing"
        Me.lblDrawing.Size = New System.Drawing.Size(13, 13)
        Me.lblDrawing.TabIndex = 305
        Me.lblDrawing.Text = "0"
        Me.lblDrawing.Visible = False
        '
        'txtMd
        '
        Me.txtMd.Location = New System.Drawing.Point(48, -450)
        Me.txtMd.Name = "txtMd"
        Me.txtMd.Size = New System.Drawing.Size(100, 20)
        Me.txtMd.TabIndex = 301
        '
        'txtStringD
        '
        Me.txtStringD.Location = New System.Drawing.Point(-200, 32)
        Me.txtStringD.Multiline = True
        Me.txtStringD.Name = "txtStringD"
        Me.txtStringD.Size = New System.Drawing.Size(196, 20)
        Me.txtStringD.TabIndex = 293
        '
        'txtText
        '
        Me.txtText.Location = New System.Drawing.Point(28, 455)
        Me.txtText.Multiline = True
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(45, 29)
        Me.txtText.TabIndex = 12
        Me.txtText.Visible = False
        '
        'lblUseAtltit
        '
        Me.lblUseAtltit.AutoSize = True
        Me.lblUseAtltit.Location = New System.Drawing.Point(10, 342)
        Me.lblUseAtltit.Name = "lblUseAtltit"
        Me.lblUseAtltit.Size = New System.Drawing.Size(13, 13)
        Me.lblUseAtltit.TabIndex = 292
        Me.lblUseAtltit.Text = "0"
        Me.lblUseAtltit.Visible = False
        '
        'lblGCrop
        '
        Me.lblGCrop.AutoSize = True
        Me.lblGCrop.Location = New System.Drawing.Point(18, 471)
        Me.lblGCrop.Name = "lblGCrop"
        Me.lblGCrop.Size = New System.Drawing.Size(13, 13)
        Me.lblGCrop.TabIndex = 291
        Me.lblGCrop.Text = "0"
        Me.lblGCrop.Visible = False
        '
        'lblSurf
        '
        Me.lblSurf.AutoSize = True
        Me.lblSurf.Location = New System.Drawing.Point(7, 489)
        Me.lblSurf.Name = "lblSurf"
        Me.lblSurf.Size = New System.Drawing.Size(13, 13)
        Me.lblSurf.TabIndex = 289
        Me.lblSurf.Text = "0"
        Me.lblSurf.Visible = False
        '
        'lblShowGain
        '
        Me.lblShowGain.AutoSize = True
        Me.lblShowGain.Location = New System.Drawing.Point(28, 476)
        Me.lblShowGain.Name = "lblShowGain"
        Me.lblShowGain.Size = New System.Drawing.Size(13, 13)
        Me.lblShowGain.TabIndex = 288
        Me.lblShowGain.Text = "0"
        Me.lblShowGain.Visible = False
        '
        'lblAmountSteps_Time
        '
        Me.lblAmountSteps_Time.AutoSize = True
        Me.lblAmountSteps_Time.Location = New System.Drawing.Point(180, 486)
        Me.lblAmountSteps_Time.Name = "lblAmountSteps_Time"
        Me.lblAmountSteps_Time.Size = New System.Drawing.Size(39, 13)
        Me.lblAmountSteps_Time.TabIndex = 287
        Me.lblAmountSteps_Time.Text = "Label2"
        Me.lblAmountSteps_Time.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(15, 69)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(10, 301)
        Me.PictureBox1.TabIndex = 285
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'lblLayerFile
        '
        Me.lblLayerFile.AutoSize = True
        Me.lblLayerFile.Location = New System.Drawing.Point(295, 10)
        Me.lblLayerFile.Name = "lblLayerFile"
        Me.lblLayerFile.Size = New System.Drawing.Size(0, 13)
        Me.lblLayerFile.TabIndex = 284
        Me.lblLayerFile.Visible = False
        '
        'Llayers
        '
        Me.Llayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Llayers.BackColor = System.Drawing.Color.Transparent
        Me.Llayers.Location = New System.Drawing.Point(42, 106)
        Me.Llayers.Name = "Llayers"
        Me.Llayers.Size = New System.Drawing.Size(40, 328)
        Me.Llayers.TabIndex = 283
        Me.Llayers.TabStop = False
        Me.Llayers.Visible = False
        '
        'picLayers
        '
        Me.picLayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picLayers.BackColor = System.Drawing.Color.White
        Me.picLayers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLayers.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.picLayers.Location = New System.Drawing.Point(75, 106)
        Me.picLayers.Margin = New System.Windows.Forms.Padding(0)
        Me.picLayers.Name = "picLayers"
        Me.picLayers.Size = New System.Drawing.Size(473, 374)
        Me.picLayers.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picLayers.TabIndex = 281
        Me.picLayers.TabStop = False
        Me.picLayers.Visible = False
        '
        'SourcePicture
        '
        Me.SourcePicture.Location = New System.Drawing.Point(25, 469)
        Me.SourcePicture.Name = "picS"
        Me.SourcePicture.Size = New System.Drawing.Size(100, 50)
        Me.SourcePicture.TabIndex = 280
        Me.SourcePicture.TabStop = False
        Me.SourcePicture.Visible = False
        '
        'LayerLabel
        '
        Me.LayerLabel.AutoSize = True
        Me.LayerLabel.Location = New System.Drawing.Point(28, 26)
        Me.LayerLabel.Name = "lblLay"
        Me.LayerLabel.Size = New System.Drawing.Size(13, 13)
        Me.LayerLabel.TabIndex = 279
        Me.LayerLabel.Text = "0"
        Me.LayerLabel.Visible = False
        '
        'picWattefall
        '
        Me.picWattefall.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picWattefall.BackColor = System.Drawing.Color.White
        Me.picWattefall.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picWattefall.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.picWattefall.Location = New System.Drawing.Point(75, 85)
        Me.picWattefall.Margin = New System.Windows.Forms.Padding(0)
        Me.picWattefall.Name = "picWattefall"
        Me.picWattefall.Size = New System.Drawing.Size(507, 302)
        Me.picWattefall.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picWattefall.TabIndex = 146
        Me.picWattefall.TabStop = False
        '
        'picBscan_Zoom
        '
        Me.picBscan_Zoom.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picBscan_Zoom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picBscan_Zoom.Image = CType(resources.GetObject("picBscan_Zoom.Image"), System.Drawing.Image)
        Me.picBscan_Zoom.Location = New System.Drawing.Point(66, 73)
        Me.picBscan_Zoom.Name = "picBscan_Zoom"
        Me.picBscan_Zoom.Size = New System.Drawing.Size(467, 290)
        Me.picBscan_Zoom.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBscan_Zoom.TabIndex = 145
        Me.picBscan_Zoom.TabStop = False
        Me.picBscan_Zoom.Visible = False
        '
        'lblRev
        '
        Me.lblRev.AutoSize = True
        Me.lblRev.Location = New System.Drawing.Point(9, 483)
        Me.lblRev.Name = "lblRev"
        Me.lblRev.Size = New System.Drawing.Size(13, 13)
        Me.lblRev.TabIndex = 276
        Me.lblRev.Text = "0"
        Me.lblRev.Visible = False
        '
        'lblShowGrid
        '
        Me.lblShowGrid.AutoSize = True
        Me.lblShowGrid.Location = New System.Drawing.Point(4, 482)
        Me.lblShowGrid.Name = "lblShowGrid"
        Me.lblShowGrid.Size = New System.Drawing.Size(13, 13)
        Me.lblShowGrid.TabIndex = 275
        Me.lblShowGrid.Text = "0"
        Me.lblShowGrid.Visible = False
        '
        'lblRange_end
        '
        Me.lblRange_end.AutoSize = True
        Me.lblRange_end.Location = New System.Drawing.Point(45, 483)
        Me.lblRange_end.Name = "lblRange_end"
        Me.lblRange_end.Size = New System.Drawing.Size(13, 13)
        Me.lblRange_end.TabIndex = 274
        Me.lblRange_end.Text = "0"
        Me.lblRange_end.Visible = False
        '
        'lblRange_start
        '
        Me.lblRange_start.AutoSize = True
        Me.lblRange_start.Location = New System.Drawing.Point(5, 465)
        Me.lblRange_start.Name = "lblRange_start"
        Me.lblRange_start.Size = New System.Drawing.Size(13, 13)
        Me.lblRange_start.TabIndex = 273
        Me.lblRange_start.Text = "0"
        Me.lblRange_start.Visible = False
        '
        'lblEnd
        '
        Me.lblEnd.AutoSize = True
        Me.lblEnd.Location = New System.Drawing.Point(6, 5)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(13, 13)
        Me.lblEnd.TabIndex = 271
        Me.lblEnd.Text = "0"
        Me.lblEnd.Visible = False
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(16, 452)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(13, 13)
        Me.lblStart.TabIndex = 270
        Me.lblStart.Text = "0"
        Me.lblStart.Visible = False
        '
        'lblMinVal
        '
        Me.lblMinVal.AutoSize = True
        Me.lblMinVal.Location = New System.Drawing.Point(17, 476)
        Me.lblMinVal.Name = "lblMinVal"
        Me.lblMinVal.Size = New System.Drawing.Size(13, 13)
        Me.lblMinVal.TabIndex = 269
        Me.lblMinVal.Text = "0"
        Me.lblMinVal.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblMinVal.Visible = False
        '
        'lblSt
        '
        Me.lblSt.AutoSize = True
        Me.lblSt.Location = New System.Drawing.Point(20, 477)
        Me.lblSt.Name = "lblSt"
        Me.lblSt.Size = New System.Drawing.Size(13, 13)
        Me.lblSt.TabIndex = 268
        Me.lblSt.Text = "0"
        Me.lblSt.Visible = False
        '
        'lblDrawGPS_Markers
        '
        Me.lblDrawGPS_Markers.AutoSize = True
        Me.lblDrawGPS_Markers.Location = New System.Drawing.Point(23, 463)
        Me.lblDrawGPS_Markers.Name = "lblDrawGPS_Markers"
        Me.lblDrawGPS_Markers.Size = New System.Drawing.Size(13, 13)
        Me.lblDrawGPS_Markers.TabIndex = 243
        Me.lblDrawGPS_Markers.Text = "0"
        Me.lblDrawGPS_Markers.Visible = False
        '
        'lblPathName
        '
        Me.lblPathName.AutoSize = True
        Me.lblPathName.Location = New System.Drawing.Point(26, 489)
        Me.lblPathName.Name = "lblPathName"
        Me.lblPathName.Size = New System.Drawing.Size(39, 13)
        Me.lblPathName.TabIndex = 267
        Me.lblPathName.Text = "Label2"
        Me.lblPathName.Visible = False
        '
        'lblEndLon
        '
        Me.lblEndLon.AutoSize = True
        Me.lblEndLon.Location = New System.Drawing.Point(39, 474)
        Me.lblEndLon.Name = "lblEndLon"
        Me.lblEndLon.Size = New System.Drawing.Size(13, 13)
        Me.lblEndLon.TabIndex = 265
        Me.lblEndLon.Text = "0"
        Me.lblEndLon.Visible = False
        '
        'lblEndLat
        '
        Me.lblEndLat.AutoSize = True
        Me.lblEndLat.Location = New System.Drawing.Point(1, 490)
        Me.lblEndLat.Name = "lblEndLat"
        Me.lblEndLat.Size = New System.Drawing.Size(13, 13)
        Me.lblEndLat.TabIndex = 264
        Me.lblEndLat.Text = "0"
        Me.lblEndLat.Visible = False
        '
        'lblStLon
        '
        Me.lblStLon.AutoSize = True
        Me.lblStLon.Location = New System.Drawing.Point(26, 499)
        Me.lblStLon.Name = "lblStLon"
        Me.lblStLon.Size = New System.Drawing.Size(13, 13)
        Me.lblStLon.TabIndex = 263
        Me.lblStLon.Text = "0"
        Me.lblStLon.Visible = False
        '
        'lblStLat
        '
        Me.lblStLat.AutoSize = True
        Me.lblStLat.Location = New System.Drawing.Point(16, 517)
        Me.lblStLat.Name = "lblStLat"
        Me.lblStLat.Size = New System.Drawing.Size(13, 13)
        Me.lblStLat.TabIndex = 262
        Me.lblStLat.Text = "0"
        Me.lblStLat.Visible = False
        '
        'lblFirstM
        '
        Me.lblFirstM.AutoSize = True
        Me.lblFirstM.Location = New System.Drawing.Point(422, 477)
        Me.lblFirstM.Name = "lblFirstM"
        Me.lblFirstM.Size = New System.Drawing.Size(13, 13)
        Me.lblFirstM.TabIndex = 261
        Me.lblFirstM.Text = "0"
        Me.lblFirstM.Visible = False
        '
        'lblLastM
        '
        Me.lblLastM.AutoSize = True
        Me.lblLastM.Location = New System.Drawing.Point(532, 471)
        Me.lblLastM.Name = "lblLastM"
        Me.lblLastM.Size = New System.Drawing.Size(13, 13)
        Me.lblLastM.TabIndex = 260
        Me.lblLastM.Text = "0"
        Me.lblLastM.Visible = False
        '
        'lstMarkers
        '
        Me.lstMarkers.FormattingEnabled = True
        Me.lstMarkers.Location = New System.Drawing.Point(22, 442)
        Me.lstMarkers.Name = "lstMarkers"
        Me.lstMarkers.Size = New System.Drawing.Size(10, 17)
        Me.lstMarkers.TabIndex = 259
        Me.lstMarkers.Visible = False
        '
        'lblUgps
        '
        Me.lblUgps.AutoSize = True
        Me.lblUgps.Location = New System.Drawing.Point(53, 479)
        Me.lblUgps.Name = "lblUgps"
        Me.lblUgps.Size = New System.Drawing.Size(39, 13)
        Me.lblUgps.TabIndex = 257
        Me.lblUgps.Text = "Label2"
        Me.lblUgps.Visible = False
        '
        'lblMetrMark
        '
        Me.lblMetrMark.AutoSize = True
        Me.lblMetrMark.Location = New System.Drawing.Point(35, 473)
        Me.lblMetrMark.Name = "lblMetrMark"
        Me.lblMetrMark.Size = New System.Drawing.Size(13, 13)
        Me.lblMetrMark.TabIndex = 255
        Me.lblMetrMark.Text = "0"
        Me.lblMetrMark.Visible = False
        '
        'lblGPSAm
        '
        Me.lblGPSAm.AutoSize = True
        Me.lblGPSAm.Location = New System.Drawing.Point(25, 461)
        Me.lblGPSAm.Name = "lblGPSAm"
        Me.lblGPSAm.Size = New System.Drawing.Size(13, 13)
        Me.lblGPSAm.TabIndex = 254
        Me.lblGPSAm.Text = "0"
        Me.lblGPSAm.Visible = False
        '
        'SampleIntervalLabel
        '
        Me.SampleIntervalLabel.AutoSize = True
        Me.SampleIntervalLabel.Location = New System.Drawing.Point(10, 473)
        Me.SampleIntervalLabel.Name = "lblMMM"
        Me.SampleIntervalLabel.Size = New System.Drawing.Size(19, 13)
        Me.SampleIntervalLabel.TabIndex = 253
        Me.SampleIntervalLabel.Text = "100"
        Me.SampleIntervalLabel.Visible = False
        '
        'HypLabel
        '
        Me.HypLabel.AutoSize = True
        Me.HypLabel.Location = New System.Drawing.Point(16, 482)
        Me.HypLabel.Name = "lblHyp"
        Me.HypLabel.Size = New System.Drawing.Size(13, 13)
        Me.HypLabel.TabIndex = 251
        Me.HypLabel.Text = "0"
        Me.HypLabel.Visible = False
        '
        'lblUn_dp
        '
        Me.lblUn_dp.AutoSize = True
        Me.lblUn_dp.Location = New System.Drawing.Point(-1, 483)
        Me.lblUn_dp.Name = "lblUn_dp"
        Me.lblUn_dp.Size = New System.Drawing.Size(13, 13)
        Me.lblUn_dp.TabIndex = 250
        Me.lblUn_dp.Text = "0"
        Me.lblUn_dp.Visible = False
        '
        'lblSma
        '
        Me.lblSma.AutoSize = True
        Me.lblSma.Location = New System.Drawing.Point(246, 7)
        Me.lblSma.Name = "lblSma"
        Me.lblSma.Size = New System.Drawing.Size(13, 13)
        Me.lblSma.TabIndex = 249
        Me.lblSma.Text = "0"
        Me.lblSma.Visible = False
        '
        'lblShowFed
        '
        Me.lblShowFed.AutoSize = True
        Me.lblShowFed.Location = New System.Drawing.Point(23, 478)
        Me.lblShowFed.Name = "lblShowFed"
        Me.lblShowFed.Size = New System.Drawing.Size(13, 13)
        Me.lblShowFed.TabIndex = 248
        Me.lblShowFed.Text = "10"
        Me.lblShowFed.Visible = False
        '
        'lblUpD
        '
        Me.lblUpD.AutoSize = True
        Me.lblUpD.Location = New System.Drawing.Point(18, 483)
        Me.lblUpD.Name = "lblUpD"
        Me.lblUpD.Size = New System.Drawing.Size(13, 13)
        Me.lblUpD.TabIndex = 247
        Me.lblUpD.Text = "0"
        Me.lblUpD.Visible = False
        '
        'lbluseBlue_MGP
        '
        Me.lbluseBlue_MGP.AutoSize = True
        Me.lbluseBlue_MGP.Location = New System.Drawing.Point(38, 485)
        Me.lbluseBlue_MGP.Name = "lbluseBlue_MGP"
        Me.lbluseBlue_MGP.Size = New System.Drawing.Size(13, 13)
        Me.lbluseBlue_MGP.TabIndex = 246
        Me.lbluseBlue_MGP.Text = "0"
        Me.lbluseBlue_MGP.Visible = False
        '
        'lbluseGreen_MGP
        '
        Me.lbluseGreen_MGP.AutoSize = True
        Me.lbluseGreen_MGP.Location = New System.Drawing.Point(32, 484)
        Me.lbluseGreen_MGP.Name = "lbluseGreen_MGP"
        Me.lbluseGreen_MGP.Size = New System.Drawing.Size(13, 13)
        Me.lbluseGreen_MGP.TabIndex = 245
        Me.lbluseGreen_MGP.Text = "0"
        Me.lbluseGreen_MGP.Visible = False
        '
        'lbluseRed_MGP
        '
        Me.lbluseRed_MGP.AutoSize = True
        Me.lbluseRed_MGP.Location = New System.Drawing.Point(32, 478)
        Me.lbluseRed_MGP.Name = "lbluseRed_MGP"
        Me.lbluseRed_MGP.Size = New System.Drawing.Size(13, 13)
        Me.lbluseRed_MGP.TabIndex = 244
        Me.lbluseRed_MGP.Text = "0"
        Me.lbluseRed_MGP.Visible = False
        '
        'lblAmWig
        '
        Me.lblAmWig.AutoSize = True
        Me.lblAmWig.Location = New System.Drawing.Point(20, 963)
        Me.lblAmWig.Name = "lblAmWig"
        Me.lblAmWig.Size = New System.Drawing.Size(25, 13)
        Me.lblAmWig.TabIndex = 242
        Me.lblAmWig.Text = "100"
        Me.lblAmWig.Visible = False
        '
        'lblNgr
        '
        Me.lblNgr.AutoSize = True
        Me.lblNgr.Location = New System.Drawing.Point(23, 477)
        Me.lblNgr.Name = "lblNgr"
        Me.lblNgr.Size = New System.Drawing.Size(13, 13)
        Me.lblNgr.TabIndex = 235
        Me.lblNgr.Text = "0"
        Me.lblNgr.Visible = False
        '
        'lblDMo
        '
        Me.lblDMo.AutoSize = True
        Me.lblDMo.Location = New System.Drawing.Point(43, 484)
        Me.lblDMo.Name = "lblDMo"
        Me.lblDMo.Size = New System.Drawing.Size(13, 13)
        Me.lblDMo.TabIndex = 234
        Me.lblDMo.Text = "10"
        Me.lblDMo.Visible = False
        '
        'lblMarkV
        '
        Me.lblMarkV.AutoSize = True
        Me.lblMarkV.Location = New System.Drawing.Point(36, 484)
        Me.lblMarkV.Name = "lblMarkV"
        Me.lblMarkV.Size = New System.Drawing.Size(19, 13)
        Me.lblMarkV.TabIndex = 233
        Me.lblMarkV.Text = "100"
        Me.lblMarkV.Visible = False
        '
        'lblGPSN
        '
        Me.lblGPSN.AutoSize = True
        Me.lblGPSN.Location = New System.Drawing.Point(25, 486)
        Me.lblGPSN.Name = "lblGPSN"
        Me.lblGPSN.Size = New System.Drawing.Size(0, 13)
        Me.lblGPSN.TabIndex = 231
        Me.lblGPSN.Visible = False
        '
        'lblPathE
        '
        Me.lblPathE.AutoSize = True
        Me.lblPathE.Location = New System.Drawing.Point(422, 463)
        Me.lblPathE.Name = "lblPathE"
        Me.lblPathE.Size = New System.Drawing.Size(13, 13)
        Me.lblPathE.TabIndex = 230
        Me.lblPathE.Text = "20.0"
        Me.lblPathE.Visible = False
        '
        'lblPathN
        '
        Me.lblPathN.AutoSize = True
        Me.lblPathN.Location = New System.Drawing.Point(379, 473)
        Me.lblPathN.Name = "lblPathN"
        Me.lblPathN.Size = New System.Drawing.Size(13, 13)
        Me.lblPathN.TabIndex = 229
        Me.lblPathN.Text = "20.0"
        Me.lblPathN.Visible = False
        '
        'lblPathLon
        '
        Me.lblPathLon.AutoSize = True
        Me.lblPathLon.Location = New System.Drawing.Point(285, 470)
        Me.lblPathLon.Name = "lblPathLon"
        Me.lblPathLon.Size = New System.Drawing.Size(39, 13)
        Me.lblPathLon.TabIndex = 228
        Me.lblPathLon.Text = "Label2"
        Me.lblPathLon.Visible = False
        '
        'lblPathLat
        '
        Me.lblPathLat.AutoSize = True
        Me.lblPathLat.Location = New System.Drawing.Point(55, 473)
        Me.lblPathLat.Name = "lblPathLat"
        Me.lblPathLat.Size = New System.Drawing.Size(39, 13)
        Me.lblPathLat.TabIndex = 227
        Me.lblPathLat.Text = "Label2"
        Me.lblPathLat.Visible = False
        '
        'lblTrN
        '
        Me.lblTrN.AutoSize = True
        Me.lblTrN.Location = New System.Drawing.Point(63, 465)
        Me.lblTrN.Name = "lblTrN"
        Me.lblTrN.Size = New System.Drawing.Size(13, 13)
        Me.lblTrN.TabIndex = 226
        Me.lblTrN.Text = "0"
        Me.lblTrN.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(42, 488)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 225
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'lblScansBscan
        '
        Me.lblScansBscan.AutoSize = True
        Me.lblScansBscan.Location = New System.Drawing.Point(24, 475)
        Me.lblScansBscan.Name = "lblScansBscan"
        Me.lblScansBscan.Size = New System.Drawing.Size(25, 13)
        Me.lblScansBscan.TabIndex = 222
        Me.lblScansBscan.Text = "100"
        Me.lblScansBscan.Visible = False
        '
        'lblSystemU
        '
        Me.lblSystemU.AutoSize = True
        Me.lblSystemU.Location = New System.Drawing.Point(550, 472)
        Me.lblSystemU.Name = "lblSystemU"
        Me.lblSystemU.Size = New System.Drawing.Size(13, 13)
        Me.lblSystemU.TabIndex = 221
        Me.lblSystemU.Text = "0"
        Me.lblSystemU.Visible = False
        '
        'lblUSEGPS
        '
        Me.lblUSEGPS.AutoSize = True
        Me.lblUSEGPS.Location = New System.Drawing.Point(-4, 407)
        Me.lblUSEGPS.Name = "lblUSEGPS"
        Me.lblUSEGPS.Size = New System.Drawing.Size(13, 13)
        Me.lblUSEGPS.TabIndex = 220
        Me.lblUSEGPS.Text = "0"
        Me.lblUSEGPS.Visible = False
        '
        'lblGEnd
        '
        Me.lblGEnd.AutoSize = True
        Me.lblGEnd.ForeColor = System.Drawing.Color.Coral
        Me.lblGEnd.Location = New System.Drawing.Point(264, 460)
        Me.lblGEnd.Name = "lblGEnd"
        Me.lblGEnd.Size = New System.Drawing.Size(39, 13)
        Me.lblGEnd.TabIndex = 219
        Me.lblGEnd.Text = "Label3"
        Me.lblGEnd.Visible = False
        '
        'lblGStart
        '
        Me.lblGStart.AutoSize = True
        Me.lblGStart.Location = New System.Drawing.Point(125, 465)
        Me.lblGStart.Name = "lblGStart"
        Me.lblGStart.Size = New System.Drawing.Size(39, 13)
        Me.lblGStart.TabIndex = 218
        Me.lblGStart.Text = "Label3"
        Me.lblGStart.Visible = False
        '
        'FftProgressBar
        '
        Me.FftProgressBar.Location = New System.Drawing.Point(64, 480)
        Me.FftProgressBar.Name = "prFFT"
        Me.FftProgressBar.Size = New System.Drawing.Size(565, 10)
        Me.FftProgressBar.TabIndex = 217
        Me.FftProgressBar.Visible = False
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(490, 468)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(13, 13)
        Me.lblWidth.TabIndex = 216
        Me.lblWidth.Text = "10"
        Me.lblWidth.Visible = False
        '
        'lblLayerB_color
        '
        Me.lblLayerB_color.AutoSize = True
        Me.lblLayerB_color.Location = New System.Drawing.Point(366, 472)
        Me.lblLayerB_color.Name = "lblLayerB_color"
        Me.lblLayerB_color.Size = New System.Drawing.Size(13, 13)
        Me.lblLayerB_color.TabIndex = 215
        Me.lblLayerB_color.Text = "0"
        Me.lblLayerB_color.Visible = False
        '
        'lblLayerG_color
        '
        Me.lblLayerG_color.AutoSize = True
        Me.lblLayerG_color.Location = New System.Drawing.Point(305, 469)
        Me.lblLayerG_color.Name = "lblLayerG_color"
        Me.lblLayerG_color.Size = New System.Drawing.Size(13, 13)
        Me.lblLayerG_color.TabIndex = 214
        Me.lblLayerG_color.Text = "0"
        Me.lblLayerG_color.Visible = False
        '
        'lblAmpVal
        '
        Me.lblAmpVal.AutoSize = True
        Me.lblAmpVal.Location = New System.Drawing.Point(182, 494)
        Me.lblAmpVal.Name = "lblAmpVal"
        Me.lblAmpVal.Size = New System.Drawing.Size(13, 13)
        Me.lblAmpVal.TabIndex = 212
        Me.lblAmpVal.Text = "0"
        Me.lblAmpVal.Visible = False
        '
        'lblLayerLastTrace
        '
        Me.lblLayerLastTrace.AutoSize = True
        Me.lblLayerLastTrace.Location = New System.Drawing.Point(45, 491)
        Me.lblLayerLastTrace.Name = "lblLayerLastTrace"
        Me.lblLayerLastTrace.Size = New System.Drawing.Size(13, 13)
        Me.lblLayerLastTrace.TabIndex = 211
        Me.lblLayerLastTrace.Text = "0"
        Me.lblLayerLastTrace.Visible = False
        '
        'lblSelectedSamp
        '
        Me.lblSelectedSamp.AutoSize = True
        Me.lblSelectedSamp.Location = New System.Drawing.Point(206, 488)
        Me.lblSelectedSamp.Name = "lblSelectedSamp"
        Me.lblSelectedSamp.Size = New System.Drawing.Size(13, 13)
        Me.lblSelectedSamp.TabIndex = 210
        Me.lblSelectedSamp.Text = "0"
        Me.lblSelectedSamp.Visible = False
        '
        'lblTracesComp
        '
        Me.lblTracesComp.AutoSize = True
        Me.lblTracesComp.Location = New System.Drawing.Point(98, 489)
        Me.lblTracesComp.Name = "lblTracesComp"
        Me.lblTracesComp.Size = New System.Drawing.Size(13, 13)
        Me.lblTracesComp.TabIndex = 209
        Me.lblTracesComp.Text = "0"
        Me.lblTracesComp.Visible = False
        '
        'lblProz
        '
        Me.lblProz.AutoSize = True
        Me.lblProz.Location = New System.Drawing.Point(348, 488)
        Me.lblProz.Name = "lblProz"
        Me.lblProz.Size = New System.Drawing.Size(13, 13)
        Me.lblProz.TabIndex = 208
        Me.lblProz.Text = "0"
        Me.lblProz.Visible = False
        '
        'lblSBrD
        '
        Me.lblSBrD.AutoSize = True
        Me.lblSBrD.Location = New System.Drawing.Point(103, 492)
        Me.lblSBrD.Name = "lblSBrD"
        Me.lblSBrD.Size = New System.Drawing.Size(13, 13)
        Me.lblSBrD.TabIndex = 207
        Me.lblSBrD.Text = "0"
        Me.lblSBrD.Visible = False
        '
        'lblInterp
        '
        Me.lblInterp.AutoSize = True
        Me.lblInterp.Location = New System.Drawing.Point(371, 492)
        Me.lblInterp.Name = "lblInterp"
        Me.lblInterp.Size = New System.Drawing.Size(13, 13)
        Me.lblInterp.TabIndex = 206
        Me.lblInterp.Text = "0"
        Me.lblInterp.Visible = False
        '
        'lblCleanLayer
        '
        Me.lblCleanLayer.AutoSize = True
        Me.lblCleanLayer.Location = New System.Drawing.Point(335, 492)
        Me.lblCleanLayer.Name = "lblCleanLayer"
        Me.lblCleanLayer.Size = New System.Drawing.Size(13, 13)
        Me.lblCleanLayer.TabIndex = 205
        Me.lblCleanLayer.Text = "0"
        Me.lblCleanLayer.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblCleanLayer.Visible = False
        '
        'lblStartEditLayer
        '
        Me.lblStartEditLayer.AutoSize = True
        Me.lblStartEditLayer.Location = New System.Drawing.Point(79, 487)
        Me.lblStartEditLayer.Name = "lblStartEditLayer"
        Me.lblStartEditLayer.Size = New System.Drawing.Size(13, 13)
        Me.lblStartEditLayer.TabIndex = 203
        Me.lblStartEditLayer.Text = "0"
        Me.lblStartEditLayer.Visible = False
        '
        'chLayers
        '
        Me.chLayers.AutoSize = True
        Me.chLayers.Location = New System.Drawing.Point(6, 482)
        Me.chLayers.Name = "chLayers"
        Me.chLayers.Size = New System.Drawing.Size(15, 14)
        Me.chLayers.TabIndex = 201
        Me.chLayers.UseVisualStyleBackColor = True
        Me.chLayers.Visible = False
        '
        'lblTr_do
        '
        Me.lblTr_do.AutoSize = True
        Me.lblTr_do.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblTr_do.Location = New System.Drawing.Point(307, 493)
        Me.lblTr_do.Name = "lblTr_do"
        Me.lblTr_do.Size = New System.Drawing.Size(13, 13)
        Me.lblTr_do.TabIndex = 200
        Me.lblTr_do.Text = "0"
        Me.lblTr_do.Visible = False
        '
        'lblS_do
        '
        Me.lblS_do.AutoSize = True
        Me.lblS_do.ForeColor = System.Drawing.Color.Red
        Me.lblS_do.Location = New System.Drawing.Point(307, 480)
        Me.lblS_do.Name = "lblS_do"
        Me.lblS_do.Size = New System.Drawing.Size(13, 13)
        Me.lblS_do.TabIndex = 199
        Me.lblS_do.Text = "0"
        Me.lblS_do.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblS_do.Visible = False
        '
        'lblLTrNr
        '
        Me.lblLTrNr.AutoSize = True
        Me.lblLTrNr.Location = New System.Drawing.Point(288, 485)
        Me.lblLTrNr.Name = "lblLTrNr"
        Me.lblLTrNr.Size = New System.Drawing.Size(13, 13)
        Me.lblLTrNr.TabIndex = 198
        Me.lblLTrNr.Text = "0"
        Me.lblLTrNr.Visible = False
        '
        'lblLSamN
        '
        Me.lblLSamN.AutoSize = True
        Me.lblLSamN.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLSamN.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblLSamN.Location = New System.Drawing.Point(131, 458)
        Me.lblLSamN.Name = "lblLSamN"
        Me.lblLSamN.Size = New System.Drawing.Size(14, 16)
        Me.lblLSamN.TabIndex = 197
        Me.lblLSamN.Text = "0"
        Me.lblLSamN.Visible = False
        '
        'lblDoLayers
        '
        Me.lblDoLayers.AutoSize = True
        Me.lblDoLayers.Location = New System.Drawing.Point(237, 493)
        Me.lblDoLayers.Name = "lblDoLayers"
        Me.lblDoLayers.Size = New System.Drawing.Size(13, 13)
        Me.lblDoLayers.TabIndex = 196
        Me.lblDoLayers.Text = "0"
        Me.lblDoLayers.Visible = False
        '
        'lblLPointCounter
        '
        Me.lblLPointCounter.AutoSize = True
        Me.lblLPointCounter.Location = New System.Drawing.Point(155, 493)
        Me.lblLPointCounter.Name = "lblLPointCounter"
        Me.lblLPointCounter.Size = New System.Drawing.Size(13, 13)
        Me.lblLPointCounter.TabIndex = 195
        Me.lblLPointCounter.Text = "0"
        Me.lblLPointCounter.Visible = False
        '
        'lblLayersPoints
        '
        Me.lblLayersPoints.AutoSize = True
        Me.lblLayersPoints.Location = New System.Drawing.Point(-44, 485)
        Me.lblLayersPoints.Name = "lblLayersPoints"
        Me.lblLayersPoints.Size = New System.Drawing.Size(13, 13)
        Me.lblLayersPoints.TabIndex = 194
        Me.lblLayersPoints.Text = "0"
        Me.lblLayersPoints.Visible = False
        '
        'lblLayerMethod
        '
        Me.lblLayerMethod.AutoSize = True
        Me.lblLayerMethod.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLayerMethod.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblLayerMethod.Location = New System.Drawing.Point(13, 462)
        Me.lblLayerMethod.Name = "lblLayerMethod"
        Me.lblLayerMethod.Size = New System.Drawing.Size(14, 13)
        Me.lblLayerMethod.TabIndex = 193
        Me.lblLayerMethod.Text = "0"
        Me.lblLayerMethod.Visible = False
        '
        'XdLabel
        '
        Me.XdLabel.AutoSize = True
        Me.XdLabel.Location = New System.Drawing.Point(5, 452)
        Me.XdLabel.Name = "lblxd"
        Me.XdLabel.Size = New System.Drawing.Size(13, 13)
        Me.XdLabel.TabIndex = 189
        Me.XdLabel.Text = "w"
        Me.XdLabel.Visible = False
        '
        'UrLabel
        '
        Me.UrLabel.AutoSize = True
        Me.UrLabel.ForeColor = System.Drawing.Color.DarkRed
        Me.UrLabel.Location = New System.Drawing.Point(47, 84)
        Me.UrLabel.Name = "lblUR"
        Me.UrLabel.Size = New System.Drawing.Size(13, 13)
        Me.UrLabel.TabIndex = 35
        Me.UrLabel.Text = "0"
        Me.UrLabel.Visible = False
        '
        'PalettePicture
        '
        Me.PalettePicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PalettePicture.Location = New System.Drawing.Point(100, 454)
        Me.PalettePicture.Name = "picPal2"
        Me.PalettePicture.Size = New System.Drawing.Size(410, 20)
        Me.PalettePicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PalettePicture.TabIndex = 185
        Me.PalettePicture.TabStop = False
        '
        'lblScansBscanGSkip
        '
        Me.lblScansBscanGSkip.AutoSize = True
        Me.lblScansBscanGSkip.Location = New System.Drawing.Point(29, 479)
        Me.lblScansBscanGSkip.Name = "lblScansBscanGSkip"
        Me.lblScansBscanGSkip.Size = New System.Drawing.Size(25, 13)
        Me.lblScansBscanGSkip.TabIndex = 184
        Me.lblScansBscanGSkip.Text = "100"
        Me.lblScansBscanGSkip.Visible = False
        '
        'lstScansB
        '
        Me.lstScansB.FormattingEnabled = True
        Me.lstScansB.Location = New System.Drawing.Point(7, 15)
        Me.lstScansB.Name = "lstScansB"
        Me.lstScansB.Size = New System.Drawing.Size(34, 43)
        Me.lstScansB.TabIndex = 183
        Me.lstScansB.Visible = False
        '
        'lblDepZoom
        '
        Me.lblDepZoom.AutoSize = True
        Me.lblDepZoom.Location = New System.Drawing.Point(11, 460)
        Me.lblDepZoom.Name = "lblDepZoom"
        Me.lblDepZoom.Size = New System.Drawing.Size(13, 13)
        Me.lblDepZoom.TabIndex = 182
        Me.lblDepZoom.Text = "0"
        Me.lblDepZoom.Visible = False
        '
        'Pal_Ruller
        '
        Me.Pal_Ruller.BackColor = System.Drawing.Color.Transparent
        Me.Pal_Ruller.Location = New System.Drawing.Point(195, 442)
        Me.Pal_Ruller.Name = "Pal_Ruller"
        Me.Pal_Ruller.Size = New System.Drawing.Size(187, 28)
        Me.Pal_Ruller.TabIndex = 180
        Me.Pal_Ruller.TabStop = False
        Me.Pal_Ruller.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 485)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 14)
        Me.Label2.TabIndex = 178
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'ProVLabel
        '
        Me.ProVLabel.AutoSize = True
        Me.ProVLabel.Location = New System.Drawing.Point(21, 478)
        Me.ProVLabel.Name = "lblProV"
        Me.ProVLabel.Size = New System.Drawing.Size(39, 13)
        Me.ProVLabel.TabIndex = 177
        Me.ProVLabel.Text = "Label2"
        Me.ProVLabel.Visible = False
        '
        'lblChop
        '
        Me.lblChop.AutoSize = True
        Me.lblChop.Location = New System.Drawing.Point(13, 469)
        Me.lblChop.Name = "lblChop"
        Me.lblChop.Size = New System.Drawing.Size(39, 13)
        Me.lblChop.TabIndex = 176
        Me.lblChop.Text = "Label3"
        Me.lblChop.Visible = False
        '
        'lblWiggVal
        '
        Me.lblWiggVal.AutoSize = True
        Me.lblWiggVal.Location = New System.Drawing.Point(4, 456)
        Me.lblWiggVal.Name = "lblWiggVal"
        Me.lblWiggVal.Size = New System.Drawing.Size(13, 13)
        Me.lblWiggVal.TabIndex = 175
        Me.lblWiggVal.Text = "0"
        Me.lblWiggVal.Visible = False
        '
        'LastAmplitudeLabel
        '
        Me.LastAmplitudeLabel.AutoSize = True
        Me.LastAmplitudeLabel.Location = New System.Drawing.Point(3, 472)
        Me.LastAmplitudeLabel.Name = "lblLstAm"
        Me.LastAmplitudeLabel.Size = New System.Drawing.Size(39, 13)
        Me.LastAmplitudeLabel.TabIndex = 172
        Me.LastAmplitudeLabel.Text = "Label3"
        Me.LastAmplitudeLabel.Visible = False
        '
        'AmplitudeSdLabel
        '
        Me.AmplitudeSdLabel.AutoSize = True
        Me.AmplitudeSdLabel.Location = New System.Drawing.Point(10, 454)
        Me.AmplitudeSdLabel.Name = "lblAmSD"
        Me.AmplitudeSdLabel.Size = New System.Drawing.Size(39, 13)
        Me.AmplitudeSdLabel.TabIndex = 170
        Me.AmplitudeSdLabel.Text = "Label2"
        Me.AmplitudeSdLabel.Visible = False
        '
        'DepthLabel
        '
        Me.DepthLabel.AutoSize = True
        Me.DepthLabel.Location = New System.Drawing.Point(21, 477)
        Me.DepthLabel.Name = "lblDep"
        Me.DepthLabel.Size = New System.Drawing.Size(13, 13)
        Me.DepthLabel.TabIndex = 167
        Me.DepthLabel.Text = "0"
        Me.DepthLabel.Visible = False
        '
        'lstRange
        '
        Me.lstRange.FormattingEnabled = True
        Me.lstRange.Location = New System.Drawing.Point(12, -500)
        Me.lstRange.Name = "lstRange"
        Me.lstRange.Size = New System.Drawing.Size(82, 56)
        Me.lstRange.TabIndex = 164
        Me.lstRange.TabStop = False
        Me.lstRange.Visible = False
        '
        'lblDepthCoff
        '
        Me.lblDepthCoff.AutoSize = True
        Me.lblDepthCoff.Location = New System.Drawing.Point(18, 470)
        Me.lblDepthCoff.Name = "lblDepthCoff"
        Me.lblDepthCoff.Size = New System.Drawing.Size(13, 13)
        Me.lblDepthCoff.TabIndex = 163
        Me.lblDepthCoff.Text = "0"
        Me.lblDepthCoff.Visible = False
        '
        'lblWigg
        '
        Me.lblWigg.AutoSize = True
        Me.lblWigg.Location = New System.Drawing.Point(198, 30)
        Me.lblWigg.Name = "lblWigg"
        Me.lblWigg.Size = New System.Drawing.Size(13, 13)
        Me.lblWigg.TabIndex = 162
        Me.lblWigg.Text = "0"
        Me.lblWigg.Visible = False
        '
        'lstSampl
        '
        Me.lstSampl.FormattingEnabled = True
        Me.lstSampl.Location = New System.Drawing.Point(0, 9)
        Me.lstSampl.Name = "lstSampl"
        Me.lstSampl.Size = New System.Drawing.Size(28, 82)
        Me.lstSampl.TabIndex = 142
        Me.lstSampl.Visible = False
        '
        'lblDoZoom
        '
        Me.lblDoZoom.AutoSize = True
        Me.lblDoZoom.Location = New System.Drawing.Point(10, 457)
        Me.lblDoZoom.Name = "lblDoZoom"
        Me.lblDoZoom.Size = New System.Drawing.Size(13, 13)
        Me.lblDoZoom.TabIndex = 161
        Me.lblDoZoom.Text = "0"
        Me.lblDoZoom.Visible = False
        '
        'lblScanStart
        '
        Me.lblScanStart.AutoSize = True
        Me.lblScanStart.Location = New System.Drawing.Point(10, 486)
        Me.lblScanStart.Name = "lblScanStart"
        Me.lblScanStart.Size = New System.Drawing.Size(13, 13)
        Me.lblScanStart.TabIndex = 160
        Me.lblScanStart.Text = "0"
        Me.lblScanStart.Visible = False
        '
        'lblScan_Show
        '
        Me.lblScan_Show.AutoSize = True
        Me.lblScan_Show.Location = New System.Drawing.Point(18, 477)
        Me.lblScan_Show.Name = "lblScan_Show"
        Me.lblScan_Show.Size = New System.Drawing.Size(13, 13)
        Me.lblScan_Show.TabIndex = 159
        Me.lblScan_Show.Text = "0"
        Me.lblScan_Show.Visible = False
        '
        'lblEnd_Samp
        '
        Me.lblEnd_Samp.AutoSize = True
        Me.lblEnd_Samp.Location = New System.Drawing.Point(13, 480)
        Me.lblEnd_Samp.Name = "lblEnd_Samp"
        Me.lblEnd_Samp.Size = New System.Drawing.Size(13, 13)
        Me.lblEnd_Samp.TabIndex = 158
        Me.lblEnd_Samp.Text = "0"
        Me.lblEnd_Samp.Visible = False
        '
        'lblStart_samp
        '
        Me.lblStart_samp.AutoSize = True
        Me.lblStart_samp.Location = New System.Drawing.Point(4, 477)
        Me.lblStart_samp.Name = "lblStart_samp"
        Me.lblStart_samp.Size = New System.Drawing.Size(13, 13)
        Me.lblStart_samp.TabIndex = 157
        Me.lblStart_samp.Text = "0"
        Me.lblStart_samp.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStart_samp.Visible = False
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Location = New System.Drawing.Point(13, 466)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(13, 13)
        Me.lblStartTime.TabIndex = 156
        Me.lblStartTime.Text = "0"
        Me.lblStartTime.Visible = False
        '
        'RvLabel
        '
        Me.RvLabel.AutoSize = True
        Me.RvLabel.Location = New System.Drawing.Point(18, 476)
        Me.RvLabel.Name = "lblRV"
        Me.RvLabel.Size = New System.Drawing.Size(13, 13)
        Me.RvLabel.TabIndex = 151
        Me.RvLabel.Text = "0"
        Me.RvLabel.Visible = False
        '
        'lblZoom
        '
        Me.lblZoom.AutoSize = True
        Me.lblZoom.ForeColor = System.Drawing.Color.Red
        Me.lblZoom.Location = New System.Drawing.Point(23, 483)
        Me.lblZoom.Name = "lblZoom"
        Me.lblZoom.Size = New System.Drawing.Size(13, 13)
        Me.lblZoom.TabIndex = 150
        Me.lblZoom.Text = "0"
        Me.lblZoom.Visible = False
        '
        'lblLoad
        '
        Me.lblLoad.AutoSize = True
        Me.lblLoad.Location = New System.Drawing.Point(4, 463)
        Me.lblLoad.Name = "lblLoad"
        Me.lblLoad.Size = New System.Drawing.Size(13, 13)
        Me.lblLoad.TabIndex = 144
        Me.lblLoad.Text = "0"
        Me.lblLoad.Visible = False
        '
        'PFrLabel
        '
        Me.PFrLabel.AutoSize = True
        Me.PFrLabel.Location = New System.Drawing.Point(16, 480)
        Me.PFrLabel.Name = "lblPFr"
        Me.PFrLabel.Size = New System.Drawing.Size(13, 13)
        Me.PFrLabel.TabIndex = 143
        Me.PFrLabel.Text = "0"
        Me.PFrLabel.Visible = False
        '
        'lblSystem
        '
        Me.lblSystem.AutoSize = True
        Me.lblSystem.Location = New System.Drawing.Point(61, 494)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.Size = New System.Drawing.Size(13, 13)
        Me.lblSystem.TabIndex = 141
        Me.lblSystem.Text = "0"
        Me.lblSystem.Visible = False
        '
        'GpsLabel
        '
        Me.GpsLabel.AutoSize = True
        Me.GpsLabel.Location = New System.Drawing.Point(37, 484)
        Me.GpsLabel.Name = "lblGPs"
        Me.GpsLabel.Size = New System.Drawing.Size(13, 13)
        Me.GpsLabel.TabIndex = 140
        Me.GpsLabel.Text = "0"
        Me.GpsLabel.Visible = False
        '
        'lblPos
        '
        Me.lblPos.AutoSize = True
        Me.lblPos.Location = New System.Drawing.Point(73, 489)
        Me.lblPos.Name = "lblPos"
        Me.lblPos.Size = New System.Drawing.Size(13, 13)
        Me.lblPos.TabIndex = 139
        Me.lblPos.Text = "0"
        Me.lblPos.Visible = False
        '
        'lblBackGr
        '
        Me.lblBackGr.AutoSize = True
        Me.lblBackGr.Location = New System.Drawing.Point(56, 476)
        Me.lblBackGr.Name = "lblBackGr"
        Me.lblBackGr.Size = New System.Drawing.Size(13, 13)
        Me.lblBackGr.TabIndex = 138
        Me.lblBackGr.Text = "0"
        Me.lblBackGr.Visible = False
        '
        'MBiLabel
        '
        Me.MBiLabel.AutoSize = True
        Me.MBiLabel.Location = New System.Drawing.Point(18, 487)
        Me.MBiLabel.Name = "lblMBi"
        Me.MBiLabel.Size = New System.Drawing.Size(13, 13)
        Me.MBiLabel.TabIndex = 137
        Me.MBiLabel.Text = "0"
        Me.MBiLabel.Visible = False
        '
        'lbldistans
        '
        Me.lbldistans.AutoSize = True
        Me.lbldistans.Location = New System.Drawing.Point(8, 457)
        Me.lbldistans.Name = "lbldistans"
        Me.lbldistans.Size = New System.Drawing.Size(13, 13)
        Me.lbldistans.TabIndex = 136
        Me.lbldistans.Text = "0"
        Me.lbldistans.Visible = False
        '
        'lblMarkerAm
        '
        Me.lblMarkerAm.AutoSize = True
        Me.lblMarkerAm.Location = New System.Drawing.Point(557, 417)
        Me.lblMarkerAm.Name = "lblMarkerAm"
        Me.lblMarkerAm.Size = New System.Drawing.Size(13, 13)
        Me.lblMarkerAm.TabIndex = 135
        Me.lblMarkerAm.Text = "0"
        Me.lblMarkerAm.Visible = False
        '
        'lblTempF
        '
        Me.lblTempF.AutoSize = True
        Me.lblTempF.BackColor = System.Drawing.Color.Red
        Me.lblTempF.Location = New System.Drawing.Point(56, 10)
        Me.lblTempF.Name = "lblTempF"
        Me.lblTempF.Size = New System.Drawing.Size(22, 13)
        Me.lblTempF.TabIndex = 13
        Me.lblTempF.Text = "Rec"
        Me.lblTempF.Visible = False
        '
        'lblSelColor
        '
        Me.lblSelColor.AutoSize = True
        Me.lblSelColor.Location = New System.Drawing.Point(9, 459)
        Me.lblSelColor.Name = "lblSelColor"
        Me.lblSelColor.Size = New System.Drawing.Size(39, 13)
        Me.lblSelColor.TabIndex = 133
        Me.lblSelColor.Text = "Label1"
        Me.lblSelColor.Visible = False
        '
        'GstLabel
        '
        Me.GstLabel.AutoSize = True
        Me.GstLabel.Location = New System.Drawing.Point(3, 477)
        Me.GstLabel.Name = "lblGST"
        Me.GstLabel.Size = New System.Drawing.Size(39, 13)
        Me.GstLabel.TabIndex = 132
        Me.GstLabel.Text = "Label1"
        Me.GstLabel.Visible = False
        '
        'LstLabel
        '
        Me.LstLabel.AutoSize = True
        Me.LstLabel.Location = New System.Drawing.Point(13, 529)
        Me.LstLabel.Name = "lblLST"
        Me.LstLabel.Size = New System.Drawing.Size(39, 13)
        Me.LstLabel.TabIndex = 131
        Me.LstLabel.Text = "Label1"
        Me.LstLabel.Visible = False
        '
        'RstLabel
        '
        Me.RstLabel.AutoSize = True
        Me.RstLabel.Location = New System.Drawing.Point(13, 469)
        Me.RstLabel.Name = "lblRST"
        Me.RstLabel.Size = New System.Drawing.Size(39, 13)
        Me.RstLabel.TabIndex = 130
        Me.RstLabel.Text = "Label1"
        Me.RstLabel.Visible = False
        '
        'lblGRuller
        '
        Me.lblGRuller.AutoSize = True
        Me.lblGRuller.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGRuller.Location = New System.Drawing.Point(11, 487)
        Me.lblGRuller.Name = "lblGRuller"
        Me.lblGRuller.Size = New System.Drawing.Size(45, 15)
        Me.lblGRuller.TabIndex = 129
        Me.lblGRuller.Text = "Label1"
        Me.lblGRuller.Visible = False
        '
        'ChannelLabel
        '
        Me.ChannelLabel.AutoSize = True
        Me.ChannelLabel.Location = New System.Drawing.Point(3, 438)
        Me.ChannelLabel.Name = "lblW_ch"
        Me.ChannelLabel.Size = New System.Drawing.Size(39, 13)
        Me.ChannelLabel.TabIndex = 128
        Me.ChannelLabel.Text = "Label1"
        Me.ChannelLabel.Visible = False
        '
        'SpanLabel
        '
        Me.SpanLabel.AutoSize = True
        Me.SpanLabel.Location = New System.Drawing.Point(13, 472)
        Me.SpanLabel.Name = "lblW_Spn"
        Me.SpanLabel.Size = New System.Drawing.Size(39, 13)
        Me.SpanLabel.TabIndex = 125
        Me.SpanLabel.Text = "Label1"
        Me.SpanLabel.Visible = False
        '
        'WidthLabel
        '
        Me.WidthLabel.AutoSize = True
        Me.WidthLabel.Location = New System.Drawing.Point(23, 483)
        Me.WidthLabel.Name = "lblW_a"
        Me.WidthLabel.Size = New System.Drawing.Size(39, 13)
        Me.WidthLabel.TabIndex = 124
        Me.WidthLabel.Text = "Label1"
        Me.WidthLabel.Visible = False
        '
        'lblW_b_c_B
        '
        Me.lblW_b_c_B.AutoSize = True
        Me.lblW_b_c_B.Location = New System.Drawing.Point(-3, 439)
        Me.lblW_b_c_B.Name = "lblW_b_c_B"
        Me.lblW_b_c_B.Size = New System.Drawing.Size(39, 13)
        Me.lblW_b_c_B.TabIndex = 123
        Me.lblW_b_c_B.Text = "Label1"
        Me.lblW_b_c_B.Visible = False
        '
        'lblW_b_c_G
        '
        Me.lblW_b_c_G.AutoSize = True
        Me.lblW_b_c_G.Location = New System.Drawing.Point(1, 439)
        Me.lblW_b_c_G.Name = "lblW_b_c_G"
        Me.lblW_b_c_G.Size = New System.Drawing.Size(39, 13)
        Me.lblW_b_c_G.TabIndex = 122
        Me.lblW_b_c_G.Text = "Label1"
        Me.lblW_b_c_G.Visible = False
        '
        'ScaleRatioLabel
        '
        Me.ScaleRatioLabel.AutoSize = True
        Me.ScaleRatioLabel.Location = New System.Drawing.Point(5, 443)
        Me.ScaleRatioLabel.Name = "lblW_b_c_R"
        Me.ScaleRatioLabel.Size = New System.Drawing.Size(39, 13)
        Me.ScaleRatioLabel.TabIndex = 121
        Me.ScaleRatioLabel.Text = "Label1"
        Me.ScaleRatioLabel.Visible = False
        '
        'lblW_l_c_B
        '
        Me.lblW_l_c_B.AutoSize = True
        Me.lblW_l_c_B.Location = New System.Drawing.Point(3, 438)
        Me.lblW_l_c_B.Name = "lblW_l_c_B"
        Me.lblW_l_c_B.Size = New System.Drawing.Size(39, 13)
        Me.lblW_l_c_B.TabIndex = 120
        Me.lblW_l_c_B.Text = "Label1"
        Me.lblW_l_c_B.Visible = False
        '
        'lblW_l_c_R
        '
        Me.lblW_l_c_R.AutoSize = True
        Me.lblW_l_c_R.Location = New System.Drawing.Point(5, 439)
        Me.lblW_l_c_R.Name = "lblW_l_c_R"
        Me.lblW_l_c_R.Size = New System.Drawing.Size(39, 13)
        Me.lblW_l_c_R.TabIndex = 119
        Me.lblW_l_c_R.Text = "Label1"
        Me.lblW_l_c_R.Visible = False
        '
        'lblW_l_c_G
        '
        Me.lblW_l_c_G.AutoSize = True
        Me.lblW_l_c_G.Location = New System.Drawing.Point(10, 436)
        Me.lblW_l_c_G.Name = "lblW_l_c_G"
        Me.lblW_l_c_G.Size = New System.Drawing.Size(39, 13)
        Me.lblW_l_c_G.TabIndex = 118
        Me.lblW_l_c_G.Text = "Label1"
        Me.lblW_l_c_G.Visible = False
        '
        'lblNoPath
        '
        Me.lblNoPath.AutoSize = True
        Me.lblNoPath.Location = New System.Drawing.Point(13, 454)
        Me.lblNoPath.Name = "lblNoPath"
        Me.lblNoPath.Size = New System.Drawing.Size(39, 13)
        Me.lblNoPath.TabIndex = 117
        Me.lblNoPath.Text = "Label1"
        Me.lblNoPath.Visible = False
        '
        'lblPalette
        '
        Me.lblPalette.AutoSize = True
        Me.lblPalette.Location = New System.Drawing.Point(4, 10)
        Me.lblPalette.Name = "lblPalette"
        Me.lblPalette.Size = New System.Drawing.Size(39, 13)
        Me.lblPalette.TabIndex = 116
        Me.lblPalette.Text = "Label1"
        Me.lblPalette.Visible = False
        '
        'lblDRF
        '
        Me.lblDRF.AutoSize = True
        Me.lblDRF.Location = New System.Drawing.Point(-3, 488)
        Me.lblDRF.Name = "lblDRF"
        Me.lblDRF.Size = New System.Drawing.Size(0, 13)
        Me.lblDRF.TabIndex = 115
        Me.lblDRF.Visible = False
        '
        'lblRRuler
        '
        Me.lblRRuler.AutoSize = True
        Me.lblRRuler.Location = New System.Drawing.Point(3, 620)
        Me.lblRRuler.Name = "lblRRuler"
        Me.lblRRuler.Size = New System.Drawing.Size(13, 13)
        Me.lblRRuler.TabIndex = 34
        Me.lblRRuler.Text = "0"
        Me.lblRRuler.Visible = False
        '
        'lblScMet
        '
        Me.lblScMet.AutoSize = True
        Me.lblScMet.Location = New System.Drawing.Point(14, 10)
        Me.lblScMet.Name = "lblScMet"
        Me.lblScMet.Size = New System.Drawing.Size(13, 13)
        Me.lblScMet.TabIndex = 114
        Me.lblScMet.Text = "0"
        Me.lblScMet.Visible = False
        '
        'G_Ruler
        '
        Me.G_Ruler.BackColor = System.Drawing.Color.Transparent
        Me.G_Ruler.Location = New System.Drawing.Point(47, 26)
        Me.G_Ruler.Name = "G_Ruler"
        Me.G_Ruler.Size = New System.Drawing.Size(561, 29)
        Me.G_Ruler.TabIndex = 113
        Me.G_Ruler.TabStop = False
        '
        'HS_Wigg
        '
        Me.HS_Wigg.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.HS_Wigg.Location = New System.Drawing.Point(46, 405)
        Me.HS_Wigg.Name = "HS_Wigg"
        Me.HS_Wigg.Size = New System.Drawing.Size(566, 15)
        Me.HS_Wigg.TabIndex = 37
        Me.HS_Wigg.Visible = False
        '
        'lblTsize
        '
        Me.lblTsize.AutoSize = True
        Me.lblTsize.Location = New System.Drawing.Point(18, 462)
        Me.lblTsize.Name = "lblTsize"
        Me.lblTsize.Size = New System.Drawing.Size(39, 13)
        Me.lblTsize.TabIndex = 35
        Me.lblTsize.Text = "Label1"
        Me.lblTsize.Visible = False
        '
        'lblPlayBack
        '
        Me.lblPlayBack.AutoSize = True
        Me.lblPlayBack.Location = New System.Drawing.Point(12, 439)
        Me.lblPlayBack.Name = "lblPlayBack"
        Me.lblPlayBack.Size = New System.Drawing.Size(13, 13)
        Me.lblPlayBack.TabIndex = 34
        Me.lblPlayBack.Text = "0"
        Me.lblPlayBack.Visible = False
        '
        'picVit
        '
        Me.picVit.Image = CType(resources.GetObject("picVit.Image"), System.Drawing.Image)
        Me.picVit.Location = New System.Drawing.Point(521, 417)
        Me.picVit.Name = "picVit"
        Me.picVit.Size = New System.Drawing.Size(47, 34)
        Me.picVit.TabIndex = 33
        Me.picVit.TabStop = False
        Me.picVit.Visible = False
        '
        'HorizontalScroll
        '
        Me.HorizontalScroll.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.HorizontalScroll.Location = New System.Drawing.Point(38, 395)
        Me.HorizontalScroll.Name = "HS"
        Me.HorizontalScroll.Size = New System.Drawing.Size(596, 10)
        Me.HorizontalScroll.SmallChange = 10
        Me.HorizontalScroll.TabIndex = 31
        '
        'lblHS
        '
        Me.lblHS.AutoSize = True
        Me.lblHS.Location = New System.Drawing.Point(31, 439)
        Me.lblHS.Name = "lblHS"
        Me.lblHS.Size = New System.Drawing.Size(13, 13)
        Me.lblHS.TabIndex = 30
        Me.lblHS.Text = "0"
        Me.lblHS.Visible = False
        '
        'lblAscan
        '
        Me.lblAscan.AutoSize = True
        Me.lblAscan.Location = New System.Drawing.Point(12, 439)
        Me.lblAscan.Name = "lblAscan"
        Me.lblAscan.Size = New System.Drawing.Size(13, 13)
        Me.lblAscan.TabIndex = 29
        Me.lblAscan.Text = "10"
        Me.lblAscan.Visible = False
        '
        'lstGain
        '
        Me.lstGain.FormattingEnabled = True
        Me.lstGain.Location = New System.Drawing.Point(-522, 7)
        Me.lstGain.Name = "lstGain"
        Me.lstGain.Size = New System.Drawing.Size(112, 147)
        Me.lstGain.TabIndex = 27
        Me.lstGain.Visible = False
        '
        'lblAmountP
        '
        Me.lblAmountP.AutoSize = True
        Me.lblAmountP.Location = New System.Drawing.Point(158, 614)
        Me.lblAmountP.Name = "lblAmountP"
        Me.lblAmountP.Size = New System.Drawing.Size(39, 13)
        Me.lblAmountP.TabIndex = 26
        Me.lblAmountP.Text = "Label1"
        Me.lblAmountP.Visible = False
        '
        'lblOpenFile
        '
        Me.lblOpenFile.AutoSize = True
        Me.lblOpenFile.Location = New System.Drawing.Point(5, 458)
        Me.lblOpenFile.Name = "lblOpenFile"
        Me.lblOpenFile.Size = New System.Drawing.Size(39, 13)
        Me.lblOpenFile.TabIndex = 25
        Me.lblOpenFile.Text = "Label1"
        Me.lblOpenFile.Visible = False
        '
        'lblSec
        '
        Me.lblSec.AutoSize = True
        Me.lblSec.Location = New System.Drawing.Point(158, 598)
        Me.lblSec.Name = "lblSec"
        Me.lblSec.Size = New System.Drawing.Size(39, 13)
        Me.lblSec.TabIndex = 24
        Me.lblSec.Text = "Label1"
        Me.lblSec.Visible = False
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(158, 585)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(39, 13)
        Me.lblMin.TabIndex = 23
        Me.lblMin.Text = "Label1"
        Me.lblMin.Visible = False
        '
        'lblHour
        '
        Me.lblHour.AutoSize = True
        Me.lblHour.Location = New System.Drawing.Point(158, 572)
        Me.lblHour.Name = "lblHour"
        Me.lblHour.Size = New System.Drawing.Size(39, 13)
        Me.lblHour.TabIndex = 22
        Me.lblHour.Text = "Label1"
        Me.lblHour.Visible = False
        '
        'lblDay
        '
        Me.lblDay.AutoSize = True
        Me.lblDay.Location = New System.Drawing.Point(113, 623)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(39, 13)
        Me.lblDay.TabIndex = 21
        Me.lblDay.Text = "Label1"
        Me.lblDay.Visible = False
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Location = New System.Drawing.Point(113, 611)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(39, 13)
        Me.lblYear.TabIndex = 20
        Me.lblYear.Text = "Label1"
        Me.lblYear.Visible = False
        '
        'lblMonth
        '
        Me.lblMonth.AutoSize = True
        Me.lblMonth.Location = New System.Drawing.Point(113, 598)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Size = New System.Drawing.Size(39, 13)
        Me.lblMonth.TabIndex = 19
        Me.lblMonth.Text = "Label1"
        Me.lblMonth.Visible = False
        '
        'lblmin_y
        '
        Me.lblmin_y.AutoSize = True
        Me.lblmin_y.Location = New System.Drawing.Point(78, 572)
        Me.lblmin_y.Name = "lblmin_y"
        Me.lblmin_y.Size = New System.Drawing.Size(39, 13)
        Me.lblmin_y.TabIndex = 18
        Me.lblmin_y.Text = "Label1"
        Me.lblmin_y.Visible = False
        '
        'lblMaxB_y
        '
        Me.lblMaxB_y.AutoSize = True
        Me.lblMaxB_y.Location = New System.Drawing.Point(9, 454)
        Me.lblMaxB_y.Name = "lblMaxB_y"
        Me.lblMaxB_y.Size = New System.Drawing.Size(39, 13)
        Me.lblMaxB_y.TabIndex = 17
        Me.lblMaxB_y.Text = "Label1"
        Me.lblMaxB_y.Visible = False
        '
        'lblChan
        '
        Me.lblChan.AutoSize = True
        Me.lblChan.Location = New System.Drawing.Point(33, 585)
        Me.lblChan.Name = "lblChan"
        Me.lblChan.Size = New System.Drawing.Size(39, 13)
        Me.lblChan.TabIndex = 16
        Me.lblChan.Text = "Label1"
        Me.lblChan.Visible = False
        '
        'lblIsFile
        '
        Me.lblIsFile.AutoSize = True
        Me.lblIsFile.Location = New System.Drawing.Point(33, 598)
        Me.lblIsFile.Name = "lblIsFile"
        Me.lblIsFile.Size = New System.Drawing.Size(39, 13)
        Me.lblIsFile.TabIndex = 15
        Me.lblIsFile.Text = "Label1"
        Me.lblIsFile.Visible = False
        '
        'lblTempSize
        '
        Me.lblTempSize.AutoSize = True
        Me.lblTempSize.Location = New System.Drawing.Point(33, 624)
        Me.lblTempSize.Name = "lblTempSize"
        Me.lblTempSize.Size = New System.Drawing.Size(39, 13)
        Me.lblTempSize.TabIndex = 14
        Me.lblTempSize.Text = "Label1"
        Me.lblTempSize.Visible = False
        '
        'lblStack
        '
        Me.lblStack.AutoSize = True
        Me.lblStack.Location = New System.Drawing.Point(113, 585)
        Me.lblStack.Name = "lblStack"
        Me.lblStack.Size = New System.Drawing.Size(39, 13)
        Me.lblStack.TabIndex = 11
        Me.lblStack.Text = "Label1"
        Me.lblStack.Visible = False
        '
        'lblHPFR
        '
        Me.lblHPFR.AutoSize = True
        Me.lblHPFR.Location = New System.Drawing.Point(113, 572)
        Me.lblHPFR.Name = "lblHPFR"
        Me.lblHPFR.Size = New System.Drawing.Size(39, 13)
        Me.lblHPFR.TabIndex = 10
        Me.lblHPFR.Text = "Label1"
        Me.lblHPFR.Visible = False
        '
        'lblLPFR
        '
        Me.lblLPFR.AutoSize = True
        Me.lblLPFR.Location = New System.Drawing.Point(78, 652)
        Me.lblLPFR.Name = "lblLPFR"
        Me.lblLPFR.Size = New System.Drawing.Size(39, 13)
        Me.lblLPFR.TabIndex = 9
        Me.lblLPFR.Text = "Label1"
        Me.lblLPFR.Visible = False
        '
        'lblLPIIR
        '
        Me.lblLPIIR.AutoSize = True
        Me.lblLPIIR.Location = New System.Drawing.Point(78, 640)
        Me.lblLPIIR.Name = "lblLPIIR"
        Me.lblLPIIR.Size = New System.Drawing.Size(39, 13)
        Me.lblLPIIR.TabIndex = 8
        Me.lblLPIIR.Text = "Label1"
        Me.lblLPIIR.Visible = False
        '
        'lblHPIIR
        '
        Me.lblHPIIR.AutoSize = True
        Me.lblHPIIR.Location = New System.Drawing.Point(78, 627)
        Me.lblHPIIR.Name = "lblHPIIR"
        Me.lblHPIIR.Size = New System.Drawing.Size(39, 13)
        Me.lblHPIIR.TabIndex = 7
        Me.lblHPIIR.Text = "Label1"
        Me.lblHPIIR.Visible = False
        '
        'lblAmScans
        '
        Me.lblAmScans.AutoSize = True
        Me.lblAmScans.Location = New System.Drawing.Point(78, 614)
        Me.lblAmScans.Name = "lblAmScans"
        Me.lblAmScans.Size = New System.Drawing.Size(39, 13)
        Me.lblAmScans.TabIndex = 6
        Me.lblAmScans.Text = "Label1"
        Me.lblAmScans.Visible = False
        '
        'lblSampRate
        '
        Me.lblSampRate.AutoSize = True
        Me.lblSampRate.Location = New System.Drawing.Point(78, 601)
        Me.lblSampRate.Name = "lblSampRate"
        Me.lblSampRate.Size = New System.Drawing.Size(39, 13)
        Me.lblSampRate.TabIndex = 5
        Me.lblSampRate.Text = "Label1"
        Me.lblSampRate.Visible = False
        '
        'lblDconst
        '
        Me.lblDconst.AutoSize = True
        Me.lblDconst.Location = New System.Drawing.Point(20, 2)
        Me.lblDconst.Name = "lblDconst"
        Me.lblDconst.Size = New System.Drawing.Size(39, 13)
        Me.lblDconst.TabIndex = 4
        Me.lblDconst.Text = "Label1"
        Me.lblDconst.Visible = False
        '
        'lblRange
        '
        Me.lblRange.AutoSize = True
        Me.lblRange.Location = New System.Drawing.Point(35, 479)
        Me.lblRange.Name = "lblRange"
        Me.lblRange.Size = New System.Drawing.Size(34, 13)
        Me.lblRange.TabIndex = 3
        Me.lblRange.Text = "Range"
        Me.lblRange.Visible = False
        '
        'lblScanSec
        '
        Me.lblScanSec.AutoSize = True
        Me.lblScanSec.Location = New System.Drawing.Point(33, 666)
        Me.lblScanSec.Name = "lblScanSec"
        Me.lblScanSec.Size = New System.Drawing.Size(39, 13)
        Me.lblScanSec.TabIndex = 2
        Me.lblScanSec.Text = "Label1"
        Me.lblScanSec.Visible = False
        '
        'lblBits
        '
        Me.lblBits.AutoSize = True
        Me.lblBits.Location = New System.Drawing.Point(33, 653)
        Me.lblBits.Name = "lblBits"
        Me.lblBits.Size = New System.Drawing.Size(39, 13)
        Me.lblBits.TabIndex = 1
        Me.lblBits.Text = "Label1"
        Me.lblBits.Visible = False
        '
        'lblSampl
        '
        Me.lblSampl.AutoSize = True
        Me.lblSampl.Location = New System.Drawing.Point(6, 458)
        Me.lblSampl.Name = "lblSampl"
        Me.lblSampl.Size = New System.Drawing.Size(13, 13)
        Me.lblSampl.TabIndex = 0
        Me.lblSampl.Text = "0"
        Me.lblSampl.Visible = False
        '
        'Ruler_Right
        '
        Me.Ruler_Right.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ruler_Right.BackColor = System.Drawing.Color.White
        Me.Ruler_Right.Location = New System.Drawing.Point(559, 58)
        Me.Ruler_Right.Name = "Ruler_Right"
        Me.Ruler_Right.Size = New System.Drawing.Size(37, 328)
        Me.Ruler_Right.TabIndex = 134
        Me.Ruler_Right.TabStop = False
        '
        'Ruler_Left
        '
        Me.Ruler_Left.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Ruler_Left.BackColor = System.Drawing.Color.Transparent
        Me.Ruler_Left.Location = New System.Drawing.Point(11, 100)
        Me.Ruler_Left.Name = "Ruler_Left"
        Me.Ruler_Left.Size = New System.Drawing.Size(40, 328)
        Me.Ruler_Left.TabIndex = 110
        Me.Ruler_Left.TabStop = False
        '
        'lblSignW
        '
        Me.lblSignW.AutoSize = True
        Me.lblSignW.Location = New System.Drawing.Point(586, 421)
        Me.lblSignW.Name = "lblSignW"
        Me.lblSignW.Size = New System.Drawing.Size(19, 13)
        Me.lblSignW.TabIndex = 383
        Me.lblSignW.Text = "100"
        Me.lblSignW.Visible = False
        '
        'labCur2
        '
        Me.labCur2.AutoSize = True
        Me.labCur2.BackColor = System.Drawing.Color.White
        Me.labCur2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labCur2.Location = New System.Drawing.Point(180, 5)
        Me.labCur2.MinimumSize = New System.Drawing.Size(47, 15)
        Me.labCur2.Name = "labCur2"
        Me.labCur2.Size = New System.Drawing.Size(47, 15)
        Me.labCur2.TabIndex = 42
        Me.labCur2.Text = "0"
        '
        'labCur1
        '
        Me.labCur1.AutoSize = True
        Me.labCur1.BackColor = System.Drawing.Color.White
        Me.labCur1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labCur1.Location = New System.Drawing.Point(180, 21)
        Me.labCur1.MinimumSize = New System.Drawing.Size(47, 15)
        Me.labCur1.Name = "labCur1"
        Me.labCur1.Size = New System.Drawing.Size(47, 15)
        Me.labCur1.TabIndex = 41
        Me.labCur1.Text = "0"
        '
        'HSTrace
        '
        Me.HSTrace.Location = New System.Drawing.Point(18, 361)
        Me.HSTrace.Name = "HSTrace"
        Me.HSTrace.Size = New System.Drawing.Size(80, 17)
        Me.HSTrace.TabIndex = 35
        '
        'picPalVert
        '
        Me.picPalVert.BackColor = System.Drawing.Color.Silver
        Me.picPalVert.Location = New System.Drawing.Point(49, 364)
        Me.picPalVert.Name = "picPalVert"
        Me.picPalVert.Size = New System.Drawing.Size(20, 55)
        Me.picPalVert.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPalVert.TabIndex = 34
        Me.picPalVert.TabStop = False
        Me.picPalVert.Visible = False
        '
        'picPalette
        '
        Me.picPalette.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.picPalette.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPalette.Location = New System.Drawing.Point(18, 471)
        Me.picPalette.Name = "picPalette"
        Me.picPalette.Size = New System.Drawing.Size(174, 12)
        Me.picPalette.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPalette.TabIndex = 33
        Me.picPalette.TabStop = False
        '
        'picAscan
        '
        Me.picAscan.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picAscan.BackColor = System.Drawing.Color.Black
        Me.picAscan.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picAscan.Location = New System.Drawing.Point(18, 54)
        Me.picAscan.Name = "picAscan"
        Me.picAscan.Size = New System.Drawing.Size(177, 299)
        Me.picAscan.TabIndex = 0
        Me.picAscan.TabStop = False
        '
        'lblGreenStar
        '
        Me.lblGreenStar.AutoSize = True
        Me.lblGreenStar.Location = New System.Drawing.Point(587, 9)
        Me.lblGreenStar.Name = "lblGreenStar"
        Me.lblGreenStar.Size = New System.Drawing.Size(131, 13)
        Me.lblGreenStar.TabIndex = 376
        Me.lblGreenStar.Text = "Green star not  при нач"
        Me.lblGreenStar.Visible = False
        '
        'tmrString
        '
        Me.tmrString.Interval = 400
        '
        'MarkersStrip
        '
        Me.MarkersStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MarkersStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.DeleteMarkerToolStripMenuItem, Me.ChangeTypeToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.MarkersStrip.Name = "ContextMenuStrip1"
        Me.MarkersStrip.Size = New System.Drawing.Size(148, 92)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(147, 22)
        Me.ToolStripMenuItem2.Text = "Zoomin"
        '
        'DeleteMarkerToolStripMenuItem
        '
        Me.DeleteMarkerToolStripMenuItem.Name = "DeleteMarkerToolStripMenuItem"
        Me.DeleteMarkerToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.DeleteMarkerToolStripMenuItem.Text = "DeleteMarker"
        '
        'ChangeTypeToolStripMenuItem
        '
        Me.ChangeTypeToolStripMenuItem.Name = "ChangeTypeToolStripMenuItem"
        Me.ChangeTypeToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ChangeTypeToolStripMenuItem.Text = "ChangeType"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(147, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'GTimer
        '
        Me.GTimer.Interval = 200
        '
        'EditText
        '
        Me.EditText.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.EditText.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem5})
        Me.EditText.Name = "ContextMenuStrip1"
        Me.EditText.Size = New System.Drawing.Size(119, 48)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItem1.Text = "EditString"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(118, 22)
        Me.ToolStripMenuItem5.Text = "Exit"
        '
        'lblLineStTransporent
        '
        Me.lblLineStTransporent.AutoSize = True
        Me.lblLineStTransporent.Location = New System.Drawing.Point(0, -50)
        Me.lblLineStTransporent.Name = "lblLineStTransporent"
        Me.lblLineStTransporent.Size = New System.Drawing.Size(191, 13)
        Me.lblLineStTransporent.TabIndex = 377
        Me.lblLineStTransporent.Text = "Line Style and Transparent visibility"
        Me.lblLineStTransporent.Visible = False
        '
        'GOffsetTimer
        '
        Me.GOffsetTimer.Interval = 1000
        '
        'Rlayers
        '
        Me.Rlayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Rlayers.BackColor = System.Drawing.Color.White
        Me.Rlayers.Location = New System.Drawing.Point(625, 27)
        Me.Rlayers.Name = "Rlayers"
        Me.Rlayers.Size = New System.Drawing.Size(49, 328)
        Me.Rlayers.TabIndex = 282
        Me.Rlayers.TabStop = False
        Me.Rlayers.Visible = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(821, 429)
        Me.Controls.Add(Me.lblLineStTransporent)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblGreenStar)
        Me.Controls.Add(Me.Rlayers)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.MinimumSize = New System.Drawing.Size(432, 294)
        Me.Name = "MainForm"
        Me.Text = "LandaNex"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.picLayerG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Llayers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLayers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SourcePicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWattefall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBscan_Zoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PalettePicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pal_Ruller, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.G_Ruler, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picVit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ruler_Right, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ruler_Left, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPalVert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPalette, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAscan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MarkersStrip.ResumeLayout(False)
        Me.EditText.ResumeLayout(False)
        CType(Me.Rlayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
