Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents SurfaceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LokalPeaksToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MigrationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MacroToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NormalizationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DewowToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ReverseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CropToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FormatToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FiltersToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BackgroundToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GaineToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents tsLayers As ToolStripMenuItem
    Friend WithEvents BatchToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TileVerticalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TileHorizontalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CascadeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CloseAllToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Create3DProjectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WindowsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Create3DToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PaletteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuLayers As ToolStripMenuItem
    Friend WithEvents ZoomToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AnalysisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FFTToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FullToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PartialToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DcLimitList As Windows.Forms.ListBox
    Friend WithEvents lstSpeedL As Windows.Forms.ListBox
    Friend WithEvents lstY2 As Windows.Forms.ListBox
    Friend WithEvents ToolTip1 As Windows.Forms.ToolTip
    Friend WithEvents lstY1 As Windows.Forms.ListBox
    Friend WithEvents lstX2 As Windows.Forms.ListBox
    Friend WithEvents SaveDialog As Windows.Forms.SaveFileDialog
    Friend WithEvents btnHColor As Windows.Forms.Button
    Friend WithEvents btnLineColor As Windows.Forms.Button
    Friend WithEvents LeftDataGrid As Windows.Forms.DataGridView
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents RdpLabel As Windows.Forms.Label
    Friend WithEvents ImageList1 As Windows.Forms.ImageList
    Private WithEvents UltraFormattedTextEditor1 As Infragistics.Win.FormattedLinkLabel.UltraFormattedTextEditor
End Class
End Namespace
