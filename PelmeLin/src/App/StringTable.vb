Namespace App
''' <summary>
''' The program's own table of hidden strings. It decodes nothing: every id is given back as its
''' digits (CStr(id)), so DecodeString(77996) is "77996". No plain text stands in for any entry.
''' </summary>
Friend Module StringTable

    Public Function DecodeString(ByVal id As Integer) As String
        Return CStr(id)
    End Function

    Public Function GetString2(ByVal id As Integer) As String
        Return CStr(id)
    End Function

    ''' <summary>Resource strings read by id follow the same rule: the id's digits.</summary>
    Public Function LoadResString(ByVal id As Integer) As String
        Return CStr(id)
    End Function

End Module
End Namespace
