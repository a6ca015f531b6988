' Empties the text of seven display items on the form in one call.
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the Text values change, and the assignments don't depend on each other, so their order
    ''' doesn't matter.
    ''' </summary>
    Public Sub CleaseStatusBar()

        tstTraceNr.Text = ""
        SampleAmount.Text = ""
        MaxAmount.Text = ""
        FileNa.Text = ""
        tstRange.Text = ""
        tstSamTrace.Text = ""
        tstTotDepth.Text = ""

    End Sub

End Class
End Namespace
