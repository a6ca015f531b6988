Namespace PelmeLin
Partial Class dlgPDF
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PageProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbF As System.Windows.Forms.ComboBox
    Friend WithEvents cmbO As System.Windows.Forms.ComboBox
    Friend WithEvents lblGRuller As System.Windows.Forms.Label
    Friend WithEvents lblW_Spn As System.Windows.Forms.Label
    Friend WithEvents lblW_Sck As System.Windows.Forms.Label
    Friend WithEvents lblW_Skp As System.Windows.Forms.Label
    Friend WithEvents lblW_Ch As System.Windows.Forms.Label
    Friend WithEvents WidthUnitLabel As System.Windows.Forms.Label
    Friend WithEvents lblSamp As System.Windows.Forms.Label
    Friend WithEvents lblMaxBy As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblHeder As System.Windows.Forms.Label
    Friend WithEvents lblFooter As System.Windows.Forms.Label
    Friend WithEvents lblSaveFile As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPDFName As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lsta_hep As System.Windows.Forms.ListBox
    Friend WithEvents HepTargetList As System.Windows.Forms.ListBox
    Friend WithEvents cmbRes As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents rbAll As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.TextBox
    Friend WithEvents rbFomTo As System.Windows.Forms.RadioButton
    Friend WithEvents rbCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents rbBanner As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents DirectoryBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents lblDrawing As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btnLogo As System.Windows.Forms.Button
    Friend WithEvents picLogoXL As System.Windows.Forms.PictureBox
    Friend WithEvents picRealLogo As System.Windows.Forms.PictureBox
    Friend WithEvents PdfOpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chShowLogo As System.Windows.Forms.CheckBox

    Private Property BendPointsO As Object

End Class
End Namespace
