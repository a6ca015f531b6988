Namespace PelmeLin
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents RightGreenLabel As System.Windows.Forms.Label
    Friend WithEvents RightRedLabel As System.Windows.Forms.Label
    Friend WithEvents UpperBlueLabel As System.Windows.Forms.Label
    Friend WithEvents UpperGreenLabel As System.Windows.Forms.Label
    Friend WithEvents UpperRedLabel As System.Windows.Forms.Label
    Friend WithEvents lblStrText_G_Lng As System.Windows.Forms.Label
    Friend WithEvents lblStrText_Right_Lng As System.Windows.Forms.Label
    Friend WithEvents lblStrText_Left_Lng As System.Windows.Forms.Label
    Friend WithEvents GTimer As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ScaleMarkerList As System.Windows.Forms.ListBox
    Friend WithEvents lblGPSDist As System.Windows.Forms.Label
    Friend WithEvents EditText As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblFontFace As System.Windows.Forms.Label
    Friend WithEvents lblFcol As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblShowGoogl As System.Windows.Forms.Label
    Friend WithEvents Lblpinkblank As System.Windows.Forms.Label
    Friend WithEvents lblhotSpot As System.Windows.Forms.Label
    Friend WithEvents lblGreenStar As System.Windows.Forms.Label
    Friend WithEvents lblGreenP As System.Windows.Forms.Label
    Friend WithEvents lblBliuB As System.Windows.Forms.Label
    Friend WithEvents lblRemder As System.Windows.Forms.Label
    Friend WithEvents lblCretedU As System.Windows.Forms.Label
    Friend WithEvents GoogleSecondLabel As System.Windows.Forms.Label
    Friend WithEvents lblMulty As System.Windows.Forms.Label
    Friend WithEvents lblSignW As System.Windows.Forms.Label
    Friend WithEvents picPalVert As System.Windows.Forms.PictureBox
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents HSTrace As System.Windows.Forms.HScrollBar
    Friend WithEvents lblTraceStyle As System.Windows.Forms.Label
    Friend WithEvents HorizontalGridLabel As System.Windows.Forms.Label
    Friend WithEvents labCur1 As System.Windows.Forms.Label
    Friend WithEvents labCur2 As System.Windows.Forms.Label
    Friend WithEvents ReverseNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblSoftR As System.Windows.Forms.Label
    Friend WithEvents lblLineStTransporent As System.Windows.Forms.Label
    Friend WithEvents lblScanM_clon As System.Windows.Forms.Label
    Friend WithEvents lblDotStyle As System.Windows.Forms.Label
    Friend WithEvents lblBStyle As System.Windows.Forms.Label
    Friend WithEvents ShowNameLabel As System.Windows.Forms.Label
    Friend WithEvents lblTrailHeadName As System.Windows.Forms.Label
    Friend WithEvents lblTrailL As System.Windows.Forms.Label
    Friend WithEvents lblElevationG As System.Windows.Forms.Label
    Friend WithEvents lblTrailH As System.Windows.Forms.Label
    Friend WithEvents lblPart1 As System.Windows.Forms.Label
    Friend WithEvents lblPart2 As System.Windows.Forms.Label
    Friend WithEvents lblPart3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GOffsetTimer As System.Windows.Forms.Timer
    Friend WithEvents lblDoDepth As System.Windows.Forms.Label
    Friend WithEvents tmrDepth As System.Windows.Forms.Timer
    Friend WithEvents lblDistCalc As System.Windows.Forms.Label
    Friend WithEvents tmrDoDist As System.Windows.Forms.Timer
    Friend WithEvents lblUserMarker As System.Windows.Forms.Label
    Friend WithEvents lblOpenGof As Label
    Friend WithEvents lblShowAscan As Label
End Class
End Namespace
