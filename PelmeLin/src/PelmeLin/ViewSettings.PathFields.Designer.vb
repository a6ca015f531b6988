Namespace PelmeLin
Partial Class ViewSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox26 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton15 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton16 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton17 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents rbDist As System.Windows.Forms.RadioButton
    Friend WithEvents rbTraces As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents ShowGridCheck As System.Windows.Forms.CheckBox
    Friend WithEvents VisibleRangeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ReverseCheck As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents WidthRadio As System.Windows.Forms.RadioButton
    Friend WithEvents WidthRangeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents ConnectNearestCheck As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLang As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnView4 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents MarkerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents pbMarker_color As System.Windows.Forms.PictureBox
    Friend WithEvents MarkerColorButton As System.Windows.Forms.Button
    Friend WithEvents ShowMarkerRangeCheck As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox28 As System.Windows.Forms.GroupBox
    Friend WithEvents rbInten As System.Windows.Forms.RadioButton
    Friend WithEvents rbSolid As System.Windows.Forms.RadioButton
    Friend WithEvents btnLine As System.Windows.Forms.Button
    Friend WithEvents pbLine As System.Windows.Forms.PictureBox
    Friend WithEvents btnTraceBackColor As System.Windows.Forms.Button
    Friend WithEvents BackgroundColorBox As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents txtPDFPath As TextBox
    Friend WithEvents txtMacroPath As TextBox
    Friend WithEvents txtImagePath As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Button13 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents DirectoryBrowser As FolderBrowserDialog
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents txtLayerPath As TextBox
    Friend WithEvents Label23 As Label
End Class
End Namespace
