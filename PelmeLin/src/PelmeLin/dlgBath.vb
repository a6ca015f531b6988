Namespace PelmeLin
Partial Public Class dlgBath

    Inherits System.Windows.Forms.Form

End Class
End Namespace
