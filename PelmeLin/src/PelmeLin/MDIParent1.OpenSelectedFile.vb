' Opens a data file chosen by the user and shows it in a new MDI child window, with all state
' passed through the shared App.Globals fields. OpenSelectedFile resets that state, disables the
' menus, and makes a writable copy when the file is read-only. It then picks a reader from the
' lower-cased extension: each branch raises one format flag, sets SourceFormatCode and calls its
' loader, which reads InputFilePath and may clear LoadSucceeded. A MainForm child is shown only
' when the load succeeded and FileChannelCount is 1. FileAssociation takes a path from the command
' line and, if that file exists, hands it to OpenfileNow.
Option Strict On

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller must place the full path in Globals.Text54 first, because both the file name and
    ''' the extension are taken from it. Reader calls are not wrapped in error handling, so an
    ''' exception from a loader leaves the cursor waiting and the menus disabled.
    ''' </summary>
    Private Sub OpenSelectedFile()
        ' Per-open state is cleared so that paths and flags from the previous file do not carry
        ' into this one. LoadSucceeded starts True so that a reader can signal failure by clearing
        ' it.
        TextBox1.Text = ""
        App.SampleFileConverter.TextFlag = 0
        App.Globals.ReadOnlyCopyPath = ""
        App.Globals.WorkFilePath = ""
        App.Globals.OpenedFilePath = ""
        App.Globals.StopRequested = False
        App.Globals.LoadSucceeded = True
        App.Globals.OpenedFileName = My.Computer.FileSystem.GetName(App.Globals.Text54)
        Dim extF As String = System.IO.Path.GetExtension(App.Globals.Text54)
        ' Pending window messages are processed before the wait cursor is set and the menus are
        ' disabled.
        Application.DoEvents()
        Cursor = Cursors.WaitCursor
        ' Disabling the menus and toolbars stops the user from starting another open while this
        ' one runs. Every exit path below enables them again.
        MenuStrip.Enabled = False
        ToolStrip.Enabled = False
        ToolStrip2.Enabled = False
        App.Globals.Flag20 = False
        ' GetTempFileName creates an empty temporary file and returns its path, so WorkFilePath
        ' names an existing file before any reader runs.
        App.Globals.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
        App.Globals.OpenedFilePath = App.Globals.Text54
        App.Globals.InputFilePath = App.Globals.OpenedFilePath
        App.BinaryDataLoader.Depth = 0
        Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(App.Globals.OpenedFilePath)
        ' A read-only file is copied so the readers work on a writable copy. InputFilePath is the path
        ' they use: the original (set above) or the copy.
        If fi.IsReadOnly = True Then
            ' The copy path is fixed under StartupFolder, so every read-only open reuses the same
            ' target. Passing True to File.Copy lets it overwrite a copy left from an earlier
            ' open.
            App.Globals.ReadOnlyCopyPath = App.Globals.StartupFolder & App.StringTable.DecodeString(47591)
            Try
                IO.File.Copy(App.Globals.OpenedFilePath, App.Globals.ReadOnlyCopyPath, True)
            Catch ex As Exception
            End Try
            Dim fit As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(App.Globals.ReadOnlyCopyPath)
            ' File.Copy keeps the source file's read-only attribute, so it is cleared here to make
            ' the copy writable.
            fit.IsReadOnly = False
            App.Globals.InputFilePath = App.Globals.ReadOnlyCopyPath
        End If
        ' _isBusy is cleared on every open. Only the branch that calls LoadHeader sets it True
        ' again.
        App.DataConverter._isBusy = False
        ' The extension is compared in lower case, so its case in the file name does not matter.
        ' GetExtension includes the leading dot. Each branch raises one format flag, clears the
        ' others and sets SourceFormatCode to that format's number.
        If LCase(extF) = App.StringTable.DecodeString(11735) Then
            App.Globals.Flag07 = True
            App.Globals.Flag08 = False
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag15 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 0
            App.BinaryDataLoader.LoadSampleFile()
        End If
        ' In this branch the open is refused when Int01 is 1 or 32, or when IsReadOnly is set. A
        ' refusal shows a message, restores the cursor and menus, and returns before any flag is
        ' changed or any loader is called.
        If LCase(extF) = App.StringTable.DecodeString(11744) Then
            If App.Globals.Int01 = 1 Or App.Globals.Int01 = 32 Then
                MsgBox(App.StringTable.DecodeString(47606))
                Cursor = Cursors.Default
                MenuStrip.Enabled = True : ToolStrip.Enabled = True : ToolStrip2.Enabled = True
                Exit Sub
            End If
            If App.Globals.IsReadOnly Then
                MsgBox(App.StringTable.DecodeString(47689))
                Cursor = Cursors.Default
                MenuStrip.Enabled = True : ToolStrip.Enabled = True : ToolStrip2.Enabled = True
                Exit Sub
            End If
            App.Globals.Flag07 = False
            App.Globals.Flag08 = True
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag15 = False
            App.Globals.Flag14 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 0
            App.DataConverter.LoadHeader()
            ' _isBusy is set only after LoadHeader has returned.
            App.DataConverter._isBusy = True
        End If
        If LCase(extF) = App.StringTable.DecodeString(11753) Then
            App.Globals.Flag09 = True
            App.Globals.Flag10 = False
            App.Globals.Flag08 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 1
            App.SampleFileConverter.RunConversion()
        End If
        If LCase(extF) = App.StringTable.DecodeString(11762) Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = True
            App.Globals.Flag08 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 2
            App.CalibrationData.Initialize()
        End If
        ' Both extensions lead to the same reader and the same SourceFormatCode, 3.
        If LCase(extF) = App.StringTable.DecodeString(11771) Or LCase(extF) = App.StringTable.DecodeString(11780) Then
            App.Globals.Flag09 = False
            App.Globals.Flag08 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = True
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 3
            App.Globals.Flag15 = False
            App.SpectrumFileReader.Initialize()
        End If
        ' This branch only sets Flag12 and SourceFormatCode 4. It calls no loader, so the steps
        ' after the branches run with whatever state is already loaded.
        If LCase(extF) = App.StringTable.DecodeString(11791) Then
            App.Globals.Flag09 = False
            App.Globals.Flag08 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = True
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 4
        End If
        If LCase(extF) = App.StringTable.DecodeString(11800) Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = True
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 5
            App.BinaryConverter.Convert()
        End If
        If LCase(extF) = App.StringTable.DecodeString(11809) Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = True
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.Flag16 = False
            App.Globals.SourceFormatCode = 6
            App.DataLoader.LoadDataFile()
        End If
        If LCase(extF) = App.StringTable.DecodeString(11816) Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = True
            App.Globals.Flag16 = False
            ' The format numbers are not consecutive: the codes set in this method are 0 through
            ' 6, then 12 and 13.
            App.Globals.SourceFormatCode = 12
            App.TrackFileProcessor.Execute()
        End If
        If LCase(extF) = App.StringTable.DecodeString(15991) Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.Flag16 = True
            App.Globals.SourceFormatCode = 13
            App.ReportDataLoader.LoadReportData()
        End If
        ' The child window opens only if LoadSucceeded is still True and FileChannelCount is 1. The temporary copy
        ' is deleted only on this path. ReadOnlyCopyPath is empty when no copy was made, so Kill is skipped.
        If App.Globals.LoadSucceeded = True Then
            If App.Globals.FileChannelCount = 1 Then
                ' Each successful open replaces LastOpenedChildForm with the new form. Earlier
                ' child windows stay open under this parent.
                App.Globals.LastOpenedChildForm = New MainForm
                App.Globals.LastOpenedChildForm.MdiParent = Me
                ' The caption uses OpenedFilePath, so it shows the original file name even when
                ' the data came from the read-only copy.
                App.Globals.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(App.Globals.OpenedFilePath)
                App.Globals.LastOpenedChildForm.Show()
                ' The copy is deleted after Show returns, so the reader must be finished with the
                ' file at this point.
                If App.Globals.ReadOnlyCopyPath <> "" Then
                    Kill(App.Globals.ReadOnlyCopyPath)
                End If
                MenuStrip.Enabled = True : ToolStrip.Enabled = True : ToolStrip2.Enabled = True
            End If
        End If
        ' LoadSucceeded was set True at the start, so it is False here only if the reader cleared it.
        ' Flag20 then records that.
        If Not App.Globals.LoadSucceeded = True Then
            ' When LoadSucceeded is False, no child window is opened and the read-only copy, if
            ' one was made, is left in place.
            App.Globals.Flag20 = True
            MenuStrip.Enabled = True : ToolStrip.Enabled = True : ToolStrip2.Enabled = True
        End If
        ' This final re-enable runs on every path that reaches the end, including a successful
        ' load where FileChannelCount is not 1. The enables above it are therefore repeats.
        MenuStrip.Enabled = True : ToolStrip.Enabled = True : ToolStrip2.Enabled = True
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Command() returns the program's command-line arguments as one string. Replace with Nothing
    ''' as the replacement removes every occurrence of the decoded string from it.
    ''' </summary>
    Public Sub FileAssociation()
        ' Any runtime error in this method, including one raised inside OpenfileNow, jumps to L0
        ' and is shown as a message instead of propagating.
        On Error GoTo L0
        App.Globals.FileToOpen = Replace(Command(), App.StringTable.DecodeString(47766), Nothing)
        If App.Globals.FileToOpen <> Nothing Then
            ' Dir returns an empty string when no normal file matches the path, and VB compares
            ' Nothing as an empty string, so OpenfileNow runs only when the file exists.
            If Dir(App.Globals.FileToOpen, vbNormal) <> Nothing Then
                OpenfileNow()
                Me.WindowState = FormWindowState.Maximized
            End If
        End If
        Exit Sub
L0:
        ' The error number and the description are joined with no separator between them, followed
        ' by the decoded text and _errorSuffix.
        MsgBox(App.StringTable.DecodeString(6488) & Err.Number & Err.Description & App.StringTable.DecodeString(6616) & _errorSuffix)
    End Sub

End Class
End Namespace
