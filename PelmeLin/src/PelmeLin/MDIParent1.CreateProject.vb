' Builds project folders for the MDI parent form and shows their contents. CreateProject, and
' SaveProjectAs (the CreateProjectToolStripMenuItem handler), each pick the first free PrjN folder
' name under TextSettings.DisplayTitle. They create eight fixed subfolders and an empty project
' file, then call CallNodes and LoadDockLayout. Fill mirrors a project folder into treeFiles and
' lstFiles, choosing a node image for each subfolder. The project path and name are shared through
' TextSettings.DisplayAuthor and TextSettings.DisplayComment. Fill and LaunchProjectFile build
' their paths from DisplayAuthor, so it must be set first.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports App

Imports Infragistics.Shared
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.Misc
Imports QlmLicenseLib
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinDock

Imports System.Resources
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Subfolder names come from Dir, but each folder's files are read from DisplayAuthor plus that
    ''' name, so Dir and DisplayAuthor must point at the same folder; a name missing under
    ''' DisplayAuthor makes GetFiles throw.
    ''' </summary>
    Public Sub Fill(ByVal Dir As DirectoryInfo, ByVal DirNode As TreeNode)

        Dim File As FileInfo
        Dim lcasefileName As String
        Dim rpath As String

        Dim File1 As String
        Dim File2 As String
        Dim File3 As String
        Dim File4 As String
        Dim File5 As String
        Dim File6 As String

        Dim text As String
        Dim text1 As String
        Dim text2 As String
        Dim text3 As String

        Dim Node1 As UltraTreeNode
        Dim Node2 As UltraTreeNode


        ' Extensions are tested with Contains on the lower-cased name rather than an end-of-name
        ' check, so "Run.M" becomes "run.m" and matches ".m", and "a.mlb" matches both ".m" and
        ' ".mlb" but is still added once.
        File1 = ".m"
        File2 = ".mlb"
        File3 = ".png"
        File4 = ".jpeg"
        File5 = ".jpg"
        File6 = ".gpr"

        text = ".txt"
        text1 = ".text"
        text2 = ".bmp"
        text3 = ".xls"

        ' Both controls are cleared first, so a repeat call replaces the view instead of appending
        ' duplicates.
        treeFiles.Nodes.Clear()
        lstFiles.Items.Clear()

        With Me.treeFiles
            For Each SubDir As DirectoryInfo In Dir.GetDirectories()
                rpath = SubDir.Name
                ' Each subfolder of Dir becomes a root node with left image 3, whether or not any
                ' of its files pass the filters below.
                Node1 = .Nodes.Add(rpath)
                Node1.LeftImages.Add(3)


                Dim strpath As String = TextSettings.DisplayAuthor & "\" & SubDir.Name
                Dim Dir2 = New DirectoryInfo(strpath)

                For Each File In Dir2.GetFiles
                    Dim str As Integer
                    ' Every file goes into lstFiles, including those the tree filters drop and
                    ' those in folders matching none of the StatusMessages folder names.
                    str = lstFiles.Items.Add(File)

                    ' The folder tests are separate Ifs rather than ElseIf, so each file is
                    ' checked against every folder name.
                    If (SubDir.Name = StatusMessages.ScriptFolder) Then
                        lcasefileName = LCase(File.Name)
                        ' Script folder files appear in the tree with image 1 only when their name
                        ' contains one of the six extensions set above.
                        If lcasefileName.Contains(File1) Or lcasefileName.Contains(File2) Or lcasefileName.Contains(File3) Or lcasefileName.Contains(File4) Or lcasefileName.Contains(File5) Or lcasefileName.Contains(File6) Then
                            Node2 = Node1.Nodes.Add(File.Name)
                            Dim mm As Integer
                            mm = Node2.LeftImages.Add(1)
                        End If
                    End If

                    If (SubDir.Name = StatusMessages.TextFolder) Then
                        lcasefileName = LCase(File.Name)
                        ' Text folder files need ".txt" or ".text" in the name and get image 0.
                        If lcasefileName.Contains(text) Or lcasefileName.Contains(text1) Then
                            Node2 = Node1.Nodes.Add(File.Name)
                            Dim nn As Integer
                            nn = Node2.LeftImages.Add(0)
                        End If
                    End If

                    ' The Sub, Data, Output and Result folders show every file unfiltered, with
                    ' images 5, 2, 6 and 4.
                    If (SubDir.Name = StatusMessages.SubFolder) Then
                        Node2 = Node1.Nodes.Add(File.Name)
                        Dim oo As Integer
                        oo = Node2.LeftImages.Add(5)
                    End If

                    If (SubDir.Name = StatusMessages.DataFolder) Then
                        Node2 = Node1.Nodes.Add(File.Name)
                        Dim pp As Integer
                        pp = Node2.LeftImages.Add(2)
                    End If

                    If (SubDir.Name = StatusMessages.OutputFolder) Then
                        Node2 = Node1.Nodes.Add(File.Name)
                        Dim qq As Integer
                        qq = Node2.LeftImages.Add(6)
                    End If

                    If (SubDir.Name = StatusMessages.ResultFolder) Then
                        Node2 = Node1.Nodes.Add(File.Name)
                        Dim zz As Integer
                        zz = Node2.LeftImages.Add(4)
                    End If

                    If (SubDir.Name = StatusMessages.MediaFolder) Then
                        lcasefileName = LCase(File.Name)
                        ' Media folder files appear only when the name contains ".bmp" (image 7),
                        ' so "clip.png" stays in lstFiles alone.
                        If lcasefileName.Contains(text2) Then
                            Node2 = Node1.Nodes.Add(File.Name)
                            Dim kk As Integer
                            kk = Node2.LeftImages.Add(7)
                        End If
                    End If

                    If (SubDir.Name = StatusMessages.SheetFolder) Then
                        lcasefileName = LCase(File.Name)
                        ' Because Contains is used, "book.xlsx" also matches ".xls" and is shown
                        ' with image 8.
                        If lcasefileName.Contains(text3) Then
                            Node2 = Node1.Nodes.Add(File.Name)
                            Dim ll As Integer
                            ll = Node2.LeftImages.Add(8)
                        End If
                    End If


                Next
            Next
        End With

        treeFiles.Visible = True

        EncoderState.Short52 = 2
    End Sub

    ''' <summary>
    ''' Same flow as CreateProject, but the user can rename the project or move its location through
    ''' SaveFileDialog1 before anything is created.
    ''' </summary>
    Private Sub SaveProjectAs(sender As Object, e As EventArgs) Handles CreateProjectToolStripMenuItem.Click

        Dim Flag As Boolean = False
        Dim i As Integer = 0

        ' Counts up from 1 until DisplayTitle\PrjN does not exist; with Prj1 and Prj2 present, i
        ' ends at 3 and DisplayAuthor is DisplayTitle\Prj3.
        While Flag = False

            i = i + 1

            TextSettings.DisplayAuthor = TextSettings.DisplayTitle & "\" & "Prj" & i

            If My.Computer.FileSystem.DirectoryExists(TextSettings.DisplayAuthor) Then
                Flag = False
            Else
                Flag = True
                TextSettings.DisplayAuthor = TextSettings.DisplayTitle & "\" & "Prj" & i
            End If

        End While

        ' These assignments happen before the dialog, so after a cancel ShowGrid is True and
        ' DisplayAuthor and DisplayComment keep the probed PrjN values, though no folder was
        ' created.
        TextSettings.ShowGrid = True
        TextSettings.DisplayComment = "Prj" & i

        SaveFileDialog1.FileName = TextSettings.DisplayComment
        SaveFileDialog1.Filter = StringTable.DecodeString(54790)
        SaveFileDialog1.InitialDirectory = TextSettings.DisplayTitle

        If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' An empty file name counts like a cancel and only refocuses txtM.
            If SaveFileDialog1.FileName <> "" Then
                Dim string2 As String
                Dim strFileName As String = SaveFileDialog1.FileName
                Dim strParent As String = My.Computer.FileSystem.GetParentPath(strFileName)
                Dim strName As String = My.Computer.FileSystem.GetName(strFileName)

                ' Replace removes every occurrence of the decoded suffix from the chosen name, not
                ' just a trailing one; the result becomes the folder and file base name.
                TextSettings.DisplayComment = strName.Replace(StringTable.DecodeString(54626), "")
                ' DisplayAuthor now follows the folder the user picked, which may lie outside
                ' DisplayTitle.
                TextSettings.DisplayAuthor = strParent & "\" & TextSettings.DisplayComment

                ' CreateDirectory also creates missing parent folders, so the first call creates
                ' the project folder itself, and folders that already exist cause no error.
                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.ScriptFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.OutputFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.TextFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.SubFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.DataFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.ResultFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.MediaFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                string2 = strParent & "\" & TextSettings.DisplayComment & "\" & StatusMessages.SheetFolder
                My.Computer.FileSystem.CreateDirectory(string2)

                ' The project file sits inside its own folder: parent C:\Work and name Demo give
                ' C:\Work\Demo\Demo followed by the decoded suffix.
                _projectFilePath = TextSettings.DisplayAuthor & "\" & TextSettings.DisplayComment & StringTable.DecodeString(54626)

                Dim FileNumberm As Integer
                FileNumberm = FreeFile()

                ' Binary mode creates the file when it is absent; opening and closing without
                ' writing leaves a new project with an empty file.
                FileOpen(FileNumberm, _projectFilePath, OpenMode.Binary)
                FileClose(FileNumberm)

                ' CallNodes runs only after the folders and project file exist on disk; the group
                ' caption and dock layout follow.
                CallNodes()

                TreeView.Groups(0).Text = TextSettings.DisplayComment
                treeFiles.Refresh()

                txtM.Focus()

                LoadDockLayout()
                TextSettings.ShowGrid = True
                ' Leaves early so the shared txtM.Focus at the end is skipped, since this path has
                ' already focused it.
                Exit Sub
            End If
        End If

        txtM.Focus()
    End Sub

    ''' <summary>
    ''' Creates the next free PrjN project directly under DisplayTitle with no dialog, then runs the
    ''' same setup sequence as SaveProjectAs.
    ''' </summary>
    Public Sub CreateProject()

        Dim i As Integer
        Dim Flag As Boolean = False
        Dim string2 As String

        i = 0

        While Flag = False

            i = i + 1

            TextSettings.DisplayAuthor = TextSettings.DisplayTitle & "\" & "Prj" & i

            If My.Computer.FileSystem.DirectoryExists(TextSettings.DisplayAuthor) Then
                Flag = False
            Else
                Flag = True
                TextSettings.DisplayAuthor = TextSettings.DisplayTitle & "\" & "Prj" & i
            End If


        End While

        TextSettings.DisplayComment = "Prj" & i

        ' DisplayTitle\DisplayComment is the same folder as DisplayAuthor here, because both come
        ' from the probe loop.
        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.ScriptFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.OutputFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.TextFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.SubFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.DataFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.ResultFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.MediaFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        string2 = TextSettings.DisplayTitle & "\" & TextSettings.DisplayComment & "\" & StatusMessages.SheetFolder
        My.Computer.FileSystem.CreateDirectory(string2)

        _projectFilePath = TextSettings.DisplayAuthor & "\" & TextSettings.DisplayComment & StringTable.DecodeString(54626)


        Dim FileNumberm As Integer
        FileNumberm = FreeFile()

        FileOpen(FileNumberm, _projectFilePath, OpenMode.Binary)
        FileClose(FileNumberm)

        CallNodes()


        TreeView.Groups(0).Text = TextSettings.DisplayComment
        treeFiles.Refresh()

        txtM.Focus()

        LoadDockLayout()
        TextSettings.ShowGrid = True
    End Sub

    ''' <summary>
    ''' Loads the dock layout from a file in the install folder into ToolB, sets pane captions
    ''' through StatusMessages, and makes ToolB visible.
    ''' </summary>
    Private Sub LoadDockLayout()
        Dim strpath As String
        Dim FS As FileStream = Nothing

        strpath = EncoderState.InstallFolder & StringTable.DecodeString(47451)

        Try

            ' With no Catch, a failure to open or load the layout goes to the caller after Finally
            ' runs, and the folders and project file made earlier stay on disk.
            FS = New FileStream(strpath, FileMode.Open, FileAccess.Read)

            ToolB.LoadFromXML(FS)
            ' Captions are produced by setting StatusText, calling Show2, then reading Value2; the
            ' same three steps repeat for the Velocity pane.
            StatusMessages.StatusText = StringTable.DecodeString(43160)
            StatusMessages.Show2()
            ToolB.ControlPanes(TreeView).Text = StatusMessages.Value2


            Dim node As New DockableControlPane


            ' Unless HyperbolaState.bInHyperbolaMode is True, the first pane of the first dock area is
            ' closed after loading.
            If HyperbolaState.bInHyperbolaMode <> True Then
                node = ToolB.DockAreas(0).Panes(0)
                node.Closed = True


            Else

                StatusMessages.StatusText = StringTable.DecodeString(43145)
                StatusMessages.Show2()
                ToolB.ControlPanes(Velocity).Text = StatusMessages.Value2

            End If

            Dim node1 As New DockableControlPane

            ToolB.Visible = True

        Finally

            ' FS stays Nothing if the FileStream constructor threw, so the check stops Close from
            ' being called on nothing; otherwise the stream closes on success and failure alike.
            If (FS IsNot Nothing) Then
                FS.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Opens a media file named by EncoderState.Text63 in the current project through a shell
    ''' command, only when its extension matches a fixed value.
    ''' </summary>
    Private Sub LaunchProjectFile()
        'selected file path
        Dim Pathm As String

        Pathm = TextSettings.DisplayAuthor & "\" & StatusMessages.MediaFolder & "\" & EncoderState.Text63

        Dim exstension As String

        ' Only the extension of Text63 is checked, and LCase makes that side of the comparison
        ' case-insensitive, so "A.BMP" and "a.bmp" are treated alike.
        exstension = Path.GetExtension(EncoderState.Text63)


        If (LCase(exstension) = StringTable.DecodeString(54745)) Then
            Dim Ret As Integer
            ' Shell starts the command and returns its process ID without waiting for it to
            ' finish; the file path is appended directly after the decoded command prefix.
            Ret = Shell(StringTable.DecodeString(29234) & Pathm, AppWinStyle.NormalFocus)
        End If


    End Sub

End Class
End Namespace
