' Chooses a depth-ruler step from EncoderState.Factor15 and handles mouse and key input on the
' left ruler and the split container. It also paints the rotated ruler captions and builds a
' gradient bitmap for the palette boxes. RecalculateDepth leaves its result in _defaultStep and
' _bufferStart and shows the division count in AmplitudeSdLabel. Mouse moves on the ruler turn
' pixel height into SignalBuffers.Gain and repaint the A-scan and waterfall. Arrow keys and the
' playback helpers move HorizontalScroll or HS_Wigg, clamped to their limits. GorBMPVertic relies
' on GorBMP and DrawBMP_Paletter running first, in that order.
Imports System.Runtime.InteropServices
Imports PelmeLin
Imports System.IO.Ports
Imports System.Math
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinTree.TreeNodesCollection
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Tries a fixed ladder of step sizes, smallest first, and keeps the first one that splits
    ''' Factor15 into 4 to 8 divisions. Because amSD is a Long, each quotient is rounded to the
    ''' nearest whole number, with halves going to even. For Factor15 = 0.3, step 0.02 gives 15 and
    ''' fails, and step 0.05 gives 6, so _bufferStart = 6. For Factor15 = 10, every step below 2
    ''' gives more than 8, and step 2 gives 5.
    ''' </summary>
    Public Sub RecalculateDepth()
        ' Any runtime error jumps to the end and leaves _defaultStep and _bufferStart as the last
        ' step set them, with no label update.
        On Error GoTo L0
        Dim amSD As Long
        If EncoderState.Factor15 <= 10 Then
            ' Each success exits the Sub, so _bufferStart is still 0 at every later guard in this
            ' branch and each guard is always passed.
            _bufferStart = 0
            If (_bufferStart = 0) Then
                _defaultStep = 0.02
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 0.05
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 0.1
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 0.2
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 0.25
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If

            If (_bufferStart = 0) Then
                _defaultStep = 0.5
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 0.75
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 1
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 2
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If

            ' The fallback step is Factor15 / 8, so the quotient comes out as 8 for any nonzero
            ' Factor15. Zero gives 0/0 = NaN, whose conversion to Long raises an error that goes
            ' to L0.
            If (_bufferStart = 0) Then
                _defaultStep = EncoderState.Factor15 / 8
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If

        End If

        ' Values above 10 use a coarser ladder, 2 to 400. For Factor15 = 20, step 2 gives 10 and
        ' fails, and step 5 gives 4. For 3000, step 400 gives 7.5, which rounds to 8 and is
        ' accepted.
        If EncoderState.Factor15 > 10 Then
            _bufferStart = 0
            _defaultStep = 2
            amSD = EncoderState.Factor15 / _defaultStep
            If (amSD >= 4 And amSD <= 8) Then
                _bufferStart = amSD
                AmplitudeSdLabel.Text = CStr(_bufferStart)
                Exit Sub
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 5
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 10
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If

            If (_bufferStart = 0) Then
                _defaultStep = 20
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 25
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If

            ' For steps of 50 and above, _bufferStart is set and AmplitudeSdLabel shows it.
            If (_bufferStart = 0) Then
                _defaultStep = 50
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 100
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 150
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 200
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 250
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 300
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 350
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            If (_bufferStart = 0) Then
                _defaultStep = 400
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD >= 4 And amSD <= 8) Then
                    _bufferStart = amSD
                    AmplitudeSdLabel.Text = CStr(_bufferStart)
                    Exit Sub
                End If
            End If
            ' Final fallback with no 4 to 8 check. For 5000, step 1000 gives 5 and is kept. For
            ' 50000 the quotient 50 exceeds 10, so the step becomes 4000 and _bufferStart is
            ' assigned 50000 / 4000.
            If (_bufferStart = 0) Then
                _defaultStep = 1000
                amSD = EncoderState.Factor15 / _defaultStep
                If (amSD > 10) Then
                    _defaultStep = 4000
                End If
                _bufferStart = EncoderState.Factor15 / _defaultStep
                AmplitudeSdLabel.Text = CStr(_bufferStart)
                Exit Sub
            End If

        End If
L0:
    End Sub

    Private Sub Ruler_Left_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ruler_Left.MouseDoubleClick

    End Sub

    ''' <summary>
    ''' Opens the dlgSurfMan dialog only when the buffers are looped, lblSurf shows the StringTable
    ''' entry 9950 text and the left button is pressed. The dialog's text box is prefilled with the
    ''' current Gain, formatted by StringTable entry 77996, and the dialog is shown modally.
    ''' </summary>
    Private Sub ShowValueEditorOnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ruler_Left.MouseDown
        Dim res As DialogResult
        If SignalBuffers.IsLooped Then
            If lblSurf.Text = StringTable.DecodeString(9950) Then
                If e.Button = MouseButtons.Left Then
                    My.Forms.dlgSurfMan.TextBox1.Text = Format(SignalBuffers.Gain, StringTable.DecodeString(77996))
                    res = My.Forms.dlgSurfMan.ShowDialog()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maps the pointer's height on the left ruler to SignalBuffers.Gain. The top 12 pixels are an
    ''' offset, and Height - 10 pixels span the full _depthScale. With a ruler 410 high, Vys is 400,
    ''' and e.Y = 212 gives (212 - 12) * _depthScale / 400, which is half of _depthScale.
    ''' </summary>
    Private Sub SetDepthFromRulerMouse(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Ruler_Left.MouseMove
        Dim Vys As Single
        Vys = CSng(Val(Ruler_Left.Height - 10))
        If SignalBuffers.IsLooped Then
            If lblSurf.Text = StringTable.DecodeString(9950) Then
                ' Points above the 12-pixel offset are ignored, so Gain is never set below zero
                ' here.
                If e.Y < 12 Then Exit Sub
                EncoderState.WaterfallMouseY = CShort(e.Y)
                _markerY = e.Y
                SignalBuffers.Gain = (_markerY - 12) * _depthScale / Vys
                Ruler_Left.Invalidate()
                ' WaterfallMouseY ends up holding the offset position, not the raw e.Y stored a
                ' few lines earlier, and that is what the later repaints of the ruler, A-scan and
                ' waterfall see.
                EncoderState.WaterfallMouseY = CShort(_markerY - 12)
                picAscan.Invalidate()
                picWattefall.Invalidate()
            End If
        End If
    End Sub

    Private Sub Ruler_Left_PaddingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ruler_Left.PaddingChanged
    End Sub

    ''' <summary>
    ''' On a click, AktivateMe runs first. When drawing mode is shown and a call is active, the flag
    ''' is cleared before MDIParent1.CallNone runs, and focus goes back to txtM.
    ''' </summary>
    Private Sub ActivateDrawingMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer1.Click
        AktivateMe()
        If lblDrawing.Text = StringTable.DecodeString(9950) Then
            If DrawState.IsCallActive Then
                DrawState.IsCallActive = False
                My.Forms.MDIParent1.CallNone()
                My.Forms.MDIParent1.txtM.Focus()
            End If
        End If
    End Sub

    Private Sub SplitContainer1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer1.DoubleClick
    End Sub

    ''' <summary>
    ''' Right and Left scroll whichever view _displayMode selects. Mode 0 moves HorizontalScroll by
    ''' a quarter of the number in lblScansBscan, and mode 1 moves HS_Wigg by 10. Other modes only
    ''' return focus to txtM.
    ''' </summary>
    Private Sub HandleArrowKeyScroll(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SplitContainer1.KeyDown
        Dim SL As Long

        If e.KeyCode = Keys.Right Then
            If _displayMode = 0 Then
                If Not HorizontalScroll.Enabled Then Exit Sub
                ' lblScansBscan must hold a number, or CDbl throws here. With 800 scans the step
                ' is 200, so a value of 1000 with Maximum 1100 becomes 1200 and is clamped to
                ' 1100.
                SL = CLng(HorizontalScroll.Value + CDbl(lblScansBscan.Text) / 4)
                If Not (SL < HorizontalScroll.Maximum) Then SL = HorizontalScroll.Maximum
                HorizontalScroll.Value = CInt(SL)
                HS_Change()
            End If
            If _displayMode = 1 Then
                If Not HS_Wigg.Enabled Then Exit Sub
                SL = HS_Wigg.Value + 10
                If Not (SL < HS_Wigg.Maximum) Then SL = HS_Wigg.Maximum
                HS_Wigg.Value = CInt(SL)
                UppdateWiggle()
            End If
        End If
        If e.KeyCode = Keys.Left Then
            If _displayMode = 0 Then
                ' A disabled scrollbar exits the Sub early, so focus is not moved to txtM in that
                ' case.
                If Not HorizontalScroll.Enabled Then Exit Sub
                SL = CLng(HorizontalScroll.Value - CDbl(lblScansBscan.Text) / 4)
                ' Any result of zero or below, not just below Minimum, is replaced with Minimum.
                If Not (SL > 0) Then SL = HorizontalScroll.Minimum
                HorizontalScroll.Value = CInt(SL)
                HS_Change()
            End If
            If _displayMode = 1 Then
                If Not HS_Wigg.Enabled Then Exit Sub
                SL = HS_Wigg.Value - 10
                If Not (SL > 0) Then SL = HS_Wigg.Minimum
                HS_Wigg.Value = CInt(SL)
                UppdateWiggle()
            End If
        End If
        My.Forms.MDIParent1.txtM.Focus()

    End Sub

    ''' <summary>
    ''' One step of the wiggle playback loops in MDIParent1 (PlayForward / PlayBack): moves the
    ''' wiggle view one screen of _gridMargin traces and sets PlaybackStopRequested, which ends the loop, at the
    ''' last or first position.
    ''' </summary>
    Public Sub MoveWiggleFram()
        Dim SL As Long = HS_Wigg.Value + _gridMargin
        ' In a single-line If, both statements after Then depend on the condition. So the stop
        ' flag is set only when the step reaches or passes Maximum. With Value 90, _gridMargin 20
        ' and Maximum 100, SL is clamped to 100 and playback stops.
        If Not (SL < HS_Wigg.Maximum) Then SL = HS_Wigg.Maximum : EncoderState.PlaybackStopRequested = True
        HS_Wigg.Value = CInt(SL)
        UppdateWiggle()
    End Sub

    ''' <summary>
    ''' Mirror of MoveWiggleFram for backward playback. Landing exactly on Minimum also clamps and
    ''' sets PlaybackStopRequested, because the test is strictly greater than Minimum.
    ''' </summary>
    Public Sub MoveWiggleBack()
        Dim SL As Long = HS_Wigg.Value - _gridMargin
        If Not (SL > HS_Wigg.Minimum) Then SL = HS_Wigg.Minimum : EncoderState.PlaybackStopRequested = True
        HS_Wigg.Value = CInt(SL)
        UppdateWiggle()
    End Sub

    Private Sub SplitContainer1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SplitContainer1.KeyPress

    End Sub

    Private Sub ActivateOnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitContainer1.MouseDown
        AktivateMe()

    End Sub
    ''' <summary>
    ''' Forces the arrow cursor on hover, and on mouse move below, unless lblShowGain shows the
    ''' StringTable entry 9950 text, in which case the current cursor is kept.
    ''' </summary>
    Private Sub ResetCursorArrow(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer1.MouseHover
        If lblShowGain.Text <> StringTable.DecodeString(9950) Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub ResetCursorArrowOnMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SplitContainer1.MouseMove
        If lblShowGain.Text <> StringTable.DecodeString(9950) Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' Paints the ruler and panel captions onto the split container. Mode 2 draws nothing, and all
    ''' captions depend on EncoderState.Short19 being 0.
    ''' </summary>
    Private Sub DrawRulerLabels(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Paint
        ' Each failing statement is skipped and painting continues. For example, non-numeric label
        ' text leaves _unitMode or _sliderLimit unchanged.
        On Error Resume Next
        Dim f As New Font(StringTable.DecodeString(3078), 8)
        If _displayMode = 2 Then f.Dispose() : Exit Sub
        Dim sf As New StringFormat
        Dim br As New SolidBrush(_rulerColor)

        ' _unitMode and _sliderLimit are reloaded from their labels on every paint, so other code
        ' sees the label values after the next repaint.
        _unitMode = CShort(lblUn_dp.Text)
        _sliderLimit = CShort(GstLabel.Text)

        If EncoderState.Short19 = 0 Then
            If EncoderState.RightRulerHidden = 0 Then
                Dim XR As Single
                Dim YR As Single

                XR = Ruler_Right.Left + Ruler_Right.Width
                e.Graphics.TranslateTransform(0, 0)

                Dim X1 As Short = CShort(Ruler_Right.Left + Ruler_Right.Width)
                sf.FormatFlags = StringFormatFlags.DirectionVertical
                ' lblRRuler is given _footerText before its Width is read, and that width is taken
                ' as the caption length to centre the vertical text beside the waterfall.
                lblRRuler.Text = _footerText
                YR = picWattefall.Height / 2 + picWattefall.Top * 1.5 - lblRRuler.Width
                e.Graphics.DrawString(_footerText, f, br, CSng(X1), CSng(YR), sf)

            End If

            If RuntimeOptions.Closed Then
                Dim XR As Single
                Dim YR As Single

                XR = Rlayers.Left + Rlayers.Width
                e.Graphics.TranslateTransform(0, 0)

                Dim X1 As Short = CShort(Rlayers.Left + Rlayers.Width)
                sf.FormatFlags = StringFormatFlags.DirectionVertical
                ' Same vertical footer for the layers panel, placed just right of Rlayers and
                ' centred on picLayers.
                YR = picLayers.Height / 2 + picLayers.Top - lblRRuler.Width
                e.Graphics.DrawString(_footerText, f, br, CSng(X1), CSng(YR), sf)

            End If

            Dim YD As Single
            YD = 0
            lblDRF.Text = _statusText
            If EncoderState.GridHidden = 0 Then
                Dim X1 As Single
                ' Centres _statusText across Panel1, using lblDRF's width for the text width, and
                ' draws it 10 pixels from the top.
                X1 = CSng(SplitContainer1.Panel1.Width / 2 - lblDRF.Width / 2)
                sf.FormatFlags = StringFormatFlags.DisplayFormatControl
                e.Graphics.DrawString(_statusText, f, br, X1, 10.0,
                                      sf)

            End If

            If EncoderState.LeftRulerHidden = 0 Then
                ' After RotateTransform(-90), drawing coordinates are turned a quarter turn, so a
                ' negative first coordinate places the text that far down the panel. The text runs
                ' bottom to top, 6 pixels from the left edge.
                YD = -(picWattefall.Height / 2 + picWattefall.Top * 1.5)
                e.Graphics.TranslateTransform(0, 0)
                e.Graphics.RotateTransform(-90.0)
                e.Graphics.DrawString(_headerText, f, br, YD, 6.0)

            End If

            ' The rotation set above is not reset, and is applied here when it was not, so this
            ' caption is also vertical and the negative YD again measures down the panel.
            If RuntimeOptions.Closed Then
                YD = -(picLayers.Height / 2 + picLayers.Top)
                e.Graphics.TranslateTransform(0, 0)
                If EncoderState.LeftRulerHidden <> 0 Then e.Graphics.RotateTransform(-90.0)
                e.Graphics.DrawString(_headerText, f, br, YD, 6.0)

            End If

        End If

        f.Dispose()
        br.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a horizontal gray ramp: each row is the bytes 0 to 254, with 255 replaced by 254,
    ''' repeated for _lastLoadTicks rows. Every row is the same, so the descending row order changes
    ''' nothing.
    ''' </summary>
    Public Sub GorBMP()
        Dim i As Long, j As Long, IndX As Long
        Dim TempByte As Byte
        Dim pgcHandle As IntPtr
        ' ReDim gives _frameSize * _lastLoadTicks + 1 elements. Since 256 bytes are written per
        ' row, _frameSize must be at least 256, or the loop overruns the array.
        ReDim _encodedBytes(_frameSize * _lastLoadTicks)

        IndX = 0
        For i = _lastLoadTicks - 1 To 0 Step -1
            For j = 0 To 255
                TempByte = CByte(j)                 'I hope this should do...
                If TempByte = 255 Then TempByte = 254
                _encodedBytes(IndX) = TempByte
                IndX = IndX + 1
            Next j

        Next i

        ' The bytes are copied into unmanaged memory because the Bitmap constructor below reads
        ' pixels from that pointer rather than copying them. The block must stay allocated while
        ' _scratchBitmap is used, and clearing pgcHandle afterwards only drops the local
        ' reference.
        pgcHandle = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * _encodedBytes.Length)
        Marshal.Copy(_encodedBytes, 0, pgcHandle, _encodedBytes.Length)

        _scratchBitmap = New Bitmap(256, 50, 256, _overlayPixelFormat, pgcHandle)
        pgcHandle = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the palette, then shows a vertical copy. RotateFlip changes the bitmap in place,
    ''' and picPalVert gets the same object, so picPalette's image is rotated too.
    ''' </summary>
    Public Sub GorBMPVertic()
        Call GorBMP()
        Call DrawBMP_Paletter()
        Dim bmpx As Bitmap
        bmpx = CType(picPalette.Image, Bitmap)
        If bmpx IsNot Nothing Then
            bmpx.RotateFlip(RotateFlipType.Rotate270FlipX)
            picPalVert.Image = bmpx
        End If
    End Sub
End Class
End Namespace
