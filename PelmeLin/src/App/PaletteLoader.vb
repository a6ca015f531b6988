' Builds a 256-entry colour palette file from 16 colours taken out of an existing palette file,
' then passes the new file's path to the main window and redraws it. Initialize runs a fixed
' sequence: ReadPalettePoints fills the module-level point colours, BuildBoundaryTables splits the
' 256 entries into 16 segments according to PaletteTransform, BuildPalette writes either flat
' bands or ramps between segment midpoints, and ApplyPalette publishes the path. Both files are
' addressed by 1-based byte position: the header sits before position 25, and each entry takes
' four bytes whose first three hold the channels, so entry n starts at 25 + 4*n and entry 255 at
' 1045. The writers take their inputs from module fields (start position, from and to colours,
' step count) rather than parameters, so callers set those fields before each WriteGradient or
' WriteStep call.
Imports System.IO
Imports System.Globalization

Imports PelmeLin
Imports App.PaletteAssets
Imports App.Globals
Imports App.StringTable

Namespace App
Module PaletteLoader

    ''' <summary>
    ''' Appended after the temporary name and a fixed middle part to form the path of the palette
    ''' that ReadPalettePoints samples.
    ''' </summary>
    Public FileSuffix As String

    ''' <summary>
    ''' Path of the palette being written; WriteHeader sets it last, and ApplyPalette publishes
    ''' whatever it holds.
    ''' </summary>
    Dim palFile As String

    ''' <summary>
    ''' Colour the current ramp starts from, one byte per channel.
    ''' </summary>
    Dim fromChannel0 As Byte
    Dim fromChannel1 As Byte
    Dim fromChannel2 As Byte

    ''' <summary>
    ''' Colour the current ramp ends at, or the flat colour for WriteStep.
    ''' </summary>
    Dim toChannel0 As Byte
    Dim toChannel1 As Byte
    Dim toChannel2 As Byte

    ''' <summary>
    ''' Number of entries a ramp takes to go from the from colour to the to colour; it sets the
    ''' per-entry increment in WriteGradient.
    ''' </summary>
    Dim stepCount As Short
    ''' <summary>
    ''' Index of the last point ramped to; 0 means no point after point 0 has been reached yet.
    ''' </summary>
    Dim lastPoint As Short

    ''' <summary>
    ''' File position of the channel-0 byte of the first entry the next write touches.
    ''' </summary>
    Dim startAddress As Long
    ''' <summary>
    ''' 1 marks a point whose colour takes part in the ramps; ReadPalettePoints sets every point to
    ''' 1.
    ''' </summary>
    Dim pointUsed() As Short

    ''' <summary>
    ''' Channel bytes of the 16 sampled colours, indexed by point.
    ''' </summary>
    Dim pointChannel0(15) As Byte
    Dim pointChannel1(15) As Byte
    Dim pointChannel2(15) As Byte
    ''' <summary>
    ''' Number of palette entries in each segment; the 16 widths add up to 256 once
    ''' BuildBoundaryTables has run.
    ''' </summary>
    Dim segmentWidth(15) As Short
    ''' <summary>
    ''' 17 cut points, from 0 to 256; segment k covers entries boundaries(k) up to, but not
    ''' including, boundaries(k+1).
    ''' </summary>
    Dim boundaries(16) As Short
    ''' <summary>
    ''' File position of the middle entry of each segment, where the ramps start and end.
    ''' </summary>
    Dim segmentAddress(15) As Short
    ''' <summary>
    ''' File position of the first entry of each segment, used by the flat-band palette.
    ''' </summary>
    Dim stepAddress(15) As Short
    ''' <summary>
    ''' Indices 0 to 23 are filled by WriteHeader and written from position 1.
    ''' </summary>
    Dim headerBytes(24) As Byte

    Public Sub Initialize()
        ' The culture is set before the steps that follow, so the string-to-number conversions in
        ' WriteHeader run after it.
        Dim ci As New CultureInfo(DecodeString(7128))
        CultureInfo.DefaultThreadCurrentCulture = ci
        ' The order matters: the boundary tables overwrite the default widths set while reading,
        ' and the builders need both the colours and the segment addresses.
        ReadPalettePoints()
        BuildBoundaryTables()
        BuildPalette()
        ApplyPalette()
    End Sub

    Private Sub ReadPalettePoints()
        Dim hFile As Integer = FreeFile()
        Dim hName As String = TempFileName + DecodeString(11907) + FileSuffix
        ' Binary mode with 1-based positions lets each channel byte be read directly by its file
        ' position.
        FileOpen(hFile, hName, OpenMode.Binary)
        Dim len As Long = LOF(hFile)
        Dim S As Long = len - 1
        Dim ch(S) As Byte
        FileGet(hFile, ch, 1)
        Dim point As Short
        Dim B As Byte
        Dim ADR As Short
        Dim Ba(15) As Short
        ReDim pointUsed(15)
        For point = 0 To 15
            pointUsed(point) = 0
        Next
        For point = 0 To 15
            pointUsed(point) = 1
            ' Default width only; BuildBoundaryTables replaces it with the width from the chosen
            ' distribution.
            segmentWidth(point) = 16
            ' Point 15 reads the final entry instead of entry 240: 25 + 64*16 - 4 = 1045, which is
            ' entry 255, while the general formula would give 985.
            If point = 15 Then
                ADR = 25 + 64 * (point + 1) - 4
            Else
                ' Points are 16 entries (64 bytes) apart, so point k reads entry 16k; for example,
                ' point 1 starts at 89 and point 14 at 921.
                ADR = 25 + 64 * point
            End If
            ' The three consecutive bytes of the entry become the point's three channels; the
            ' fourth byte is not read.
            FileGet(hFile, B, ADR)
            pointChannel0(point) = B
            ADR += 1
            FileGet(hFile, B, ADR)
            pointChannel1(point) = B
            ADR += 1
            FileGet(hFile, B, ADR)
            pointChannel2(point) = B
            pointUsed(point) = 1
        Next point
        FileClose(hFile)
    End Sub

    ''' <summary>
    ''' PaletteTransform picks one of eight distributions. Each table runs from 0 to 256, so the 16 widths
    ''' always sum to 256, the palette size. Any other value leaves the previous table in place.
    ''' </summary>
    Public Sub BuildBoundaryTables()
        Dim point As Short
        Dim A As Short = 0
        If PaletteTransform = 0 Then
            boundaries(0) = 0
            boundaries(1) = 16
            boundaries(2) = 32
            boundaries(3) = 48
            boundaries(4) = 64
            boundaries(5) = 80
            boundaries(6) = 96
            boundaries(7) = 112
            boundaries(8) = 128
            boundaries(9) = 144
            boundaries(10) = 160
            boundaries(11) = 176
            boundaries(12) = 192
            boundaries(13) = 208
            boundaries(14) = 224
            boundaries(15) = 240
            boundaries(16) = 256
        End If
        If PaletteTransform = 1 Then
            boundaries(0) = 0
            boundaries(1) = 30
            boundaries(2) = 56
            boundaries(3) = 78
            boundaries(4) = 96
            boundaries(5) = 110
            boundaries(6) = 120
            boundaries(7) = 126
            boundaries(8) = 128
            boundaries(9) = 132
            boundaries(10) = 138
            boundaries(11) = 148
            boundaries(12) = 162
            boundaries(13) = 180
            boundaries(14) = 200
            boundaries(15) = 226
            boundaries(16) = 256
        End If
        If PaletteTransform = 2 Then
            boundaries(0) = 0
            boundaries(1) = 58
            boundaries(2) = 90
            boundaries(3) = 108
            boundaries(4) = 118
            boundaries(5) = 122
            boundaries(6) = 126
            boundaries(7) = 128
            boundaries(8) = 130
            boundaries(9) = 132
            boundaries(10) = 134
            boundaries(11) = 136
            boundaries(12) = 140
            boundaries(13) = 148
            boundaries(14) = 166
            boundaries(15) = 198
            boundaries(16) = 256
        End If
        If PaletteTransform = 3 Then
            boundaries(0) = 0
            boundaries(1) = 8
            boundaries(2) = 18
            boundaries(3) = 28
            boundaries(4) = 38
            boundaries(5) = 50
            boundaries(6) = 66
            boundaries(7) = 82
            boundaries(8) = 128
            boundaries(9) = 174
            boundaries(10) = 192
            boundaries(11) = 208
            boundaries(12) = 218
            boundaries(13) = 230
            boundaries(14) = 240
            boundaries(15) = 246
            boundaries(16) = 256
        End If
        If PaletteTransform = 4 Then
            boundaries(0) = 0
            boundaries(1) = 4
            boundaries(2) = 8
            boundaries(3) = 14
            boundaries(4) = 18
            boundaries(5) = 26
            boundaries(6) = 36
            boundaries(7) = 56
            boundaries(8) = 128
            boundaries(9) = 202
            boundaries(10) = 220
            boundaries(11) = 230
            boundaries(12) = 238
            boundaries(13) = 244
            boundaries(14) = 250
            boundaries(15) = 254
            boundaries(16) = 256
        End If
        If PaletteTransform = 5 Then
            boundaries(0) = 0
            boundaries(1) = 64
            boundaries(2) = 80
            boundaries(3) = 88
            boundaries(4) = 96
            boundaries(5) = 104
            boundaries(6) = 112
            boundaries(7) = 120
            boundaries(8) = 128
            boundaries(9) = 136
            boundaries(10) = 144
            boundaries(11) = 152
            boundaries(12) = 160
            boundaries(13) = 168
            boundaries(14) = 176
            boundaries(15) = 192
            boundaries(16) = 256
        End If
        If PaletteTransform = 6 Then
            boundaries(0) = 0
            boundaries(1) = 128
            boundaries(2) = 136
            boundaries(3) = 146
            boundaries(4) = 152
            boundaries(5) = 162
            boundaries(6) = 170
            boundaries(7) = 178
            boundaries(8) = 188
            boundaries(9) = 196
            boundaries(10) = 204
            boundaries(11) = 212
            boundaries(12) = 222
            boundaries(13) = 230
            boundaries(14) = 238
            boundaries(15) = 248
            boundaries(16) = 256
        End If
        If PaletteTransform = 7 Then
            boundaries(0) = 0
            boundaries(1) = 10
            boundaries(2) = 16
            boundaries(3) = 26
            boundaries(4) = 34
            boundaries(5) = 42
            boundaries(6) = 52
            boundaries(7) = 60
            boundaries(8) = 68
            boundaries(9) = 76
            boundaries(10) = 86
            boundaries(11) = 94
            boundaries(12) = 102
            boundaries(13) = 110
            boundaries(14) = 120
            boundaries(15) = 128
            boundaries(16) = 256
        End If
        ' Each width is the gap between neighbouring cut points; for distribution 1, segment 0 is
        ' 30 entries and segment 7 is 2.
        For point = 0 To 15 Step 1
            segmentWidth(point) = boundaries(point + 1) - boundaries(point)
            A += segmentWidth(point)
        Next point
        ' Each address is 25 + 4*(boundaries(k) + width(k)/2), the middle entry of segment k. In
        ' distribution 0, segment 0 gives 25 + 32 = 57 (entry 8) and segment 1 gives 121 (entry
        ' 24). Every width in every table is even, so halving never leaves a fraction.
        segmentAddress(0) = 25 : segmentAddress(0) += segmentWidth(0) / 2 * 4
        segmentAddress(1) = 25 + segmentWidth(0) * 4 : segmentAddress(1) += segmentWidth(1) / 2 * 4
        segmentAddress(2) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 : segmentAddress(2) += segmentWidth(2) / 2 * 4
        segmentAddress(3) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 : segmentAddress(3) += segmentWidth(3) / 2 * 4
        segmentAddress(4) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 : segmentAddress(4) += segmentWidth(4) / 2 * 4
        segmentAddress(5) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 : segmentAddress(5) += segmentWidth(5) / 2 * 4
        segmentAddress(6) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 : segmentAddress(6) += segmentWidth(6) / 2 * 4
        segmentAddress(7) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 : segmentAddress(7) += segmentWidth(7) / 2 * 4
        segmentAddress(8) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 : segmentAddress(8) += segmentWidth(8) / 2 * 4
        segmentAddress(9) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 + segmentWidth(8) * 4 : segmentAddress(9) += segmentWidth(9) / 2 * 4
        segmentAddress(10) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 + segmentWidth(8) * 4 + segmentWidth(9) * 4 : segmentAddress(10) += segmentWidth(10) / 2 * 4
        segmentAddress(11) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 + segmentWidth(8) * 4 + segmentWidth(9) * 4 + segmentWidth(10) * 4 : segmentAddress(11) += segmentWidth(11) / 2 * 4
        segmentAddress(12) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 + segmentWidth(8) * 4 + segmentWidth(9) * 4 + segmentWidth(10) * 4 + segmentWidth(11) * 4 : segmentAddress(12) += segmentWidth(12) / 2 * 4
        segmentAddress(13) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 + segmentWidth(8) * 4 + segmentWidth(9) * 4 + segmentWidth(10) * 4 + segmentWidth(11) * 4 + segmentWidth(12) * 4 : segmentAddress(13) += segmentWidth(13) / 2 * 4
        segmentAddress(14) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 + segmentWidth(8) * 4 + segmentWidth(9) * 4 + segmentWidth(10) * 4 + segmentWidth(11) * 4 + segmentWidth(12) * 4 + segmentWidth(13) * 4 : segmentAddress(14) += segmentWidth(14) / 2 * 4
        segmentAddress(15) = 25 + segmentWidth(0) * 4 + segmentWidth(1) * 4 + segmentWidth(2) * 4 + segmentWidth(3) * 4 + segmentWidth(4) * 4 + segmentWidth(5) * 4 + segmentWidth(6) * 4 + segmentWidth(7) * 4 + segmentWidth(8) * 4 + segmentWidth(9) * 4 + segmentWidth(10) * 4 + segmentWidth(11) * 4 + segmentWidth(12) * 4 + segmentWidth(13) * 4 + segmentWidth(14) * 4 : segmentAddress(15) += segmentWidth(15) / 2 * 4
    End Sub

    Private Sub BuildPalette()
        ' A PaletteColorCount of 16 selects flat bands; any other value selects blended ramps.
        If PaletteColorCount = 16 Then
            BuildStepPalette()
        Else
            BuildGradientPalette()
        End If
    End Sub

    Private Sub BuildGradientPalette()
        ' The temporary name is only a placeholder and is deleted at once; WriteHeader replaces
        ' palFile with its own path, and the ramps are written to that file.
        palFile = My.Computer.FileSystem.GetTempFileName
        Dim hName As String = My.Computer.FileSystem.GetName(palFile)
        File.Delete(palFile)
        WriteHeader()
        Dim hFile As Integer = FreeFile()
        ' WriteGradient writes through file number 1, so the handle opened here has to carry that
        ' number for the ramps to reach this file.
        FileOpen(hFile, palFile, OpenMode.Binary)
        fromChannel0 = pointChannel0(0)
        fromChannel1 = pointChannel1(0)
        fromChannel2 = pointChannel2(0)
        ' Entries before the middle of segment 0 take the first colour.
        startAddress = 25
        ' From and to are equal, so this pass fills every entry from 25 to the end with the first
        ' colour; each later pass overwrites only from its own start onward.
        toChannel0 = fromChannel0
        toChannel1 = fromChannel1
        toChannel2 = fromChannel2
        WriteGradient()
        startAddress = segmentAddress(0)
        ' Nothing for a Short is 0, which selects the branches that measure the first ramp from
        ' point 0.
        lastPoint = Nothing
        Dim point As Short
        For point = 1 To 15 Step 1
            Dim A As Short
            ' A divisor of 2 counts half of each end segment, so the ramp runs from midpoint to
            ' midpoint. Because every point is marked used, A is always 2 here.
            If pointUsed(point - 1) = 1 Then
                A = 2
            Else
                A = 1
            End If
            If pointUsed(point) = 1 Then

                toChannel0 = pointChannel0(point)
                toChannel1 = pointChannel1(point)
                toChannel2 = pointChannel2(point)

                ' Reached only when no point between 1 and 14 was ramped to; the ramp then spans
                ' all 256 entries.
                If lastPoint = 0 And point = 15 Then stepCount = 256

                ' The step count is the number of entries between the two midpoints. In
                ' distribution 1, point 1 gives 30/2 + 26/2 = 28, which matches entry 43 minus
                ' entry 15.
                If lastPoint = 0 And point < 15 Then
                    stepCount = 0
                    For m As Short = 1 To point - 1
                        stepCount += segmentWidth(m)
                    Next m
                    stepCount += (segmentWidth(0) / A) + (segmentWidth(point) / A)
                End If

                ' The widths strictly between the two points are counted whole and the two end
                ' segments by half. In distribution 0, lastPoint 3 and point 4 give 8 + 8 = 16.
                If lastPoint > 0 And point < 15 Then
                    stepCount = 0
                    For m As Short = lastPoint + 1 To point - 1
                        stepCount += segmentWidth(m)
                    Next m
                    stepCount += (segmentWidth(lastPoint) / A) + (segmentWidth(point) / A)
                End If
                ' The last ramp starts at the midpoint of lastPoint and continues to the final
                ' entry. In distribution 0, that starts at entry 232 with a step count of 16, so
                ' the remaining entries stay clamped within 0 to 255.
                If lastPoint > 0 And point = 15 Then
                    stepCount = 0
                    For m As Short = lastPoint + 1 To 14
                        stepCount += segmentWidth(m)
                    Next m
                    stepCount += (segmentWidth(lastPoint) / A) + (segmentWidth(15) / A)
                End If

                ' This ramp overwrites everything from startAddress to the end, including the tail
                ' left by the previous ramp.
                WriteGradient()

                ' The next ramp starts where this one reached its target colour, so neighbouring
                ' ramps join at each point's midpoint.
                startAddress = segmentAddress(point)
                fromChannel0 = pointChannel0(point)
                fromChannel1 = pointChannel1(point)
                fromChannel2 = pointChannel2(point)
                lastPoint = point
            End If
        Next point
        FileClose(hFile)
    End Sub


    Private Sub BuildStepPalette()
        palFile = My.Computer.FileSystem.GetTempFileName

        Dim hName As String = My.Computer.FileSystem.GetName(palFile)
        File.Delete(palFile)
        WriteHeader()
        Dim hFile As Integer = FreeFile()

        FileOpen(hFile, palFile, OpenMode.Binary)
        Try
            Dim point As Short
            For point = 0 To 15 Step 1
                ' Segment k starts at entry boundaries(k); in distribution 0, point 3 starts at 25
                ' + 48*4 = 217.
                stepAddress(point) = 25 + boundaries(point) * 4
                startAddress = stepAddress(point)

                toChannel0 = pointChannel0(point)
                toChannel1 = pointChannel1(point)
                toChannel2 = pointChannel2(point)
                ' Each band fills to the end and the next point overwrites from its own boundary,
                ' so only entries boundaries(k) to boundaries(k+1)-1 keep colour k.
                WriteStep()
            Next point
        Finally
            FileClose(hFile)
        End Try
    End Sub
    Private Sub WriteStep()
        Dim point As Short
        Dim B As Byte
        ' The loops stop at the last entry's bytes, 1045, 1046 and 1047; for the later channels,
        ' the 1049 limit has the same effect because the next position, 1050 or 1051, passes it.
        ' The fourth byte of each entry is left untouched.
        For point = CShort(startAddress) To 1045 Step 4
            B = toChannel0
            FilePut(1, B, point)
        Next point
        For point = CShort(startAddress + 1) To 1049 Step 4
            B = toChannel1
            FilePut(1, B, point)
        Next point
        For point = CShort(startAddress + 2) To 1049 Step 4
            B = toChannel2
            FilePut(1, B, point)
        Next point
    End Sub


    Private Sub WriteHeader()
        Dim name As String = DecodeString(63228)
        ' Each header byte is the integer parsed from a shared prefix joined to a per-byte string.
        headerBytes(0) = CInt(DecodeString(63233) & name)
        name = DecodeString(63238)
        headerBytes(1) = CInt(DecodeString(63233) & name)

        name = DecodeString(63243)
        headerBytes(2) = CInt(DecodeString(63233) & name)

        ' The value of name is not changed, so byte 3 repeats byte 2; bytes 7, 17, 19 and 20 reuse
        ' the previous value in the same way.
        headerBytes(3) = CInt(DecodeString(63233) & name)

        name = DecodeString(32520)
        headerBytes(4) = CInt(DecodeString(63233) & name)

        name = DecodeString(63248)
        headerBytes(5) = CInt(DecodeString(63233) & name)

        name = DecodeString(63253)
        headerBytes(6) = CInt(DecodeString(63233) & name)

        headerBytes(7) = CInt(DecodeString(63233) & name)

        name = DecodeString(63258)
        headerBytes(8) = CInt(DecodeString(63233) & name)

        name = DecodeString(63263)
        headerBytes(9) = CInt(DecodeString(63233) & name)

        name = DecodeString(63268)
        headerBytes(10) = CInt(DecodeString(63233) & name)

        name = DecodeString(47068)
        headerBytes(11) = CInt(DecodeString(63233) & name)

        name = DecodeString(63273)
        headerBytes(12) = CInt(DecodeString(63233) & name)

        name = DecodeString(63278)
        headerBytes(13) = CInt(DecodeString(63233) & name)

        name = DecodeString(63283)
        headerBytes(14) = CInt(DecodeString(63233) & name)

        name = DecodeString(63278)
        headerBytes(15) = CInt(DecodeString(63233) & name)

        name = DecodeString(63248)
        headerBytes(16) = CInt(DecodeString(63233) & name)
        headerBytes(17) = CInt(DecodeString(63233) & name)

        name = DecodeString(63253)
        headerBytes(18) = CInt(DecodeString(63233) & name)
        headerBytes(19) = CInt(DecodeString(63233) & name)
        headerBytes(20) = CInt(DecodeString(63233) & name)

        name = DecodeString(63288)
        headerBytes(21) = CInt(DecodeString(63233) & name)

        name = DecodeString(63253)
        headerBytes(22) = CInt(DecodeString(63233) & name)

        name = DecodeString(63293)
        headerBytes(23) = CInt(DecodeString(63233) & name)

        ' This replaces the temporary path set by the caller, so the header and the palette
        ' entries both go to this file.
        palFile = Text39 + DecodeString(63298)
        ' Deleting first means the new file holds only what is written now; binary writes would
        ' otherwise leave any older trailing bytes in place.
        If File.Exists(palFile) Then File.Delete(palFile)
        Dim hFile As Integer = FreeFile()
        FileOpen(hFile, palFile, OpenMode.Binary)
        ' The header starts at position 1, so palette entries begin at position 25.
        FilePut(hFile, headerBytes, 1)
        FileClose(hFile)
    End Sub

    Private Sub WriteGradient()

        Dim point As Short
        Dim A As Single
        Dim B As Byte
        Dim C As Single

        ' Each channel uses exactly one of three cases: falling, rising or constant. Only the case
        ' that matches runs, so every entry from startAddress to the last gets one value per
        ' channel.
        If fromChannel0 > toChannel0 Then
            point = fromChannel0 - toChannel0
            ' The per-entry step is the channel difference divided by the step count. For example,
            ' going from 0 to 255 over 16 steps gives 15.9375, so the 17th entry reaches 255.
            A = point / stepCount
            C = fromChannel0
            For m As Short = CShort(startAddress) To 1045 Step 4
                ' The running value is a Single, and assigning it to the byte rounds it to a whole
                ' channel value.
                B = C
                FilePut(1, B, m)
                ' The value is clamped at 0 because entries past the step count keep stepping
                ' until the last entry.
                If (C - A) < 0 Then C = 0 Else C -= A
            Next m
        End If
        If fromChannel0 < toChannel0 Then
            point = toChannel0 - fromChannel0
            A = point / stepCount
            C = fromChannel0
            For m As Short = CShort(startAddress) To 1045 Step 4
                B = C
                FilePut(1, B, m)
                ' The value is clamped at 255 for the same reason as the falling case.
                If (C + A) > 255 Then C = 255 Else C += A
            Next m
        End If
        If fromChannel0 = toChannel0 Then
            For m As Short = CShort(startAddress) To 1045 Step 4
                B = fromChannel0
                FilePut(1, B, m)
            Next m
        End If

        If fromChannel1 > toChannel1 Then
            point = fromChannel1 - toChannel1
            A = point / stepCount
            C = fromChannel1
            ' Channel 1 sits one byte after channel 0 in each entry, so its positions start at
            ' startAddress + 1 and end at 1046.
            For m As Short = startAddress + 1 To 1046 Step 4
                B = C
                FilePut(1, B, m)
                If (C - A) < 0 Then C = 0 Else C -= A
            Next m
        End If
        If fromChannel1 < toChannel1 Then
            point = toChannel1 - fromChannel1
            A = point / stepCount
            C = fromChannel1
            For m As Short = startAddress + 1 To 1046 Step 4
                B = C
                FilePut(1, B, m)
                If (C + A) > 255 Then C = 255 Else C += A
            Next m
        End If
        If fromChannel1 = toChannel1 Then
            For m As Short = startAddress + 1 To 1046 Step 4
                B = fromChannel1
                FilePut(1, B, m)
            Next m
        End If

        If fromChannel2 > toChannel2 Then
            point = fromChannel2 - toChannel2
            A = point / stepCount
            C = fromChannel2
            ' Channel 2 is the third byte of each entry, ending at 1047 for entry 255.
            For m As Short = startAddress + 2 To 1047 Step 4
                B = C
                FilePut(1, B, m)
                If (C - A) < 0 Then C = 0 Else C -= A
            Next m
        End If
        If fromChannel2 < toChannel2 Then
            point = toChannel2 - fromChannel2
            A = point / stepCount
            C = fromChannel2
            For m As Short = startAddress + 2 To 1047 Step 4
                B = C
                FilePut(1, B, m)
                If (C + A) > 255 Then C = 255 Else C += A
            Next m
        End If
        If fromChannel2 = toChannel2 Then
            For m As Short = startAddress + 2 To 1047 Step 4
                B = fromChannel2
                FilePut(1, B, m)
            Next m
        End If
    End Sub

    Private Sub ApplyPalette()
        ' ActivePaletteFilePath receives the path of the file just written.
        ActivePaletteFilePath = palFile
        ' The redraw only happens when ActiveScanForm is the main window; otherwise only the path is
        ' updated.
        If TypeOf ActiveScanForm Is MainForm Then
            ' The cast is valid because of the type test above; the remaining calls need the
            ' MainForm members.
            Dim FormMain As MainForm = ActiveScanForm
            FormMain.RedrawPalBMP()
            Dim p As Long
            ' The array size depends on both SampleCount and Long15, so it is recomputed each time
            ' a palette is applied.
            p = Globals.SampleCount * Long15
            ' ReDim without Preserve discards the old contents. The upper bound is the product, so
            ' the array has one more element than SampleCount * Long15.
            ReDim Factors03(p)
            ' Which builder runs depends on how Long15 compares with TotalTraceCount.
            If Long15 > TotalTraceCount Then FormMain.CreatBscan_Array_Cort() Else FormMain.CreatBscan_Array()
            ' The drawing calls follow the array rebuild, and the final Refresh repaints the
            ' palette picture with the new colours.
            FormMain.GorBMP()
            FormMain.DrawBMP_Paletter()
            FormMain.picPalette.Refresh()
        End If
    End Sub

End Module

End Namespace
