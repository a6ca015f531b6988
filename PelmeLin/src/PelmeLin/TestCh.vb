' Frees the form's components and controls when it closes, then closes any MDI child forms still
' open; the paint and load handlers do nothing.
Namespace PelmeLin
Public Class TestCh
    ''' <summary>
    ''' Subs for closing Applications
    ''' </summary>
    Private Sub frmChild_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed

        EditText.Dispose()
        tmrString.Dispose()
        ImageList1.Dispose()
        tmrG.Dispose()
        MarkersStrip.Dispose()
        tmROb.Dispose()
        ' The message box blocks until it is dismissed, so control disposal waits for the user.
        MsgBox("Program closing")
        For Each ctrl As Control In SplitContainer1.Controls   ' Освобождаем контейнер
            ' Errors raised while disposing are ignored and the loop goes on.
            On Error Resume Next
            ctrl.Dispose()
        Next
        ' Counts down because disposing a control removes it from Me.Controls; with three controls
        ' it disposes 2, 1, then 0.
        For ctrlIndex As Integer = Me.Controls.Count - 1 To 0 Step -1
                On Error Resume Next
                Me.Controls(ctrlIndex).Dispose()
            Next
            Dim intOpenForms As Integer = Application.OpenForms.Count
            ' Counts down too, since closing an MDI child drops it from Application.OpenForms.
            For i = Application.OpenForms.Count - 1 To 0 Step -1
                If Application.OpenForms(i).IsMdiChild Then
                    Application.OpenForms(i).Close()
                End If
            Next
    End Sub

   
    Private Sub SplitContainer1_Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Panel2.Paint

    End Sub

    Private Sub SplitContainer1_Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Panel1.Paint

    End Sub

    Private Sub TestCh_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
End Namespace
