' Runs a batch from the dialog's file lists in one of two modes chosen by App.AppState.IsBusy. In
' the first mode the files in lstFilePathReal are loaded twice through
' App.BinaryDataLoader.LoadSampleFile. Between the two loads, export folders are created under
' App.AppState.ExportPath and their paths are collected in App.AppState.ExportFiles. In the second
' mode each entry of lstFiles is run: lines of a script file are fed to ParseLine, a free output
' name is chosen, and CreateFileGSF is called. Afterwards the temporary files in lstTempP are
' deleted. Cancel and form closing share state with this loop through App.AppState.HasMarkers and
' OK_Button.Enabled.
Imports System.IO

Namespace PelmeLin
Partial Public Class dlgBath
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Both branches end by closing the dialog on success, and every validation failure exits early
    ''' with a message box instead.
    ''' </summary>
    Private Sub HandleProcessClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' The index is a Short, and the CShort conversions below throw an overflow exception if a
        ' list holds more than 32767 items.
        Dim i As Short

        ' When IsBusy is True only lstFiles and lstFilePathReal are used, and txtPath and lstMacro
        ' are not checked.
        If App.AppState.IsBusy Then
            '**************************************
            ' Solicita Files para procesar ...
            '* debe tener al menos 1
            '***************************************
            If lstFiles.Items.Count <= 0 Then
                ' Value2 is read right after each Show2 call and stored, so the first text is kept
                ' before StatusText is overwritten for the second. The two texts are then joined
                ' with a separator string in a single message box.
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16749)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16764)
                App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2
                Dim aa = MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & App.StatusMessages.LastMessage)
                Exit Sub
            End If
            ' Cargo los files a procesar ...
            '*******************************
            i = CShort(lstFilePathReal.Items.Count - 1)
            ' Only files that exist advance the bar, so it can stop short of Maximum when some
            ' paths are missing.
            pbFunction.Maximum = lstFilePathReal.Items.Count
            pbFunction.Minimum = 0
            pbFunction.Value = 0
            i = 0

            ' IsLocked stays True only while the export folders are being worked out, and is
            ' cleared once they exist.
            App.AppState.IsLocked = True
            ' ExportFiles starts with one empty slot, and the loops below grow it with ReDim
            ' Preserve. If neither loop adds anything, that empty slot is all it holds.
            App.AppState.ExportFiles = New String(0) {}
            Dim VarStr1 As String
            Dim ArrayGuardaLargosLineas(0) As Integer
            ' Starting at -1 makes the first existing file write index 0. The array is declared
            ' with one element, so it holds a single 0 when no file exists.
            Dim VarEntLag As Integer = -1
            Dim VarConta As Integer
            Dim varcarpCreada As String

            Dim lpp As Integer

            ' First pass. FileChannelCount is recorded before LoadSampleFile runs for the file, so each
            ' entry holds the value left over from the previous load.
            For i = 0 To lstFilePathReal.Items.Count - 1
                VarStr1 = lstFilePathReal.Items(i)
                If File.Exists(VarStr1) Then
                    VarEntLag += 1
                    ReDim Preserve ArrayGuardaLargosLineas(VarEntLag)
                    ArrayGuardaLargosLineas(VarEntLag) = App.Globals.FileChannelCount

                    App.Globals.InputFilePath = VarStr1
                    pbFunction.Value += 1
                    App.Globals.OpenedFilePath = VarStr1
                    App.BinaryDataLoader.LoadSampleFile()
                    ' A file whose FileKind is not 1 stops the first pass at that file. Folder
                    ' creation and the second pass still run over the whole list.
                    If App.BinaryDataLoader.FileKind <> 1 Then
                        Dim Varmb = MessageBox.Show(App.StringTable.DecodeString(16779) & lstFiles.Items(i) & App.StringTable.DecodeString(16790))
                        Exit For
                    End If
                End If
            Next

            ' VarConta starts at -1 so each loop below fills ExportFiles from index 0.
            VarConta = -1

            ' Not dirty: one folder per entry of ProjectFiles, named after that entry. For
            ' example, three project files give ExportFiles(0) to ExportFiles(2).
            If App.AppState.IsDirty = False Then
                For i = 0 To App.AppState.ProjectFiles.Length - 1
                    VarConta = VarConta + 1
                    ReDim Preserve App.AppState.ExportFiles(VarConta)
                    varcarpCreada = App.AppState.ExportPath & App.StringTable.DecodeString(16859) & App.AppState.ProjectFiles(i)
                    App.AppState.ExportFiles(VarConta) = varcarpCreada
                    ' If creating the folder fails, the exception is swallowed, and the path has
                    ' already been stored in ExportFiles.
                    If Not My.Computer.FileSystem.DirectoryExists(varcarpCreada) Then
                        Try
                            My.Computer.FileSystem.CreateDirectory(varcarpCreada)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
            ' Dirty: folders are numbered from 1 up to the largest recorded channel count. For
            ' example, recorded counts {0, 4, 2} give varMaximo = 4, so folders 1 to 4 are made
            ' and stored in ExportFiles(0) to ExportFiles(3).
            If App.AppState.IsDirty Then

                Dim varMaximo As Integer = 0
                For lpp = 0 To ArrayGuardaLargosLineas.Length - 1
                    If ArrayGuardaLargosLineas(lpp) > varMaximo Then
                        varMaximo = ArrayGuardaLargosLineas(lpp)
                    End If
                Next

                ' If all recorded counts are 0, no numbered folder is made and ExportFiles keeps
                ' its single empty slot.
                If varMaximo > 0 Then
                    VarConta = -1
                    For i = 0 To varMaximo - 1
                        VarConta = VarConta + 1
                        Dim VarContaSumada As Integer = i + 1

                        ReDim Preserve App.AppState.ExportFiles(VarConta)
                        varcarpCreada = App.AppState.ExportPath & App.StringTable.DecodeString(16859) & VarContaSumada
                        App.AppState.ExportFiles(VarConta) = varcarpCreada
                        If Not My.Computer.FileSystem.DirectoryExists(varcarpCreada) Then
                            Try
                                My.Computer.FileSystem.CreateDirectory(varcarpCreada)
                            Catch ex As Exception

                            End Try
                        End If

                    Next

                End If

            End If

            App.AppState.IsLocked = False

            '*************************************************
            ' Se corren los archivos...
            '******************************************

            pbFunction.Maximum = lstFilePathReal.Items.Count
            pbFunction.Minimum = 0
            pbFunction.Value = 0

            ' IsReady is True only during the second load of every file, and is reset after the
            ' completion message is shown.
            App.AppState.IsReady = True

            ' Every existing file is loaded again here, including any that came after a file which
            ' stopped the first pass.
            For i = 0 To lstFilePathReal.Items.Count - 1
                VarStr1 = lstFilePathReal.Items(i)
                If File.Exists(VarStr1) Then
                    App.Globals.InputFilePath = VarStr1
                    pbFunction.Value = pbFunction.Value + 1
                    App.Globals.OpenedFilePath = VarStr1
                    App.BinaryDataLoader.LoadSampleFile()
                End If

            Next

            App.StatusMessages.StatusText = App.StringTable.DecodeString(16868)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            MsgBox(App.StatusMessages.PreviousMessage)

            App.AppState.IsReady = False

            Close()

            Exit Sub

        End If
        If txtPath.Text = "" Then
            App.StatusMessages.StatusText = App.StringTable.DecodeString(16883)
            App.StatusMessages.Show2()
            Dim t = MsgBox(App.StatusMessages.Value2, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' ProjectPath is assigned before the existence check. If the folder does not exist, the
        ' only effect is the salmon background.
        App.AppState.ProjectPath = txtPath.Text
        If Directory.Exists(App.AppState.ProjectPath) = False Then
            txtPath.BackColor = Color.Salmon
        Else
            ' ProcessSelectedFiles runs before the list checks, so the counts tested below are the
            ' ones left after it has run.
            ProcessSelectedFiles()
            txtPath.BackColor = Color.White
            App.AppState.HasMarkers = False

            '*****************************************************************
            ' SI NO HAY ARCHIVOS EN LAs LISTAS DE ARCHIVOS
            ' hay que alertar de lo sucedido para ayudar al usuario...
            '*****************************************************************
            If Not lstFiles.Items.Count > 0 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16749)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16764)
                App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2
                Dim aa = MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & App.StatusMessages.LastMessage)
                Exit Sub
            End If

            '************************************************
            If lstMacro.Items.Count <= 0 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16898)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16913)
                App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2
                MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & App.StatusMessages.LastMessage)
                Exit Sub
            End If

            '*************************************************
            If txtPath.Text = "" Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16883)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16928)
                App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2
                Dim aa = MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & App.StatusMessages.LastMessage)
                Exit Sub
            End If
            '*************************************


            App.AppState.ProjectPath = txtPath.Text

            ' Maximum is count - 1 because Value is set to the zero-based index i at the start of
            ' each pass.
            i = CShort(lstFiles.Items.Count)
            pbFunction.Maximum = i - 1
            pbFunction.Minimum = 0
            pbFunction.Value = 0

            For i = 0 To lstFiles.Items.Count - 1
                pbFunction.Value = i

                _currentIndex = i
                GetGlobalSettings()

                ' lstTempP is indexed in step with lstFiles, so it must hold at least as many
                ' entries, in the same order.
                App.Globals.WorkFilePath = lstTempP.Items(i)
                ' An entry whose work file is missing is skipped, and no output file is created
                ' for it.
                If Not File.Exists(App.Globals.WorkFilePath) Then
                    Continue For
                End If

                lblFileN.Text = lstFiles.Items(i)
                Label1.Text = App.Globals.WorkFilePath
                ' DoEvents lets a Cancel click run during the batch. That click sets HasMarkers,
                ' which ends the loop before the next script is read.
                Application.DoEvents()
                If App.AppState.HasMarkers Then
                    Exit For
                End If

                _currentLine = ""
                Dim inStream As StreamReader

                ' The script is read from _currentFilePath and not from WorkFilePath, with a new
                ' reader opened for each entry.
                inStream = New StreamReader(_currentFilePath)
                App.RunFlags.Aborted = False
                App.RunFlags.CancelRequested = False
                App.RunFlags.SuppressResult = False
                ' OK stays disabled until the form closes, and HandleFormClosing turns it back on.
                OK_Button.Enabled = False
                App.RunFlags.IsInteractive = False
                App.RunFlags.IsCancelled = True
                ' _channelD counts the lines that contain the skip text plus the lines that were
                ' parsed. Reading stops once it reaches _channelH.
                _channelD = 0

                '****************************
                App.AppState.IsBusy = False

                ' The _channelH test runs before the prefix test, so the line that triggers the
                ' stop is still parsed if it starts with the prefix. For example, with _channelH =
                ' 2: a skip line gives 1, a prefixed line is parsed and gives 2, and the next
                ' non-skip line sets SuppressResult, is parsed if prefixed, and then reading ends.
                Do While inStream.Peek() <> -1
                    _currentLine = inStream.ReadLine()
                    If Not _currentLine.Contains(App.StringTable.DecodeString(16943)) Then
                        If _channelD = _channelH Then
                            App.RunFlags.SuppressResult = True
                        End If
                        ' The bar is reset to TotalTraceCount on each non-skip line, so during
                        ' parsing it shows trace progress rather than file progress.
                        pbFunction.Maximum = App.Globals.TotalTraceCount
                        pbFunction.Minimum = 0
                        pbFunction.Value = 0
                        If _currentLine.IndexOf(App.StringTable.DecodeString(15330)) = 0 Then
                            _listMode = False
                            App.RunFlags.IsInteractive = False
                            App.RunFlags.IsCancelled = True
                            ParseLine()
                            Application.DoEvents()
                            _channelD = _channelD + 1
                        End If
                    Else
                        _channelD = _channelD + 1
                    End If
                    If App.RunFlags.SuppressResult Then
                        Exit Do
                    End If
                Loop

                ' The output path is built from ProjectPath, the entry's name, a fixed suffix and
                ' an extension. It is kept in AppState.LastMessage, which holds the chosen name
                ' when CreateFileGSF is called.
                App.AppState.LastMessage = App.AppState.ProjectPath & App.StringTable.DecodeString(11907) & lstFiles.Items(i) & App.StringTable.DecodeString(16948) & App.StringTable.DecodeString(11735)

                '*****************************************************************
                ' Busca un nombre de archivo libre
                '*****************************************************************
                If File.Exists(App.AppState.LastMessage) Then
                    ' Numbered suffixes 0 to 100 are tried in order. If all 101 exist, the name
                    ' ending in 100 is left in place even though that file exists.
                    For p1 As Short = 0 To 100
                        App.AppState.LastMessage = App.AppState.ProjectPath & App.StringTable.DecodeString(11907) & lstFiles.Items(i) & App.StringTable.DecodeString(16948) & App.StringTable.DecodeString(4849) & p1 & App.StringTable.DecodeString(11735)
                        If Not File.Exists(App.AppState.LastMessage) Then
                            Exit For
                        End If
                    Next
                End If

                CreateFileGSF()
            Next

            ' IsCancelled is set True for each entry during parsing and only cleared here, after
            ' every entry has been processed.
            App.RunFlags.IsCancelled = False

            '*************************************************************
            ' Borra bdd moviles COMO ARCHIVOS TEMPS
            '*************************************************************
            For i4 As Short = 0 To lstTempP.Items.Count - 1
                ' The work files named in lstTempP are deleted once all entries have run,
                ' including any that were skipped because they were missing.
                If File.Exists(lstTempP.Items(i4)) Then
                    Kill(lstTempP.Items(i4))
                End If
            Next

            '********************************************
            My.Forms.MDIParent1.SaveToINI()
            '********************************************
            App.StatusMessages.StatusText = App.StringTable.DecodeString(16868)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            Dim bb = MsgBox(App.StatusMessages.PreviousMessage)
            Close()

        End If


    End Sub

    Private Sub HandleCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' HasMarkers is checked in the batch loop after DoEvents, so setting it here stops a
        ' running batch at the next entry.
        App.AppState.HasMarkers = True
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub HandleBrowseClick(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click


        ' The status text is turned into the folder browser's description through the same Show2
        ' and Value2 sequence used for message boxes.
        App.StatusMessages.StatusText = App.StringTable.DecodeString(11862)
        App.StatusMessages.Show2()
        App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
        DirectoryBrowser.Description = App.StatusMessages.PreviousMessage

        If DirectoryBrowser.ShowDialog = DialogResult.OK Then
            txtPath.Text = DirectoryBrowser.SelectedPath
            ' ProjectPath is updated as soon as a folder is picked, and the OK click reassigns it
            ' from txtPath anyway.
            App.AppState.ProjectPath = txtPath.Text
            txtPath.BackColor = Color.White

        End If


    End Sub

    Private Sub HandleFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed


    End Sub

    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' All file and macro lists are emptied on every close, so they must be filled again before
        ' the dialog is used for another batch.
        lstTempP.Items.Clear()

        lstMacro.Items.Clear()

        lstMacro2.Items.Clear()
        ListBox2.Items.Clear()

        lstFiles.Items.Clear()

        ' Re-enables OK, which the script loop disables, so a reopened dialog can start a new
        ' batch.
        OK_Button.Enabled = True


    End Sub

End Class
End Namespace
