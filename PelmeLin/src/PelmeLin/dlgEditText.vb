' A dialog for editing a display text. On load, each caption is filled from App.StatusMessages by
' setting a key and reading Value2. OK copies TextBox1 into the shared App.DrawState.DispText,
' calls UpdateEditText on the active MainForm and repaints its picWattefall before closing with
' result OK. Cancel closes with result Cancel and changes nothing.
Namespace PelmeLin
Public Class dlgEditText
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Unless ActiveScanForm is a MainForm, nothing is stored and the dialog stays open, also when
        ' Enter is pressed.
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim w As MainForm
            w = App.Globals.ActiveScanForm
            App.DrawState.DispText = TextBox1.Text
            w.UpdateEditText()
            w.picWattefall.Refresh()

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub dlgEditText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each caption repeats the same three steps: set StatusText to a key, call Show2, then
        ' read Value2 for that key.
        App.StatusMessages.StatusText = "LNG:306"
        App.StatusMessages.Show2()
        Me.Text = App.StatusMessages.Value2
        App.StatusMessages.StatusText = "LNG:8"
        App.StatusMessages.Show2()
        OK_Button.Text = App.StatusMessages.Value2
        App.StatusMessages.StatusText = "LNG:216"
        App.StatusMessages.Show2()
        Cancel_Button.Text = App.StatusMessages.Value2
    End Sub
End Class
End Namespace
