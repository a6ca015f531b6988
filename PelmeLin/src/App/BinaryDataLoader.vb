' Reads a binary sample file through Visual Basic file-number I/O and decides what kind of file it
' is from its first four bytes. Recognised tags are handed to other loaders. Any other file is
' read field by field at fixed byte positions in a 1500-byte header, and the values go into this
' module's public fields and into EncoderState, AppSettings3 and SampleFileConverter.
' ValidateHeader only checks the version and the tag. LoadSampleFile does the full read, sizes the
' trace arrays, closes the file and then calls ScanRecords and ExportTrackFile. Values left in
' module fields stay in place until a later load overwrites them.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports System.IO
Imports System.Math
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.Application
Imports System.Windows.Forms.Form
Imports ICSharpCode.SharpZipLib.Zip
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinDock
Imports Microsoft.Win32
Imports Infragistics.Win.Misc
Imports Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports System.Globalization.CultureInfo
Imports MathX

Namespace App
Partial Module BinaryDataLoader
    Public Comment As String = ""
    Public InvertFactor As Single
    Public DataTitle As String
    Public ChannelMode As Short
    Public BlockIndex As Short
    Public FrameCount As Short
    Public GainLeft As Single
    Public GainRight As Single
    Public MinLevel As Single
    Public MaxLevel As Single
    Public RecordMode As Byte
    Public RecordType As Short
    Public TimeOffset As Single
    Public Threshold As Single
    Public Quality As Byte
    ''' <summary>
    ''' LoadSampleFile resizes this to exactly SampleCount elements, indices 0 to SampleCount - 1,
    ''' without filling it.
    ''' </summary>
    Public RawShortSamples() As Short
    Public Speed As Single
    Public DriftRate As Single
    Public FirstRecordValue As Single
    Dim StartIndex As Integer
    Dim RecordValues() As Integer
    Public BlockFlags() As Long
    Public ItemIds() As Long
    Public ProgramName As String
    Public TimestampTable() As Long
    Public Flags As Byte
    Public FileVersion As String
    Dim _writeIndex As Integer
    Dim _dataStream As FileStream
    Dim ByteCounter As Long
    Dim ByteBuffer() As Byte
    Public Comment2 As String
    Public WaveformName As String
    Public RecordCount2 As Integer
    Public FileKind As Byte
    Public RecordCount As Long
    Public Bank As Integer
    Public Priority As Integer
    Public ChannelCount As Short
    Public FileVersion2 As Single
    Public CurrentFlag As Byte 'Not used in Rev 1.2 inc.
    Public Spectrum() As Double
    Public Longitudes() As Double
    Public Latitudes() As Double
    Public Baseline As Single
    Public CurrentThreshold As Single
    Public NoiseFloor() As Double
    Public Enabled As Byte 'AC Reading Flag
    Public Category As Byte
    Public IsInvalid As Boolean
    Public Active As Byte 'TF COG Flag
    Public Hidden As Byte 'Multi amp
    Public Label As String 'arranged array
    Public RawLines() As String 'instek - annotations
    Public StatusText As String 'instek - instrument
    Dim _extraLength As Long 'awg manager
    Public Channel As Byte 'advantest harmonics
    Public Group As Byte 'advantest harmonics

    Public Signature As String = StringTable.DecodeString(54071)
    Public Tolerance As Single = 0.1
    Public DisplayMode As Byte = 0
    Public Stride As Short = 0
    Public MarkerCodeA As Short = -32767
    Public MarkerCodeB As Short = -16500
    ''' <summary>
    ''' GetTempFileName creates a uniquely named zero-byte file the first time the module is used
    ''' and returns its path.
    ''' </summary>
    Public TempFilePath As String = My.Computer.FileSystem.GetTempFileName
    Public Title As String = StringTable.DecodeString(21039)
    ''' <summary>
    ''' An upper bound of 15 gives each of these arrays 16 elements, indices 0 to 15.
    ''' </summary>
    Public Envelope(15) As Single
    Public Palette(15) As Byte

    Private _deltaX(15) As Single
    Private _deltaY(15) As Single
    Private _flagsA(15) As Byte
    Private _flagsB(15) As Byte
    Private _indexA(15) As Byte
    Private _groups(15) As Byte
    Private _indexC(15) As Byte
    Private _indexD(15) As Byte
    Private _digestBuffer(15) As Byte
    Private _checksumBuffer(15) As Byte
    Private _hashBuffer(15) As Byte
    Private _levelCurve(15) As Single
    Private ValueCounts(15) As Integer
    Private _streamPool(15) As FileStream
    Private ScaleFactors(15) As Single
    Private PeakLevels(15) As Short
    Private GainValues(15) As Single
    Private BaseLevels(15) As Single
    Private OffsetsC(15) As Single
    Private OffsetsD(15) As Single
    Private Flags2(15) As Short
    Private _indexH(15) As Byte
    Private Gains(15) As Single
    Private Biases(15) As Single
    Private Maximums(15) As Single
    Private Curves(15) As Single
    Private Biases2(15) As Single
    Private Decays(15) As Single
    Private Categories(15) As Short
    Private ChannelTypes(15) As Byte
    Private ChannelGroups(15) As Byte
    Public Depth As Byte = 0
    Private _errorCode As Short = 0
    ''' <summary>
    ''' Reads the four-byte tag at byte 1 and a Single at byte 6; FileGet positions are 1-based byte
    ''' offsets. A version below 5.9 shows a message and sets IsInvalid. A tag with the first marker
    ''' only sets FileKind to 1; one with the second marker also calls ReadFileSummary. Any other
    ''' tag leaves FileKind as it was.
    ''' </summary>
    Public Sub ValidateHeader(ByVal fileName As String)

        Dim culture As CultureInfo = New CultureInfo(StringTable.DecodeString(7128))

        CultureInfo.DefaultThreadCurrentCulture = culture
        ' From here on each run-time error is skipped: the statement that failed leaves its target
        ' unchanged and the next statement runs.
        On Error Resume Next
        EncoderState.Long04 = 1500
        IsInvalid = False 'TF Fixes - Flag for 1B Instrument
        ' FileGet into a String reads as many bytes as the string already holds, so Space(4) makes
        ' the tag read exactly four bytes.
        Dim header As String = Space(4)
        Dim notes As String = Space(250)
        Dim version As Single
        Dim fileNumber As Integer

        fileNumber = FileSystem.FreeFile() ' get unused file number
        ' Open file.
        FileSystem.FileOpen(fileNumber, fileName, OpenMode.Binary, OpenAccess.Read)
        FileSystem.FileGet(fileNumber, header, 1)
        ' Because version is a Single, this reads four bytes starting at byte 6.
        FileSystem.FileGet(fileNumber, version, 6)
        FileVersion2 = version
        ' For example, a stored 5.8 gives the message and IsInvalid = True, while 5.9 or above
        ' passes.
        If FileVersion2 < 5.9F Then
            MessageBox.Show(StringTable.DecodeString(66498))
            IsInvalid = True
            FileSystem.FileClose(fileNumber)
        End If
        If header.Contains(StringTable.DecodeString(66561)) Then
            FileSystem.FileClose(fileNumber)
            FileKind = 1
            Exit Sub
        ElseIf header.Contains(StringTable.DecodeString(66570)) Then
            FileSystem.FileClose(fileNumber)
            FileKind = 1
            ReadFileSummary(fileName)
            Exit Sub
        Else
            FileSystem.FileClose(fileNumber)
        End If
    End Sub
    ''' <summary>
    ''' Reads the file named by EncoderState.InputFilePath. The tag at byte 1 picks LoadMapData,
    ''' LoadFile or LoadDataFile; any other tag is read here as a plain binary file with fixed
    ''' header positions.
    ''' </summary>
    Public Sub LoadSampleFile()
        Dim fileName As String = EncoderState.InputFilePath
        Dim culture As CultureInfo = New CultureInfo(StringTable.DecodeString(7128))

        CultureInfo.DefaultThreadCurrentCulture = culture
        EncoderState.Long04 = 1500 'size of data between the header and start point parameter- fix for 1.3 rev (updating custom OEM #1)
        FileVersion2 = 0 'Rev 1.2

        Dim header As String = Space(4)
        Dim notes As String = Space(250)
        Dim shortValue As Short
        Dim singleValue As Single
        Dim byteValue As Byte
        Dim longValue As Long
        Dim fileNumber As Integer
        EncoderState.Flag41 = False 'default is signed 16 bit data
        fileNumber = FileSystem.FreeFile() ' get unused file number
        ' Open file.
        FileSystem.FileOpen(fileNumber, fileName, OpenMode.Binary, OpenAccess.Read)
        FileSystem.FileGet(fileNumber, header, 1)
        ' Read disk Information.
        StatusText = StringTable.DecodeString(21039)
        ' ReDim without Preserve drops the previous contents. These arrays go back to a single
        ' element, and RawLines is sized from whatever RecordCount holds from an earlier load.
        ReDim Spectrum(0)
        ReDim Latitudes(0)
        ReDim Longitudes(0)
        ReDim NoiseFloor(0)
        ReDim RawLines(RecordCount)
        EncoderState.Text88 = StringTable.DecodeString(21039)
        EncoderState.Text87 = StringTable.DecodeString(21039)
        AppSettings3.Gain = 0
        AppSettings3.Bias = 10000
        If header.Contains(StringTable.DecodeString(66561)) Then
            FileSystem.FileClose(fileNumber)
            FileKind = 1
            ' When AppState.IsBusy and IsLocked are both set, nothing more is loaded; the file was
            ' closed just above.
            If AppState.IsBusy = True Then
                If AppState.IsLocked = True Then
                    Exit Sub
                End If
            End If
            LoadMapData()
        ElseIf header.Contains(StringTable.DecodeString(53013)) Then
            FileSystem.FileClose(fileNumber)
            FileKind = 1
            LoadFile()
        ElseIf header.Contains(StringTable.DecodeString(66570)) Then
            FileSystem.FileClose(fileNumber)
            FileKind = 1
            LoadDataFile()
            Exit Sub
        Else
            FileKind = 0
            ' The same busy-and-locked check as above, but here the file must be closed first
            ' because it is still open.
            If AppState.IsBusy = True Then
                If AppState.IsLocked = True Then
                    FileSystem.FileClose(fileNumber)
                    Exit Sub
                End If
            End If
            ' LOF gives the file length in bytes, which the record-count formula below uses.
            EncoderState.LoadedFileLength = FileSystem.LOF(fileNumber)
            EncoderState.FileChannelCount = 1
            EncoderState.SampleBitDepth = 16 'most are 16 bit, therefore binary file has 2 bytes per datum 
            ' A file shorter than the 1500-byte header cannot hold the header fields, so it is
            ' rejected and LoadSucceeded is cleared.
            If EncoderState.LoadedFileLength < 1500 Then
                MessageBox.Show(StringTable.DecodeString(66579))
                EncoderState.LoadSucceeded = False 'no header exists (Binary file starts with data)
                FileSystem.FileClose(fileNumber)
            Else
                Try
                ' This overwrites the default Tolerance of 0.1 with the Single stored at byte 5.
                FileSystem.FileGet(fileNumber, Tolerance, 5)
                ' Resizing to 20 makes the read at byte 9 take 20 bytes, and that text goes to
                ' EncoderState.Text19.
                header = Space(20)
                ' Read constants.
                FileSystem.FileGet(fileNumber, header, 9)
                EncoderState.Text19 = header
                ' Shorts at bytes 30, 32 and 34 take two bytes each. Singles at bytes 36, 40, 44,
                ' 48 and 52 take four bytes each; they are read here in a different order from
                ' their positions.
                FileSystem.FileGet(fileNumber, shortValue, 30)
                Bank = shortValue
                EncoderState.SampleCount = shortValue
                FileSystem.FileGet(fileNumber, shortValue, 32)
                EncoderState.ScansPerMeter = shortValue
                FileSystem.FileGet(fileNumber, shortValue, 34)
                EncoderState.Long07 = shortValue
                FileSystem.FileGet(fileNumber, singleValue, 36)
                EncoderState.TimeRangeNs = singleValue
                FileSystem.FileGet(fileNumber, singleValue, 40)
                GainRight = singleValue
                EncoderState.Factor14 = GainRight
                FileSystem.FileGet(fileNumber, TimeOffset, 48)
                EncoderState.Factor08 = TimeOffset
                FileSystem.FileGet(fileNumber, MinLevel, 44)
                ' CLng rounds the Single to the nearest whole number, with halves going to the
                ' even value.
                EncoderState.Long11 = CLng(MinLevel)
                FileSystem.FileGet(fileNumber, MaxLevel, 52)
                EncoderState.Long10 = CLng(MaxLevel)
                FileSystem.FileGet(fileNumber, RecordType, 56)
                EncoderState.Factor11 = RecordType
                EncoderState.Flag41 = False
                'check AWG setting on binary file
                FileSystem.FileGet(fileNumber, byteValue, 99)
                If byteValue = 1 Then 'AWG is being used
                    FileSystem.FileGet(fileNumber, longValue, 1450)
                    _extraLength = longValue
                    FileSystem.FileGet(fileNumber, longValue, 352)
                    Dim titleText As String = Space(12)
                    FileSystem.FileGet(fileNumber, titleText, 336)
                    Title = titleText
                    EncoderState.Flag41 = True 'data is 32 bit
                    EncoderState.SampleBitDepth = 32 'file packed with datum any awg, 32-bit 
                End If
                ' The byte at 58 is the trace count. It is copied to DisplayMode and
                ' SampleFileConverter.TraceCount.
                FileSystem.FileGet(fileNumber, byteValue, 58)
                DisplayMode = byteValue
                SampleFileConverter.TraceCount = byteValue
                Dim traceTotal As Short = byteValue
                If traceTotal > 0 Then
                    ' With an upper bound equal to the count, traces are stored at indices 1 to
                    ' count and index 0 stays unused.
                    ReDim SampleFileConverter.TraceValues(traceTotal)
                    ReDim SampleFileConverter.TraceValues(SampleFileConverter.TraceCount)
                    Dim traceIndex As Short
                    Dim traceValue As Single
                    ' The first trace value sits at byte 60 and the second at 64; later ones are
                    ' handled in the loop below.
                    FileSystem.FileGet(fileNumber, traceValue, 60)
                    SampleFileConverter.TraceValues(1) = traceValue
                    If traceTotal >= 2 Then
                        FileSystem.FileGet(fileNumber, traceValue, 64)
                        If SampleFileConverter.TraceCount > 0 Then SampleFileConverter.TraceValues(2) = traceValue
                        If byteValue > 2 Then
                            For traceIndex = 3 To byteValue
                                ' From the third trace on, positions advance by 5 from byte 81:
                                ' trace 3 is at 81, trace 4 at 86 and trace 5 at 91.
                                Dim traceOffset As Short = (17 + 64) + (5 * (traceIndex - 3))
                                FileSystem.FileGet(fileNumber, traceValue, traceOffset)
                                SampleFileConverter.TraceValues(traceIndex) = traceValue
                            Next traceIndex
                        End If
                    End If
                End If
                ' Stride is a two-byte Short at byte 69. RecordCount2 is a four-byte Integer at
                ' byte 71 and becomes the MarkerCount tested after the file is closed.
                FileSystem.FileGet(fileNumber, Stride, 69)
                EncoderState.Int09 = Stride
                FileSystem.FileGet(fileNumber, RecordCount2, 71)
                EncoderState.MarkerCount = RecordCount2
                FileSystem.FileGet(fileNumber, singleValue, 352)
                EncoderState.Factor10 = singleValue
                'check TF setting on binary file
                FileSystem.FileGet(fileNumber, byteValue, 356)
                'Find out what the horiz units 'n of measurement are
                FileSystem.FileGet(fileNumber, byteValue, 76)
                If byteValue = 0 Then WaveformName = StringTable.DecodeString(21941)
                If byteValue = 1 Then WaveformName = StringTable.DecodeString(21966)
                If byteValue = 2 Then WaveformName = StringTable.DecodeString(21987)
                If byteValue = 10 Then WaveformName = StringTable.DecodeString(22008)
                If byteValue = 11 Then WaveformName = StringTable.DecodeString(22035)
                EncoderState.ByteCode01 = byteValue
                '
                'Length of Sweep
                FileSystem.FileGet(fileNumber, byteValue, 78)
                ' IsReady is cleared first, so any value at byte 78 other than 1 leaves it False.
                AppSettings3.IsReady = False
                If byteValue = 1 Then AppSettings3.IsReady = True
                ' Records follow the 1500-byte header, each being SampleCount 16-bit samples plus 40
                ' bytes. For example, a 41500-byte file with SampleCount = 500 gives 40000 / 1040 =
                ' 38.46, which CInt rounds to 38. CInt uses banker's rounding, so a remainder of
                ' exactly half rounds to the even count.
                EncoderState.TotalTraceCount = CInt((EncoderState.LoadedFileLength - EncoderState.Long04) / (EncoderState.SampleCount * 2 + 40))
                EncoderState.TotalTraceCount = CInt((EncoderState.LoadedFileLength - EncoderState.Long04) / (EncoderState.SampleCount * 2 + 40))

                ' Each array gets TotalTraceCount + 1 elements, because the ReDim value is an
                ' upper bound.
                ReDim AppSettings3.PowerValues(EncoderState.TotalTraceCount)
                ReDim AppSettings3.PowerSamples(EncoderState.TotalTraceCount)
                ReDim AppSettings3.ScratchValues(EncoderState.TotalTraceCount)
                ' 32767 and 32768 are the magnitudes of the signed 16-bit limits used for sample
                ' scaling.
                EncoderState.AmplitudeMax = 32767
                EncoderState.Factor07 = 32768
                EncoderState.Int08 = 2 ' Offset for record length
                ' The byte at 359 gives the length of the notes. For a value from 1 to 250, that
                ' many characters are read from byte 101; for example, 40 reads 40 characters.
                FileSystem.FileGet(fileNumber, byteValue, 359)
                If byteValue > 0 And byteValue <= 250 Then
                    notes = Space(byteValue)
                    FileSystem.FileGet(fileNumber, notes, 101)
                End If
                ' If no length was accepted, notes still holds the 250 spaces it was created with,
                ' and those are shown.
                My.Forms.MDIParent1.TextBox1.Text = notes
                Dim lastIndex As Integer
                ' With SampleCount = 0, ReDim gets -1 and gives an empty array.
                lastIndex = (EncoderState.SampleCount - 1)
                ReDim RawShortSamples(lastIndex)
                Catch
                    FileSystem.FileClose(fileNumber)
                    Throw
                End Try
                ' The file is closed before ScanRecords and ExportTrackFile run, so those methods
                ' work only from the state set above.
                FileSystem.FileClose(fileNumber) 'finally, close the file after reading data
                ' ScanRecords runs only when the count read from byte 71 is positive, while
                ' ExportTrackFile runs for every plain binary file that reaches this point.
                If EncoderState.MarkerCount > 0 Then
                    ScanRecords()
                End If 'if rev 1.3 format
                ExportTrackFile()
            End If
        End If
        '
    End Sub

End Module
End Namespace
