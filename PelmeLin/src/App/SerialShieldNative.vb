' Declares the native entry points of SerialShield.dll, with strings marshalled as ANSI, next to
' module-level fields for licensing state such as activation, registration, trial days and an
' error code. Because it is a Friend module, its members can be used unqualified anywhere in the
' assembly, so these fields act as shared global state.
Namespace App
Friend Module SerialShieldNative
    ''' <summary>
    ''' A plain field, False until assigned; nothing in this module sets any of these fields.
    ''' </summary>
    Public IsActivated As Boolean
    Public IsRegistered As Boolean
    Public CachedLicenseInfo As String
    Public IsInitialized As Boolean
    Public ApplicationName As String
    Public TrialDays As Short
    Public LicenseCount As Short
    Public AntiDebugEnabled As Boolean
    Public ErrorCode As Short
    Public Declare Ansi Function GetMachineID Lib "SerialShield.dll" () As String
    Public Declare Ansi Function SS_LicenseInfo Lib "SerialShield.dll" () As String
    Public Declare Ansi Function SS_TrialMode Lib "SerialShield.dll" () As Integer
    Public Declare Ansi Function SS_GetUserName Lib "SerialShield.dll" () As String
    Public Declare Ansi Function SS_GetUserKey Lib "SerialShield.dll" () As String
    Public Declare Ansi Function SS_GetUserSerialID Lib "SerialShield.dll" () As String
    Public Declare Ansi Function TrialPeriodInfo Lib "SerialShield.dll" () As String
    ''' <summary>
    ''' Every parameter is ByRef, so any value the native side writes back to one of these strings
    ''' is visible to the caller after the call.
    ''' </summary>
    Public Declare Ansi Function SS_IServer Lib "SerialShield.dll" (ByRef host As String, ByRef page As String, ByRef product As String, ByRef user As String, ByRef serial As String, ByRef extra As String) As Integer
    Public Declare Ansi Function SSUser Lib "SerialShield.dll" (ByRef user As String, ByRef key As String, ByRef product As String) As Integer
    Public Declare Ansi Function TripleDESEncrypt Lib "SerialShield.dll" (ByRef text As String, ByRef key As String) As String
    Public Declare Ansi Function TripleDESDecrypt Lib "SerialShield.dll" (ByRef text As String, ByRef key As String) As String
    Public Declare Ansi Sub SetApplicationInfo Lib "SerialShield.dll" (ByRef appName As String, ByRef appVersion As String)
    Public Declare Ansi Sub Antidebugging Lib "SerialShield.dll" ()
    Public Declare Ansi Sub AntiMonitors Lib "SerialShield.dll" ()
    ''' <summary>
    ''' Boolean returns are marshalled by default as a four-byte Win32 BOOL, where any nonzero value
    ''' reads as True.
    ''' </summary>
    Public Declare Ansi Function SS_TrialExpired Lib "SerialShield.dll" () As Boolean
    Public Declare Ansi Function SS_RemoveKey Lib "SerialShield.dll" () As Boolean
    Public Declare Ansi Sub SS_DefaultKey Lib "SerialShield.dll" (ByRef serial As String, ByRef key As String, ByRef product As String)
    Public Declare Ansi Function SS_IsUnlocked Lib "SerialShield.dll" () As Boolean
    Public Declare Ansi Sub SS_Initialize Lib "SerialShield.dll" ()
    Public Declare Ansi Sub SS_R Lib "SerialShield.dll" (ByRef value As String, ByRef key As String)
End Module
End Namespace
