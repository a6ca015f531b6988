' Handles mouse work on the zoomed B-scan picture, the wiggle scrollbar and the palette ruler's
' painting for MainForm. A left-button press and drag turn pixel positions into a start and end
' sample column and a row range in SignalBuffers. Mouse-up clears the drag flags and sets Flag43.
' While Flag43 stays set, moving the mouse without the left button maps the cursor into the
' selected column span, fills a depth readout and repaints the A-scan. A right click clears Flag43
' and calls BackOriginal instead. The wiggle start and end routines move HS_Wigg to one end and
' redraw.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinExplorerBar
Imports PelmeLin.MathFunction.FocalCurve
Imports Infragistics.Shared
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Play control"
    ''' <summary>
    ''' Sizes Factors03 from the sample count, records the window's last column in Long17, rebuilds
    ''' the B-scan array and repaints. It calls EndFile when the scrollbar already sits at its
    ''' maximum.
    ''' </summary>
    Private Sub PrepareBscanBuffer()

        EncoderState.Flag22 = False

        _tempFilePath = lblTempF.Text

        Dim maxpoint As Long
        ' Example: _sampleCount 512 and Long15 100 give 51200. ReDim then gives Factors03 an upper
        ' bound of 51200, which is 51201 elements.
        maxpoint = _sampleCount * EncoderState.Long15

        ' Example: a window of 400 columns scrolled to 150 gives 550.
        EncoderState.Long17 = _windowSize + (HorizontalScroll.Value)
        ReDim EncoderState.Factors03(maxpoint)
        CreatBscan_Array()
        picWattefall.Refresh()

        lblPlayBack.Text = 0
        If (HorizontalScroll.Value = HorizontalScroll.Maximum) Then EndFile()

    End Sub


#End Region

#Region "Picture Box"

#Region "Press to select area on the waterface picture"
    Private Sub picPalette_Click(sender As Object, e As EventArgs) Handles picPalette.Click
    End Sub

    Private Sub picBscan_Zoom_HandleDestroyed(sender As Object, e As EventArgs) Handles picBscan_Zoom.HandleDestroyed
    End Sub

    Private Sub HandleBscanMouseDown(sender As Object, e As MouseEventArgs) Handles picBscan_Zoom.MouseDown
        EncoderState.ActiveScanForm = Me
        EncoderState.WaterfallMouseY = e.Y
        EncoderState.Factor20 = e.X
        _savedLeft = Me.picBscan_Zoom.Left
        _savedTop = Me.picBscan_Zoom.Top
        _lastWattefallHeight = Me.picBscan_Zoom.Height
        PixelScale = Me.picBscan_Zoom.Width
        ' These store the picture box's right edge and bottom edge in the coordinates of its
        ' parent.
        _sweepStart = _savedLeft + PixelScale
        _sweepEnd = _savedTop + _lastWattefallHeight
        Dim tmpScanStart As Long

        ' A negative scroll value is treated as column 0.
        If HorizontalScroll.Value < 0 Then tmpScanStart = 0 Else tmpScanStart = HorizontalScroll.Value


        ' Clearing Flag43 stops the hover readout in the mouse-move handler until the next
        ' mouse-up sets it again.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            EncoderState.Flag43 = False
            ' Back to previous data
            BackOriginal()
        End If

        If e.Button = Windows.Forms.MouseButtons.Left Then ' zoom and show selected area
            EncoderState.Flag43 = False ' set to ZERO when select the area

            SignalBuffers.LowCutIndex = 1
            SignalBuffers.HighCutIndex = 1
            ' Maps X to a data column. Example: X 100 on an 800-pixel-wide box with a 400-column
            ' window scrolled to 150 gives 100*400/800 + 150 = 200.
            SignalBuffers.StartSample = (e.X * _windowSize) / PixelScale + tmpScanStart
            ' StartSample and LowCutIndex are computed again further down, with _fontSizeIndex as
            ' the vertical divisor, and those later values are the ones left in place.
            SignalBuffers.LowCutIndex = (e.Y * (MaxIndex - MinIndex)) / Me.picBscan_Zoom.Height ' get  Nth sample point on screen

            ' Row 0 becomes 1, and a start column below 1 becomes 2.
            If SignalBuffers.LowCutIndex = 0 Then SignalBuffers.LowCutIndex = 1

            If SignalBuffers.StartSample < 1 Then SignalBuffers.StartSample = 2
            If RvLabel.Text <> "Missing EMF File" Then
                ' Example: Y 50, RvLabel 100, _fontSizeIndex 500 and start time 5 give 50*100/500
                ' + 5, stored as "15.00".
                _lowerRangeBound = Format((e.Y * Val(RvLabel.Text)) / _fontSizeIndex + Val(lblStartTime.Text), "0.00")

            End If

            If lblScan_Show.Text <> "Missing EMF File" Then
                SignalBuffers.StartSample = (e.X * Val(lblScan_Show.Text)) / PixelScale + Val(lblScanStart.Text)
            End If

            EncoderState.Flag30 = True  'True - display the click button

            SignalBuffers.StartSample = (e.X * _windowSize) / PixelScale + tmpScanStart
            SignalBuffers.LowCutIndex = (e.Y * (MaxIndex - MinIndex)) / _fontSizeIndex
            If SignalBuffers.LowCutIndex = 0 Then SignalBuffers.LowCutIndex = 1

            If SignalBuffers.StartSample < 1 Then SignalBuffers.StartSample = 2

        End If

    End Sub

    Private Sub picBscan_Zoom_MouseEnter(sender As Object, e As EventArgs) Handles picBscan_Zoom.MouseEnter

    End Sub

    Private Sub HandleBscanMouseMove(sender As Object, e As MouseEventArgs) Handles picBscan_Zoom.MouseMove
        ' Any statement that raises an error is skipped and execution carries on with the next
        ' one, so a bad conversion here leaves the old value in place.
        On Error Resume Next
        Dim tmpScanStart As Long

        If HorizontalScroll.Value < 0 Then tmpScanStart = 0 Else tmpScanStart = HorizontalScroll.Value

        EncoderState.WaterfallMouseY = e.Y
        EncoderState.Factor20 = e.X
        _ampMin = e.X
        _ampMax = e.Y

        ' A left-button drag sets the far corner of the selection, using the same column mapping
        ' as mouse-down.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            SignalBuffers.EndSample = (e.X * _windowSize) / PixelScale + tmpScanStart
            SignalBuffers.HighCutIndex = (e.Y * (MaxIndex - MinIndex)) / Me.picBscan_Zoom.Height ' get  Nth sample point on screen
            ' RightChannel takes the row before the clamp below, so it can exceed _sampleCount.
            SignalBuffers.RightChannel = SignalBuffers.HighCutIndex

            ' A row index past _sampleCount is replaced with SampleCount.
            If SignalBuffers.HighCutIndex > _sampleCount Then
                SignalBuffers.HighCutIndex = EncoderState.SampleCount
            End If
            ' The end column is capped at _sampleCount3.
            If SignalBuffers.EndSample > _sampleCount3 Then SignalBuffers.EndSample = _sampleCount3
            _sweepStart = _savedLeft + PixelScale
            _sweepEnd = _savedTop + _lastWattefallHeight

            If RvLabel.Text <> "Missing EMF File" Then
                _ruleStep = Format((e.Y * Val(RvLabel.Text)) / _fontSizeIndex + Val(lblStartTime.Text), "0.00")
            End If


            EncoderState.Flag31 = True

        Else

            ' Hover mode runs only after a completed selection, because mouse-up sets Flag43 and
            ' mouse-down clears it.
            If EncoderState.Flag43 = True Then


                Dim preSelect As Long
                Dim sDepth2 As Single

                ' This is the selected span in columns. It is negative when the drag went
                ' leftwards.
                preSelect = SignalBuffers.EndSample - SignalBuffers.StartSample
                EncoderState.Flag30 = True
                tmpScanStart = Val(lblScanStart.Text)

                If RvLabel.Text <> "Missing EMF File" And Not (lblStartTime.Text = "Missing EMF File") Then
                    EncoderState.Factor16 = Format(((e.Y * Val(RvLabel.Text)) / _fontSizeIndex + Val(lblStartTime.Text)), "00.0") ' second value is start time value
                    Dim tm As String = ""

                    ' Example: _aspectRatio 9 gives 0.3 / (2*3) = 0.05, and a Factor16 of 20 then
                    ' gives de = 1.0.
                    _depthCoefficient = 0.3 / (2 * Math.Pow(_aspectRatio, 0.5))
                    Dim de = EncoderState.Factor16 * _depthCoefficient
                    lblDepthCoff.Text = _depthCoefficient
                    ' Mode 0 shows de in metres, modes 1 to 3 multiply it by 100, 3.2808399 and
                    ' 39.3700787. Any other mode leaves sDepth2 at 0 with an empty unit.
                    If _unitMode = 0 Then
                        sDepth2 = (de) : tm = StatusMessages.UnitMeters
                    End If
                    If _unitMode = 1 Then
                        sDepth2 = (de * 100) : tm = StatusMessages.UnitCm
                    End If

                    If _unitMode = 2 Then
                        sDepth2 = (de * 3.2808399) : tm = StatusMessages.UnitFt
                    End If

                    If _unitMode = 3 Then
                        sDepth2 = (de * 39.3700787) : tm = StatusMessages.UnitIn
                    End If
                    EncoderState.Text58 = Format(sDepth2, "00.00") + " " + tm

                End If


                ' Maps X across the selected span. Example: X 400, a span of 200, width 800 and
                ' StartSample 200 give 400*200/800 + 200 = 300. Refreshing picAscan then redraws
                ' with this column.
                SignalBuffers.ElapsedSamples = (e.X * preSelect) / PixelScale + SignalBuffers.StartSample ' get  Nth sample point on screen

                _ascanDirty = SignalBuffers.ElapsedSamples
                EncoderState.Factor33 = SignalBuffers.ElapsedSamples
                picAscan.Refresh()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Ends a drag. Clearing Flag30 and Flag31 and moving the stored cursor position to -10,
    ''' outside the picture, takes the cursor marks off the repaint.
    ''' </summary>
    Private Sub HandleBscanMouseUp(sender As Object, e As MouseEventArgs) Handles picBscan_Zoom.MouseUp
        EncoderState.Flag30 = False

        EncoderState.Flag31 = False ' True - display the click button

        EncoderState.Factor20 = -10
        EncoderState.WaterfallMouseY = -10
        picBscan_Zoom.Refresh()

        ' Setting Flag43 switches mouse moves without a button to the hover readout.
        EncoderState.Flag43 = True

    End Sub

    Private Sub OnIdle()
    End Sub
#End Region

#Region "Palette Ruller"

    ''' <summary>
    ''' Copies HS_Wigg's enabled state to eight playback controls on MDIParent1, but only while
    ''' _isDrawing is set.
    ''' </summary>
    Private Sub UpdateToolbarState(sender As Object, e As EventArgs) Handles HS_Wigg.EnabledChanged
        If _isDrawing Then
            If HS_Wigg.Enabled Then
                My.Forms.MDIParent1.tbBackG.Enabled = True
                My.Forms.MDIParent1.btnFastBackG.Enabled = True
                My.Forms.MDIParent1.btnFastEndG.Enabled = True
                My.Forms.MDIParent1.tbFramG.Enabled = True
                My.Forms.MDIParent1.btnFirstG.Enabled = True
                My.Forms.MDIParent1.btnLastG.Enabled = True
                My.Forms.MDIParent1.tbStopG.Enabled = True
                My.Forms.MDIParent1.ToolStrip1.Enabled = True
            Else
                My.Forms.MDIParent1.tbBackG.Enabled = False
                My.Forms.MDIParent1.btnFastBackG.Enabled = False
                My.Forms.MDIParent1.btnFastEndG.Enabled = False
                My.Forms.MDIParent1.tbFramG.Enabled = False
                My.Forms.MDIParent1.btnFirstG.Enabled = False
                My.Forms.MDIParent1.btnLastG.Enabled = False
                My.Forms.MDIParent1.tbStopG.Enabled = False
                My.Forms.MDIParent1.ToolStrip1.Enabled = False
            End If
        End If
    End Sub

    Private Sub HS_Wigg_LostFocus(sender As Object, e As EventArgs) Handles HS_Wigg.LostFocus

    End Sub

#Region "End File"
    ' Trigger when the playback reached the end of file

    Public Sub WigglEnd()
        _tempFilePath = lblTempF.Text

        ' Assigning Value raises ValueChanged when the value actually changes. HandleWiggleTimer
        ' may then call UppdateWiggle as well, unless Flag18 is set.
        HS_Wigg.Value = HS_Wigg.Maximum
        UppdateWiggle()
        EncoderState.PlaybackStopRequested = True
    End Sub


#End Region

    Public Sub WigglStart()
        _tempFilePath = lblTempF.Text

        ' Same as WigglEnd, but at the start of the range.
        HS_Wigg.Value = 0
        UppdateWiggle()
        EncoderState.PlaybackStopRequested = True
    End Sub

    Private Sub HandleWiggleTimer(sender As Object, e As EventArgs) _
    Handles HS_Wigg.ValueChanged
        ' While Flag18 is set, scrollbar changes do not redraw the wiggle view.
        If (EncoderState.Flag18) Then Exit Sub

        UppdateWiggle()

    End Sub

    Private Sub HandleResize(sender As Object, e As EventArgs)


    End Sub
    Private Sub Pal_Ruller_Click(sender As Object, e As EventArgs) Handles Pal_Ruller.Click

    End Sub

    Private Sub Ruler_Right_Click(sender As Object, e As EventArgs) Handles Ruler_Right.Click

    End Sub

    Private Sub PaintRuler2(sender As Object, e As PaintEventArgs) Handles Pal_Ruller.Paint
        ' Any failing drawing statement is skipped, so a paint never throws.
        On Error Resume Next

        ' The ruler is 40 pixels wider than the palette and starts 20 pixels to its left. The
        ' ticks at 20 and at width-21 therefore line up with the palette's edges.
        Pal_Ruller.Width = (PalettePicture.Width + 40)
        Pal_Ruller.Left = (PalettePicture.Left - 20)

        _palWidth = PalettePicture.Width

        With e.Graphics
            Dim cleft As Single
            Dim cTop As Single = Pal_Ruller.Top
            Dim startPoint As Single = 0
            Dim stringlenght As Single = 0
            Dim StringMiddlePoint As Single
            _rulerColor = Color.Black
            _rulerFontStyle = FontStyle.Regular
            ' The font and format are rebuilt on every paint, so the previous ones are disposed
            ' first.
            If _labelFont IsNot Nothing Then _labelFont.Dispose()
            If _rulerStringFormat IsNot Nothing Then _rulerStringFormat.Dispose()
            _labelFont = New Font("Courier New", 8, _rulerFontStyle)
            _rulerStringFormat = New StringFormat
            Dim NumString() As String = Split("0, 25, 50, 75, 100", ",")
            _rulerStringFormat.Alignment = StringAlignment.Center
            _rulerStringFormat.LineAlignment = StringAlignment.Center
            Dim rulerPen As New Pen(Color.Black)
            Dim rulerBrush As New SolidBrush(_rulerColor)
            '#######################################################---start mark------######################################
            cleft = 20

            e.Graphics.DrawLine(rulerPen, cleft, 0, cleft, 5)
            Dim ss As String = ("Max Ve = " & CStr(_amplitudeScale))
            Label2.Text = ss
            ' The width of Label2 after its text is set becomes the label box's width. The text is
            ' then centred under the tick.
            stringlenght = Label2.Width
            StringMiddlePoint = cleft - (stringlenght / 2)

            _labelBounds3 = New Rectangle(StringMiddlePoint, 5, stringlenght, 20)
            e.Graphics.DrawString(ss, _labelFont, rulerBrush, _labelBounds3, _rulerStringFormat)
            '#########################################################-mid mark--###############################################
            cleft = (Pal_Ruller.Width / 2)
            e.Graphics.DrawLine(rulerPen, cleft, 0, cleft, 5)
            ' The middle tick is always labelled "0", and the right tick shows _amplitudeScale.
            ss = 0
            Label2.Text = ss
            stringlenght = Label2.Width
            StringMiddlePoint = cleft - (stringlenght / 2)

            _labelBounds3 = New Rectangle(StringMiddlePoint, 5, stringlenght, 20)
            e.Graphics.DrawString(ss, _labelFont, rulerBrush, _labelBounds3, _rulerStringFormat)
            '#######################################################--last - end-#######################################
            cleft = Pal_Ruller.Width - 21
            e.Graphics.DrawLine(rulerPen, cleft, 0, cleft, 5)
            ss = _amplitudeScale
            Label2.Text = ss
            stringlenght = Label2.Width
            StringMiddlePoint = cleft - (stringlenght / 2)

            _labelBounds3 = New Rectangle(StringMiddlePoint, 5, stringlenght, 20)
            e.Graphics.DrawString(ss, _labelFont, rulerBrush, _labelBounds3, _rulerStringFormat)
            rulerPen.Dispose()
            rulerBrush.Dispose()

        End With

    End Sub

#End Region


#End Region

End Class
End Namespace
