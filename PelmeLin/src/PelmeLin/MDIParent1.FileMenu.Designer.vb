Namespace PelmeLin
Partial Class MDIParent1
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtM As System.Windows.Forms.TextBox
    Friend WithEvents X1ListBox As System.Windows.Forms.ListBox
    Friend WithEvents RadiusList As System.Windows.Forms.ListBox
    Friend WithEvents T0List As System.Windows.Forms.ListBox
    Friend WithEvents PyList As System.Windows.Forms.ListBox
    Friend WithEvents DcList As System.Windows.Forms.ListBox
    Friend WithEvents lstSpeed As System.Windows.Forms.ListBox
    Friend WithEvents lstHypTrace As System.Windows.Forms.ListBox
    Friend WithEvents lsthepval_A As System.Windows.Forms.ListBox
    Friend WithEvents lsthepval_B As System.Windows.Forms.ListBox
    Friend WithEvents lsta_hep As System.Windows.Forms.ListBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents BHepList As System.Windows.Forms.ListBox
    Friend WithEvents lstHyp_amount As System.Windows.Forms.ListBox
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnLastG As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFastEndG As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbFramG As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbStopG As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbBackG As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFastBackG As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFirstG As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PDFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRecentFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsMenu As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
