' Lets the user pick colors for palette swatches 11 through 16 and keeps the shared palette state
' in App.PaletteCodec in step with the dialog's check boxes. Each swatch click opens
' ColorSelector, and on OK the chosen red, green and blue go into the form fields _redLevel,
' _greenLevel and _blueLevel. From there they go into the codec's three value arrays at the
' swatch's zero-based slot. The handler then ticks the matching channel check box and calls
' SyncCheckStates, which rebuilds ActiveFlags and the checked count from all sixteen boxes and
' asks picPalette to repaint. Swatch n always maps to array index n - 1.
Option Explicit On
Option Strict On

Namespace PelmeLin
Partial Public Class dlgCreatePalette
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The six handlers here differ only in control names and the index they write; swatch 11 uses
    ''' index 10 in every codec array, so a change to one handler should be carried to the others
    ''' with their own index.
    ''' </summary>
    Private Sub OnSwatch11Click(ByVal sender As Object, ByVal e As EventArgs) Handles PaletteSwatch11.Click
        'add individual colors
        Me.PaletteSwatch11.BorderStyle = BorderStyle.Fixed3D
        ' The sunken Fixed3D border marks the swatch being edited while the modal dialog is open,
        ' and it is restored after the If whether the user picks OK or cancels.
        If (ColorSelector.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            ' These level fields are shared by every swatch handler, so after any OK they hold the
            ' most recently chosen color.
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            ' The three-argument FromArgb sets alpha to 255, so the swatch always shows the picked
            ' color fully opaque.
            Me.PaletteSwatch11.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            ' Index 10 is this swatch's slot; for a pick of red 200, green 40, blue 0,
            ' PrimaryValues(10) becomes 200, SecondaryValues(10) 40 and TertiaryValues(10) 0.
            App.PaletteCodec.PrimaryValues(10) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(10) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(10) = CByte(_blueLevel)
            ' The box is ticked before SyncCheckStates runs so that the newly colored swatch is
            ' counted and flagged active in the rebuilt ActiveFlags.
            Me.ChannelCheck11.Checked = True
            SyncCheckStates()
            ' A control's Image is drawn over its BackColor, so clearing it lets the new color
            ' show.
            Me.PaletteSwatch11.Image = Nothing
            ' ColumnUsed is set only on OK; cancelling leaves this slot's used marker, colors and
            ' check box as they were.
            App.PaletteCodec.ColumnUsed(10) = 1
        End If
        Me.PaletteSwatch11.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Same sequence as the swatch 11 handler, writing slot 11.
    ''' </summary>
    Private Sub OnSwatch12Click(ByVal sender As Object, ByVal e As EventArgs) Handles PaletteSwatch12.Click
        'add individual colors
        Me.PaletteSwatch12.BorderStyle = BorderStyle.Fixed3D
        If (ColorSelector.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            Me.PaletteSwatch12.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(11) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(11) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(11) = CByte(_blueLevel)
            Me.ChannelCheck12.Checked = True
            SyncCheckStates()
            Me.PaletteSwatch12.Image = Nothing
            App.PaletteCodec.ColumnUsed(11) = 1
        End If
        Me.PaletteSwatch12.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub OnSwatch13Click(ByVal sender As Object, ByVal e As EventArgs) Handles PaletteSwatch13.Click
        'add individual colors
        Me.PaletteSwatch13.BorderStyle = BorderStyle.Fixed3D
        If (ColorSelector.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            Me.PaletteSwatch13.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(12) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(12) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(12) = CByte(_blueLevel)
            Me.ChannelCheck13.Checked = True
            SyncCheckStates()
            Me.PaletteSwatch13.Image = Nothing
            App.PaletteCodec.ColumnUsed(12) = 1
        End If
        Me.PaletteSwatch13.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub OnSwatch14Click(ByVal sender As Object, ByVal e As EventArgs) Handles PaletteSwatch14.Click
        'add individual colors
        Me.PaletteSwatch14.BorderStyle = BorderStyle.Fixed3D
        If (ColorSelector.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            Me.PaletteSwatch14.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(13) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(13) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(13) = CByte(_blueLevel)
            Me.ChannelCheck14.Checked = True
            SyncCheckStates()
            Me.PaletteSwatch14.Image = Nothing
            App.PaletteCodec.ColumnUsed(13) = 1
        End If
        Me.PaletteSwatch14.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub OnSwatch15Click(ByVal sender As Object, ByVal e As EventArgs) Handles PaletteSwatch15.Click
        'add individual colors
        Me.PaletteSwatch15.BorderStyle = BorderStyle.Fixed3D
        If (ColorSelector.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            Me.PaletteSwatch15.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(14) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(14) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(14) = CByte(_blueLevel)
            Me.ChannelCheck15.Checked = True
            SyncCheckStates()
            Me.PaletteSwatch15.Image = Nothing
            App.PaletteCodec.ColumnUsed(14) = 1
        End If
        Me.PaletteSwatch15.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Slot 15 is the highest index that SyncCheckStates fills from a check box.
    ''' </summary>
    Private Sub OnSwatch16Click(ByVal sender As Object, ByVal e As EventArgs) Handles PaletteSwatch16.Click
        'add individual colors
        Me.PaletteSwatch16.BorderStyle = BorderStyle.Fixed3D
        If (ColorSelector.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            _redLevel = ColorSelector.Color.R
            _greenLevel = ColorSelector.Color.G
            _blueLevel = ColorSelector.Color.B
            Me.PaletteSwatch16.BackColor = Color.FromArgb(_redLevel, _greenLevel, _blueLevel)
            App.PaletteCodec.PrimaryValues(15) = CByte(_redLevel)
            App.PaletteCodec.SecondaryValues(15) = CByte(_greenLevel)
            App.PaletteCodec.TertiaryValues(15) = CByte(_blueLevel)
            Me.ChannelCheck16.Checked = True
            SyncCheckStates()
            Me.PaletteSwatch16.Image = Nothing
            App.PaletteCodec.ColumnUsed(15) = 1
        End If
        Me.PaletteSwatch16.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' Called after every swatch pick; it reads all sixteen ChannelCheck boxes, not only the one
    ''' that changed, so the flags and count reflect the whole dialog at the moment of the call.
    ''' </summary>
    Private Sub SyncCheckStates()
        'this routine will set the active values for painting the panels and will count them
        ReDim App.PaletteCodec.ActiveFlags(16)
        ' The count restarts at zero each call and ends between 0 and 16; for example, with boxes
        ' 1, 11 and 13 ticked it ends at 3, and ActiveFlags holds 1 at indices 0, 10 and 12 and 0
        ' elsewhere.
        _checkedCount = 0
        ' Box n maps to ActiveFlags(n - 1), matching the codec indices the swatch handlers use.
        If ChannelCheck1.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(0) = 1
            ' This routine only ever sets _anyChecked to True and never sets it to False, so its
            ' value after a call also depends on earlier calls.
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(0) = 0
        End If
        If ChannelCheck2.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(1) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(1) = 0
        End If
        If ChannelCheck3.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(2) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(2) = 0
        End If
        If ChannelCheck4.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(3) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(3) = 0
        End If
        If ChannelCheck5.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(4) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(4) = 0
        End If
        If ChannelCheck6.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(5) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(5) = 0
        End If
        If ChannelCheck7.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(6) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(6) = 0
        End If
        If ChannelCheck8.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(7) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(7) = 0
        End If
        If ChannelCheck9.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(8) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(8) = 0
        End If
        If ChannelCheck10.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(9) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(9) = 0
        End If
        If ChannelCheck11.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(10) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(10) = 0
        End If
        If ChannelCheck12.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(11) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(11) = 0
        End If
        If ChannelCheck13.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(12) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(12) = 0
        End If
        If ChannelCheck14.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(13) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(13) = 0
        End If
        If ChannelCheck15.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(14) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(14) = 0
        End If
        If ChannelCheck16.Checked = True Then
            _checkedCount = CShort(_checkedCount + 1)
            App.PaletteCodec.ActiveFlags(15) = 1
            _anyChecked = True
        Else
            App.PaletteCodec.ActiveFlags(15) = 0
        End If
        ' Invalidate only queues a repaint of picPalette; it comes after every flag is written so
        ' the next paint reads the complete new ActiveFlags array.
        Me.picPalette.Invalidate()
    End Sub

End Class
End Namespace
