' Keeps a four-slot recent-files list in shared EncoderState arrays, with paths in Strings02,
' display names in Strings01 and a 0/1 flag in Shorts02, in step with the menu items mnuFile1 to
' mnuFile4. SaveResentlyINI persists the list after every change. The three parallel arrays must
' always be updated together, so that one index describes one file in each. The class also holds
' MDI window commands: the layout handlers rearrange the children and then reactivate the active
' child when it is a MainForm. Two helpers create a folder if it is missing.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' RecentFile hinzufügen
    ''' </summary>
    Public Sub AddToRecentFiles()
        ' Check to see if new file is already in list of recent files.
        Dim i As Short
        ' Duplicates are found by path only. A matching name with a different path counts as a new
        ' entry. A duplicate leaves the arrays, the menus and the saved file untouched.
        Dim AlreadyOnList As Boolean
        AlreadyOnList = False
        For i = 0 To 3
            If EncoderState.OpenedFilePath = EncoderState.Strings02(i) Then
                AlreadyOnList = True
                Exit For
            End If
        Next i
        If AlreadyOnList = True Then Exit Sub
        ' RecentFileCount counts the entries added. Above 3, all four slots are full, so slot 0 is dropped
        ' and the new entry goes into slot 3. With A, B, C, D stored, adding E gives B, C, D, E.
        If EncoderState.RecentFileCount > 3 Then
            ' Array.Copy handles the overlap of source and target within one array correctly. Each
            ' of the three arrays is shifted the same way, so that index i still refers to the
            ' same file in all of them.
            Array.Copy(EncoderState.Strings02, 1, EncoderState.Strings02, 0, 3)
            EncoderState.Strings02(3) = EncoderState.OpenedFilePath
            Array.Copy(EncoderState.Strings01, 1, EncoderState.Strings01, 0, 3)
            EncoderState.Strings01(3) = EncoderState.OpenedFileName
            Array.Copy(EncoderState.Shorts02, 1, EncoderState.Shorts02, 0, 3)
            ' The stored flag is 1 only when _currentIndex is exactly 1, and 0 for every other
            ' value.
            If _currentIndex = 1 Then
                EncoderState.Shorts02(3) = 1
            Else
                EncoderState.Shorts02(3) = 0
            End If
            ' All four menu texts are rewritten because every entry has moved down one slot.
            mnuFile1.Text = EncoderState.Strings01(0)
            mnuFile2.Text = EncoderState.Strings01(1)
            mnuFile3.Text = EncoderState.Strings01(2)
            mnuFile4.Text = EncoderState.Strings01(3)
            ' RecentFileCount stays above 3 after this increment, so the append block below is skipped for a
            ' full list.
            EncoderState.RecentFileCount = EncoderState.RecentFileCount + 1
            SaveResentlyINI()
            ' txtM receives focus only in this full-list branch, not when an entry is appended.
            txtM.Focus()
        End If

        ' With fewer than four entries, the new one is appended at index RecentFileCount. Only the matching
        ' menu item is filled and made visible.
        If Not EncoderState.RecentFileCount > 3 Then
            ' RecentFileCount serves as the next free index here and can only be 0 to 3. For
            ' example, with two entries stored, the new file goes into index 2 and the count
            ' becomes 3.
            EncoderState.Strings02(EncoderState.RecentFileCount) = EncoderState.OpenedFilePath
            EncoderState.Strings01(EncoderState.RecentFileCount) = EncoderState.OpenedFileName
            If _currentIndex = 1 Then
                EncoderState.Shorts02(EncoderState.RecentFileCount) = 1
            Else
                EncoderState.Shorts02(EncoderState.RecentFileCount) = 0
            End If
            ' A menu item is made visible only when its slot first fills. The full-list branch
            ' above changes the texts but never the visibility.
            If EncoderState.RecentFileCount = 0 Then
                mnuFile1.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                mnuFile1.Visible = True
            End If
            If EncoderState.RecentFileCount = 1 Then
                mnuFile2.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                mnuFile2.Visible = True
            End If
            If EncoderState.RecentFileCount = 2 Then
                mnuFile3.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                mnuFile3.Visible = True
            End If
            If EncoderState.RecentFileCount = 3 Then
                mnuFile4.Text = EncoderState.Strings01(EncoderState.RecentFileCount)
                mnuFile4.Visible = True
            End If
            EncoderState.RecentFileCount = EncoderState.RecentFileCount + 1
            SaveResentlyINI()
        End If
    End Sub

    Private Sub OnSaveFileClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim dialog As SaveFileDialog = New SaveFileDialog()
        ' The dialog opens in the current user's Documents folder.
        dialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        dialog.Filter = StringTable.DecodeString(48292)
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            Dim fileName As String = dialog.FileName
        End If
    End Sub
    Private Sub OnExitClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Application.Exit()
    End Sub
    Private Sub OnCascadeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CascadeToolStripMenuItem.Click
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.Cascade)
        ' ActiveMdiChild is Nothing when no child is open. TypeOf then yields False, so AktivateMe
        ' is skipped. The stored ActiveScanForm is still overwritten with Nothing.
        EncoderState.ActiveScanForm = ActiveMdiChild
        If (TypeOf EncoderState.ActiveScanForm Is MainForm) Then
            Dim MainF As MainForm = DirectCast(EncoderState.ActiveScanForm, MainForm)
            MainF.AktivateMe()
        End If
    End Sub

    Private Sub OnTileVerticalClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileVerticalToolStripMenuItem.Click
        ' Same sequence as the cascade handler: the layout comes first, then the active child is
        ' recorded and reactivated.
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.TileVertical)
        EncoderState.ActiveScanForm = ActiveMdiChild
        If (TypeOf EncoderState.ActiveScanForm Is MainForm) Then
            Dim MainF As MainForm = DirectCast(EncoderState.ActiveScanForm, MainForm)
            MainF.AktivateMe()
        End If
    End Sub

    Private Sub OnTileHorizontalClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TileHorizontalToolStripMenuItem.Click
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.TileHorizontal)
        EncoderState.ActiveScanForm = ActiveMdiChild
        If (TypeOf EncoderState.ActiveScanForm Is MainForm) Then
            Dim MainF As MainForm = DirectCast(EncoderState.ActiveScanForm, MainForm)
            MainF.AktivateMe()
        End If
    End Sub

    Private Sub OnArrangeIconsClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Me.LayoutMdi(System.Windows.Forms.MdiLayout.ArrangeIcons)
    End Sub

    Private Sub OnCloseAllChildrenClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        ' Close all child forms of the parent.
        Dim ChildForm As System.Windows.Forms.Form
        ' MdiChildren returns an array taken before the loop starts, so closing children during
        ' the loop does not disturb the iteration.
        For Each ChildForm In Me.MdiChildren
            ChildForm.Close()
        Next ChildForm
    End Sub

    Private Sub DoNothing()
    End Sub

    Private Sub EnsureDataDirectory()
        ' Any exception from CreateDirectory is caught and ignored. Callers cannot rely on the
        ' folder at _currentPath existing afterwards.
        If Not My.Computer.FileSystem.DirectoryExists(_currentPath) Then
            Try
                My.Computer.FileSystem.CreateDirectory(_currentPath)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub EnsureRecentDirectory()
        ' Works like EnsureDataDirectory, but for EncoderState.PdfOutputFolder. A failure to
        ' create the folder is likewise swallowed silently.
        If Not My.Computer.FileSystem.DirectoryExists(EncoderState.PdfOutputFolder) Then
            Try
                My.Computer.FileSystem.CreateDirectory(EncoderState.PdfOutputFolder)
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
End Namespace
