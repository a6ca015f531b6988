Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Security.Permissions
Imports System.Drawing.Imaging
Imports System.Drawing.Text

Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

    'Dichiarazione Variabile 
    Private _components As System.ComponentModel.IContainer
    Private _pointList As New List(Of Point)
    ''' <summary>
    ''' Permetto la stampa del Documento
    ''' </summary>
    Private Property docToPrint As New PrintDocument()

    Private _isDirty As Boolean = False
    ''' <summary>
    ''' Carattere Scelta 
    ''' </summary>
    Private _fontStyle As FontStyle = Nothing
    Private _isDrawing As Boolean = False

    ''' <summary>
    ''' Pixel Format
    ''' </summary>
    Private _pixelFormat As PixelFormat = PixelFormat.Format8bppIndexed
    Private RedChannel As Byte() = New Byte(256) {}
    Private GreenChannel As Byte() = New Byte(256) {}
    Private BlueChannel As Byte() = New Byte(256) {}
    Private BitmapPixelFormat As PixelFormat = PixelFormat.Format8bppIndexed

    Private _pointCache As New List(Of Point)
    Private _offsetX As Single = 0
    Private _indexCounter As Integer = 0

    Private _marginLeft As Single = 0

    Private _marginTop2 As Single = 0

    Private _marginRight As Single = 0
    Private _marginBottom As Single = 0

    Private _labelArray As Label() = New Label(99) {}
    Private _contentWidth As Single = 0.01388F
    Private _contentHeight As Single = 0.02777F
    Private _contentOffsetX As Single = 0.055555556F
    Private _contentOffsetY As Single = 0.04166F
    Private _pageWidth As Single = 0.06944F
    Private _pageHeight As Single = 0.1111F
    Private _pageScale As Single = 0.1388F
    Private _pageTop As Single = 0.0555555F
    Private _pageLeft As Single = 0.2777777F
    Private _pageBottom As Single = 0.3472222F
    Private _pageRight As Single = 0.3333333F
    Private _previewZoom As Single = 0.41666666F
    Private _previewPanX As Single = 0.4861111F
    Private _previewPanY As Single = 0.5555556F
    Private _printAreaWidth As Single = 0.625F
    Private _printAreaHeight As Single = 0.6944444F
    Private _printAreaTop As Single = 0.8472222F
    Private _printAreaLeft As Single = 1.1111112F
    Private _rulerStep As Single = 2.2208F

    Private _isBanner As Boolean = False
    Private _dpiX As Short = 842
    Private _dpiY As Short = 595
    Private _horizontalScalePercent As Single = 100 / _dpiX
    Private _ratioB As Single = 100 / _dpiY

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then _components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
