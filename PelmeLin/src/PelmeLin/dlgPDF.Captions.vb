' Gives the PDF dialog its localized captions and handles its Cancel button. ApplyLocalizedText
' fills two saved strings and relabels tagged controls from goResources, and OnCancelClicked sets
' the _cancelRequested flag before returning a Cancel result and closing the form.
Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

#Region " Local Variables "

#End Region

#Region " Methods "

    Private Sub ApplyLocalizedText()
        Dim c As System.Windows.Forms.Control
        Dim strTag As String

        '-- Set some form resource reference strings
        _savedValueTwo = goResources.GetString("dlgPDF[FC]key")
        _savedValueOne = goResources.GetString("dlgPDF[FC]name")

        ' Me.Controls holds only direct children, so the controls inside each group box are
        ' relabelled by the loops further down.
        For Each c In Me.Controls
            ' If a lookup raises an error, execution continues at the next statement instead of
            ' aborting the whole relabelling.
            On Error Resume Next
            strTag = CStr(c.Tag)
            ' In VB an empty Tag and a Nothing Tag both equal vbNullString, so untagged controls
            ' are skipped either way.
            If strTag = vbNullString Then
                Continue For
            End If
            ' The full Tag string is the resource key, but only tags containing "[FC]" are looked
            ' up.
            If strTag.Contains("[FC]") Then
                c.Text = goResources.GetString(CStr(c.Tag))
            End If
        Next c

        For Each c In GroupBox1.Controls
            On Error Resume Next
            strTag = CStr(c.Tag)
            If strTag = vbNullString Then
                Continue For
            End If
            If strTag.Contains("[FC]") Then
                c.Text = goResources.GetString(CStr(c.Tag))
            End If
        Next c

        For Each c In GroupBox2.Controls
            On Error Resume Next
            strTag = CStr(c.Tag)
            If strTag = vbNullString Then
                Continue For
            End If
            If strTag.Contains("[FC]") Then
                c.Text = goResources.GetString(CStr(c.Tag))
            End If
        Next c

    End Sub

#End Region

#Region " Event Procedures "

    Private Sub OnCancelClicked(sender As System.Object, e As System.EventArgs)
        Me._cancelRequested = True
        ' Pending window messages are processed after the flag is set and before the dialog
        ' closes.
        System.Windows.Forms.Application.DoEvents()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

#End Region


End Class
End Namespace
