' Handles the MDI parent's playback toolbar and saves the recent-file list to the INI file. Each
' playback handler stores the active MDI child in App.Globals.ActiveScanForm and acts only when
' that child is a MainForm or a RealMulti. It then sets PlaybackStep, disables the six navigation
' buttons, enables Stop, and calls PlayForward or RunPlayback. The handlers share their state
' through App.Globals: PlaybackStep, TotalTraceCount, RemainingScans, PlaybackRunning and
' PlaybackStopRequested. The Stop handler re-enables those buttons and raises the stop request.
' SaveResentlyINI writes up to four recent entries, each built from the same index of Strings02,
' Strings01 and Shorts02.
Imports System
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.VisualBasic.FileIO
Imports QlmLicenseLib
Imports MathLibX
Imports ICSharpCode.SharpZipLib.Zip

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the count and then one group of three keys per recent slot, all in the same INI
    ''' section of App.Globals.IniFilePath.
    ''' </summary>
    Public Sub SaveResentlyINI()
        Dim upfile As String = App.Globals.IniFilePath
        Dim sSectionName As String = App.StringTable.DecodeString(50190)
        Dim sKeyName As String = App.StringTable.DecodeString(51040)
        ' For example, a RecentFileCount of 7 is written as "4". A count of 0 or less is written
        ' unchanged, and no slot keys follow it.
        Dim sVariable As String = CStr(System.Math.Min(App.Globals.RecentFileCount, 4))
        ' The count is capped at four, as the entries saved below are, so ReadINI loads the fourth.
        Dim sResult As String = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
        Dim tempFileName As String
        ' The blocks are cumulative rather than exclusive. A count of 3 passes the first three
        ' tests and writes slots 0, 1 and 2, which is nine keys after the count.
        If App.Globals.RecentFileCount >= 1 Then
            sKeyName = App.StringTable.DecodeString(51063)
            tempFileName = App.Globals.Strings02(0)
            ' An empty path is saved as a fixed decoded placeholder string rather than as an empty
            ' value.
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51070)
            tempFileName = App.Globals.Strings01(0)
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51077)
            ' The slot's numeric value is saved as its decimal text.
            sVariable = CStr(App.Globals.Shorts02(0))
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
        End If
        If App.Globals.RecentFileCount >= 2 Then
            sKeyName = App.StringTable.DecodeString(51084)
            tempFileName = App.Globals.Strings02(1)
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51091)
            tempFileName = App.Globals.Strings01(1)
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51098)
            sVariable = CStr(App.Globals.Shorts02(1))
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
        End If
        If App.Globals.RecentFileCount >= 3 Then
            sKeyName = App.StringTable.DecodeString(51105)
            tempFileName = App.Globals.Strings02(2)
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51112)
            tempFileName = App.Globals.Strings01(2)
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51119)
            sVariable = CStr(App.Globals.Shorts02(2))
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
        End If
        If App.Globals.RecentFileCount >= 4 Then
            ' This also clamps the in-memory count, so later code sees at most four recent entries
            ' after a save.
            App.Globals.RecentFileCount = 4
            sKeyName = App.StringTable.DecodeString(51126)
            tempFileName = App.Globals.Strings02(3)
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51133)
            tempFileName = App.Globals.Strings01(3)
            If tempFileName = "" Then sVariable = App.StringTable.DecodeString(11825) Else sVariable = tempFileName
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
            sKeyName = App.StringTable.DecodeString(51140)
            sVariable = CStr(App.Globals.Shorts02(3))
            sResult = CStr(App.IniFile.WriteIniString(sSectionName, sKeyName, sVariable, upfile))
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the active scan form's global settings, resets its distance label, and then shows
    ''' FileAbout modally.
    ''' </summary>
    Private Sub ShowCalcSettingsDialog(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFileInfo.Click, HeaderToolStripMenuItem.Click
        ' Any runtime error jumps straight to ErrorHandler at the end, so a failure ends the
        ' handler silently.
        On Error GoTo ErrorHandler
        ' ActiveMdiChild is Nothing when no child is open, and the TypeOf test below is then
        ' false, so nothing happens.
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm
            child = CType(App.Globals.ActiveScanForm, MainForm)
            child.GetGlobalSettings()
            child.lblDistCalc.Text = App.StringTable.DecodeString(12172)
            ' ShowDialog blocks until FileAbout closes.
            My.Forms.FileAbout.ShowDialog()
        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Starts forward playback with step Short98, after recomputing the total and remaining scan
    ''' counts from the active form.
    ''' </summary>
    Private Sub StartScanPlayback(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFramG.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm
            child = CType(App.Globals.ActiveScanForm, MainForm)
            App.Globals.PlaybackStep = App.Globals.Short98
            ' CInt throws if the label text is not numeric, and this handler has no error trap.
            App.Globals.TotalTraceCount = CInt(child.lblAmScans.Text)
            ' Remaining scans from the current position, for example 500 total minus Long15 of 120
            ' gives RemainingScans = 380.
            App.Globals.RemainingScans = App.Globals.TotalTraceCount - App.Globals.Long15
            ' The navigation buttons stay disabled until the Stop handler re-enables them. Stop is
            ' enabled so playback can be interrupted.
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            PlayForward()
        End If
        If TypeOf App.Globals.ActiveScanForm Is RealMulti Then
            App.Globals.PlaybackStep = App.Globals.Short98
            ' RealMulti forms take their total from AppSettings.ScanTotal instead of from a label.
            App.Globals.TotalTraceCount = CInt(App.AppSettings.ScanTotal)
            App.Globals.RemainingScans = App.Globals.TotalTraceCount - App.Globals.Long15
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            PlayForward()
        End If
    End Sub

    ''' <summary>
    ''' Unlike forward play, this does not set TotalTraceCount or RemainingScans, so RunPlayback sees whatever values
    ''' they already hold.
    ''' </summary>
    Private Sub StartAutoPlay(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBackG.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm
            child = CType(App.Globals.ActiveScanForm, MainForm)
            App.Globals.PlaybackStep = App.Globals.Short98
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            ' Calls RunPlayback with step Short98, the same step StartScanPlayback uses.
            RunPlayback()
        End If
        If TypeOf App.Globals.ActiveScanForm Is RealMulti Then
            App.Globals.PlaybackStep = App.Globals.Short98
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            RunPlayback()
        End If
    End Sub

    ''' <summary>
    ''' Stops any playback and restores the toolbar that the start handlers disabled.
    ''' </summary>
    Private Sub ResetPlaybackControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbStopG.Click
        ' PlaybackRunning is cleared and PlaybackStopRequested is set, so that code checking
        ' either flag can end its loop.
        App.Globals.PlaybackRunning = False : App.Globals.PlaybackStopRequested = True
        ' tbStopG is left enabled here.
        tbBackG.Enabled = True : btnFastBackG.Enabled = True : btnFastEndG.Enabled = True
        tbFramG.Enabled = True : btnFirstG.Enabled = True : btnLastG.Enabled = True
        ' Flag18 is cleared as part of every stop.
        App.Globals.Flag18 = False
    End Sub

    ''' <summary>
    ''' PlaybackRunning is true only while PlayForward runs, and is cleared as soon as it returns.
    ''' </summary>
    Private Sub RunSingleStep(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFastEndG.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm
            child = CType(App.Globals.ActiveScanForm, MainForm)
            ' PlaybackRunning is raised before PlayForward so that code reading it during the call
            ' sees playback as active.
            App.Globals.PlaybackRunning = True
            ' Short97 is the step value used by this handler and ResumeContinuousPlay. The start
            ' handlers use Short98.
            App.Globals.PlaybackStep = App.Globals.Short97
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            PlayForward()
            ' An exception from PlayForward would skip this line and leave PlaybackRunning true
            ' until Stop is pressed.
            App.Globals.PlaybackRunning = False
        End If
        If TypeOf App.Globals.ActiveScanForm Is RealMulti Then
            App.Globals.PlaybackRunning = True
            App.Globals.PlaybackStep = App.Globals.Short97
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            PlayForward()
            App.Globals.PlaybackRunning = False
        End If
    End Sub

    ''' <summary>
    ''' Works like StartAutoPlay but with step Short97. It leaves PlaybackRunning, TotalTraceCount
    ''' and RemainingScans unchanged.
    ''' </summary>
    Private Sub ResumeContinuousPlay(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFastBackG.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim child As MainForm
            child = CType(App.Globals.ActiveScanForm, MainForm)
            App.Globals.PlaybackStep = App.Globals.Short97
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            ' RunPlayback receives whatever TotalTraceCount and RemainingScans the last forward
            ' start left.
            RunPlayback()
        End If
        If TypeOf App.Globals.ActiveScanForm Is RealMulti Then
            App.Globals.PlaybackStep = App.Globals.Short97
            tbBackG.Enabled = False : tbFramG.Enabled = False : btnFastBackG.Enabled = False
            btnFastEndG.Enabled = False : btnFirstG.Enabled = False : btnLastG.Enabled = False
            tbStopG.Enabled = True
            RunPlayback()
        End If
    End Sub

End Class
End Namespace
