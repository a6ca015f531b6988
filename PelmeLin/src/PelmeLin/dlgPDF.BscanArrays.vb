' Loads colour palettes from binary files and turns stored B-scan trace data into 8-bit image
' bytes for drawing. The two palette routines read red, green and blue bytes from 4-byte groups
' into the shared RedChannel, GreenChannel and BlueChannel arrays. They then copy those bytes into
' a ColorPalette taken from a 1×1 bitmap. The two B-scan routines read a block of Singles from
' DataFilePath, starting at a byte offset set by StartLine, and map each sample onto 0–255 around
' Scale. They record marker rows in UpperMarks and LowerMarks and hand off to BeginDraw or
' BuildStrip. On Error Resume Next is active in every routine, so a failed open or read does not
' stop execution.
Imports Infragistics.Win
Imports System.Math
Imports System.IO
Imports System.IO.Ports

Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the shared channel arrays from PaletteFilePath and publishes the resulting palette as
    ''' App.Globals.Palette01.
    ''' </summary>
    Public Sub DrawBMP_Paletter()
        Const PaletteStart As Short = 25
        Dim position As Short
        Dim value As Byte
        Dim index As Short = 0

        index = 0
        On Error Resume Next
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, PaletteFilePath, OpenMode.Binary)

        ' Positions are 1-based, so entry n takes red from byte 25 + 4n. Entry 2, for example,
        ' reads red at 33, green at 34 and blue at 35, and the fourth byte of each group is never
        ' read.
        For position = PaletteStart To LOF(fileNumber) Step 4
            FileGet(fileNumber, value, position)
            RedChannel(index) = value
            index = index + 1
        Next position

        index = 0
        For position = PaletteStart + 1 To LOF(fileNumber) Step 4
            FileGet(fileNumber, value, position)
            GreenChannel(index) = value
            index = index + 1
        Next position

        index = 0
        For position = PaletteStart + 2 To LOF(fileNumber) Step 4
            FileGet(fileNumber, value, position)
            BlueChannel(index) = value
            index = index + 1
        Next position
        FileClose(fileNumber)

        ' The bitmap of BitmapPixelFormat only supplies a ColorPalette sized for that format, and
        ' pal is still used after the bitmap is disposed.
        Dim bmp As New Bitmap(1, 1, BitmapPixelFormat)
        Dim pal As System.Drawing.Imaging.ColorPalette = bmp.Palette
        bmp.Dispose()
        Dim entry As Integer
        Dim red As Short
        Dim green As Short
        Dim blue As Short

        ' Only entries 0 through 254 are written here, so entry 255 keeps the colour it came with.
        ' Every written entry is fully opaque (alpha 255).
        For entry = 0 To 254
            red = RedChannel(entry)
            green = GreenChannel(entry)
            blue = BlueChannel(entry)
            pal.Entries(entry) = Drawing.Color.FromArgb(255, red, green, blue)
        Next entry
        App.Globals.Palette01 = pal

    End Sub

    ''' <summary>
    ''' Uses the same reading scheme as DrawBMP_Paletter, but reads the file named by
    ''' App.Globals.Text57, fills all 256 entries and stores the palette in Palette instead of the
    ''' global.
    ''' </summary>
    Private Sub BuildPalette()
        Const PaletteStart As Short = 25
        Dim position As Short
        Dim value As Byte
        Dim index As Short = 0

        index = 0
        On Error Resume Next
        Dim fileNumber As Integer = FreeFile()
        FileOpen(fileNumber, App.Globals.Text57, OpenMode.Binary)

        For position = PaletteStart To LOF(fileNumber) Step 4
            FileGet(fileNumber, value, position)
            RedChannel(index) = value
            index = index + 1
        Next position

        index = 0
        For position = PaletteStart + 1 To LOF(fileNumber) Step 4
            FileGet(fileNumber, value, position)
            GreenChannel(index) = value
            index = index + 1
        Next position

        index = 0
        For position = PaletteStart + 2 To LOF(fileNumber) Step 4
            FileGet(fileNumber, value, position)
            BlueChannel(index) = value
            index = index + 1
        Next position
        FileClose(fileNumber)

        Dim bmp As New Bitmap(1, 1, BitmapPixelFormat)
        Dim pal As System.Drawing.Imaging.ColorPalette = bmp.Palette

        bmp.Dispose()
        Dim entry As Integer
        Dim red As Short
        Dim green As Short
        Dim blue As Short

        For entry = 0 To 255
            red = RedChannel(entry)
            green = GreenChannel(entry)
            blue = BlueChannel(entry)
            pal.Entries(entry) = Drawing.Color.FromArgb(255, red, green, blue)
        Next entry

        Palette = pal

    End Sub
    ''' <summary>
    ''' Reads LineCount traces, beginning at trace StartLine, into Samples, converts them to
    ''' ImageBytes and starts drawing with BeginDraw. With UseAlternateSource set, each trace is
    ''' SampleCount + 4 Singles whose first is a marker, and only columns FirstColumn to LastColumn
    ''' - 1 become image bytes. Otherwise each trace is SamplesPerTrace plain samples, and every
    ''' sample is converted.
    ''' </summary>
    Public Sub CreatBscan_Array()

        On Error Resume Next

        Dim fileNumber As Integer
        Dim row As Long
        Dim column As Long
        Dim markIndex As Long


        Dim upperBound As Long


        Dim sampleIndex As Long


        Dim value As Single


        Dim byteIndex As Long

        fileNumber = FreeFile()

        If UseAlternateSource Then
            ' Samples is sized for exactly LineCount traces, so the single FileGet below fills it
            ' with that many traces' worth of Singles.
            upperBound = LineCount * (App.Globals.SampleCount + 4) - 1

            ReDim Samples(upperBound)

            ' FileGet positions are 1-based, and each trace holds SampleCount + 4 Singles of 4 bytes
            ' each. With SampleCount = 508, one trace is 2048 bytes, so StartLine 3 starts at byte
            ' 6145.
            FileOffset = StartLine * ((App.Globals.SampleCount + 4) * 4) + 1

            If FileOffset < 0 Then
                FileOffset = 1
            End If
            fileNumber = FreeFile()
            FileOpen(fileNumber, DataFilePath, OpenMode.Binary)

            FileGet(fileNumber, Samples, FileOffset)


            FileClose(fileNumber)
            ' Each image row is LastColumn - FirstColumn bytes wide, and rows are stored one after
            ' another. FirstColumn 1 and LastColumn 513, for example, give 512 bytes per row.
            upperBound = LineCount * (LastColumn - FirstColumn) - 1

            ReDim ImageBytes(upperBound)

            byteIndex = 0


            ' ReDim with LineCount as the upper bound gives LineCount + 1 entries, all starting at
            ' 0.
            ReDim UpperMarks(LineCount)
            ReDim LowerMarks(LineCount)

            For row = 0 To LineCount - 1
                For column = FirstColumn To LastColumn - 1

                    sampleIndex = row * (App.Globals.SampleCount + 4) + column

                    If App.Globals.ReversePolarity = 1 Then
                        ' A nonzero column converts to True, so column 0 is never negated. The
                        ' flip is written back into Samples, so the marker test below still sees
                        ' the unflipped first Single.
                        If column Then
                            Samples(sampleIndex) = Samples(sampleIndex) * -1
                        End If
                    End If
                    ' Maps -Scale to 0, 0 to 127 and +Scale to 254. With Scale 1000, a sample of
                    ' 500 gives 1.5 * 127 = 190.5, and -1500 gives -63.5, which the checks below
                    ' clamp to 0.
                    value = (Samples(sampleIndex) + Scale) / Scale * 127

                    If value > 255 Then
                        value = 255
                    End If
                    If value < 0 Then
                        value = 0
                    End If

                    ImageBytes(byteIndex) = value
                    byteIndex = byteIndex + 1
                Next column
                ' The first Single of each trace is the marker. It sets an upper mark when it
                ' equals AmplitudeMax and a lower mark when it equals -AmplitudeMax. Entries that are not
                ' set stay 0.
                markIndex = row * (App.Globals.SampleCount + 4)
                If Samples(markIndex) = App.Globals.AmplitudeMax Then
                    UpperMarks(row) = 1
                End If
                If Samples(markIndex) = App.Globals.AmplitudeMax * -1 Then
                    LowerMarks(row) = 1
                End If


            Next row

            BeginDraw()
        End If

        If Not UseAlternateSource Then

            ' Traces in this layout have no marker column, so UpperMarks and LowerMarks are
            ' resized to all zeros and are not filled.
            upperBound = LineCount * App.AppSettings.SamplesPerTrace - 1

            ReDim Samples(upperBound)

            FileOffset = StartLine * (App.AppSettings.SamplesPerTrace * 4) + 1

            If FileOffset < 0 Then
                FileOffset = 1
            End If
            fileNumber = FreeFile()
            FileOpen(fileNumber, DataFilePath, OpenMode.Binary)

            FileGet(fileNumber, Samples, FileOffset)


            FileClose(fileNumber)
            upperBound = LineCount * App.AppSettings.SamplesPerTrace - 1

            ReDim ImageBytes(upperBound)

            byteIndex = 0


            ReDim UpperMarks(LineCount)
            ReDim LowerMarks(LineCount)

            For row = 0 To LineCount - 1
                For column = 0 To App.AppSettings.SamplesPerTrace - 1

                    sampleIndex = row * App.AppSettings.SamplesPerTrace + column

                    If App.Globals.ReversePolarity = 1 Then
                        If column Then
                            Samples(sampleIndex) = Samples(sampleIndex) * -1
                        End If
                    End If
                    value = (Samples(sampleIndex) + Scale) / Scale * 127

                    If value > 255 Then
                        value = 255
                    End If
                    If value < 0 Then
                        value = 0
                    End If

                    ImageBytes(byteIndex) = value
                    byteIndex = byteIndex + 1


                Next column
            Next row


            ' Width and height are both set to SamplesPerTrace, and rows and scan count to
            ' LineCount, before BeginDraw runs.
            DisplayWidth = App.AppSettings.SamplesPerTrace


            DisplayHeight = App.AppSettings.SamplesPerTrace

            DisplayRows = LineCount
            ScanCount = LineCount

            BeginDraw()
        End If

        Exit Sub
ErrorHandler:
        MsgBox(App.StringTable.DecodeString(62512))

        FileClose(fileNumber)

    End Sub
    'StartLine-array data index start from 1
    'TraceCount-number of traces in one Bscan
    'DataFilePath- binary file name for Bscan
    Public Sub CreatBscan_Array_Cort()


        On Error Resume Next
        ' A StartLine of zero or below is reset to 0, so the read then starts at the first byte of
        ' the file.
        If StartLine > 0 Then


        Else
            StartLine = 0
        End If

        Dim sampleCount As Integer
        Dim row As Long
        Dim column As Long
        Dim sampleIndex As Long


        Dim value As Single


        Dim byteIndex As Long

        Dim fileNumber As Integer
        Dim fileLength As Long
        Dim markIndex As Long
        Dim arraySize As Long

        If UseAlternateSource Then
            fileNumber = FreeFile()
            FileOffset = StartLine * (App.Globals.SampleCount + 4) * 4 + 1
            FileOpen(fileNumber, DataFilePath, OpenMode.Binary)
            ' This branch reads everything from FileOffset to the end of the file rather than a
            ' fixed trace count. For example, an 8192-byte file with SampleCount 508 and StartLine
            ' 1 gives offset 2049 and Fix(6143 / 4) = 1535, so Samples(0..1535) holds the
            ' remaining 6144 bytes.
            fileLength = LOF(fileNumber)
            sampleCount = Fix((fileLength - FileOffset) / 4)


            ReDim Samples(sampleCount)
            FileGet(fileNumber, Samples, FileOffset)
            FileClose(fileNumber)


            ' RowTotal sets the row count here. ImageBytes is not resized in this routine, so it
            ' keeps its earlier size, and any write past its end is skipped under On Error Resume
            ' Next.
            ReDim UpperMarks(RowTotal)

            ReDim LowerMarks(RowTotal)

            byteIndex = 0

            For row = 0 To RowTotal - 1

                For column = FirstColumn To LastColumn - 1


                    sampleIndex = row * (App.Globals.SampleCount + 4) + column
                    ' Indices beyond the data read, and the last element, are skipped without
                    ' advancing byteIndex. A short file therefore yields fewer image bytes instead
                    ' of padding.
                    If sampleIndex <= UBound(Samples) - 1 Then
                        If App.Globals.ReversePolarity = 1 Then
                            If column Then
                                Samples(sampleIndex) = Samples(sampleIndex) * -1
                            End If
                        End If


                        value = (Samples(sampleIndex) + Scale) / Scale * 127

                        If value > 255 Then
                            value = 255
                        End If
                        If value < 0 Then
                            value = 0
                        End If

                        ImageBytes(byteIndex) = value
                        byteIndex = byteIndex + 1
                    End If

                Next column
            Next row
            On Error Resume Next
            ' Marker flags are checked only for rows 0 to RowTotal - 3, so the last two rows
            ' always keep 0.
            For row = 0 To RowTotal - 3


                markIndex = row * (App.Globals.SampleCount + 4)
                If Samples(markIndex) = App.Globals.AmplitudeMax Then UpperMarks(row) = 1
                If Samples(markIndex) = App.Globals.AmplitudeMax * -1 Then LowerMarks(row) = 1
            Next row

            ' This routine finishes with BuildStrip rather than BeginDraw.
            BuildStrip()

        End If

        If Not UseAlternateSource Then
            ' Uses TraceCount where CreatBscan_Array uses LineCount. Otherwise the layout,
            ' scaling, polarity handling and display settings match that routine's non-alternate
            ' branch.
            arraySize = App.AppSettings.TraceCount * App.AppSettings.SamplesPerTrace - 1

            ReDim Samples(arraySize)

            FileOffset = StartLine * (App.AppSettings.SamplesPerTrace * 4) + 1

            If FileOffset < 0 Then FileOffset = 1

            fileNumber = FreeFile()
            FileOpen(fileNumber, DataFilePath, OpenMode.Binary)
            Dim pixelIndex As Integer
            Dim sampleColumn As Integer
            Dim traceSampleIndex As Long
            FileGet(fileNumber, Samples, FileOffset)
            FileClose(fileNumber)
            arraySize = App.AppSettings.TraceCount * App.AppSettings.SamplesPerTrace - 1

            ReDim ImageBytes(arraySize)

            pixelIndex = 0

            ReDim UpperMarks(App.AppSettings.TraceCount)
            ReDim LowerMarks(App.AppSettings.TraceCount)

            For row = 0 To App.AppSettings.TraceCount - 1

                For sampleColumn = 0 To App.AppSettings.SamplesPerTrace - 1


                    traceSampleIndex = row * App.AppSettings.SamplesPerTrace + sampleColumn

                    If App.Globals.ReversePolarity = 1 Then
                        ' The first sample of each trace is left unflipped here as well, because
                        ' sampleColumn 0 converts to False.
                        If sampleColumn Then
                            Samples(traceSampleIndex) = Samples(traceSampleIndex) * -1
                        End If
                    End If
                    value = (Samples(traceSampleIndex) + Scale) / Scale * 127

                    If value > 255 Then
                        value = 255
                    End If
                    If value < 0 Then
                        value = 0
                    End If
                    ImageBytes(pixelIndex) = value
                    pixelIndex = pixelIndex + 1


                Next sampleColumn
            Next row
            ' Display sizes are set from SamplesPerTrace and TraceCount so that BuildStrip lays
            ' out TraceCount rows of SamplesPerTrace bytes.
            DisplayWidth = App.AppSettings.SamplesPerTrace


            DisplayHeight = App.AppSettings.SamplesPerTrace

            DisplayRows = App.AppSettings.TraceCount
            ScanCount = App.AppSettings.TraceCount

            BuildStrip()

        End If


    End Sub


End Class
End Namespace
