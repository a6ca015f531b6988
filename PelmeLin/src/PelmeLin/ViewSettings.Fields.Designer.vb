Namespace PelmeLin
Partial Class ViewSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents ColorSelector As System.Windows.Forms.ColorDialog
    Friend WithEvents RadioScanZero As System.Windows.Forms.CheckBox
    Friend WithEvents txtScansBscan As System.Windows.Forms.TextBox
    Friend WithEvents lblScM As System.Windows.Forms.Label
    Friend WithEvents MainTabs As System.Windows.Forms.TabControl
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtEnd As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtStart As System.Windows.Forms.TextBox
    Friend WithEvents rbSamp As System.Windows.Forms.RadioButton
    Friend WithEvents rbTime As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents rbTr As System.Windows.Forms.RadioButton
    Friend WithEvents rbPad As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioScaleA As System.Windows.Forms.RadioButton
    Friend WithEvents RadioScaleT As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbFE As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents rbFull As System.Windows.Forms.RadioButton
    Friend WithEvents rbFast As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbAver As System.Windows.Forms.RadioButton
    Friend WithEvents rbPeakH As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rbXlog As System.Windows.Forms.RadioButton
    Friend WithEvents rbXLin As System.Windows.Forms.RadioButton
    Friend WithEvents txtUndoRedo As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtW_Separation As System.Windows.Forms.TextBox
    Friend WithEvents _previewBox As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtW_Ampl As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnBackWiggColor As System.Windows.Forms.Button
    Friend WithEvents pbW_l As System.Windows.Forms.PictureBox
    Friend WithEvents pbW_b As System.Windows.Forms.PictureBox
    Friend WithEvents btnWl As System.Windows.Forms.Button
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtPr As System.Windows.Forms.TextBox
    Friend WithEvents cmbChop As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnView3 As System.Windows.Forms.RadioButton
End Class
End Namespace
