' Lets the user pick where a new palette file goes, confirms before overwriting an existing one,
' records the file name and full path in EncoderState, then has dlgCreatePalette save the palette
' and closes. On load it translates its caption and tagged controls through StatusMessages, which
' turns a key in StatusText into text in Value2 when Show2 runs.
Imports App

Namespace PelmeLin
Public Class NewPaletteName
    Private Sub SetLanguage()
        Dim TGS As String
        Dim C As Control
        For Each C In Me.Controls
            ' A failed Tag read or lookup moves on to the next statement instead of stopping the
            ' loop.
            On Error Resume Next
            TGS = C.Tag
            If TGS = Nothing Then GoTo ENDN
            ' Only controls whose Tag holds a key containing "tg_" get translated text.
            If TGS.Contains("tg_") Then
                StatusMessages.StatusText = C.Tag
                StatusMessages.Show2()
                C.Text = StatusMessages.Value2
            End If
ENDN:
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim FN As String
        SF.Filter = "Paletten|*.pal|Alle|*.*"
        SF.FileName = ""
        Dim R As DialogResult
        R = SF.ShowDialog
        ' FileName was cleared before the dialog opened, so Cancel leaves it empty and nothing is
        ' saved.
        If SF.FileName = "" Then Exit Sub
        FN = SF.FileName
        If IO.File.Exists(FN) Then
            StatusMessages.StatusText = "tx_PaletteReplace"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = "tx_ReplaceConfirm"
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            Dim TX As String
            TX = StatusMessages.PreviousMessage & vbCr & StatusMessages.LastMessage
            ' The old file is deleted only after OK; Cancel clears the text box and keeps the
            ' file.
            If MsgBox(TX, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                IO.File.Delete(FN)
            Else
                TextBox1.Text = ""
                Exit Sub
            End If
        End If
        ' Name only, e.g. C:\Pal\warm.pal gives warm.pal; NewPaletteFilePath keeps the full path.
        EncoderState.NewPaletteFileName = My.Computer.FileSystem.GetName(FN)
        EncoderState.NewPaletteFilePath = FN
        My.Forms.dlgCreatePalette.SaveNewPalette()
        Me.Close()
    End Sub

    Private Sub NewPaletteName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.TextBox1.Text = ""
        StatusMessages.StatusText = "tg_newpelname"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        SetLanguage()
        Dim MyCI As New Globalization.CultureInfo("en-US")
        ' Sets en-US only for threads created later; the current thread keeps its culture.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = MyCI
    End Sub
End Class
End Namespace
