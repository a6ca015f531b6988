Namespace App
''' <summary>
''' Language-text ids used by the export dialogs and the main window. Each id stands as its own
''' key (digits or name); langT gives the key back as given, like StringTable, and
''' StatusMessages.Show2 looks it up in the language file.
''' </summary>
Friend Module LangTrans
    Public ReadOnly D1600 As String = "1600"
    Public ReadOnly D1601 As String = "1601"
    Public ReadOnly D1602 As String = "1602"
    Public ReadOnly D1603 As String = "1603"
    Public ReadOnly D1604 As String = "1604"
    Public ReadOnly D1606 As String = "1606"
    Public ReadOnly D1607 As String = "1607"
    Public ReadOnly D1608 As String = "1608"
    Public ReadOnly D1609 As String = "1609"
    Public ReadOnly D1610 As String = "1610"

    Public Const II_ENABLED_TO_DRAW As String = "II_ENABLED_TO_DRAW"
    Public Const II_CHECKING As String = "II_CHECKING"
    Public Const II_EXPORT_TO_GOOGLEEARTH As String = "II_EXPORT_TO_GOOGLEEARTH"
    Public Const II_NEME_OF_FILE As String = "II_NEME_OF_FILE"

    Public Function langT(ByVal id As String) As String
        Return id
    End Function

    ''' <summary>The GPS dialog's strings by number: the id's digits, like StringTable.</summary>
    Public Function MY_Strings(ByVal id As Integer) As String
        Return CStr(id)
    End Function

    ''' <summary>Gives the language text for a MY_Strings entry: the text as given.</summary>
    Public Function SS(ByVal text As String) As String
        Return text
    End Function
End Module
End Namespace
