' Builds the waterfall image from a global byte buffer and handles mouse input on the A-scan
' picture box. UpdateWaterfall copies App.Globals.Bytes02 into unmanaged memory and wraps it as a
' paletted bitmap. It then rotates that bitmap, draws it into a new image shown in picWattefall,
' and asks the A-scan to repaint. In display mode 2, mouse move finds the topmost drawn pixel in
' the pointer's column, maps its x to a time and a sample index, and stores that channel value in
' _altitudeMeters. Mouse down reads that stored value as the depth for cursor 1 (left button) or
' cursor 2 (right button), so the depth shown depends on the latest mouse move.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub UpdateWaterfall()
        On Error Resume Next
        _rowCount = _sampleCount3 - 1
        ' The width is also passed as the stride, which the pointer-based Bitmap constructor needs
        ' as a multiple of four, so it is rounded up (301 becomes 304) within 21 steps.
        If _bitmapWidth / 4 <> Fix(_bitmapWidth / 4) Then
            Dim i As Short

            For i = 0 To 20
                _bitmapWidth += 1
                If _bitmapWidth / 4 = Fix(_bitmapWidth / 4) Then Exit For
            Next
        End If

        Dim BtmX As New Bitmap(_imageWidth, _imageHeight - 2)
        Dim gr As Graphics = Graphics.FromImage(BtmX)
        Dim vbyte As Integer
        vbyte = Marshal.SizeOf(GetType(Byte))


        ' The bitmap reads pixels from this pointer with one byte per pixel, so the buffer must
        ' hold at least _bitmapWidth * _rowCount bytes.
        Dim ptr As IntPtr = Marshal.AllocHGlobal(vbyte * App.Globals.Bytes02.Length)
        Marshal.Copy(App.Globals.Bytes02, 0, ptr, App.Globals.Bytes02.Length)
        _overlayBitmap = New Bitmap(_bitmapWidth, _rowCount, _bitmapWidth, _pixelFormat, ptr)
        _overlayBitmap.Palette = _palette
        ' Swaps the axes, so the result is _rowCount pixels wide and _bitmapWidth pixels tall.
        _overlayBitmap.RotateFlip(RotateFlipType.Rotate90FlipX)
        _previewImage = _overlayBitmap
        ' Drawn one pixel up into an image two pixels shorter than the box, which trims the top
        ' row.
        gr.DrawImage(_previewImage, 0, -1)
        picWattefall.Image = BtmX
        picWattefall.Refresh()
        ' The pointer is released only after DrawImage, because the bitmap reads from this memory
        ' until then.
        Marshal.DestroyStructure(ptr, GetType(Byte))
        Marshal.FreeHGlobal(ptr)
        ptr = Nothing
        _overlayBitmap = Nothing
        _previewImage = Nothing
        BtmX = Nothing
        gr.Dispose()
        ' Setting _ascanDirty before Refresh makes the repaint see the flag.
        If picAscan.Visible = True Then
            _ascanDirty = 1
            picAscan.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Captures the screen that contains point (0,0); the caller owns the returned bitmap.
    ''' </summary>
    Function MakeScreenShot() As Bitmap
        Dim bounds As Rectangle = Screen.GetBounds(Point.Empty)
        Dim bitMap As Bitmap = New Bitmap(bounds.Width, bounds.Height)

        Using g As Graphics = Graphics.FromImage(bitMap)
            g.CopyFromScreen(Point.Empty, Point.Empty, bounds.Size)
        End Using

        Return bitMap
    End Function

    Private Sub OnAscanMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picAscan.MouseDown
        Dim iXpos As Short
        Dim fDelt As Single
        Dim fSoilPos As Single

        iXpos = e.X
        If _displayMode = 2 Then
            If e.Button = MouseButtons.Left Then
                _cursor1Placed = True
                labCur1.Top = picAscan.Top
                _depth1 = _altitudeMeters
                ' Click x maps linearly to sample and time: with width 500, _sampleCount 512,
                ' TimeRangeNs 100 and x 250, the index is 256 and the time is 50.
                _selectedIndex = (iXpos * _sampleCount) / picAscan.Width
                fSoilPos = (iXpos * App.Globals.TimeRangeNs) / picAscan.Width
                labCur1.Left = iXpos + picAscan.Left
                ' A zero time is written unformatted and with a different suffix.
                If fSoilPos <> 0 Then
                    labCur1.Text = App.StatusMessages.Cursor1Prefix & App.StringTable.DecodeString(77902) & Format(fSoilPos, App.StringTable.DecodeString(24662)) & App.StringTable.DecodeString(77913) & _depth1
                    _cursor1Value = Format(fSoilPos, App.StringTable.DecodeString(24662))
                Else
                    labCur1.Text = App.StatusMessages.Cursor1Prefix & App.StringTable.DecodeString(77902) & fSoilPos & App.StringTable.DecodeString(18157)
                    _cursor1Value = fSoilPos
                End If
                ' Once cursor 2 holds a positive value, label 2 is rewritten with the time
                ' difference between the cursors.
                If _cursor2Value > 0 Then
                    fDelt = _cursor2Value - _cursor1Value
                    If fDelt <> 0 Then
                        labCur2.Text = _currentFilePath & App.StringTable.DecodeString(3773) & App.StatusMessages.Value2 & App.StringTable.DecodeString(21177) & Format(fDelt, App.StringTable.DecodeString(24662)) & App.StringTable.DecodeString(77913) & _depth1
                    End If
                    ' If the labels overlap, label 2 is moved down below label 1.
                    If labCur1.Left + labCur1.Width > labCur2.Left Then labCur2.Top = labCur1.Top + labCur1.Height + 2
                End If
                ' A label that would pass the right edge is flipped to end at the click point.
                If labCur1.Left + labCur1.Width > picAscan.Left + picAscan.Width Then labCur1.Left = picAscan.Left + iXpos - labCur1.Width
                labCur1.Visible = True
            End If
            If e.Button = MouseButtons.Right Then
                _cursor2Index = (iXpos * _sampleCount) / picAscan.Width
                fSoilPos = (iXpos * App.Globals.TimeRangeNs) / picAscan.Width
                _depth2 = _altitudeMeters
                If fSoilPos <> 0 Then
                    labCur2.Text = App.StatusMessages.Cursor2Prefix & App.StringTable.DecodeString(77902) & Format(fSoilPos, App.StringTable.DecodeString(24662)) & App.StringTable.DecodeString(77913) & _depth2
                    ' The cursor 2 text is kept in _currentFilePath and reused as a prefix when
                    ' the difference is shown.
                    _currentFilePath = labCur2.Text
                    _cursor2Value = Format(fSoilPos, App.StringTable.DecodeString(24662))
                Else
                    labCur2.Text = App.StatusMessages.Cursor2Prefix & App.StringTable.DecodeString(77902) & fSoilPos & App.StringTable.DecodeString(77913) & _depth2
                    _cursor2Value = fSoilPos
                End If
                App.StatusMessages.StatusText = App.StringTable.DecodeString(13313)
                App.StatusMessages.Show2()
                If _cursor1Value > 0 Then
                    fDelt = _cursor2Value - _cursor1Value
                    ' The difference label also shows the depth change _depth2 - _depth1.
                    If fDelt <> 0 Then labCur2.Text = App.StringTable.DecodeString(3773) & _currentFilePath & App.StringTable.DecodeString(6616) & App.StatusMessages.Value2 & App.StringTable.DecodeString(21177) & Format(fDelt, App.StringTable.DecodeString(24662)) & App.StringTable.DecodeString(77936) & (_depth2 - _depth1)
                End If

                labCur2.Left = iXpos + picAscan.Left
                labCur2.Top = picAscan.Top
                If labCur2.Left + labCur2.Width > picAscan.Left + picAscan.Width Then labCur2.Left = picAscan.Left + iXpos - labCur2.Width
                If labCur2.Left < labCur1.Left + labCur1.Width Then labCur2.Top = labCur1.Top + labCur1.Height + 2
                labCur2.Visible = True
                _cursor2Placed = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The arrow cursor is restored unless the gain label holds one particular text.
    ''' </summary>
    Private Sub OnAscanMouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picAscan.MouseHover
        If lblShowGain.Text <> App.StringTable.DecodeString(9950) Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    Private Sub OnAscanMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picAscan.MouseMove
        Dim iXpos As Short
        Dim fReal As Single
        Dim fDisp As Single

        iXpos = e.X
        ' Flag04 is true only while display mode 2 is active.
        If _displayMode <> 2 Then
            App.Globals.Flag04 = False
        End If
        If _displayMode = 2 Then
            Dim i As Single

            App.Globals.Flag04 = True
            ' Scans the column from bottom to top, and each match overwrites the last. _markerY2
            ' ends at the topmost non-background pixel. An all-background column leaves _markerX
            ' unchanged.
            For i = picAscan.Height - 2 To 1 Step -1
                _firstColor = _ascanBitmap.GetPixel(iXpos, i)
                If _firstColor <> App.Globals.Color02 Then
                    _markerX = iXpos
                    _markerY2 = i
                End If
            Next

            ' Fix truncates the index, and index 0 skips the label update.
            _channelSpare = Fix(_markerX * _sampleCount / picAscan.Width)
            If _channelSpare > 0 Then
                fReal = (_markerX * App.Globals.TimeRangeNs) / picAscan.Width
                fDisp = Format(fReal, App.StringTable.DecodeString(24662))
                My.Forms.MDIParent1.lbTraceInf.Text = _captionFirst & App.StringTable.DecodeString(3773) & fDisp & App.StringTable.DecodeString(77971) & _channelValues(_channelSpare)
                ' The next mouse down reads this value as the cursor depth.
                _altitudeMeters = _channelValues(_channelSpare)
                My.Forms.MDIParent1.lbTraceInf.Visible = True
            End If
            picAscan.Refresh()

        End If

        If lblShowGain.Text <> App.StringTable.DecodeString(9950) Then
            Me.Cursor = Cursors.Arrow
        End If

    End Sub
End Class
End Namespace
