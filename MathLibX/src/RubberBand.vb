' RubberBand: the selection frame that MainForm shows while the user drags over its pictures.
' MainForm's selections all run from the origin of its coordinates to one point (the band takes
' the full picture height or width in some modes), so Stretch moves the frame's far corner to
' (x, y), in the form's client coordinates. The frame is drawn reversibly on the screen over the
' form, so drawing it again erases it; Finish erases it.
Public Class RubberBand
    Public Enum RubberBandStyle
        DashedLine = FrameStyle.Dashed
    End Enum

    Private _form As Form
    Private _style As RubberBandStyle
    Private _backColor As Color
    Private _shown As Boolean
    Private _rectangle As System.Drawing.Rectangle

    Public Sub New(ByVal form As Form, ByVal style As RubberBandStyle, ByVal backColor As Color)
        _form = form
        _style = style
        _backColor = backColor
    End Sub

    ' The last frame; it stays after Finish.
    Public ReadOnly Property Rectangle() As System.Drawing.Rectangle
        Get
            Return _rectangle
        End Get
    End Property

    Public Sub Stretch(ByVal x As Integer, ByVal y As Integer)
        If _shown Then DrawFrame()
        _rectangle = New System.Drawing.Rectangle(0, 0, x, y)
        DrawFrame()
        _shown = True
    End Sub

    Public Sub Finish()
        If _shown Then DrawFrame()
        _shown = False
    End Sub

    Private Sub DrawFrame()
        ControlPaint.DrawReversibleFrame(_form.RectangleToScreen(_rectangle), _backColor, CType(_style, FrameStyle))
    End Sub
End Class
