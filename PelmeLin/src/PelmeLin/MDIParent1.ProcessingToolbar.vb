' Wires toolbar buttons and menu items to processing routines, mostly by saving the active MDI
' child in ActiveScanForm and then calling a routine. Some handlers first check that the child is
' a MainForm. Other handlers manage the project tree: they enable its context menu, create a new
' numbered project file and open it through Shell, or rename a project by moving its folder and
' renaming the file inside it. After creating or renaming, CallNodes rebuilds the tree.
' ShowTreeView loads the docking layout from an XML file and sets ShowGrid, which later controls
' whether renaming is offered.
Imports System.IO
Imports System.Threading
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinTree
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the chosen file name into an INI file under InstallFolder through WriteIniString, then
    ''' runs a command under the Program Files folder through Shell with style 2, which is minimized
    ''' with focus; nothing happens if the dialog is cancelled.
    ''' </summary>
    Private Sub OnOpenProgramFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlg As OpenFileDialog = New OpenFileDialog()
        Dim s1, s2 As String
        s1 = DecodeString(11947)
        dlg.Filter = DecodeString(55653)
        If (dlg.ShowDialog(Me) = DialogResult.OK) Then
            Dim PelmeLin As String = InstallFolder & DecodeString(55720)
            Dim str As String = PelmeLin
            s1 = DecodeString(50190)
            s2 = DecodeString(55769)
            str = WriteIniString(s1, s2, dlg.FileName(), PelmeLin)
            Dim PelmeLinPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            Dim sCmd As String = PelmeLinPath & DecodeString(55782)
            Dim lRetVal As Integer = Shell(sCmd, 2)
        End If
    End Sub

    Private Sub OnBlankClick()

    End Sub

    Sub ShowTreeView()
        Dim Doc As FileStream = Nothing
        ' The layout file path is fixed relative to InstallFolder, so a missing file makes the
        ' FileStream constructor throw before any pane is changed.
        Dim s As String = InstallFolder & DecodeString(47451)
        Dim ugp1 As Infragistics.Win.UltraWinDock.DockableControlPane = New Infragistics.Win.UltraWinDock.DockableControlPane
        Try
            Doc = New FileStream(s, FileMode.Open, FileAccess.Read)
            Me.ToolB.LoadFromXML(DirectCast(Doc, Stream))

            StatusMessages.StatusText = DecodeString(43160)
            Show2()
            ' The pane hosting TreeView is captioned with Value2 only after Show2 has run.
            Me.ToolB.ControlPanes.Item(Me.TreeView).Text = Value2
            If EnvePage Then
            Else
                ' When EnvePage is False, the first pane of the first dock area is closed, which
                ' requires the loaded layout to have at least one dock area holding at least one
                ' pane.
                ugp1 = Me.ToolB.DockAreas.Item(0).Panes.Item(0)
                ugp1.Closed = True
            End If

            Me.ToolB.Visible = True
            ' ShowGrid becomes True only when every step above succeeded; UpdateRenameOnMouseDown
            ' reads it to enable renaming.
            ShowGrid = True
        Finally
            ' With no Catch, a load error still propagates, but the file handle is released here
            ' either way.
            If Doc IsNot Nothing Then Doc.Close()
        End Try
    End Sub

    Private Sub txtR_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtR.ValueChanged

    End Sub

    Private Sub OnFirstCommandClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FiltersToolStripMenuItem.Click
        ShowProgressDialog()
    End Sub

    ''' <summary>
    ''' ActiveScanForm is overwritten even when the child is not a MainForm, or is Nothing if no
    ''' child is open; RemoveBackground runs only for a MainForm.
    ''' </summary>
    Private Sub OnActiveChildCheck(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BgrButton.Click, BackgroundToolStripMenuItem.Click
        ActiveScanForm = Me.ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            Dim Frm As MainForm = DirectCast(ActiveScanForm, MainForm)
            RemoveBackground()
        End If
    End Sub

    Private Sub OnCommandTwoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGain.Click, GaineToolStripMenuItem.Click
        RefreshChildStatus()
    End Sub

    Private Sub OnCommandThreeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSM.Click, DewowToolStripMenuItem.Click
        RunFastFftDialog()
    End Sub

    Private Sub OnCommandFourClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubDcButton.Click, DCToolStripMenuItem.Click
        ShowReportDialog()
    End Sub

    Private Sub OnChildSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSurface.Click, SurfaceToolStripMenuItem.Click
        ' No type check here, so GetSurface sees whatever child is active, possibly Nothing.
        ActiveScanForm = Me.ActiveMdiChild
        GetSurface()
    End Sub
    Private Sub OnVelocityAnalysisClick2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsHyperbola.Click
        ActiveScanForm = Me.ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            Dim Frm As MainForm = DirectCast(ActiveScanForm, MainForm)
            CallVelocityAnalysis()
        End If
    End Sub

    Private Sub OnCommandSixClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbStack.Click
        ActiveScanForm = Me.ActiveMdiChild
        ShowInfoDialog()
    End Sub

    Private Sub OnCommandSevenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLockP.Click
        ActiveScanForm = Me.ActiveMdiChild
        OnSettingsClick()
    End Sub

    Private Sub OnCommandEightClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbMigr.Click
        OnDConstDialogClick()
    End Sub

    Private Sub OnCommandNineClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbBath.Click
        ActiveScanForm = Me.ActiveMdiChild
        ConfirmOrShowDialog()
    End Sub

    Private Sub OnLayersClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbLayers.Click
        CallLayers()
    End Sub
    Private Sub OnShowDialogClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbMacro.Click
        ActiveScanForm = Me.ActiveMdiChild
        Dim ival As DialogResult
        ival = dlgOpenMacro.ShowDialog()
    End Sub

    Private Sub OnCommandElevenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbStopMacro.Click
        StopMacroRecording()
    End Sub

    Private Sub lblRec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblRec.Click

    End Sub
    Private Sub OnOpenChildReportClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Copies sample count, work file path and time range from the MainForm labels into shared
        ' values before the TestCh child is created and shown; CLng and CSng throw if a label
        ' holds non-numeric text.
        ActiveScanForm = Me.ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            Dim Frm As MainForm = DirectCast(ActiveScanForm, MainForm)
            Globals.SampleCount = CLng(Frm.lblSampl.Text)
            WorkFilePath = Frm.lblTempF.Text
            TimeRangeNs = CSng(Frm.lblRange.Text)
            LastOpenedChildForm = New TestCh
            LastOpenedChildForm.MdiParent = Me
            LastOpenedChildForm.Show()
        End If
    End Sub

    Private Sub MenuStrip_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MenuStrip.ItemClicked

    End Sub
    Private Sub OnContextMenuOpening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmData.Opening
        ' Item 0 is enabled only when a node is active and its text equals ProjectName; with no
        ' active node it is disabled.
        If treeFiles.ActiveNode Is Nothing OrElse treeFiles.ActiveNode.Text <> ProjectName Then
            cmData.Items(0).Enabled = False
        Else
            cmData.Items(0).Enabled = True
        End If
    End Sub
    Private Sub OnDeleteNodeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateNewToolStripMenuItem.Click
        Dim s As String
        s = Me.treeFiles.ActiveNode.Text

        ' Only the project node triggers creation; other nodes do nothing.
        If s = ProjectName Then
            Text65 = Nothing
            Dim sCheck As String = DisplayAuthor & DecodeString(11907) & ProjectName & DecodeString(11907) & ExportFileName
            ' Probes ProjectName0, ProjectName1 and so on in the project folder and stops at the
            ' first missing name; if the first two exist, NLine ends at 2 and sCheck names
            ' ProjectName2.
            Dim NLine As Short = 0
            For i As Short = 0 To 32000        '// przewiduje max.32000 projektów w jednym katalogu
                sCheck = DisplayAuthor & DecodeString(11907) & ProjectName & DecodeString(11907) & ProjectName & CStr(NLine) & DecodeString(15173)
                If Not File.Exists(sCheck) Then Exit For
                NLine += 1
            Next
            ' Opening in Binary mode creates the file if absent, so this open and close leaves an
            ' empty file with the new name.
            Dim fNr As Integer = FreeFile()
            FileOpen(fNr, sCheck, OpenMode.Binary)
            FileClose(fNr)

            ' The tree is rebuilt so the new file shows before Shell opens it with normal focus
            ' after a short pause.
            CallNodes()
            treeFiles.Refresh()
            Dim app As String
            Thread.Sleep(50)
            app = DecodeString(29234) & sCheck
            Dim lRetVal As Integer = Shell(app, 1)
        End If
    End Sub
    Private Sub OnRenameFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameProjectToolStripMenuItem.Click
        ' Any error jumps to EndIt and is shown in a message box; steps already done, such as the
        ' folder move, are not undone.
        On Error GoTo EndIt
        Dim sst As String
        SaveFileDialog1.FileName = ""
        SaveFileDialog1.InitialDirectory = DisplayTitle

        SaveFileDialog1.Filter = DecodeString(54790)
        SaveFileDialog1.ShowDialog()

        ' FileName was cleared before the dialog, so an empty value means it was cancelled.
        If SaveFileDialog1.FileName <> "" Then
            Dim sApp As String
            Dim stmp As String
            Dim tmpPath As String = DisplayAuthor
            Dim fullName As String = SaveFileDialog1.FileName
            Dim lastName As String = My.Computer.FileSystem.GetName(fullName)
            Dim parentPath As String = My.Computer.FileSystem.GetParentPath(fullName)
            sApp = SaveFileDialog1.FileName & DecodeString(11907) & DisplayComment & DecodeString(54626)
            sst = lastName.ToString & DecodeString(54626)
            stmp = lastName.ToString
            sApp = parentPath & DecodeString(11907) & DisplayComment
            ' Removing every occurrence of the suffix from the chosen path gives the new folder
            ' path; the project folder at DisplayAuthor is moved there.
            Dim dirName As String = fullName.Replace(DecodeString(54626), "")
            My.Computer.FileSystem.MoveDirectory(tmpPath, dirName)
            DisplayAuthor = dirName
            Dim tmpName As String = My.Computer.FileSystem.GetName(dirName)
            dirName = SaveFileDialog1.FileName
            Dim newTmpName As String = dirName.Replace(DecodeString(54626), "")
            ' sApp is the old inner file, now inside the moved folder, and sst is the new file
            ' name; RenameFile takes only a name, not a path, and is skipped when both match.
            sApp = newTmpName & DecodeString(11907) & DisplayComment & DecodeString(54626)
            sst = tmpName.ToString & DecodeString(54626)

            If sApp <> sst Then My.Computer.FileSystem.RenameFile(sApp, sst)

            ' DisplayAuthor follows the moved folder; DisplayComment is updated only after the
            ' move and rename, and before CallNodes, so the tree is rebuilt from the new folder.
            DisplayComment = tmpName.ToString
            DisplayAuthor = parentPath & DecodeString(11907) & DisplayComment
            CallNodes()
            treeFiles.Refresh()
            ' The first tree group caption shows the new project name.
            Me.TreeView.Groups(0).Text = tmpName.ToString
        End If
EndIt:
        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    Private Sub UpdateRenameOnMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ProjectToolStripMenuItem.MouseDown
        ' Renaming is offered only after ShowTreeView has completed, since ShowGrid is set only
        ' there.
        If ShowGrid Then
            Me.RenameProjectToolStripMenuItem.Enabled = True
        Else
            Me.RenameProjectToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub ShowEnvelopeDialog()
        ' Loads global settings from the MainForm before showing Envelope modally; for other
        ' children or none, no dialog appears.
        ActiveScanForm = Me.ActiveMdiChild
        If TypeOf ActiveScanForm Is MainForm Then
            Dim Frm As MainForm = DirectCast(ActiveScanForm, MainForm)
            Frm.GetGlobalSettings()
            Dim ival As DialogResult
            ival = Envelope.ShowDialog()
        End If
    End Sub

    Private Sub OnEnvelopeClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsEnvelope.Click, EnvelopeToolStripMenuItem.Click
        ShowEnvelopeDialog()
    End Sub
    Sub CeateEnvelope()
        ' DoEnvelope runs twice, first with _envelopePass False and then True, leaving the flag
        ' True; LogFolder then takes WorkFilePath.
        _envelopePass = False
        DoEnvelope()
        _envelopePass = True
        DoEnvelope()
        LogFolder = WorkFilePath
    End Sub
End Class
End Namespace
