Imports App

Namespace PelmeLin
''' <summary>
''' Reads a trace number from the text box, clamps it into 0 to TotalTraceCount - 1, stores it and
''' the negated amplitude in PlotSettings, then asks the MarkersTools form to add a marker. Loading
''' sets the status texts and switches the default culture to fr-FR, and closing puts the saved
''' culture back. Non-numeric input clears the field and leaves the dialog open.
''' </summary>
Public Class dlgAddMarker
    ''' <summary>
    ''' Holds the default culture captured in Load, which FormClosed writes back.
    ''' </summary>
    Private previousCulture As Globalization.CultureInfo

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim trace As String = txtTrace.Text
        ' IsNumeric and CDbl both follow the current culture for the decimal
        ' separator.
        If Not IsNumeric(trace) Then
            txtTrace.Text = ""
            StatusMessages.StatusText = "Invalid value of the trace !"
            StatusMessages.Show2()
            ' Exit Sub leaves the dialog open, so the user can type another trace.
            Call MsgBox(StatusMessages.Value2)
            Exit Sub
        Else
            ' Values below 1 become 0; values of TotalTraceCount and above become TotalTraceCount - 1.
            If CDbl(txtTrace.Text) < 1 Then txtTrace.Text = "0"
            ' With TotalTraceCount 500, an input of 731 becomes "499".
            If CDbl(txtTrace.Text) >= EncoderState.TotalTraceCount Then txtTrace.Text = EncoderState.TotalTraceCount - 1
            PlotSettings.ElapsedTicks = CDbl(txtTrace.Text)
            ' Stored negated, so a AmplitudeMax of 2.5 gives a ZoomFactor of -2.5.
            PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * (-1.0F)
            My.Forms.MarkersTools.AddMarker()
            StatusMessages.StatusText = "begin add new marker ..."
            StatusMessages.Show2()
            info.Text = StatusMessages.Value2
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgAddMarker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StatusMessages.StatusText = "Adding marker ..."
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        StatusMessages.StatusText = "Prî dodawaniu markera ..."
        StatusMessages.Show2()
        Label1.Text = StatusMessages.Value2
        ' The starting value "0" passes both the numeric check and the clamping unchanged.
        txtTrace.Text = "0"
        Dim ci As New Globalization.CultureInfo("fr-FR")
        ' This sets the default culture for the whole app domain until the dialog closes.
        previousCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        Globalization.CultureInfo.DefaultThreadCurrentCulture = ci
    End Sub

    Private Sub dlgAddMarker_FormClosed(ByVal sender As System.Object, ByVal e As Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Globalization.CultureInfo.DefaultThreadCurrentCulture = previousCulture
    End Sub
End Class
End Namespace
