Namespace PelmeLin
Partial Class CustomReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents chMax As System.Windows.Forms.CheckBox
    Friend WithEvents LengthCombo As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDataIndex As System.Windows.Forms.ComboBox
    Friend WithEvents DatumInd As System.Windows.Forms.ComboBox
    Friend WithEvents lstGridIndex As System.Windows.Forms.ListBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbWidth As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstColor As System.Windows.Forms.ListBox
    Friend WithEvents XYCheck As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chDist As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents TransCheck As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents LatLonCheck As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chTdif As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chThick As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents chDepth As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents TwtCheck As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents AmplitudeCheck As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents VelocityCheck As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents FolderBrowserDialog2 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents lblNoGPS As System.Windows.Forms.Label
    Friend WithEvents txtGoogDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents txtF As System.Windows.Forms.TextBox
    Friend WithEvents Report As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents SfasCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtMaxC As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtMinC As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents CmmCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbBoxLL As System.Windows.Forms.ComboBox
    Friend WithEvents NgrCheck As System.Windows.Forms.CheckBox
End Class
End Namespace
