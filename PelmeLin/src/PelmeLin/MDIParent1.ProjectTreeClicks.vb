' Opens the project-tree file that the user double-clicks. ChooseTreeNode runs on every single
' click and stores the clicked node's folder and name in App.TextSettings.DisplayLabelX/Y.
' DispatchMenuCommand reads only those stored labels: it compares DisplayLabelX with each folder
' name in App.StatusMessages, copies DisplayLabelY into the setting that folder's opener reads,
' and calls that opener. Each opener joins DisplayAuthor, the folder name and the file name into a
' full path. It then compares the lowercased extension with decoded strings and acts only on a
' match, either through Shell or by showing an MDI child window.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.GZip
Imports ICSharpCode.SharpZipLib.Tar
Imports System.Security.Cryptography
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinEditors
Imports QlmLicenseLib

Namespace PelmeLin
Partial Public Class MDIParent1

#Region "SINGLE CLICKS"

    ''' <summary>
    ''' A clicked node gives its folder (the node itself, or a file node's parent) to Add Data File
    ''' (_currentAction); a file node gives its folder and name to the tree's open and delete
    ''' (DisplayLabelX/Y), a folder node no folder, so that they have no file to act on.
    ''' </summary>
    Private Sub ChooseTreeNode(sender As Object, e As TreeNodeMouseClickEventArgs) Handles treeFiles.NodeMouseClick
        ' If returns e.Node.Parent when it is not Nothing and the node itself otherwise, so a
        ' top-level node counts as its own folder.
        Dim folder As TreeNode = If(e.Node.Parent, e.Node)
        _currentAction = folder.Text
        App.TextSettings.DisplayLabelX = If(e.Node.Parent Is Nothing, "", folder.Text)
        ' Folder nodes also store their own text here; the blank DisplayLabelX set above is what
        ' keeps them from being treated as files.
        App.TextSettings.DisplayLabelY = e.Node.Text
    End Sub


    ''' <summary>
    ''' Each folder is tested with a separate If rather than ElseIf, so two equal folder names in
    ''' StatusMessages would run both openers in turn. Each branch copies the name before calling
    ''' its opener, because the opener reads only that copy.
    ''' </summary>
    Private Sub DispatchMenuCommand(sender As Object, e As EventArgs) Handles treeFiles.DoubleClick
        If App.TextSettings.DisplayLabelX = App.StatusMessages.ScriptFolder Then
            App.TextSettings.DisplayUnits = App.TextSettings.DisplayLabelY
            OpenFileAndRefreshMenu()
        End If
        If App.TextSettings.DisplayLabelX = App.StatusMessages.OutputFolder Then
            App.TextSettings.DefaultSuffix = App.TextSettings.DisplayLabelY
            OpenPresentationDocument()
        End If
        If App.TextSettings.DisplayLabelX = App.StatusMessages.TextFolder Then
            App.TextSettings.ExportFolder = App.TextSettings.DisplayLabelY
            OpenOfficeDocument()
        End If
        If App.TextSettings.DisplayLabelX = App.StatusMessages.SubFolder Then
            App.TextSettings.DisplayFontName = App.TextSettings.DisplayLabelY
            ShowImageChildWindow()
        End If
        If App.TextSettings.DisplayLabelX = App.StatusMessages.DataFolder Then
            App.TextSettings.ExportFileName = App.TextSettings.DisplayLabelY
            OpenSpreadsheetDocument()
        End If
        If App.TextSettings.DisplayLabelX = App.StatusMessages.ResultFolder Then
            App.TextSettings.DisplayFormat = App.TextSettings.DisplayLabelY
            OpenPdfDocument()
        End If
        If App.TextSettings.DisplayLabelX = App.StatusMessages.MediaFolder Then
            App.Globals.Text63 = App.TextSettings.DisplayLabelY
            LaunchProjectFile()
        End If
        If App.TextSettings.DisplayLabelX = App.StatusMessages.SheetFolder Then
            App.Globals.Text64 = App.TextSettings.DisplayLabelY
            ' The program is looked for first under Program Files plus decoded string 54978. If it
            ' is not there, the same suffix is tried under the folder given by the environment
            ' variable named by decoded string 55065.
            App.AppSettings2.DefaultPath = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            If File.Exists(App.AppSettings2.DefaultPath & App.StringTable.DecodeString(54978)) Then
                App.AppSettings2.UserLabel = App.AppSettings2.DefaultPath & App.StringTable.DecodeString(54978)
            Else
                App.AppSettings2.DefaultPath = Environment.GetEnvironmentVariable(App.StringTable.DecodeString(55065))
                App.AppSettings2.UserLabel = App.AppSettings2.DefaultPath & App.StringTable.DecodeString(54978)
            End If
            ' When neither location has the program, message 55100 is shown through StatusText,
            ' Show2 and a MsgBox of Value2, and the handler returns without launching.
            If Not File.Exists(App.AppSettings2.UserLabel) Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(55100)
                App.StatusMessages.Show2()
                Dim Rep As MsgBoxResult = MsgBox(App.StatusMessages.Value2, MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            ' Here the path is DisplayAuthor, decoded piece 55115 and the file name, with no
            ' StatusMessages folder name inserted. Chr(34) on both sides passes a path containing
            ' spaces as one argument.
            Dim Arguments As String = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(55115) & App.TextSettings.DisplayLabelY
            If File.Exists(Arguments) Then
                Dim Proc As Process = Process.Start(App.AppSettings2.UserLabel, Chr(34) & Arguments & Chr(34))
            Else
                App.StatusMessages.StatusText = App.StringTable.DecodeString(55138)
                App.StatusMessages.Show2()
                Dim Rep As MsgBoxResult = MsgBox(App.StatusMessages.Value2, MsgBoxStyle.OkOnly)
            End If
        End If
    End Sub


#End Region


    Private Sub OpenPdfDocument()
        ' Path.GetExtension keeps the leading dot, and LCase makes the file side case-insensitive,
        ' so the decoded string must match a lowercase, dotted extension.
        Dim fexte As String = Path.GetExtension(App.TextSettings.DisplayFormat)

        If LCase(fexte) = App.StringTable.DecodeString(55153) Then
            ' For DisplayAuthor "A", ResultFolder "R" and file "x", the path is "A", piece 11907,
            ' "R", piece 11907, "x".
            Dim Arguments As String = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.ResultFolder & App.StringTable.DecodeString(11907) & App.TextSettings.DisplayFormat
            ShowPdfChildWindow(Arguments)
        End If
    End Sub

    Private Sub ShowPdfChildWindow(Arguments As String)
        ' Each call creates a new LoadPDF window, titled with the full path. Its wbDocument starts
        ' navigating before the window is shown.
        Dim objfrm As New LoadPDF
        objfrm.MdiParent = Me
        objfrm.Text = Arguments
        objfrm.wbDocument.Navigate(Arguments)

        'Set all MDI Childs to WindowState = Normal to avoid overlapping
        For Each objChild In Me.MdiChildren
            objChild.WindowState = FormWindowState.Normal
        Next
        objfrm.Show()

    End Sub

    Private Sub OpenSpreadsheetDocument()
        Dim Arguments As String
        Dim fexte As String

        ' The path is built before the extension is checked. A name whose extension does not match
        ' builds a path that is never used.
        Arguments = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.DataFolder & App.StringTable.DecodeString(11907) & App.TextSettings.ExportFileName

        fexte = Path.GetExtension(App.TextSettings.ExportFileName)

        If LCase(fexte) = App.StringTable.DecodeString(15173) Then
            Dim Rep As Integer
            ' The decoded command 29234 is put in front of the path. Wait is False, so Shell
            ' returns at once and the form stays responsive; the -1 timeout applies only when
            ' waiting.
            Rep = Shell(App.StringTable.DecodeString(29234) & Arguments, AppWinStyle.NormalFocus, False, -1)
        End If

    End Sub

    Private Sub OpenOfficeDocument()

        Dim Arguments As String
        Dim fexte As String

        Arguments = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.TextFolder & App.StringTable.DecodeString(11907) & App.TextSettings.ExportFolder

        fexte = Path.GetExtension(App.TextSettings.ExportFolder)

        ' Text-folder files are accepted with either of two decoded extensions, 15173 or 15182,
        ' while the spreadsheet and presentation openers accept only 15173.
        If LCase(fexte) = App.StringTable.DecodeString(15173) Or LCase(fexte) = App.StringTable.DecodeString(15182) Then
            Dim Rep As Integer
            Rep = Shell(App.StringTable.DecodeString(29234) & Arguments, AppWinStyle.NormalFocus, False, -1)
        End If

    End Sub

    Private Sub ShowImageChildWindow()
        Dim fexte As String

        fexte = Path.GetExtension(App.TextSettings.DisplayFontName)

        ' Five decoded extensions are accepted. Every image window gets Tag 1, because
        ' OpenViewCount is reset to 1 before it is copied into the Tag.
        If LCase(fexte) = App.StringTable.DecodeString(54449) Or LCase(fexte) = App.StringTable.DecodeString(54476) Or LCase(fexte) = App.StringTable.DecodeString(54485) Or LCase(fexte) = App.StringTable.DecodeString(54467) Or LCase(fexte) = App.StringTable.DecodeString(54458) Then
            App.Globals.OpenViewCount = 1

            ' LastOpenedChildForm is overwritten on each open, so it refers only to the most recently opened
            ' image window.
            App.Globals.LastOpenedChildForm = New ShowImage
            App.Globals.LastOpenedChildForm.MdiParent = Me
            App.Globals.LastOpenedChildForm.Tag = App.Globals.OpenViewCount
            App.Globals.LastOpenedChildForm.Text = App.TextSettings.DisplayFontName

            App.Globals.LastOpenedChildForm.Show()
        End If

    End Sub

    Private Sub OpenPresentationDocument()

        Dim Arguments As String
        Dim fexte As String

        ' This follows the same pattern as OpenSpreadsheetDocument, with OutputFolder and
        ' DefaultSuffix in place of DataFolder and ExportFileName.
        Arguments = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.OutputFolder & App.StringTable.DecodeString(11907) & App.TextSettings.DefaultSuffix

        fexte = Path.GetExtension(App.TextSettings.DefaultSuffix)

        If LCase(fexte) = App.StringTable.DecodeString(15173) Then
            Dim Rep As Integer
            Rep = Shell(App.StringTable.DecodeString(29234) & Arguments, AppWinStyle.NormalFocus, False, -1)
        End If

    End Sub


#Region "MISC MENU ACTIONS"

    Private Sub HandleHelpClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandleAboutClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandleWindowClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandleExitClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandleNewClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandlePrintClick(sender As Object, e As EventArgs)
    End Sub

    Private Sub HandleSaveClick(sender As Object, e As EventArgs)
    End Sub

#End Region

End Class
End Namespace
