Namespace PelmeLin
''' <summary>
''' Opened by MainForm.WaterfallMouseUp in the layers' remove-section mode (RuntimeOptions.Ready):
''' shows the traces the rubber band selected (SignalBuffers.StartSample to EndSample) and, on
''' OK, clears that section of the selected layer through MainForm.ClearLayer.
''' </summary>
Public Class Path_To_Pic
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblSection As New Label
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Cancel_Button As New Button

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(300, 80)
        lblSection.SetBounds(12, 10, 276, 20)
        OK_Button.SetBounds(132, 45, 75, 25)
        OK_Button.Text = "OK"
        Cancel_Button.SetBounds(213, 45, 75, 25)
        Cancel_Button.Text = "Cancel"
        Me.AcceptButton = OK_Button
        ' Enter triggers OK and Esc triggers Cancel, so both keys run the same handlers as the
        ' buttons.
        Me.CancelButton = Cancel_Button
        Me.Controls.AddRange(New Control() {lblSection, OK_Button, Cancel_Button})
    End Sub

    Private Sub Path_To_Pic_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Min and Max show the section in ascending order whichever way the band was dragged, for
        ' example StartSample 300 and EndSample 120 shows "120 - 300".
        lblSection.Text = CStr(Math.Min(SignalBuffers.StartSample, SignalBuffers.EndSample)) & " - " & CStr(Math.Max(SignalBuffers.StartSample, SignalBuffers.EndSample))
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' ClearLayer runs only when the active scan form is a MainForm; otherwise OK just closes
        ' the dialog.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            ' Interval and Delay are set before ClearLayer; the start is kept at 0 or more, the
            ' end at most the upper bound of Matrix's second dimension, so a band 120 to 900 with
            ' bound 511 gives 120 and 511.
            RuntimeOptions.Interval = Math.Max(0, Math.Min(SignalBuffers.StartSample, SignalBuffers.EndSample))
            RuntimeOptions.Delay = Math.Min(Math.Max(SignalBuffers.StartSample, SignalBuffers.EndSample), UBound(RuntimeOptions.Matrix, 2))
            CType(EncoderState.ActiveScanForm, MainForm).ClearLayer()
        End If
        ' This lets a ShowDialog caller tell OK from Cancel.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
