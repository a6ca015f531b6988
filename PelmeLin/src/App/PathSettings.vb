' Shared folder paths for data, backups, temporary files and logs, unset until assigned.
Option Strict Off
Option Explicit On

Namespace App
Module PathSettings

    Public DataFolder As String
    Public BackupFolder As String
    Public TempFolder As String
    Public LogFolder As String

End Module
End Namespace
