' Builds indexed images and shows one in a preview box. BuildGradientBitmap fills _radarImage with
' rows that count from 0 to 255. DrawBMP_Paletter reads a 256-entry color table from a binary file
' into _palette and applies it to _radarImage, so BuildGradientBitmap must run first. BeginDraw
' wraps _sourceBytes in a bitmap that uses _palette, rotates it and draws it into the preview.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace PelmeLin
Partial Public Class ViewSettings
    Inherits System.Windows.Forms.Form

    Public Sub BuildGradientBitmap()
        Dim intRows As Long
        Dim intColumns As Long
        Dim bytColor As Byte
        Dim lngInputSize As Long
        Dim lngCounter As Long
        Dim lngColor As Long
        Dim srcPtr As IntPtr
        ' This is an upper bound, so the array holds width times height bytes; for example, a
        ' width of 256 and a height of 10 gives indices 0 to 2559.
        lngInputSize = _imageWidth * _imageHeight - 1
        ReDim _headerBytes(0 To lngInputSize)
        lngCounter = 0
        For intRows = _imageHeight - 1 To 0 Step -1
            lngColor = 0
            ' Each row gets the same 256 bytes, 0 through 255, so CByte never goes out of range.
            For intColumns = 0 To 255
                bytColor = CByte(lngColor)
                _headerBytes(lngCounter) = bytColor
                lngColor += 1
                lngCounter += 1
            Next intColumns
        Next intRows
        ' The Bitmap constructor that takes a scan0 pointer reads pixels from this unmanaged copy.
        srcPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * _headerBytes.Length)
        Marshal.Copy(_headerBytes, 0, srcPtr, _headerBytes.Length)
        _radarImage = New System.Drawing.Bitmap(CInt(_imageWidth), CInt(_imageHeight), CInt(_imageWidth), _sourcePixelFormat, srcPtr)
        Marshal.DestroyStructure(srcPtr, GetType(Byte))
        srcPtr = Nothing
    End Sub

    Public Sub DrawBMP_Paletter()
        Dim startOffset As Short = 25
        Dim i As Short
        Dim tV As Byte
        Dim j As Short = 0
        j = 0
        ' A failed read closes the file and leaves _palette and the image palette unchanged.
        On Error GoTo PaletteReadFailed
        Dim intFile As Integer = FreeFile()
        FileOpen(intFile, App.Globals.Text57, OpenMode.Binary)

        ' Entries are 4 bytes, and the fourth byte is skipped. This loop reads positions 25, 29
        ' and so on up to 1045, 256 in all, which become red.
        For i = startOffset To startOffset + 1020 Step 4
            FileGet(intFile, tV, i)
            _rawTraceData(j) = tV
            j += 1
        Next i
        j = 0
        For i = startOffset + 1 To startOffset + 1021 Step 4
            FileGet(intFile, tV, i)
            _greenChannel(j) = tV
            j += 1
        Next i
        j = 0
        For i = startOffset + 2 To startOffset + 1022 Step 4
            FileGet(intFile, tV, i)
            _blueChannel(j) = tV
            j += 1
        Next i
        FileClose(intFile)
        ' ColorPalette has no public constructor, so a palette is taken from a throwaway bitmap.
        Dim TmpBMP As New Bitmap(1, 1, _sourcePixelFormat)
        Dim TmpPAL As System.Drawing.Imaging.ColorPalette
        Dim r, g, b As Short
        TmpPAL = TmpBMP.Palette
        TmpBMP.Dispose()
        For i = 0 To 255
            r = _rawTraceData(i)
            g = _greenChannel(i)
            b = _blueChannel(i)
            TmpPAL.Entries(i) = Color.FromArgb(255, r, g, b)
        Next i
        _palette = TmpPAL
        ' Edited entries take effect only when the palette is assigned back.
        Me._radarImage.Palette = _palette
        Exit Sub
PaletteReadFailed:
        FileClose(intFile)
    End Sub

    Public Sub BeginDraw()
        ' The overlay is 512 by _imageSide. After Rotate90FlipX it is _imageSide by 512, which
        ' matches the canvas.
        _canvasHeight = 512
        _bufferLength = 512
        _canvasWidth = CInt(_imageSide)
        _rotatedHeight = CInt(_imageSide)
        Dim bmpBMP As New Bitmap(_canvasWidth, _canvasHeight)
        Dim objG As Graphics = Graphics.FromImage(bmpBMP)
        Dim srcPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * _sourceBytes.Length)
        Marshal.Copy(_sourceBytes, 0, srcPtr, _sourceBytes.Length)
        ' _sourceBytes must hold at least 512 times _imageSide bytes.
        _overlayBitmap = New Bitmap(_bufferLength, _rotatedHeight, _bufferLength, _targetPixelFormat, srcPtr)
        _overlayBitmap.Palette = _palette
        _overlayBitmap.RotateFlip(RotateFlipType.Rotate90FlipX)
        Dim bmPP As Image = _overlayBitmap
        objG.DrawImage(bmPP, 0, 0)
        _previewBox.Image = bmpBMP
        _previewBox.Refresh()
        objG.Dispose()
        objG = Nothing
        bmPP.Dispose()
        ' This is released only after the bitmap that reads from it has been disposed.
        Marshal.FreeHGlobal(srcPtr)
    End Sub
End Class
End Namespace
