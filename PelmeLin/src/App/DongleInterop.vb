' Wraps a native dongle library that ships as separate 32-bit and 64-bit DLLs with the same entry
' points, and reads its dongle list into a text report. Each Declare pair maps one native export
' to two managed names. A private Call wrapper per export picks the matching DLL from the process
' pointer size at run time. BuildDongleReport fills fixed-size parallel buffers through the info
' call, decodes each fixed-width name record, and finally stores the first serial in the shared
' EncoderState. All user-facing text comes from StringTable.DecodeString by numeric index.
Imports System.Runtime.InteropServices

Namespace App
Friend Module DongleInterop
	''' <summary>
	''' Capacity of each parallel buffer handed to the info call; it is passed as maxEntries, which
	''' tells the native side it may fill this many records.
	''' </summary>
	Public Const MaxDongleEntries As Integer = 128
	''' <summary>
	''' Width in bytes of one name record in the flat name buffer; ReadEntryName indexes with a
	''' literal 9, so that literal and this constant must change together.
	''' </summary>
	Public Const RecordLength As Integer = 9
	''' <summary>
	''' BuildDongleReport compares entry types and modes against these codes; a value of 1 or 2
	''' selects a specific label, and any other value falls through to a default label.
	''' </summary>
	Public Const InfoKindFirst As Integer = 1
	Public Const InfoKindSecond As Integer = 2
	Public Const InfoKindThird As Integer = 3
	Public Const UpdateKindFirst As Integer = 1
	Public Const UpdateKindSecond As Integer = 2
	Public Const UpdateKindFourth As Integer = 4
	Public Const UpdateKindSeventh As Integer = 7
	Public Const UpdateKindSixth As Integer = 6
	Public Const FileModeFirst As Integer = 1
	Public Const FileModeSecond As Integer = 2
	Public Const ScopeFirst As Integer = 1
	Public Const ScopeSecond As Integer = 2
	Public Const ScopeFourth As Integer = 4
	Public Const ScopeSeventh As Integer = 7

	''' <summary>
	''' Arrays passed ByVal hand the native code a pointer to their first element, so it can write
	''' into them. String parameters are marshalled as ANSI because the Declare has no charset
	''' modifier. The return value is the call's status code, and BuildDongleReport treats 0 as
	''' success.
	''' </summary>
	Public Declare Function GetInfo Lib "DinkeyChange.dll" Alias "DCGetInfo" (ByVal command As Integer, ByVal flags As Integer, ByVal password As String, ByVal maxEntries As Integer, ByRef entryCount As Integer, ByVal entryTypes() As Integer, ByVal entryModes() As Integer, ByVal entryNames() As Byte, ByVal entrySerials() As UInteger, ByVal entryValues() As Integer) As Integer
	Public Declare Function GetDiagnosticInfo Lib "DinkeyChange.dll" Alias "DCGetDiagnosticInfo" (ByVal fileName As String) As Integer
	Public Declare Function DoUpdateCodeString Lib "DinkeyChange.dll" Alias "DCDoUpdateCodeString" (ByVal updateCode As String, ByRef updateResult As Integer, ByRef extendedError As Integer) As Integer
	Public Declare Function DoUpdateCodeFromFile Lib "DinkeyChange.dll" Alias "DCDoUpdateCodeFromFile" (ByVal fileName As String, ByRef updateResult As Integer, ByRef extendedError As Integer) As Integer
	Public Declare Function RestoreDinkeyFDLite Lib "DinkeyChange.dll" Alias "DCRestoreDinkeyFDLite" () As Integer
	Public Declare Function GetMachineId Lib "DinkeyChange.dll" Alias "DCGetMachineID" (ByRef machineId As UInteger, ByRef extendedError As Integer) As Integer
	Public Declare Function DownloadSoftwareKey Lib "DinkeyChange.dll" Alias "DCDownloadSoftwareKey" (ByVal machineId As UInteger, ByRef extendedError As Integer) As Integer


	''' <summary>
	''' Same exports bound to the 64-bit DLL; their signatures must stay identical to the 32-bit set
	''' because the Call wrappers forward arguments unchanged.
	''' </summary>
	Public Declare Function GetInfo64 Lib "DinkeyChange64.dll" Alias "DCGetInfo" (ByVal command As Integer, ByVal flags As Integer, ByVal password As String, ByVal maxEntries As Integer, ByRef entryCount As Integer, ByVal entryTypes() As Integer, ByVal entryModes() As Integer, ByVal entryNames() As Byte, ByVal entrySerials() As UInteger, ByVal entryValues() As Integer) As Integer
	Public Declare Function GetDiagnosticInfo64 Lib "DinkeyChange64.dll" Alias "DCGetDiagnosticInfo" (ByVal fileName As String) As Integer
	Public Declare Function DoUpdateCodeString64 Lib "DinkeyChange64.dll" Alias "DCDoUpdateCodeString" (ByVal updateCode As String, ByRef updateResult As Integer, ByRef extendedError As Integer) As Integer
	Public Declare Function DoUpdateCodeFromFile64 Lib "DinkeyChange64.dll" Alias "DCDoUpdateCodeFromFile" (ByVal fileName As String, ByRef updateResult As Integer, ByRef extendedError As Integer) As Integer
	Public Declare Function RestoreDinkeyFDLite64 Lib "DinkeyChange64.dll" Alias "DCRestoreDinkeyFDLite" () As Integer
	Public Declare Function GetMachineId64 Lib "DinkeyChange64.dll" Alias "DCGetMachineID" (ByRef machineId As UInteger, ByRef extendedError As Integer) As Integer
	Public Declare Function DownloadSoftwareKey64 Lib "DinkeyChange64.dll" Alias "DCDownloadSoftwareKey" (ByVal machineId As UInteger, ByRef extendedError As Integer) As Integer

	Private Function CallGetInfo(ByVal command As Integer, ByVal flags As Integer, ByVal password As String, ByVal maxEntries As Integer, ByRef entryCount As Integer, ByVal entryTypes() As Integer, ByVal entryModes() As Integer, ByVal entryNames() As Byte, ByVal entrySerials() As UInteger, ByVal entryValues() As Integer) As Integer
		' A 4-byte pointer means a 32-bit process, which can only load the 32-bit DLL; any other
		' size selects the 64-bit one. Loading the other build into this process would fail at the
		' first call.
		If IntPtr.Size = 4 Then
			Return GetInfo(command, flags, password, maxEntries, entryCount, entryTypes, entryModes, entryNames, entrySerials, entryValues)
		Else
			Return GetInfo64(command, flags, password, maxEntries, entryCount, entryTypes, entryModes, entryNames, entrySerials, entryValues)
		End If
	End Function

	Private Function CallGetDiagnosticInfo(ByVal fileName As String) As Integer
		If IntPtr.Size = 4 Then
			Return GetDiagnosticInfo(fileName)
		Else
			Return GetDiagnosticInfo64(fileName)
		End If
	End Function

	Private Function CallDoUpdateCodeString(ByVal updateCode As String, ByRef updateResult As Integer, ByRef extendedError As Integer) As Integer
		If IntPtr.Size = 4 Then
			Return DoUpdateCodeString(updateCode, updateResult, extendedError)
		Else
			Return DoUpdateCodeString64(updateCode, updateResult, extendedError)
		End If
	End Function

	Private Function CallDoUpdateCodeFromFile(ByVal fileName As String, ByRef updateResult As Integer, ByRef extendedError As Integer) As Integer
		If IntPtr.Size = 4 Then
			Return DoUpdateCodeFromFile(fileName, updateResult, extendedError)
		Else
			Return DoUpdateCodeFromFile64(fileName, updateResult, extendedError)
		End If
	End Function

	Private Function CallRestoreDinkeyFDLite() As Integer
		If IntPtr.Size = 4 Then
			Return RestoreDinkeyFDLite()
		Else
			Return RestoreDinkeyFDLite64()
		End If
	End Function

	Private Function CallGetMachineId(ByRef machineId As UInteger, ByRef extendedError As Integer) As Integer
		If IntPtr.Size = 4 Then
			Return GetMachineId(machineId, extendedError)
		Else
			Return GetMachineId64(machineId, extendedError)
		End If
	End Function

	Private Function CallDownloadSoftwareKey(ByVal machineId As UInteger, ByRef extendedError As Integer) As Integer
		If IntPtr.Size = 4 Then
			Return DownloadSoftwareKey(machineId, extendedError)
		Else
			Return DownloadSoftwareKey64(machineId, extendedError)
		End If
	End Function

	''' <summary>
	''' Extracts the name at entryIndex from the flat buffer, where each name starts at entryIndex *
	''' 9 and ends at the first zero byte or after 9 bytes, whichever comes first. For example,
	''' entryIndex 2 with bytes 65, 66, 0 at offsets 18 to 20 gives length 2, so offsets 18 and 19
	''' are decoded. A record with no zero byte yields all 9 bytes, decoded as ASCII.
	''' </summary>
	Private Function ReadEntryName(ByRef nameBytes() As Byte, ByVal entryIndex As Integer) As String
		Dim length As Integer
		Dim encoding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding()
		length = 0
		Do
			If nameBytes((entryIndex * 9) + length) = 0 Then Exit Do
			length = (length + 1)
		Loop Until length > 8
		Return encoding.GetString(nameBytes, entryIndex * 9, length)
	End Function

	''' <summary>
	''' Shows one message box per native status code. Each listed code or range has its own text,
	''' with 762 to 764 sharing one. Any other code shows both the code and the extended error
	''' number, and Str prefixes non-negative numbers with a space.
	''' </summary>
	Private Sub ShowDongleError(ByVal errorCode As Integer, ByVal extendedError As Integer)
		Dim code As Integer
		code = errorCode
		Select Case code
			Case 401
				MsgBox(StringTable.DecodeString(7139), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 409
				MsgBox(StringTable.DecodeString(7252), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 758
				MsgBox(StringTable.DecodeString(7382), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 759
				MsgBox(StringTable.DecodeString(7483), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 762 To 764
				MsgBox(StringTable.DecodeString(7600), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 765
				MsgBox(StringTable.DecodeString(7754), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 766
				MsgBox(StringTable.DecodeString(7904), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 767
				MsgBox(StringTable.DecodeString(8166), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 1905
				MsgBox(StringTable.DecodeString(8265), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 1907
				MsgBox(StringTable.DecodeString(8397), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case 1910
				MsgBox(StringTable.DecodeString(8531), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Case Else
				MsgBox(StringTable.DecodeString(8656) & Str(errorCode) & StringTable.DecodeString(8749) & Str(extendedError) & StringTable.DecodeString(4852), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
		End Select

	End Sub


	Public Sub BuildDongleReport()

		Dim typeText, modeText, nameText, report As String
		Dim result, index, entryCount As Integer

		' VB upper bounds make these arrays 129 elements and the name buffer 1153 bytes, one more
		' than the 128 records of 9 bytes promised through maxEntries.
		Dim entryTypes(MaxDongleEntries) As Integer
		Dim entryModes(MaxDongleEntries) As Integer
		Dim entryValues(MaxDongleEntries) As Integer
		Dim entryNames(MaxDongleEntries * RecordLength) As Byte
		Dim entrySerials(MaxDongleEntries) As UInteger

		' Command 3 and flags 6 are passed as literals with no password. On return, entryCount
		' holds how many leading elements of each array are valid.
		result = CallGetInfo(3, 6, Nothing, MaxDongleEntries, entryCount, entryTypes, entryModes, entryNames, entrySerials, entryValues)

		' Status 401 gets its own message and stops before any buffer is read; any other nonzero
		' status shows its number and also stops.
		If result = 401 Then
			MsgBox(StringTable.DecodeString(6734), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Exit Sub
		End If

		If result <> 0 Then
			MsgBox(StringTable.DecodeString(6488) & Str(result) & StringTable.DecodeString(6851), MsgBoxStyle.OkOnly, StringTable.DecodeString(5326))
			Exit Sub
		End If

		report = ""

		' Only the first entryCount elements are read; with a count of 0 the loop body never runs.
		For index = 0 To entryCount - 1

			If entryTypes(index) = InfoKindFirst Then
				typeText = StringTable.DecodeString(8786)
			Else
				typeText = StringTable.DecodeString(8793)
			End If

			If entryModes(index) = InfoKindFirst Then
				modeText = StringTable.DecodeString(8798)
			ElseIf entryModes(index) = InfoKindSecond Then
				modeText = StringTable.DecodeString(8807)
			Else
				modeText = StringTable.DecodeString(8816)
			End If

			nameText = ReadEntryName(entryNames, index)

			' Appends one line per entry, numbered from 1 with Str's leading space. Serials print
			' as unsigned through ToString, while values go through Str.
			report = report & Str(index + 1) & StringTable.DecodeString(8823) & typeText & StringTable.DecodeString(3773) & modeText & StringTable.DecodeString(8842) & entrySerials(index).ToString & StringTable.DecodeString(8885) & nameText _
				   & StringTable.DecodeString(8918) & Str(entryValues(index)) & StringTable.DecodeString(6616)

		Next

		' Element 0 is read whatever entryCount is. The unsigned serial is converted through its
		' decimal text, and since any UInteger fits in a Long, this conversion cannot overflow.
		EncoderState.Long01 = CLng(entrySerials(0).ToString)

	End Sub

End Module
End Namespace
