Namespace PelmeLin
Partial Class dlgCreatePalette
    Inherits System.Windows.Forms.Form

    Friend WithEvents ColorSelector As System.Windows.Forms.ColorDialog
    Friend WithEvents ChannelCheck9 As System.Windows.Forms.CheckBox
    Friend WithEvents PaletteSwatch16 As System.Windows.Forms.PictureBox
    Friend WithEvents PaletteSwatch15 As System.Windows.Forms.PictureBox
    Friend WithEvents PaletteSwatch13 As System.Windows.Forms.PictureBox
    Friend WithEvents PaletteSwatch12 As System.Windows.Forms.PictureBox
    Friend WithEvents PaletteSwatch14 As System.Windows.Forms.PictureBox
    Friend WithEvents PaletteSwatch11 As System.Windows.Forms.PictureBox
    Friend WithEvents PaletteSwatch10 As System.Windows.Forms.PictureBox
    Friend WithEvents PaletteSwatch9 As System.Windows.Forms.PictureBox
    Friend WithEvents ChannelCheck7 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck6 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck16 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck15 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck14 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck13 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents picPalette As System.Windows.Forms.PictureBox
    Friend WithEvents cmbTransform As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ChannelCheck12 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck11 As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ChannelCheck10 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck8 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbColorsAm As System.Windows.Forms.ComboBox
    Friend WithEvents picTransform As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ChannelCheck4 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck3 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck2 As System.Windows.Forms.CheckBox
    Friend WithEvents ChannelCheck1 As System.Windows.Forms.CheckBox
    Friend WithEvents PaletteSwatch8 As System.Windows.Forms.PictureBox
    Friend WithEvents ChannelCheck5 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PaletteSwatch7 As System.Windows.Forms.PictureBox
End Class
End Namespace
