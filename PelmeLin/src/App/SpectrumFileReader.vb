' Converts a binary trace file into a work file of fixed-length Single records and fills
' EncoderState with the sizes and scales that describe it. Initialize scans the start of the file
' for a marker and then calls ReadHeader. ReadHeader reads header words one byte at a time through
' ByteToHex and ParseHexValue, which hand their results over in the shared fields headerByte,
' hexByte, hexText and hexValue. It then uses the format code to pick a byte order and a
' converter. Each converter reads trace after trace at a fixed stride and writes SampleCount + 4
' Singles per trace to WorkFilePath. It also moves the progress bars, stops when StopRequested is
' set during DoEvents, and derives ScansPerMeter and AmplitudeMax. The sample decoders share
' byteOffset, sampleBytes and the powersOfHalf table, which callers must fill before decoding.
Option Strict Off
Option Explicit On
Imports System.Collections.Specialized

Namespace App
Module SpectrumFileReader
#Region "Global Variables and Const"
    Public ExposureScale As Single
    ''' <summary>
    ''' Next slot of EncoderState.Factors01 to fill. The float converters and StoreSingle advance
    ''' it, and each trace resets it to 0.
    ''' </summary>
    Private writeIndex As Long
    ''' <summary>
    ''' Largest decoded value seen by the float converters. It starts at -32000, so only a larger
    ''' value is recorded.
    ''' </summary>
    Private maxValue As Double
    ''' <summary>
    ''' Smallest decoded value seen by the float converters. It starts at 32000, so only a smaller
    ''' value is recorded.
    ''' </summary>
    Private minValue As Double
    ''' <summary>
    ''' Start of the current 4-byte sample within sampleBytes. DecodeIbmSample and DecodeIeeeSample
    ''' read sampleBytes from this index up to this index + 3.
    ''' </summary>
    Private byteOffset As Long
    ''' <summary>
    ''' Output stream of the float converters and Convert16BitExtended. The cancel path in
    ''' Convert16Bit and Convert32Bit also disposes it when it is set.
    ''' </summary>
    Private outputStream As System.IO.FileStream
    Private byteIndex As Long
    Private valueBytes() As Byte
    ''' <summary>
    ''' Holds 1 or 2, as read by ReadHeader. Any other stored value falls back to 1, and Initialize
    ''' maps the result to LengthUnitCode.
    ''' </summary>
    Private byteOrder As Short
    Private intBuffer() As Integer
    Private singleBuffer() As Single
    ''' <summary>
    ''' Input text for ParseHexValue. Callers set it just before each call.
    ''' </summary>
    Private hexText As String
    Private sourceFileName As String
    Private byteBuffer() As Byte
    ''' <summary>
    ''' Builds the two-byte hex text in ReadExtendedHeader.
    ''' </summary>
    Private headerHex As String
    ''' <summary>
    ''' Samples per trace as read from the header. It sets the input stride and the read buffer
    ''' sizes. SampleCount, derived from it, sets how many samples are written.
    ''' </summary>
    Private samplesPerTrace As Long
    ''' <summary>
    ''' Format code from the header. It picks the byte order, the bytes per sample and the
    ''' converter, and DecodeSample checks it for the value 5.
    ''' </summary>
    Private dataFormat As Integer
    ''' <summary>
    ''' Raw header value that both header routines use to compute Precision01 and TimeRangeNs.
    ''' </summary>
    Private timeWindow As Single
    ''' <summary>
    ''' Holds one trace's samples in the order the decoders expect: the sign and exponent byte first
    ''' in each 4-byte group.
    ''' </summary>
    Private sampleBytes() As Byte
    ''' <summary>
    ''' Trace bytes exactly as read from the file. ConvertIbmFloat reverses each 4-byte group of it
    ''' into sampleBytes.
    ''' </summary>
    Private rawBytes() As Byte
    Private floatBuffer() As Single
    Private auxDouble1 As Double
    Private auxDouble2 As Double
    Private auxText1 As String
    Private auxLong As Long
    ''' <summary>
    ''' Set to 3841 by several routines. The converters use their own local headerOffset to locate
    ''' traces.
    ''' </summary>
    Private headerSize As Long
    ''' <summary>
    ''' Input bytes of one trace for 4-byte samples, and of 2-byte samples in Convert16BitExtended.
    ''' The extra 240 bytes of each stride are not counted.
    ''' </summary>
    Private traceByteCount As Long
    ''' <summary>
    ''' Single header byte that FileGet fills and ByteToHex converts.
    ''' </summary>
    Private headerByte As Byte
    Private auxByte As Byte
    ''' <summary>
    ''' Output of ByteToHex: the header byte as hex text of length 2.
    ''' </summary>
    Private hexByte As String
    ''' <summary>
    ''' Output of ParseHexValue. It is left unchanged when the parse check fails.
    ''' </summary>
    Private hexValue As Single
    Private traceBuffer() As Single
    ''' <summary>
    ''' Running peaks of the integer converters. Only Initialize resets them, so they carry over
    ''' between converter calls within one load.
    ''' </summary>
    Private peakMax As Single
    Private peakMin As Single
    ''' <summary>
    ''' Samples per trace as a Short. It is the input of ComputeRecordCount, so it must be set
    ''' before that call.
    ''' </summary>
    Public SampleRate As Short
    ''' <summary>
    ''' Read buffer of Convert16Bit and Convert16BitExtended. Its length sets how many 2-byte values
    ''' each FileGet reads.
    ''' </summary>
    Private shortSamples() As Short
    ''' <summary>
    ''' Read buffer of Convert32Bit. Its length sets how many 4-byte values each FileGet reads.
    ''' </summary>
    Private intSamples() As Integer
    Private singleSamples() As Single
    ''' <summary>
    ''' Working copy of headerByte that ByteToHex divides down to 0.
    ''' </summary>
    Private hexWork As Short
    Private auxSingle As Single
    Private auxText2 As String
    ''' <summary>
    ''' Result of DecodeIbmSample, or of DecodeIeeeSample when it is routed through DecodeSample.
    ''' </summary>
    Private ibmValue As Double
    Private auxDouble3 As Double
    Private auxShort As Short
    ''' <summary>
    ''' Power factor built by each decoder: 16 ^ exponent for IBM samples and 2 ^ exponent for IEEE
    ''' samples.
    ''' </summary>
    Private exponentValue As Single
    Private auxText3 As String
    Private mantissaByte As Byte
    ''' <summary>
    ''' Partial sums of the mantissa bits from the second, third and fourth byte of a sample. Each
    ''' decoder clears them first.
    ''' </summary>
    Private mantissaPart1 As Double
    Private mantissaPart2 As Double
    Private mantissaPart3 As Double
    Private mantissa As Double
    ''' <summary>
    ''' Result of DecodeIeeeSample.
    ''' </summary>
    Private ieeeValue As Single
#End Region
#Region "Flags"
    ''' <summary>
    ''' Four bytes that pair with the four 8-bit BitVector32 sections below.
    ''' </summary>
    Private flagBytes(3) As Byte
    ''' <summary>
    ''' CreateSection(255) makes an 8-bit section, and each later section is placed right after the
    ''' one before it. The four sections therefore cover bits 0–7, 8–15, 16–23 and 24–31 of a
    ''' BitVector32.
    ''' </summary>
    Private byteSection1 As BitVector32.Section = BitVector32.CreateSection(255)
    Private byteSection2 As BitVector32.Section = BitVector32.CreateSection(255, byteSection1)
    Private byteSection3 As BitVector32.Section = BitVector32.CreateSection(255, byteSection2)
    Private byteSection4 As BitVector32.Section = BitVector32.CreateSection(255, byteSection3)
#End Region
#Region "Gernal"
    ''' <summary>
    ''' Entry point of a load: it sets the culture, checks for the marker, runs the whole header
    ''' read and conversion, and then sets LengthUnitCode.
    ''' </summary>
    Public Sub Initialize()
        ' Sets the default culture for threads in the application domain from a name held in
        ' StringTable.
        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = ci

        sourceFileName = EncoderState.InputFilePath

        Dim fileNumber As Integer, charIndex As Integer, recordIndex As Integer
        ' The file is opened and closed here only to read its length and scan for the marker.
        ' Every later routine opens its own handle.
        fileNumber = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        ' LoadedFileLength holds the input length and bounds every trace count and end-of-file check below.
        EncoderState.LoadedFileLength = LOF(fileNumber)
        Dim markerBytes(4) As Byte, markerText As String
        ' Reads 5 bytes at each start position from 1 to 659, so the windows overlap and the
        ' marker is found at any of those starts. A match sets Flag17 and stops the scan.
        For recordIndex = 1 To 659
            markerText = Nothing
            FileGet(fileNumber, markerBytes, recordIndex)
            For charIndex = 0 To 4
                ' Builds the window text one byte per character, and the comparison below is made
                ' on its lower-case form.
                markerText = markerText & Chr(markerBytes(charIndex))
            Next

            If LCase(markerText) = StringTable.DecodeString(67681) Then
                EncoderState.Flag17 = True
                Exit For
            End If

        Next
        FileClose(fileNumber)

        peakMax = 0
        peakMin = 0

        ' ReadHeader also runs the conversion, so the output file is complete before LengthUnitCode is
        ' set below.
        ReadHeader()


        ' Format code 1 or an unreadable word gives LengthUnitCode 0, and code 2 gives 2.
        If byteOrder = 1 Then
            EncoderState.LengthUnitCode = 0
        Else
            EncoderState.LengthUnitCode = 2
        End If

    End Sub

    ''' <summary>
    ''' Reads the format code, sample count and time window, then sets trace counts and scales and
    ''' calls a converter. A format code above 8 switches every later header read to the opposite
    ''' byte order.
    ''' </summary>
    Private Sub ReadHeader()

        Dim pairBytes(1) As Byte, labelBytes(10) As Byte


        Dim headerValid As Boolean = True

        Dim hexPair As String
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        Dim byteOrderValue As Short
        ' Reads the 2-byte value at position 3255. FileGet positions are 1-based.
        FileGet(fileNumber, byteOrderValue, 3255)
        If byteOrderValue = 1 Or byteOrderValue = 2 Then
            byteOrder = byteOrderValue
        Else
            byteOrder = 1
        End If

        ' Every input is handled as one channel.
        EncoderState.FileChannelCount = 1

        hexPair = ""
        ' The byte at 3226 forms the high half of the text and the byte at 3225 the low half. The
        ' word is therefore read with its low byte first in the file.
        FileGet(fileNumber, headerByte, 3226)
        ByteToHex()
        hexPair = hexByte
        FileGet(fileNumber, headerByte, 3225)
        ByteToHex()
        hexPair = hexPair & hexByte

        hexText = hexPair

        ParseHexValue()
        dataFormat = hexValue


        ' A code above 8 means the first read took the bytes in the wrong order, so they are read
        ' again the other way round. Example: 0 at 3225 and 1 at 3226 first give 256, and the
        ' re-read gives 1.
        If dataFormat > 8 Then
            hexPair = ""
            FileGet(fileNumber, headerByte, 3225)
            ByteToHex()
            hexPair = hexByte
            FileGet(fileNumber, headerByte, 3226)
            ByteToHex()
            hexPair = hexPair & hexByte

            hexText = hexPair

            ParseHexValue()
            dataFormat = hexValue

            hexPair = ""
            hexValue = 0
            ' In this branch the sample count comes from 3221 and 3222, high byte first.
            FileGet(fileNumber, headerByte, 3221)
            ByteToHex()
            hexPair = hexByte
            FileGet(fileNumber, headerByte, 3222)
            ByteToHex()
            hexPair = hexPair & hexByte

            hexText = hexPair
            ParseHexValue()
            samplesPerTrace = hexValue
            EncoderState.SampleCount = samplesPerTrace

            hexPair = ""
            hexValue = 0
            FileGet(fileNumber, headerByte, 3717)
            ByteToHex()
            hexPair = hexByte
            FileGet(fileNumber, headerByte, 3718)
            ByteToHex()
            hexPair = hexPair & hexByte
            hexText = hexPair
            ParseHexValue()
            timeWindow = hexValue

            ' timeWindow is scaled by 1e-12 and inverted. The range below multiplies that period
            ' back in, so the result equals samplesPerTrace × timeWindow × 0.001, the same formula
            ' the other branch uses.
            EncoderState.Precision01 = 1 / (timeWindow * 0.000000000001)
            Dim rangeValue As Single
            ' Example: 512 samples with a timeWindow of 100 give 512 × 100e-12 × 1e9 = 51.2, which
            ' is formatted with a pattern taken from StringTable.
            rangeValue = samplesPerTrace * (1 / EncoderState.Precision01) * 1000000000
            EncoderState.TimeRangeNs = Format(rangeValue, StringTable.DecodeString(20620))
            FileClose(fileNumber)


            headerSize = 3841

            ' TotalTraceCount is provisional here: ConvertExtendedByFormat and the converter it calls both
            ' recompute it.
            EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - 3600 - 240) / (EncoderState.SampleCount + 240)

            ' SampleRate must be set before ComputeRecordCount, because ComputeRecordCount reads
            ' it to derive SampleCount. The converter called next relies on SampleCount.
            EncoderState.Factor08 = 6
            SampleRate = samplesPerTrace
            ComputeRecordCount()
            ConvertExtendedByFormat()
        Else

            hexPair = ""
            hexValue = 0
            ' Here the byte at 3222 is the high half, so the sample count is read with its low
            ' byte first, the same order as the format code.
            FileGet(fileNumber, headerByte, 3222)
            ByteToHex()
            hexPair = hexByte

            FileGet(fileNumber, headerByte, 3221)
            ByteToHex()
            hexPair = hexPair & hexByte

            hexText = hexPair
            ParseHexValue()
            samplesPerTrace = hexValue

            ' This is the trace count from the file length, with 2 bytes per sample plus 240
            ' header bytes per trace. Example: LoadedFileLength = 16240 with 500 samples gives (16240 -
            ' 3840) / 1240 = 10.
            If dataFormat = 3 Then  'imitation of 16bit
                EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - 3600 - 240) / (samplesPerTrace * 2 + 240)
            End If

            If dataFormat = 8 Then  '8bit real number
                ' Format code 8 counts 1 byte per sample and 240 header bytes per trace.
                EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - 3600 - 240) / (samplesPerTrace + 240)
            End If

            If dataFormat <> 3 And dataFormat <> 8 Then
                ' Every other code counts 4 bytes per sample.
                EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - 3600 - 240) / (samplesPerTrace * 4 + 240)
            End If

            hexPair = ""
            hexValue = 0
            ' The time window comes from 3217 and 3218, low byte first.
            FileGet(fileNumber, headerByte, 3218)
            ByteToHex()
            hexPair = hexByte
            FileGet(fileNumber, headerByte, 3217)
            ByteToHex()
            hexPair = hexPair & hexByte
            hexText = hexPair
            ParseHexValue()
            timeWindow = hexValue

            Dim rangeValue As Single
            ' Example: 500 samples with a timeWindow of 200 give 500 × 200 × 0.001 = 100.
            rangeValue = samplesPerTrace * timeWindow * 0.001
            EncoderState.TimeRangeNs = Format(rangeValue, StringTable.DecodeString(20620))

            EncoderState.Factor08 = 6
            FileClose(fileNumber)
            ' The file is already closed here, and SampleRate is set before ComputeRecordCount,
            ' which needs it.
            SampleRate = samplesPerTrace
            ComputeRecordCount()

            ' A value of 1000 or more selects the 16-bit scale, and 255 or less the 8-bit one.
            ' Values from 256 to 999 leave AmplitudeMax, Factor07 and SampleBitDepth as they were.
            If EncoderState.AmplitudeMax >= 1000 Then
                EncoderState.AmplitudeMax = 32767
                EncoderState.Factor07 = 32767
                EncoderState.SampleBitDepth = 16
            End If
            If EncoderState.AmplitudeMax <= 255 Then
                EncoderState.SampleBitDepth = 8
                EncoderState.AmplitudeMax = 128
                EncoderState.Factor07 = 128
            End If

            ConvertByFormat()
        End If


    End Sub

    ''' <summary>
    ''' Works like the big-endian and little-endian branches of ReadHeader, but it reads the sample
    ''' count at 3715–3716 and the time window at 3717–3718 in both branches. It then runs
    ''' Convert16BitExtended for codes above 8 and Convert16Bit otherwise.
    ''' </summary>
    Private Sub ReadExtendedHeader()

        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        headerHex = ""
        ' Reads the format code the same way as ReadHeader, with 3226 as the high byte, and
        ' re-reads it the other way when it is above 8.
        FileGet(fileNumber, headerByte, 3226)
        ByteToHex()
        headerHex = hexByte
        FileGet(fileNumber, headerByte, 3225)
        ByteToHex()
        headerHex = headerHex & hexByte

        hexText = headerHex
        ParseHexValue()
        dataFormat = hexValue

        If dataFormat > 8 Then
            headerHex = ""
            hexValue = 0
            ' For codes above 8, 3715 is the high byte and 3716 the low byte.
            FileGet(fileNumber, headerByte, 3715)
            ByteToHex()
            headerHex = hexByte
            FileGet(fileNumber, headerByte, 3716)
            ByteToHex()
            headerHex = headerHex & hexByte

            hexText = headerHex
            ParseHexValue()
            samplesPerTrace = hexValue
            EncoderState.SampleCount = samplesPerTrace


            headerHex = ""
            hexValue = 0
            FileGet(fileNumber, headerByte, 3717)
            ByteToHex()
            headerHex = hexByte
            FileGet(fileNumber, headerByte, 3718)
            ByteToHex()
            headerHex = headerHex & hexByte

            hexText = headerHex
            ParseHexValue()
            timeWindow = hexValue


            ' Same period computation as in ReadHeader, so TimeRangeNs again equals
            ' samplesPerTrace × timeWindow × 0.001.
            EncoderState.Precision01 = 1 / (timeWindow * 0.000000000001)
            Dim rangeValue As Single
            rangeValue = samplesPerTrace * (1 / EncoderState.Precision01) * 1000000000

            EncoderState.TimeRangeNs = Format(rangeValue, StringTable.DecodeString(20620))
            FileClose(fileNumber)

            headerSize = 3841


            EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - 3600 - 240) / (EncoderState.SampleCount + 240)

            SampleRate = samplesPerTrace
            ComputeRecordCount()
            Convert16BitExtended()
            EncoderState.Factor08 = 6

        Else

            headerHex = ""
            hexValue = 0
            ' For codes up to 8 the byte order is reversed: 3716 is the high byte and 3715 the low
            ' byte.
            FileGet(fileNumber, headerByte, 3716)
            ByteToHex()
            headerHex = hexByte

            FileGet(fileNumber, headerByte, 3715)
            ByteToHex()
            headerHex = headerHex & hexByte

            hexText = headerHex
            ParseHexValue()
            samplesPerTrace = hexValue
            EncoderState.SampleCount = samplesPerTrace

            headerHex = ""
            hexValue = 0
            FileGet(fileNumber, headerByte, 3718)
            ByteToHex()
            headerHex = hexByte

            FileGet(fileNumber, headerByte, 3717)
            ByteToHex()
            headerHex = headerHex & hexByte

            hexText = headerHex

            ParseHexValue()
            timeWindow = hexValue

            EncoderState.Precision01 = 1 / (timeWindow * 0.000000000001)

            Dim rangeValue As Single
            rangeValue = samplesPerTrace * (1 / EncoderState.Precision01) * 1000000000

            EncoderState.TimeRangeNs = Format(rangeValue, StringTable.DecodeString(20620))
            FileClose(fileNumber)

            headerSize = 3841


            EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - 3600 - 240) / (EncoderState.SampleCount + 240)
            EncoderState.Factor08 = 6
            SampleRate = samplesPerTrace

            ComputeRecordCount()
            Convert16Bit()

        End If

    End Sub

#End Region

#Region "Calc and Set Index"

    ''' <summary>
    ''' Turns hexText into a number in hexValue. It drops a two-character prefix taken from
    ''' StringTable, pads the digits on the left to eight characters and splits them into four
    ''' two-character pairs. Each pair is converted with the same table prefix through implicit
    ''' String-to-number conversion, which Option Strict Off allows.
    ''' </summary>
    Private Sub ParseHexValue()

        Dim hexString As String, digits As String
        hexString = hexText
        digits = hexString

        ' The prefix test is case-insensitive because the text is upper-cased first.
        If UCase(Left(hexString, 2)) = StringTable.DecodeString(63233) Then
            digits = Mid(hexString, 3)
        End If

        digits = Right(StringTable.DecodeString(67692) & digits, 8)

        ' When the combined text is not numeric, the block is skipped and hexValue keeps its
        ' earlier value. For that reason several callers set hexValue to 0 first.
        If IsNumeric(StringTable.DecodeString(63233) & digits) = True Then

            Dim byte0 As Integer, byte2 As Integer
            Dim byte1 As Long, byte3 As Long

            ' byte0 is the rightmost pair and byte3 the leftmost, so the leftmost pair is the most
            ' significant.
            byte0 = StringTable.DecodeString(63233) & Right(digits, 2)
            byte1 = StringTable.DecodeString(63233) & Mid(digits, 5, 2)
            byte2 = StringTable.DecodeString(63233) & Mid(digits, 3, 2)
            byte3 = StringTable.DecodeString(63233) & Left(digits, 2)

            ' Example: pairs with the values 0, 0, 1 and 244 give 1 × 256 + 244 = 500. The Single
            ' literal makes the sum Single arithmetic.
            hexValue = (((byte3 * 256 + byte2) * 65536.0F) + (byte1 * 256)) + byte0

        End If

    End Sub

    ''' <summary>
    ''' Dispatches on the header format code: 1 and 5 go to ConvertIbmFloat, 2 to Convert32Bit and 3
    ''' to Convert16Bit. Any other code shows a message and clears WorkFilePath.
    ''' </summary>
    Private Sub ConvertByFormat()

        ' ReadHeader has already called ComputeRecordCount, so the calls for codes 3 and 5 below
        ' only repeat it with the same SampleRate.
        headerSize = 3841
        EncoderState.Factor08 = 6

        If dataFormat = 3 Then
            ComputeRecordCount()
            Convert16Bit()
        End If

        If dataFormat = 1 Then
            ConvertIbmFloat()
        End If

        If dataFormat = 2 Then
            Convert32Bit()
        End If

        If dataFormat = 5 Then
            ComputeRecordCount()
            ConvertIbmFloat()
        End If

        If dataFormat <> 1 And _
            dataFormat <> 2 And _
            dataFormat <> 3 And _
            dataFormat <> 5 Then
            Dim response As MsgBoxResult
            response = MsgBox(StringTable.DecodeString(67707), MsgBoxStyle.Information, StringTable.DecodeString(18968))
            EncoderState.WorkFilePath = ""
        End If
    End Sub

    ''' <summary>
    ''' Dispatcher for files whose format code was above 8. Code 3 goes to Convert16BitExtended, 1
    ''' to ConvertIbmFloatDirect and 5 to ConvertIeeeFloat. Any other code, including 2, shows the
    ''' message and clears WorkFilePath.
    ''' </summary>
    Private Sub ConvertExtendedByFormat()

        headerSize = 3841

        ' Each converter recomputes TotalTraceCount again from its own header offset.
        EncoderState.TotalTraceCount = (EncoderState.LoadedFileLength - headerSize) / (EncoderState.SampleCount + 240)

        If dataFormat = 3 Then
            ComputeRecordCount()
            Convert16BitExtended()
        End If

        If dataFormat = 1 Then
            ComputeRecordCount()
            ConvertIbmFloatDirect()
        End If

        If dataFormat = 5 Then
            ComputeRecordCount()
            ConvertIeeeFloat()
        End If

        If dataFormat <> 1 And _
            dataFormat <> 3 And _
            dataFormat <> 5 Then
            MsgBox(StringTable.DecodeString(67707), MsgBoxStyle.Information, StringTable.DecodeString(18968))
            EncoderState.WorkFilePath = ""
        End If

    End Sub

    ''' <summary>
    ''' Rounds SampleRate down to a multiple of 4 and stores it in SampleCount, which sets how many
    ''' samples per trace are written. Example: 1001 gives 1000, and 1000 stays 1000. Input strides
    ''' still use samplesPerTrace, so with 1001 samples the last one of each trace is read but not
    ''' written.
    ''' </summary>
    Public Sub ComputeRecordCount()

        ' The two tests compare the same quotient with = and <>, so exactly one of them assigns
        ' SampleCount.
        If SampleRate / 4.0# = Fix(SampleRate / 4.0#) Then
            EncoderState.SampleCount = SampleRate
        End If

        If SampleRate / 4.0# <> Fix(SampleRate / 4.0#) Then
            Dim quarterRate As Short
            ' Fix truncates the quotient before it is multiplied back by 4, which rounds down to a
            ' multiple of 4.
            quarterRate = CShort(Fix(SampleRate / 4.0#))
            EncoderState.SampleCount = quarterRate * 4
        End If

    End Sub
    ''' <summary>
    ''' Converts 2-byte integer samples into Single records written with FilePut. It stops at the
    ''' end of the file or on cancel. Afterwards it derives ScansPerMeter from two values in the
    ''' header block before the last trace and fixes the amplitude scale at 32767.
    ''' </summary>
    Private Sub Convert16Bit()

        Dim traceOffset As Long
        Dim sampleIndex As Long

        Dim sampleValue As Single

        Dim traceIndex As Long, writePosition As Long
        Dim traceBytes As Long

        Dim headerOffset As Long
        headerOffset = 3841

        writePosition = 1
        ' Input bytes of one trace. The stride between traces adds 240 header bytes to it.
        traceBytes = samplesPerTrace * 2

        ' The buffer holds samplesPerTrace values, so each FileGet below reads the full input
        ' trace, even when only SampleCount of them are written.
        ReDim shortSamples(samplesPerTrace - 1)

        ' The main window's bar counts from 1 to TotalTraceCount + 1 and the import dialog's bar
        ' from 0 to TotalTraceCount. Both are advanced in the loop.
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        Dim inputFile As Integer
        inputFile = FreeFile()

        FileOpen(inputFile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        Dim outputFile As Integer
        outputFile = FreeFile()
        ' Any earlier work file is deleted first, because FilePut overwrites only the bytes it
        ' writes and would leave an older, longer file's tail in place.
        If System.IO.File.Exists(EncoderState.WorkFilePath) = True Then Kill(EncoderState.WorkFilePath)
        FileOpen(outputFile, EncoderState.WorkFilePath, OpenMode.Binary)

        writePosition = 1

        ' This recount replaces the one ReadHeader made and sets the loop bound and the dialog bar
        ' maximum.
        EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - headerOffset) / (EncoderState.SampleCount + 240)

        My.Forms.dlgImportFile.ImportProgressBar.Maximum = EncoderState.TotalTraceCount
        My.Forms.dlgImportFile.ImportProgressBar.Value = 0

        ' ScansPerMeter is cleared here, and every path after the loop sets it again.
        EncoderState.ScansPerMeter = 0

        Dim traceScale As Short
        Dim traceCountValue As Integer
        Dim traceCount As Long
        Dim divisor As Single

        For traceIndex = 0 To EncoderState.TotalTraceCount - 1
            ' DoEvents lets queued UI events run, which is how StopRequested can become True during the
            ' loop. The check right after then closes the files and stops.
            System.Windows.Forms.Application.DoEvents()

            If EncoderState.StopRequested = True Then
                EncoderState.WorkFilePath = ""
                FileClose(inputFile)
                FileClose(outputFile)
                My.Forms.dlgImportFile.Close()
                If outputStream IsNot Nothing Then
                    outputStream.Dispose()
                End If

                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            Else
                My.Forms.dlgImportFile.ImportProgressBar.Value = traceIndex + 1
            End If
            ' Example: 500 samples give a stride of 1240, so trace 2 starts at 3841 + 2 × 1240 =
            ' 6321.
            traceOffset = headerOffset + (traceBytes + 240) * traceIndex
            ' Stops before reading a trace whose samples would run past the end of the file, and
            ' leaves TotalTraceCount at traceIndex, the number of traces read.
            If traceOffset + samplesPerTrace * 2 - 1 > EncoderState.LoadedFileLength Then
                EncoderState.TotalTraceCount = traceIndex
                Exit For
            End If

            ' FileGet fills shortSamples from traceOffset, two bytes per value.
            FileGet(inputFile, shortSamples, traceOffset)

            ' A fresh array for each trace starts zeroed, so the four trailer slots after
            ' SampleCount are written as 0.
            ReDim EncoderState.Factors01(EncoderState.SampleCount + 3)

            For sampleIndex = 0 To EncoderState.SampleCount - 1

                ' A Short cannot exceed 32767, so only -32768 is changed, to -32767.
                If shortSamples(sampleIndex) > 32767 Then shortSamples(sampleIndex) = 32767
                If shortSamples(sampleIndex) < -32767 Then shortSamples(sampleIndex) = -32767

                sampleValue = shortSamples(sampleIndex)
                EncoderState.Factors01(sampleIndex) = sampleValue
                If sampleValue > peakMax Then
                    peakMax = sampleValue
                End If
                If sampleValue < peakMin Then
                    peakMin = sampleValue
                End If

            Next

            FilePut(outputFile, EncoderState.Factors01, writePosition)
            ' Every output record is SampleCount + 4 Singles long, the same layout the float converters
            ' write explicitly. FilePut writes all SampleCount + 4 values, the trailer as 0. Example:
            ' SampleCount = 500 gives 2016 bytes per record, and record 3 starts at position 1 + 3 ×
            ' 2016 = 6049.
            writePosition = (EncoderState.SampleCount + 4) * 4 + writePosition

            ' The main bar lags one step behind the dialog bar, which was set to traceIndex + 1.
            My.Forms.MDIParent1.PrBar.Value = traceIndex

            ' This is the 4-byte Integer at offset 72 of the 240-byte block just before the
            ' samples of trace traceIndex. Example: trace 0 gives 3841 - 240 + 72 = 3673. Each
            ' pass overwrites it, so the last trace read supplies the value.
            traceOffset = headerOffset + (traceBytes + 240) * traceIndex - 240 + 72
            FileGet(inputFile, traceCountValue, traceOffset)

        Next

        traceCount = traceCountValue
        ' A cancel has closed the input file, so no scale is read from it.
        If EncoderState.StopRequested = True Then traceCount = 0

        ' A traceCount of 0, whether read from the file or forced by a cancel, gives ScansPerMeter
        ' = 1.
        If traceCount <> 0 Then

            ' traceIndex is the value the loop left: TotalTraceCount after a full run, or the index where it
            ' exited early. The 2-byte value at header offset 70 is read relative to that index.
            ' Both are one past the last trace read, so the header read is that of trace traceIndex - 1.
            traceOffset = headerOffset + (traceBytes + 240) * (traceIndex - 1) - 240 + 70
            FileGet(inputFile, traceScale, traceOffset)

            ' A positive traceScale multiplies and a negative one divides. A traceScale of 0
            ' leaves divisor at 0, which ends in ScansPerMeter = 1. Example: traceCount 50 with
            ' traceScale -10 gives |50 / -10| = 5, and with TotalTraceCount = 1000 ScansPerMeter = 200.
            If traceScale > 0 Then
                divisor = traceCount * traceScale
            End If

            If traceScale < 0 Then
                divisor = traceCount / traceScale
            End If

            If divisor < 0 Then
                divisor = divisor * -1
            End If

            If divisor <> 0 Then
                EncoderState.ScansPerMeter = Math.Round(EncoderState.TotalTraceCount / divisor)
            Else
                EncoderState.ScansPerMeter = 1
            End If
        Else
            EncoderState.ScansPerMeter = 1
        End If

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(inputFile)
        FileClose(outputFile)

        ' The amplitude scale is fixed at the full 16-bit range, whatever peaks were found.
        EncoderState.AmplitudeMax = 32767
        EncoderState.Factor07 = 32767

        If EncoderState.StopRequested = False Then
            EncoderState.LoadSucceeded = True
        End If

        Dim roundedFactor As Single
        ' ScansPerMeter is formatted with a StringTable pattern and converted back to Single, so
        ' it keeps only what the pattern prints.
        roundedFactor = Format(EncoderState.ScansPerMeter, StringTable.DecodeString(21587))
        EncoderState.ScansPerMeter = roundedFactor

    End Sub
    ''' <summary>
    ''' Same flow as Convert16Bit for 4-byte integer samples, except that AmplitudeMax and Factor07
    ''' come from the measured positive peak.
    ''' </summary>
    Private Sub Convert32Bit()

        Dim traceIndex As Long
        Dim traceOffset As Long
        Dim writePosition As Long
        Dim sampleIndex As Long
        Dim traceBytes As Long


        Dim sampleValue As Integer

        Dim headerOffset As Long
        headerOffset = 3841

        writePosition = 1
        ' Four bytes per input sample, so the trace stride is samplesPerTrace × 4 + 240.
        traceBytes = samplesPerTrace * 4

        ReDim intSamples(samplesPerTrace - 1)

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True

        Dim inputFile As Integer
        inputFile = FreeFile()

        FileOpen(inputFile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        Dim outputFile As Integer
        outputFile = FreeFile()
        If System.IO.File.Exists(EncoderState.WorkFilePath) = True Then Kill(EncoderState.WorkFilePath)
        FileOpen(outputFile, EncoderState.WorkFilePath, OpenMode.Binary)

        writePosition = 1


        EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - headerOffset) / (EncoderState.SampleCount + 240)


        My.Forms.dlgImportFile.ImportProgressBar.Maximum = EncoderState.TotalTraceCount
        My.Forms.dlgImportFile.ImportProgressBar.Value = 0

        EncoderState.ScansPerMeter = 0

        Dim traceScale As Short, traceCountValue As Integer, traceCount As Long, divisor As Single
        For traceIndex = 0 To EncoderState.TotalTraceCount - 1
            System.Windows.Forms.Application.DoEvents()

            If EncoderState.StopRequested = True Then
                EncoderState.WorkFilePath = ""
                FileClose(inputFile)
                FileClose(outputFile)
                My.Forms.dlgImportFile.Close()
                If outputStream IsNot Nothing Then
                    outputStream.Dispose()
                End If

                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            Else
                My.Forms.dlgImportFile.ImportProgressBar.Value = traceIndex + 1
            End If


            traceOffset = headerOffset + (traceBytes + 240) * traceIndex
            ' Stops before a trace whose samples would run past the file end, and leaves
            ' TotalTraceCount at the number of traces read.
            If traceOffset + samplesPerTrace * 4 - 1 > EncoderState.LoadedFileLength Then
                EncoderState.TotalTraceCount = traceIndex
                Exit For
            End If

            FileGet(inputFile, intSamples, traceOffset)

            ReDim EncoderState.Factors01(EncoderState.SampleCount + 3)

            For sampleIndex = 0 To EncoderState.SampleCount - 1
                ' Each Integer is copied into the Single array. Values above 2^24 in magnitude
                ' lose low-order digits in that conversion.
                sampleValue = intSamples(sampleIndex)
                EncoderState.Factors01(sampleIndex) = sampleValue
                If sampleValue > peakMax Then
                    peakMax = sampleValue
                End If
                If sampleValue < peakMin Then
                    peakMin = sampleValue
                End If
            Next

            FilePut(outputFile, EncoderState.Factors01, writePosition)
            writePosition = (EncoderState.SampleCount + 4) * 4 + writePosition

            My.Forms.MDIParent1.PrBar.Value = traceIndex

            ' Reads the Integer at offset 72 of the block before this trace, as in Convert16Bit.
            traceOffset = headerOffset + (traceBytes + 240) * traceIndex - 240 + 72

            FileGet(inputFile, traceCountValue, traceOffset)

        Next

        traceCount = traceCountValue
        ' A cancel has closed the input file, so no scale is read from it.
        If EncoderState.StopRequested = True Then traceCount = 0

        If traceCount <> 0 Then
            ' Reads the 2-byte value at offset 70 of the block before the last trace read.
            traceOffset = headerOffset + (traceBytes + 240) * (traceIndex - 1) - 240 + 70

            FileGet(inputFile, traceScale, traceOffset)

            ' The sign rule is the same as in Convert16Bit: a positive traceScale multiplies, a
            ' negative one divides, and 0 ends in ScansPerMeter = 1.
            If traceScale > 0 Then
                divisor = traceCount * traceScale
            End If

            If traceScale < 0 Then
                divisor = traceCount / traceScale
            End If

            If divisor < 0 Then
                divisor = divisor * -1
            End If

            If divisor <> 0 Then
                EncoderState.ScansPerMeter = Math.Round(EncoderState.TotalTraceCount / divisor)
            Else
                EncoderState.ScansPerMeter = 1
            End If
        Else
            EncoderState.ScansPerMeter = 1
        End If

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(inputFile)

        FileClose(outputFile)

        ' Only peaks of 33000 or more are capped to 32767. Factor07 always takes the same value as
        ' AmplitudeMax.
        EncoderState.AmplitudeMax = Fix(peakMax)
        EncoderState.Factor07 = Fix(peakMax)

        If EncoderState.AmplitudeMax >= 33000 Then
            EncoderState.AmplitudeMax = 32767
            EncoderState.Factor07 = 32767
        End If

        If EncoderState.StopRequested = False Then
            EncoderState.LoadSucceeded = True
        End If

    End Sub

    ''' <summary>
    ''' Converts 4-byte float samples in two passes. The first pass finds the largest decoded value,
    ''' and from it comes a factor that maps that value to 32767. The second pass applies the
    ''' factor, clamps to ±32767 and writes Single records to outputStream. Each 4-byte group is
    ''' reversed before decoding, and DecodeSample picks IEEE decoding for code 5 and IBM decoding
    ''' otherwise.
    ''' </summary>
    Private Sub ConvertIbmFloat()

        ' LoadSucceeded stays False unless the conversion ends without StopRequested set.
        EncoderState.LoadSucceeded = False ' not save orginal data   if true = save data

        Dim traceIndex As Long
        Dim sampleIndex As Long
        Dim traceCount As Long
        Dim traceOffset As Long
        Dim tempFileName As String
        Dim freeHandle As Long
        freeHandle = FreeFile()

        tempFileName = My.Computer.FileSystem.GetTempFileName()

        Dim headerOffset As Long, lastByteIndex As Long
        headerOffset = 3841
        ' sampleBytes and rawBytes both hold one trace of 4-byte samples, indexed 0 to
        ' lastByteIndex.
        lastByteIndex = (samplesPerTrace * 4) - 1

        traceByteCount = samplesPerTrace * 4
        ReDim sampleBytes(lastByteIndex)
        ReDim rawBytes(lastByteIndex)

        Dim inputFile As Integer
        inputFile = FreeFile()
        FileOpen(inputFile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        Dim fileLength As Long
        fileLength = LOF(inputFile)

        ' File.OpenWrite opens an existing file without truncating it and starts writing at offset
        ' 0, so the length is then cut to 0 and no bytes of an earlier file stay beyond the new data.
        outputStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)
        outputStream.SetLength(0)


        ' This is a first estimate of the trace count from the file length. Example: 227840 bytes
        ' with SampleCount = 500 gives (227840 - 3840) / 2240 = 100. The end-of-file check in the loops
        ' can lower it.
        EncoderState.TotalTraceCount = (fileLength - 3600 - 240) / (EncoderState.SampleCount * 4 + 240)

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        ' IsReady is cleared before conversion. Convert16BitExtended tests the same flag when it
        ' pads each record.
        AppSettings3.IsReady = False
        maxValue = -32000
        minValue = 32000
        ' Factors01 has SampleCount + 1 slots here. writeIndex fills one slot per decoded sample
        ' of each trace.
        ReDim EncoderState.Factors01(EncoderState.SampleCount)

        Dim byteStart As Integer
        Dim power As Short
        power = -1

        ' Fills powersOfHalf(k) with 2^-(k + 1), from 0.5 down to 2^-24. DecodeIbmSample needs
        ' this table.
        For traceIndex = 0 To 23
            powersOfHalf(traceIndex) = 2 ^ power
            power = power - 1
        Next

        ' Reads the Integer at offset 80 of the block before the last estimated trace, into
        ' initialCount.
        traceOffset = headerOffset + (traceByteCount + 240) * (EncoderState.TotalTraceCount - 1) - 240 + 80
        Dim initialCount As Integer
        FileGet(inputFile, initialCount, traceOffset)

        Dim upperIndex As Integer
        Dim sampleValue As Single, scaleFactor As Single
        Dim traceCountValue As Integer
        Dim traceScale As Short

        ' The first pass only decodes, to find maxValue. Nothing is written and no cancel check is
        ' made in it.
        For traceIndex = 0 To EncoderState.TotalTraceCount - 1

            My.Forms.MDIParent1.PrBar.Value = traceIndex
            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex

            writeIndex = 0

            ' A trace that would run past the end stops the pass, and TotalTraceCount becomes
            ' traceIndex + 1. The second pass then stops at the same index through the same test.
            If traceOffset + samplesPerTrace * 4 - 1 > fileLength Then
                EncoderState.TotalTraceCount = traceIndex + 1
                Exit For
            End If

            FileGet(inputFile, rawBytes, traceOffset)

            upperIndex = UBound(rawBytes)

            ' Reverses each group: file bytes A B C D become D C B A. The byte last in the file
            ' therefore becomes the sign and exponent byte that the decoders read first.
            For byteStart = 0 To upperIndex Step 4

                byteOffset = byteStart
                sampleBytes(byteOffset) = rawBytes(byteOffset + 3)
                sampleBytes(byteOffset + 1) = rawBytes(byteOffset + 2)
                sampleBytes(byteOffset + 2) = rawBytes(byteOffset + 1)
                sampleBytes(byteOffset + 3) = rawBytes(byteOffset)
                DecodeSample()
                If ibmValue > maxValue Then maxValue = ibmValue

            Next

        Next

        ' Example: a largest value of 1024 gives 32767 / 1024 ≈ 32.0. Both the divisor and the
        ' quotient are first rounded through StringTable format patterns. A maxValue of 0 leaves
        ' the samples unscaled.
        If maxValue <> 0 Then
            sampleValue = 32767 / CDbl(Format(maxValue, StringTable.DecodeString(67784)))
            scaleFactor = CSng(Format(sampleValue, StringTable.DecodeString(67801)))
        Else
            scaleFactor = 1
        End If
        ' The second pass finds the largest scaled sample afresh.
        maxValue = -32000

        My.Forms.MDIParent1.PrBar.Value = 0

        ' The second pass repeats the read and decode, then scales, clamps and writes each trace.
        ' Cancel is checked only here.
        For traceIndex = 0 To EncoderState.TotalTraceCount - 1

            System.Windows.Forms.Application.DoEvents()


            If EncoderState.StopRequested = True Then

                EncoderState.LoadSucceeded = False
                EncoderState.WorkFilePath = ""
                FileClose(inputFile)

                outputStream.Close()
                outputStream.Dispose()
                My.Forms.MDIParent1.PrBar.Visible = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            Else
                My.Forms.MDIParent1.PrBar.Value = traceIndex
            End If

            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex

            writeIndex = 0

            If traceOffset + samplesPerTrace * 4 - 1 > fileLength Then
                EncoderState.TotalTraceCount = traceIndex + 1
                Exit For
            End If

            FileGet(inputFile, rawBytes, traceOffset)

            upperIndex = UBound(rawBytes)

            For byteStart = 0 To upperIndex Step 4

                byteOffset = byteStart
                sampleBytes(byteOffset) = rawBytes(byteOffset + 3)
                sampleBytes(byteOffset + 1) = rawBytes(byteOffset + 2)
                sampleBytes(byteOffset + 2) = rawBytes(byteOffset + 1)
                sampleBytes(byteOffset + 3) = rawBytes(byteOffset)
                DecodeSample()

                EncoderState.Factors01(writeIndex) = ibmValue

                ' minValue and maxValue here track the scaled values, so AmplitudeMax reflects the
                ' rescaled data.
                If ibmValue * scaleFactor > maxValue Then
                    maxValue = ibmValue * scaleFactor
                End If

                If ibmValue * scaleFactor < minValue Then
                    minValue = ibmValue * scaleFactor
                End If

                If byteStart >= 4 Then EncoderState.Factors01(writeIndex) = ibmValue * scaleFactor

                writeIndex = writeIndex + 1

            Next

            ' Writes only the first SampleCount values, each as the four bytes BitConverter gives
            ' for a Single.
            For sampleIndex = 0 To EncoderState.SampleCount - 1


                If EncoderState.Factors01(sampleIndex) > 32767 Then EncoderState.Factors01(sampleIndex) = 32767
                If EncoderState.Factors01(sampleIndex) < -32767 Then EncoderState.Factors01(sampleIndex) = -32767


                sampleValue = EncoderState.Factors01(sampleIndex)
                valueBytes = BitConverter.GetBytes(sampleValue)

                byteIndex = 0
                While byteIndex <= 3

                    outputStream.WriteByte(valueBytes(byteIndex))
                    byteIndex = byteIndex + 1

                End While

            Next

            ' Pads each record with four zero Singles so it is SampleCount + 4 values long, matching
            ' the record stride of Convert16Bit and Convert32Bit.
            For sampleIndex = 0 To 3

                sampleValue = 0
                valueBytes = BitConverter.GetBytes(sampleValue)

                byteIndex = 0
                While byteIndex <= 3

                    outputStream.WriteByte(valueBytes(byteIndex))
                    byteIndex = byteIndex + 1

                End While
            Next

            ' Reads the Integer at offset 72 of the block before this trace, as in the integer
            ' converters.
            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex - 240 + 72
            FileGet(inputFile, traceCountValue, traceOffset)

        Next

        traceCount = traceCountValue
        ' A cancel has closed the input file, so no scale is read from it.
        If EncoderState.StopRequested = True Then traceCount = 0

        If traceCount <> 0 Then
            traceOffset = headerOffset + (traceByteCount + 240) * (traceIndex - 1) - 240 + 70
            FileGet(inputFile, traceScale, traceOffset)

            ' sampleValue serves as the divisor here. With traceScale 0 it keeps its last value,
            ' which is the 0 of the final padding write once a record has been written.
            If traceScale > 0 Then
                sampleValue = traceCount * traceScale
            End If

            If traceScale < 0 Then
                sampleValue = traceCount / traceScale
            End If

            If sampleValue < 0 Then
                sampleValue = sampleValue * -1
            End If

            If sampleValue <> 0 Then
                EncoderState.ScansPerMeter = Math.Round(EncoderState.TotalTraceCount / sampleValue)
            Else
                EncoderState.ScansPerMeter = 1
            End If

        Else
            EncoderState.ScansPerMeter = 1
        End If

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(inputFile)
        outputStream.Close()


        ' AmplitudeMax takes maxValue or minValue, whichever has the larger magnitude. minValue is
        ' first floored at -32767, and the result is capped at 32767.
        If minValue * -1 > 32767 Then minValue = -32767
        If maxValue >= minValue * -1 Then EncoderState.AmplitudeMax = CSng(maxValue)
        If maxValue < minValue * -1 Then EncoderState.AmplitudeMax = CSng(minValue)
        If EncoderState.AmplitudeMax >= 32767 Then EncoderState.AmplitudeMax = 32767
        EncoderState.SampleBitDepth = 16
        If EncoderState.StopRequested = False Then EncoderState.LoadSucceeded = True

    End Sub

    ''' <summary>
    ''' Single-pass IBM float conversion that writes the decoded values without rescaling and
    ''' without byte reversal. Values beyond ±32767 are clamped, and each record is padded with four
    ''' zero Singles.
    ''' </summary>
    Private Sub ConvertIbmFloatDirect()
        ' With this setting, any statement that raises an error is skipped and execution goes on
        ' with the next one, including the file reads and stream writes below.
        On Error Resume Next

        EncoderState.LoadSucceeded = False ' not save orginal data   if true = save data

        Dim traceIndex As Long
        Dim sampleIndex As Long
        Dim traceCount As Long
        Dim traceOffset As Long
        Dim tempFileName As String
        Dim freeHandle As Long
        freeHandle = FreeFile()

        tempFileName = My.Computer.FileSystem.GetTempFileName()

        Dim headerOffset As Long, lastByteIndex As Long
        headerOffset = 3841
        lastByteIndex = (samplesPerTrace * 4) - 1

        traceByteCount = samplesPerTrace * 4
        ReDim sampleBytes(lastByteIndex)
        ' singleSamples is sized here, while the samples are read into sampleBytes.
        ReDim singleSamples(samplesPerTrace)

        Dim inputFile As Integer
        inputFile = FreeFile()
        FileOpen(inputFile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)

        Dim fileLength As Long
        fileLength = LOF(inputFile)

        outputStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)
        outputStream.SetLength(0)

        ' First estimate of the trace count: 4 bytes per sample plus 240 per trace after 3840
        ' bytes. The end check in the loop can lower it.
        EncoderState.TotalTraceCount = (fileLength - 3600 - 240) / (EncoderState.SampleCount * 4 + 240)

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        AppSettings3.IsReady = False
        maxValue = -32000
        minValue = 32000
        ReDim EncoderState.Factors01(EncoderState.SampleCount)

        Dim byteStart As Integer
        Dim power As Short
        power = -1

        ' Fills powersOfHalf before any DecodeIbmSample call, which depends on it.
        For byteStart = 0 To 23
            powersOfHalf(byteStart) = 2 ^ power
            power = power - 1
        Next

        Dim sampleValue As Single
        Dim traceScale As Short
        Dim traceCountValue As Integer

        For traceIndex = 0 To EncoderState.TotalTraceCount - 1

            System.Windows.Forms.Application.DoEvents()

            If EncoderState.StopRequested = True Then
                EncoderState.LoadSucceeded = False
                EncoderState.WorkFilePath = ""
                FileClose(inputFile)

                outputStream.Close()
                outputStream.Dispose()
                My.Forms.MDIParent1.PrBar.Visible = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            Else
                My.Forms.MDIParent1.PrBar.Value = traceIndex
            End If

            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex

            writeIndex = 0

            If traceOffset + samplesPerTrace * 4 - 1 > fileLength Then
                EncoderState.TotalTraceCount = traceIndex + 1
                Exit For
            End If

            ' The bytes are decoded in file order, so the first byte of each group is the sign and
            ' exponent byte.
            FileGet(inputFile, sampleBytes, traceOffset)

            Dim upperIndex As Integer
            upperIndex = UBound(sampleBytes)

            For byteStart = 0 To upperIndex Step 4
                byteOffset = byteStart
                ' Always decodes as IBM float here, whatever the format code.
                DecodeIbmSample()
                EncoderState.Factors01(writeIndex) = ibmValue
                If ibmValue > maxValue Then maxValue = ibmValue
                If ibmValue < minValue Then minValue = ibmValue
                writeIndex = writeIndex + 1
            Next

            For sampleIndex = 0 To EncoderState.SampleCount - 1
                If EncoderState.Factors01(sampleIndex) > 32767 Then EncoderState.Factors01(sampleIndex) = 32767
                If EncoderState.Factors01(sampleIndex) < -32767 Then EncoderState.Factors01(sampleIndex) = -32767

                sampleValue = EncoderState.Factors01(sampleIndex)

                valueBytes = BitConverter.GetBytes(sampleValue)
                byteIndex = 0

                While byteIndex <= 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                    byteIndex = byteIndex + 1
                End While
            Next

            For sampleIndex = 0 To 3

                sampleValue = 0

                valueBytes = BitConverter.GetBytes(sampleValue)
                byteIndex = 0

                While byteIndex <= 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                    byteIndex = byteIndex + 1
                End While
            Next

            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex - 240 + 72
            FileGet(inputFile, traceCountValue, traceOffset)

        Next

        traceCount = traceCountValue

        If traceCount <> 0 Then
            traceOffset = headerOffset + (traceByteCount + 240) * (traceIndex - 1) - 240 + 70
            FileGet(inputFile, traceScale, traceOffset)

            If traceScale > 0 Then sampleValue = traceCount * traceScale
            If traceScale < 0 Then sampleValue = traceCount / traceScale
            If sampleValue < 0 Then sampleValue = sampleValue * -1

            If sampleValue <> 0 Then
                EncoderState.ScansPerMeter = Math.Round(EncoderState.TotalTraceCount / sampleValue)
            Else
                EncoderState.ScansPerMeter = 1
            End If

        Else
            EncoderState.ScansPerMeter = 1
        End If

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(inputFile)
        outputStream.Close()

        If minValue * -1 > 32767 Then minValue = -32767
        If maxValue >= minValue * -1 Then EncoderState.AmplitudeMax = CSng(maxValue)
        If maxValue < minValue * -1 Then EncoderState.AmplitudeMax = CSng(minValue)
        If EncoderState.AmplitudeMax >= 32767 Then EncoderState.AmplitudeMax = 32767
        EncoderState.SampleBitDepth = 16
        If EncoderState.StopRequested = False Then EncoderState.LoadSucceeded = True

    End Sub

    ''' <summary>
    ''' Single-pass conversion of IEEE float samples in file byte order. The decoded values are
    ''' clamped to ±32767 and written unscaled, four bytes each, with four zero Singles per record.
    ''' </summary>
    Private Sub ConvertIeeeFloat()

        EncoderState.LoadSucceeded = False ' not save orginal data   if true = save data

        Dim traceIndex As Long
        Dim sampleIndex As Long
        Dim traceCount As Long
        Dim traceOffset As Long
        Dim tempFileName As String
        Dim freeHandle As Long
        freeHandle = FreeFile()

        tempFileName = My.Computer.FileSystem.GetTempFileName()

        Dim headerOffset As Long, lastByteIndex As Long
        headerOffset = 3841
        lastByteIndex = (samplesPerTrace * 4) - 1
        traceByteCount = samplesPerTrace * 4

        ReDim sampleBytes(lastByteIndex)


        Dim inputFile As Integer
        inputFile = FreeFile()
        FileOpen(inputFile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        Dim fileLength As Long
        fileLength = LOF(inputFile)

        outputStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)
        outputStream.SetLength(0)


        EncoderState.TotalTraceCount = (fileLength - 3600 - 240) / (EncoderState.SampleCount * 4 + 240)

        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        AppSettings3.IsReady = False
        maxValue = -32000
        minValue = 32000


        Dim byteStart As Integer
        Dim power As Short

        power = -1

        ' Fills powersOfHalf, which the shared IBM decoder needs. DecodeIeeeSample also refills it
        ' on every call.
        For traceIndex = 0 To 23
            powersOfHalf(traceIndex) = 2 ^ power
            power = power - 1
        Next


        EncoderState.ScansPerMeter = 0
        ReDim EncoderState.Factors01(EncoderState.SampleCount)

        Dim sampleValue As Single
        Dim traceCountValue As Integer, traceScale As Short

        For traceIndex = 0 To EncoderState.TotalTraceCount - 1

            System.Windows.Forms.Application.DoEvents()

            If EncoderState.StopRequested = True Then
                EncoderState.LoadSucceeded = False
                EncoderState.WorkFilePath = ""
                FileClose(inputFile)

                outputStream.Close()
                outputStream.Dispose()
                My.Forms.MDIParent1.PrBar.Visible = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            Else
                My.Forms.MDIParent1.PrBar.Value = traceIndex
            End If


            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex
            writeIndex = 0

            If traceOffset + samplesPerTrace * 4 - 1 > fileLength Then
                EncoderState.TotalTraceCount = traceIndex + 1
                Exit For
            End If

            FileGet(inputFile, sampleBytes, traceOffset)

            Dim upperIndex As Integer
            upperIndex = UBound(sampleBytes)

            For byteStart = 0 To upperIndex Step 4

                byteOffset = byteStart

                ' The first byte of each group is taken as the sign and exponent byte, so the
                ' samples are read high byte first.
                DecodeIeeeSample()
                EncoderState.Factors01(writeIndex) = ieeeValue

                If ieeeValue > maxValue Then maxValue = ieeeValue
                If ieeeValue < minValue Then minValue = ieeeValue

                writeIndex = writeIndex + 1

            Next

            For sampleIndex = 0 To EncoderState.SampleCount - 1

                If EncoderState.Factors01(sampleIndex) > 32767 Then EncoderState.Factors01(sampleIndex) = 32767
                If EncoderState.Factors01(sampleIndex) < -32767 Then EncoderState.Factors01(sampleIndex) = -32767

                sampleValue = EncoderState.Factors01(sampleIndex)

                valueBytes = BitConverter.GetBytes(sampleValue)
                byteIndex = 0

                While byteIndex <= 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                    byteIndex = byteIndex + 1
                End While

            Next

            For sampleIndex = 0 To 3
                sampleValue = 0

                valueBytes = BitConverter.GetBytes(sampleValue)
                byteIndex = 0
                While byteIndex <= 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                    byteIndex = byteIndex + 1
                End While
            Next

            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex - 240 + 72
            FileGet(inputFile, traceCountValue, traceOffset)

        Next

        traceCount = traceCountValue
        ' A cancel has closed the input file, so no scale is read from it.
        If EncoderState.StopRequested = True Then traceCount = 0

        If traceCount <> 0 Then
            traceOffset = headerOffset + (traceByteCount + 240) * (traceIndex - 1) - 240 + 70
            FileGet(inputFile, traceScale, traceOffset)

            If traceScale > 0 Then
                sampleValue = traceCount * traceScale
            End If

            If traceScale < 0 Then
                sampleValue = traceCount / traceScale
            End If

            If sampleValue < 0 Then
                sampleValue = sampleValue * -1
            End If

            If sampleValue <> 0 Then
                EncoderState.ScansPerMeter = Math.Round(EncoderState.TotalTraceCount / sampleValue)
            Else
                EncoderState.ScansPerMeter = 1
            End If

        Else
            EncoderState.ScansPerMeter = 1
        End If

        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(inputFile)
        outputStream.Close()

        If minValue * -1 > 32767 Then minValue = -32767
        If maxValue >= minValue * -1 Then EncoderState.AmplitudeMax = CSng(maxValue)
        If maxValue < minValue * -1 Then EncoderState.AmplitudeMax = CSng(minValue)
        If EncoderState.AmplitudeMax >= 32767 Then EncoderState.AmplitudeMax = 32767
        EncoderState.SampleBitDepth = 16
        If EncoderState.StopRequested = False Then EncoderState.LoadSucceeded = True

    End Sub

#End Region

#Region "Special for new WC-IMS ADC"

    ''' <summary>
    ''' Reads a Single with BitConverter at startIndex, stores it at writeIndex in Factors01, widens
    ''' minValue and maxValue, and advances writeIndex.
    ''' </summary>
    Private Sub StoreSingle(ByVal bytes() As Byte, ByVal startIndex As Integer)
        Dim sampleValue As Single
        sampleValue = BitConverter.ToSingle(bytes, startIndex)

        EncoderState.Factors01(writeIndex) = sampleValue

        If sampleValue > maxValue Then maxValue = sampleValue
        If sampleValue < minValue Then minValue = sampleValue
        writeIndex = writeIndex + 1

    End Sub

    ''' <summary>
    ''' Converts 2-byte integer samples straight to Singles in outputStream, without FilePut or
    ''' Factors01. It clamps them and pads each record with two header-derived values or zeros. As
    ''' in Convert16Bit, ScansPerMeter comes from header values, and AmplitudeMax comes from the
    ''' positive peak.
    ''' </summary>
    Private Sub Convert16BitExtended()

        Dim lastSampleIndex As Short

        lastSampleIndex = samplesPerTrace - 1
        Dim headerOffset As Long
        ' Traces start at 3842 here, one byte later than in the other converters.
        headerOffset = 3842
        Dim lastByteIndex As Long
        lastByteIndex = samplesPerTrace * 2 - 1
        traceByteCount = samplesPerTrace * 2

        ReDim shortSamples(lastSampleIndex)
        My.Forms.MDIParent1.PrBar.Minimum = 0
        My.Forms.MDIParent1.PrBar.Maximum = EncoderState.TotalTraceCount + 1
        My.Forms.MDIParent1.PrBar.Value = 1
        My.Forms.MDIParent1.PrBar.Visible = True
        Dim inputFile As Integer
        inputFile = FreeFile()
        FileOpen(inputFile, EncoderState.InputFilePath, OpenMode.Binary, OpenAccess.Read)
        outputStream = System.IO.File.OpenWrite(EncoderState.WorkFilePath)
        outputStream.SetLength(0)
        Dim writePosition As Long
        writePosition = 1

        ' Recounts the traces from the file length, which sets the loop bound.
        EncoderState.TotalTraceCount = Fix(EncoderState.LoadedFileLength - headerOffset) / (EncoderState.SampleCount + 240)

        EncoderState.ScansPerMeter = 0
        AppSettings3.IsReady = False
        Dim traceIndex As Long, sampleIndex As Long, traceOffset As Long
        Dim traceCountValue As Integer, traceScale As Short
        Dim traceCount As Long
        Dim sampleValue As Single 'for sti file
        For traceIndex = 0 To EncoderState.TotalTraceCount - 1
            System.Windows.Forms.Application.DoEvents()
            If EncoderState.StopRequested = True Then
                EncoderState.WorkFilePath = ""
                FileClose(inputFile)
                outputStream.Close()
                outputStream.Dispose()

                EncoderState.LoadSucceeded = False
                My.Forms.MDIParent1.PrBar.Visible = False
                My.Forms.MDIParent1.Cursor = Cursors.Default
                Exit For
            Else
                My.Forms.MDIParent1.PrBar.Value = traceIndex
            End If

            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex
            ' Uses >= against the file length, so a trace that ends exactly at the file end also
            ' stops the loop. TotalTraceCount then becomes traceIndex + 1.
            If traceOffset + samplesPerTrace * 2 >= EncoderState.LoadedFileLength Then
                EncoderState.TotalTraceCount = traceIndex + 1
                Exit For
            End If

            FileGet(inputFile, shortSamples, traceOffset)

            ReDim EncoderState.Factors01(EncoderState.SampleCount)

            For sampleIndex = 0 To EncoderState.SampleCount - 1
                If shortSamples(sampleIndex) > 32767 Then shortSamples(sampleIndex) = 32767
                If shortSamples(sampleIndex) < -32767 Then shortSamples(sampleIndex) = -32767
                sampleValue = shortSamples(sampleIndex)
                ' Each clamped sample is written at once as the four BitConverter bytes of a
                ' Single.
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                Next
                If sampleValue > peakMax Then peakMax = sampleValue
                If sampleValue < peakMin Then peakMin = sampleValue
            Next


            ' IsReady is set False at the start of this routine, so this branch runs only if it
            ' becomes True during DoEvents. PowerValues and PowerSamples then need an entry for
            ' every traceIndex. Either branch writes exactly four Singles, keeping the record at
            ' SampleCount + 4 values.
            If AppSettings3.IsReady = True Then
                sampleValue = AppSettings3.PowerValues(traceIndex)     'date:4/8/05
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                Next

                sampleValue = AppSettings3.PowerSamples(traceIndex)        'date:4/8/05
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                Next

                sampleValue = 0
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                Next

                sampleValue = 0
                valueBytes = BitConverter.GetBytes(sampleValue)
                For byteIndex = 0 To 3
                    outputStream.WriteByte(valueBytes(byteIndex))
                Next
            Else
                For sampleIndex = 0 To 3
                    sampleValue = 0
                    valueBytes = BitConverter.GetBytes(sampleValue)
                    For byteIndex = 0 To 3
                        outputStream.WriteByte(valueBytes(byteIndex))
                    Next
                Next
            End If
            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex - 240 + 72
            FileGet(inputFile, traceCountValue, traceOffset)

        Next
        traceCount = traceCountValue
        ' A cancel has closed the input file, so no scale is read from it.
        If EncoderState.StopRequested = True Then traceCount = 0
        If traceCount <> 0 Then
            ' The scale offset here uses traceIndex, not traceIndex - 1, so it points at the block
            ' after the last trace read.
            traceOffset = headerOffset + (traceByteCount + 240) * traceIndex - 240 + 70
            FileGet(inputFile, traceScale, traceOffset)
            If traceScale > 0 Then
                sampleValue = traceCount * traceScale
            End If
            If traceScale < 0 Then
                sampleValue = traceCount / traceScale
            End If
            If sampleValue < 0 Then
                sampleValue = sampleValue * -1
            End If
            If sampleValue <> 0 Then
                EncoderState.ScansPerMeter = Math.Round(EncoderState.TotalTraceCount / sampleValue)
            Else
                EncoderState.ScansPerMeter = 1
            End If
        Else
            EncoderState.ScansPerMeter = 1
        End If
        My.Forms.MDIParent1.PrBar.Visible = False
        FileClose(inputFile)
        outputStream.Close()

        ' peakMax starts at 0, so data with no positive sample gives AmplitudeMax = 0.
        EncoderState.AmplitudeMax = Fix(peakMax)
        EncoderState.Factor07 = Fix(peakMax)

        If EncoderState.AmplitudeMax >= 33000 Then
            EncoderState.AmplitudeMax = 32767
            EncoderState.Factor07 = 32767
        End If
        If EncoderState.StopRequested = False Then EncoderState.LoadSucceeded = True

    End Sub

#End Region

#Region "Achenge 8 bits to 16 bits"
    ''' <summary>
    ''' Converts headerByte to upper-case hex text in hexByte by repeated division by 16. Digits are
    ''' taken from the lowest up and prepended. A result shorter than 2 characters is padded on the
    ''' left with a StringTable string.
    ''' </summary>
    Private Sub ByteToHex()
        hexWork = headerByte
        Dim digit As Double, hexDigits As String
        hexDigits = ""
        Do While hexWork <> 0

            ' digit is the remainder of hexWork divided by 16. Example: 200 gives 8, then 12, so
            ' the text becomes "C8".
            digit = hexWork - Int(hexWork / 16) * 16
            ' For digits below 10, Asc takes the character code of the digit's text form, and Chr
            ' turns it back into that digit character. Values 10 to 15 map to A to F through 65 +
            ' digit - 10.
            If digit < 10 Then hexDigits = Chr(Asc(digit)) & hexDigits Else hexDigits = Chr(CInt(65 + (digit) - 10)) & hexDigits

            hexWork = Int(hexWork / 16)

        Loop

        ' A zero byte skips the loop and leaves empty text, which is replaced here.
        If hexDigits = "" Then hexDigits = StringTable.DecodeString(12172)
        hexByte = hexDigits
        If Len(hexByte) < 2 Then
            Do While Len(hexByte) <> 2
                hexByte = StringTable.DecodeString(12172) & hexByte
            Loop
        End If
    End Sub


    ''' <summary>
    ''' Decodes the 4-byte sample at sampleBytes(byteOffset) as an IEEE single into ieeeValue. It
    ''' takes the sign from bit 7 of the first byte, an 8-bit exponent with bias 127 across the
    ''' first two bytes, and 23 fraction bits with an implied leading 1.
    ''' </summary>
    Private Sub DecodeIeeeSample()

        mantissaPart1 = 0
        mantissaPart2 = 0
        mantissaPart3 = 0

        Dim maskedBits As Short, sign As Short

        ' Bit 7 of the first byte is the sign: set means -1.
        maskedBits = sampleBytes(byteOffset) And &H80

        If (maskedBits <> 0) Then
            sign = -1
        Else
            sign = 1
        End If

        maskedBits = sampleBytes(byteOffset) And &H7F

        Dim shiftedByte As Byte, bitValue As Double, biasedExponent As Integer, exponent As Short
        ' The low 7 bits of the first byte, shifted left once, form the high part of the exponent.
        ' At most 127 × 2 = 254, so the value fits in a Byte.
        shiftedByte = CByte(Fix(maskedBits * 2))     'shift left

        bitValue = sampleBytes(byteOffset + 1) And &H80
        bitValue = Fix(bitValue / &H80)


        ' The top bit of the second byte completes the 8-bit exponent, and 127 is then taken off.
        biasedExponent = CInt(shiftedByte + bitValue)
        exponent = biasedExponent - 127

        exponentValue = 2 ^ exponent

        Dim power As Short
        Dim bitIndex As Short

        power = -1
        ' Refills powersOfHalf on every call. The mantissa loops below compute their own powers of
        ' 2.
        For bitIndex = 0 To 23
            powersOfHalf(bitIndex) = 2 ^ power
            power = power - 1
        Next


        mantissaByte = sampleBytes(byteOffset + 1)
        ' Takes the low 7 bits of the second byte, starting at the lowest: bit 0 weighs 2^-7 and
        ' bit 6 weighs 2^-1. Bit 7 was already used for the exponent.
        For bitIndex = 7 To 1 Step -1

            maskedBits = mantissaByte And &H1

            bitValue = maskedBits * 2 ^ -bitIndex

            mantissaPart1 = mantissaPart1 + bitValue

            mantissaByte = Fix(mantissaByte / 2)
        Next


        mantissaByte = sampleBytes(byteOffset + 2)


        ' The third byte gives weights from 2^-15 for bit 0 to 2^-8 for bit 7.
        For bitIndex = 15 To 8 Step -1
            maskedBits = mantissaByte And &H1
            bitValue = maskedBits * 2 ^ -bitIndex
            mantissaPart2 = mantissaPart2 + bitValue
            mantissaByte = Fix(mantissaByte / 2)
        Next

        mantissaByte = sampleBytes(byteOffset + 3)


        ' The fourth byte gives weights from 2^-23 for bit 0 to 2^-16 for bit 7.
        For bitIndex = 23 To 16 Step -1
            maskedBits = mantissaByte And &H1
            bitValue = maskedBits * 2 ^ -bitIndex
            mantissaPart3 = mantissaPart3 + bitValue
            mantissaByte = Fix(mantissaByte / 2)
        Next

        mantissa = 1 + mantissaPart1 + mantissaPart2 + mantissaPart3 'mantissa value
        ' Example: &H3F &H80 0 0 gives an exponent of 126 + 1 - 127 = 0 and a mantissa of 1, so
        ' the value is 1.0. &HC0 0 0 0 gives -1 × 2^1 × 1 = -2.0.
        ieeeValue = CSng(exponentValue * sign * mantissa)


    End Sub
    ''' <summary>
    ''' Decodes the 4-byte sample at sampleBytes(byteOffset) into ibmValue: as an IEEE float for
    ''' format code 5, else as an IBM float.
    ''' </summary>
    Private Sub DecodeSample()
        If dataFormat = 5 Then
            DecodeIeeeSample()
            ibmValue = ieeeValue
        Else
            DecodeIbmSample()
        End If
    End Sub

    ''' <summary>
    ''' Decodes the 4-byte sample at sampleBytes(byteOffset) as an IBM float into ibmValue. It uses
    ''' a sign bit, a 7-bit base-16 exponent with bias 64 and a 24-bit fraction below 1.
    ''' powersOfHalf must be filled before the call.
    ''' </summary>
    Private Sub DecodeIbmSample()

        mantissaPart1 = 0
        mantissaPart2 = 0
        mantissaPart3 = 0

        Dim maskedBits As Short, sign As Short

        maskedBits = sampleBytes(byteOffset) And &H80

        If (maskedBits <> 0) Then
            sign = -1
        Else
            sign = 1
        End If
        'break the exponent value into its bits

        maskedBits = sampleBytes(byteOffset) And &H7F


        'now extract the displaced exponent value
        exponentValue = maskedBits - 64

        'and the second byte
        mantissaByte = sampleBytes(byteOffset + 1)
        'we have 8 bits to take out here
        Dim bitIndex As Short, bitValue As Double
        ' Bit 0 of the second byte weighs powersOfHalf(7) = 2^-8 and bit 7 weighs powersOfHalf(0)
        ' = 2^-1, so the byte is the top 8 fraction bits.
        For bitIndex = 8 To 1 Step -1
            maskedBits = mantissaByte And &H1

            bitValue = maskedBits * powersOfHalf(bitIndex - 1)
            mantissaPart1 = mantissaPart1 + bitValue
            mantissaByte = Fix(mantissaByte / 2)
        Next


        mantissaByte = sampleBytes(byteOffset + 2)


        'we have 8 bits to take out here
        For bitIndex = 16 To 9 Step -1
            maskedBits = mantissaByte And &H1
            bitValue = maskedBits * powersOfHalf(bitIndex - 1)
            mantissaPart2 = mantissaPart2 + bitValue
            mantissaByte = Fix(mantissaByte / 2)


        Next

        'and the fourth and final byte
        mantissaByte = sampleBytes(byteOffset + 3)

        ' The fourth byte gives the fraction bits from 2^-17 to 2^-24.
        For bitIndex = 24 To 17 Step -1
            maskedBits = mantissaByte And &H1
            bitValue = maskedBits * powersOfHalf(bitIndex - 1)
            mantissaPart3 = mantissaPart3 + bitValue
            mantissaByte = Fix(mantissaByte / 2)
        Next

        mantissa = mantissaPart1 + mantissaPart2 + mantissaPart3 'mantissa value
        ' Example: &H41 &H10 0 0 gives an exponent of 65 - 64 = 1 and a mantissa of 2^-4 = 0.0625,
        ' so the value is 16 × 0.0625 = 1.0. With &HC1 as the first byte it is -1.0.
        ibmValue = System.Math.Pow(16, exponentValue) * sign * mantissa

    End Sub


    ''' <summary>
    ''' Computes 2 ^ exponent in Decimal by repeated doubling: 0 gives 1, 1 gives 2 and 3 gives 8.
    ''' An exponent of 96 or more exceeds Decimal's range and raises an overflow.
    ''' </summary>
    Public Function PowerOfTwoDecimal(ByVal exponent As Long) As Decimal
        If exponent = 0 Then
            PowerOfTwoDecimal = 1
        Else
            Dim counter As Long, result As Decimal
            result = 2

            For counter = 1 To exponent - 1
                result = result * 2
            Next

            PowerOfTwoDecimal = result
        End If
    End Function


    ''' <summary>
    ''' Splits the low 8 bits of value into bitValues, with the most significant bit at index 0.
    ''' Example: 5 gives 0, 0, 0, 0, 0, 1, 0, 1.
    ''' </summary>
    Public Function ConvertToBits(ByVal value As Short) As Short
        Dim bitIndex As Short
        Dim lastIndex As Short
        Dim bitCount As Short
        Dim position As Short

        Dim bits(7) As Short
        bitCount = 8
        lastIndex = 7
        Dim remaining As Double, quotient As Double

        Dim loopLimit As Short
        Dim sourceIndex As Short
        remaining = value

        loopLimit = bitCount  '8
        ' Tests the powers from 2^7 down to 2^0. Each power that fits sets its bit in bits and is
        ' subtracted from remaining.
        For position = 1 To loopLimit
            quotient = remaining / (2 ^ (bitCount - position))
            If quotient >= 1 Then
                bits(bitCount - position) = 1
                remaining = remaining - (2 ^ (bitCount - position))
            End If
            If quotient < 1 Then
                bits(bitCount - position) = 0
            End If

        Next
        'for second store

        sourceIndex = 7
        ' Copies bits in reverse, so bitValues(0) receives bit 7 and bitValues(7) receives bit 0.
        For bitIndex = 0 To 7
            bitValues(bitIndex) = bits(sourceIndex)

            sourceIndex = sourceIndex - 1
        Next

    End Function

#End Region
#Region "Variables"
    ''' <summary>
    ''' Output of ConvertToBits, one 0 or 1 per bit with the most significant bit first.
    ''' </summary>
    Private bitValues(7) As Short
    Private bitBuffer(31) As Integer
    ''' <summary>
    ''' powersOfHalf(k) holds 2^-(k + 1). The IBM decoder needs it filled before any call.
    ''' </summary>
    Private powersOfHalf(23) As Single
#End Region

End Module
End Namespace
