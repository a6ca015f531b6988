' Holds the designer-generated half of a palette dialog form. The constructor builds the controls,
' and Dispose releases the component container along with the form. The fields hold six swatch
' picture boxes, a pen preview, color and save dialogs, and buttons, plus private palette state:
' lookup tables, a ColorPalette, a pixel buffer and file paths.
Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class dlgCreatePalette
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when disposing is True, that is, from an explicit Dispose,
        ' and only if the container was created.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' Base form cleanup runs in both the disposing and the finalizer paths, after owned
        ' components.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents PaletteSwatch6 As PictureBox
    Friend WithEvents PaletteSwatch5 As PictureBox
    Friend WithEvents PaletteSwatch4 As PictureBox
    Friend WithEvents PaletteSwatch3 As PictureBox
    Friend WithEvents PaletteSwatch2 As PictureBox
    Friend WithEvents PaletteSwatch1 As PictureBox
    Friend WithEvents ColorDialog1 As ColorDialog
    Friend WithEvents Label4 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents picPen As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents SaveDialog As SaveFileDialog
    Friend WithEvents Button3 As Button

    Private _paletteIndexShort As Short
    Private _pixelFormat As Imaging.PixelFormat = Imaging.PixelFormat.Format8bppIndexed
    ''' <summary>
    ''' VB array bounds are upper bounds, so Short(15) gives 16 slots, 0 through 15.
    ''' </summary>
    Private _paletteSlots() As Short = New Short(15) {}
    Private _redLevel As Integer
    Private _greenLevel As Integer
    Private _blueLevel As Integer
    Private _checkedCount As Short
    Private _sourcePixelFormat As Imaging.PixelFormat = Imaging.PixelFormat.Format8bppIndexed
    Private _paletteBitmap As Bitmap
    ''' <summary>
    ''' A bound of 256 gives 257 entries, 0 through 256, so every byte value 0 to 255 has a slot;
    ''' the green and blue tables match.
    ''' </summary>
    Private _redLookupTable(256) As Byte
    Private _greenLookupTable(256) As Byte
    Private _blueLookupTable(256) As Byte
    Private _colorPalette As Imaging.ColorPalette
    ''' <summary>
    ''' 256 equals the entry count of an 8bpp indexed format, 2^8.
    ''' </summary>
    Private _paletteSize As Long = 256
    Private _sampleStep As Long = 50
    Private _pixelBuffer() As Byte
    Private _paletteFilePath As String
    Private _selectedIndexShort As Short
    Private _anyChecked As Boolean
    Private _isModified As Boolean
    Private _outputFilePath As String
    Private _colorIndex As Short
    Private _bitsPerEntry As Short
End Class
End Namespace
