' Builds a set of colour-ramp palette files from one source palette, and separately rewrites a
' fixed header block in another palette file. GenerateAll reads sixteen anchor colours from the
' source file into the module-level RedLevels, GreenLevels and BlueLevels arrays. It then calls
' BuildPreset01 to BuildPreset19 in turn. Each preset fills XPositions(1) to XPositions(15) with
' the number of blended entries between neighbouring anchors, sets and clears OutputPath, and
' calls WritePalette, which expands the anchors into 256 four-byte entries starting at byte 25.
' WriteHeaderBlock stands apart: it parses 24 header values and writes them at the start of
' PaletteCodec.LoadedFilePath.
Imports System.IO

Namespace App
Module CurveWriter
    ''' <summary>
    ''' Assigned in GenerateAll just before ReadDefaultPalette opens it, so it holds whatever
    ''' EncoderState.ActivePaletteFilePath was at that call.
    ''' </summary>
    Dim SourcePalettePath As String
    ''' <summary>
    ''' Written by each BuildPresetNN and read by WritePalette. The two are a pair: a WritePalette
    ''' call without a fresh assignment would reopen the previous preset's file.
    ''' </summary>
    Dim OutputPath As String
    ''' <summary>
    ''' Index k (1 to 15) is how many blended entries WritePalette emits between anchor k and anchor
    ''' k+1. In every preset the fifteen values sum to 239, which with the anchors gives 2 + 239 +
    ''' 15 = 256 entries.
    ''' </summary>
    Dim XPositions(0 To 16) As Integer        'Массив координат по оси Х
    ''' <summary>
    ''' Anchor colour channels, kept in parallel with GreenLevels and BlueLevels. ReadDefaultPalette
    ''' fills indices 1 to 16, and WritePalette reads exactly those 16.
    ''' </summary>
    Dim RedLevels(0 To 256) As Byte          'Промежуточный массив амплитуд цвета
    Dim GreenLevels(0 To 256) As Byte          'Промежуточный массив амплитуд цвета
    Dim BlueLevels(0 To 256) As Byte          'Промежуточный массив амплитуд цвета
    ''' <summary>
    ''' Parses each of 24 header entries from decoded string fragments, then overwrites the start of
    ''' PaletteCodec.LoadedFilePath with the whole PaletteCodec.HeaderBytes array. Nothing in this
    ''' module calls it.
    ''' </summary>
    Public Sub WriteHeaderBlock() 'Генерация дефолтной палитры
        ' The default thread culture is set ahead of the CInt conversions below, because parsing a
        ' string to a number follows culture-sensitive rules.
        Dim culture As New Globalization.CultureInfo(StringTable.DecodeString(7128))
        Globalization.CultureInfo.DefaultThreadCurrentCulture = culture
        Dim fileName As String
        fileName = StringTable.DecodeString(63228)
        ' Each entry is a shared prefix string joined to the current fragment and converted with
        ' CInt, which throws InvalidCastException if the joined text is not numeric. Despite its
        ' name, fileName holds that fragment rather than a path, and it is reused for every entry.
        PaletteCodec.HeaderBytes(0) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63238)
        PaletteCodec.HeaderBytes(1) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63243)
        PaletteCodec.HeaderBytes(2) = CInt(StringTable.DecodeString(63233) + fileName)
        ' Entry 3 gets the same value as entry 2 because fileName is not reassigned in between.
        ' The same carry-over makes entries 6 and 7, 16 and 17, and 18 to 20 equal.
        PaletteCodec.HeaderBytes(3) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(32520)
        PaletteCodec.HeaderBytes(4) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63248)
        PaletteCodec.HeaderBytes(5) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63253)
        PaletteCodec.HeaderBytes(6) = CInt(StringTable.DecodeString(63233) + fileName)
        PaletteCodec.HeaderBytes(7) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63258)
        PaletteCodec.HeaderBytes(8) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63263)
        PaletteCodec.HeaderBytes(9) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63268)
        PaletteCodec.HeaderBytes(10) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(47068)
        PaletteCodec.HeaderBytes(11) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63273)
        PaletteCodec.HeaderBytes(12) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63278)
        PaletteCodec.HeaderBytes(13) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63283)
        PaletteCodec.HeaderBytes(14) = CInt(StringTable.DecodeString(63233) + fileName)
        ' The same fragment as for entry 13, so entries 13 and 15 end up with the same value.
        fileName = StringTable.DecodeString(63278)
        PaletteCodec.HeaderBytes(15) = CInt(StringTable.DecodeString(63233) + fileName)
        ' Reuses entry 5's fragment, so entries 16 and 17 equal entry 5.
        fileName = StringTable.DecodeString(63248)
        PaletteCodec.HeaderBytes(16) = CInt(StringTable.DecodeString(63233) + fileName)
        PaletteCodec.HeaderBytes(17) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63253)
        PaletteCodec.HeaderBytes(18) = CInt(StringTable.DecodeString(63233) + fileName)
        PaletteCodec.HeaderBytes(19) = CInt(StringTable.DecodeString(63233) + fileName)
        PaletteCodec.HeaderBytes(20) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63288)
        PaletteCodec.HeaderBytes(21) = CInt(StringTable.DecodeString(63233) + fileName)
        ' Reuses the fragment from entries 6, 7 and 18 to 20, so entry 22 matches them.
        fileName = StringTable.DecodeString(63253)
        PaletteCodec.HeaderBytes(22) = CInt(StringTable.DecodeString(63233) + fileName)
        fileName = StringTable.DecodeString(63293)
        PaletteCodec.HeaderBytes(23) = CInt(StringTable.DecodeString(63233) + fileName)
        '-----------------------------------------------------------------------
        Dim h As Integer                                                                'Дескриптор файла

        ' Binary mode opens an existing file without truncating it and creates it if absent. Only
        ' the bytes the header covers are replaced, and the rest of the file is kept.
        h = FreeFile()
        FileOpen(h, PaletteCodec.LoadedFilePath, OpenMode.Binary)
        ' FilePut record numbers are 1-based, so record 1 writes the array from the very first
        ' byte of the file.
        FilePut(h, PaletteCodec.HeaderBytes, 1)
        FileClose(h)
    End Sub

    ''' <summary>
    ''' Samples the anchors once, then writes all 19 presets in order. Each preset overwrites
    ''' XPositions and OutputPath right before its WritePalette call. Because all of them share
    ''' these module fields, the calls must not overlap.
    ''' </summary>
    Public Sub GenerateAll()     'Стандартная база цветовых палитр

        ' The source path is taken from EncoderState.ActivePaletteFilePath at the moment of the call.
        SourcePalettePath = EncoderState.ActivePaletteFilePath

        ' Must come before any BuildPreset call, since WritePalette blends from the three level
        ' arrays and they are filled only here. All 19 presets reuse the same 16 anchors.
        ReadDefaultPalette()

        BuildPreset01()
        BuildPreset02()
        BuildPreset03()
        BuildPreset04()
        BuildPreset05()
        BuildPreset06()
        BuildPreset07()
        BuildPreset08()
        BuildPreset09()
        BuildPreset10()
        BuildPreset11()
        BuildPreset12()
        BuildPreset13()
        BuildPreset14()
        BuildPreset15()
        BuildPreset16()
        BuildPreset17()
        BuildPreset18()
        BuildPreset19()

    End Sub

    ''' <summary>
    ''' Spends most entries on the outer segments: 70 before anchor 2 and 71 after anchor 15, with
    ''' only 2 and 3 entries around anchor 8. With these lengths WritePalette places anchor 2 at
    ''' entry 73 and anchor 16 at entry 256.
    ''' </summary>
    Private Sub BuildPreset01()

        XPositions(1) = 70
        XPositions(2) = 13
        XPositions(3) = 11
        XPositions(4) = 9
        XPositions(5) = 7
        XPositions(6) = 5
        XPositions(7) = 3
        XPositions(8) = 2
        XPositions(9) = 3
        XPositions(10) = 5
        XPositions(11) = 7
        XPositions(12) = 9
        XPositions(13) = 11
        XPositions(14) = 13
        XPositions(15) = 71
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76550)
        ' WritePalette opens in Binary mode, which does not truncate. Deleting first stops bytes
        ' from an older, longer file surviving past the new data.
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()

    End Sub

    ''' <summary>
    ''' Same scheme as BuildPreset01, but the outer segments shrink to 56 and 57 and every inner
    ''' segment grows, keeping the total at 239. Anchor 2 now lands at entry 2 + 56 + 1 = 59.
    ''' </summary>
    Private Sub BuildPreset02()

        XPositions(1) = 56
        XPositions(2) = 15
        XPositions(3) = 13
        XPositions(4) = 11
        XPositions(5) = 9
        XPositions(6) = 7
        XPositions(7) = 5
        XPositions(8) = 6
        XPositions(9) = 5
        XPositions(10) = 7
        XPositions(11) = 9
        XPositions(12) = 11
        XPositions(13) = 13
        XPositions(14) = 15
        XPositions(15) = 57
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76563)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Continues the series with outer segments of 42 and 43 and a middle segment of 10. Anchor 2
    ''' lands at entry 45.
    ''' </summary>
    Private Sub BuildPreset03()

        XPositions(1) = 42
        XPositions(2) = 17
        XPositions(3) = 15
        XPositions(4) = 13
        XPositions(5) = 11
        XPositions(6) = 9
        XPositions(7) = 7
        XPositions(8) = 10
        XPositions(9) = 7
        XPositions(10) = 9
        XPositions(11) = 11
        XPositions(12) = 13
        XPositions(13) = 15
        XPositions(14) = 17
        XPositions(15) = 43
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76576)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Outer segments of 28 and 29 and a middle segment of 14. Anchor 2 lands at entry 31.
    ''' </summary>
    Private Sub BuildPreset04()

        XPositions(1) = 28
        XPositions(2) = 19
        XPositions(3) = 17
        XPositions(4) = 15
        XPositions(5) = 13
        XPositions(6) = 11
        XPositions(7) = 9
        XPositions(8) = 14
        XPositions(9) = 9
        XPositions(10) = 11
        XPositions(11) = 13
        XPositions(12) = 15
        XPositions(13) = 17
        XPositions(14) = 19
        XPositions(15) = 29
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76589)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Outer segments of 14 and 15 are now shorter than the inner ones, which run up to 21. Anchor
    ''' 2 lands at entry 17.
    ''' </summary>
    Private Sub BuildPreset05()

        XPositions(1) = 14
        XPositions(2) = 21
        XPositions(3) = 19
        XPositions(4) = 17
        XPositions(5) = 15
        XPositions(6) = 13
        XPositions(7) = 11
        XPositions(8) = 18
        XPositions(9) = 11
        XPositions(10) = 13
        XPositions(11) = 15
        XPositions(12) = 17
        XPositions(13) = 19
        XPositions(14) = 21
        XPositions(15) = 15
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76602)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Outer segments of only 2 and 3, so anchor 2 sits at entry 5. The longest ramps (23 entries)
    ''' lead into anchor 4 and out of anchor 13.
    ''' </summary>
    Private Sub BuildPreset06()

        XPositions(1) = 2
        XPositions(2) = 11
        XPositions(3) = 23
        XPositions(4) = 21
        XPositions(5) = 19
        XPositions(6) = 17
        XPositions(7) = 15
        XPositions(8) = 22
        XPositions(9) = 15
        XPositions(10) = 17
        XPositions(11) = 19
        XPositions(12) = 21
        XPositions(13) = 23
        XPositions(14) = 11
        XPositions(15) = 3
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76615)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Inverts the earlier shape: short ramps at both ends grow toward a 58-entry segment between
    ''' anchors 8 and 9. Anchor 8 lands at entry 2 + 90 + 7 = 99 and anchor 9 at entry 158.
    ''' </summary>
    Private Sub BuildPreset07()

        XPositions(1) = 6
        XPositions(2) = 9
        XPositions(3) = 11
        XPositions(4) = 13
        XPositions(5) = 15
        XPositions(6) = 17
        XPositions(7) = 19
        XPositions(8) = 58
        XPositions(9) = 19
        XPositions(10) = 17
        XPositions(11) = 15
        XPositions(12) = 13
        XPositions(13) = 11
        XPositions(14) = 9
        XPositions(15) = 7
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76628)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Same rising-then-falling shape with a middle segment of 86. Anchor 8 is at entry 85 and
    ''' anchor 9 at entry 172.
    ''' </summary>
    Private Sub BuildPreset08()

        XPositions(1) = 4
        XPositions(2) = 7
        XPositions(3) = 9
        XPositions(4) = 11
        XPositions(5) = 13
        XPositions(6) = 15
        XPositions(7) = 17
        XPositions(8) = 86
        XPositions(9) = 17
        XPositions(10) = 15
        XPositions(11) = 13
        XPositions(12) = 11
        XPositions(13) = 9
        XPositions(14) = 7
        XPositions(15) = 5
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76641)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Middle segment of 114. Anchor 8 lands at entry 71 and anchor 9 at entry 186.
    ''' </summary>
    Private Sub BuildPreset09()

        XPositions(1) = 2
        XPositions(2) = 5
        XPositions(3) = 7
        XPositions(4) = 9
        XPositions(5) = 11
        XPositions(6) = 13
        XPositions(7) = 15
        XPositions(8) = 114
        XPositions(9) = 15
        XPositions(10) = 13
        XPositions(11) = 11
        XPositions(12) = 9
        XPositions(13) = 7
        XPositions(14) = 5
        XPositions(15) = 3
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76654)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Middle segment of 138 and end segments of 1. With a length of 1, the single blend step
    ''' equals the next anchor, so entries 3 and 4 both hold anchor 2's colour.
    ''' </summary>
    Private Sub BuildPreset10()

        XPositions(1) = 1
        XPositions(2) = 2
        XPositions(3) = 5
        XPositions(4) = 7
        XPositions(5) = 9
        XPositions(6) = 11
        XPositions(7) = 15
        XPositions(8) = 138
        XPositions(9) = 15
        XPositions(10) = 11
        XPositions(11) = 9
        XPositions(12) = 7
        XPositions(13) = 5
        XPositions(14) = 3
        XPositions(15) = 1
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76667)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Plateau shape: segments 1 to 4 and 12 to 15 are long (26 to 27), segments 5 to 11 are short
    ''' (3), and the middle one is 6. Anchor 5 lands at entry 2 + 107 + 4 = 113.
    ''' </summary>
    Private Sub BuildPreset11()

        XPositions(1) = 26
        XPositions(2) = 27
        XPositions(3) = 27
        XPositions(4) = 27
        XPositions(5) = 3
        XPositions(6) = 3
        XPositions(7) = 3
        XPositions(8) = 6
        XPositions(9) = 3
        XPositions(10) = 3
        XPositions(11) = 3
        XPositions(12) = 27
        XPositions(13) = 27
        XPositions(14) = 27
        XPositions(15) = 27
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76680)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Plateau with outer segments of 24 to 25, inner segments of 5 and a middle of 10. Anchor 5
    ''' lands at entry 105.
    ''' </summary>
    Private Sub BuildPreset12()

        XPositions(1) = 24
        XPositions(2) = 25
        XPositions(3) = 25
        XPositions(4) = 25
        XPositions(5) = 5
        XPositions(6) = 5
        XPositions(7) = 5
        XPositions(8) = 10
        XPositions(9) = 5
        XPositions(10) = 5
        XPositions(11) = 5
        XPositions(12) = 25
        XPositions(13) = 25
        XPositions(14) = 25
        XPositions(15) = 25
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76693)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Plateau with outer segments of 22 to 23, inner of 7 and middle of 14. Anchor 5 lands at
    ''' entry 97.
    ''' </summary>
    Private Sub BuildPreset13()

        XPositions(1) = 22
        XPositions(2) = 23
        XPositions(3) = 23
        XPositions(4) = 23
        XPositions(5) = 7
        XPositions(6) = 7
        XPositions(7) = 7
        XPositions(8) = 14
        XPositions(9) = 7
        XPositions(10) = 7
        XPositions(11) = 7
        XPositions(12) = 23
        XPositions(13) = 23
        XPositions(14) = 23
        XPositions(15) = 23
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76706)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Plateau with outer segments of 20 to 21, inner of 9 and middle of 18. Anchor 5 lands at
    ''' entry 89.
    ''' </summary>
    Private Sub BuildPreset14()

        XPositions(1) = 20
        XPositions(2) = 21
        XPositions(3) = 21
        XPositions(4) = 21
        XPositions(5) = 9
        XPositions(6) = 9
        XPositions(7) = 9
        XPositions(8) = 18
        XPositions(9) = 9
        XPositions(10) = 9
        XPositions(11) = 9
        XPositions(12) = 21
        XPositions(13) = 21
        XPositions(14) = 21
        XPositions(15) = 21
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76719)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Plateau with outer segments of 18 to 19, inner of 11 and middle of 22. Anchor 5 lands at
    ''' entry 81.
    ''' </summary>
    Private Sub BuildPreset15()

        XPositions(1) = 18
        XPositions(2) = 19
        XPositions(3) = 19
        XPositions(4) = 19
        XPositions(5) = 11
        XPositions(6) = 11
        XPositions(7) = 11
        XPositions(8) = 22
        XPositions(9) = 11
        XPositions(10) = 11
        XPositions(11) = 11
        XPositions(12) = 19
        XPositions(13) = 19
        XPositions(14) = 19
        XPositions(15) = 19
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76732)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Plateau with outer segments of 16 to 17, inner of 13 and middle of 26. Anchor 5 lands at
    ''' entry 73.
    ''' </summary>
    Private Sub BuildPreset16()

        XPositions(1) = 16
        XPositions(2) = 17
        XPositions(3) = 17
        XPositions(4) = 17
        XPositions(5) = 13
        XPositions(6) = 13
        XPositions(7) = 13
        XPositions(8) = 26
        XPositions(9) = 13
        XPositions(10) = 13
        XPositions(11) = 13
        XPositions(12) = 17
        XPositions(13) = 17
        XPositions(14) = 17
        XPositions(15) = 17
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76745)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Here the inner segments (17) outgrow the outer ones (12 to 13), with a middle of 34. Anchor
    ''' 5 lands at entry 57.
    ''' </summary>
    Private Sub BuildPreset17()

        XPositions(1) = 12
        XPositions(2) = 13
        XPositions(3) = 13
        XPositions(4) = 13
        XPositions(5) = 17
        XPositions(6) = 17
        XPositions(7) = 17
        XPositions(8) = 34
        XPositions(9) = 17
        XPositions(10) = 17
        XPositions(11) = 17
        XPositions(12) = 13
        XPositions(13) = 13
        XPositions(14) = 13
        XPositions(15) = 13
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76758)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Outer segments of 10 to 11, inner of 19 and middle of 38. Anchor 5 lands at entry 49.
    ''' </summary>
    Private Sub BuildPreset18()

        XPositions(1) = 10
        XPositions(2) = 11
        XPositions(3) = 11
        XPositions(4) = 11
        XPositions(5) = 19
        XPositions(6) = 19
        XPositions(7) = 19
        XPositions(8) = 38
        XPositions(9) = 19
        XPositions(10) = 19
        XPositions(11) = 19
        XPositions(12) = 11
        XPositions(13) = 11
        XPositions(14) = 11
        XPositions(15) = 11
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76771)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub

    ''' <summary>
    ''' Last of the series: outer segments of 8 to 9, inner of 21 and middle of 42. Anchor 5 lands
    ''' at entry 41.
    ''' </summary>
    Private Sub BuildPreset19()

        XPositions(1) = 8
        XPositions(2) = 9
        XPositions(3) = 9
        XPositions(4) = 9
        XPositions(5) = 21
        XPositions(6) = 21
        XPositions(7) = 21
        XPositions(8) = 42
        XPositions(9) = 21
        XPositions(10) = 21
        XPositions(11) = 21
        XPositions(12) = 9
        XPositions(13) = 9
        XPositions(14) = 9
        XPositions(15) = 9
        '------------------------------------------------
        OutputPath = PaletteAssets.TempFileName & StringTable.DecodeString(76784)
        If File.Exists(OutputPath) Then
            File.Delete(OutputPath)
        End If
        '------------------------------------------------
        WritePalette()
    End Sub


    ''' <summary>
    ''' Samples 16 anchor colours from the source palette. Starting at byte 25, it reads three
    ''' consecutive bytes as red, green and blue, then jumps 68 bytes. This picks entries 1, 18, 35
    ''' and so on up to 256 of a table of four-byte entries, the same entry layout WritePalette
    ''' writes.
    ''' </summary>
    Private Sub ReadDefaultPalette()         'Прочитать стандартную палитру по умолчанию

        Dim value As Byte
        Dim index As Integer
        Dim position As Long
        Dim readPosition As Long

        Dim red As Integer
        Dim green As Integer
        Dim blue As Integer

        Dim h As Integer

        h = FreeFile()
        ' Reading into a Byte variable makes each FileGet take exactly one byte at the given
        ' 1-based position. The fourth byte of each entry is never read.
        FileOpen(h, SourcePalettePath, OpenMode.Binary)

        index = 1
        ' The first entry starts at byte 25, the same offset WritePalette begins writing at.
        position = 25

        Do
            FileGet(h, value, position)
            red = value

            readPosition = position + 1
            FileGet(h, value, readPosition)
            green = value

            readPosition = position + 2
            FileGet(h, value, readPosition)
            blue = value

            ' Each value came from a single-byte read, so storing it back into a Byte array cannot
            ' overflow.
            RedLevels(index) = red
            GreenLevels(index) = green
            BlueLevels(index) = blue

            index = index + 1
            ' 68 bytes is 17 entries of 4 bytes each, hence the stride written as (1 * 4) + 64.
            position = position + ((1 * 4) + 64)
        Loop While position <= 1049

        FileClose(h)
    End Sub

    ''' <summary>
    ''' Expands the 16 anchors into a ramp table in OutputPath. Anchor 1 is written twice, then each
    ''' segment k adds XPositions(k) blended entries followed by anchor k+1. Each entry is red,
    ''' green, blue and a zero byte. With lengths summing to 239 this gives 256 entries at bytes 25
    ''' to 1048; bytes before 25 are not written here.
    ''' </summary>
    Private Sub WritePalette()       ' Из промежуточных данных собираем промежуточный класс и записываем в файл

        Dim stepNumber As Short           'Переменная счётчика
        Dim value As Byte
        Dim blockEnd As Short

        ' Anchor k's channels are loaded inside the loop of the segment that ends at it, then
        ' reused as the starting colour of the next segment.
        Dim red1, red2, red3, red4, red5, red6, red7, red8, red9, red10, red11, red12, red13, red14, red15, red16 As Short
        Dim green1, green2, green3, green4, green5, green6, green7, green8, green9, green10, green11, green12, green13, green14, green15, green16 As Short
        Dim blue1, blue2, blue3, blue4, blue5, blue6, blue7, blue8, blue9, blue10, blue11, blue12, blue13, blue14, blue15, blue16 As Short

        Dim blockStart As Short
        Dim blockCount As Short           'Количество операций с данными цветами

        Dim position As Long            'Указатель на позицию в файле

        Dim length1, length2, length3, length4, length5, length6, length7, length8 As Short           'Позиции границ
        Dim length9, length10, length11, length12, length13, length14, length15, length16 As Short    'Позиции границ

        Dim h As Integer

        ' The lengths are copied into Shorts, so blockCount (length * 4) and blockEnd use Short
        ' arithmetic. With the preset values positions stay near 1050, far inside the Short range.
        length1 = XPositions(1)
        length2 = XPositions(2)
        length3 = XPositions(3)
        length4 = XPositions(4)
        length5 = XPositions(5)
        length6 = XPositions(6)
        length7 = XPositions(7)
        length8 = XPositions(8)
        length9 = XPositions(9)
        length10 = XPositions(10)
        length11 = XPositions(11)
        length12 = XPositions(12)
        length13 = XPositions(13)
        length14 = XPositions(14)
        length15 = XPositions(15)
        length16 = XPositions(16)

        stepNumber = 1

        h = FreeFile()
        FileOpen(h, OutputPath, OpenMode.Binary)

        ' 1 + 8 + 16 = 25, the first byte of the table.
        position = 1 + 8 + 16

        red1 = RedLevels(1)
        green1 = GreenLevels(1)
        blue1 = BlueLevels(1)

        ' Anchor 1 fills both entry 1 (bytes 25 to 28) and entry 2 (bytes 29 to 32) before any
        ' blending starts.
        value = CByte(red1)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green1)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue1)
        FilePut(h, value, position)
        position = position + 1
        ' The literal 0 is an Integer, so FilePut writes four zero bytes here, at 28 to 31. The
        ' next three writes overwrite 29 to 31, leaving one zero as the entry's fourth byte. Every
        ' separator below behaves the same way.
        FilePut(h, 0, position)
        position = position + 1
        value = CByte(red1)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green1)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue1)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        ' blockStart marks the separator byte of the last written entry, 32 here, so the loop
        ' begins at blockStart + 1.
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Four bytes per entry. With length1 = 70, as in BuildPreset01, blockEnd = 32 + 280 = 312.
        blockCount = length1 * 4
        blockEnd = blockStart + blockCount

        ' Each pass advances position by 3 inside the body and by 1 at Next, so passes start at
        ' 33, 37, and so on, and exactly length1 passes run. For 70 the last pass starts at 309
        ' and the loop exits with position = 313.
        For position = blockStart + 1 To blockEnd
            ' Anchor 2 is loaded only inside this loop. If length1 were 0, red2, green2 and blue2
            ' would stay 0, anchor 2 would be written as zeros, and segment 2 would start from
            ' zero.
            red2 = RedLevels(2)
            green2 = GreenLevels(2)
            blue2 = BlueLevels(2)

            ' Linear blend: '/' is floating-point division and CByte rounds halves to even. For
            ' example, with red1 = 10, red2 = 20 and length1 = 4 the steps give 12.5 -> 12, 15,
            ' 17.5 -> 18 and 20. The last step rounds to the next anchor's value, and a blend of
            ' two byte values stays within 0 to 255.
            value = CByte(red1 + (red2 - red1) / length1 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green1 + (green2 - green1) / length1 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue1 + (blue2 - blue1) / length1 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        ' After the loop, position is one past the last separator (313 in the example), which is
        ' where anchor 2 is written.
        blockStart = CShort(position)
        position = blockStart
        ' Anchor 2 follows its own final blend step, so that colour appears twice in a row. In
        ' BuildPreset01 it is entry 73, bytes 313 to 316.
        value = CByte(red2)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green2)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue2)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        ' blockStart now points at anchor 2's separator, the base for the next segment.
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 2, from anchor 2 to anchor 3. In general anchor k+1 lands at entry 2 + (length1
        ' + ... + lengthk) + k. For BuildPreset01 that is 2 + 83 + 2 = 87, bytes 369 to 372.
        blockCount = length2 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red3 = RedLevels(3)
            green3 = GreenLevels(3)
            blue3 = BlueLevels(3)

            value = CByte(red2 + (red3 - red2) / length2 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green2 + (green3 - green2) / length2 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue2 + (blue3 - blue2) / length2 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red3)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green3)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue3)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 3, from anchor 3 to anchor 4. With BuildPreset01's lengths, anchor 4 lands at
        ' entry 2 + 94 + 3 = 99, byte 417.
        blockCount = length3 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red4 = RedLevels(4)
            green4 = GreenLevels(4)
            blue4 = BlueLevels(4)

            value = CByte(red3 + (red4 - red3) / length3 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green3 + (green4 - green3) / length3 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue3 + (blue4 - blue3) / length3 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red4)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green4)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue4)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 4, from anchor 4 to anchor 5. Anchor 5 is entry 109 in BuildPreset01 and entry 2
        ' + 99 + 4 = 105 in BuildPreset12.
        blockCount = length4 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red5 = RedLevels(5)
            green5 = GreenLevels(5)
            blue5 = BlueLevels(5)

            value = CByte(red4 + (red5 - red4) / length4 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green4 + (green5 - green4) / length4 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue4 + (blue5 - blue4) / length4 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red5)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green5)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue5)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 5. In the plateau presets this segment is short. With length5 = 3, red5 = 0 and
        ' red6 = 90, the three steps give 30, 60 and 90.
        blockCount = length5 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red6 = RedLevels(6)
            green6 = GreenLevels(6)
            blue6 = BlueLevels(6)

            value = CByte(red5 + (red6 - red5) / length5 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green5 + (green6 - green5) / length5 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue5 + (blue6 - blue5) / length5 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red6)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green6)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue6)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 6, from anchor 6 to anchor 7. In BuildPreset01 anchor 7 lands at entry 123, byte
        ' 513.
        blockCount = length6 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red7 = RedLevels(7)
            green7 = GreenLevels(7)
            blue7 = BlueLevels(7)

            value = CByte(red6 + (red7 - red6) / length6 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green6 + (green7 - green6) / length6 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue6 + (blue7 - blue6) / length6 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red7)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green7)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue7)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 7, ending at anchor 8. This is entry 127 in BuildPreset01 and entry 99 in
        ' BuildPreset07.
        blockCount = length7 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red8 = RedLevels(8)
            green8 = GreenLevels(8)
            blue8 = BlueLevels(8)

            value = CByte(red7 + (red8 - red7) / length7 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green7 + (green8 - green7) / length7 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue7 + (blue8 - blue7) / length7 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red8)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green8)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue8)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 8, the middle one, which is the widest in BuildPreset07 to BuildPreset10. At 138
        ' entries blockCount is 552, still well within Short.
        blockCount = length8 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red9 = RedLevels(9)
            green9 = GreenLevels(9)
            blue9 = BlueLevels(9)

            value = CByte(red8 + (red9 - red8) / length8 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green8 + (green9 - green8) / length8 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue8 + (blue9 - blue8) / length8 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red9)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green9)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue9)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 9, from anchor 9 to anchor 10. In BuildPreset01 anchor 10 lands at entry 134,
        ' byte 557.
        blockCount = length9 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red10 = RedLevels(10)
            green10 = GreenLevels(10)
            blue10 = BlueLevels(10)

            value = CByte(red9 + (red10 - red9) / length9 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green9 + (green10 - green9) / length9 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue9 + (blue10 - blue9) / length9 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red10)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green10)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue10)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 10. In BuildPreset01, anchor 11 lands at entry 2 + 128 + 10 = 140.
        blockCount = length10 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red11 = RedLevels(11)
            green11 = GreenLevels(11)
            blue11 = BlueLevels(11)

            value = CByte(red10 + (red11 - red10) / length10 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green10 + (green11 - green10) / length10 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue10 + (blue11 - blue10) / length10 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red11)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green11)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue11)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 11. In BuildPreset01, anchor 12 lands at entry 148, byte 613.
        blockCount = length11 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red12 = RedLevels(12)
            green12 = GreenLevels(12)
            blue12 = BlueLevels(12)

            value = CByte(red11 + (red12 - red11) / length11 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green11 + (green12 - green11) / length11 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue11 + (blue12 - blue11) / length11 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red12)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green12)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue12)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 12. In the plateau presets this is where the long outer segments resume; in
        ' BuildPreset01, anchor 13 lands at entry 158.
        blockCount = length12 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red13 = RedLevels(13)
            green13 = GreenLevels(13)
            blue13 = BlueLevels(13)

            value = CByte(red12 + (red13 - red12) / length12 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green12 + (green13 - green12) / length12 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue12 + (blue13 - blue12) / length12 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red13)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green13)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue13)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 13. In BuildPreset01, anchor 14 lands at entry 170, byte 701.
        blockCount = length13 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red14 = RedLevels(14)
            green14 = GreenLevels(14)
            blue14 = BlueLevels(14)

            value = CByte(red13 + (red14 - red13) / length13 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green13 + (green14 - green13) / length13 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue13 + (blue14 - blue13) / length13 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red14)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green14)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue14)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Segment 14. In BuildPreset01, anchor 15 lands at entry 2 + 168 + 14 = 184.
        blockCount = length14 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red15 = RedLevels(15)
            green15 = GreenLevels(15)
            blue15 = BlueLevels(15)

            value = CByte(red14 + (red15 - red14) / length14 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green14 + (green15 - green14) / length14 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue14 + (blue15 - blue14) / length14 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        blockStart = CShort(position)
        position = blockStart
        value = CByte(red15)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green15)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue15)
        FilePut(h, value, position)
        position = position + 1
        FilePut(h, 0, position)
        blockStart = CShort(position)

        '-------------------------------------------------------------------------------------------------------
        stepNumber = 1
        ' Final segment, ending at anchor 16. It takes 71 entries in BuildPreset01 and just 1 in
        ' BuildPreset10.
        blockCount = length15 * 4
        blockEnd = blockStart + blockCount

        For position = blockStart + 1 To blockEnd
            red16 = RedLevels(16)
            green16 = GreenLevels(16)
            blue16 = BlueLevels(16)

            value = CByte(red15 + (red16 - red15) / length15 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(green15 + (green16 - green15) / length15 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            value = CByte(blue15 + (blue16 - blue15) / length15 * stepNumber)
            FilePut(h, value, position)
            position = position + 1
            FilePut(h, 0, position)
            stepNumber = stepNumber + 1
        Next

        ' When the lengths sum to 239, anchor 16 is entry 256 at bytes 1045 to 1048, the same slot
        ' ReadDefaultPalette samples last.
        blockStart = CShort(position)
        position = blockStart
        value = CByte(red16)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(green16)
        FilePut(h, value, position)
        position = position + 1
        value = CByte(blue16)
        FilePut(h, value, position)
        position = position + 1
        ' This closing separator is an Integer write, so the file ends at byte 1051, three zero
        ' bytes past the last entry.
        FilePut(h, 0, position)
        blockStart = CShort(position)
        '-------------------------------------------------------------------------------------------------------

        FileClose(h)

    End Sub

End Module
End Namespace
