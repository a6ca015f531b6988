' Picks one of two Google Earth report routines from the number shown in lblSoftR.
Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub GoogleEarthRep()
        Dim z As Single
        z = CSng(lblSoftR.Text)
        ' A value of 5.9 or more runs the NMEA-format routine, and a lower value such as 5.8 runs
        ' the old-format one.
        If z >= 5.9 Then
            Call GoogleEarthRepNMEAFormat()
        Else
            Call GoogleEarthRepOldFormat()
        End If
    End Sub

End Class
End Namespace
