' Builds two 8bpp indexed ramp bitmaps from byte buffers: a 256x50 one whose index rises by column
' and a 56x256 one whose index rises by row. It colours them with a 256-entry palette read from
' EncoderState.ActivePaletteFilePath. Each apply method reloads the palette before assigning it,
' so its bitmap must be built first.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace App
Module PaletteAssets
    Public BaseBitmap As Bitmap
    Public GrayPalette As ColorPalette
    Public MaskBitmap As Bitmap
    Public ThumbBitmap As Bitmap
    Public RawData() As Byte
    Public OverlayBitmap As Bitmap
    Public TempFileName As String
    Public DataFilePath As String
    Public IsInitialized As Boolean
    Public StripBitmap As Bitmap
    Public GradientBitmap As Bitmap
    Public PaletteBitmap As Bitmap
    Private bitmapFormat As PixelFormat = PixelFormat.Format8bppIndexed
    Public PaletteFormat As PixelFormat = PixelFormat.Format8bppIndexed
    Public TempPath As String = My.Computer.FileSystem.GetTempFileName()

    Public Sub LoadPalette()
        ' Entries start at 1-based byte position 25 and take 4 bytes each: red, green, blue, then
        ' one skipped byte. So entry i has red at 25+4i.
        Dim startOffset As Short = 25
        Dim offset As Short
        Dim value As Byte
        Dim index As Short = 0
        index = 0
        Dim entry As Integer
        Dim red, green, blue As Short
        Dim reds(255), greens(255), blues(255) As Byte
        Dim fileNumber As Integer = FreeFile()
        ' Errors from here on are raised to the caller, so a missing or short file is reported.
        On Error GoTo 0
        ' With no path set, nothing is read and GrayPalette keeps its previous value.
        If EncoderState.ActivePaletteFilePath <> "" Then
            FileOpen(fileNumber, EncoderState.ActivePaletteFilePath, OpenMode.Binary)
            ' The last blue byte is at 25+1022 = 1047, so a file shorter than 1047 bytes cannot
            ' hold 256 entries and is rejected before any read.
            If LOF(fileNumber) < startOffset + 1022 Then
                FileClose(fileNumber)
                Throw New System.IO.InvalidDataException("Palette file is shorter than 256 entries.")
            End If
            Dim bmp As Bitmap
            Dim palette As ColorPalette
            For offset = startOffset To startOffset + 1020 Step 4
                FileGet(fileNumber, value, offset)
                reds(index) = value
                index += 1
            Next
            index = 0
            For offset = startOffset + 1 To startOffset + 1021 Step 4
                FileGet(fileNumber, value, offset)
                greens(index) = value
                index += 1
            Next
            index = 0
            For offset = startOffset + 2 To startOffset + 1022 Step 4
                FileGet(fileNumber, value, offset)
                blues(index) = value
                index += 1
            Next
            FileClose(fileNumber)
            ' ColorPalette has no public constructor, so one is taken from a temporary 1x1 bitmap
            ' of the same format and then overwritten.
            bmp = New Bitmap(1, 1, PaletteFormat)
            palette = bmp.Palette
            bmp.Dispose()
            For entry = 0 To 255
                red = reds(entry)
                green = greens(entry)
                blue = blues(entry)
                palette.Entries(entry) = Color.FromArgb(255, red, green, blue)
            Next
            GrayPalette = palette
        End If
    End Sub

    Public Sub BuildGradientBitmap()
        Dim width As Long = 256
        Dim height As Long = 50
        Dim position, level As Long
        Dim pixel As Byte
        Dim size As Long = width * height
        Dim column, row As Integer
        ' The upper bound is size, so the array holds one byte more than the 256x50 image uses.
        Dim pixels(size) As Byte
        position = 0
        Dim buffer As IntPtr
        ' level restarts at 0 on every row, so all rows are identical and each pixel's index
        ' equals its column, 0 to 255.
        For row = height - 1 To 0 Step -1
            level = 0
            For column = 0 To width - 1
                pixel = CByte(level)
                pixels(position) = pixel
                level += 1
                position += 1
            Next
        Next
        buffer = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * pixels.Length)
        Marshal.Copy(pixels, 0, buffer, pixels.Length)
        ' The bitmap reads pixels straight from this unmanaged block, with stride equal to width,
        ' so the block must outlive GradientBitmap.
        GradientBitmap = New Bitmap(CInt(width), CInt(height), CInt(width), bitmapFormat, buffer)
    End Sub

    Public Sub ApplyPaletteToGradient()
        ' The palette file is re-read on every call, and GradientBitmap must already exist.
        LoadPalette()
        GradientBitmap.Palette = GrayPalette
    End Sub

    Public Sub ApplyPaletteToPaletteBitmap()
        LoadPalette()
        PaletteBitmap.Palette = GrayPalette
    End Sub

    Public Sub BuildIndexedBitmap()
        Dim width As Long = 56
        Dim height As Long = 256
        Dim position As Long
        Dim column, row As Integer
        Dim level As Long
        Dim pixel As Byte
        Dim size As Long = width * height
        Dim pixels(size) As Byte
        position = 0
        ' Starting at -1 and incrementing before each row gives row r the index r, so row 255 gets
        ' 255 and CByte never overflows.
        level = -1
        Dim buffer As IntPtr
        For row = 0 To height - 1
            level += 1
            For column = 0 To width - 1
                pixel = CByte(level)
                pixels(position) = pixel
                position += 1
            Next
        Next
        buffer = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * pixels.Length)
        Marshal.Copy(pixels, 0, buffer, pixels.Length)
        PaletteBitmap = New Bitmap(CInt(width), CInt(height), CInt(width), bitmapFormat, buffer)
    End Sub

    Public Sub SafeApplyGradient()
        Try
            ' Any exception, such as a short palette file or a missing gradient bitmap, is
            ' discarded, and the gradient keeps its earlier palette.
            ApplyPaletteToGradient()
        Catch ex As Exception
        End Try
    End Sub
End Module
End Namespace
