' Lets the user pick a colour for each of ten palette swatches in the create-palette dialog and
' write it into the shared App.PaletteCodec tables. Swatch N writes to slot N-1 of the
' PrimaryValues, SecondaryValues and TertiaryValues byte arrays, which get the red, green and blue
' parts. It also sets ColumnUsed(N-1) to 1, ticks ChannelCheckN and calls SyncCheckStates. The
' fields _redLevel, _greenLevel and _blueLevel are shared by all ten handlers and hold the last
' accepted colour. Every handler sinks its swatch's border while the colour dialog is open and
' restores it afterwards.
Namespace PelmeLin
Partial Public Class dlgCreatePalette
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles a click on the first swatch, which maps to slot 0. It is the only handler that also
    ''' writes RowStartOffsets.
    ''' </summary>
    Private Sub PickPalette1Color(sender As Object, e As EventArgs) Handles PaletteSwatch1.Click
        ' The sunken border marks which swatch the open dialog belongs to.
        PaletteSwatch1.BorderStyle = BorderStyle.Fixed3D
        ' On Cancel or any result other than OK, the codec, check box and swatch stay as they
        ' were, and only the border is reset.
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            ' FromArgb with three arguments gives an opaque colour, with alpha 255, so the swatch
            ' matches what the codec stores.
            PaletteSwatch1.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            ' CByte cannot overflow here, because each level comes from a Color byte in the range
            ' 0 to 255.
            App.PaletteCodec.PrimaryValues(0) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(0) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(0) = CByte(_blueLevel)
            ChannelCheck1.Checked = True
            ' Slot 0's row start offset is set to 25 on every accepted pick, and no other swatch
            ' handler writes RowStartOffsets.
            App.PaletteCodec.RowStartOffsets(0) = 25
            ' Runs after ChannelCheck1 is ticked, so it sees the new checked state.
            SyncCheckStates()
            ' Clearing the image lets the new BackColor show through the swatch.
            PaletteSwatch1.Image = Nothing
            ' Marks slot 0 as used only after its colour bytes are written. A cancelled pick never
            ' sets this flag.
            App.PaletteCodec.ColumnUsed(0) = 1
        End If
        ' Runs on both the OK path and the cancel path, so the border always returns to its normal
        ' single line.
        PaletteSwatch1.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Same flow as the first swatch but for slot 1, and without the RowStartOffsets write.
    ''' </summary>
    Private Sub PickPalette2Color(sender As Object, e As EventArgs) Handles PaletteSwatch2.Click
        PaletteSwatch2.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch2.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            ' The slot index is the swatch number minus one, so swatch 2 writes index 1 of each of
            ' the three arrays.
            App.PaletteCodec.PrimaryValues(1) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(1) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(1) = CByte(_blueLevel)
            ChannelCheck2.Checked = True
            SyncCheckStates()
            PaletteSwatch2.Image = Nothing
            App.PaletteCodec.ColumnUsed(1) = 1
        End If
        PaletteSwatch2.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Example: picking (255, 128, 0) on swatch 3 stores 255, 128 and 0 at index 2 of the three
    ''' arrays and sets ColumnUsed(2) to 1.
    ''' </summary>
    Private Sub PickPalette3Color(sender As Object, e As EventArgs) Handles PaletteSwatch3.Click
        PaletteSwatch3.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch3.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(2) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(2) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(2) = CByte(_blueLevel)
            ChannelCheck3.Checked = True
            SyncCheckStates()
            PaletteSwatch3.Image = Nothing
            App.PaletteCodec.ColumnUsed(2) = 1
        End If
        PaletteSwatch3.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Slot 3. Its check box and its ColumnUsed flag are changed together, only when OK is pressed.
    ''' </summary>
    Private Sub PickPalette4Color(sender As Object, e As EventArgs) Handles PaletteSwatch4.Click
        PaletteSwatch4.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch4.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(3) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(3) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(3) = CByte(_blueLevel)
            ChannelCheck4.Checked = True
            SyncCheckStates()
            PaletteSwatch4.Image = Nothing
            App.PaletteCodec.ColumnUsed(3) = 1
        End If
        PaletteSwatch4.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub PickPalette5Color(sender As Object, e As EventArgs) Handles PaletteSwatch5.Click
        PaletteSwatch5.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            ' These shared fields are overwritten by whichever swatch was picked last, so they
            ' hold only the most recent colour.
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch5.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(4) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(4) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(4) = CByte(_blueLevel)
            ChannelCheck5.Checked = True
            SyncCheckStates()
            PaletteSwatch5.Image = Nothing
            App.PaletteCodec.ColumnUsed(4) = 1
        End If
        PaletteSwatch5.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Slot 5. The order is the same as in the other handlers: codec bytes, check box,
    ''' SyncCheckStates, image, then the used flag.
    ''' </summary>
    Private Sub PickPalette6Color(sender As Object, e As EventArgs) Handles PaletteSwatch6.Click
        PaletteSwatch6.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch6.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(5) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(5) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(5) = CByte(_blueLevel)
            ChannelCheck6.Checked = True
            SyncCheckStates()
            PaletteSwatch6.Image = Nothing
            App.PaletteCodec.ColumnUsed(5) = 1
        End If
        PaletteSwatch6.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Slot 6. Picking the same colour again rewrites identical bytes and leaves the flag at 1.
    ''' </summary>
    Private Sub PickPalette7Color(sender As Object, e As EventArgs) Handles PaletteSwatch7.Click
        PaletteSwatch7.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch7.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(6) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(6) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(6) = CByte(_blueLevel)
            ChannelCheck7.Checked = True
            SyncCheckStates()
            PaletteSwatch7.Image = Nothing
            App.PaletteCodec.ColumnUsed(6) = 1
        End If
        PaletteSwatch7.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Slot 7, following the same pattern as the other handlers.
    ''' </summary>
    Private Sub PickPalette8Color(sender As Object, e As EventArgs) Handles PaletteSwatch8.Click
        PaletteSwatch8.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch8.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(7) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(7) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(7) = CByte(_blueLevel)
            ChannelCheck8.Checked = True
            SyncCheckStates()
            PaletteSwatch8.Image = Nothing
            App.PaletteCodec.ColumnUsed(7) = 1
        End If
        PaletteSwatch8.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Slot 8, following the same pattern as the other handlers.
    ''' </summary>
    Private Sub PickPalette9Color(sender As Object, e As EventArgs) Handles PaletteSwatch9.Click
        PaletteSwatch9.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch9.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(8) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(8) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(8) = CByte(_blueLevel)
            ChannelCheck9.Checked = True
            SyncCheckStates()
            PaletteSwatch9.Image = Nothing
            App.PaletteCodec.ColumnUsed(8) = 1
        End If
        PaletteSwatch9.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' The tenth swatch writes index 9, so every codec array used here must hold at least ten
    ''' elements.
    ''' </summary>
    Private Sub PickPalette10Color(sender As Object, e As EventArgs) Handles PaletteSwatch10.Click
        PaletteSwatch10.BorderStyle = BorderStyle.Fixed3D
        If ColorSelector.ShowDialog() = DialogResult.OK Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            PaletteSwatch10.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(9) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(9) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(9) = CByte(_blueLevel)
            ChannelCheck10.Checked = True
            SyncCheckStates()
            PaletteSwatch10.Image = Nothing
            App.PaletteCodec.ColumnUsed(9) = 1
        End If
        ' Restores the tenth swatch's border whatever the dialog returned.
        PaletteSwatch10.BorderStyle = BorderStyle.FixedSingle
    End Sub

End Class
End Namespace
