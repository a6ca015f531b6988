' Declares entry points into DD32.DLL, the fixed-size record they exchange, and an interface for
' zip archive work. Callers fill a Dd32Record, often the shared CurrentRecord, and pass it ByRef,
' so the native side can read it and write results back into the same copy. DD32VB and
' DD32VBString bind the same native export, one sending a byte array and the other a string.
' SetLastError means the Win32 error code can be read with Marshal.GetLastWin32Error right after
' any of these calls.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Namespace App
''' <summary>
''' Implementations either extract an archive into a folder or add files matching a mask, optionally
''' recursing, to an archive, and report the outcome as a Boolean.
''' </summary>
Interface IZipArchiver

    Function ExtractFilesFromZip(ByVal zipFilename As String, ByVal destFolder As String, ByVal password As String) As Boolean

    Function AddFilesToZip(ByVal zipFilename As String, ByVal sourceFolder As String, ByVal fileMask As String, ByVal recursive As Boolean, ByVal password As String) As Boolean

End Interface

Module Dd32Native
    ''' <summary>
    ''' Four results come back through the ByRef Int32 arguments, so the caller must pass variables,
    ''' not constants or expressions, and the return value is separate from them.
    ''' </summary>
    <DllImport("DD32.DLL", EntryPoint:="GetAlgVars", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function GetAlgVars(ByRef varA As Int32, ByRef varB As Int32, ByRef varC As Int32, ByRef varD As Int32) As Int32
    End Function

    <DllImport("DD32.DLL", EntryPoint:="DD32", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function DD32(ByRef record As Dd32Record) As Int32
    End Function

    <DllImport("DD32.DLL", EntryPoint:="DD32VB", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function DD32VB(ByRef record As Dd32Record, ByVal data As Byte()) As Int32
    End Function

    ''' <summary>
    ''' VBByRefStr hands native code a writable ANSI copy of the string and copies the contents back
    ''' afterwards, so the string should already be long enough for anything the call writes.
    ''' </summary>
    <DllImport("DD32.DLL", EntryPoint:="DD32VB", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Function DD32VBString(ByRef record As Dd32Record, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef text As String) As Int32
    End Function

    ''' <summary>
    ''' Pack:=1 removes padding and Size:=512 fixes the marshalled size at 512 bytes, so adding,
    ''' removing, reordering or resizing a field moves every later offset the native code reads.
    ''' Each ByValTStr field is a fixed block of SizeConst ANSI bytes that ends in a null, so it
    ''' keeps at most SizeConst minus one characters: RecordShortName keeps 3 and RecordDescription
    ''' keeps 255.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, Size:=512)>
    Public Structure Dd32Record
        Public RecordType As Byte
        Public RecordFlags As Byte
        Public RecordStatus As Byte
        Public RecordMode As Byte
        Public RecordLevel As Byte
        Public RecordCode As Short
        Public RecordSubType As Byte
        Public RecordSource As Byte
        Public RecordChannel As Byte
        Public RecordPriority As Byte
        Public RecordGroup As Byte
        Public RecordFormat As Byte
        <VBFixedString(4), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=4)>
        Public RecordShortName As String
        Public RecordVersion As Byte
        Public RecordRevision As Byte
        Public RecordTimestamp As UInteger
        Public RecordCount As Short
        <VBFixedString(9), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=9)>
        Public RecordDate As String
        <VBFixedString(13), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=13)>
        Public RecordTime As String
        Public RecordUnitCode As UShort
        Public RecordEnabled As Byte
        Public RecordLocked As Byte
        Public RecordIndex As Short
        Public RecordSize As Integer
        <VBFixedString(256), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public RecordDescription As String
        Public RecordWidth As Short
        Public RecordHeight As Short
        Public RecordFlagA As Byte
        Public RecordFlagB As Byte
        Public RecordFlagC As Byte
        Public RecordFlagD As Byte
        Public RecordOffset As Integer
        Public RecordLeft As Short
        Public RecordTop As Short
        Public RecordLimit As Integer
        Public RecordShortValue As Short
        Public RecordTotal As Integer
        Public RecordMark As Byte
        Public RecordStartPos As Integer
        Public RecordEndPos As Integer
        Public RecordMinValue As Integer
        Public RecordMaxValue As Integer
        Public VarBlockA As Integer
        Public VarBlockB As Integer
        Public VarBlockC As Integer
        Public VarBlockD As Integer
        Public RecordExtraA As Integer
        Public RecordExtraB As Integer
        <VBFixedString(132), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=132)>
        Public RecordNotes As String
    End Structure

    ''' <summary>
    ''' Shared record instance; because the functions take it ByRef, native calls update this one
    ''' copy in place.
    ''' </summary>
    Public CurrentRecord As Dd32Record
End Module
End Namespace
