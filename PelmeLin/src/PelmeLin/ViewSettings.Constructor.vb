' Holds the fields of a settings form: 256-entry byte buffers, image size and pixel formats,
' histograms, amplitude samples and picked points. The constructor builds the designer layout, and
' Dispose frees the component container before base disposal.
Imports System.IO.Ports
Imports System.Drawing.Imaging


Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Drawing.Color
Imports System.Collections.Generic
Imports System.IO.Ports.SerialPort

Namespace PelmeLin
Partial Public Class ViewSettings
    Inherits System.Windows.Forms.Form

    'Необходим для конструктора форм Windows Forms

#Region "Переменные"

    ''' <summary>
    ''' VB array bounds are upper indices, so (255) gives 256 elements, indexed 0 to 255.
    ''' </summary>
    Private _rawTraceData(255) As Byte
    Private _greenChannel(255) As Byte
    Private _blueChannel(255) As Byte

    Private _imageWidth As Long = 256
    Private _imageHeight As Long = 50

    'изменение формата изображения
    Dim _sourcePixelFormat As PixelFormat = PixelFormat.Format8bppIndexed
    Dim _channelCount As Short = 2
    Dim _targetPixelFormat As PixelFormat = PixelFormat.Format8bppIndexed

    Private _bufferLength As Integer = 512
    ''' <summary>
    ''' Bound 256 gives 257 entries, one more than the channel buffers.
    ''' </summary>
    Private _redHistogram(256) As Byte
    Private _greenHistogram(256) As Byte
    Private _blueHistogram(256) As Byte

    Private _cropLeft As Short = 25

    ''' <summary>
    ''' 512 entries, matching the default _bufferLength.
    ''' </summary>
    Private _amplitudeValues(511) As Single
    Dim _pickedPoints As New List(Of Point)
    Private _offset As Single = 0
    Dim _isNormalized As Boolean = False

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on explicit disposal, never from finalization.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
