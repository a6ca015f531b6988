' Handlers for the MDI parent's analysis, help and toolbar items. Most of them store the active
' MDI child in App.Globals.ActiveScanForm and act only when it is a MainForm: they read and write
' that child's controls and the shared App.SignalBuffers, App.Globals and App.AppSettings3 values.
' Zoom and restore swap visibility between the child's waterfall picture and its zoom picture. The
' FFT and GPS handlers fill the shared values from the child first, then open modal dialogs.
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Private Sub ShowWaterfallZoom(sender As System.Object, e As System.EventArgs) Handles ZoomToolStripMenuItem.Click, btZoom.Click

        ' Each handler records the active child in ActiveScanForm first; the rest runs only when a
        ' MainForm is active, so with no child open nothing changes.
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm = CType(App.Globals.ActiveScanForm, MainForm)

            ' The image is copied only while the waterfall is on screen, so if zoom is already
            ' open the zoom picture keeps its current image and only its bounds are applied again.
            If child.picWattefall.Visible = True Then
                child.picBscan_Zoom.Image = child.picWattefall.Image

            End If
            ' Both channel values go back to zero each time zoom opens.
            App.SignalBuffers.LeftChannel = 0
            App.SignalBuffers.RightChannel = 0
            ' The zoom picture takes the waterfall's exact bounds so it covers the same spot, and
            ' hiding the waterfall then leaves only the zoom visible.
            child.picBscan_Zoom.Top = child.picWattefall.Top
            child.picBscan_Zoom.Left = child.picWattefall.Left

            child.picBscan_Zoom.Width = child.picWattefall.Width
            child.picBscan_Zoom.Height = child.picWattefall.Height

            child.picBscan_Zoom.Visible = True
            child.lblZoom.Text = "null"

            child.picWattefall.Visible = False

            ' The title is the last path part plus " - Zoom", so a label of scans\line1.dat gives
            ' "line1.dat - Zoom".
            Dim dir As String = child.lblOpenFile.Text
            child.Text = My.Computer.FileSystem.GetName(dir) & " - Zoom"

        End If

    End Sub

    Private Sub RestoreWaterfallView(sender As System.Object, e As System.EventArgs) Handles btnPointInfo.Click, PointInfoToolStripMenuItem1.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            ' Only swaps back when zoom is showing, and it also enables tsHyperbola again.
            If child.picBscan_Zoom.Visible = True Then
                child.picWattefall.Visible = True
                child.picBscan_Zoom.Visible = False
                tsHyperbola.Enabled = True
            End If

        End If
        ' This toggle runs even with no MainForm active. UseDecibels holds the state: False shows
        ' the point-info dialog modeless, owned by this window, and checks the button. True closes
        ' the dialog and unchecks the button.
        If App.SignalBuffers.UseDecibels = False Then
            btnPointInfo.Checked = True
            App.SignalBuffers.UseDecibels = True
            My.Forms.dlgPointInfo.Show(Me)
        Else
            If App.SignalBuffers.UseDecibels = True Then
                btnPointInfo.Checked = False
                App.SignalBuffers.UseDecibels = False
                My.Forms.dlgPointInfo.Close()
            End If
        End If
    End Sub

    Private Sub RunFftDialog(sender As System.Object, e As System.EventArgs) Handles FullToolStripMenuItem.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            ' The FFT spans the full range: samples 1 to TotalTraceCount and cut indices 1 to
            ' SampleCount, all set before child.GetFFT_Data and the dialog run.
            App.Globals.WorkFilePath = child.lblTempF.Text
            App.SignalBuffers.StartSample = 1
            App.SignalBuffers.EndSample = App.Globals.TotalTraceCount
            App.SignalBuffers.LowCutIndex = 1
            ' CShort throws OverflowException when SampleCount is above 32767.
            App.SignalBuffers.HighCutIndex = CShort(App.Globals.SampleCount)
            child.GetFFT_Data()
            Dim res As DialogResult = dlgFFT.ShowDialog()
        End If
    End Sub

    Private Sub MarkChildActivated(sender As System.Object, e As System.EventArgs) Handles PartialToolStripMenuItem.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        ' IsNormalized is set to True even when no MainForm is active.
        App.SignalBuffers.IsNormalized = True
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm = CType(App.Globals.ActiveScanForm, MainForm)

        End If
    End Sub

    Private Sub ShowOptionsDialog2(sender As System.Object, e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim res As DialogResult = OptionsDialog2.ShowDialog()
    End Sub

    Private Sub ResetState(sender As System.Object, e As System.EventArgs) Handles StackToolStripMenuItem.Click
        ' Only delegates to ShowInfoDialog.
        ShowInfoDialog()
    End Sub

    Private Sub ShowHelpFile(sender As System.Object, e As System.EventArgs) Handles HelpToolStripMenuItem.Click

        ' The path is built from the startup folder, and both help entries open the same file.
        Help.ShowHelp(Me, Application.StartupPath & "\Helps\GPR.chm")

    End Sub

    Private Sub ShowHelpIndex(sender As System.Object, e As System.EventArgs) Handles HelpToolStripButton.Click

        Help.ShowHelp(Me, Application.StartupPath & "\Helps\GPR.chm")

    End Sub

    Private Sub OnPlaceholderClick2(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub ClearToolFlag(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip.ItemClicked
        ' Any toolbar item click clears Flag31, including items that have their own Click
        ' handlers.
        App.Globals.Flag31 = False
    End Sub

    Private Sub ShowGpsPositionDialog(sender As System.Object, e As System.EventArgs) Handles tsCoordinats.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            child.GetGlobalSettings()
            ' CShort rounds a numeric string such as "12.6" to 13. It throws for text that is not
            ' numeric or falls outside the Int16 range.
            App.AppSettings3.Range = CShort(child.lblUpD.Text)
            ' The timer is stopped and lblDistCalc is set to "Z" before the modal GPS dialog
            ' opens. Neither is restored here after the dialog closes.
            child.tmrString.Enabled = False
            child.lblDistCalc.Text = "Z"

            App.AppSettings3.Description = child.lblOpenFile.Text
            Dim res As DialogResult = GPSPos.ShowDialog()
        End If
    End Sub

    Private Sub FileMenu_Click(sender As System.Object, e As System.EventArgs) Handles FileMenu.Click

    End Sub
End Class
End Namespace
