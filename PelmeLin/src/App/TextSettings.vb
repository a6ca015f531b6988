' Shared text and layout settings for displays and exports: title, author, axis labels, font,
' format, export target, margins and font size. ShowGrid and ShowTree start False, so both stay
' off until set.
Option Strict Off
Option Explicit On

Namespace App
Module TextSettings

    Public DisplayTitle As String
    Public DisplayAuthor As String
    Public DisplayComment As String
    Public DisplayUnits As String
    Public DisplayLabelX As String
    Public DisplayLabelY As String
    Public DisplayFontName As String
    Public DisplayFormat As String
    Public ExportFileName As String
    Public ExportFolder As String
    Public ShowGrid As Boolean
    Public DefaultSuffix As String
    Public TextMarginLeft As Long
    Public TextMarginTop As Long
    Public TextFontSize As Short

    Public BaseDirectory As String
    Public ShowTree As Boolean

End Module
End Namespace
