' Copies a file the user picks into one of several project subfolders under
' App.TextSettings.DisplayAuthor, then rebuilds the file tree and usually opens the copy.
' DispatchMenuAction compares _currentAction with seven folder values on App.StatusMessages and
' calls the matching importer. Each importer shows OpenDialog with its own filter and keeps only
' the bare file name in the shared _selectedFileName field. It may delete an existing copy after
' an OK/Cancel prompt, copies the file with FileCopy, and calls CallNodes and treeFiles.Refresh.
' Most importers then store the name in an App setting before calling a viewer routine.
Imports System.IO
Imports System.IO.FileStream
Imports System.IO.StreamWriter
Imports Infragistics.Win.UltraWinEditors

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The tests are separate If statements, not ElseIf, so two folder values that compare equal
    ''' would run both importers in turn. If no folder value matches, nothing is imported and only
    ''' the focus moves.
    ''' </summary>
    Private Sub DispatchMenuAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddDataFileToolStripMenuItem.Click

        Dim Op As String = ""

        If _currentAction = App.StatusMessages.ScriptFolder Then Call OpenSelectedFiles()
        If _currentAction = App.StatusMessages.SubFolder Then Call ImportMultiFilterFile()
        If _currentAction = App.StatusMessages.DataFolder Then Call ImportArchiveFile()
        If _currentAction = App.StatusMessages.TextFolder Then Call ImportImageFile()
        If _currentAction = App.StatusMessages.ResultFolder Then Call ImportSpreadsheetFile()
        If _currentAction = App.StatusMessages.MediaFolder Then Call ImportDocumentFileWithCheck()
        If _currentAction = App.StatusMessages.SheetFolder Then Call ImportDocumentFile()
        ' Focus returns to txtM after every dispatch, including when the dialog was cancelled.
        txtM.Focus()
    End Sub

    ''' <summary>
    ''' Imports a .data file into ResultFolder, then passes its name through DisplayFormat to
    ''' OpenPdfDocument.
    ''' </summary>
    Private Sub ImportSpreadsheetFile()

        ' Any runtime error from here through OpenPdfDocument jumps to err, which reports "File
        ' not add" and rebuilds the tree but does not re-enable the menus.
        On Error GoTo err
        Dim Mu As String = "Data file (*.data)|*.data|All Files(*.*)|*.*"
        OpenDialog.Filter = Mu
        OpenDialog.FileName = ""

        If OpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Path As String = OpenDialog.FileName
            ' GetName keeps only the last path part, so "D:\in\a.data" becomes "a.data" and the
            ' copy keeps the same name in the target folder.
            _selectedFileName = My.Computer.FileSystem.GetName(Path)

            ' _confirmOverwrite, tested below, decides whether the overwrite prompt appears, and
            ' it is read only after this lookup runs.
            FindFileInList()

            ' Each status string is shown through Show2 and read back from Value2 before
            ' StatusText is replaced. This order gives PreviousMessage and LastMessage their own
            ' values, which the prompt places around its fixed text.
            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2

            ' OK deletes the existing copy in ResultFolder before copying. Cancel leaves without
            ' copying anything.
            If _confirmOverwrite = True Then
                If MsgBox(App.StatusMessages.PreviousMessage & " file exists, do you want to overwrite file?" & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, "Confirm") = MsgBoxResult.Ok Then
                    Kill(App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.ResultFolder + "\" + _selectedFileName)
                Else
                    ' The cancel path restores the default cursor and enables MenuStrip, ToolStrip
                    ' and ToolStrip2 so that the form stays usable after the early exit.
                    Me.Cursor = Cursors.Default
                    MenuStrip.Enabled = True
                    ToolStrip.Enabled = True
                    ToolStrip2.Enabled = True
                    Exit Sub
                End If
            End If
            Me.Cursor = Cursors.WaitCursor

            ' The path is plain concatenation, DisplayAuthor\folder\name. With base "C:\App",
            ' folder "Other" and name "a.data" it gives "C:\App\Other\a.data". The folder must
            ' already exist for FileCopy to succeed.
            Dim Path1 As String = App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.ResultFolder + "\" + _selectedFileName

            ' A copy that fails, for example because the target folder is missing, raises an error
            ' that goes to err.
            FileCopy(Path, Path1)
            Me.Cursor = Cursors.Default
            CallNodes()
            treeFiles.Refresh()
            ' OpenPdfDocument is called right after this line, so DisplayFormat must hold the bare
            ' name first.
            App.TextSettings.DisplayFormat = _selectedFileName
            OpenPdfDocument()
        End If
        ' Exit Sub keeps both the success path and a cancelled dialog from falling into the err
        ' block.
        Exit Sub
' Error path: reports the failure, resets the cursor and rebuilds the tree, so any file that was
' copied before the error still appears.
err:
        MsgBox("File not add")
        Me.Cursor = Cursors.Default
        CallNodes()
        treeFiles.Refresh()

    End Sub

    ''' <summary>
    ''' Imports a .data file into DataFolder, then passes its name through ExportFileName to
    ''' OpenSpreadsheetDocument. Unlike the other importers, this one does not call FindFileInList.
    ''' </summary>
    Private Sub ImportArchiveFile()

        On Error GoTo err
        Dim Mu As String = "Data file (*.data)|*.data|All Files(*.*)|*.*"
        OpenDialog.Filter = Mu
        OpenDialog.FileName = ""

        If OpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Path As String = OpenDialog.FileName
            _selectedFileName = My.Computer.FileSystem.GetName(Path)

            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2

            ' The existence test receives the bare name, which File.Exists resolves against the
            ' process's current directory. Kill, on OK, deletes the copy inside DataFolder.
            If System.IO.File.Exists(_selectedFileName) = True Then
                If MsgBox(App.StatusMessages.PreviousMessage & " file exists, do you want to overwrite file?" & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, "Confirm") = MsgBoxResult.Ok Then
                    Kill(App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.DataFolder + "\" + _selectedFileName)
                Else
                    Me.Cursor = Cursors.Default
                    MenuStrip.Enabled = True
                    ToolStrip.Enabled = True
                    ToolStrip2.Enabled = True
                    Exit Sub
                End If
            End If

            Me.Cursor = Cursors.WaitCursor

            Dim Path1 As String = App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.DataFolder + "\" + _selectedFileName

            FileCopy(Path, Path1)
            Me.Cursor = Cursors.Default
            CallNodes()
            treeFiles.Refresh()
            ' ExportFileName must be set before OpenSpreadsheetDocument runs.
            ' ImportDocumentFileWithCheck writes the same setting.
            App.TextSettings.ExportFileName = _selectedFileName
            OpenSpreadsheetDocument()
        End If

        Exit Sub
' This handler shows no message. It only resets the cursor and rebuilds the tree.
err:
        Me.Cursor = Cursors.Default
        CallNodes()
        treeFiles.Refresh()

    End Sub

    ''' <summary>
    ''' Copies the picked file into SheetFolder and records its name in App.Globals.Text64 without
    ''' opening it. There is no error handler here, so a failed copy raises to the caller.
    ''' </summary>
    Private Sub ImportDocumentFile()

        ' Filter entries alternate description and pattern. The first pair, cpp, is the one the
        ' dialog starts with unless FilterIndex was changed.
        Dim Mu As String = "cpp file(*.cpp)|*.cpp | htm file(*.htm)|*.htm | cs file(*.cs)|*.cs|h file(*.h)|*.h|all files(*.*)|*.*|rc file(*.rc)|*.rc|PS File (*.ps1)|*.ps1|Image File (*.jpg *.gif *.png *.bmp) |*.jpg *.gif *.png *.bmp| CSS File (*.css)|*.css| File XML (*.xml)|*.xml| File BaseXml (*.bxml)|*.bxml| Data file (*.data)|*.data"
        OpenDialog.Filter = Mu
        OpenDialog.FileName = ""

        If OpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Path As String = OpenDialog.FileName
            _selectedFileName = My.Computer.FileSystem.GetName(Path)

            FindFileInList()

            ' The status strings are built only when a prompt will actually be shown.
            If _confirmOverwrite = True Then

                App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
                App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2

                If MsgBox(App.StatusMessages.PreviousMessage & " file exists, do you want to overwrite file?" & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, "Confirm") = MsgBoxResult.Ok Then
                    ' Kill receives the bare name, which is resolved against the current
                    ' directory, not against SheetFolder.
                    Kill(_selectedFileName)
                Else
                    Me.Cursor = Cursors.Default
                    MenuStrip.Enabled = True
                    ToolStrip.Enabled = True
                    ToolStrip2.Enabled = True
                    Exit Sub
                End If
            End If
            Me.Cursor = Cursors.WaitCursor
            ' The destination is the document folder under DisplayAuthor, built the same way as in
            ' the other importers.
            Dim Path1 As String = App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.SheetFolder + "\" + _selectedFileName

            FileCopy(Path, Path1)
            Me.Cursor = Cursors.Default
            CallNodes()
            treeFiles.Refresh()

            ' Text64 is the only setting written here, and no viewer call follows.
            App.Globals.Text64 = _selectedFileName
        End If
    End Sub

    ''' <summary>
    ''' Same dialog filter as ImportDocumentFile, but the copy goes to MediaFolder, its name goes
    ''' into ExportFileName, and LaunchProjectFile runs afterward. There is no error handler, so
    ''' failures raise to the caller.
    ''' </summary>
    Private Sub ImportDocumentFileWithCheck()

        Dim Mu As String = "cpp file(*.cpp)|*.cpp | htm file(*.htm)|*.htm | cs file(*.cs)|*.cs|h file(*.h)|*.h|all files(*.*)|*.*|rc file(*.rc)|*.rc|PS File (*.ps1)|*.ps1|Image File (*.jpg *.gif *.png *.bmp) |*.jpg *.gif *.png *.bmp| CSS File (*.css)|*.css| File XML (*.xml)|*.xml| File BaseXml (*.bxml)|*.bxml| Data file (*.data)|*.data"
        OpenDialog.Filter = Mu
        OpenDialog.FileName = ""

        If OpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Path As String = OpenDialog.FileName
            _selectedFileName = My.Computer.FileSystem.GetName(Path)

            FindFileInList()

            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2

            If _confirmOverwrite = True Then
                If MsgBox(App.StatusMessages.PreviousMessage & " file exists, do you want to overwrite file?" & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, "Confirm") = MsgBoxResult.Ok Then
                    ' OK deletes the existing copy in MediaFolder, the same folder that FileCopy
                    ' writes to below.
                    Kill(App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.MediaFolder + "\" + _selectedFileName)
                Else
                    Me.Cursor = Cursors.Default
                    MenuStrip.Enabled = True
                    ToolStrip.Enabled = True
                    ToolStrip2.Enabled = True
                    Exit Sub
                End If
            End If


            Me.Cursor = Cursors.WaitCursor
            ' The media folder copy is followed by LaunchProjectFile() instead of a
            ' document viewer.
            Dim Path1 As String = App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.MediaFolder + "\" + _selectedFileName

            FileCopy(Path, Path1)
            Me.Cursor = Cursors.Default
            CallNodes()
            treeFiles.Refresh()

            ' ExportFileName is written immediately before LaunchProjectFile, which runs with the
            ' name just imported.
            App.TextSettings.ExportFileName = _selectedFileName
            LaunchProjectFile()
        End If
    End Sub

    ''' <summary>
    ''' Imports a cs, h, cpp, data or any file into SubFolder, then passes its name through
    ''' DisplayFontName to ShowImageChildWindow.
    ''' </summary>
    Private Sub ImportMultiFilterFile()

        Dim Mu1 As String = "cs file(*.cs)|*.cs"
        Dim Mu2 As String = "h file(*.h)|*.h"

        Dim Mu3 As String = "cpp file(*.cpp)|*.cpp"
        Dim Mu4 As String = "Data file(*.data)|*.data"
        Dim Mu5 As String = "all files(*.*)|*.*"


        ' Joining with "| " gives text like "cs file(*.cs)|*.cs| h file(*.h)|*.h", which
        ' alternates five descriptions with their patterns. This keeps the even count of parts
        ' that the filter syntax needs.
        OpenDialog.Filter = Mu1 + "| " + Mu2 + "| " + Mu3 + "| " + Mu4 + "| " + Mu5
        OpenDialog.FileName = ""

        If OpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Path As String = OpenDialog.FileName
            _selectedFileName = My.Computer.FileSystem.GetName(Path)

            FindFileInList()

            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2

            If _confirmOverwrite = True Then
                If MsgBox(App.StatusMessages.PreviousMessage & " file exists, do you want to overwrite file?" & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, "Confirm") = MsgBoxResult.Ok Then
                    ' OK deletes the copy in SubFolder, the same folder that FileCopy writes to
                    ' below.
                    Kill(App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.SubFolder + "\" + _selectedFileName)
                Else

                    Me.Cursor = Cursors.Default
                    MenuStrip.Enabled = True
                    ToolStrip.Enabled = True
                    ToolStrip2.Enabled = True
                    Exit Sub
                End If
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim Path1 As String = App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.SubFolder + "\" + _selectedFileName

            FileCopy(Path, Path1)
            Me.Cursor = Cursors.Default
            CallNodes()
            treeFiles.Refresh()

            ' DisplayFontName is set before ShowImageChildWindow runs.
            App.TextSettings.DisplayFontName = _selectedFileName
            ShowImageChildWindow()
        End If
        ' This reset also runs when the dialog was cancelled, leaving the default cursor either
        ' way.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Imports a ps, ai or any file into TextFolder, then passes its name through ExportFolder to
    ''' OpenOfficeDocument. There is no error handler, so failures raise to the caller.
    ''' </summary>
    Private Sub ImportImageFile()

        Dim Mu1 As String = "ps file(*.ps)|*.ps"
        Dim Mu2 As String = "ai file(*.ai)|*.ai"
        Dim Mu3 As String = "all files(*.*)|*.*"

        OpenDialog.Filter = Mu1 + "| " + Mu2 + "| " + Mu3
        OpenDialog.FileName = ""

        If OpenDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            Dim Path As String = OpenDialog.FileName
            _selectedFileName = My.Computer.FileSystem.GetName(Path)

            FindFileInList()

            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2

            If _confirmOverwrite = True Then
                If MsgBox(App.StatusMessages.PreviousMessage & " file exists, do you want to overwrite file?" & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, "Confirm") = MsgBoxResult.Ok Then
                    ' OK deletes the copy in TextFolder, the same folder that FileCopy writes to
                    ' below.
                    Kill(App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.TextFolder + "\" + _selectedFileName)
                Else
                    Me.Cursor = Cursors.Default
                    MenuStrip.Enabled = True
                    ToolStrip.Enabled = True
                    ToolStrip2.Enabled = True
                    Exit Sub
                End If
            End If
            Me.Cursor = Cursors.WaitCursor
            Dim Path1 As String = App.TextSettings.DisplayAuthor + "\" + App.StatusMessages.TextFolder + "\" + _selectedFileName

            FileCopy(Path, Path1)
            Me.Cursor = Cursors.Default
            CallNodes()
            treeFiles.Refresh()

            ' ExportFolder receives the bare file name, not a folder path, before
            ' OpenOfficeDocument runs.
            App.TextSettings.ExportFolder = _selectedFileName

            OpenOfficeDocument()
            ' Resets the cursor again after OpenOfficeDocument returns.
            Me.Cursor = Cursors.Default
        End If
    End Sub

End Class
End Namespace
