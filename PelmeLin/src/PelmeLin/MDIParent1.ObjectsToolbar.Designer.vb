Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbStopMacro As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblRec As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lstMacro As System.Windows.Forms.ListBox
    Friend WithEvents CreateNewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tsEnvelope As System.Windows.Forms.ToolStripButton
    Friend WithEvents EnvelopeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveBatchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents MacroToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbTopogCorr As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResamplingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsResampling As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents TopographyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDep As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsLabPath As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pbSave As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents PrBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblPS As System.Windows.Forms.ToolStripLabel
    Friend WithEvents dlgSR As System.Windows.Forms.SaveFileDialog
    Friend WithEvents picColor As System.Windows.Forms.PictureBox
    Friend WithEvents picColor2 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsCallOutLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCallText As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCallShaps As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbnNone As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsObjectsOutlineType As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents LineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RectangleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CurvesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnObjColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents objRender As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsLineType As System.Windows.Forms.ToolStripSplitButton
End Class
End Namespace
