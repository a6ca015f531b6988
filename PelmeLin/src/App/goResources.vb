Namespace App
''' <summary>
''' The PDF dialog's resource strings, read by key (a control's Tag or a "dlgPDF[..]" name). Like
''' StringTable, it gives back the key as given; no resource text is written in its place.
''' </summary>
Friend Module goResources

    Public Function GetString(ByVal name As String) As String
        Return name
    End Function

End Module
End Namespace
