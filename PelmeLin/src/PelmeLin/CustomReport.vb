' Declares the controls and private working state of a Windows Forms dialog, split across a
' designer-generated partial class. The controls are Friend WithEvents fields, and the state
' fields hold GpsToolkit projection, grid and datum parameters, numeric and string working values,
' and bitmap and byte buffers. This part holds declarations only, so any order of use is set by
' the code that assigns these fields.
Imports GpsToolkit
Imports GpsToolkit.GpsUtils
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging


Namespace PelmeLin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets methods in this class bind to these controls with Handles clauses,
    ''' and lets other code in the assembly reach them.
    ''' </summary>
    Friend WithEvents cmbDec As System.Windows.Forms.ComboBox
    Friend WithEvents lstGridName As System.Windows.Forms.ComboBox
    Friend WithEvents cmbData As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Option2Radio As System.Windows.Forms.RadioButton
    Friend WithEvents FirstOptionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TargetDirectory As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents rbGPoint As System.Windows.Forms.RadioButton
    Friend WithEvents rbGLine As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents rbGDist As System.Windows.Forms.RadioButton
    Friend WithEvents TrackRadio As System.Windows.Forms.RadioButton
    Friend WithEvents rbGcstep As System.Windows.Forms.RadioButton
    Friend WithEvents rbGall As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCreateR1 As System.Windows.Forms.Button
    Friend WithEvents ReportLevelComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents rbDepth As System.Windows.Forms.RadioButton
    Friend WithEvents rbThik As System.Windows.Forms.RadioButton
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

#Region " Declarations "

    ''' <summary>
    ''' These reference fields start as Nothing and must be assigned before any member is read.
    ''' </summary>
    Private _gpsProjection As GpsToolkit.GpsProjection
    Private _gridParameters As GpsToolkit.GpsGridParameters
    Private _secondGridParameters As GpsToolkit.GpsGridParameters


    ''' <summary>
    ''' Indexed 8bpp means each pixel is one byte that indexes a palette of up to 256 colours.
    ''' </summary>
    Private _pixelFormat As PixelFormat = PixelFormat.Format8bppIndexed

    Private _datumParameters As GpsToolkit.GpsDatumParameters

    ''' <summary>
    ''' Until assigned, the Boolean starts False, the numeric fields start at zero and the String
    ''' fields start as Nothing.
    ''' </summary>
    Private _isFlagSet As Boolean
    Private _rawRecord As String
    Private _configLine As String
    Private _dataName As String
    Private _intValue As Integer
    Private _dataIndex As String
    ''' <summary>
    ''' Short fields hold only -32768 through 32767.
    ''' </summary>
    Private _selectedDataIndex As Short
    Private _fileContent As String
    Private _doubleValue1 As Double
    Private _doubleValue2 As Double
    Private _doubleValue3 As Double
    Private _doubleValue4 As Double
    Private _savedDataIndex As Short
    Private _savedGridIndex As Short
    Private Latitude As Double
    Private Longitude As Double
    Private Northing As Double
    Private Easting As Double
    Private _stringValue6 As String
    Private _stringValue7 As String
    Private Tangent As Double
    Private ArcDegrees As Double

    ''' <summary>
    ''' Both bitmaps start as Nothing, and Bitmap implements IDisposable.
    ''' </summary>
    Private _bitmap1 As Bitmap
    Private _bitmap As Bitmap


    ''' <summary>
    ''' A VB array bound gives the highest index, so each of these arrays has 257 elements (0
    ''' through 256), one more than the 256 in _binCount.
    ''' </summary>
    Private _byteBuffer1(256) As Byte
    Private _byteBuffer2(256) As Byte
    Private _blueChannel(256) As Byte
    Private _binCount As Long = 256
    Private _height As Long = 50
    ''' <summary>
    ''' Declared without a size, this array stays Nothing until it is created or assigned.
    ''' </summary>
    Private _byteBuffer4 As Byte()

#End Region


End Class
End Namespace
