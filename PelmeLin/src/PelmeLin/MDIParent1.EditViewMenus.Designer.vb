Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RulerSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HeaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineTraceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WiggleTraceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UndoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SkipToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents JoinToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents FileNa As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SampleAmount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MaxAmount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DeleteDataFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmData As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddDataFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents FileSaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents tmRec As System.Windows.Forms.Timer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ColorSelector As System.Windows.Forms.ColorDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents BgrButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnGain As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSM As System.Windows.Forms.ToolStripButton
    Friend WithEvents SubDcButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbSurface As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsHyperbola As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbStack As System.Windows.Forms.ToolStripButton
    Friend WithEvents btLockP As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbMigr As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbBath As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbLayers As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbMacro As System.Windows.Forms.ToolStripButton
End Class
End Namespace
