Namespace PelmeLin
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LayerLabel As Label
    Friend WithEvents SourcePicture As PictureBox
    Friend WithEvents picLayers As PictureBox
    Friend WithEvents Llayers As PictureBox
    Friend WithEvents Rlayers As PictureBox
    Friend WithEvents lblLayerFile As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents picLayerG As PictureBox
    Friend WithEvents lblAmountSteps_Time As Label
    Friend WithEvents lblShowGain As Label
    Friend WithEvents lblSurf As Label
    Friend WithEvents lblGCrop As Label
    Friend WithEvents lblUseAtltit As Label
    Friend WithEvents lblMaxAltitValue As Label
    Friend WithEvents txtStringD As TextBox
    Friend WithEvents txtMd As TextBox
    Friend WithEvents lblDrawing As Label
    Friend WithEvents lblString As Label
    Friend WithEvents tmrString As Timer
    Friend WithEvents lblNewString As Label
    Friend WithEvents lblUserMarkers As Label
    Friend WithEvents lblRealSampl As Label
    Friend WithEvents lblDrawGPS As Label
    Friend WithEvents lblDPI As Label
    Friend WithEvents PdfFileLabel As Label
    Friend WithEvents lblPDFO As Label
    Friend WithEvents lblPDFHeader As Label
    Friend WithEvents lblPDFFooter As Label
    Friend WithEvents lblSelIndex As Label
    Friend WithEvents BlueLabel As Label
    Friend WithEvents GreenLabel As Label
    Friend WithEvents RedLabel As Label
    Friend WithEvents ObjectLabel As Label
    Friend WithEvents OffsetGreenLabel As Label
    Friend WithEvents OffsetRedLabel As Label
    Friend WithEvents lblShOut As Label
    Friend WithEvents lblShapeInd As Label
    Friend WithEvents lblOutInd As Label
    Friend WithEvents lstEnd As ListBox
    Friend WithEvents lblRecMarkerUser As Label
    Friend WithEvents lblRecMarker As Label
    Friend WithEvents lblInMarker As Label
    Friend WithEvents MarkersStrip As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents DeleteMarkerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChangeTypeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents lblMinAltitValue As Label
    Friend WithEvents SecondRedLabel As Label

End Class
End Namespace
