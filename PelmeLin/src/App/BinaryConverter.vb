' Converts a lidar trace file into a work file of 4-byte floats and records which profiles carry a
' header tag. Convert takes the layout from a text parameter file beside the input when one
' exists, or from fields in the binary header otherwise; both paths fill the module fields and
' EncoderState before ConvertTraces runs. ConvertTraces copies each profile's samples to
' WorkFilePath. MarkTrailingProfiles then rescans the input headers and stamps AmplitudeMax into
' the matching output records. A rejected layout, errors during conversion and cancellation all
' clear WorkFilePath and set LoadSucceeded to False.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Text


Namespace App
Module BinaryConverter
    ''' <summary>
    ''' True when a parameter file exists at ParameterFilePath; Convert uses it to choose between
    ''' ReadParameterFile and ReadBinaryHeader.
    ''' </summary>
    Public FileExists As Boolean
    ''' <summary>
    ''' Number of samples stored per profile in the input, from the BSCANS key or header byte 9;
    ''' SampleCount is this value rounded down to a multiple of 4.
    ''' </summary>
    Public ColumnCount As Short
    Public ParameterFilePath As String
    Private derivedName As String
    Private sourceFileName As String
    ''' <summary>
    ''' Holds one profile read from the input. ReDim to ColumnCount gives ColumnCount + 1 elements,
    ''' and the 16-bit FileGet fills all of them.
    ''' </summary>
    Private traceBuffer() As Short
    ''' <summary>
    ''' A value of 1 selects 8-bit handling and any other nonzero value 16-bit handling; 0 means
    ''' nothing was read, and Convert then rejects the file.
    ''' </summary>
    Private bytesPerSample As Long
    ''' <summary>
    ''' Bytes per input profile: a 128-byte header followed by ColumnCount samples. With 512 columns
    ''' of 2 bytes this is 1152.
    ''' </summary>
    Private recordLength As Integer
    ''' <summary>
    ''' 1-based position of the first sample of profile 0, just past its 128-byte header; the
    ''' samples of profile n start at 129 + recordLength * n.
    ''' </summary>
    Private headerOffset As Long = 129
    Private markerFileNumber As Integer
    Private outputStream As FileStream 'The output file.
    Private byteIndex As Long
    ''' <summary>
    ''' The four bytes of the Single being written, as BitConverter returns them in the machine's
    ''' byte order.
    ''' </summary>
    Private sampleBytes() As Byte
    ''' <summary>
    ''' Input folder plus the lowercased input name with dots replaced by underscores, so
    ''' "Scan01.DAT" gives a sibling path ending in scan01_dat.
    ''' </summary>
    Public DerivedFilePath As String

    ''' <summary>
    ''' Reads the input length and locates the parameter file, then fills the layout values from
    ''' that file or from the binary header. If the sample size, TimeRangeNs and SampleCount are all
    ''' nonzero it runs ConvertTraces; otherwise it reports an invalid file and clears WorkFilePath.
    ''' </summary>
    Public Sub Convert()

        ' Sets en-GB, whose decimal separator is a point, as the default culture for the
        ' application's threads.
        Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(("en-GB"))
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = culture

        Dim ch As String
        Dim infile As Integer
        infile = FreeFile()
        ' Opened only to read the length with LOF and closed at once; the same file number is
        ' reused further down.
        FileOpen(infile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        EncoderState.LoadedFileLength = LOF(infile)
        FileClose(infile)
        EncoderState.ByteCode01 = 12
        ch = My.Computer.FileSystem.GetParentPath(EncoderState.InputFilePath)
        sourceFileName = LCase(My.Computer.FileSystem.GetName(EncoderState.InputFilePath))
        derivedName = sourceFileName.Replace(".", "_")
        DerivedFilePath = LCase(ch & "\" & derivedName)
        ParameterFilePath = DerivedFilePath
        If (File.Exists(ParameterFilePath) = True) Then
            FileExists = True
        Else
            FileExists = False
        End If
        ' Cleared so that values left from an earlier run cannot pass the check after the branch;
        ' whichever reader runs must set them again.
        EncoderState.SampleCount = 0
        bytesPerSample = 0
        EncoderState.TimeRangeNs = 0
        Dim lmult As Single
        If FileExists = True Then
            ReadParameterFile()
            ' In the parameter-file path the sample size still comes from byte 21 of the input,
            ' read as a Single. It replaces any value ReadParameterFile derived from NAPERTURE.
            FileOpen(infile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
            FileGet(infile, lmult, 21)
            bytesPerSample = lmult
            ' Same mapping as ReadBinaryHeader: 1 byte gives a range of 128 and a depth of 8,
            ' anything else gives 32768 and 16.
            If bytesPerSample = 1 Then
                EncoderState.AmplitudeMax = 128
                EncoderState.Factor07 = 128
                EncoderState.SampleBitDepth = 8
            Else
                EncoderState.AmplitudeMax = 32768
                EncoderState.Factor07 = 32768
                EncoderState.SampleBitDepth = 16
            End If
            FileClose(infile)
        Else
            ReadBinaryHeader()
        End If

        ' SampleCount is also 0 when the column count is below 4, because it is rounded down to a
        ' multiple of 4.
        If bytesPerSample = 0 Or EncoderState.TimeRangeNs = 0 Or EncoderState.SampleCount = 0 Then

            Dim res As MsgBoxResult
            res = MsgBox("Lidar file Invalid:   Unable to apply Smoothing- or Er1.Dem Approach.", MsgBoxStyle.Critical, "Invalid file format")
            EncoderState.LoadSucceeded = False
            EncoderState.WorkFilePath = ""
        Else
            AppState.IsLoaded = False
            EncoderState.Factor08 = 6
            EncoderState.FileChannelCount = 1
            ConvertTraces()
        End If

    End Sub

    ''' <summary>
    ''' Fills the layout from the input's own header when no parameter file exists. It reads the
    ''' column count, sample size and TimeRangeNs, then derives the record length, the profile count
    ''' and ScansPerMeter.
    ''' </summary>
    Private Sub ReadBinaryHeader()

        Dim infile As Integer
        infile = FreeFile()

        Dim ls As Single
        Dim lf As Long = 0

        FileOpen(infile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        lf = LOF(infile)

        ' Header fields are stored as Singles at 1-based byte positions: 9 holds the column count,
        ' 21 the bytes per sample and 33 TimeRangeNs.
        FileGet(infile, ls, 9)
        ColumnCount = CShort(ls)
        ' The buffer is sized before RoundSampleCount so that it matches the new column count.
        ReDim traceBuffer(ColumnCount)
        RoundSampleCount()
        FileGet(infile, ls, 33)
        EncoderState.TimeRangeNs = ls
        FileGet(infile, ls, 21)
        bytesPerSample = ls
        If bytesPerSample = 1 Then
            EncoderState.AmplitudeMax = 128
            EncoderState.Factor07 = 128
        Else
            EncoderState.AmplitudeMax = 32768
            EncoderState.Factor07 = 32768
        End If
        recordLength = ColumnCount * bytesPerSample + 128
        ' CInt rounds the quotient to the nearest integer, so a partial record of more than half a
        ' record adds one profile. For example, 11520 bytes with 1152-byte records gives 10.
        EncoderState.TotalTraceCount = CInt(lf / recordLength)    'total profiles
        Dim l As Long
        ' This is byte 5 of the last profile's header, read as a Single and used as the divisor
        ' for ScansPerMeter.
        l = recordLength * (EncoderState.TotalTraceCount - 1) + 5
        Dim c1 As Long
        ' For 10 profiles of 1152 bytes this reads at 1152 * 9 + 5 = 10373; CLng then rounds the
        ' Single to a whole divisor.
        FileGet(infile, ls, l)
        c1 = CLng(ls)
        EncoderState.ScansPerMeter = EncoderState.TotalTraceCount / c1
        EncoderState.SampleBitDepth = If(bytesPerSample = 1, 8S, 16S)
        EncoderState.Factor08 = 6
        EncoderState.FileChannelCount = 1
        FileClose(infile)

    End Sub

    ''' <summary>
    ''' Rounds ColumnCount down to a multiple of 4 and stores the result in SampleCount. For example, 514
    ''' gives 512, and 3 gives 0.
    ''' </summary>
    Private Sub RoundSampleCount()

        ' ColumnCount / 4 is floating division, so it equals its Fix only when ColumnCount is
        ' divisible by 4.
        If ColumnCount / 4 = Fix(ColumnCount / 4) Then
            EncoderState.SampleCount = ColumnCount
            Exit Sub
        End If

        If ColumnCount / 4 <> Fix(ColumnCount / 4) Then
            Dim subs As Short
            subs = CShort(Fix(ColumnCount / 4))
            EncoderState.SampleCount = subs * 4
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Writes the byte 255 at the first position of WorkFilePath. Binary mode keeps the rest of the
    ''' file's content. On any error it only closes the file number.
    ''' </summary>
    Private Sub WriteMarkerByte()

        Dim vbyte As Byte = 255
        Try
            markerFileNumber = FreeFile() + 10
            FileOpen(markerFileNumber, EncoderState.WorkFilePath, OpenMode.Binary)
            FilePut(markerFileNumber, vbyte, 1)
            FileClose(markerFileNumber)
        Catch ex As Exception
            FileClose(markerFileNumber)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the input profiles to WorkFilePath as Singles, updating the progress bar and status
    ''' labels and letting the user cancel between profiles. After the loop it closes both files and
    ''' calls MarkTrailingProfiles.
    ''' </summary>
    Private Sub ConvertTraces()

        Dim c1 As Long
        Dim n As Long
        Dim c21 As Long
        Dim ls As Single
        Dim c2 As Long
        Dim c4 As Long = 0

        ' Any failure shows the message unless the user cancelled. It then clears WorkFilePath, so
        ' callers see no output file.
        On Error GoTo ErrHand
        My.Forms.MDIParent1.PrBar.Minimum = 0
        ' The maximum is one above the last value the loop sets, which is TotalTraceCount - 1.
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        StatusMessages.StatusText = "Applying"
        StatusMessages.Show2()
        My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.Value2 & " / " & CStr(EncoderState.TotalTraceCount)
        StatusMessages.StatusText = "Detected"
        StatusMessages.Show2()
        My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & " / " & CStr(EncoderState.MarkerCount)

        My.Forms.MDIParent1.FileNa.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        Dim infile As Integer
        infile = FreeFile()
        FileOpen(infile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        ' FileMode.Create truncates any existing work file, so each run starts from an empty
        ' output.
        outputStream = New FileStream(EncoderState.WorkFilePath, FileMode.Create, FileAccess.Write)
        c1 = 1

        ' Recomputed here because the parameter-file path in Convert never sets recordLength.
        recordLength = ColumnCount * bytesPerSample + 128
        ' BlockFlags and LastDrawTicks are reset here and again in MarkTrailingProfiles, which
        ' refills them.
        ReDim BinaryDataLoader.BlockFlags(0)
        PlotSettings.LastDrawTicks = 0

        ' Converts profiles 0 to TotalTraceCount-2, so TotalTraceCount-1 profiles are written.
        For n = 0 To (EncoderState.TotalTraceCount - 2)
            Application.DoEvents()
            ' DoEvents lets the UI set StopRequested; in that case WorkFilePath is cleared and the loop stops
            ' early.
            If (EncoderState.StopRequested = True) Then
                EncoderState.WorkFilePath = ""
                FileClose(infile)
                outputStream.Close()
                outputStream.Dispose()
                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.PrBar.Visible = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            End If

            My.Forms.MDIParent1.PrBar.Value = n + 1
            ' 1-based start of this profile's samples. With recordLength 1152, profile 2 starts at
            ' 129 + 2304 = 2433.
            c21 = headerOffset + recordLength * n
            ' traceBuffer holds ColumnCount+1 Shorts; only the first SampleCount of them are used.
            If bytesPerSample = 1 Then
                Dim rawBytes(ColumnCount) As Byte
                FileGet(infile, rawBytes, c21)
                For c2 = 0 To EncoderState.SampleCount - 1
                    ' The input bytes are read as unsigned and turned into signed values: 200
                    ' becomes -56 and 100 stays 100.
                    traceBuffer(c2) = If(rawBytes(c2) > 127, rawBytes(c2) - 256, rawBytes(c2))
                Next c2
            Else
                ' FileGet fills the whole Short array, so it reads (ColumnCount + 1) * 2 bytes
                ' from this position.
                FileGet(infile, traceBuffer, c21)
            End If
            ' Factors01 is rebuilt for every profile and has SampleCount + 1 elements, so after
            ' the loop it holds only the last profile.
            ReDim EncoderState.Factors01(EncoderState.SampleCount)
            For c2 = 0 To EncoderState.SampleCount - 1 'laser up till down
                ls = traceBuffer(c2)
                EncoderState.Factors01(c2) = ls
            Next c2
            For c2 = 0 To EncoderState.SampleCount - 1
                'this would not apply the topo profile, but the smoothing best fit sin-approach profile
                ls = EncoderState.Factors01(c2)
                ' Each Single becomes 4 bytes, which are written one at a time to the stream.
                sampleBytes = BitConverter.GetBytes(ls)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(sampleBytes(byteIndex))
                Next byteIndex
            Next c2
            'Emptybytes
            For c2 = 0 To 3 Step 1
                ' Four zero floats close each profile, so every output record is (SampleCount + 4) * 4
                ' bytes; MarkTrailingProfiles depends on this size.
                ls = 0
                sampleBytes = BitConverter.GetBytes(ls)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(sampleBytes(byteIndex))
                Next byteIndex
            Next c2
        Next n

        My.Forms.MDIParent1.PrBar.Visible = False

        FileClose(infile)
        outputStream.Close()

        ' LoadSucceeded reports success only when the run was not cancelled.
        If EncoderState.StopRequested = False Then EncoderState.LoadSucceeded = True
        ' MarkTrailingProfiles reopens WorkFilePath itself, so outputStream has to be closed
        ' before this call.
        MarkTrailingProfiles()
        Exit Sub

ErrHand:
        If EncoderState.StopRequested = False Then
            MsgBox("Lidar file Invalid:   Unable to apply Smoothing- or Er1.Dem Approach.", MsgBoxStyle.Critical, "Invalid file format")
        End If

        EncoderState.LoadSucceeded = False
        EncoderState.WorkFilePath = ""
        FileClose(infile)
        ' outputStream is Nothing if the error happens before any stream has been created, so it
        ' is checked before closing.
        If outputStream IsNot Nothing Then
            outputStream.Close()
            outputStream.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Collects 1-based numbers of profiles whose header tag equals 1.0 into BlockFlags. It then
    ''' writes AmplitudeMax into the output at each of those positions.
    ''' </summary>
    Private Sub MarkTrailingProfiles()

        Dim n As Long
        Dim c4 As Long = 0
        Dim ltag As Single
        Dim ls As Single

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        On Error GoTo ErrHand

        Dim infile As Integer
        infile = FreeFile()
        FileOpen(infile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        Dim outfile As Integer
        ReDim BinaryDataLoader.BlockFlags(0)
        PlotSettings.LastDrawTicks = 0

        Dim c22 As Long
        ' Same record length as in ConvertTraces, recomputed locally.
        c22 = ColumnCount * bytesPerSample + 128
        Dim c21 As Long
        For n = 0 To (EncoderState.TotalTraceCount - 2)
            Application.DoEvents()
            My.Forms.MDIParent1.PrBar.Value = n + 1
            ' Byte 97 of profile n's header, read as a Single tag. With 1152-byte records, profile
            ' 2 gives 2401.
            c21 = c22 * n + 97
            ' The 4-byte tag must lie inside the file. The first header too close to the end stops
            ' the scan instead of being read past the end.
            If c21 < LOF(infile) - 4 Then
                FileGet(infile, ltag, c21)
                ' 1.0# is a Double, but a Single of 1.0 converts to exactly 1.0, so the comparison
                ' is exact.
                If ltag = 1.0# Then
                    ' Grows the array by one per match, so BlockFlags stays filled in profile
                    ' order. With no match it stays a single 0 element and MarkerCount stays 0.
                    ReDim Preserve BinaryDataLoader.BlockFlags(c4)
                    BinaryDataLoader.BlockFlags(c4) = n + 1
                    PlotSettings.LastDrawTicks = PlotSettings.LastDrawTicks + 1         'total trailing / waterproofing profiles
                    c4 = c4 + 1
                End If
            Else
                Exit For
            End If
        Next n

        EncoderState.MarkerCount = PlotSettings.LastDrawTicks
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(infile)

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.MarkerCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        outfile = FreeFile()
        ' Binary mode opens the existing work file without truncating it, so each FilePut below
        ' replaces four bytes and leaves the rest intact.
        FileOpen(outfile, EncoderState.WorkFilePath, OpenMode.Binary)

        ' AmplitudeMax is held as a Single here, so each marker is 4 bytes, the same size as one
        ' output sample.
        ls = EncoderState.AmplitudeMax
        Dim c24 As Long
        ' With no markers the loop is skipped, and the file is only opened and closed.
        If EncoderState.MarkerCount <> 0 Then
            For n = 0 To (EncoderState.MarkerCount - 1)
                Application.DoEvents()
                My.Forms.MDIParent1.PrBar.Value = n + 1
                ' This is the 1-based output position of record number BlockFlags(n). With SampleCount
                ' = 512, each record is 2064 bytes, so flag 3 lands at 4129.
                c24 = (BinaryDataLoader.BlockFlags(n) - 1) * (EncoderState.SampleCount + 4) * 4 + 1
                FilePut(outfile, ls, c24)
            Next
        End If

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(outfile)
        Exit Sub

ErrHand:
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(infile)
        ' outfile stays 0 until FreeFile assigns it, so it is closed only when the error came
        ' after that point.
        If outfile <> 0 Then FileClose(outfile)
        MsgBox("Lidar file Invalid:   Unable to apply Smoothing- or Er1.Dem Approach.", MsgBoxStyle.Critical, "Invalid file format")
        EncoderState.LoadSucceeded = False
        EncoderState.WorkFilePath = ""

    End Sub

    ''' <summary>
    ''' Reads key=value lines from the parameter file in six separate passes, one per key, reopening
    ''' the file each time. The key is the text before the first "=", with spaces removed and
    ''' compared in upper case by containment, so a longer key that holds the same word also
    ''' matches. When several lines match, the last one wins. The passes run in this order because
    ''' the BTRAILINGWATERPROOFING pass uses TotalTraceCount and the leading-edge value read
    ''' earlier.
    ''' </summary>
    Private Sub ReadParameterFile()

        Dim l As String
        Dim c2 As Short
        Dim ch4 As Char
        Dim ch5 As String = Nothing
        Dim c6 As Short = 0
        Dim lapertures As Long = 0

        Dim ltrailingwaterproofing As Long = 0
        Dim c8 As Integer = 0

        ' open the file
        On Error Resume Next
        Dim objReader As System.IO.StreamReader
        objReader = New System.IO.StreamReader(ParameterFilePath)

        Do While objReader.Peek() <> -1
            l = objReader.ReadLine()
            If l Is Nothing = False Then
                If (l.Contains("=")) = True Then
                    ch5 = Nothing
                    ' Index of the first "="; the characters before it form the key and those
                    ' after it form the value.
                    c6 = CShort(l.IndexOf("="))
                    For c2 = 0 To CShort(c6 - 1)
                        ch4 = CChar(l.Substring(c2, 1))
                        ch5 += (CStr(ch4))
                    Next c2
                    ch5 = Replace(ch5, " ", vbNullString)
                    If UCase(ch5).Contains("VSCANS") = True Then
                        ch5 = Nothing
                        For c2 = CShort(c6 + 1) To CShort(l.Length - 1)
                            ch4 = CChar(l.Substring(c2, 1))
                            ch5 += (CStr(ch4))
                        Next c2
                        EncoderState.TotalTraceCount = CInt(ch5)

                    End If
                End If
            End If
        Loop
        objReader.Close()

        objReader = New System.IO.StreamReader(ParameterFilePath)

        Do While objReader.Peek() <> -1
            l = objReader.ReadLine()
            If l Is Nothing = False Then
                If (l.Contains("=")) = True Then
                    ch5 = Nothing
                    c6 = CShort(l.IndexOf("="))
                    For c2 = 0 To CShort(c6 - 1)
                        ch4 = l.Substring(c2, 1)
                        ch5 += (CStr(ch4))
                    Next c2
                    ch5 = Replace(ch5, " ", vbNullString)
                    If UCase(ch5).Contains("BSCANS") = True Then
                        ch5 = Nothing
                        For c2 = CShort(c6 + 1) To CShort(l.Length - 1)
                            ch4 = l.Substring(c2, 1)
                            ch5 += (CStr(ch4))
                        Next c2
                        ' Sets the buffer and SampleCount as soon as the key is found, the same
                        ' way ReadBinaryHeader does.
                        ColumnCount = CShort(ch5)
                        ReDim traceBuffer(ColumnCount)
                        RoundSampleCount()
                    End If
                End If
            End If
        Loop
        objReader.Close()
        objReader = New System.IO.StreamReader(ParameterFilePath)

        Do While objReader.Peek() <> -1
            l = objReader.ReadLine()
            If l Is Nothing = False Then
                If (l.Contains("=")) = True Then
                    ch5 = Nothing
                    c6 = CShort(l.IndexOf("="))
                    For c2 = 0 To CShort(c6 - 1)
                        ch4 = l.Substring(c2, 1)
                        ch5 += (CStr(ch4))
                    Next c2
                    ch5 = Replace(ch5, " ", vbNullString)
                    If UCase(ch5).Contains("BAPERTURE") = True Then
                        ch5 = Nothing
                        For c2 = CShort(c6 + 1) To CShort(l.Length - 1)
                            ch4 = l.Substring(c2, 1)
                            ch5 += (CStr(ch4))
                        Next c2
                        If EncoderState.UsesDecimalComma = False Then
                            ' When UsesDecimalComma is False, a decimal comma is turned into a point before
                            ' conversion.
                            If ch5.Contains(",") = True Then
                                Dim stest As String
                                ' For example, "12,5" becomes "12.5".
                                stest = ch5.Replace(",", ".")
                                ch5 = stest
                            End If
                        End If
                        EncoderState.TimeRangeNs = CSng(ch5)
                    End If
                End If
            End If
        Loop
        objReader.Close()

        objReader = New System.IO.StreamReader(ParameterFilePath)

        Do While objReader.Peek() <> -1
            l = objReader.ReadLine()
            If l Is Nothing = False Then
                If (l.Contains("=")) = True Then
                    ch5 = Nothing
                    c6 = CShort(l.IndexOf("="))
                    For c2 = 0 To CShort(c6 - 1)
                        ch4 = l.Substring(c2, 1)
                        ch5 += (CStr(ch4))
                    Next c2
                    ch5 = Replace(ch5, " ", vbNullString)
                    If UCase(ch5).Contains("BLEADINGEDGE1STPROFILE") = True Then
                        ch5 = Nothing
                        For c2 = CShort(c6 + 1) To CShort(l.Length - 1)
                            ch4 = l.Substring(c2, 1)
                            ch5 += (CStr(ch4))
                        Next c2
                        If EncoderState.UsesDecimalComma = False Then
                            If ch5.Contains(",") = True Then
                                Dim stest As String
                                stest = ch5.Replace(",", ".")
                                ch5 = stest
                            End If
                        End If
                        ' Stored for the BTRAILINGWATERPROOFING pass, which runs next and
                        ' subtracts the trailing value from it.
                        lapertures = CLng(ch5) 'the firt leading edge profiel is not always the first profiel (1)
                    End If
                End If
            End If
        Loop
        objReader.Close()

        objReader = New System.IO.StreamReader(ParameterFilePath)

        Do While objReader.Peek() <> -1
            l = objReader.ReadLine()
            If l Is Nothing = False Then
                If (l.Contains("=")) = True Then
                    ch5 = Nothing
                    c6 = CShort(l.IndexOf("="))
                    For c2 = 0 To CShort(c6 - 1)
                        ch4 = l.Substring(c2, 1)
                        ch5 += (CStr(ch4))
                    Next c2
                    ch5 = Replace(ch5, " ", vbNullString)
                    If UCase(ch5).Contains("BTRAILINGWATERPROOFING") = True Then
                        ch5 = Nothing
                        For c2 = CShort(c6 + 1) To CShort(l.Length - 1)
                            ch4 = l.Substring(c2, 1)
                            ch5 += (CStr(ch4))
                        Next c2
                        If EncoderState.UsesDecimalComma = False Then
                            If ch5.Contains(",") = True Then
                                Dim stest As String
                                stest = ch5.Replace(",", ".")
                                ch5 = stest
                            End If
                        End If
                        ltrailingwaterproofing = CLng(ch5)
                        ' ScansPerMeter is set only for a positive span. For example, 1000 profiles
                        ' with a leading value of 300 and a trailing value of 100 give 1000 / 200
                        ' = 5.
                        If lapertures - ltrailingwaterproofing > 0 Then
                            EncoderState.ScansPerMeter = EncoderState.TotalTraceCount / (lapertures - ltrailingwaterproofing)
                        End If
                    End If
                End If
            End If
        Loop
        objReader.Close()


        objReader = New System.IO.StreamReader(ParameterFilePath)

        Do While objReader.Peek() <> -1
            l = objReader.ReadLine()
            If l Is Nothing = False Then
                If (l.Contains("=")) = True Then
                    ch5 = Nothing
                    c6 = CShort(l.IndexOf("="))
                    For c2 = 0 To CShort(c6 - 1)
                        ch4 = l.Substring(c2, 1)
                        ch5 += (CStr(ch4))
                    Next c2
                    ch5 = Replace(ch5, " ", vbNullString)
                    If UCase(ch5).Contains("NAPERTURE") = True Then
                        ch5 = Nothing
                        For c2 = CShort(c6 + 1) To CShort(l.Length - 1)
                            ch4 = l.Substring(c2, 1)
                            ch5 += (CStr(ch4))
                        Next c2
                        If EncoderState.UsesDecimalComma = False Then
                            If ch5.Contains(",") = True Then
                                Dim stest As String
                                stest = ch5.Replace(",", ".")
                                ch5 = stest
                            End If
                        End If
                        c8 = CInt(ch5)
                    End If
                End If
            End If
        Loop
        objReader.Close()

        ' A NAPERTURE value above 128 selects 2-byte samples, and any other nonzero value selects
        ' 1 byte. 0, which is also the result when the key is missing, leaves the sample size
        ' unchanged. For example, 256 gives 2 and 128 gives 1.
        If c8 <> 0 Then
            If (c8) > 128 Then
                bytesPerSample = 2
                EncoderState.AmplitudeMax = 32768
                EncoderState.Factor07 = 32768
            Else
                bytesPerSample = 1
                EncoderState.AmplitudeMax = 128
                EncoderState.Factor07 = 128
            End If
        End If

    End Sub

End Module
End Namespace
