Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports App

Namespace PelmeLin
Public Class dlgPointInfo
    Private Sub dlgPointInfo_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Flags are reset only when the active MDI child is a MainForm; otherwise closing leaves
        ' them set.
        ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            Dim aradar As MainForm = ActiveScanForm
            UseDecibels = False
            ShowPeaks = False
            UseLogScale = False
            My.Forms.MDIParent1.btnPointInfo.Checked = False
            ' Redraw the waterfall so the cleared flags take effect.
            aradar.picWattefall.Invalidate()
        End If

    End Sub
    'групповой перевод текста элементов формы
    Private Sub grouptranslator()
        Dim txt As String
        ' The On Error Resume Next below keeps a failing control from stopping the loop.
        For Each ctrl As Control In Me.Controls
            ' включить перехват ошибок
            On Error Resume Next  ' обработку вызываемой процедуры и управление возобновляется в инструкции, следующей вслед за строкой, в которой произошла ошибка.

            ' получим текст из контрола в переменную
            txt = ctrl.Tag

            If txt = vbNullString Then Continue For
            ' Controls whose Tag lacks the string-table marker keep their designer text.
            If txt = vbNullString Or txt = "" Or Not txt.Contains(StringTable.DecodeString(12845)) Then Continue For
            If txt.Contains(StringTable.DecodeString(12845)) Then
                ' присвоим значение для перевода из Tag переводчику
                ' 1 - obr - назначаем переводчику
                StatusMessages.StatusText = ctrl.Tag
                ' 2 - переведём строку
                StatusMessages.Show2()
                ' 3 - получаем результат перевода
                ' и назначим форме
                ctrl.Text = StatusMessages.Value2

            End If
        Next

    End Sub
    'Перевод текста на форме
    Private Sub dlgPointInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Turned back off in FormClosed.
        ShowPeaks = True
        grouptranslator()
        ' 1 - obr
        StatusMessages.StatusText = My.Resources.msg.str_dlg_PointInfo
        ' 2 - tr
        StatusMessages.Show2()
        ' 3 - получили перевод
        ' назначим форме
        Me.Text = StatusMessages.Value2

        ' This changes the process-wide default culture, not just this dialog's.
        Dim cultureInfo As New System.Globalization.CultureInfo("ru-RU")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = cultureInfo

    End Sub
    Private Sub dlgPointInfo_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
    End Sub
End Class

End Namespace
