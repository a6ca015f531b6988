Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Private WithEvents Button1 As Infragistics.Win.Misc.UltraButton
    Private WithEvents lblFN As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Private WithEvents UltraButton3 As Infragistics.Win.Misc.UltraButton
    Private WithEvents UltraButton4 As Infragistics.Win.Misc.UltraButton
    Private WithEvents btnLDone As Infragistics.Win.Misc.UltraButton
    Private WithEvents btnLSet As Infragistics.Win.Misc.UltraButton
    Private WithEvents UltraLabel8 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents Button4 As Infragistics.Win.Misc.UltraButton
    Private WithEvents UltraLabel7 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraLabel6 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Private WithEvents UltraButton8 As Infragistics.Win.Misc.UltraButton
    Private WithEvents Button6 As Infragistics.Win.Misc.UltraButton
    Private WithEvents Button5 As Infragistics.Win.Misc.UltraButton
    Private WithEvents txtGain As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Private WithEvents txtApert As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Private WithEvents txtSpeed As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Private WithEvents UltraLabel13 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraLabel12 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraLabel11 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents UltraExplorerBarContainerControl6 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Private WithEvents ToolB As Infragistics.Win.UltraWinDock.UltraDockManager
    Private WithEvents _MDIParent1AutoHideControl As Infragistics.Win.UltraWinDock.AutoHideControl
    Private WithEvents WindowDockingArea3 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Private WithEvents DockableWindow1 As Infragistics.Win.UltraWinDock.DockableWindow
    Private WithEvents DockableWindow2 As Infragistics.Win.UltraWinDock.DockableWindow
    Private WithEvents WindowDockingArea1 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Private WithEvents _MDIParent1UnpinnedTabAreaTop As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Private WithEvents _MDIParent1UnpinnedTabAreaBottom As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Private WithEvents _MDIParent1UnpinnedTabAreaLeft As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Private WithEvents _MDIParent1UnpinnedTabAreaRight As Infragistics.Win.UltraWinDock.UnpinnedTabArea
    Private WithEvents WindowDockingArea4 As Infragistics.Win.UltraWinDock.WindowDockingArea
    Private WithEvents UltraFontNameEditor2 As Infragistics.Win.UltraWinEditors.UltraFontNameEditor
    Public WithEvents txtR As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Public WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Public WithEvents txtWidthL As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Public WithEvents UltraLabel10 As Infragistics.Win.Misc.UltraLabel
    Public WithEvents UltraLabel9 As Infragistics.Win.Misc.UltraLabel
    Private WithEvents SpeedTrackBar As Infragistics.Win.UltraWinEditors.UltraTrackBar
    Public WithEvents treeFiles As Infragistics.Win.UltraWinTree.UltraTree
    Public WithEvents TreeView As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
End Class
End Namespace
