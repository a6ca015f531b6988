Namespace PelmeLin
''' <summary>
''' Shows the distance measured with the waterfall's distance tool (MainForm.WaterfallMouseUp):
''' the straight-line distance in MeasuredDistanceText and its horizontal and vertical parts in MeasuredDistanceXText and
''' MeasuredDistanceYText. OK keeps the tool on (ByteCode04 = 0); Close ends it (ByteCode04 = 1, which
''' MainForm.tmrDoDist_Tick turns into lblDistCalc = 0).
''' </summary>
Public Class frmCalcDist
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblDistance As New Label
    Friend WithEvents lblDistanceX As New Label
    Friend WithEvents lblDistanceY As New Label
    Friend WithEvents OK_Button As New Button
    Friend WithEvents Close_Button As New Button

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(300, 130)
        lblDistance.SetBounds(12, 10, 276, 20)
        lblDistanceX.SetBounds(12, 35, 276, 20)
        lblDistanceY.SetBounds(12, 60, 276, 20)
        OK_Button.SetBounds(132, 95, 75, 25)
        OK_Button.Text = "OK"
        Close_Button.SetBounds(213, 95, 75, 25)
        Close_Button.Text = "Close"
        Me.AcceptButton = OK_Button
        Me.Controls.AddRange(New Control() {lblDistance, lblDistanceX, lblDistanceY, OK_Button, Close_Button})
    End Sub

    Private Sub frmCalcDist_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        lblDistance.Text = EncoderState.MeasuredDistanceText
        lblDistanceX.Text = EncoderState.MeasuredDistanceXText
        lblDistanceY.Text = EncoderState.MeasuredDistanceYText
        ' Closing the window without a button keeps the tool on, as OK does.
        EncoderState.ByteCode04 = 0
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        EncoderState.ByteCode04 = 0
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Close_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Close_Button.Click
        EncoderState.ByteCode04 = 1
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
