' Clicking apply rebuilds the codec's row tables, resets its loaded path and processes channels,
' with or without a prompt depending on the colour count. The result is copied over the active
' palette file. It then redraws the parent forms, the selected slot on dlgPalette and this
' dialog's previews, and stores a second copy when a transform is set.
Imports System.IO

Namespace PelmeLin
Partial Public Class dlgCreatePalette
    Inherits Form

    Private Sub ApplyPaletteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        App.PaletteCodec.BuildRowTables()
        App.PaletteCodec.LoadedFilePath = App.PaletteCodec.ReservedText
        ' Only the exact text "32" skips the prompt; any other text, including empty, prompts.
        Select Case cmbColorsAm.Text
            Case "32"
                ProcessSelectedChannels()
            Case Else
                ProcessChannelsWithPrompt()
        End Select

        ' File.Copy without overwrite throws if the target exists, so the old file is deleted
        ' first.
        If System.IO.File.Exists(App.Globals.ActivePaletteFilePath) Then
            Kill(App.Globals.ActivePaletteFilePath)
        End If
        System.IO.File.Copy(App.PaletteCodec.LoadedFilePath, App.Globals.ActivePaletteFilePath)
        RefreshParentForms()

        ' A slot outside 1 to 8 redraws nothing on dlgPalette.
        If App.Globals.SelectedPaletteSlot = 1 Then My.Forms.dlgPalette.DrawBMP_Paletter_1()
        If App.Globals.SelectedPaletteSlot = 2 Then My.Forms.dlgPalette.DrawBMP_Paletter_2()
        If App.Globals.SelectedPaletteSlot = 3 Then My.Forms.dlgPalette.DrawBMP_Paletter_3()
        If App.Globals.SelectedPaletteSlot = 4 Then My.Forms.dlgPalette.DrawBMP_Paletter_4()
        If App.Globals.SelectedPaletteSlot = 5 Then My.Forms.dlgPalette.DrawBMP_Paletter_5()
        If App.Globals.SelectedPaletteSlot = 6 Then My.Forms.dlgPalette.DrawBMP_Paletter_6()
        If App.Globals.SelectedPaletteSlot = 7 Then My.Forms.dlgPalette.DrawBMP_Paletter_7()
        If App.Globals.SelectedPaletteSlot = 8 Then My.Forms.dlgPalette.DrawBMP_Paletter_8()

        CreateGradientBitmap()
        DrawBMP_Paletter()

        Me.picTransform.Invalidate()

        If App.Globals.PaletteTransform <> 0 Then

            Dim tmpFileName As String = App.Globals.InstallFolder & App.StringTable.DecodeString(12877) & CInt(App.Globals.PaletteTransform) & App.Globals.SelectedPaletteName

            If System.IO.File.Exists(tmpFileName) Then Kill(tmpFileName)
            System.IO.File.Copy(App.PaletteCodec.LoadedFilePath, tmpFileName)

        End If

        ' Button1 is enabled only after an apply finishes.
        Button1.Enabled = True

    End Sub

    Private Sub picPalette_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picPalette.Click
    End Sub

End Class
End Namespace
