Option Explicit On

Imports System.Resources
Imports System
Imports System.Timers
Imports Microsoft.VisualBasic
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree


Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Structure NativeMessage
        Public Hwnd As Integer
        Public Message As Integer
        Public WParam As Integer
        Public LParam As Integer
        Public Time As Integer
        ''' <summary>
        ''' Pt is a structure held by value, so copying a NativeMessage copies its point
        ''' too.
        ''' </summary>
        Public Pt As NativePoint
    End Structure

    Private Structure NativePoint
        Public X As Integer
        Public Y As Integer
    End Structure

End Class


Public Class WinOwnervb

  'Types of Owner Data to Retrieve
  Public Enum OwnerDataType_Enum
    User
    Organization
  End Enum

  'Registry constants
  Const SUBKEY_Current As String = "SOFTWARE\Microsoft\Windows\CurrentVersion"
  Const SUBKEY_NT As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion"
  Const REGISTRY_User As String = "RegisteredOwner"
  Const REGISTRY_Organization As String = "RegisteredOrganization"

  ''' <summary>Returns Owner Data depending on the registry key passed in</summary>
  ''' <param name="Type">Type is the type of data to retrieve...</param>
  Public Function GetOwnerData(ByVal Type As OwnerDataType_Enum) As String
    'Open the registry
    Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
    Dim ReturnString As String = ""
    ' Only NT and 9x platforms open a key; on any other platform RegKey stays Nothing and the
    ' function returns an empty string.
    Select Case Environment.OSVersion.Platform
      'Windows NT
      Case System.PlatformID.Win32NT
        ' OpenSubKey opens read-only and gives Nothing if the key is missing, which the check
        ' below relies on.
        RegKey = Registry.LocalMachine.OpenSubKey(SUBKEY_NT)
        'Windows 95-98
      Case System.PlatformID.Win32Windows
        RegKey = Registry.LocalMachine.OpenSubKey(SUBKEY_Current)
    End Select
    'If the regkey is good
    If Not RegKey Is Nothing Then
      'Get the data
      If Type = OwnerDataType_Enum.User Then
        ' GetValue returns Object; the "" default covers a missing value, and the assignment
        ' converts it to String implicitly.
        ReturnString = RegKey.GetValue(REGISTRY_User, "")
      Else
        ' Any Type other than User reads the organization value.
        ReturnString = RegKey.GetValue(REGISTRY_Organization, "")
      End If
      'Close the regkey
      RegKey.Close()
    End If
    Return ReturnString
  End Function

End Class

End Namespace
