' Runs the palette-creation dialog. Its controls store a transform code and a colour count in
' EncoderState, and the OK button turns those choices into a written palette. OnOkClicked builds
' the row tables, points PaletteCodec.LoadedFilePath at ReservedText and processes the channels
' along the 16- or 256-colour path that the combo text picks. It then refreshes the active scan
' window, and only after that writes the header block and the channel data. SaveNewPalette and
' SaveEditPalette copy the loaded palette file to NewPaletteFilePath and bind it to the slot in
' SelectedPaletteSlot (1 to 8). All state shared across windows passes through the EncoderState
' and PaletteCodec members, and RefreshParentForms is where this dialog pushes
' ActivePaletteFilePath into the parent window.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports MathLibX
Imports System.Math
Imports App

Namespace PelmeLin
Partial Public Class dlgCreatePalette
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every selection change of cmbTransform. The code stored here is what OnOkClicked
    ''' later shows in dlgPalette's status label.
    ''' </summary>
    Private Sub OnTransformChanged(
                                      ByVal Sender As System.Object,
                                      ByVal e As System.EventArgs) _
         Handles cmbTransform.SelectedIndexChanged
        ' Each transform name must match the combo item text exactly and maps to a code from 0 to
        ' 7; text matching none of them leaves PaletteTransform at its previous value.
        If cmbTransform.Text = "Качество" Then EncoderState.PaletteTransform = 0
        If cmbTransform.Text = "Яркость" Then EncoderState.PaletteTransform = 1
        If cmbTransform.Text = "Насыщенность" Then EncoderState.PaletteTransform = 2
        If cmbTransform.Text = "Тон" Then EncoderState.PaletteTransform = 3
        If cmbTransform.Text = "Интенс. красного" Then EncoderState.PaletteTransform = 4
        If cmbTransform.Text = "Интенс. зеленого" Then EncoderState.PaletteTransform = 5
        If cmbTransform.Text = "Интенс. синего" Then EncoderState.PaletteTransform = 6
        If cmbTransform.Text = "Определение границ" Then EncoderState.PaletteTransform = 7
    End Sub

    Private Sub OnEmptyEventA(
                                      ByVal Sender As System.Object,
                                      ByVal e As System.EventArgs) _
        Handles Me.MenuStart
    End Sub

    ''' <summary>
    ''' The form's own MouseMove fires only while the pointer is over the form's surface and not
    ''' over a child control. So a hand cursor set by a swatch reverts once the pointer leaves the
    ''' swatch onto the form.
    ''' </summary>
    Private Sub OnMouseLeaveResetCursor( _
                                        ByVal Sender As System.Object, _
                                        ByVal e As System.Windows.Forms.MouseEventArgs) _
                                        Handles Me.MouseMove
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' For example, "16 цветов" sets PaletteColorCount to 16 and reprocesses through
    ''' ProcessSelectedChannels at once. Any other text, including an empty one, takes the
    ''' 256-colour branch and ProcessChannelsWithPrompt.
    ''' </summary>
    Private Sub OnColorCountChanged(
                                            ByVal Sender As System.Object,
                                            ByVal e As System.EventArgs) _
            Handles cmbColorsAm.SelectedIndexChanged
        ' Until _anyChecked is True, picking a count neither sets PaletteColorCount nor reprocesses the
        ' channels.
        If _anyChecked = False Then Exit Sub
        If cmbColorsAm.Text = "16 цветов" Then
            EncoderState.PaletteColorCount = 16
            ProcessSelectedChannels()
        Else
            EncoderState.PaletteColorCount = 256
            ProcessChannelsWithPrompt()
        End If
    End Sub

    ''' <summary>
    ''' Each of PaletteSwatch1 to PaletteSwatch16 shows a hand cursor while the pointer is over it.
    ''' </summary>
    Private Sub OnSwatch1MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch1.MouseMove
        ' Nothing in the swatch handlers restores the cursor; the form's MouseMove handler and
        ' RefreshParentForms set it back to Default.
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch2MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch2.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch3MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch3.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch5MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch5.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch4MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch4.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch6MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch6.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch7MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch7.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch8MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch8.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch9MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch9.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch10MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch10.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch11MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch11.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch12MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch12.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch13MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch13.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch14MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch14.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch15MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch15.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnSwatch16MouseMove(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PaletteSwatch16.MouseMove
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub OnEmptyEventB(ByVal Sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' BuildRowTables and the LoadedFilePath reset come before channel processing, and the two
    ''' writes come after the refresh. Within one click, the file is therefore written after this
    ''' call's processing step.
    ''' </summary>
    Private Sub OnOkClicked(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        PaletteCodec.BuildRowTables()
        PaletteCodec.LoadedFilePath = PaletteCodec.ReservedText
        ' Unlike OnColorCountChanged, this branch neither checks _anyChecked nor sets
        ' PaletteColorCount. It branches only on the combo text, so any text other than "16
        ' цветов" goes to ProcessChannelsWithPrompt.
        If cmbColorsAm.Text = "16 цветов" Then
            ProcessSelectedChannels()
        Else
            ProcessChannelsWithPrompt()
        End If
        RefreshParentForms()
        CurveWriter.WriteHeaderBlock()
        PaletteCodec.WriteChannelsToFile()
        ' CInt turns the stored code into its number. For example, choosing "Тон" makes the label
        ' read "Трансформировать =3".
        My.Forms.dlgPalette.StatusLabel.Text = "Трансформировать =" & CInt(EncoderState.PaletteTransform)
        ' DialogResult is set before Close so that a caller using ShowDialog receives OK.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Slots 1 to 8 map to PaletteLayer1Name through PaletteLayer8Name; any other SelectedPaletteSlot leaves Text20 unchanged.
    ''' </summary>
    Private Sub SelectPaletteByIndex()
        If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.Text20 = EncoderState.PaletteLayer1Name
        If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.Text20 = EncoderState.PaletteLayer2Name
        If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.Text20 = EncoderState.PaletteLayer3Name
        If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.Text20 = EncoderState.PaletteLayer4Name
        If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.Text20 = EncoderState.PaletteLayer5Name
        If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.Text20 = EncoderState.PaletteLayer6Name
        If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.Text20 = EncoderState.PaletteLayer7Name
        If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.Text20 = EncoderState.PaletteLayer8Name
    End Sub

    ''' <summary>
    ''' SelectFilePath runs first, and the two assignments below read OutputFilePath only after it
    ''' returns.
    ''' </summary>
    Private Sub LoadPaletteState()
        PaletteCodec.SelectFilePath()
        ' ActivePaletteFilePath and Text36 both take the new output path before the drawer and the parent windows
        ' are redrawn.
        EncoderState.ActivePaletteFilePath = PaletteCodec.OutputFilePath
        EncoderState.Text36 = PaletteCodec.OutputFilePath
        ' dlgPalette's default instance is redrawn before RefreshParentForms updates the scan
        ' window.
        My.Forms.dlgPalette.GorBMPNew()
        RefreshParentForms()
    End Sub

    ''' <summary>
    ''' Unlike SaveEditPalette, this method neither redraws nor closes the dialog. It copies the
    ''' file and updates the slot state only.
    ''' </summary>
    Public Sub SaveNewPalette()
        ' File.Copy without overwrite fails on an existing target, so the seed copy is made only
        ' when NewPaletteFilePath is absent; FileCopy below then overwrites it with the loaded palette.
        If Not File.Exists(EncoderState.NewPaletteFilePath) Then File.Copy(PaletteCodec.ReservedText, EncoderState.NewPaletteFilePath)
        ' ActivePaletteFilePath is set before the copy, so it already points at the new file
        ' whatever the slot number is.
        EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath
        FileCopy(PaletteCodec.LoadedFilePath, EncoderState.NewPaletteFilePath)
        ' For slots 1 to 8, the slot name becomes NewPaletteFileName and SelectedPaletteName mirrors it; outside that range
        ' no slot changes and ActivePaletteFilePath stays NewPaletteFilePath.
        If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.PaletteLayer1Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer1Name
        If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.PaletteLayer2Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer2Name
        If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.PaletteLayer3Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer3Name
        If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.PaletteLayer4Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer4Name
        If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.PaletteLayer5Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer5Name
        If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.PaletteLayer6Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer6Name
        If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.PaletteLayer7Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer7Name
        If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.PaletteLayer8Name = EncoderState.NewPaletteFileName : EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath : EncoderState.SelectedPaletteName = EncoderState.PaletteLayer8Name
    End Sub

    ''' <summary>
    ''' Shares the seed-and-copy steps of SaveNewPalette but leaves the slot names untouched. It
    ''' points Text36 at the new path before dlgPalette is redrawn, then closes the dialog with OK.
    ''' </summary>
    Public Sub SaveEditPalette()
        ' Same seed-then-overwrite sequence as in SaveNewPalette, so the target ends up holding
        ' the content of LoadedFilePath.
        If Not File.Exists(EncoderState.NewPaletteFilePath) Then File.Copy(PaletteCodec.ReservedText, EncoderState.NewPaletteFilePath)
        EncoderState.ActivePaletteFilePath = EncoderState.NewPaletteFilePath
        FileCopy(PaletteCodec.LoadedFilePath, EncoderState.NewPaletteFilePath)
        EncoderState.Text36 = EncoderState.NewPaletteFilePath
        My.Forms.dlgPalette.GorBMPNew()
        ' After the redraw, ActivePaletteFilePath becomes TempFileName plus the slot name, for example
        ' TempFileName + PaletteLayer3Name for slot 3, and RefreshParentForms shows that text in lblPalette.
        If EncoderState.SelectedPaletteSlot = 1 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer1Name
        If EncoderState.SelectedPaletteSlot = 2 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer2Name
        If EncoderState.SelectedPaletteSlot = 3 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer3Name
        If EncoderState.SelectedPaletteSlot = 4 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer4Name
        If EncoderState.SelectedPaletteSlot = 5 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer5Name
        If EncoderState.SelectedPaletteSlot = 6 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer6Name
        If EncoderState.SelectedPaletteSlot = 7 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer7Name
        If EncoderState.SelectedPaletteSlot = 8 Then EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName + EncoderState.PaletteLayer8Name
        ' RefreshParentForms runs after the slot assignments, so lblPalette shows the
        ' TempFileName-based text. With a slot outside 1 to 8 it shows NewPaletteFilePath, which
        ' was set before the copy.
        RefreshParentForms()
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' The type of ActiveScanForm picks the window to update; if it is neither MainForm nor RealMulti, only
    ''' the cursor is reset.
    ''' </summary>
    Private Sub RefreshParentForms()
        ' TypeOf...Is tests the runtime type, so a Nothing ActiveScanForm fails both tests and
        ' only the cursor reset at the end runs.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            ' Calls RedrawPalBMP, REDRAW_B, GorBMP and DrawBMP_Paletter in that order. Refresh
            ' then invalidates picPalette and makes it repaint at once instead of waiting for a
            ' later paint message.
            Dim f = CType(EncoderState.ActiveScanForm, MainForm)
            f.lblPalette.Text = EncoderState.ActivePaletteFilePath
            f.RedrawPalBMP()
            f.REDRAW_B()
            f.GorBMP()
            f.DrawBMP_Paletter()
            f.picPalette.Refresh()
        End If

        If TypeOf EncoderState.ActiveScanForm Is RealMulti Then
            ' This branch updates the default RealMultiView instance, not ActiveScanForm itself, and skips
            ' GorBMP and DrawBMP_Paletter.
            My.Forms.RealMultiView.lblPalette.Text = EncoderState.ActivePaletteFilePath
            My.Forms.RealMultiView.RedrawPalBMP()
            My.Forms.RealMultiView.REDRAW_B()

        End If

        ' Runs on every path, including when no window matched, and undoes any hand cursor left by
        ' the swatch handlers.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub OnPaintEmpty(
                                   ByVal sender As System.Object,
                                   ByVal e As System.Windows.Forms.PaintEventArgs) _
             Handles Panel3.Paint

    End Sub

End Class
End Namespace
