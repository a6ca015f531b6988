' Wraps the native dongle protection library. At run time it picks the 32-bit or 64-bit DLL entry
' point, declares the packed ProtectionBlock that is passed to that library by reference, and
' supplies helpers around the block. ReadShortText and ReadLongText read the block's fixed text
' fields back as zero-terminated ASCII. WriteStructToBytes, ReadStructFromBytes and WipeStruct
' move the block to and from raw bytes through a pinned array. The ReadEntry functions read fixed
' 578-byte records out of a byte buffer such as the one handed to GetNetUserList. ShowErrorMessage
' turns error numbers into message boxes.
Namespace App
Module DongleNative


    'DDProt.dll Definierte Modul-Konstanten
    'ModulType's
    Public Const LevelOne As Integer = 1
    ''' <summary>
    ''' The module type numbers run 1 to 7, matching the positive results described at the ProtCheck
    ''' declarations.
    ''' </summary>
    Public Const LevelTwo As Integer = 2
    Public Const LevelThree As Integer = 3
    Public Const LevelFour As Integer = 4
    Public Const LevelFive As Integer = 5
    Public Const LevelSix As Integer = 6  ' Das ist das Terminal-identifikations ELI
    Public Const LevelSeven As Integer = 7
    'ModulCaps
    Public Const FlagOne As Integer = 1
    ''' <summary>
    ''' Each of these values is a distinct power of two, so each occupies its own bit.
    ''' </summary>
    Public Const FlagTwo As Integer = 2
    Public Const FlagFour As Integer = 4
    Public Const FlagEight As Integer = 8
    Public Const FlagSixteen As Integer = 16
    Public Const FlagThirtyTwo As Integer = 32
    Public Const FlagSixtyFour As Integer = 64
    Public Const FlagOneTwentyEight As Integer = 128
    ''' <summary>
    ''' RecordOffset equals 256 in this power-of-two sequence, but the entry readers below use it as
    ''' a byte offset inside a record, once or twice.
    ''' </summary>
    Public Const RecordOffset As Integer = 256
    Public Const FlagFiveTwelve As Integer = 512
    Public Const BlockSize As Integer = 11584
    '
    'Definierte Version - Konstanten
    '
    Public Const NetworkType As String = "GPRS"
    Public Const RecordSize As Integer = 578


    'Definition der Typen, mit denen gearbeitet wird

    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)>
    Public Structure ProtectionBlock
        ''' <summary>
        ''' Pack:=1 removes all padding, so the fields follow each other byte for byte. Only
        ''' HandleValue changes size between 4 and 8 bytes, so the marshalled size of the block
        ''' differs between 32-bit and 64-bit processes.
        ''' </summary>
        Public StatusFlagA As Byte
        Public StatusFlagB As Byte
        Public StatusFlagC As Byte
        Public StatusFlagD As Byte
        Public SerialNumber As Integer
        Public UserCount As Integer
        Public MaxUsers As Integer
        Public ExpiryDate As Integer
        Public ReadCounter As Integer
        Public Checksum As UInteger
        Public Timestamp As Integer
        Public Reserved1 As Integer
        Public Reserved2 As Integer
        Public HandleValue As IntPtr
        ''' <summary>
        ''' DataBuffer, ShortText and LongText are marshalled inline as 256, 12 and 128 bytes. Each
        ''' array must hold exactly that many elements before marshalling to unmanaged memory.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=256), VBFixedArray(256)>
        Public DataBuffer() As Byte
        Public Reserved3 As Integer
        Public Reserved4 As Integer
        Public Reserved5 As Integer
        Public Reserved6 As Integer
        Public Reserved7 As Integer
        Public Reserved8 As Integer
        Public Reserved9 As Integer
        Public Reserved10 As Integer
        Public Reserved11 As Integer
        Public ErrorCode As Integer
        Public Reserved12 As Integer
        Public Reserved13 As Integer
        Public Reserved14 As Integer
        Public Reserved15 As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12), VBFixedArray(12)>
        Public ShortText() As Byte
        Public Reserved16 As UInteger
        Public Reserved17 As Integer
        Public Reserved18 As UInteger
        Public Reserved19 As Integer
        Public Reserved20 As Integer
        Public Reserved21 As Integer
        Public Reserved22 As Integer
        Public Reserved23 As Integer
        Public Reserved24 As UInteger
        Public Reserved25 As Integer
        Public Reserved26 As Integer
        Public Reserved27 As UInteger
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128), VBFixedArray(128)>
        Public LongText() As Byte
        Public Reserved28 As Integer
        Public Reserved29 As Integer
        Public Reserved30 As Integer
        Public Reserved31 As Integer
    End Structure


    'DDProt-Typen

    Public Declare Ansi Function ProtCheckX86 Lib "dpwin32.dll" Alias "DDProtCheck" (ByRef AInfo As ProtectionBlock, ByVal ABuf As Byte()) As Integer ' Ergebnis negative Fehler- (Modul nicht da) oder Modultype
    Public Declare Ansi Function ProtCheckX64 Lib "dpwin64.dll" Alias "DDProtCheck" (ByRef AInfo As ProtectionBlock, ByVal ABuf As Byte()) As Integer
    Public Declare Ansi Function GetNetUserListX86 Lib "dpwin32.dll" Alias "DDGetNetUserList" (ByRef CurrentName As String, ByRef NetHandle As Integer, ByVal AInfo As Byte(), ByVal ArrLen As Integer, ByRef MaxLen As Integer) As Integer
    Public Declare Ansi Function GetNetUserListX64 Lib "dpwin64.dll" Alias "DDGetNetUserList" (ByRef CurrentName As String, ByRef NetHandle As Integer, ByVal AInfo As Byte(), ByVal ArrLen As Integer, ByRef MaxLen As Integer) As Integer

    Public Function ProtCheck(ByRef Info As ProtectionBlock, ByVal ABuf As Byte()) As Integer
        ' IntPtr.Size is 4 only in a 32-bit process. Declare binds the DLL at the first call, so
        ' only the DLL that matches the process bitness is loaded.
        If (IntPtr.Size = 4) Then
            Return (ProtCheckX86(Info, ABuf))
        Else
            Return (ProtCheckX64(Info, ABuf))
        End If
    End Function
    ''' <summary>
    ''' CurrentName is ByVal here, so any value the native call writes back through its ByRef
    ''' parameter is not returned to the caller, whereas NetHandle and MaxLen are.
    ''' </summary>
    Public Function GetNetUserList(ByVal CurrentName As String, ByRef NetHandle As Integer, ByVal AInfo As Byte(), ByVal ArrLen As Integer, ByRef MaxLen As Integer) As Integer
        If (IntPtr.Size = 4) Then
            Return (GetNetUserListX86(CurrentName, NetHandle, AInfo, ArrLen, MaxLen))
        Else
            Return (GetNetUserListX64(CurrentName, NetHandle, AInfo, ArrLen, MaxLen))
        End If
    End Function
    ''' <summary>
    ''' Writes the ASCII bytes of S followed by a zero at index Ln into the block's DataBuffer. S
    ''' therefore needs at most 255 ASCII bytes to fit the 256-byte array.
    ''' </summary>
    Public Sub CopyStringIntoBuffer(ByVal Prot As ProtectionBlock, ByVal S As String) 'Up Cast aus einem String immer kleiner
        Dim I As Integer, Ln As Integer
        Dim Ascii As New System.Text.ASCIIEncoding
        Dim Buf() As Byte
        Buf = Ascii.GetBytes(S)
        Ln = Ascii.GetByteCount(S)
        For I = 0 To Ln - 1
            Prot.DataBuffer(I) = Buf(I)
        Next
        Prot.DataBuffer(Ln) = 0
    End Sub
    Public Function ReadShortText(ByVal Info As ProtectionBlock) As String
        Dim Ascii As New System.Text.ASCIIEncoding
        Dim I As Integer
        For I = 0 To 11
            If Info.ShortText(I) = 0 Then Exit For
        Next I
        ReadShortText = Ascii.GetString(Info.ShortText, 0, I)
    End Function
    Public Function ReadLongText(ByVal Info As ProtectionBlock) As String
        Dim Ascii As New System.Text.ASCIIEncoding
        Dim I As Integer
        For I = 0 To 127
            If Info.LongText(I) = 0 Then Exit For
        Next I
        ReadLongText = Ascii.GetString(Info.LongText, 0, I)
    End Function
    ''' <summary>
    ''' Boxes and pins Data, then copies its 4 bytes into Handle starting at StartIndex, in the
    ''' machine's native byte order. Handle needs at least StartIndex + 4 elements.
    ''' </summary>
    Public Sub ReadIntoBytes(ByVal Handle As Byte(), ByVal StartIndex As Integer, ByVal Data As Integer)
        Dim Pin As System.Runtime.InteropServices.GCHandle
        Dim DatPtr As IntPtr
        Pin = Runtime.InteropServices.GCHandle.Alloc(Data, Runtime.InteropServices.GCHandleType.Pinned)
        DatPtr = Pin.AddrOfPinnedObject()
        System.Runtime.InteropServices.Marshal.Copy(DatPtr, Handle, StartIndex, 4)
        Pin.Free()
    End Sub
    'Helfer-Funktionen
    'Helfer-Funktion um die Komplette Infoblock in ein Byte-Array zu schreiben
    Public Sub WriteStructToBytes(ByVal Info As ProtectionBlock, ByVal Buffer As Byte())
        Dim Pin As System.Runtime.InteropServices.GCHandle
        Dim HandlePtr As IntPtr
        Pin = Runtime.InteropServices.GCHandle.Alloc(Buffer, Runtime.InteropServices.GCHandleType.Pinned)
        HandlePtr = Pin.AddrOfPinnedObject()
        ' Buffer must be at least Marshal.SizeOf(ProtectionBlock) bytes long, because
        ' StructureToPtr writes the whole packed block at its start. False skips freeing any old
        ' contents at the target.
        System.Runtime.InteropServices.Marshal.StructureToPtr(Info, HandlePtr, False)
        Pin.Free()
    End Sub
    Public Sub ReadStructFromBytes(ByVal Buffer As Byte(), ByRef Info As ProtectionBlock)
        Dim Pin As System.Runtime.InteropServices.GCHandle
        Dim HandlePtr As IntPtr
        Pin = Runtime.InteropServices.GCHandle.Alloc(Buffer, Runtime.InteropServices.GCHandleType.Pinned)
        HandlePtr = Pin.AddrOfPinnedObject()
        ' Reads the packed layout from the start of the pinned Buffer into a new ProtectionBlock
        ' that replaces Info. Buffer must hold at least one full block.
        Info = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(HandlePtr, Info.GetType()), ProtectionBlock)
        Pin.Free()
    End Sub
    'Helfer-Funktion um den Block-Speicher zu Cleanen, erst Random Daten, dann alles auf 0
    Public Sub WipeStruct(ByRef Info As ProtectionBlock)
        Dim DatLen As Integer, I As Integer
        Dim Buffer() As Byte, RndGen As New System.Random
        ' DatLen is the marshalled size, which already includes the 256, 12 and 128 inline array
        ' bytes.
        DatLen = System.Runtime.InteropServices.Marshal.SizeOf(Info)
        ReDim Buffer(DatLen - 1)
        RndGen.NextBytes(Buffer)
        ' The random round trip comes first. The zero pass then runs, so when the sub returns
        ' every field of Info is zero.
        ReadStructFromBytes(Buffer, Info)
        For I = 0 To DatLen - 1 Step 1
            Buffer(I) = 0
        Next I
        ReadStructFromBytes(Buffer, Info)
    End Sub


    'Helfer-Function ASCIIZ-Strings in einem ByteArray lesen

    Public Function ReadEntryName(ByRef Buffer As Byte(), ByVal I As Integer) As String
        Dim P1 As Integer, J As Integer
        Dim Ascii As New System.Text.ASCIIEncoding
        P1 = I * RecordSize + 0
        For J = 0 To 255
            If Buffer(P1 + J) = 0 Then Exit For
        Next J
        ReadEntryName = Ascii.GetString(Buffer, P1, J)
    End Function

    Public Function ReadEntrySecondary(ByRef Buffer As Byte(), ByVal I As Integer) As String
        Dim P1 As Integer, J As Integer
        Dim Ascii As New System.Text.ASCIIEncoding
        ' The secondary field starts 256 bytes into the record, for example at 1156 + 256 = 1412
        ' for record 2, and holds up to 50 bytes.
        P1 = I * RecordSize + RecordOffset
        For J = 0 To 49
            If Buffer(P1 + J) = 0 Then Exit For
        Next J
        ReadEntrySecondary = Ascii.GetString(Buffer, P1, J)
    End Function
    Public Function ReadEntryTertiary(ByRef Buffer As Byte(), ByVal I As Integer) As String
        Dim P1 As Integer, J As Integer
        Dim Ascii As New System.Text.ASCIIEncoding
        ' The tertiary field follows at 256 + 50 = 306 bytes into the record, with up to 256
        ' bytes.
        P1 = I * RecordSize + RecordOffset + 50
        For J = 0 To 255
            If Buffer(P1 + J) = 0 Then Exit For
        Next J
        ReadEntryTertiary = Ascii.GetString(Buffer, P1, J)
    End Function
    Public Function ReadEntryCode(ByRef Buffer As Byte(), ByVal I As Integer) As String
        Dim P1 As Integer, J As Integer
        Dim Ascii As New System.Text.ASCIIEncoding
        ' The code field starts at 256 + 50 + 256 = 562 bytes into the record, and its 16 bytes
        ' end exactly at RecordSize 578.
        P1 = I * RecordSize + RecordOffset + 50 + RecordOffset
        ' As in the other readers, a field with no zero byte is read to its full width, here 16
        ' bytes.
        For J = 0 To 15
            If Buffer(P1 + J) = 0 Then Exit For
        Next J
        ReadEntryCode = Ascii.GetString(Buffer, P1, J)
    End Function


    ''' <summary>
    ''' The listed error numbers each show one fixed decoded text. Every case uses the same decoded
    ''' caption.
    ''' </summary>
    Public Sub ShowErrorMessage(ByVal Err As Integer, ByVal SubErr As Integer)
        Dim I As Integer
        I = Err
        Select Case I
            Case 401
                MsgBox(StringTable.DecodeString(8953), , StringTable.DecodeString(5326))
            Case 403
                MsgBox(StringTable.DecodeString(9008), , StringTable.DecodeString(5326))
            Case 404
                MsgBox(StringTable.DecodeString(9101), , StringTable.DecodeString(5326))
            Case 409
                MsgBox(StringTable.DecodeString(9194), , StringTable.DecodeString(5326))
            Case 410
                MsgBox(StringTable.DecodeString(9287), , StringTable.DecodeString(5326))

            Case 411
                MsgBox(StringTable.DecodeString(9380), , StringTable.DecodeString(5326))
            Case 413
                MsgBox(StringTable.DecodeString(9473), , StringTable.DecodeString(5326))

            Case 417
                MsgBox(StringTable.DecodeString(9566), , StringTable.DecodeString(5326))
            Case 423
                MsgBox(StringTable.DecodeString(9659), , StringTable.DecodeString(5326))
            Case 435
                MsgBox(StringTable.DecodeString(9752), , StringTable.DecodeString(5326))
            Case 922
                MsgBox(StringTable.DecodeString(9845), , StringTable.DecodeString(5326))

            Case Else
                ' Str puts a leading space before non-negative numbers, so Err 500 and SubErr 3
                ' are inserted as " 500" and " 3" between the decoded texts.
                MsgBox(StringTable.DecodeString(8656) & Str(Err) & StringTable.DecodeString(8749) & Str(SubErr) & StringTable.DecodeString(4852), , StringTable.DecodeString(5326))
        End Select
    End Sub

End Module
End Namespace
