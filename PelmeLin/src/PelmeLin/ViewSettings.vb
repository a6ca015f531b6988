' Declares the fields of a Windows Forms dialog: a set of controls held in Friend WithEvents
' fields, then a Declarations region of private values. The private values are grouped by kind:
' colors as separate red, green and blue integers, sizes and counts as Short, Integer or Long,
' file names and label text as strings, and byte and single arrays as buffers. The class is
' Partial and marked DesignerGenerated, so other declarations of the same class can add members
' that share these fields. The System.Drawing.Imaging import is what lets the ColorPalette field's
' type resolve.
Imports System.Drawing.Imaging

Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ViewSettings
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets a handler in this class bind to them through a
    ''' Handles clause. Assigning a new control to one of these fields moves those handlers from the
    ''' old control to the new one. Friend makes each control reachable from anywhere in the
    ''' assembly.
    ''' </summary>
    Friend WithEvents btnView2 As System.Windows.Forms.RadioButton
    Friend WithEvents btnView1 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton12 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton13 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton14 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox

#Region "Declarations"
    ''' <summary>
    ''' Dim at class level makes these fields Private. Until they are assigned, Booleans are False,
    ''' numeric fields are zero, and strings, arrays and object references are Nothing, so code that
    ''' reads a buffer, bitmap or file name before it is set has to allow for Nothing.
    ''' </summary>
    Dim _hasLoadedData As Boolean
    ''' <summary>
    ''' Each color is stored as separate Integer channels rather than as a Color value, so building
    ''' a Color from them goes through the individual red, green and blue fields.
    ''' </summary>
    Dim _firstRed As Integer
    Dim _firstGreen As Integer
    Dim _firstBlue As Integer
    Dim _secondRed As Integer
    Dim _endSample As Integer
    Dim _pageIndex As Integer
    ''' <summary>
    ''' Short fields hold only -32768 to 32767. Under Visual Basic's default overflow checking,
    ''' storing a larger value, such as an Integer of 40000, raises an OverflowException.
    ''' </summary>
    Dim _cursorStyle As Short
    Dim _widthPixels As Integer
    Dim _heightPixels As Integer
    Dim _offsetX As Integer
    Dim _fourthRed As Integer
    Dim _fourthGreen As Integer
    Dim _fourthBlue As Integer
    Dim _fifthRed As Integer
    Dim _fifthGreen As Integer
    Dim _fifthBlue As Integer
    Dim _lineWidth As Short
    Dim _maxGain As Short
    Dim _gainStep As Short
    Dim _lowerCutoff As Short
    Dim _startLine As Short
    Dim _endLine As Short
    Dim _endDepth As Short
    ''' <summary>
    ''' Long allows offsets above 2,147,483,647, the largest value an Integer can hold.
    ''' </summary>
    Dim _fileOffset As Long
    Dim _invertColors As Boolean
    Dim _lineStep As Short
    Dim _lineBase As Short
    ''' <summary>
    ''' Bitmap implements IDisposable. If this reference or _overlayBitmap is replaced without
    ''' disposing the old image, its GDI+ resources are held until the finalizer runs.
    ''' </summary>
    Dim _radarImage As Bitmap
    ''' <summary>
    ''' ColorPalette is the palette type used by indexed-format images and has no public
    ''' constructor. An instance is therefore obtained from an image's Palette property, and changes
    ''' only take effect once it is assigned back to that property.
    ''' </summary>
    Dim _palette As ColorPalette
    ''' <summary>
    ''' The array fields are declared without bounds, so they stay Nothing until an array is created
    ''' or assigned to them.
    ''' </summary>
    Dim _headerBytes() As Byte
    Dim _depthValues() As Single
    Dim _overlayBitmap As Bitmap
    Dim _canvasWidth As Integer
    Dim _rotatedHeight As Integer
    Dim _canvasHeight As Integer
    ''' <summary>
    ''' Like _fileOffset, this size is a Long, while the canvas width and height beside it are
    ''' Integers. Mixing them in arithmetic widens the result to Long.
    ''' </summary>
    Dim _imageSide As Long
    Dim _sourceBytes() As Byte
    Dim _cropTop As Short
    Dim _fileName As String
    Dim _rowCount As Integer
    Dim _columnCount As Integer
    Dim _minValue As Single
    Dim _maxValue As Single
    Dim _distanceStep As Integer
    Dim _distanceCount As Integer
    Dim _rangeStart As Single
    Dim _rangeEnd As Single
    Dim _colorIndex As Short
    Dim _isCalibrated As Boolean
    Dim _scaleFactor As Single
    Dim _pixelScale As Short
    Dim _markerWidth As Short
    Dim _ascanEnabled As Short
    Dim _gridSpacing As Short
    Dim _smaValue As Short
    Dim _labelSpacing As Short
    Dim _gstValue As Short
    Dim _chopValue As Short
    Dim _bscanValue As Short
    Dim _gskipValue As Short
    ''' <summary>
    ''' The export fields mix a Long position with Short sizes, so each size is limited to the Short
    ''' range of -32768 to 32767.
    ''' </summary>
    Dim _exportPosition As Long
    Dim _exportWidth As Short
    Dim _exportHeight As Short
    Dim _exportDpi As Short
    Dim _previewWidth As Short
    Dim _endIndex As Short
    Dim _previewScale As Short
    Dim _windowWidth As Short
    Dim _sliceStart As Short
    Dim _sliceEnd As Short
    Dim _scanFolder As String
    Dim _macroFile As String
    Dim _layerFile As String
    Dim _imageFile As String
    Dim _pdfFile As String
    Dim _lastSavedPath As String
    Dim _colorSchemeName As String
    Dim _colorName As String
    Dim _languageName As String
    Dim _fontName As String
    Dim _exportFormat As String
    Dim _exportFileName As String
    Dim _traceLabel As String
    Dim _depthLabel As String
    Dim _unitLabel As String
    Dim _dateText As String
    Dim _notesText As String
    Dim _titleText As String
    ''' <summary>
    ''' A Byte holds only 0 to 255, so storing a flag combination above 255 raises an
    ''' OverflowException under default checking.
    ''' </summary>
    Dim _headerFlags As Byte
#End Region
End Class
End Namespace
