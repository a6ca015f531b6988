Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbLayerOff As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRaiseLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnDeletelayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAddLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents RemoveSection_b As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnViewL As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents OnlyLayersT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitWindowT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowProfileT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayersSettings_b As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnon As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmbLayersN As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents HorizontalCropButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnShowA As System.Windows.Forms.ToolStripButton
    Friend WithEvents HorCropToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbTraceInf As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblCurTrace As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnDelAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents lsthyp_samplNr As System.Windows.Forms.ListBox
    Friend WithEvents tsDeletObject As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tspDepth As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents DepthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TraceViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MeasureDistanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Velocity As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Private WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Private WithEvents Button3 As Infragistics.Win.Misc.UltraButton
    Private WithEvents UltraButton2 As Infragistics.Win.Misc.UltraButton
    Private WithEvents UltraButton1 As Infragistics.Win.Misc.UltraButton
    Private WithEvents btnSet As Infragistics.Win.Misc.UltraButton
    Private WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents Button2 As Infragistics.Win.Misc.UltraButton
    Private WithEvents txtWidth As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Private WithEvents UltraLabel4 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents AmplitudeTrackBar As Infragistics.Win.UltraWinEditors.UltraTrackBar
    Private WithEvents UltraLabel32 As Infragistics.Win.Misc.UltraLabel
End Class
End Namespace
