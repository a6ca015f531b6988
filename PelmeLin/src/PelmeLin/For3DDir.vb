' Asks for a target folder and, once a valid one is confirmed, opens FormMain. On load it sets its
' caption and relabels tagged controls from StringTable text. Text always goes through
' StatusMessages in the same order: set StatusText, call Show2, then read Value2.
Imports System.Globalization
Imports App

Namespace PelmeLin
Public Class For3DDir
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A blank box or a folder that does not exist is rejected.
        If String.IsNullOrWhiteSpace(TargetDirectory.Text) OrElse Not System.IO.Directory.Exists(TargetDirectory.Text) Then
            StatusMessages.StatusText = StringTable.DecodeString(11862)
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical)
            Exit Sub
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            ' Close ends this modal dialog after the handler returns; FormMain is shown
            ' without blocking the caller's ShowDialog.
            FormMain.Show()
            Exit Sub
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LookForDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LookForDirectory.Click
        StatusMessages.StatusText = StringTable.DecodeString(11862)
        StatusMessages.Show2() : DirectoryBrowser.Description = StatusMessages.Value2
        ' Cancelling the browser leaves both the box and DataFolder unchanged.
        If DirectoryBrowser.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TargetDirectory.Text = DirectoryBrowser.SelectedPath
            PathSettings.DataFolder = TargetDirectory.Text
        End If
    End Sub

    Private Sub For3DDir_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StatusMessages.StatusText = StringTable.DecodeString(21753)
        StatusMessages.Show2() : Me.Text = StatusMessages.Value2

        SetControlTextForLanguage()

        ''为了让Console程序的日期和时间的格式遵守国际化设置
        Dim usCi = New CultureInfo("zh-CN")
        ' This sets the default culture for threads in the application domain. The form's own
        ' thread culture is not set directly here.
        CultureInfo.DefaultThreadCurrentCulture = usCi
    End Sub

    Private Sub SetControlTextForLanguage() 'For3DDir
        Dim sTag As String, obj As Control

        '第一步：根据Tag属性的值，切换窗体上空间的Text显示语言
        For Each obj In Me.Controls
            On Error Resume Next : sTag = obj.Tag
            ' In VB, a Nothing comparison on a String is also true for "", so controls with an
            ' empty Tag are skipped too.
            If sTag = Nothing Then Continue For

            If sTag.Contains(StringTable.DecodeString(12845)) Then
                ' The whole Tag string, not just the matched part, is the text passed in for
                ' lookup.
                StatusMessages.StatusText = obj.Tag : StatusMessages.Show2()
                obj.Text = StatusMessages.Value2
            End If
        Next

    End Sub

End Class
End Namespace
