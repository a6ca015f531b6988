' Shared application preferences: save and open tick stamps, an autosave switch, window size, and
' user, language, theme and profile names.
Namespace App
Module GeneralSettings

    Public LastSaveTicks As Long
    Public LastOpenTicks As Long
    Public AutoSave As Boolean
    Public WindowWidth As Int32
    Public WindowHeight As Int32
    Public UserName As String
    Public LanguageCode As String
    Public ThemeName As String
    Public ProfileName As String

End Module
End Namespace
