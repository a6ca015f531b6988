' Prepares the program's folders, temporary files, registry entry and settings before this window
' is shown. StartAplicationX first renames or moves older folders under the user's Documents
' folder to their current names, then creates any missing ones through EnsureDataDirectory and
' EnsureRecentDirectory, which work on the shared _currentPath field. It then reads the install
' folder from a registry key under the current user, builds file paths from it, saves the toolbar
' layout and calls ReadINI. After ReadINI, folder paths that do not exist are replaced by
' Documents defaults, and the language file and palette file path are chosen. Because of On Error
' Resume Next, a failing step is skipped and the next one runs.
Imports System.IO
Imports Microsoft.Win32
Imports App

Namespace PelmeLin
    Partial Public Class MDIParent1
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The order of steps matters: old folders are moved before the existence checks, so an
        ''' existing old folder becomes the new one and no empty folder is created beside it;
        ''' InstallFolder is read before any path is built from it; and ReadINI runs before the
        ''' fallbacks and language choice that use its values.
        ''' </summary>
        Public Sub StartAplicationX()
            'Creare de directoare la prima rulare dupa instalare

            On Error Resume Next

            EncoderState.Text08 = System.IO.Path.GetTempPath
            _documentsPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
            ' Only this first folder is renamed instead of moved; the new name is a bare name and
            ' not a full path.
            Dim sdName As String = _documentsPath & StringTable.DecodeString(48381)
            Dim sOldName As String = StringTable.DecodeString(48438)

            If My.Computer.FileSystem.DirectoryExists(sdName) Then
                ' RenameDirectory keeps the folder in its parent and changes only its name, which
                ' is why sOldName has no _documentsPath in front.
                FileIO.FileSystem.RenameDirectory(sdName, sOldName)
            End If

            sdName = _documentsPath & StringTable.DecodeString(48477)
            Dim sdNameNew As String = _documentsPath & StringTable.DecodeString(48496)
            If My.Computer.FileSystem.DirectoryExists(sdName) Then
                ' Directory.Move fails when sdNameNew already exists; the error is skipped and the
                ' old folder stays where it is.
                Directory.Move(sdName, sdNameNew)
            End If

            Dim oldDir As String
            Dim newDir As String = _documentsPath & StringTable.DecodeString(48539)
            oldDir = _documentsPath & StringTable.DecodeString(48620)

            Dim dataDir As String = _documentsPath & StringTable.DecodeString(48661)
            ' EnsureDataDirectory reads the shared _currentPath, so the field is set just before
            ' each call, here and below.
            If Not Directory.Exists(dataDir) Then
                _currentPath = dataDir
                EnsureDataDirectory()
            End If

            On Error Resume Next

            ' Each pair moves an old folder to its new location only when the old one exists; if
            ' the new one also exists, the failing move is skipped and both stay.
            If My.Computer.FileSystem.DirectoryExists(oldDir) Then
                Directory.Move(oldDir, newDir)
            End If

            newDir = _documentsPath & StringTable.DecodeString(48728)
            oldDir = _documentsPath & StringTable.DecodeString(19088)
            If My.Computer.FileSystem.DirectoryExists(oldDir) Then
                Directory.Move(oldDir, newDir)
            End If

            newDir = _documentsPath & StringTable.DecodeString(48781)
            oldDir = _documentsPath & StringTable.DecodeString(48850)
            If My.Computer.FileSystem.DirectoryExists(oldDir) Then
                Directory.Move(oldDir, newDir)
            End If

            newDir = _documentsPath & StringTable.DecodeString(48879)
            oldDir = _documentsPath & StringTable.DecodeString(48954)
            If My.Computer.FileSystem.DirectoryExists(oldDir) Then
                Directory.Move(oldDir, newDir)
            End If

            newDir = _documentsPath & StringTable.DecodeString(48989)
            oldDir = _documentsPath & StringTable.DecodeString(49050)
            If My.Computer.FileSystem.DirectoryExists(oldDir) Then
                Directory.Move(oldDir, newDir)
            End If

            ' First-run branch: the main folder, which is also the target of the first move above,
            ' is still missing, so every working folder is created in turn.
            If Not Directory.Exists(_documentsPath & StringTable.DecodeString(48539)) Then
                ' A PdfOutputFolder that already holds a value is kept; the default is only filled
                ' in when it is empty.
                If EncoderState.PdfOutputFolder = "" Then
                    EncoderState.PdfOutputFolder = _documentsPath & StringTable.DecodeString(48879)
                End If

                EnsureRecentDirectory()

                ' A setting is copied into _currentPath, the folder is ensured, and _currentPath
                ' is copied back. If EnsureDataDirectory changes _currentPath, the setting follows
                ' the change.
                TextSettings.DisplayTitle = _documentsPath & StringTable.DecodeString(48539)
                _currentPath = TextSettings.DisplayTitle
                EnsureDataDirectory()
                TextSettings.DisplayTitle = _currentPath

                RunFlags.MacroPath = _documentsPath & StringTable.DecodeString(48728)
                _currentPath = RunFlags.MacroPath
                EnsureDataDirectory()
                RunFlags.MacroPath = _currentPath

                EncoderState.ImageSaveFolder = _documentsPath & StringTable.DecodeString(48661)
                _currentPath = EncoderState.ImageSaveFolder
                EnsureDataDirectory()
                EncoderState.ImageSaveFolder = _currentPath

                _currentPath = _documentsPath & StringTable.DecodeString(48989)
                EnsureDataDirectory()

                _currentPath = _documentsPath & StringTable.DecodeString(48781)
                EnsureDataDirectory()
            End If

            'se verifica daca sunt create directoarele
            If Directory.Exists(_documentsPath & StringTable.DecodeString(48539)) Then
                ' This branch also runs right after the first-run branch has created the main
                ' folder. On later starts it recreates only the subfolders that are missing.
                If EncoderState.PdfOutputFolder = "" Then
                    EncoderState.PdfOutputFolder = _documentsPath & StringTable.DecodeString(48879)
                End If

                ' EnsureRecentDirectory is called only when the chosen PDF folder does not exist.
                If Not Directory.Exists(EncoderState.PdfOutputFolder) Then
                    EnsureRecentDirectory()
                End If

                TextSettings.DisplayTitle = _documentsPath & StringTable.DecodeString(48539)
                If Not Directory.Exists(TextSettings.DisplayTitle) Then
                    _currentPath = TextSettings.DisplayTitle
                    EnsureDataDirectory()
                    TextSettings.DisplayTitle = _currentPath
                End If

                ' This folder is not created in the first-run branch; it is only made here, and it
                ' is later the fallback for GoogleEarthFolder.
                If Not Directory.Exists(_documentsPath & StringTable.DecodeString(49071)) Then
                    _currentPath = _documentsPath & StringTable.DecodeString(49071)
                    EnsureDataDirectory()
                End If

                If Not Directory.Exists(_documentsPath & StringTable.DecodeString(48989)) Then
                    _currentPath = _documentsPath & StringTable.DecodeString(48989)
                    EnsureDataDirectory()
                End If

                RunFlags.MacroPath = _documentsPath & StringTable.DecodeString(48728)
                If Not Directory.Exists(RunFlags.MacroPath) Then
                    _currentPath = RunFlags.MacroPath
                    EnsureDataDirectory()
                    RunFlags.MacroPath = _currentPath
                End If

                _currentPath = _documentsPath & StringTable.DecodeString(48781)
                If Not Directory.Exists(_currentPath) Then
                    EnsureDataDirectory()
                End If

            End If

            ' After ReadINI, a missing LayerFolder falls back to a different folder than this default.
            EncoderState.LayerFolder = _documentsPath & StringTable.DecodeString(49136)

            ' se creaza fisierele temp
            PaletteCodec.LoadedFilePath = My.Computer.FileSystem.GetTempFileName
            ' GetTempFileName creates an empty file with a unique name in the temp folder and
            ' returns its full path, so the three calls give three separate files.
            Dim start_name As String = My.Computer.FileSystem.GetName(PaletteCodec.LoadedFilePath)

            PaletteCodec.ReservedText = My.Computer.FileSystem.GetTempFileName
            start_name = My.Computer.FileSystem.GetName(PaletteCodec.ReservedText)

            PaletteCodec.OutputFilePath = My.Computer.FileSystem.GetTempFileName
            start_name = My.Computer.FileSystem.GetName(PaletteCodec.OutputFilePath)

            ' Pause and decibel modes are reset before the settings are read.
            SignalBuffers.IsPaused = False
            SignalBuffers.UseDecibels = False
            ' CreateSubKey opens the key under HKEY_CURRENT_USER or creates it. A missing value
            ' only shows a message, and InstallFolder keeps its earlier value, so every path below built
            ' from InstallFolder is based on that value.
            Dim rkey_read As Microsoft.Win32.RegistryKey = Registry.CurrentUser.CreateSubKey(StringTable.DecodeString(23309))
            ' The installer registers the program's folder; a copy that was not installed registers it here.
            If rkey_read.GetValue(StringTable.DecodeString(23350)) Is Nothing Then rkey_read.SetValue(StringTable.DecodeString(23350), Application.StartupPath & Path.DirectorySeparatorChar)
            ' The value is read again after the write above, so this branch is taken only when
            ' that write did not take effect.
            If rkey_read.GetValue(StringTable.DecodeString(23350)) Is Nothing Then
                MessageBox.Show(StringTable.DecodeString(23365), StringTable.DecodeString(5326), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' The value written above ends with the directory separator, so the paths below
                ' are built by plain concatenation.
                EncoderState.InstallFolder = CStr(rkey_read.GetValue(StringTable.DecodeString(23350)))
            End If

            Dim layoutFile As String
            ' A copy that already exists in Documents is kept; the file is copied from the install
            ' folder only when it is missing there.
            If File.Exists(_documentsPath & StringTable.DecodeString(49199)) Then

            Else
                Dim interpDest As String = _documentsPath & StringTable.DecodeString(49199)
                Dim interpSource As String = EncoderState.InstallFolder & StringTable.DecodeString(49276)
                My.Computer.FileSystem.CopyFile(EncoderState.InstallFolder & StringTable.DecodeString(49276), _documentsPath & StringTable.DecodeString(49199))
            End If

            ' From here on, resource and settings paths are built from InstallFolder, so they all
            ' rely on the registry value read above.
            PaletteAssets.TempFileName = EncoderState.InstallFolder & StringTable.DecodeString(49329)
            EncoderState.Text39 = EncoderState.InstallFolder & StringTable.DecodeString(12877)
            EncoderState.Text57 = EncoderState.InstallFolder & StringTable.DecodeString(49392)
            EncoderState.Text41 = EncoderState.InstallFolder & StringTable.DecodeString(49465)
            EncoderState.IniFilePath = EncoderState.InstallFolder & StringTable.DecodeString(49496)
            EncoderState.StartupFolder = Application.StartupPath
            AppSettings3.NameText = EncoderState.InstallFolder & StringTable.DecodeString(49537)
            AppSettings3.UnitText = EncoderState.InstallFolder & StringTable.DecodeString(49580)
            EncoderState.Text69 = EncoderState.InstallFolder & StringTable.DecodeString(23442)

            ' These assignments overwrite the earlier defaults without conditions, and they also
            ' leave _currentPath at this folder.
            _currentPath = _documentsPath & StringTable.DecodeString(48781)
            RunFlags.MacroPath = _documentsPath & StringTable.DecodeString(48728)
            TextSettings.DisplayTitle = _documentsPath & StringTable.DecodeString(48539)
            EncoderState.PdfOutputFolder = _documentsPath & StringTable.DecodeString(48879)

            AppSettings3.Title = EncoderState.InstallFolder & StringTable.DecodeString(49623)
            AppSettings3.Comment = EncoderState.InstallFolder & StringTable.DecodeString(49664)

            ' The toolbar layout is written into the install folder before ReadINI runs.
            layoutFile = EncoderState.InstallFolder & StringTable.DecodeString(47451)

            'salvam Custom Layout-ul cu toolbar-ul
            ToolB.SaveAsXML(layoutFile)

            tstTraceNr.Visible = False
            SignalBuffers.IsLooped = False

            'citim parametrii
            Call ReadINI()

            ' The tests are separate If blocks, not ElseIf, but the index can match only one
            ' value. For example, an index of 4 sets only the fifth file.
            If StatusMessages.LanguageIndex = 0 Then
                ' Only LanguageIndex 0 to 8 sets a file. Any other value leaves LanguageFile
                ' unchanged. The index is the one ReadINI has just read.
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49701)
            End If
            If StatusMessages.LanguageIndex = 1 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49744)
            End If
            If StatusMessages.LanguageIndex = 2 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49787)
            End If
            If StatusMessages.LanguageIndex = 3 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49830)
            End If
            If StatusMessages.LanguageIndex = 4 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49871)
            End If
            If StatusMessages.LanguageIndex = 5 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49914)
            End If
            If StatusMessages.LanguageIndex = 6 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(49957)
            End If
            If StatusMessages.LanguageIndex = 7 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50000)
            End If
            If StatusMessages.LanguageIndex = 8 Then
                StatusMessages.LanguageFile = EncoderState.InstallFolder & StringTable.DecodeString(50043)
            End If

            ' The fallbacks below use values set by ReadINI. A folder that was deleted or that
            ' points somewhere else is replaced by its Documents default.
            If Not Directory.Exists(EncoderState.ImageSaveFolder) Then
                EncoderState.ImageSaveFolder = _documentsPath & StringTable.DecodeString(48661)
            End If

            If Not Directory.Exists(EncoderState.PdfOutputFolder) Then
                EncoderState.PdfOutputFolder = _documentsPath & StringTable.DecodeString(48879)
            End If

            If Not Directory.Exists(EncoderState.LayerFolder) Then
                EncoderState.LayerFolder = _documentsPath & StringTable.DecodeString(48989)
            End If

            If Not Directory.Exists(RunFlags.MacroPath) Then
                RunFlags.MacroPath = _documentsPath & StringTable.DecodeString(48728)
            End If

            ' This falls back to the folder that the check branch above creates when it is
            ' missing.
            If Not Directory.Exists(EncoderState.GoogleEarthFolder) Then
                EncoderState.GoogleEarthFolder = _documentsPath & StringTable.DecodeString(49071)
            End If

            EncoderState.Text11 = String.Empty

            ' A nonzero PaletteTransform is appended to the path as text. For example, 3 gives InstallFolder, the
            ' decoded part, then "3", then SelectedPaletteName.
            If EncoderState.PaletteTransform = 0 Then
                ' With PaletteTransform 0 the path is built from the palette asset path instead of
                ' from InstallFolder.
                EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & StringTable.DecodeString(11907) & EncoderState.SelectedPaletteName
            Else
                EncoderState.ActivePaletteFilePath = EncoderState.InstallFolder & StringTable.DecodeString(12877) & EncoderState.PaletteTransform & EncoderState.SelectedPaletteName
            End If

            ' This catches a concatenation above that gave an empty string, and falls back to the
            ' PaletteTransform 0 form.
            If EncoderState.ActivePaletteFilePath = "" Then
                EncoderState.ActivePaletteFilePath = PaletteAssets.TempFileName & StringTable.DecodeString(11907) & EncoderState.SelectedPaletteName
            End If

            EncoderState.Flag33 = True

            ' This comes last, so the main form is hidden and this window shown only after every
            ' path and setting has been prepared.
            My.Forms.MainForm.Visible = False
            Me.Show()

        End Sub
    End Class
End Namespace
