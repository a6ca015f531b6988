' Picks one of two Google Earth line export routines from the number shown in lblSoftR.
Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Google Earth"

    Public Sub GoogleEarthRepLines()
        Dim sf As Single
        sf = CSng(lblSoftR.Text)
        ' A value of 5.9 or 6 takes the NMEA-format routine, and 5.8 takes the old one.
        If sf >= 5.9 Then
            GoogleEarthRepLinesNMEAFormat()
        Else
            GoogleEarthRepLinesOld()
        End If
    End Sub
#End Region

End Class
End Namespace
