Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents SolidToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DotsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DashToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnLineW As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsRender As System.Windows.Forms.ToolStripButton
    Friend WithEvents TransparencyDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents EllipseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RectangleToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsTanspProz As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents Transparency10MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency20MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency30MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency40MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency50MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency60MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency70MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency80MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Transparency90MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cboFont As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents btnBold As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtFSize As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents btnItalic As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtObLW As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsBorderNo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBorder As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTip3 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
End Class
End Namespace
