Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Public WithEvents utAngle As Infragistics.Win.UltraWinEditors.UltraTrackBar
    Friend WithEvents BAS1907 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sfBAS As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
