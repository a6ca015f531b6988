' Builds a palette from sixteen color swatches, each paired with a check box, and passes the
' result into the shared EncoderState. LoadPaletteColors fills all sixteen swatches from
' PaletteCodec's three value arrays and checks every box. Unchecking a box puts picPen's image on
' that swatch and zeroes its ColumnUsed entry; ClearUncheckedSwatches later turns black any swatch
' that is checked again while its entry is still zero. The Button1 handler sets a color count,
' runs a processing step and copies the file at ActivePaletteFilePath to a chosen path. The
' btnCancel handler, when Button1 is enabled, moves a pending palette file into place, stores
' _colorIndex, _outputFilePath and _bitsPerEntry in EncoderState, redraws the selected slot on
' dlgPalette and closes the form.
Imports App

Namespace PelmeLin
Partial Public Class dlgCreatePalette
    Inherits System.Windows.Forms.Form

#Region "Variables"


#End Region

    ''' <summary>
    ''' Runs when btnCancel is clicked. The steps run in a fixed order: file move, EncoderState
    ''' update, parent refresh, slot redraw, local redraw, then close.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click


        ' When Button1 is disabled, the form closes at once and EncoderState, the palette files
        ' and every view are left untouched.
        If Button1.Enabled = False Then
            Me.Close()
            Exit Sub
        End If

        ' The file at _paletteFilePath is moved only if it exists: it is copied onto
        ' ActivePaletteFilePath, then deleted by Kill. If it does not exist, the active file is
        ' left as it is, but the lines below still point ActivePaletteFilePath at _outputFilePath.
        If IO.File.Exists(_paletteFilePath) Then
            ' IO.File.Copy without an overwrite flag throws an IOException when the target exists,
            ' so any file already at ActivePaletteFilePath is deleted first.
            If IO.File.Exists(EncoderState.ActivePaletteFilePath) Then Kill(EncoderState.ActivePaletteFilePath)
            IO.File.Copy(_paletteFilePath, EncoderState.ActivePaletteFilePath)
            ' Because the source is deleted after the copy, a later run finds no file at
            ' _paletteFilePath and skips the move unless a file has been written there again.
            Kill(_paletteFilePath)
        End If
        ' PaletteColorCount receives _bitsPerEntry here. Any 16 or 256 that an export left in PaletteColorCount
        ' earlier is overwritten.
        EncoderState.PaletteTransform = _colorIndex
        ' This must stay after the copy above, which still uses the previous value of ActivePaletteFilePath as
        ' its target; assigning earlier would copy the palette file onto _outputFilePath instead.
        EncoderState.ActivePaletteFilePath = _outputFilePath
        EncoderState.PaletteColorCount = _bitsPerEntry

        ' This runs after EncoderState already holds the new transform, path and count, so
        ' anything RefreshParentForms reads sees the new values.
        RefreshParentForms()

        ' Only the branch equal to SelectedPaletteSlot runs; each one sets SelectedPaletteName from its own field before
        ' drawing. For a value outside 1 to 8, no view is redrawn and SelectedPaletteName keeps its previous
        ' value.
        If EncoderState.SelectedPaletteSlot = 1 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer1Name
            ' My.Forms.dlgPalette is the project's default instance of that form, created on first
            ' access if none exists. The slot redraw therefore goes to that instance only.
            My.Forms.dlgPalette.DrawBMP_Paletter_1()
        End If
        If EncoderState.SelectedPaletteSlot = 2 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer2Name
            My.Forms.dlgPalette.DrawBMP_Paletter_2()
        End If
        If EncoderState.SelectedPaletteSlot = 3 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer3Name
            My.Forms.dlgPalette.DrawBMP_Paletter_3()
        End If
        If EncoderState.SelectedPaletteSlot = 4 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer4Name
            My.Forms.dlgPalette.DrawBMP_Paletter_4()
        End If
        If EncoderState.SelectedPaletteSlot = 5 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer5Name
            My.Forms.dlgPalette.DrawBMP_Paletter_5()
        End If
        If EncoderState.SelectedPaletteSlot = 6 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer6Name
            My.Forms.dlgPalette.DrawBMP_Paletter_6()
        End If
        If EncoderState.SelectedPaletteSlot = 7 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer7Name
            My.Forms.dlgPalette.DrawBMP_Paletter_7()
        End If
        If EncoderState.SelectedPaletteSlot = 8 Then
            EncoderState.SelectedPaletteName = EncoderState.PaletteLayer8Name
            My.Forms.dlgPalette.DrawBMP_Paletter_8()
        End If


        ' The gradient bitmap is rebuilt before DrawBMP_Paletter runs, and the two Invalidate
        ' calls below then queue repaints of picPalette and picTransform.
        CreateGradientBitmap()
        DrawBMP_Paletter()


        picPalette.Invalidate()
        picTransform.Invalidate()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads entries 0 to 15 of each of PaletteCodec's three value arrays after ReadPaletteData, so
    ''' each array needs at least sixteen entries. The three-argument Color.FromArgb takes them as
    ''' red, green and blue and throws ArgumentException for any value outside 0 to 255.
    ''' </summary>
    Private Sub LoadPaletteColors()

        PaletteCodec.ReadPaletteData()

        _isModified = True

        ' Swatch N takes index N minus 1; for example, PaletteSwatch1 uses PrimaryValues(0),
        ' SecondaryValues(0) and TertiaryValues(0). Checking the box afterwards does not blank the
        ' swatch, because the CheckedChanged handlers act only on unchecking, so the color just
        ' set stays.
        PaletteSwatch1.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(0), PaletteCodec.SecondaryValues(0), PaletteCodec.TertiaryValues(0))
        ' Checking the box does not set ColumnUsed(0) again, so a zero left there by an earlier
        ' uncheck is still there after this method.
        ChannelCheck1.Checked = True
        PaletteSwatch2.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(1), PaletteCodec.SecondaryValues(1), PaletteCodec.TertiaryValues(1))
        ChannelCheck2.Checked = True
        PaletteSwatch3.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(2), PaletteCodec.SecondaryValues(2), PaletteCodec.TertiaryValues(2))
        ChannelCheck3.Checked = True
        PaletteSwatch4.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(3), PaletteCodec.SecondaryValues(3), PaletteCodec.TertiaryValues(3))
        ChannelCheck4.Checked = True
        PaletteSwatch5.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(4), PaletteCodec.SecondaryValues(4), PaletteCodec.TertiaryValues(4))
        ChannelCheck5.Checked = True
        PaletteSwatch6.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(5), PaletteCodec.SecondaryValues(5), PaletteCodec.TertiaryValues(5))
        ChannelCheck6.Checked = True
        PaletteSwatch7.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(6), PaletteCodec.SecondaryValues(6), PaletteCodec.TertiaryValues(6))
        ChannelCheck7.Checked = True
        PaletteSwatch8.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(7), PaletteCodec.SecondaryValues(7), PaletteCodec.TertiaryValues(7))
        ChannelCheck8.Checked = True
        PaletteSwatch9.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(8), PaletteCodec.SecondaryValues(8), PaletteCodec.TertiaryValues(8))
        ChannelCheck9.Checked = True
        PaletteSwatch10.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(9), PaletteCodec.SecondaryValues(9), PaletteCodec.TertiaryValues(9))
        ChannelCheck10.Checked = True
        PaletteSwatch11.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(10), PaletteCodec.SecondaryValues(10), PaletteCodec.TertiaryValues(10))
        ChannelCheck11.Checked = True
        PaletteSwatch12.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(11), PaletteCodec.SecondaryValues(11), PaletteCodec.TertiaryValues(11))
        ChannelCheck12.Checked = True
        PaletteSwatch13.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(12), PaletteCodec.SecondaryValues(12), PaletteCodec.TertiaryValues(12))
        ChannelCheck13.Checked = True
        PaletteSwatch14.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(13), PaletteCodec.SecondaryValues(13), PaletteCodec.TertiaryValues(13))
        ChannelCheck14.Checked = True
        PaletteSwatch15.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(14), PaletteCodec.SecondaryValues(14), PaletteCodec.TertiaryValues(14))
        ChannelCheck15.Checked = True
        PaletteSwatch16.BackColor = Color.FromArgb(PaletteCodec.PrimaryValues(15), PaletteCodec.SecondaryValues(15), PaletteCodec.TertiaryValues(15))
        ChannelCheck16.Checked = True


        ' _anyChecked is set true because all sixteen boxes were just checked above.
        _anyChecked = True
        ' Unlike the btnCancel handler, this path invalidates only picTransform, not picPalette.
        CreateGradientBitmap()

        DrawBMP_Paletter()


        picTransform.Invalidate()
    End Sub

#Region "Check Change"

    ''' <summary>
    ''' Acts only on unchecking: the swatch shows picPen's image over the form's own BackColor, and
    ''' ColumnUsed(0) is set to 0. Checking the box again restores neither the color nor ColumnUsed.
    ''' </summary>
    Private Sub OnChannelCheck1Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck1.CheckedChanged
        If Not ChannelCheck1.Checked Then
            PaletteSwatch1.Image = picPen.Image
            PaletteSwatch1.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(0) = 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the first handler: ChannelCheckN always maps to PaletteSwatchN and
    ''' ColumnUsed(N - 1), which is index 1 here.
    ''' </summary>
    Private Sub OnChannelCheck2Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck2.CheckedChanged

        If Not ChannelCheck2.Checked Then
            PaletteSwatch2.Image = picPen.Image
            PaletteSwatch2.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(1) = 0
        End If
    End Sub

    Private Sub OnChannelCheck3Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck3.CheckedChanged

        If Not ChannelCheck3.Checked Then
            PaletteSwatch3.Image = picPen.Image
            PaletteSwatch3.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(2) = 0
        End If
    End Sub

    Private Sub OnChannelCheck4Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck4.CheckedChanged
        If Not ChannelCheck4.Checked Then
            PaletteSwatch4.Image = picPen.Image
            PaletteSwatch4.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(3) = 0
        End If
    End Sub

    Private Sub OnChannelCheck5Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck5.CheckedChanged
        If Not ChannelCheck5.Checked Then
            PaletteSwatch5.Image = picPen.Image
            PaletteSwatch5.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(4) = 0
        End If
    End Sub

    Private Sub OnChannelCheck6Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck6.CheckedChanged
        If Not ChannelCheck6.Checked Then
            PaletteSwatch6.Image = picPen.Image
            PaletteSwatch6.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(5) = 0
        End If
    End Sub

    Private Sub OnChannelCheck7Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck7.CheckedChanged
        If Not ChannelCheck7.Checked Then
            PaletteSwatch7.Image = picPen.Image
            PaletteSwatch7.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(6) = 0
        End If
    End Sub

    Private Sub OnChannelCheck8Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck8.CheckedChanged
        If Not ChannelCheck8.Checked Then
            PaletteSwatch8.Image = picPen.Image
            PaletteSwatch8.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(7) = 0
        End If
    End Sub

    Private Sub OnChannelCheck9Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck9.CheckedChanged
        If Not ChannelCheck9.Checked Then
            PaletteSwatch9.Image = picPen.Image
            PaletteSwatch9.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(8) = 0
        End If
    End Sub

    Private Sub OnChannelCheck10Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck10.CheckedChanged
        If Not ChannelCheck10.Checked Then
            PaletteSwatch10.Image = picPen.Image
            PaletteSwatch10.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(9) = 0
        End If
    End Sub

    Private Sub OnChannelCheck11Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck11.CheckedChanged
        If Not ChannelCheck11.Checked Then
            PaletteSwatch11.Image = picPen.Image
            PaletteSwatch11.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(10) = 0
        End If
    End Sub

    Private Sub OnChannelCheck12Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck12.CheckedChanged
        If Not ChannelCheck12.Checked Then
            PaletteSwatch12.Image = picPen.Image
            PaletteSwatch12.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(11) = 0
        End If
    End Sub

    Private Sub OnChannelCheck13Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck13.CheckedChanged
        If Not ChannelCheck13.Checked Then
            PaletteSwatch13.Image = picPen.Image
            PaletteSwatch13.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(12) = 0
        End If
    End Sub

    Private Sub OnChannelCheck14Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck14.CheckedChanged
        If Not ChannelCheck14.Checked Then
            PaletteSwatch14.Image = picPen.Image
            PaletteSwatch14.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(13) = 0
        End If
    End Sub

    Private Sub OnChannelCheck15Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck15.CheckedChanged
        If Not ChannelCheck15.Checked Then
            PaletteSwatch15.Image = picPen.Image
            PaletteSwatch15.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(14) = 0
        End If
    End Sub

    ''' <summary>
    ''' The last handler writes ColumnUsed(15), so ColumnUsed must hold sixteen entries, indices 0
    ''' to 15.
    ''' </summary>
    Private Sub OnChannelCheck16Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck16.CheckedChanged
        If Not ChannelCheck16.Checked Then
            PaletteSwatch16.Image = picPen.Image
            PaletteSwatch16.BackColor = Me.BackColor
            PaletteCodec.ColumnUsed(15) = 0
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Turns a swatch plain black, with any image removed, when its box is checked while its
    ''' ColumnUsed entry is 0. Example: unchecking ChannelCheck5 puts picPen's image on
    ''' PaletteSwatch5 and sets ColumnUsed(4) to 0; after the box is checked again, this method
    ''' shows PaletteSwatch5 as black. Unchecked boxes, and entries that are not 0, are left alone.
    ''' </summary>
    Private Sub ClearUncheckedSwatches()

        If ChannelCheck1.Checked = True And PaletteCodec.ColumnUsed(0) = 0 Then
            PaletteSwatch1.Image = Nothing
            PaletteSwatch1.BackColor = Color.Black
        End If
        If ChannelCheck2.Checked = True And PaletteCodec.ColumnUsed(1) = 0 Then
            PaletteSwatch2.Image = Nothing
            PaletteSwatch2.BackColor = Color.Black
        End If
        If ChannelCheck3.Checked = True And PaletteCodec.ColumnUsed(2) = 0 Then
            PaletteSwatch3.Image = Nothing
            PaletteSwatch3.BackColor = Color.Black
        End If
        If ChannelCheck4.Checked = True And PaletteCodec.ColumnUsed(3) = 0 Then
            PaletteSwatch4.Image = Nothing
            PaletteSwatch4.BackColor = Color.Black
        End If
        If ChannelCheck5.Checked = True And PaletteCodec.ColumnUsed(4) = 0 Then
            PaletteSwatch5.Image = Nothing
            PaletteSwatch5.BackColor = Color.Black
        End If
        If ChannelCheck6.Checked = True And PaletteCodec.ColumnUsed(5) = 0 Then
            PaletteSwatch6.Image = Nothing
            PaletteSwatch6.BackColor = Color.Black
        End If
        If ChannelCheck7.Checked = True And PaletteCodec.ColumnUsed(6) = 0 Then
            PaletteSwatch7.Image = Nothing
            PaletteSwatch7.BackColor = Color.Black
        End If
        If ChannelCheck8.Checked = True And PaletteCodec.ColumnUsed(7) = 0 Then
            PaletteSwatch8.Image = Nothing
            PaletteSwatch8.BackColor = Color.Black
        End If
        If ChannelCheck9.Checked = True And PaletteCodec.ColumnUsed(8) = 0 Then
            PaletteSwatch9.Image = Nothing
            PaletteSwatch9.BackColor = Color.Black
        End If
        If ChannelCheck10.Checked = True And PaletteCodec.ColumnUsed(9) = 0 Then
            PaletteSwatch10.Image = Nothing
            PaletteSwatch10.BackColor = Color.Black
        End If
        If ChannelCheck11.Checked = True And PaletteCodec.ColumnUsed(10) = 0 Then
            PaletteSwatch11.Image = Nothing
            PaletteSwatch11.BackColor = Color.Black
        End If
        If ChannelCheck12.Checked = True And PaletteCodec.ColumnUsed(11) = 0 Then
            PaletteSwatch12.Image = Nothing
            PaletteSwatch12.BackColor = Color.Black
        End If
        If ChannelCheck13.Checked = True And PaletteCodec.ColumnUsed(12) = 0 Then
            PaletteSwatch13.Image = Nothing
            PaletteSwatch13.BackColor = Color.Black
        End If
        If ChannelCheck14.Checked = True And PaletteCodec.ColumnUsed(13) = 0 Then
            PaletteSwatch14.Image = Nothing
            PaletteSwatch14.BackColor = Color.Black
        End If
        If ChannelCheck15.Checked = True And PaletteCodec.ColumnUsed(14) = 0 Then
            PaletteSwatch15.Image = Nothing
            PaletteSwatch15.BackColor = Color.Black
        End If
        If ChannelCheck16.Checked = True And PaletteCodec.ColumnUsed(15) = 0 Then
            PaletteSwatch16.Image = Nothing
            PaletteSwatch16.BackColor = Color.Black
        End If

    End Sub


    Private Sub picTransform_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picTransform.Click


    End Sub

    Private Sub dlgCreatePalette_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub


    ''' <summary>
    ''' Sets the Text of each control whose Tag contains Kol~. The Tag goes into StatusText, Show2
    ''' runs, and Value2 becomes the control's text. Only direct children in Me.Controls are
    ''' visited, so controls nested inside containers are not reached.
    ''' </summary>
    Private Sub ApplyTaggedControlText()


        Dim MyKey As String
        Dim MyCtrl As Control

        For Each MyCtrl In Me.Controls
            ' Once reached, On Error Resume Next stays in effect for the rest of the procedure. An
            ' error on one control, such as a Tag that does not convert to String, continues at
            ' the next statement instead of stopping the loop.
            On Error Resume Next
            MyKey = MyCtrl.Tag
            ' Controls with no Tag or an empty Tag are skipped.
            If MyKey = vbNullString Then
                Continue For
            End If
            ' Contains is case-sensitive and matches Kol~ anywhere in the Tag.
            If MyKey.Contains("Kol~") Then
                ' The whole Tag, not only the part after Kol~, is passed as StatusText.
                StatusMessages.StatusText = DirectCast(MyCtrl, Object).Tag
                StatusMessages.Show2()
                MyCtrl.Text = StatusMessages.Value2
            End If

        Next

    End Sub

    ''' <summary>
    ''' Clears both new-palette fields before opening the default dlgCreatePalette instance modally;
    ''' ShowDialog blocks until that form closes. With no Handles clause, this Sub runs only if it
    ''' is attached with AddHandler or called directly.
    ''' </summary>
    Private Sub OpenPaletteEditor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        EncoderState.NewPaletteFilePath = ""
        EncoderState.NewPaletteFileName = ""
        My.Forms.dlgCreatePalette.ShowDialog()

    End Sub

    Private Sub ExportPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim Result As DialogResult

        ' A single filter entry accepts all three extensions together.
        SaveDialog.Filter = "Palette(*.act, *.pal, *.mpl)|*.act; *.pal; *.mpl"
        ' Resetting FileName first means a cancelled dialog leaves it empty, so the check below
        ' skips the export instead of reusing a name from an earlier save.
        SaveDialog.FileName = ""
        Result = SaveDialog.ShowDialog()

        If SaveDialog.FileName <> "" Then
            ' The match is exact, including the trailing space: "16 " selects 16 colors and
            ' ProcessSelectedChannels. Any other text, including "16" without the space, selects
            ' 256 and ProcessChannelsWithPrompt.
            If cmbColorsAm.Text = "16 " Then
                EncoderState.PaletteColorCount = 16
                ProcessSelectedChannels()
            Else
                EncoderState.PaletteColorCount = 256
                ProcessChannelsWithPrompt()
            End If

            ' This copies whatever file ActivePaletteFilePath names after the processing call above, so the
            ' processing must run before the copy.
            FileCopy(EncoderState.ActivePaletteFilePath, SaveDialog.FileName)
        End If

    End Sub
End Class
End Namespace
