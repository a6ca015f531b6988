' Declares a Windows form that holds GPS projection, grid and datum parameter objects together
' with many text, numeric, array and file-stream fields, most of which start at their default
' values. The constructor builds the form's controls through InitializeComponent, and Dispose
' releases the component container before handing off to the base form.
Namespace PelmeLin

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class GPSPos
    Inherits Form
    ''' <summary>
    ''' Only Dispose releases this container, and only when disposing is True and the field is not
    ''' Nothing.
    ''' </summary>
    Dim _components As System.ComponentModel.IContainer

    Private _projection As GpsToolkit.GpsProjection

    Private _gridParameters As GpsToolkit.GpsGridParameters
    Private _secondGridParameters As GpsToolkit.GpsGridParameters
    Private _datumParameters As GpsToolkit.GpsDatumParameters
    ''' <summary>
    ''' Starts False, so a newly built form reads as not yet initialized.
    ''' </summary>
    Private _isInitialized As Boolean = False

    Dim _datumText As String
    Dim _gridText As String
    Dim _outputText As String
    Dim _markerCount As Integer
    Dim _labelText As String
    Dim _decimalPlaces As Short
    Dim _gridFileText As String
    Dim _displayMode As Short
    Dim _archiveName As String
    Dim _gridNameValue As String
    Dim _eastingText As String
    Private _mainForm As MainForm
    Private _outputPath As String

    ''' <summary>
    ''' Starts False, so no apply is pending on a new form.
    ''' </summary>
    Dim _applyPending As Boolean = False
    Dim _gridXValues() As Double
    Private _gridYValues() As Double
    Dim _dataStream As IO.FileStream
    Dim _byteIndex As Long
    Dim _buffer() As Byte

    Private _latitude As Double
    Private _longitude As Double
    Private _northing As Double
    Dim _easting As Double
    Dim _arctanInput As Double
    Private _arctanResultDegrees As Double
    Private _scaleFactor As Single
    Private _offsetX As Single
    ''' <summary>
    ''' This field and the four after it start at zero.
    ''' </summary>
    Private _wholeDegrees As Integer = 0
    Private _minutes As Single = 0
    Private _fractionalDegrees As Single = 0
    Private _roundedSeconds As Single = 0
    Private _exactSeconds As Single = 0
    Private _gridOffsets() As Long

    Private _semiMajorAxis As Double
    Private _endLatitude As Double

    Private _falseEasting As Double
    Private _endLongitude As Double


    Private _zoneNumber As Short


    Private _hemisphereCode As Short

    ''' <summary>
    ''' InitializeComponent runs first, so the form's controls exist when the constructor returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then _components.Dispose()
        ' The base form's Dispose runs every time, with the same disposing flag, whether or not
        ' the container was released.
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
