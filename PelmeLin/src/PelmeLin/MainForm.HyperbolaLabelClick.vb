' Handles clicks on waterfall labels, whose Tag holds a row index, and recomputes the horizontal
' crop band drawn on the waterfall picture.
Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Водопад"

    Private Sub OnLabelClick(sender As Object, e As EventArgs)

        ' Mode 0 scrolls to and selects the clicked row in the main grid, then opens editing and
        ' re-highlights labels.
        If App.HyperbolaState.CurrentMode = 0 Then

            App.HyperbolaState.ActiveIndex = CShort(CType(sender, Label).Tag)

            My.Forms.MDIParent1.DataGrid.FirstDisplayedScrollingRowIndex = App.HyperbolaState.ActiveIndex
            My.Forms.MDIParent1.DataGrid.Rows.Item(App.HyperbolaState.ActiveIndex).Selected = True
            My.Forms.MDIParent1.toEditHyperbola()
            SelectLabels()
        End If

        ' Mode 1 records the next line index in the left grid.
        If App.HyperbolaState.CurrentMode = 1 Then

            App.HyperbolaState.NextLineIndex = CShort(CType(sender, Label).Tag)

            My.Forms.MDIParent1.LeftDataGrid.FirstDisplayedScrollingRowIndex = App.HyperbolaState.NextLineIndex
            My.Forms.MDIParent1.LeftDataGrid.Rows.Item(App.HyperbolaState.NextLineIndex).Selected = True
            SelectLabelsLine()
        End If

    End Sub

    Public Sub PutMarkersNorm()

    End Sub

    Public Sub RedrowGorizCrop()

        _horizontalCrop = True
        ' Sample positions scale to pixels over Height-2, e.g. Grad0 512, Height 258, SampleCount
        ' 1024 gives 128.
        Dim tCropRectTop As Integer = CInt(App.CropRange.Grad0 * (picWattefall.Height - 2) / App.Globals.SampleCount)
        _cropTop = CSng(App.CropRange.LineRedGrad * (picWattefall.Height - 2) / App.Globals.SampleCount)
        ' The span is negative when LineRedGrad exceeds Grad0.
        _cropSpan = tCropRectTop - _cropTop

        picWattefall.Refresh()

    End Sub

#End Region

End Class
End Namespace
