' Reads and writes single INI values through the Windows ANSI profile-string API. Callers pass the
' section, key and file path on each call, so no state is kept between calls.
Namespace App
Module IniFile

    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32

    Function ReadIniString(ByRef Section As String, ByRef KeyName As String, ByRef DefaultValue As String, ByRef FileName As String) As Object

        Dim temp As String
        ' The buffer is 255 NUL characters, and Len(temp) tells the API that capacity.
        temp = New String(Chr(0), 255)
        Dim size As Int32
        size = GetPrivateProfileString(Section, KeyName, DefaultValue, temp, Len(temp), FileName)
        ' The API writes the value, or DefaultValue when the key is missing, followed by a NUL, so
        ' cutting at the first NUL drops the unused padding.
        ReadIniString = Left(temp, InStr(temp, Chr(0)) - 1)
    End Function
    Function WriteIniString(ByRef Section As String, ByRef KeyName As String, ByRef Value As String, ByRef FileName As String) As Boolean

        Dim size As Int32
        ' Mono cannot marshal Nothing into the Declare's string; an unset value is written empty,
        ' which ReadIniString gives back as "" just as it would a missing key.
        If Value Is Nothing Then Value = ""
        size = WritePrivateProfileString(Section, KeyName, Value, FileName)
        ' The API returns zero on failure, so any nonzero result counts as success.
        WriteIniString = Not (size = 0)
    End Function

End Module
End Namespace
