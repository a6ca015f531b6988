Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents bnSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents ScanDisplayButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents btRulerSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbShowAscan1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFileInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DefToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents OpenNewFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbShowAscan2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbShowWiggle As System.Windows.Forms.ToolStripButton

    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UndoButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RedoButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbSkip As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStitch As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCut As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCrop As System.Windows.Forms.ToolStripButton
    Friend WithEvents tstNorma As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReverseFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPalette As System.Windows.Forms.ToolStripButton
    Friend WithEvents btZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPointInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCoordinats As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFFT As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VelocityAnalysisToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
