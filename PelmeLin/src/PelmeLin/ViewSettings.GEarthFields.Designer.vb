Namespace PelmeLin
Partial Class ViewSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents txtGEarth As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents SMaUOption As System.Windows.Forms.CheckBox
End Class
End Namespace
