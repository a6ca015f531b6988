Namespace PelmeLin
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ScaleRatioLabel As System.Windows.Forms.Label
    Friend WithEvents SpanLabel As System.Windows.Forms.Label
    Friend WithEvents WidthLabel As System.Windows.Forms.Label
    Friend WithEvents ChannelLabel As System.Windows.Forms.Label
    Friend WithEvents lblGRuller As System.Windows.Forms.Label
    Friend WithEvents RstLabel As System.Windows.Forms.Label
    Friend WithEvents GstLabel As System.Windows.Forms.Label
    Friend WithEvents LstLabel As System.Windows.Forms.Label
    Friend WithEvents lblSelColor As System.Windows.Forms.Label
    Friend WithEvents Ruler_Right As System.Windows.Forms.PictureBox
    Friend WithEvents lstPath As System.Windows.Forms.ListBox
    Friend WithEvents UrLabel As System.Windows.Forms.Label
    Friend WithEvents lblMarkerAm As System.Windows.Forms.Label
    Friend WithEvents lbldistans As System.Windows.Forms.Label
    Friend WithEvents MBiLabel As System.Windows.Forms.Label
    Friend WithEvents lblBackGr As System.Windows.Forms.Label
    Friend WithEvents lblPos As System.Windows.Forms.Label
    Friend WithEvents GpsLabel As System.Windows.Forms.Label
    Friend WithEvents lblSystem As System.Windows.Forms.Label
    Friend WithEvents lstSampl As System.Windows.Forms.ListBox
    Friend WithEvents PFrLabel As System.Windows.Forms.Label
    Friend WithEvents lblLoad As System.Windows.Forms.Label
    Friend WithEvents picBscan_Zoom As PelmeLin.PictureBox_Zoom
    Friend WithEvents picWattefall As System.Windows.Forms.PictureBox
    Friend WithEvents lblZoom As System.Windows.Forms.Label
    Friend WithEvents RvLabel As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents lblEnd_Samp As System.Windows.Forms.Label
    Friend WithEvents lblStart_samp As System.Windows.Forms.Label
    Friend WithEvents lblScan_Show As System.Windows.Forms.Label
    Friend WithEvents lblScanStart As System.Windows.Forms.Label
    Friend WithEvents lblDoZoom As System.Windows.Forms.Label
    Friend WithEvents lblWigg As System.Windows.Forms.Label
    Friend WithEvents lblDepthCoff As System.Windows.Forms.Label
    Friend WithEvents lstRange As System.Windows.Forms.ListBox
    Friend WithEvents DepthLabel As System.Windows.Forms.Label
    Friend WithEvents AmplitudeSdLabel As System.Windows.Forms.Label
    Friend WithEvents LastAmplitudeLabel As System.Windows.Forms.Label
    Friend WithEvents lblWiggVal As System.Windows.Forms.Label
    Friend WithEvents lblChop As System.Windows.Forms.Label
    Public WithEvents HS_Wigg As System.Windows.Forms.HScrollBar
    Friend WithEvents ProVLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Pal_Ruller As System.Windows.Forms.PictureBox
    Friend WithEvents lblDepZoom As System.Windows.Forms.Label
    Friend WithEvents lstScansB As System.Windows.Forms.ListBox
    Friend WithEvents lblScansBscanGSkip As System.Windows.Forms.Label
    Friend WithEvents PalettePicture As System.Windows.Forms.PictureBox
    Friend WithEvents XdLabel As System.Windows.Forms.Label
    Friend WithEvents lblLayerMethod As System.Windows.Forms.Label
    Friend WithEvents lblLPointCounter As System.Windows.Forms.Label
End Class
End Namespace
