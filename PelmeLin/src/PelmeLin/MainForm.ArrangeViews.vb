' Keeps the form's settings fields in sync with the UserGoogle dialog, reads marker settings from
' on-screen labels and PlotSettings, lays out the scan views, and renders the waterfall image. The
' two Google Earth methods mirror each other: one writes the fields into the dialog's text boxes,
' check boxes and combo boxes, and the other reads those same controls back.
' UppdateMarkerInformation gathers its values first and then rebuilds the pens from them.
' ArrangeScanViews sizes and positions the pictures, scroll bars and palette. BeginDraw turns the
' raw bytes in EncoderState.Bytes02 into an indexed bitmap and shows it in picWattefall.
Option Explicit On
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports App

Namespace PelmeLin
    Partial Public Class MainForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Reads every UserGoogle control into a field: five txtD and five txtL texts, five
        ''' CorrectionBox texts, five check states and five combo box indices.
        ''' GetStringToGoogleEarth writes the same controls in the same grouping, so the two must
        ''' change together.
        ''' </summary>
        Public Sub GetStringFromGoogleEarth()

            ' GpsSettings ------------------------------------------
            _sourceFolder = My.Forms.UserGoogle.txtD1.Text
            _targetFolder = My.Forms.UserGoogle.txtD2.Text
            _logFilePath = My.Forms.UserGoogle.txtD3.Text
            _reportTitle = My.Forms.UserGoogle.txtD4.Text
            _dateFormat = My.Forms.UserGoogle.txtD5.Text

            _timeFormat = My.Forms.UserGoogle.txtL1.Text
            _vesselName = My.Forms.UserGoogle.txtL2.Text
            _operatorName = My.Forms.UserGoogle.txtL3.Text
            _deviceSerial = My.Forms.UserGoogle.txtL4.Text
            _exportFileName = My.Forms.UserGoogle.txtL5.Text

            _tempFileName = My.Forms.UserGoogle.CorrectionBox1.Text
            _gpsSentence = My.Forms.UserGoogle.CorrectionBox2.Text
            _nmeaLine = My.Forms.UserGoogle.CorrectionBox3.Text
            _rawHeaderText = My.Forms.UserGoogle.CorrectionBox4.Text
            _recordLabelText = My.Forms.UserGoogle.CorrectionBox5.Text

            ' Each If/Else pair here stores the check box's Checked state unchanged.
            If My.Forms.UserGoogle.ChannelCheck1.Checked = True Then
                _isFilterOn = True
            Else
                _isFilterOn = False
            End If
            If My.Forms.UserGoogle.ChannelCheck2.Checked = True Then
                _isGridVisible = True
            Else
                _isGridVisible = False
            End If
            If My.Forms.UserGoogle.ChannelCheck3.Checked = True Then
                _isMarkerLocked = True
            Else
                _isMarkerLocked = False
            End If

            If My.Forms.UserGoogle.ChannelCheck4.Checked = True Then
                _isTraceHidden = True
            Else
                _isTraceHidden = False
            End If


            If My.Forms.UserGoogle.ChannelCheck5.Checked = True Then
                _isAutoScale = True
            Else
                _isAutoScale = False
            End If


            ' SelectedIndex is -1 when a combo has no selection, and that -1 is stored.
            ' GetStringToGoogleEarth writes the stored value back into the same combo.
            _rulerLabelText = My.Forms.UserGoogle.cb1.SelectedIndex
            _gridLabelText = My.Forms.UserGoogle.cb2.SelectedIndex
            _pathLabelText = My.Forms.UserGoogle.cb3.SelectedIndex
            _infoLabelText = My.Forms.UserGoogle.cb4.SelectedIndex
            _markerLabelText = My.Forms.UserGoogle.cb5.SelectedIndex

        End Sub
        ''' <summary>
        ''' Writes the fields back into the dialog controls in the same order
        ''' GetStringFromGoogleEarth reads them, so a read followed by a write restores the dialog
        ''' unchanged.
        ''' </summary>
        Public Sub GetStringToGoogleEarth()


            ' GpsSettings ------------------------------------------
            My.Forms.UserGoogle.txtD1.Text = _sourceFolder
            My.Forms.UserGoogle.txtD2.Text = _targetFolder
            My.Forms.UserGoogle.txtD3.Text = _logFilePath
            My.Forms.UserGoogle.txtD4.Text = _reportTitle
            My.Forms.UserGoogle.txtD5.Text = _dateFormat

            My.Forms.UserGoogle.txtL1.Text = _timeFormat
            My.Forms.UserGoogle.txtL2.Text = _vesselName
            My.Forms.UserGoogle.txtL3.Text = _operatorName
            My.Forms.UserGoogle.txtL4.Text = _deviceSerial
            My.Forms.UserGoogle.txtL5.Text = _exportFileName

            My.Forms.UserGoogle.CorrectionBox1.Text = _tempFileName
            My.Forms.UserGoogle.CorrectionBox2.Text = _gpsSentence
            My.Forms.UserGoogle.CorrectionBox3.Text = _nmeaLine
            My.Forms.UserGoogle.CorrectionBox4.Text = _rawHeaderText
            My.Forms.UserGoogle.CorrectionBox5.Text = _recordLabelText

            If _isFilterOn = True Then
                My.Forms.UserGoogle.ChannelCheck1.Checked = True
            Else
                My.Forms.UserGoogle.ChannelCheck1.Checked = False
            End If

            If _isGridVisible = True Then
                My.Forms.UserGoogle.ChannelCheck2.Checked = True
            Else
                My.Forms.UserGoogle.ChannelCheck2.Checked = False
            End If

            If _isMarkerLocked = True Then
                My.Forms.UserGoogle.ChannelCheck3.Checked = True
            Else
                My.Forms.UserGoogle.ChannelCheck3.Checked = False
            End If

            If _isTraceHidden = True Then
                My.Forms.UserGoogle.ChannelCheck4.Checked = True
            Else
                My.Forms.UserGoogle.ChannelCheck4.Checked = False
            End If

            If _isAutoScale = True Then
                My.Forms.UserGoogle.ChannelCheck5.Checked = True
            Else
                My.Forms.UserGoogle.ChannelCheck5.Checked = False
            End If

            ' The combo indices are restored between CreateImageList and CreateImageL. Setting a
            ' SelectedIndex outside a combo's item range throws ArgumentOutOfRangeException, so
            ' each combo must already hold enough items at this point.
            My.Forms.UserGoogle.CreateImageList()

            My.Forms.UserGoogle.cb1.SelectedIndex = _rulerLabelText
            My.Forms.UserGoogle.cb2.SelectedIndex = _gridLabelText
            My.Forms.UserGoogle.cb3.SelectedIndex = _pathLabelText
            My.Forms.UserGoogle.cb4.SelectedIndex = _infoLabelText
            My.Forms.UserGoogle.cb5.SelectedIndex = _markerLabelText
            My.Forms.UserGoogle.CreateImageL()
        End Sub

        ''' <summary>
        ''' Parses the marker labels into fields, copies PlotSettings values, and then rebuilds both
        ''' pens. CInt or CShort throws on text that is not numeric, which stops the method and
        ''' leaves the later fields unchanged.
        ''' </summary>
        Public Sub UppdateMarkerInformation()

            _historyIndex = CInt(lblRecMarker.Text)
            _historyLimit = CInt(lblRecMarkerUser.Text)

            ' The same label text is parsed a second time as a Short, so a value above 32767
            ' passes CInt but raises an OverflowException here.
            _rangeIndex = CShort(lblRecMarker.Text)
            _gainIndex = CShort(lblRecMarkerUser.Text)

            _filterIndex = PlotSettings.LeftMargin

            ' Only LeftMargin values 0 and 1 reset lblSma and _markerWeight. Any other value
            ' leaves both unchanged.
            If PlotSettings.LeftMargin = 0 Then
                lblSma.Text = 0
                _markerWeight = 0
            End If

            If PlotSettings.LeftMargin = 1 Then
                PlotSettings.LeftMargin = 1
                lblSma.Text = 1
                _markerWeight = 1
            End If

            _lineWidth = PlotSettings.RightMargin
            _penWidth = PlotSettings.FontSize
            _markerSize2 = PlotSettings.TopMargin
            _endIndex2 = PlotSettings.LineStyle
            _dotStyle = PlotSettings.Precision

            EncoderState.MarkerCount = CInt(lblMarkerAm.Text)
            _markerRed = CInt(RightRedLabel.Text)
            _markerGreen = CInt(RightGreenLabel.Text)
            _markerBlue = CInt(SecondRedLabel.Text)

            ' Väljer UserMarker Global färg:
            _markerCount = CInt(UpperRedLabel.Text)
            _layerCount = CInt(UpperGreenLabel.Text)
            _tracePointCount = CInt(UpperBlueLabel.Text)
            ' Color.FromArgb with three arguments takes red, green and blue, each of which must be
            ' 0 to 255. A PlotSettings value outside that range throws an ArgumentException.
            _traceColor = Color.FromArgb(PlotSettings.PlotWidth, PlotSettings.PlotHeight, PlotSettings.GridCount)

            ' The pens are created only after every colour and width field above is set, so they
            ' pick up the new values.
            CreateMarkerPen()
            CreatePen_UserMarkers()
        End Sub

        Private Sub MainForm_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.LostFocus
        End Sub

        ''' <summary>
        ''' The layout is recalculated when the form's maximum size changes.
        ''' </summary>
        Private Sub HandleFormResizeLayout(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.MaximumSizeChanged
            ArrangeScanViews()
        End Sub

        Private Sub HandleActivateClick(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles Me.MdiChildActivate
            AktivateMe()
        End Sub

        Private Sub HandleActivateMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles Me.MouseDown
            AktivateMe()
        End Sub


        ''' <summary>
        ''' Sets the cursor back to an arrow on every mouse move, unless lblShowGain shows the gain
        ''' caption.
        ''' </summary>
        Private Sub HandleGainLabelMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles Me.MouseMove
            If lblShowGain.Text = "Bildförstärkning" Then Exit Sub
            Me.Cursor = System.Windows.Forms.Cursors.Arrow
        End Sub

        Private Sub MainForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles Me.MouseUp
        End Sub

        Private Sub MainForm_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles Me.MouseWheel
        End Sub

        ''' <summary>
        ''' While SignalBuffers.IsNormalized is set, paints the rubber-band rectangle in blue and
        ''' prints its coordinates as text at the form's top-left corner.
        ''' </summary>
        Private Sub OnPaintRectangleOverlay(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
            Handles Me.Paint
            If SignalBuffers.IsNormalized = True Then
                Dim g As System.Drawing.Graphics = e.Graphics
                Using labelFont As New System.Drawing.Font("Arial", 12)
                    g.DrawString(_rubberBand.Rectangle.ToString(), labelFont, Brushes.Black, 0, 0)
                End Using
                g.DrawRectangle(Pens.Blue, _rubberBand.Rectangle)
            End If
        End Sub

        ''' <summary>
        ''' On Error Resume Next skips any statement that fails and carries on with the rest of the
        ''' layout. Mode 2 gives the whole panel to the A-scan and returns early. Every other mode
        ''' derives scale factors and places the controls around picWattefall.
        ''' </summary>
        Private Sub ArrangeScanViews()
            On Error Resume Next
            EncoderState.Factor20 = -10.0F
            EncoderState.WaterfallMouseY = -10

            ' Val returns 0 for text that is not numeric, and that selects the non-mode-2 layout.
            ' A value above 255 makes CByte fail, and the statement is then skipped.
            _displayMode = CByte(Val(lblWigg.Text))
            GetValue()

            If _displayMode = 2 Then

                ' The A-scan gets a 100-pixel margin. For a 800x600 panel it becomes 650 wide and
                ' 400 high at (100, 100). The palette strip then sits at left 755, 24 pixels wide.
                picAscan.Top = 100
                picAscan.Height = SplitContainer1.Panel2.Height - 200

                picAscan.Left = 100
                picAscan.Width = SplitContainer1.Panel2.Width - 150


                picPalVert.Top = picAscan.Top
                picPalVert.Left = picAscan.Left + picAscan.Width + 5
                picPalVert.Width = 24
                picPalVert.Height = picAscan.Height

                If EncoderState.ByteCode03 = 1 Then
                    picPalVert.Visible = True
                Else
                    picPalVert.Visible = False
                End If


                picPalette.Visible = False
                HSTrace.Left = picAscan.Left
                HSTrace.Width = picAscan.Width
                HSTrace.Top = SplitContainer1.Panel2.Height - HSTrace.Height - 10

                Exit Sub
            End If

            _ascanWidth = picAscan.Width
            _ascanHeight = picAscan.Height
            ' _halfHeight is half of the A-scan width. For a width of 400 and an _amplitudeScale
            ' of 50, _halfHeight is 200 and _longitudeDegrees is 4.
            _halfHeight = _ascanWidth / 2
            _longitudeDegrees = _halfHeight / _amplitudeScale
            ' This value is pixels of A-scan height per sample. For 400 pixels and 200 samples it
            ' is 2.
            _offsetLatitude = (_ascanHeight) / (_sampleCount)
            picWattefall.Invalidate()

            SignalBuffers.ElapsedSamples = HorizontalScroll.Value
            picAscan.Invalidate()

            Ruler_Left.Height = (picWattefall.Height) + 22
            Ruler_Left.Top = picWattefall.Top - 12

            G_Ruler.Width = picWattefall.Width + 30
            G_Ruler.Left = picWattefall.Left - 15

            _fontSizeIndex = Ruler_Left.Height - 10
            _labelPaddingY = Ruler_Left.Width - 1

            ' Outside drawing mode, the scroll bar goes under picLayers when RuntimeOptions.Closed
            ' is set and under the waterfall otherwise. The waterfall's position and size are also
            ' saved into Short fields.
            If _isDrawing = False Then
                HorizontalScroll.Width = picWattefall.Width
                HorizontalScroll.Height = 15

                If RuntimeOptions.Closed = True Then
                    HorizontalScroll.Top = picLayers.Top + picLayers.Height + 2
                Else
                    HorizontalScroll.Top = picWattefall.Top + picWattefall.Height + 2
                End If

                HS_Wigg.Visible = False

                ' Sparar ascanskärmens position.
                _savedLeft = CShort(picWattefall.Left)
                _savedTop = CShort(picWattefall.Top)
                _lastWattefallHeight = CShort(picWattefall.Height)
                PixelScale = CShort(picWattefall.Width)
            End If

            ' In drawing mode HS_Wigg takes the place of HorizontalScroll, using the same width
            ' and top position.
            If _isDrawing = True Then
                ' Vi ritar upp en wigglevy/övertory.
                ' ----------------------------------------------
                picWattefall.Visible = True
                HorizontalScroll.Visible = False
                HS_Wigg.Width = picWattefall.Width
                HS_Wigg.Top = HorizontalScroll.Top
                HS_Wigg.Visible = True
            End If

            picAscan.Top = picWattefall.Top
            picAscan.Height = picWattefall.Height

            ' The palette sits below the scroll bar, a third of the waterfall width but never
            ' wider than 256, centred on the form. A waterfall 900 wide gives 300, which is capped
            ' to 256, and Left becomes half the form width minus 128.
            PalettePicture.Top = picWattefall.Top + picWattefall.Height + HorizontalScroll.Height + 8
            PalettePicture.Width = picWattefall.Width / 3
            If PalettePicture.Width > 256 Then PalettePicture.Width = 256
            PalettePicture.Left = Me.Width / 2 - PalettePicture.Width / 2

            ' The rulers are updated last, because they depend on the positions set above.
            UpdateRulers()

        End Sub

        ''' <summary>
        ''' Copies Bytes02 to unmanaged memory and wraps it as an 8-bit indexed bitmap of
        ''' _bitmapWidth by _chunkIndex. It then transposes that bitmap, draws it into a new image
        ''' and swaps the new image into picWattefall.
        ''' </summary>
        Public Sub BeginDraw()
            On Error Resume Next
            _imageWidth = _windowSize
            _chunkIndex = _windowSize

            Dim n As Int16

            ' The stride passed to the pointer-based Bitmap constructor must be a multiple of 4,
            ' so the width is rounded down. For example, 1023 steps to 1022, then 1021, then stops
            ' at 1020. A multiple of 4 is always reached within three steps, well inside the
            ' loop's limit.
            If _bitmapWidth / 4 <> Fix(_bitmapWidth / 4) Then
                n = 0
                Do
                    _bitmapWidth = _bitmapWidth - 1
                    If _bitmapWidth / 4 = Fix(_bitmapWidth / 4) Then
                        Exit Do
                    End If
                    n = n + 1
                Loop While n <= 20
            End If

            ' The target image is _windowSize wide and two pixels shorter than the waterfall
            ' picture.
            Dim Bmp As New Bitmap(_imageWidth, picWattefall.Height - 2)


            _chunkIndex = _imageWidth

            Dim g As Graphics = Graphics.FromImage(Bmp)
            ' The pointer constructor reads _bitmapWidth * _chunkIndex bytes from this buffer, so
            ' Bytes02 must be at least that long.
            Dim ptrFirstPixel As System.IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * _
                                                                      EncoderState.Bytes02.Length)

            Marshal.Copy(EncoderState.Bytes02, 0, ptrFirstPixel, EncoderState.Bytes02.Length)
            _overlayBitmap = New Bitmap(_bitmapWidth, _chunkIndex, _bitmapWidth, PixelFormat.Format8bppIndexed, _
                                    ptrFirstPixel)

            _overlayBitmap.Palette = _palette

            ' Rotate90FlipX transposes the image. Each raw row becomes a column, and the result is
            ' _chunkIndex wide and _bitmapWidth tall.
            _overlayBitmap.RotateFlip(RotateFlipType.Rotate90FlipX)
            _previewImage = _overlayBitmap


            ' Drawing at y = -1 shifts the image up one pixel in the new bitmap.
            g.DrawImage(_previewImage, 0, -1)

            ' The previous image is disposed only when picBscan_Zoom does not also hold it, so the
            ' zoom view is not left with a disposed image.
            Dim oldImage As Image = picWattefall.Image
            picWattefall.Image = Bmp
            If oldImage IsNot Nothing AndAlso oldImage IsNot picBscan_Zoom.Image Then oldImage.Dispose()
            picWattefall.Refresh()
            picAscan.Refresh()
            ' The overlay reads the unmanaged buffer directly, so it is disposed before the buffer
            ' is freed below.
            _overlayBitmap.Dispose()


            ' Cleans up:
            Marshal.DestroyStructure(ptrFirstPixel, GetType(Byte))
            ' The buffer is freed only after the bitmap that points into it has been disposed.
            Marshal.FreeHGlobal(ptrFirstPixel)

            ptrFirstPixel = Nothing

            Bmp = Nothing
            _overlayBitmap = Nothing
            _previewImage = Nothing
            g.Dispose()

        End Sub

    End Class
End Namespace
