' Builds and previews a colour palette for the palette dialog. On load it selects the active
' transform from EncoderState, copies the active palette file to a temp bitmap and lays out
' sixteen swatch and check-box pairs. When EncoderState.Flag26 is set it then resets all channel
' state; otherwise it loads the saved colours and reruns channel processing. Processing writes the
' palette file at PaletteCodec.LoadedFilePath through CurveWriter and PaletteCodec, then
' CreateGradientBitmap builds a strip of pixel indices and DrawBMP_Paletter reads the written file
' back into that bitmap's palette. _anyChecked gates the preview and _isModified gates
' OnTransformPaint.
Imports System.Globalization
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports App

Namespace PelmeLin
Partial Public Class dlgCreatePalette
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Prepares the dialog before it appears: it picks the transform, writes the header file,
    ''' copies the palette to a temp bitmap, then either clears everything or reloads and
    ''' reprocesses. Layout and resets happen while the form is hidden, and it is shown only at the
    ''' end.
    ''' </summary>
    Private Sub HandleFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Visible = False
        StatusMessages.StatusText = My.Resources.Resource.ID_125

        Call StatusMessages.Show2()
        Me.Text = StatusMessages.Value2

        Dim ci As CultureInfo = New CultureInfo("en")
        CultureInfo.DefaultThreadCurrentCulture = ci

        Button1.Enabled = False


        ' SelectedPaletteSlot values 1 to 8 pick Palette1Transform to Palette8Transform. Any other value leaves PaletteTransform as it was.
        If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.PaletteTransform = EncoderState.Palette1Transform
        If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.PaletteTransform = EncoderState.Palette2Transform
        If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.PaletteTransform = EncoderState.Palette3Transform
        If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.PaletteTransform = EncoderState.Palette4Transform
        If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.PaletteTransform = EncoderState.Palette5Transform
        If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.PaletteTransform = EncoderState.Palette6Transform
        If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.PaletteTransform = EncoderState.Palette7Transform
        If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.PaletteTransform = EncoderState.Palette8Transform

        Call ApplyTaggedControlText()


        Call PaletteCodec.WriteHeaderFile()


        _bitsPerEntry = EncoderState.PaletteColorCount
        _outputFilePath = EncoderState.ActivePaletteFilePath

        ' PaletteAssets.TempFileName is used as a folder here. File.Copy fails when the target
        ' already exists, so any leftover temp.bmp is deleted first.
        _paletteFilePath = PaletteAssets.TempFileName + "\temp.bmp"
        If File.Exists(_paletteFilePath) Then Kill(_paletteFilePath)
        File.Copy(EncoderState.ActivePaletteFilePath, _paletteFilePath)

        _colorIndex = EncoderState.PaletteTransform


        If EncoderState.Flag26 Then

            _outputFilePath = EncoderState.ActivePaletteFilePath

            Me.Text = My.Resources.Resource.ID_126

            ' ReDim without Preserve gives seventeen zeroed entries, 0 to 16. The loop below
            ' zeroes ColumnUsed over the same range, so that array must already hold at least
            ' seventeen entries.
            ReDim PaletteCodec.ActiveFlags(16)

            For k As Int16 = 0 To 16
                PaletteCodec.ActiveFlags(k) = 0
                PaletteCodec.ColumnUsed(k) = 0
            Next k
            ChannelCheck1.Checked = False
            ChannelCheck2.Checked = False
            ChannelCheck3.Checked = False
            ChannelCheck4.Checked = False
            ChannelCheck5.Checked = False
            ChannelCheck6.Checked = False
            ChannelCheck7.Checked = False
            ChannelCheck8.Checked = False
            ChannelCheck9.Checked = False
            ChannelCheck10.Checked = False
            ChannelCheck11.Checked = False
            ChannelCheck12.Checked = False
            ChannelCheck13.Checked = False
            ChannelCheck14.Checked = False
            ChannelCheck15.Checked = False
            ChannelCheck16.Checked = False


            ' In the reset branch every swatch shows picPen.Image; the other branch clears them to
            ' Nothing at the end of this handler.
            PaletteSwatch1.Image = picPen.Image
            PaletteSwatch2.Image = picPen.Image
            PaletteSwatch3.Image = picPen.Image
            PaletteSwatch4.Image = picPen.Image
            PaletteSwatch5.Image = picPen.Image
            PaletteSwatch6.Image = picPen.Image
            PaletteSwatch7.Image = picPen.Image
            PaletteSwatch8.Image = picPen.Image
            PaletteSwatch9.Image = picPen.Image
            PaletteSwatch10.Image = picPen.Image
            PaletteSwatch11.Image = picPen.Image
            PaletteSwatch12.Image = picPen.Image
            PaletteSwatch13.Image = picPen.Image
            PaletteSwatch14.Image = picPen.Image
            PaletteSwatch15.Image = picPen.Image
            PaletteSwatch16.Image = picPen.Image


            picPalette.Image = Nothing

            ' Sixteen entries each, 0 to 15, matching the row loop in ProcessSelectedChannels.
            ' ReDim without Preserve drops any earlier values.
            ReDim PaletteCodec.PrimaryValues(15)
            ReDim PaletteCodec.SecondaryValues(15)
            ReDim PaletteCodec.TertiaryValues(15)

            _isModified = False
            _anyChecked = False

        End If

        Label1.Top = 0
        Label2.Top = 0
        Label4.Top = 0


        ' Centres each check box under its swatch. The halves use floating division and the sum is
        ' rounded back to an integer: a swatch at Left 10 with Width 32 and a check box 15 wide
        ' gives 10 + 16 - 7.5 = 18.5, which rounds to even, 18.
        ChannelCheck1.Left = PaletteSwatch1.Left + PaletteSwatch1.Width / 2 - ChannelCheck1.Width / 2
        ChannelCheck2.Left = PaletteSwatch2.Left + PaletteSwatch2.Width / 2 - ChannelCheck2.Width / 2
        ChannelCheck3.Left = PaletteSwatch3.Left + PaletteSwatch3.Width / 2 - ChannelCheck3.Width / 2
        ChannelCheck4.Left = PaletteSwatch4.Left + PaletteSwatch4.Width / 2 - ChannelCheck4.Width / 2
        ChannelCheck5.Left = PaletteSwatch5.Left + PaletteSwatch5.Width / 2 - ChannelCheck5.Width / 2
        ChannelCheck6.Left = PaletteSwatch6.Left + PaletteSwatch6.Width / 2 - ChannelCheck6.Width / 2
        ChannelCheck7.Left = PaletteSwatch7.Left + PaletteSwatch7.Width / 2 - ChannelCheck7.Width / 2
        ChannelCheck8.Left = PaletteSwatch8.Left + PaletteSwatch8.Width / 2 - ChannelCheck8.Width / 2

        ChannelCheck9.Left = PaletteSwatch9.Left + PaletteSwatch9.Width / 2 - ChannelCheck9.Width / 2
        ChannelCheck10.Left = PaletteSwatch10.Left + PaletteSwatch10.Width / 2 - ChannelCheck10.Width / 2
        ChannelCheck11.Left = PaletteSwatch11.Left + PaletteSwatch11.Width / 2 - ChannelCheck11.Width / 2
        ChannelCheck12.Left = PaletteSwatch12.Left + PaletteSwatch12.Width / 2 - ChannelCheck12.Width / 2
        ChannelCheck13.Left = PaletteSwatch13.Left + PaletteSwatch13.Width / 2 - ChannelCheck13.Width / 2
        ChannelCheck14.Left = PaletteSwatch14.Left + PaletteSwatch14.Width / 2 - ChannelCheck14.Width / 2
        ChannelCheck15.Left = PaletteSwatch15.Left + PaletteSwatch15.Width / 2 - ChannelCheck15.Width / 2
        ChannelCheck16.Left = PaletteSwatch16.Left + PaletteSwatch16.Width / 2 - ChannelCheck16.Width / 2

        ' Each check box sits two pixels below the bottom edge of its swatch.
        ChannelCheck1.Top = PaletteSwatch1.Top + PaletteSwatch1.Height + 2
        ChannelCheck2.Top = PaletteSwatch2.Top + PaletteSwatch2.Height + 2
        ChannelCheck3.Top = PaletteSwatch3.Top + PaletteSwatch3.Height + 2
        ChannelCheck4.Top = PaletteSwatch4.Top + PaletteSwatch4.Height + 2
        ChannelCheck5.Top = PaletteSwatch5.Top + PaletteSwatch5.Height + 2
        ChannelCheck6.Top = PaletteSwatch6.Top + PaletteSwatch6.Height + 2
        ChannelCheck7.Top = PaletteSwatch7.Top + PaletteSwatch7.Height + 2
        ChannelCheck8.Top = PaletteSwatch8.Top + PaletteSwatch8.Height + 2

        ChannelCheck9.Top = PaletteSwatch9.Top + PaletteSwatch9.Height + 2
        ChannelCheck10.Top = PaletteSwatch10.Top + PaletteSwatch10.Height + 2
        ChannelCheck11.Top = PaletteSwatch11.Top + PaletteSwatch11.Height + 2
        ChannelCheck12.Top = PaletteSwatch12.Top + PaletteSwatch12.Height + 2
        ChannelCheck13.Top = PaletteSwatch13.Top + PaletteSwatch13.Height + 2
        ChannelCheck14.Top = PaletteSwatch14.Top + PaletteSwatch14.Height + 2
        ChannelCheck15.Top = PaletteSwatch15.Top + PaletteSwatch15.Height + 2
        ChannelCheck16.Top = PaletteSwatch16.Top + PaletteSwatch16.Height + 2


        ' Label1 aligns to Panel1's left edge, Label2 to its right edge and Label4 to its centre.
        Label1.Left = Panel1.Left
        Label2.Left = Panel1.Width + Panel1.Left - Label2.Width
        Label4.Left = Panel1.Left + Panel1.Width / 2 - Label4.Width / 2


        Label5.Text = Panel1.Width
        ' The number converts implicitly to text, and the comparison with resource ID_128 further
        ' down reads this text to choose the processing path.
        cmbColorsAm.Text = 256

        cmbTransform.Text = EncoderState.PaletteTransform


        ' Loads the saved file and colours. When a transform is selected, it reruns the same
        ' processing the Apply button uses, with PaletteCodec.OutputFilePath as the file to write
        ' and read back.
        If Not EncoderState.Flag26 Then

            Me.Text = My.Resources.Resource.ID_127

            Call PaletteCodec.SelectFilePath()

            Call LoadPaletteColors()

            If EncoderState.PaletteTransform <> 0 Then

                cmbTransform.Text = EncoderState.PaletteTransform

                PaletteCodec.LoadedFilePath = PaletteCodec.OutputFilePath

                If cmbColorsAm.Text = My.Resources.Resource.ID_128 Then

                    _isModified = True

                    Call ProcessSelectedChannels()


                Else

                    _isModified = True

                    ' Errors raised in ProcessChannelsWithPrompt are not trapped here, since this
                    ' handler sets no On Error.
                    Call ProcessChannelsWithPrompt()

                End If


            End If


            PaletteSwatch1.Image = Nothing
            PaletteSwatch2.Image = Nothing
            PaletteSwatch3.Image = Nothing
            PaletteSwatch4.Image = Nothing
            PaletteSwatch5.Image = Nothing
            PaletteSwatch6.Image = Nothing
            PaletteSwatch7.Image = Nothing
            PaletteSwatch8.Image = Nothing
            PaletteSwatch9.Image = Nothing
            PaletteSwatch10.Image = Nothing
            PaletteSwatch11.Image = Nothing
            PaletteSwatch12.Image = Nothing
            PaletteSwatch13.Image = Nothing
            PaletteSwatch14.Image = Nothing
            PaletteSwatch15.Image = Nothing
            PaletteSwatch16.Image = Nothing

        End If


        Me.Visible = True

    End Sub


    ''' <summary>
    ''' Holds the unmanaged block behind the current _paletteBitmap. A bitmap built over a scan0
    ''' pointer uses that memory in place, so the block must stay allocated while the bitmap is in
    ''' use.
    ''' </summary>
    Private _gradientPtr As IntPtr = IntPtr.Zero

    ''' <summary>
    ''' Builds a strip of pixel indices: _sampleStep rows, each counting 0 to _paletteSize - 1, so a
    ''' pixel's value equals its column. With _paletteSize 256 and _sampleStep 50, ReDim's upper
    ''' bound gives 12801 bytes, each row holds 0 to 255, and the 256 by 50 bitmap with stride 256
    ''' reads the first 12800 of them.
    ''' </summary>
    Public Sub CreateGradientBitmap()

        Dim ii As Long
        Dim ic As Long
        Dim f1 As Byte
        Dim l2 As Long
        Dim p1 As Long

        Dim BM_Width2 As Long

        BM_Width2 = _paletteSize * _sampleStep

        ReDim _pixelBuffer(BM_Width2)

        l2 = 0

        For ii = _sampleStep - 1 To 0 Step -1
            p1 = 0
            For ic = 0 To _paletteSize - 1
                ' The Byte conversion is checked, so a counter above 255 raises an overflow error.
                f1 = p1
                _pixelBuffer(l2) = f1
                p1 = p1 + 1
                l2 = l2 + 1
            Next ic
        Next ii


        Dim ptr As IntPtr

        Dim sizeInBytes As Integer = Marshal.SizeOf(GetType(Byte)) * _pixelBuffer.Length

        ' The bitmap uses this block without copying it. That is why the pointer is kept in
        ' _gradientPtr and freed only when a later call replaces the bitmap.
        ptr = Marshal.AllocHGlobal(sizeInBytes)

        Marshal.Copy(_pixelBuffer, 0, ptr, _pixelBuffer.Length)

        ' Only indices are set here. For an indexed _sourcePixelFormat the colours come from the
        ' palette that DrawBMP_Paletter assigns afterwards.
        _paletteBitmap = New Bitmap(256, 50, 256, _sourcePixelFormat, ptr)

        ' The block behind the previous bitmap is released once the new bitmap replaces it, also
        ' in picPalette, which DrawBMP_Paletter may leave unset.
        If picPalette.Image IsNot Nothing Then picPalette.Image = _paletteBitmap
        If _gradientPtr <> IntPtr.Zero Then Marshal.FreeHGlobal(_gradientPtr)
        _gradientPtr = ptr


    End Sub


    ''' <summary>
    ''' Reads colour bytes back from PaletteCodec.LoadedFilePath and turns them into the palette of
    ''' _paletteBitmap. The result is shown in picPalette only when _anyChecked is set. On Error
    ''' Resume Next makes a failed open, read or index skip that statement and carry on, so table
    ''' entries can keep older values.
    ''' </summary>
    Public Sub DrawBMP_Paletter()

        Dim c As Short = 25
        Dim m As Int16 = 1049
        Dim a0 As Int16
        Dim jj As Int16 = 0
        Dim bt As Byte

        Dim x As Int16
        Dim y As Int16
        Dim v As Int16


        On Error Resume Next

        jj = 0

        Dim chanl2 As Int32 = FreeFile()

        FileOpen(chanl2, PaletteCodec.LoadedFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)


        ' FileGet positions are 1-based, and the file is read as four-byte groups from position
        ' 25: entry k takes red from 25 + 4k, green from 26 + 4k and blue from 27 + 4k. The red
        ' loop runs 25, 29 … 1049, which is 257 reads, while the green and blue loops make 256
        ' each.
        For i As Int16 = c To m Step 4

            FileGet(chanl2, bt, i)

            _redLookupTable(jj) = bt
            jj = jj + 1
        Next i

        jj = 0

        For i As Int16 = c + 1 To m - 3 Step 4

            FileGet(chanl2, bt, i)

            _greenLookupTable(jj) = bt
            jj = jj + 1
        Next i


        jj = 0

        For i As Int16 = c + 2 To m - 2 Step 4

            FileGet(chanl2, bt, i)

            _blueLookupTable(jj) = bt
            jj = jj + 1
        Next i

        FileClose(chanl2)


        ' ColorPalette has no public constructor, so a throwaway 1 by 1 bitmap of the same pixel
        ' format supplies one with a matching entry count. The copy it returns stays usable after
        ' the bitmap is disposed.
        Dim bm As Bitmap = New Bitmap(1, 1, _sourcePixelFormat)

        Dim pp2 As ColorPalette = bm.Palette

        bm.Dispose()

        ' Entries 0 to 255 are all filled from the lookup tables.
        For k2 As Integer = 0 To 255
            a0 = _redLookupTable(k2)

            x = a0

            v = _blueLookupTable(k2)
            y = _greenLookupTable(k2)

            ' Alpha is fixed at 255, and the table bytes go in as red, green and blue.
            pp2.Entries(k2) = Color.FromArgb(255, x, y, v)

        Next k2

        _colorPalette = pp2

        ' Bitmap.Palette hands out a copy, so the edited entries take effect only when a palette
        ' is assigned back, as here.
        _paletteBitmap.Palette = _colorPalette

        If _anyChecked Then
            Me.picPalette.Image = _paletteBitmap

            Me.picPalette.Refresh()

        End If


    End Sub

    ''' <summary>
    ''' Rewrites the palette file from the ticked channels. It requires the row 0 and row 15 flags
    ''' and at least one ticked box. Then it rebuilds the row tables, deletes LoadedFilePath, has
    ''' CurveWriter write the header and writes each active row through its own open file number.
    ''' </summary>
    Private Sub ProcessSelectedChannels()

        If PaletteCodec.ActiveFlags(0) = 0 Then

            StatusMessages.StatusText = My.Resources.Resource.ID_129
            Call StatusMessages.Show2()

            MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)

            _anyChecked = False

            Exit Sub

        End If

        If PaletteCodec.ActiveFlags(15) = 0 Then

            StatusMessages.StatusText = My.Resources.Resource.ID_129
            Call StatusMessages.Show2()

            MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)

            _anyChecked = False

            Exit Sub

        End If

        On Error GoTo Err1

        ' With no box ticked it clears _anyChecked and returns before any file is opened.
        If ChannelCheck1.Checked = False And ChannelCheck2.Checked = False And ChannelCheck3.Checked = False And ChannelCheck4.Checked = False And _
             ChannelCheck5.Checked = False And ChannelCheck6.Checked = False And ChannelCheck7.Checked = False And ChannelCheck8.Checked = False And _
             ChannelCheck9.Checked = False And ChannelCheck10.Checked = False And ChannelCheck11.Checked = False And ChannelCheck12.Checked = False And _
              ChannelCheck13.Checked = False And ChannelCheck14.Checked = False And ChannelCheck15.Checked = False And ChannelCheck16.Checked = False Then

            _anyChecked = False

            Exit Sub

        End If

        ClearUncheckedSwatches()

        Me.picPalette.Refresh()

        _isModified = True

        Call PaletteCodec.BuildRowTables()

        Call SyncCheckStates()

        If File.Exists(PaletteCodec.LoadedFilePath) Then Kill(PaletteCodec.LoadedFilePath)

        Me.picPalette.Refresh()

        Call CurveWriter.WriteHeaderBlock()

        Dim jj As Int16

        Dim chanl As Int32 = FreeFile()


        FileOpen(chanl, PaletteCodec.LoadedFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        PaletteCodec.OutputFileNumber = chanl

        ' Each of the 16 rows starts at its PaletteCodec.RowPositions entry. Only rows whose flag
        ' is exactly 1 are written, and their three targets are staged in PaletteCodec first.
        ' DoEvents keeps the window responsive; when run from HandleApplyClick, Button2 stays
        ' disabled meanwhile.
        For jj = 0 To 15


            System.Windows.Forms.Application.DoEvents()

            PaletteCodec.BaseOffset = PaletteCodec.RowPositions(jj)

            If PaletteCodec.ActiveFlags(jj) = 1 Then

                PaletteCodec.PrimaryTarget = PaletteCodec.PrimaryValues(jj)
                PaletteCodec.SecondaryTarget = PaletteCodec.SecondaryValues(jj)
                PaletteCodec.TertiaryTarget = PaletteCodec.TertiaryValues(jj)


                Call PaletteCodec.WriteRemainingChannels()

            End If

        Next jj

        ' Closing comes before DrawBMP_Paletter, which reopens this same path to read the colours
        ' back.
        FileClose(chanl)


        If _anyChecked Then

            Call CreateGradientBitmap()

            Call DrawBMP_Paletter()

        End If


        _isModified = True

        Me.picTransform.Invalidate()

' Success also falls through to this label; Err.Number is then 0, so no message is shown.
Err1:
        Dim errNo As Integer = Err.Number
        Dim errText As String = Err.Description

        FileClose(chanl)

        If errNo <> 0 Then MsgBox(errText, MsgBoxStyle.OkOnly)

    End Sub

    ''' <summary>
    ''' Same checks and rewrite as ProcessSelectedChannels, with three differences. A missing row-15
    ''' flag shows ID_131. Ticked boxes still end the call unless _anyChecked is already set. The
    ''' rows are written by PaletteCodec.WriteChannelsToFile. It sets no error handler, so errors
    ''' reach the caller's handler, Err2 when run from HandleApplyClick.
    ''' </summary>
    Private Sub ProcessChannelsWithPrompt()

        If PaletteCodec.ActiveFlags(0) = 0 Then

            StatusMessages.StatusText = My.Resources.Resource.ID_129
            Call StatusMessages.Show2()

            Dim result As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)


            _anyChecked = False

            Exit Sub

        End If

        If PaletteCodec.ActiveFlags(15) = 0 Then

            StatusMessages.StatusText = My.Resources.Resource.ID_131
            Call StatusMessages.Show2()

            Dim result As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)


            _anyChecked = False

            Exit Sub

        End If

        If ChannelCheck1.Checked = False And ChannelCheck2.Checked = False And ChannelCheck3.Checked = False And ChannelCheck4.Checked = False And _
             ChannelCheck5.Checked = False And ChannelCheck6.Checked = False And ChannelCheck7.Checked = False And ChannelCheck8.Checked = False And _
             ChannelCheck9.Checked = False And ChannelCheck10.Checked = False And ChannelCheck11.Checked = False And ChannelCheck12.Checked = False And _
              ChannelCheck13.Checked = False And ChannelCheck14.Checked = False And ChannelCheck15.Checked = False And ChannelCheck16.Checked = False Then

            _anyChecked = False

            Exit Sub

        Else

            If _anyChecked = False Then Exit Sub

        End If


        ClearUncheckedSwatches()

        Me.picPalette.Refresh()

        _isModified = True

        Call PaletteCodec.BuildRowTables()

        Call SyncCheckStates()

        If File.Exists(PaletteCodec.LoadedFilePath) Then Kill(PaletteCodec.LoadedFilePath)

        Call CurveWriter.WriteHeaderBlock()

        Call PaletteCodec.WriteChannelsToFile()

        Me.picPalette.Refresh()


        If _anyChecked Then

            Call CreateGradientBitmap()

            Call DrawBMP_Paletter()

        End If

        _isModified = True

        Me.picTransform.Invalidate()

    End Sub

    ''' <summary>
    ''' Button2 is disabled while the work runs, since ProcessSelectedChannels calls DoEvents and
    ''' could otherwise accept a second click. LoadedFilePath becomes PaletteCodec.ReservedText, so
    ''' this run writes and reads back that path rather than the one used at load.
    ''' </summary>
    Private Sub HandleApplyClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        On Error GoTo Err2

        Button2.Enabled = False

        Call PaletteCodec.BuildRowTables()

        PaletteCodec.LoadedFilePath = PaletteCodec.ReservedText

        ' A match with resource ID_128 takes the path driven by the check boxes alone. Any other
        ' text takes the variant that also requires _anyChecked.
        If cmbColorsAm.Text = My.Resources.Resource.ID_128 Then

            Call ProcessSelectedChannels()

        Else

            Call ProcessChannelsWithPrompt()

        End If

        Button1.Enabled = False

' Any error shows its message and ends the handler, and Button1 keeps its state.
Err2:
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.OkOnly)

        Button2.Enabled = True

    End Sub


    ''' <summary>
    ''' Once _isModified is set, draws sixteen half-transparent grey blocks as a staircase. The
    ''' width is split into 256 units, and block li spans ColumnSteps(li) of them after the previous
    ''' block. Its height grows by one sixteenth of the client height per block, measured up from
    ''' the bottom.
    ''' </summary>
    Private Sub OnTransformPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picTransform.Paint

        If Not _isModified Then Exit Sub

        Dim gr As Graphics = e.Graphics
        Dim picHi As Single = picTransform.ClientSize.Height
        Dim picWi As Single = picTransform.ClientSize.Width


        Dim rWi As Single = picWi / 256
        Dim vert As Single = picHi / 16


        gr.Clear(Color.White)

        Dim wx As Single = 0

        Dim x As Single = 0
        Dim li As Int16
        ' gi is an Int16, so each sum is rounded: a box 100 pixels high gives vert 6.25 and block
        ' heights 6, 12, 18 and so on up to 96.
        Dim gi As Int16 = vert

        For li = 0 To 15

            ' A box 512 pixels wide gives rWi 2, so a ColumnSteps value of 10 makes a block 20
            ' pixels wide.
            wx = rWi * PaletteCodec.ColumnSteps(li)

            gr.DrawRectangle(Pens.Black, x, picHi - gi, wx, gi)
            Using br As New SolidBrush(Color.FromArgb(127, Color.Gray))
                gr.FillRectangle(br, x, picHi - gi, wx, gi)
            End Using

            gi = gi + vert
            x = x + wx

        Next li

        ' The Graphics belongs to the paint event, so it is only dropped here, not disposed.
        gr = Nothing


    End Sub


    End Class
End Namespace
