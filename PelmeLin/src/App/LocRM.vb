Namespace App
''' <summary>
''' The localized resource strings read by name (KML template parts). Like StringTable, it
''' gives back the key as given; no resource text is written in its place.
''' </summary>
Friend Module LocRM

    Public Function GetString(ByVal name As String) As String
        Return name
    End Function

End Module
End Namespace
