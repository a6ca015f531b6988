Namespace PelmeLin
''' <summary>The MDI child that shows a PDF document: the callers Navigate wbDocument to the file.</summary>
Public Class LoadPDF
    Inherits System.Windows.Forms.Form

    Friend WithEvents wbDocument As New WebBrowser With {.Dock = DockStyle.Fill}

    Public Sub New()
        ClientSize = New Size(800, 600)
        Controls.Add(wbDocument)
    End Sub
End Class
End Namespace
