Namespace PelmeLin
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents lblBits As System.Windows.Forms.Label
    Friend WithEvents lblSampl As System.Windows.Forms.Label
    Friend WithEvents lblLPIIR As System.Windows.Forms.Label
    Friend WithEvents lblHPIIR As System.Windows.Forms.Label
    Friend WithEvents lblAmScans As System.Windows.Forms.Label
    Friend WithEvents lblSampRate As System.Windows.Forms.Label
    Friend WithEvents lblDconst As System.Windows.Forms.Label
    Friend WithEvents lblRange As System.Windows.Forms.Label
    Friend WithEvents lblScanSec As System.Windows.Forms.Label
    Friend WithEvents txtText As System.Windows.Forms.TextBox
    Friend WithEvents lblStack As System.Windows.Forms.Label
    Friend WithEvents lblHPFR As System.Windows.Forms.Label
    Friend WithEvents lblLPFR As System.Windows.Forms.Label
    Friend WithEvents lblTempF As System.Windows.Forms.Label
    Friend WithEvents lblTempSize As System.Windows.Forms.Label
    Friend WithEvents lblIsFile As System.Windows.Forms.Label
    Friend WithEvents lblChan As System.Windows.Forms.Label
    Friend WithEvents lblmin_y As System.Windows.Forms.Label
    Friend WithEvents lblMaxB_y As System.Windows.Forms.Label
    Friend WithEvents lblSec As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblHour As System.Windows.Forms.Label
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents lblMonth As System.Windows.Forms.Label
    Friend WithEvents lblOpenFile As System.Windows.Forms.Label
    Friend WithEvents lblAmountP As System.Windows.Forms.Label
    Friend WithEvents lstGain As System.Windows.Forms.ListBox
    Friend WithEvents picAscan As System.Windows.Forms.PictureBox
    Friend WithEvents lblAscan As System.Windows.Forms.Label
    Friend WithEvents lblHS As System.Windows.Forms.Label
    Friend WithEvents picVit As System.Windows.Forms.PictureBox
    Friend WithEvents lblPlayBack As System.Windows.Forms.Label
    Friend WithEvents lblTsize As System.Windows.Forms.Label
    Friend WithEvents Ruler_Left As System.Windows.Forms.PictureBox
    Friend WithEvents G_Ruler As System.Windows.Forms.PictureBox
    Friend WithEvents lblScMet As System.Windows.Forms.Label
    Friend WithEvents lblRRuler As System.Windows.Forms.Label
    Friend WithEvents lblDRF As System.Windows.Forms.Label
    Friend WithEvents picPalette As System.Windows.Forms.PictureBox
    Friend WithEvents lblPalette As System.Windows.Forms.Label
    Friend WithEvents lblNoPath As System.Windows.Forms.Label
    Friend WithEvents lblW_l_c_B As System.Windows.Forms.Label
    Friend WithEvents lblW_l_c_R As System.Windows.Forms.Label
    Friend WithEvents lblW_l_c_G As System.Windows.Forms.Label
    Friend WithEvents lblW_b_c_B As System.Windows.Forms.Label
    Friend WithEvents lblW_b_c_G As System.Windows.Forms.Label

End Class
End Namespace
