Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbBatchSaving As System.Windows.Forms.ToolStripButton
    Friend WithEvents PointInfoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CoordinatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObjectsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MultiviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tstMultiview As System.Windows.Forms.ToolStripButton
    Friend WithEvents MarkerTools As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsObjects As System.Windows.Forms.ToolStripButton
    Friend WithEvents tstRange As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tstSamTrace As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tstTotDepth As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tstTraceNr As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents tbGooglE As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsTime2Dist As System.Windows.Forms.ToolStripButton
    Friend WithEvents SdfgsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GoogleEarthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RedObjectLabel As System.Windows.Forms.Label
    Friend WithEvents BlueObjectLabel As System.Windows.Forms.Label
    Friend WithEvents GreenObjectLabel As System.Windows.Forms.Label
    Friend WithEvents ArrowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents toolLayers As System.Windows.Forms.ToolStrip
    Friend WithEvents btnLayerColor As System.Windows.Forms.ToolStripButton
    Friend WithEvents VelocityLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtAmL As System.Windows.Forms.Label
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbLayerMode As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtSignalBred As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents cmbPhaseD As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents txtTraces As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents cmdFindL As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDone As System.Windows.Forms.ToolStripButton
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents btnLoadL As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnReporter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
