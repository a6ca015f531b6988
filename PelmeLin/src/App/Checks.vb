' Runs a series of self-tests against native protection calls and reports each outcome in message
' boxes. Every test wipes a DongleNative.ProtectionBlock and stamps it with the letters D, R, I,
' S, its own marshalled size and a per-test number in ExpiryDate. It then passes the block, with
' an optional byte buffer, to ProtCheck and checks the returned Reserved15 and ErrorCode fields.
' The keyed variants call ToggleCrypt before and after ProtCheck to XOR-encrypt the block and then
' decrypt the reply, and some also pass the payload through ApplyCrypt. Tests return 0 on success,
' the nonzero ProtCheck code, or -1, and any runtime error jumps to an L0 handler that calls
' ReportLoadError; DumpEntries separately fetches and lists the network user table.
Imports System.Runtime.InteropServices

Namespace App
Module Checks

    ''' <summary>
    ''' Reads the pending error through Err.GetException, so it only makes sense inside an On Error
    ''' handler; every test calls it from its L0 label. A DllNotFoundException gets a platform hint,
    ''' and any other exception gets its own message text.
    ''' </summary>
    Public Sub ReportLoadError()
        If TypeOf Err.GetException Is DllNotFoundException Then
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so this picks the hint
            ' by the bitness the process is running with.
            If IntPtr.Size = 4 Then
                Dim Answer As MsgBoxResult = MsgBox( _
                    "The QLM SDK 3.0 Release has only 32-Bit DLL's available. " + ControlChars.NewLine + ControlChars.NewLine + _
                    "Please run this application on the x86 Platform.", MsgBoxStyle.OkOnly, _
                    "SDK Error")
            Else
                MsgBox( _
                    "The QLM SDK 3.0 Release has only 64-Bit DLL's available. " + ControlChars.NewLine + ControlChars.NewLine + _
                    "Please run this application on the AMD64 Platform.", MsgBoxStyle.OkOnly, _
                    "SDK Error")
            End If
        Else
            ' Any other exception lands here with its message appended, for example an index error
            ' raised inside the crypt helpers.
            MsgBox("An error occurred in the DLL File" + ControlChars.NewLine + _
                    "Additional information follows : " + Err.GetException.Message, MsgBoxStyle.OkOnly, "SDK Error")
        End If
    End Sub

    ''' <summary>
    ''' Plain sum of the eight inputs, used to check the echoed Reserved3 to Reserved10 values
    ''' against Reserved26; for the test inputs 1 through 8 the expected result is 36. Integer
    ''' addition is overflow-checked, so very large inputs would raise an error that the caller's
    ''' handler reports.
    ''' </summary>
    Private Function QHash( _
        c1 As Integer, c2 As Integer, c3 As Integer, c4 As Integer, _
        c5 As Integer, c6 As Integer, c7 As Integer, c8 As Integer) As Integer
        Return c1 + c2 + c3 + c4 + c5 + c6 + c7 + c8
    End Function


    ''' <summary>
    ''' Sends an unencrypted block with no payload and eight known inputs. It then checks the
    ''' version value, the ErrorCode flag and that Reserved26 holds the sum of the returned inputs.
    ''' </summary>
    Public Function RunNullTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock

        ' From here on any exception, including a missing native DLL on the first call, jumps to
        ' L0.
        On Error GoTo L0
        ' Clears the block first, so every field not set below is sent in its wiped state.
        Call DongleNative.WipeStruct(DRQ)

        ' Each test stamps the same four status letters and the block's marshalled size in
        ' SerialNumber; ExpiryDate gets a different number per test, 2 here.
        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S") : DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 2
        DRQ.ReadCounter = 0 : DRQ.Reserved11 = 1
        ' Known inputs 1 to 8; the check after the call expects QHash of them, 36, in Reserved26.
        DRQ.Reserved3 = 1 : DRQ.Reserved4 = 2 : DRQ.Reserved5 = 3 : DRQ.Reserved6 = 4
        DRQ.Reserved7 = 5 : DRQ.Reserved8 = 6 : DRQ.Reserved9 = 7 : DRQ.Reserved10 = 8

        ' Nothing is passed as the buffer because this test sends no payload.
        Dim Rtn As Integer = DongleNative.ProtCheck(DRQ, Nothing)
        ' Any nonzero return counts as failure. ShowErrorMessage gets the code plus Reserved12
        ' from the returned block, and the code itself is returned.
        If Rtn Then
            Call DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        ' Reserved15 must come back as exactly 11584, otherwise the test fails with -1.
        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Essential Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        ' A nonzero ErrorCode in the reply also fails the test.
        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        ' Hashes Reserved3 to Reserved10 as they come back from ProtCheck, so this passes only if
        ' those fields and Reserved26 agree after the call.
        If QHash(DRQ.Reserved3, DRQ.Reserved4, DRQ.Reserved5, DRQ.Reserved6, DRQ.Reserved7, DRQ.Reserved8, DRQ.Reserved9, DRQ.Reserved10) <> DRQ.Reserved26 Then
            MsgBox("The QLM SDK Essential Functions returned an unexpected Result", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If
        Return 0
' Shared error exit: reports the pending error and returns -1.
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Sends the ten bytes 0 to 9 in clear with ExpiryDate 3, Reserved1 set to 7 and Reserved2 set
    ''' to the buffer length. It then runs the version and ErrorCode checks.
    ''' </summary>
    Public Function RunTenByteTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock
        Dim Rtn As Integer
        Dim Data() As Byte = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 3 : DRQ.ReadCounter = 16
        ' Reserved2 carries the payload length, 10 for this array.
        DRQ.Reserved1 = 7 : DRQ.Reserved2 = Data.Length

        Rtn = DongleNative.ProtCheck(DRQ, Data)
        If Rtn Then
            DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Extended Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Same request shape as RunTenByteTest with ExpiryDate 4, but it starts from a zeroed buffer
    ''' and shows the first ten bytes after the call.
    ''' </summary>
    Public Function RunAndShowBytes() As Integer
        Dim DRQ As DongleNative.ProtectionBlock
        Dim Rtn As Integer
        ' Dim Data(10) declares indices 0 to 10, so the array and Reserved2 are 11 bytes long.
        Dim Data(10) As Byte

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 4 : DRQ.ReadCounter = 16
        DRQ.Reserved1 = 7 : DRQ.Reserved2 = Data.Length

        Rtn = DongleNative.ProtCheck(DRQ, Data)
        If Rtn Then
            DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Essential Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        ' Str puts a leading space before each non-negative number, so the values appear with two
        ' spaces between them.
        MsgBox("Data Returned : " & Str(Data(0)) & " " _
                    & Str(Data(1)) & " " _
                    & Str(Data(2)) & " " _
                    & Str(Data(3)) & " " _
                    & Str(Data(4)) & " " _
                    & Str(Data(5)) & " " _
                    & Str(Data(6)) & " " _
                    & Str(Data(7)) & " " _
                    & Str(Data(8)) & " " _
                    & Str(Data(9)), MsgBoxStyle.OkOnly, Nothing)
        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Makes two clear-text calls on the same ten-byte buffer, with ExpiryDate 5 and then 6, and
    ''' validates only the second reply.
    ''' </summary>
    Public Function RunTwoPassTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock
        Dim Rtn As Integer
        Dim Data() As Byte = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 5 : DRQ.ReadCounter = 16
        ' This test sets Timestamp to 1 and leaves Reserved1 unset, unlike the single-call payload
        ' tests.
        DRQ.Reserved2 = Data.Length : DRQ.Timestamp = 1

        Rtn = DongleNative.ProtCheck(DRQ, Data)
        If Rtn Then
            DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        ' Wiping here discards what the first reply wrote into the block, so only its return code
        ' is ever examined.
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 6 : DRQ.ReadCounter = 16
        DRQ.Reserved2 = Data.Length : DRQ.Timestamp = 1

        Rtn = DongleNative.ProtCheck(DRQ, Data)
        If Rtn Then
            DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Essential Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' XORs c1 through c6 and keeps the low 24 bits; for inputs 1 to 6 the result is 1 Xor 2 Xor 3
    ''' Xor 4 Xor 5 Xor 6 = 7.
    ''' </summary>
    Private Function HashAccumI( _
        c1 As Integer, c2 As Integer, c3 As Integer, c4 As Integer, _
        c5 As Integer, c6 As Integer, c7 As Integer, c8 As Integer) As Integer
        Dim Checksum As Integer = c1 Xor c2 Xor c3 Xor c4 Xor c5 Xor c6

        Checksum = Checksum And &HFFFFFF
        Return Checksum
    End Function

    ''' <summary>
    ''' Encrypts or decrypts the block in place with an RC4-like stream cipher keyed from UserCount
    ''' and MaxUsers. The struct is copied to bytes, bytes 16 onward are XORed with the keystream,
    ''' and the result is copied back. XOR is its own inverse, so a second call with the same two
    ''' key fields restores the bytes; the keyed tests rely on this when they call it before and
    ''' after ProtCheck.
    ''' </summary>
    Private Sub ToggleCrypt(ByRef DRQ As DongleNative.ProtectionBlock)
        Dim Index1 As Integer
        Dim Index2 As Integer
        Dim Offset1 As Integer
        Dim Offset2 As Integer
        Dim Crypt(255) As Byte
        Dim Permutat(255) As Byte
        Dim Temp As Byte

        ' An upper bound of SizeOf - 1 gives exactly one array byte per marshalled byte of the
        ' block.
        Dim DRQArray(Marshal.SizeOf(DRQ) - 1) As Byte

        ' The key fields are read from DRQ below, before the changed bytes are copied back, so the
        ' key always comes from the block as it was on entry.
        Call DongleNative.WriteStructToBytes(DRQ, DRQArray)

        ' Convert to Byte-Align Array
        For Index1 = 0 To 255 Step 8
            ' 32-Bit Values
            Call DongleNative.ReadIntoBytes(Crypt, Index1, DRQ.UserCount)
            ' Each 8-byte step holds UserCount at offset Index1 and MaxUsers at Index1 + 4, so the
            ' 256-byte key is those two values repeated 32 times.
            Call DongleNative.ReadIntoBytes(Crypt, Index1 + 4, DRQ.MaxUsers)
        Next

        ' Initialize Permutation Array
        For Index1 = 0 To 255
            ' Identity table 0 to 255, which the key then shuffles.
            Permutat(Index1) = CByte(Index1)
        Next

        ' Permutate Key Array
        Index2 = 0
        ' Key schedule like RC4's but with an extra +1. With a zero key byte at step 0, Index2 =
        ' (0 + 0 + 0 + 1) Mod 256 = 1, so entries 0 and 1 swap.
        For Index1 = 0 To 255
            ' Calc new Index Value
            Index2 = (Index2 + Permutat(Index1) + Crypt(Index1) + 1) Mod 256
            ' Swap Table Values
            Temp = Permutat(Index1)
            Permutat(Index1) = Permutat(Index2)
            Permutat(Index2) = Temp
        Next

        Index1 = 0 : Index2 = 0
        ' Highest byte index. The loop below covers bytes 16 through this one, so a block of N
        ' bytes consumes N - 16 keystream bytes.
        Dim DRQLength As Integer = Marshal.SizeOf(DRQ) - 1

        For Offset2 = 16 To DRQLength
            Index1 = (Index1 + 1) Mod 256
            ' The +1 here separates this stream from ApplyCrypt's, which adds 3, so the two
            ' transforms do not undo each other.
            Index2 = (Index2 + Permutat(Index1) + 1) Mod 256

            Temp = Permutat(Index1)
            Permutat(Index1) = Permutat(Index2)
            Permutat(Index2) = Temp

            ' CInt makes the addition Integer, so a sum of up to 511 is formed before Mod 256
            ' brings it back into table range.
            Offset1 = (CInt(Permutat(Index1)) + Permutat(Index2) + 1) Mod 256

            ' Only bytes from offset 16 up change; the first 16 bytes keep their clear values.
            DRQArray(Offset2) = DRQArray(Offset2) Xor Permutat(Offset1)
        Next

        ' Copies the transformed bytes back over the caller's block, which is passed ByRef.
        Call DongleNative.ReadStructFromBytes(DRQArray, DRQ)
    End Sub


    ''' <summary>
    ''' XORs the first Upperbound bytes of Data in place with a keystream built like ToggleCrypt's
    ''' from UserCount and MaxUsers, but with +3 in the index step. Calling it twice with the same
    ''' key fields restores the bytes. DRQ is ByVal and only read, and an Upperbound larger than
    ''' Data raises an index error that the calling test's handler reports.
    ''' </summary>
    Private Sub ApplyCrypt(DRQ As DongleNative.ProtectionBlock, Data() As Byte, Upperbound As Integer)
        Dim Index1 As Integer
        Dim Index2 As Integer
        Dim Offset1 As Integer
        Dim Offset2 As Integer
        Dim Crypt(255) As Byte
        Dim Permutat(255) As Byte

        ' Convert to Byte-Align Array
        For Index1 = 0 To 255 Step 8
            ' 32-Bit Values
            Call DongleNative.ReadIntoBytes(Crypt, Index1, DRQ.UserCount)
            Call DongleNative.ReadIntoBytes(Crypt, Index1 + 4, DRQ.MaxUsers)
        Next

        ' Initialize Permutation Array
        For Index1 = 0 To 255
            Permutat(Index1) = CByte(Index1)
        Next

        ' Permutate Key Array
        Index2 = 0
        Dim Temp As Byte
        For Index1 = 0 To 255
            ' Calc new Index Value
            Index2 = (Index2 + Permutat(Index1) + Crypt(Index1) + 1) Mod 256
            ' Swap Table Values
            Temp = Permutat(Index1)
            Permutat(Index1) = Permutat(Index2)
            Permutat(Index2) = Temp
        Next

        Index1 = 0 : Index2 = 0

        ' An Upperbound of 0 runs no iterations and leaves Data unchanged.
        For Offset2 = 0 To Upperbound - 1
            Index1 = (Index1 + 1) Mod 256
            Index2 = (Index2 + Permutat(Index1) + 3) Mod 256

            Temp = Permutat(Index1)
            Permutat(Index1) = Permutat(Index2)
            Permutat(Index2) = Temp

            Offset1 = (CInt(Permutat(Index1)) + Permutat(Index2) + 1) Mod 256

            Data(Offset2) = Data(Offset2) Xor Permutat(Offset1)
        Next
    End Sub

    ''' <summary>
    ''' Keyed form of the basic call: ExpiryDate 1, no payload, and the block encrypted before
    ''' ProtCheck and decrypted after. A text field of the reply is then compared with a stored
    ''' string.
    ''' </summary>
    Public Function RunKeyedTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)
        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S") : DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 1
        DRQ.ReadCounter = 0

        Call ToggleCrypt(DRQ)

        Dim Rtn As Integer = DongleNative.ProtCheck(DRQ, Nothing)

        ' This second pass comes before the return code is tested, so even on failure Reserved12
        ' is read from the block after it has gone through ToggleCrypt again.
        Call ToggleCrypt(DRQ)

        If Rtn Then
            Call DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Extended Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        ' Compares text read from the reply with a StringTable entry; a mismatch shows another
        ' stored message and fails with -1.
        If DongleNative.ReadShortText(DRQ) <> StringTable.DecodeString(6083) Then
            MsgBox(StringTable.DecodeString(6092), MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If
        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Same inputs and checks as RunNullTest, but with the block run through ToggleCrypt around
    ''' ProtCheck.
    ''' </summary>
    Public Function RunKeyedCheckTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S") : DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 2
        DRQ.ReadCounter = 0 : DRQ.Reserved11 = 1
        DRQ.Reserved3 = 1 : DRQ.Reserved4 = 2 : DRQ.Reserved5 = 3 : DRQ.Reserved6 = 4
        DRQ.Reserved7 = 5 : DRQ.Reserved8 = 6 : DRQ.Reserved9 = 7 : DRQ.Reserved10 = 8

        Call ToggleCrypt(DRQ)

        Dim Rtn As Integer = DongleNative.ProtCheck(DRQ, Nothing)

        Call ToggleCrypt(DRQ)

        If Rtn Then
            Call DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Extended Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        ' Runs on the block after the second ToggleCrypt, so Reserved3 to Reserved10 and
        ' Reserved26 are compared after that pass.
        If QHash(DRQ.Reserved3, DRQ.Reserved4, DRQ.Reserved5, DRQ.Reserved6, DRQ.Reserved7, DRQ.Reserved8, DRQ.Reserved9, DRQ.Reserved10) <> DRQ.Reserved26 Then
            MsgBox(StringTable.DecodeString(6201), MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If
        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Encrypted form of RunTenByteTest: the ten-byte payload goes through ApplyCrypt and the block
    ''' through ToggleCrypt before ProtCheck.
    ''' </summary>
    Public Function RunMaskedTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock
        Dim Rtn As Integer
        Dim Checksum As Integer
        Dim Data() As Byte = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 3 : DRQ.ReadCounter = 16
        DRQ.Reserved1 = 7 : DRQ.Reserved2 = Data.Length

        ' Keeps only the low 24 bits of each of Reserved3 to Reserved10 before they are sent; a
        ' field holding &H12345678 would become &H345678.
        DRQ.Reserved3 = DRQ.Reserved3 And &HFFFFFF
        DRQ.Reserved4 = DRQ.Reserved4 And &HFFFFFF
        DRQ.Reserved5 = DRQ.Reserved5 And &HFFFFFF
        DRQ.Reserved6 = DRQ.Reserved6 And &HFFFFFF
        DRQ.Reserved7 = DRQ.Reserved7 And &HFFFFFF
        DRQ.Reserved8 = DRQ.Reserved8 And &HFFFFFF
        DRQ.Reserved9 = DRQ.Reserved9 And &HFFFFFF
        DRQ.Reserved10 = DRQ.Reserved10 And &HFFFFFF

        Checksum = HashAccumI(DRQ.Reserved3, DRQ.Reserved4, DRQ.Reserved5, DRQ.Reserved6, DRQ.Reserved7, DRQ.Reserved8, DRQ.Reserved9, DRQ.Reserved10)

        ' The payload is encrypted before ToggleCrypt alters the block, so ApplyCrypt and
        ' ToggleCrypt both take their key from the same UserCount and MaxUsers values.
        Call ApplyCrypt(DRQ, Data, Data.Length)

        Call ToggleCrypt(DRQ)

        Rtn = DongleNative.ProtCheck(DRQ, Data)

        Call ToggleCrypt(DRQ)

        If Rtn Then
            Call DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Extended Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Encrypted form of RunAndShowBytes: the zeroed 11-byte buffer is sent without ApplyCrypt, and
    ''' the reply bytes go through ApplyCrypt before they are shown.
    ''' </summary>
    Public Function RunMaskedBytesTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock
        Dim Rtn As Integer
        Dim Checksum As Integer
        Dim Data(10) As Byte

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 4 : DRQ.ReadCounter = 16
        DRQ.Reserved1 = 7 : DRQ.Reserved2 = Data.Length

        DRQ.Reserved3 = DRQ.Reserved3 And &HFFFFFF
        DRQ.Reserved4 = DRQ.Reserved4 And &HFFFFFF
        DRQ.Reserved5 = DRQ.Reserved5 And &HFFFFFF
        DRQ.Reserved6 = DRQ.Reserved6 And &HFFFFFF
        DRQ.Reserved7 = DRQ.Reserved7 And &HFFFFFF
        DRQ.Reserved8 = DRQ.Reserved8 And &HFFFFFF
        DRQ.Reserved9 = DRQ.Reserved9 And &HFFFFFF
        DRQ.Reserved10 = DRQ.Reserved10 And &HFFFFFF

        Checksum = HashAccumI(DRQ.Reserved3, DRQ.Reserved4, DRQ.Reserved5, DRQ.Reserved6, DRQ.Reserved7, DRQ.Reserved8, DRQ.Reserved9, DRQ.Reserved10)

        Call ToggleCrypt(DRQ)

        Rtn = DongleNative.ProtCheck(DRQ, Data)

        Call ToggleCrypt(DRQ)

        If Rtn Then
            Call DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Essential Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        ' Saves Reserved16 from the reply into the shared EncoderState.Long01 before the payload
        ' is transformed; no other routine here writes that field.
        EncoderState.Long01 = DRQ.Reserved16

        ' Uses UserCount and MaxUsers from the block after the second ToggleCrypt as the key.
        Call ApplyCrypt(DRQ, Data, Data.Length)

        MsgBox("Data Returned : " & Str(Data(0)) & " " _
                    & Str(Data(1)) & " " _
                    & Str(Data(2)) & " " _
                    & Str(Data(3)) & " " _
                    & Str(Data(4)) & " " _
                    & Str(Data(5)) & " " _
                    & Str(Data(6)) & " " _
                    & Str(Data(7)) & " " _
                    & Str(Data(8)) & " " _
                    & Str(Data(9)), MsgBoxStyle.OkOnly, Nothing)
        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Encrypted two-pass test: the payload is encrypted before the first call, with ExpiryDate 5,
    ''' then sent again with ExpiryDate 6. The buffer goes through ApplyCrypt once more after the
    ''' second reply.
    ''' </summary>
    Public Function RunMixedTest() As Integer
        Dim DRQ As DongleNative.ProtectionBlock
        Dim Rtn As Integer
        Dim Checksum As Integer
        Dim Data() As Byte = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9}

        On Error GoTo L0
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 5 : DRQ.ReadCounter = 16
        DRQ.Reserved2 = Data.Length : DRQ.Timestamp = 1

        DRQ.Reserved3 = DRQ.Reserved3 And &HFFFFFF
        DRQ.Reserved4 = DRQ.Reserved4 And &HFFFFFF
        DRQ.Reserved5 = DRQ.Reserved5 And &HFFFFFF
        DRQ.Reserved6 = DRQ.Reserved6 And &HFFFFFF
        DRQ.Reserved7 = DRQ.Reserved7 And &HFFFFFF
        DRQ.Reserved8 = DRQ.Reserved8 And &HFFFFFF
        DRQ.Reserved9 = DRQ.Reserved9 And &HFFFFFF
        DRQ.Reserved10 = DRQ.Reserved10 And &HFFFFFF

        Checksum = HashAccumI(DRQ.Reserved3, DRQ.Reserved4, DRQ.Reserved5, DRQ.Reserved6, DRQ.Reserved7, DRQ.Reserved8, DRQ.Reserved9, DRQ.Reserved10)

        Call ApplyCrypt(DRQ, Data, Data.Length)

        Call ToggleCrypt(DRQ)

        Rtn = DongleNative.ProtCheck(DRQ, Data)

        Call ToggleCrypt(DRQ)

        If Rtn Then
            Call DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        ' Wipes and restamps the block for the second pass; Data is not passed through ApplyCrypt
        ' again before this call.
        Call DongleNative.WipeStruct(DRQ)

        DRQ.StatusFlagA = Asc("D") : DRQ.StatusFlagB = Asc("R") : DRQ.StatusFlagC = Asc("I") : DRQ.StatusFlagD = Asc("S")
        DRQ.SerialNumber = Marshal.SizeOf(DRQ) : DRQ.ExpiryDate = 6 : DRQ.ReadCounter = 16
        DRQ.Reserved2 = Data.Length : DRQ.Timestamp = 1

        DRQ.Reserved3 = DRQ.Reserved3 And &HFFFFFF
        DRQ.Reserved4 = DRQ.Reserved4 And &HFFFFFF
        DRQ.Reserved5 = DRQ.Reserved5 And &HFFFFFF
        DRQ.Reserved6 = DRQ.Reserved6 And &HFFFFFF
        DRQ.Reserved7 = DRQ.Reserved7 And &HFFFFFF
        DRQ.Reserved8 = DRQ.Reserved8 And &HFFFFFF
        DRQ.Reserved9 = DRQ.Reserved9 And &HFFFFFF
        DRQ.Reserved10 = DRQ.Reserved10 And &HFFFFFF

        Call ToggleCrypt(DRQ)

        Rtn = DongleNative.ProtCheck(DRQ, Data)

        Call ToggleCrypt(DRQ)

        If Rtn Then
            Call DongleNative.ShowErrorMessage(Rtn, DRQ.Reserved12)
            Return Rtn
        End If

        Checksum = HashAccumI(DRQ.Reserved3, DRQ.Reserved4, DRQ.Reserved5, DRQ.Reserved6, DRQ.Reserved7, DRQ.Reserved8, DRQ.Reserved9, DRQ.Reserved10)

        If DRQ.Reserved15 <> 11584 Then
            MsgBox("The QLM SDK Essential Functions returned an unexpected Version Level", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        If DRQ.ErrorCode Then
            MsgBox("The QLM SDK Release was compiled without Support for Prepaid Licenses and Delayed Activation. Please use the version built for Pay-Per-Use", MsgBoxStyle.OkOnly, "SDK Error")
            Return -1
        End If

        ' Transforms the buffer in place with the second reply's key fields; the result stays in
        ' Data and is neither shown nor returned.
        Call ApplyCrypt(DRQ, Data, Data.Length)
        Return 0
L0:
        ReportLoadError()
        Return -1
    End Function

    ''' <summary>
    ''' Fetches up to MaxEntries network user records, or 100 when MaxEntries is -1, and lists them
    ''' in one message box. It returns 0 for a limit of 0 without calling the library, -1 when Level
    ''' is below 3, and otherwise the GetNetUserList return code. There is no On Error here, so
    ''' exceptions reach the caller.
    ''' </summary>
    Public Function DumpEntries(MaxEntries As Integer, Level As Integer) As Integer
        Dim Count As Integer
        Dim Needed As Integer
        Dim Rtn As Integer
        Dim Index As Integer
        Dim Limit As Integer

        If MaxEntries = -1 Then Limit = 100 Else Limit = MaxEntries

        If Limit = 0 Then
            Return 0
        Else
            If Level < 3 Then
                Dim Answer As MsgBoxResult = MsgBox(StringTable.DecodeString(6312), MsgBoxStyle.OkOnly, Nothing)
                Return -1
            Else
                Dim Text As String
                ' VB array bounds are inclusive, so an upper bound of Limit * 578 gives Limit *
                ' 578 + 1 bytes; for the default 100 entries that is 57801 bytes.
                Dim UserData(Limit * 578) As Byte

                ' Count receives the number of records returned, and Needed a count that the
                ' failure message below reports.
                Rtn = DongleNative.GetNetUserList(Nothing, Count, UserData, Limit, Needed)
                If Rtn <> 0 Then
                    ' On failure the message shows both the return code and Needed, and the code
                    ' is still returned.
                    Dim Answer As MsgBoxResult = MsgBox(StringTable.DecodeString(6488) & Str(Rtn) & StringTable.DecodeString(6501) & Str(Needed) & StringTable.DecodeString(6504), MsgBoxStyle.OkOnly, Nothing)
                Else
                    Text = StringTable.DecodeString(6573) & Str(Count) & StringTable.DecodeString(6616)
                    ' A Count of 0 skips the loop, so only the header line is shown.
                    For Index = 0 To Count - 1
                        Text = Text & Str(Index + 1) & StringTable.DecodeString(6621) _
                            & DongleNative.ReadEntryName(UserData, Index) & StringTable.DecodeString(6644) _
                            & DongleNative.ReadEntrySecondary(UserData, Index) & StringTable.DecodeString(6661) _
                            & DongleNative.ReadEntryTertiary(UserData, Index) & StringTable.DecodeString(6686) _
                            & DongleNative.ReadEntryCode(UserData, Index) & StringTable.DecodeString(6616)
                    Next
                    Dim Answer As MsgBoxResult = MsgBox(Text, MsgBoxStyle.OkOnly, StringTable.DecodeString(6715))
                End If
                Return Rtn
            End If
        End If
    End Function

End Module
End Namespace
