' A dialog for choosing a marker by its 1-based number in txtSearch and removing it. On load it
' sets its captions from StatusMessages, reads the highest allowed number from Label4 into min,
' and sets the default thread culture to en-US. FuncGoTo checks the number, clamps it to 1..min
' and puts that marker's entry from PlotSettings.TickMarks into PlotSettings.ElapsedTicks. OK then
' has MarkersTools delete, reread and redraw the markers, while Button1 and Button2 step the
' number within that range.
Imports App

Namespace PelmeLin
Public Class RemoveMarker
    Private _Anzeige As String
    Private vvvvvvv As String

    Private xxxxx As Byte = 2
    ''' <summary>
    ''' Highest marker number accepted, taken from Label4 on load; FuncGoTo and Button2 both keep
    ''' the number at or below it.
    ''' </summary>
    Private min As Integer

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' The number is read before the type is tested. The type stays 2, so that DeleteMarkers,
        ' which takes the marker off its own count, is the only one to count it.
        Call FuncGoTo()
        ' FuncGoTo has refused a number that is not one: nothing is removed and the dialog stays open.
        If IsNumeric(txtSearch.Text) = False And txtSearch.Text <> "" Then Exit Sub
        If xxxxx = 0 Then

            PlotSettings.CursorTime = PlotSettings.CursorTime - 1
        End If
        If xxxxx = 1 Then
            PlotSettings.NoSelection = PlotSettings.NoSelection - 1
        End If

        ' Deletion comes first so that the ReadMarkers and ShowOnBscan calls after it work on the
        ' changed marker set.
        My.Forms.MarkersTools.DeleteMarkers()

        My.Forms.MarkersTools.ReadMarkers()
        My.Forms.MarkersTools.ShowOnBscan()


        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub RemoveMarker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Each caption is the StatusMessages.Value2 that Show2 yields for the code just placed in
        ' StatusText.
        StatusMessages.StatusText = "18778"
        Call StatusMessages.Show2()
        Text = StatusMessages.Value2
        StatusMessages.StatusText = "60034"
        Call StatusMessages.Show2()
        Label1.Text = StatusMessages.Value2

        min = Val(Label4.Text)


        ' A lone ">" is cleared, so an untouched box reaches FuncGoTo empty and is left alone
        ' there.
        If txtSearch.Text = ">" Then
            txtSearch.Text = ""
        End If

        Dim provider As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = provider


    End Sub

    Private Sub FuncGoTo()

        Dim pos As String
        pos = txtSearch.Text


        ' With an empty box ElapsedTicks keeps its earlier value, and OK still goes on to
        ' DeleteMarkers.
        If txtSearch.Text = "" Then Exit Sub
        If IsNumeric(pos) = False Then


            StatusMessages.StatusText = "30331"
            Call StatusMessages.Show2()
            MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "Info")
            Exit Sub
        End If
        ' With min = 5, an entry of 0 becomes 1 and 9 becomes 5; marker 5 then reads TickMarks(4),
        ' since nachinn is the number minus one.
        If Val(txtSearch.Text) <= 0 Then
            txtSearch.Text = 1

        End If
        If Val(txtSearch.Text) > min Then
            txtSearch.Text = min

        End If

        Dim nachinn As Long
        nachinn = Val(txtSearch.Text) - 1

        PlotSettings.ElapsedTicks = PlotSettings.TickMarks(nachinn)

        Dim result As MsgBoxResult = MsgBox(PlotSettings.ElapsedTicks)
        If PlotSettings.LabelTicks(nachinn) = 0 Then
            xxxxx = 0

        End If
        If PlotSettings.LabelTicks(nachinn) = 1 Then
            xxxxx = 1

        End If


        xxxxx = 2
        ' A tick at or past EncoderState.TotalTraceCount is pulled back to three below it. With TotalTraceCount =
        ' 1000, the value becomes 997.
        If PlotSettings.ElapsedTicks >= EncoderState.TotalTraceCount Then PlotSettings.ElapsedTicks = EncoderState.TotalTraceCount - 3
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' Stepping down only from above 1 keeps the number at 1 or more: 3 becomes 2, while 1
        ' stays 1.
        If Val(txtSearch.Text) > 1 Then

            Dim oo As Integer
            oo = Val(txtSearch.Text) - 1

            txtSearch.Text = oo
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click

        ' Stepping up only while below min keeps the number at min or less: with min = 5, 4
        ' becomes 5 and 5 stays 5.
        If Val(txtSearch.Text) < min Then

            Dim oo As Integer
            oo = Val(txtSearch.Text) + 1
            txtSearch.Text = oo


        End If

    End Sub
End Class
End Namespace
