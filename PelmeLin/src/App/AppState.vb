' Holds project, export and status values as module-level fields shared across the App namespace;
' only the five status flags after IsDirty get explicit False initial values.
Namespace App
Module AppState
    Public ProjectPath As String
    Public ProjectFiles() As String
    Public ExportPath As String
    Public ExportFiles() As String
    Public LastMessage As String
    Public ActiveLayer As String
    Public IsDirty As Boolean
    Public IsLoaded As Boolean = False
    Public HasMarkers As Boolean = False
    Public IsBusy As Boolean = False
    Public IsLocked As Boolean = False
    Public IsReady As Boolean = False
    Public RangeStart As Long
    Public RangeEnd As Long
End Module
End Namespace
