' Sizes the horizontal scroll range from frame data, shows or hides the scroll bar, then refreshes
' the rulers.
Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Дорадка размера тела скрол бара в случае когда видимая часть изображения больше 10 экранных секунд
    Public Sub CalluppdateRuller()
        Const pserStep As Byte = 4

        ' Four extra samples are added before scaling, so 96 samples give (96+4)*4 = 400.
        _frameByteStride = (_sampleCount + pserStep) * 4

        ' Counts the stride-sized steps left after the visible window, e.g. (10000-400*5)/400 =
        ' 20.
        Me.HorizontalScroll.Maximum = (_frameTimestamp - (_sampleCount + pserStep) * 4 * _windowSize) / (_frameByteStride)

        _scrollMaximum = Me.HorizontalScroll.Maximum
        If Me.HorizontalScroll.Maximum > 1 Then
            Me.HorizontalScroll.Visible = True
        Else
            Me.HorizontalScroll.Visible = False

        End If
        ' A wide window replaces the computed range with a fixed 1 to 10.
        If _windowSize > _sampleCount3 Then
            HorizontalScroll.Minimum = 1
            HorizontalScroll.Maximum = 10
            _scrollMaximum = Me.HorizontalScroll.Maximum
        End If
        Call UpdateRulers()
    End Sub

End Class
End Namespace
