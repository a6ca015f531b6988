' Converts a list of source files, one at a time, into a chosen output format inside a chosen
' folder. lstFiles shows each file name and lstPath holds its full path at the same index, and the
' button handlers keep the two lists in step. For each item, OK_Button_Click settles the output
' name, ConvertFile loads the source into a temp work file and App.Globals, and then one writer
' reads that file back as traces of SampleCount + 4 Singles. The fields NewExt, NewFileDim,
' NewGPRFileDim and strExt carry the current item's choices into the writers, so each must be set
' before a writer is called.
Option Explicit On

Imports System.IO
Imports System.Globalization
Namespace PelmeLin
Public Class SaveBatch
#Region "Local Variables"
    ''' <summary>
    ''' Output extension chosen by FormatComboBox_SelectedIndexChanged. OK_Button_Click swaps it in
    ''' for the source extension when building each target name.
    ''' </summary>
    Dim NewExt As String
    ''' <summary>
    ''' Full path of the current output file. OK_Button_Click sets it after any name clash is
    ''' settled, and every writer opens it by this path.
    ''' </summary>
    Dim NewFileDim As String
    ''' <summary>
    ''' Extension of the current source path. ConvertFile compares it in lower case to pick a
    ''' reader, but ConvertSEGRAW compares it exactly against ".dt1".
    ''' </summary>
    Dim strExt As String
    ''' <summary>
    ''' Buffer length used only inside ConvertSEGRAW. It is reassigned before each buffer is sized,
    ''' so no value carries over between files.
    ''' </summary>
    Dim dzLength As Long
    ''' <summary>
    ''' Full source path of the current item, taken from lstPath. It feeds InputFilePath, and
    ''' ConvertSEGRAW copies header bytes from it when the source is ".dt1".
    ''' </summary>
    Dim NewGPRFileDim As String
#End Region
    ''' <summary>
    ''' Set by Cancel_Button_Click and checked once at the start of each pass of the batch loop.
    ''' OK_Button_Click clears it before a run, so an earlier cancel does not stop the next run.
    ''' </summary>
    Dim fCancelSave As Boolean = False
    ''' <summary>
    ''' Text looked up once when the form loads and shown in Label2 while a file is being written.
    ''' </summary>
    Dim SavingText As String

    ''' <summary>
    ''' Runs the whole batch. Each message comes from setting StatusText to a key, calling Show2 and
    ''' reading Value2. The two guards show two such texts joined by a line break and return before
    ''' any control or file is touched.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If lstFiles.Items.Count <= 0 Then
            App.StatusMessages.StatusText = "16749"
            Call App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = "16764"
            Call App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2
            Dim MsgVal As MsgBoxResult = MsgBox(App.StatusMessages.PreviousMessage & vbCrLf & App.StatusMessages.LastMessage, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If txtPath.Text = "" Then
            App.StatusMessages.StatusText = "16883"
            Call App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = "16928"
            Call App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2
            Dim MsgVal As MsgBoxResult = MsgBox(App.StatusMessages.PreviousMessage & vbCrLf & App.StatusMessages.LastMessage, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' Buttons that could change the lists, the folder or start a second run are disabled for
        ' the run. Only the Load handler sets them back to enabled.
        fCancelSave = False
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        OK_Button.Enabled = False
        pbSave.Minimum = 0
        pbSave.Maximum = lstFiles.Items.Count - 1
        ListBox1.Items.Clear()
        Dim I As Int16
        Dim strFileOnly As String
        Dim strFile As String
        Dim strFileName As String
        Dim strFileExt As String
        Dim strNewFile As String
        For I = 0 To lstFiles.Items.Count - 1
            ' Cancel is seen only between files, so a file already being converted runs to its
            ' end. After Close the loop exits, and the existence check below still runs over the
            ' outputs listed so far.
            If fCancelSave = True Then
                Me.Close()
                Exit For
            End If
            pbSave.Value = I
            strFile = lstFiles.Items(I)
            Label1.Text = strFile
            NewGPRFileDim = lstPath.Items(I)
            strFileExt = Path.GetExtension(strFile)
            ' Every occurrence of the extension text in the name is replaced, not only the ending.
            ' Example: "line1.gpr" with NewExt ".sgy" gives "line1.sgy".
            strNewFile = strFile.Replace(strFileExt, NewExt)
            strFileName = txtPath.Text & "\" & strNewFile
            ' On a clash, OK deletes the existing file so the same name is reused. Cancel searches
            ' for a free numbered name instead.
            If IO.File.Exists(strFileName) Then
                strFileOnly = My.Computer.FileSystem.GetName(strFileName)
                App.StatusMessages.StatusText = "20754"
                Call App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = "15384"
                Call App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = "60966"
                Call App.StatusMessages.Show2()
                App.StatusMessages.Code = App.StatusMessages.Value2
                If MsgBox(App.StatusMessages.PreviousMessage & vbCrLf & vbCrLf & strNewFile & vbCrLf & vbCrLf & App.StatusMessages.Code & vbCrLf & vbCrLf & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Kill(strFileName)
                Else
                    ' Strips NewExt from the bare name, then tries suffixes _0 to _100 in turn.
                    ' Example: "line1.sgy" tries "line1_0.sgy", then "line1_1.sgy". If all 101
                    ' names exist, no message is shown and strFileName is left on the _100 name.
                    strFileOnly = strFileOnly.Replace(NewExt, "")
                    For A As Int16 = 0 To 100
                        strNewFile = strFileOnly & "_" & A
                        strFileName = txtPath.Text & "\" & strNewFile & NewExt
                        If Not IO.File.Exists(strFileName) Then
                            App.StatusMessages.StatusText = "14985"
                            Call App.StatusMessages.Show2()
                            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                            MsgBox(App.StatusMessages.PreviousMessage & vbCrLf & vbCrLf & strNewFile & NewExt, MsgBoxStyle.OkOnly)
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Each planned output path is recorded so the check after the loop can confirm that it
            ' was written.
            Dim Z1 As Integer = ListBox1.Items.Add(strFileName)
            NewFileDim = strFileName
            ' The extension is taken from the full source path in lstPath, not from the display
            ' name.
            strNewFile = lstPath.Items(I)
            strExt = Path.GetExtension(strNewFile)
            App.StatusMessages.StatusText = "60981"
            Call App.StatusMessages.Show2()
            Label2.Text = App.StatusMessages.Value2
            ' ConvertFile assigns another temp path before loading, so the reader and the writer
            ' work on that later file, and that later file is the one deleted at the end of the
            ' pass.
            App.Globals.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
            App.Globals.InputFilePath = NewGPRFileDim

            ' The reader must run first, because every writer depends on the temp file and on
            ' globals such as SampleCount, SampleBitDepth and TimeRangeNs that it fills.
            Call ConvertFile()
            Label2.Text = SavingText
            ' Combo index to writer: 0 uses ConvertSEGY and 1 uses ConvertSEGRAW. Both 2 and 3 use
            ' ConvertGSSI3200, so those two differ only in the extension NewExt gives the output.
            If FormatComboBox.SelectedIndex = 0 Then
                Call ConvertSEGY()
            End If
            If FormatComboBox.SelectedIndex = 1 Then
                Call ConvertSEGRAW()
            End If
            If FormatComboBox.SelectedIndex = 2 Then
                Call ConvertGSSI3200()
            End If
            If FormatComboBox.SelectedIndex = 3 Then
                Call ConvertGSSI3200()
            End If
            ' The work file is removed after each item, so no temp data carries into the next
            ' file.
            If IO.File.Exists(App.Globals.WorkFilePath) Then Kill(App.Globals.WorkFilePath)
        Next

        ' Success means that a file now exists at every recorded output path. Its content and size
        ' are not checked.
        Dim fAllExist As Boolean = True
        For I = 0 To ListBox1.Items.Count - 1
            If Not IO.File.Exists(ListBox1.Items(I)) Then
                fAllExist = False
            End If
        Next

        ' When all outputs exist the form closes after the message. Otherwise the failure message
        ' is shown and the form stays open.
        If fAllExist = True Then
            App.StatusMessages.StatusText = "60996"
            Call App.StatusMessages.Show2()
            Dim MsgVal As MsgBoxResult = MsgBox(App.StatusMessages.Value2, MsgBoxStyle.OkOnly)
            Me.Close()
        Else
            App.StatusMessages.StatusText = "61011"
            Call App.StatusMessages.Show2()
            Dim MsgVal As MsgBoxResult = MsgBox(App.StatusMessages.Value2, MsgBoxStyle.OkOnly)
        End If

    End Sub

    Public Sub NewNameEntred()

    End Sub

    ''' <summary>
    ''' Picks a reader by the source extension, compared in lower case. Each branch sets one of
    ''' Flag07 to Flag15 and a code in SourceFormatCode, then calls the reader that fills the temp file named
    ''' in WorkFilePath and the EncoderState fields the writers use. An extension not listed leaves all of
    ''' these as they were.
    ''' </summary>
    Private Sub ConvertFile()
        App.Globals.WorkFilePath = My.Computer.FileSystem.GetTempFileName()
        ' The tests are separate Ifs on distinct strings, so at most one branch runs. Each branch
        ' sets its own flag to True and the others to False, so later code can tell which reader
        ' was used.
        If LCase(strExt) = ".sgy" Then
            App.Globals.Flag07 = True
            App.Globals.Flag08 = False
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag15 = False
            ' ".sgy" and ".gpr" both use SourceFormatCode 0; only Flag07 versus Flag08 tells them
            ' apart.
            App.Globals.SourceFormatCode = 0
            Call App.BinaryDataLoader.LoadSampleFile()
        End If
        If LCase(strExt) = ".gpr" Then
            App.Globals.Flag07 = False
            App.Globals.Flag08 = True
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag15 = False
            App.Globals.Flag14 = False
            App.Globals.SourceFormatCode = 0
            ' LoadHeader runs first, and _isBusy is then set to True. Nothing in this form clears
            ' it.
            Call App.DataConverter.LoadHeader()
            App.DataConverter._isBusy = True
        End If
        If LCase(strExt) = ".dt1" Then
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
            App.Globals.SourceFormatCode = 1
            Call App.SampleFileConverter.RunConversion()
        End If
        If LCase(strExt) = ".asc" Then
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
            App.Globals.SourceFormatCode = 2
            Call App.CalibrationData.Initialize()
        End If
        ' ".cor" and ".al" share one branch, code 3 and the same reader.
        If LCase(strExt) = ".cor" Or LCase(strExt) = ".al" Then
            App.Globals.Flag09 = False
            App.Globals.Flag08 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = True
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.SourceFormatCode = 3
            App.Globals.Flag15 = False
            Call App.SpectrumFileReader.Initialize()
        End If
        ' ".alf" sets Flag12 and code 4 but calls no reader. The work file stays as
        ' GetTempFileName created it, empty, so a writer that counts traces from the file's length
        ' finds none.
        If LCase(strExt) = ".alf" Then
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
            App.Globals.SourceFormatCode = 4
        End If
        ' ".dzt" selects code 5 and the binary converter as its reader.
        If LCase(strExt) = ".dzt" Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = True
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.SourceFormatCode = 5
            Call App.BinaryConverter.Convert()
        End If
        If LCase(strExt) = ".3ds" Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = True
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = False
            App.Globals.SourceFormatCode = 6
            Call App.DataLoader.LoadDataFile()
        End If
        ' ".bln" is the only branch that sets Flag15, with code 12.
        If LCase(strExt) = ".bln" Then
            App.Globals.Flag09 = False
            App.Globals.Flag10 = False
            App.Globals.Flag11 = False
            App.Globals.Flag12 = False
            App.Globals.Flag13 = False
            App.Globals.Flag14 = False
            App.Globals.Flag07 = False
            App.Globals.Flag08 = False
            App.Globals.Flag15 = True
            App.Globals.SourceFormatCode = 12
            Call App.TrackFileProcessor.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Only raises the flag, and the batch loop acts on it before the next file. DoEvents here and
    ''' in the writers' trace loops is what lets this click be handled while a file is still being
    ''' converted.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        fCancelSave = True
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Adds source files. The filter text is built from the seven strings joined by "|".
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim strFileOnly As String
        Dim Filter1 As String = "16998"
        Dim Filter2 As String = "10991"
        Dim Filter3 As String = "11038"
        Dim Filter4 As String = "11085"
        Dim Filter5 As String = "11148"
        Dim Filter6 As String = "11193"
        Dim Filter7 As String = "11242"
        SourceFileDialog.Filter = Filter1 & "|" & Filter2 & "|" & Filter3 & "|" & Filter4 & "|" & Filter5 & "|" & Filter6 & "|" & Filter7
        SourceFileDialog.FileName = ""
        ' Several files may be chosen at once. Duplicates are not checked, so the same file can be
        ' listed and converted twice.
        SourceFileDialog.Multiselect = True
        If SourceFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Each path goes to lstPath and its bare name to lstFiles in the same order, so both
            ' land at the same index.
            For Each strFile As String In SourceFileDialog.FileNames
                strFileOnly = My.Computer.FileSystem.GetName(strFile)
                Dim Z1 As Integer = lstPath.Items.Add(strFile)
                Dim Z2 As Integer = lstFiles.Items.Add(strFileOnly)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected entry after confirmation. SelectedIndex is -1 when nothing is selected,
    ''' and the method returns at once.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim I As Integer = lstFiles.SelectedIndex
        If I < 0 Then Exit Sub
        App.StatusMessages.StatusText = "18492"
        Call App.StatusMessages.Show2()
        Dim Msgval As MsgBoxResult = MsgBox(App.StatusMessages.Value2 & vbCrLf & vbCrLf & lstFiles.Items(I), MsgBoxStyle.OkCancel)
        ' The same index is removed from both lists so that names and paths stay paired.
        If Msgval = MsgBoxResult.Ok Then
            lstFiles.Items.RemoveAt(I)
            lstFiles.EndUpdate()
            lstPath.Items.RemoveAt(I)
            lstPath.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Relabels controls from their Tag values. Only the form's direct children in Me.Controls are
    ''' visited, not controls nested inside containers.
    ''' </summary>
    Private Sub SetLanguage()
        Dim fcnString As String
        Dim currObject As System.Windows.Forms.Control
        For Each currObject In Me.Controls
            ' With Resume Next, an error on one control moves on to the next statement instead of
            ' stopping the loop.
            On Error Resume Next
            fcnString = CType(currObject.Tag, String)
            ' In VB a string compared with Nothing is also equal when empty, so both missing and
            ' empty tags are skipped.
            If fcnString = Nothing Then Continue For
            ' Only tags containing "12845" are used as lookup keys. The control's text becomes the
            ' trimmed looked-up value.
            If fcnString.Contains("12845") = False Then Continue For
            App.StatusMessages.StatusText = currObject.Tag
            Call App.StatusMessages.Show2()
            currObject.Text = Trim(App.StatusMessages.Value2)
        Next
    End Sub

    ''' <summary>
    ''' Sets the title and control texts, caches SavingText, and resets the lists, progress bar and
    ''' format choices every time the form loads.
    ''' </summary>
    Private Sub SaveBatch_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        App.StatusMessages.StatusText = "35112"
        Call App.StatusMessages.Show2()
        Me.Text = App.StatusMessages.Value2
        Call SetLanguage()
        App.StatusMessages.StatusText = "53126"
        Call App.StatusMessages.Show2()
        SavingText = App.StatusMessages.Value2
        ' Sets en-US as the default culture for the application's threads.
        Dim newCulture As CultureInfo = New CultureInfo("en-US")
        CultureInfo.DefaultThreadCurrentCulture = newCulture

        Label2.Text = ""
        Label1.Text = ""
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        OK_Button.Enabled = True
        Me.lstFiles.Items.Clear()
        lstPath.Items.Clear()
        pbSave.Minimum = 0
        pbSave.Maximum = 0
        pbSave.Value = 0
        ' The order of these four entries must match the index tests in
        ' FormatComboBox_SelectedIndexChanged and in OK_Button_Click.
        FormatComboBox.Items.Clear()
        Dim Z1 As Integer = FormatComboBox.Items.Add("16998")
        Dim Z2 As Integer = FormatComboBox.Items.Add("10991")
        Dim Z3 As Integer = FormatComboBox.Items.Add("11148")
        Dim Z4 As Integer = FormatComboBox.Items.Add("11193")
        FormatComboBox.Text = "16998"
    End Sub

    Private Sub FormatComboBox_Click(sender As Object, e As System.EventArgs) Handles FormatComboBox.Click

    End Sub

    ''' <summary>
    ''' Maps index 0 to 3 onto NewExt. Any other index, including -1 when nothing is selected,
    ''' leaves NewExt as it was.
    ''' </summary>
    Private Sub FormatComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles FormatComboBox.SelectedIndexChanged
        If FormatComboBox.SelectedIndex = 0 Then NewExt = ".sgy"
        If FormatComboBox.SelectedIndex = 1 Then NewExt = ".dt1"
        If FormatComboBox.SelectedIndex = 2 Then NewExt = ".cor"
        If FormatComboBox.SelectedIndex = 3 Then NewExt = ".al"
    End Sub

    ''' <summary>
    ''' The chosen folder goes into both txtPath and AppState.ProjectPath. Cancelling the dialog
    ''' leaves both unchanged.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        App.StatusMessages.StatusText = "11862"
        Call App.StatusMessages.Show2()
        DirectoryBrowser.Description = App.StatusMessages.Value2
        If DirectoryBrowser.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtPath.Text = DirectoryBrowser.SelectedPath
            App.AppState.ProjectPath = txtPath.Text
        Else
            Exit Sub
        End If
    End Sub


    ''' <summary>
    ''' Writes the output as a 1024-byte header region followed by fixed-size traces of 8-bit or
    ''' 16-bit unsigned samples. Sample count and time range are adjusted when SampleCount is not a
    ''' power of two.
    ''' </summary>
    Private Sub ConvertSEGRAW()
        Dim rec3rec As Long
        Dim bitsPerSample As Short = App.Globals.SampleBitDepth
        Dim sp As Short = App.Globals.SampleCount
        Dim dx As Single = App.Globals.TimeRangeNs
        Dim dt As Single = App.Globals.Factor08
        Dim fixedval As Single
        Dim temp2, temp1 As Short
        Dim cnt As Long
        Dim temp0 As Byte
        ' bytes(1025) holds 1026 bytes, and one FileGet from position 1 fills them all.
        Dim bytes(1025) As Byte
        Dim trstr As String
        Dim strout As String = Space(250)
        Dim db As Long
        Dim k As Short
        Dim nextmult As Short = 0

        ' nextmult becomes SampleCount when SampleCount is an exact power of two from 4 to 65536.
        For cnt = 2 To 16
            db = 2 ^ cnt
            If db = App.Globals.SampleCount Then
                nextmult = App.Globals.SampleCount
                Exit For
            End If
        Next

        ' Otherwise k is the exponent of the next larger power of two. SegmentIndex 0 rounds the
        ' sample count up to 2^k, and 1 rounds it down to 2^(k - 1). Example: SampleCount = 500 gives k
        ' = 9, so 512 or 256. Any other SegmentIndex leaves nextmult at 0.
        If nextmult = 0 Then
            For cnt = 2 To 16
                db = 2 ^ cnt
                If db > App.Globals.SampleCount Then
                    k = cnt
                    Exit For
                End If
            Next

            If App.SignalBuffers.SegmentIndex = 0 Then
                nextmult = 2 ^ k
            End If
            If App.SignalBuffers.SegmentIndex = 1 Then
                nextmult = 2 ^ (k - 1)
            End If
        End If

        ' The sample count written at byte 5 is the rounded value, not SampleCount.
        sp = nextmult

        ' The exact comparisons below mean that an upper-case ".DT1" source takes the built-header
        ' path, not the copied-header path.
        trstr = strExt

        ' This file number is reused by the ".dt1" branch, which only runs when the first branch
        ' was skipped.
        Dim op As Integer = FreeFile()
        If trstr <> ".dt1" Then
            ' Header fields go at fixed 1-based byte positions: 255 at 1, 1024 at 3, the rounded
            ' sample count at 5, bit depth at 7, ScansPerMeter at 15, the time range at 27 and
            ' Factor08 at 55. Trace data starts at byte 1025 or 1026, after this region.
            FileOpen(op, NewFileDim, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            temp0 = 255
            FilePut(op, temp0, 1)
            temp1 = 1024
            FilePut(op, temp1, 3)
            FilePut(op, sp, 5)
            FilePut(op, bitsPerSample, 7)
            ' When Long07 is 0, bytes 11 to 14 are not written.
            If App.Globals.Long07 <> 0 Then
                fixedval = App.Globals.Long07
                FilePut(op, fixedval, 11)
            End If
            FilePut(op, App.Globals.ScansPerMeter, 15)
            dx = App.Globals.TimeRangeNs
            FilePut(op, dx, 27)
            temp2 = 650
            ' The label text is written at byte 650, and that position and the label's length are
            ' stored as shorts at 45 and 47. An empty label leaves all three unwritten.
            If App.SignalBuffers.Label <> "" Then
                FilePut(op, App.SignalBuffers.Label, temp2, False)
                temp1 = temp2
                FilePut(op, temp1, 45)
                temp1 = App.SignalBuffers.Label.Length
                FilePut(op, temp1, 47)
            End If
            FilePut(op, dt, 55)
            FileClose(op)
        End If

        Dim f1rec As Integer
        Dim rec1rec, j1, NewLength As Long
        Dim temptb As Integer
        Dim N1Length, N2Length As Long
        Dim indexrec() As Single
        Dim N1 As Single
        Dim bites() As Byte
        Dim rec2rec As Long
        Dim ip As Integer

        ' For ".dt1", the first 1026 bytes of the source are copied as the header, then the sample
        ' count, time range and Factor08 are overwritten at 5, 27 and 55.
        If trstr = ".dt1" Then
            ip = FreeFile()
            FileOpen(ip, NewGPRFileDim, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FileGet(ip, bytes, 1)
            FileClose(ip)
            FileOpen(op, NewFileDim, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
            FilePut(op, bytes, 1)
            FilePut(op, sp, 5)
            FilePut(op, dx, 27)
            FilePut(op, dt, 55)
            temp0 = 0
            ' A positive TextFlag is used as a byte position. Zero bytes are written from TextFlag
            ' for SegmentCount bytes, and the label then goes at TextFlag instead of 650.
            If App.SampleFileConverter.TextFlag > 0 Then
                temp2 = App.SampleFileConverter.TextFlag
                If App.SignalBuffers.SegmentCount > 0 Then
                    For cnt = 0 To App.SignalBuffers.SegmentCount - 1
                        rec3rec = App.SampleFileConverter.TextFlag + cnt
                        FilePut(op, temp0, rec3rec)
                    Next
                End If
            Else
                temp2 = 650
            End If
            If App.SignalBuffers.Label <> "" Then
                FilePut(op, App.SignalBuffers.Label, temp2, False)
                temp1 = temp2
                FilePut(op, temp1, 45)
                temp1 = App.SignalBuffers.Label.Length
                FilePut(op, temp1, 47)
            End If
        End If
        ' The header handle is closed so the output can be reopened below for the trace pass.
        FileClose(op)

        f1rec = FreeFile()
        ' The work file is read trace by trace and the output is reopened for the trace data. Both
        ' stay open until the end of the method.
        FileOpen(f1rec, App.Globals.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        op = FreeFile()
        FileOpen(op, NewFileDim, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

        NewLength = 0
        N1Length = LOF(f1rec)

        ' Each temp-file trace is SampleCount + 4 Singles. Example: SampleCount = 512 and a 206,400-byte
        ' file give 100 traces.
        App.Globals.TotalTraceCount = N1Length / 4 / (App.Globals.SampleCount + 4)

        dzLength = App.Globals.TotalTraceCount * (App.Globals.SampleCount + 4) - 1
        ' indexrec gets SampleCount + 4 entries, so one FileGet reads exactly one temp-file trace.
        N2Length = App.Globals.SampleCount + 4 - 1
        ReDim indexrec(N2Length)

        rec1rec = App.Globals.SampleCount - 1
        Me.Cursor = Cursors.WaitCursor
        ' SegmentStarts has TotalTraceCount + 1 entries. Each is 0 for no marker, 1 when the trace's first
        ' sample equals AmplitudeMax, and 2 when it equals -AmplitudeMax. Unless MarkerCount > 0, every entry
        ' stays 0.
        ReDim App.SignalBuffers.SegmentStarts(App.Globals.TotalTraceCount)
        If App.Globals.MarkerCount > 0 Then
            For cnt = 0 To App.Globals.TotalTraceCount - 1
                rec1rec = cnt * (App.Globals.SampleCount + 4)
                App.SignalBuffers.SegmentStarts(cnt) = 0
                ' Record positions are 1-based, so trace cnt starts at cnt * (SampleCount + 4) * 4 + 1,
                ' and the Single read there is its first sample.
                rec3rec = cnt * ((App.Globals.SampleCount + 4) * 4) + 1
                FileGet(f1rec, N1, rec3rec)

                If N1 = App.Globals.AmplitudeMax Then App.SignalBuffers.SegmentStarts(cnt) = 1
                If N1 = App.Globals.AmplitudeMax * -1 Then App.SignalBuffers.SegmentStarts(cnt) = 2
            Next
        End If

        ' 8-bit output: each sample is shifted by +128, clamped to 0 to 255 and stored as a byte.
        ' Example: -200 gives 0, and 50.6 gives 179 after rounding.
        If App.Globals.SampleBitDepth = 8 Then
            Label2.Text = SavingText
            If App.Globals.SampleCount = nextmult Then
                dzLength = nextmult
                ReDim bites(dzLength)
                For cnt = 0 To App.Globals.TotalTraceCount - 1
                    ' DoEvents keeps the form responsive and lets a Cancel click be recorded
                    ' during a long file.
                    Application.DoEvents()
                    Application.DoEvents()
                    rec3rec = cnt * ((App.Globals.SampleCount + 4) * 4) + 1
                    FileGet(f1rec, indexrec, rec3rec)
                    NewLength = 0

                    For j1 = 0 To App.Globals.SampleCount - 1
                        temptb = indexrec(j1) + 128
                        If temptb >= 255 Then temptb = 255
                        If temptb < 0 Then temptb = 0
                        bites(NewLength) = CByte(temptb)
                        NewLength = NewLength + 1
                    Next
                    ' SegmentStarts has TotalTraceCount + 1 entries, so this test passes for every
                    ' cnt in the loop. The first two bytes of each trace are overwritten with 255
                    ' and then 255, 100 or 104 for marker states 0, 1 and 2.
                    If cnt <= UBound(App.SignalBuffers.SegmentStarts) Then
                        If App.SignalBuffers.SegmentStarts(cnt) = 0 Then
                            bites(0) = 255
                            bites(1) = 255
                        End If

                        If App.SignalBuffers.SegmentStarts(cnt) = 1 Then
                            bites(0) = 255
                            bites(1) = 100
                        End If

                        If App.SignalBuffers.SegmentStarts(cnt) = 2 Then
                            bites(0) = 255
                            bites(1) = 104
                        End If
                    End If
                    ' Trace cnt starts at 1025 + cnt * SampleCount, but bites holds SampleCount +
                    ' 1 bytes. Each write's last byte therefore lands on the next trace's first
                    ' byte, which the next write replaces. Example: SampleCount = 512 puts trace 1
                    ' at 1537.
                    rec2rec = 1025 + cnt * App.Globals.SampleCount
                    FilePut(op, bites, rec2rec)
                Next
            End If
            If App.Globals.SampleCount <> nextmult Then
                dzLength = nextmult
                ReDim bites(dzLength)
                ' Rounding up: the buffer is filled once with CByte(-AmplitudeMax) before the loop.
                ' Each trace overwrites only its first SampleCount bytes, so the tail up to nextmult
                ' keeps that fill.
                If App.SignalBuffers.SegmentIndex = 0 Then
                    For cnt = 0 To nextmult - 1
                        bites(cnt) = CByte(App.Globals.AmplitudeMax * -1)
                    Next
                    For cnt = 0 To App.Globals.TotalTraceCount - 1
                        Application.DoEvents()
                        Application.DoEvents()
                        rec3rec = cnt * ((App.Globals.SampleCount + 4) * 4) + 1
                        FileGet(f1rec, indexrec, rec3rec)
                        NewLength = 0

                        For j1 = 0 To App.Globals.SampleCount - 1
                            temptb = indexrec(j1) + 128
                            If temptb >= 255 Then temptb = 255
                            If temptb < 0 Then temptb = 0
                            bites(NewLength) = CByte(temptb)
                            NewLength = NewLength + 1
                        Next
                        If cnt <= UBound(App.SignalBuffers.SegmentStarts) Then
                            If App.SignalBuffers.SegmentStarts(cnt) = 0 Then
                                bites(0) = 255
                                bites(1) = 255
                            End If

                            If App.SignalBuffers.SegmentStarts(cnt) = 1 Then
                                bites(0) = 255
                                bites(1) = 100
                            End If

                            If App.SignalBuffers.SegmentStarts(cnt) = 2 Then
                                bites(0) = 255
                                bites(1) = 104
                            End If
                        End If
                        ' When the count was rounded, traces start at 1026 rather than 1025, with
                        ' a stride of nextmult bytes. Example: nextmult = 512 puts trace 1 at
                        ' 1538.
                        rec2rec = 1026 + cnt * nextmult
                        FilePut(op, bites, rec2rec)
                    Next

                    ' dx is scaled by nextmult / SampleCount and rewritten at byte 27. Example:
                    ' TimeRangeNs = 50, SampleCount = 500 and nextmult = 512 give 51.2.
                    dx = nextmult * App.Globals.TimeRangeNs / App.Globals.SampleCount
                    FilePut(op, dx, 27)
                End If
                ' Rounding down keeps only the first nextmult samples of each trace. Example:
                ' SampleCount = 500 and nextmult = 256 keep 256 and drop 244.
                If App.SignalBuffers.SegmentIndex = 1 Then
                    For cnt = 0 To App.Globals.TotalTraceCount - 1
                        Application.DoEvents()
                        Application.DoEvents()
                        rec3rec = cnt * ((App.Globals.SampleCount + 4) * 4) + 1
                        FileGet(f1rec, indexrec, rec3rec)
                        NewLength = 0

                        For j1 = 0 To nextmult - 1
                            temptb = indexrec(j1) + 128
                            If temptb >= 255 Then temptb = 255
                            If temptb < 0 Then temptb = 0
                            bites(NewLength) = CByte(temptb)
                            NewLength = NewLength + 1
                        Next
                        If cnt <= UBound(App.SignalBuffers.SegmentStarts) Then
                            If App.SignalBuffers.SegmentStarts(cnt) = 0 Then
                                bites(0) = 255
                                bites(1) = 255
                            End If

                            If App.SignalBuffers.SegmentStarts(cnt) = 1 Then
                                bites(0) = 255
                                bites(1) = 100
                            End If

                            If App.SignalBuffers.SegmentStarts(cnt) = 2 Then
                                bites(0) = 255
                                bites(1) = 104
                            End If
                        End If
                        rec2rec = 1026 + cnt * nextmult
                        FilePut(op, bites, rec2rec)
                    Next

                    ' Example: TimeRangeNs = 50, SampleCount = 500 and nextmult = 256 give 25.6.
                    dx = nextmult * App.Globals.TimeRangeNs / App.Globals.SampleCount
                    FilePut(op, dx, 27)
                End If
            End If
        End If


        ' 16-bit output: each sample is shifted by +32768 and held as an unsigned short, with
        ' values of 65535 and above capped at 65535. The bytes are in the machine's byte order,
        ' little-endian on x86 and x64. Example: -100 gives 32668.
        If App.Globals.SampleBitDepth = 16 Then
            Dim val1 As Integer
            Dim inVal As UShort
            Dim By() As Byte
            ' The three 4-byte prefixes put a trace's marker state in its first four bytes: all
            ' zeros for state 0, and a last byte of 100 for state 1 or 104 for state 2.
            Dim bytek1(3) As Byte
            bytek1(0) = 0
            bytek1(1) = 0
            bytek1(2) = 0
            bytek1(3) = 100
            Dim bytek2(3) As Byte
            bytek2(0) = 0
            bytek2(1) = 0
            bytek2(2) = 0
            bytek2(3) = 0
            Dim bytek3(3) As Byte
            bytek3(0) = 0
            bytek3(1) = 0
            bytek3(2) = 0
            bytek3(3) = 104

            If App.Globals.SampleCount = nextmult Then
                ' bites gets (SampleCount + 4) * 2 + 1 bytes: four prefix bytes plus room for the
                ' samples.
                dzLength = (App.Globals.SampleCount + 4) * 2
                ReDim bites(dzLength)
                Label2.Text = SavingText

                For cnt = 0 To App.Globals.TotalTraceCount - 1
                    ' Samples start at byte 4 of the buffer, after the marker prefix, and the loop
                    ' writes SampleCount - 3 of them. Example: SampleCount = 512 fills buffer bytes 4 to
                    ' 1021.
                    NewLength = 4
                    Application.DoEvents()
                    Application.DoEvents()
                    rec3rec = cnt * ((App.Globals.SampleCount + 4) * 4) + 1
                    FileGet(f1rec, indexrec, rec3rec)

                    For j1 = 0 To App.Globals.SampleCount - 4
                        val1 = indexrec(j1) + 32768

                        If val1 >= 65535 Then
                            inVal = 65535
                        Else
                            inVal = CUShort(val1)
                        End If
                        By = BitConverter.GetBytes(inVal)
                        If cnt <= UBound(App.SignalBuffers.SegmentStarts) Then
                            If App.SignalBuffers.SegmentStarts(cnt) = 0 Then System.Array.Copy(bytek2, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                            If App.SignalBuffers.SegmentStarts(cnt) = 1 Then System.Array.Copy(bytek1, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                            If App.SignalBuffers.SegmentStarts(cnt) = 2 Then System.Array.Copy(bytek3, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                        End If
                        System.Array.Copy(By, 0, bites, NewLength, 2)
                        NewLength = NewLength + 2
                    Next
                    ' The stride is SampleCount * 2 bytes after the 1024-byte header, but bites holds
                    ' (SampleCount + 4) * 2 + 1 bytes. Each write therefore runs into the next trace's
                    ' area and relies on ascending order to be overwritten.
                    rec2rec = 1025 + cnt * (App.Globals.SampleCount * 2)
                    FilePut(op, bites, rec2rec)
                Next
            End If
            ' The rounded 16-bit paths use nextmult in place of SampleCount for the buffer size,
            ' the samples per trace and the trace stride.
            If App.Globals.SampleCount <> nextmult Then
                ReDim indexrec(N2Length)
                dzLength = (nextmult + 4) * 2
                ReDim bites(dzLength)

                NewLength = 0
                For cnt = 0 To nextmult - 1
                    inVal = 32767
                    By = BitConverter.GetBytes(inVal)
                    System.Array.Copy(By, 0, bites, NewLength, 2)
                    NewLength = NewLength + 2
                Next
                If App.SignalBuffers.SegmentIndex = 0 Then
                    App.StatusMessages.StatusText = "53141"
                    Call App.StatusMessages.Show2()
                    Label2.Text = App.StatusMessages.Value2
                    dzLength = (nextmult + 4) * 2
                    ReDim bites(dzLength)
                    inVal = 32766
                    For cnt = 0 To App.Globals.TotalTraceCount - 1
                        Application.DoEvents()
                        NewLength = 4
                        Application.DoEvents()
                        rec3rec = cnt * ((App.Globals.SampleCount + 4) * 4) + 1
                        ReDim indexrec(N2Length)
                        FileGet(f1rec, indexrec, rec3rec)

                        ' indexrec is widened to nextmult + 1 entries and cleared from SampleCount - 4
                        ' upward. Positions past the source's samples read as 0, which maps to
                        ' 32768. Example: SampleCount = 500 and nextmult = 512 clear 496 to 511.
                        ReDim Preserve indexrec(nextmult)
                        For j1 = App.Globals.SampleCount - 4 To nextmult - 1
                            indexrec(j1) = 0
                        Next
                        ' nextmult - 3 samples go in from buffer byte 4, as in the equal-count
                        ' case. Example: nextmult = 512 fills bytes 4 to 1021.
                        For j1 = 0 To nextmult - 4
                            val1 = indexrec(j1) + 32768

                            If val1 >= 65535 Then
                                inVal = 65535
                            Else
                                inVal = CUShort(val1)
                            End If
                            By = BitConverter.GetBytes(inVal)
                            If cnt <= UBound(App.SignalBuffers.SegmentStarts) Then
                                If App.SignalBuffers.SegmentStarts(cnt) = 0 Then System.Array.Copy(bytek2, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                                If App.SignalBuffers.SegmentStarts(cnt) = 1 Then System.Array.Copy(bytek1, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                                If App.SignalBuffers.SegmentStarts(cnt) = 2 Then System.Array.Copy(bytek3, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                            End If
                            System.Array.Copy(By, 0, bites, NewLength, 2)
                            NewLength = NewLength + 2
                        Next
                        ' The stride is nextmult * 2 bytes from byte 1025, while bites holds
                        ' (nextmult + 4) * 2 + 1 bytes, so each write spills into the next trace's
                        ' area and depends on ascending order.
                        rec2rec = 1025 + cnt * (nextmult * 2)
                        FilePut(op, bites, rec2rec)
                    Next

                    ' Example: TimeRangeNs = 50, SampleCount = 500 and nextmult = 512 give 51.2,
                    ' written over the header value at byte 27.
                    dx = nextmult * App.Globals.TimeRangeNs / App.Globals.SampleCount
                    FilePut(op, dx, 27)
                End If
                If App.SignalBuffers.SegmentIndex = 1 Then
                    dzLength = (nextmult + 4) * 2
                    ReDim bites(dzLength)
                    App.StatusMessages.StatusText = "53156"
                    Call App.StatusMessages.Show2()
                    Label2.Text = App.StatusMessages.Value2
                    For cnt = 0 To App.Globals.TotalTraceCount - 1
                        Application.DoEvents()
                        NewLength = 4
                        Application.DoEvents()
                        rec3rec = cnt * ((App.Globals.SampleCount + 4) * 4) + 1
                        ' indexrec still has SampleCount + 4 entries here, which covers every
                        ' index up to nextmult - 4 when rounding down.
                        FileGet(f1rec, indexrec, rec3rec)

                        ' Rounding down: indexrec has SampleCount + 4 entries, more than nextmult, so
                        ' no padding is needed.
                        For j1 = 0 To nextmult - 4
                            val1 = indexrec(j1) + 32768

                            If val1 >= 65535 Then
                                inVal = 65535
                            Else
                                inVal = CUShort(val1)
                            End If
                            By = BitConverter.GetBytes(inVal)
                            If cnt <= UBound(App.SignalBuffers.SegmentStarts) Then
                                If App.SignalBuffers.SegmentStarts(cnt) = 0 Then System.Array.Copy(bytek2, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                                If App.SignalBuffers.SegmentStarts(cnt) = 1 Then System.Array.Copy(bytek1, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                                If App.SignalBuffers.SegmentStarts(cnt) = 2 Then System.Array.Copy(bytek3, 0, bites, 0, 4) ' put EXCluded data at start of bytformt - shortens trace length
                            End If
                            System.Array.Copy(By, 0, bites, NewLength, 2)
                            NewLength = NewLength + 2
                        Next
                        rec2rec = 1025 + cnt * (nextmult * 2)
                        FilePut(op, bites, rec2rec)
                    Next

                    dx = nextmult * App.Globals.TimeRangeNs / App.Globals.SampleCount
                    FilePut(op, dx, 27)
                End If
            End If
        End If
        ' Both the work file and the output are closed before the finished message is shown in
        ' Label2.
        FileClose(f1rec)
        FileClose(op)

        App.StatusMessages.StatusText = "16395"
        Call App.StatusMessages.Show2()
        Label2.Text = App.StatusMessages.Value2
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Writes a header of fixed-position fields, then each trace as shorts from byte 1500. An
    ''' optional pass adds markers, and another adds two extra values per trace in the 40 bytes
    ''' before each record. Any runtime error jumps to the label at the end, shows a message and
    ''' returns.
    ''' </summary>
    Private Sub ConvertSEGY()
        On Error GoTo skiptofileDT1

        Dim cnt, j1, rec3rec As Long
        Dim indexrec() As Single
        Dim shortrec() As Short
        Dim recLength As Integer
        Dim val1 As Long
        Dim strout As String = Space(250)

        ' FileOpen in Binary mode does not truncate an existing file. Without this delete, bytes
        ' from an older, longer file would remain past the new end.
        If IO.File.Exists(NewFileDim) Then Kill(NewFileDim)

        App.BinaryDataLoader.DataTitle = DateTime.Now.ToString("18423")
        Dim dxin As Integer
        Dim filerec As Long = 1
        Dim op1 As Integer = FreeFile()
        FileOpen(op1, NewFileDim, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        Dim f2 As Integer = FreeFile()
        FileOpen(f2, App.Globals.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        Dim N3 As Short = App.Globals.SampleCount + 4 - 1
        ReDim indexrec(N3)
        recLength = App.BinaryDataLoader.ChannelMode + 20
        ReDim shortrec(recLength)
        ' ByteCode02 records whether the extra-values pass at the end will run. It is written into
        ' the header at byte 78.
        If App.AppSettings3.IsReady Then
            App.Globals.ByteCode02 = 1
        Else
            App.Globals.ByteCode02 = 0
        End If
        ' When TraceCount is positive, TraceValues must have at least TraceCount + 1 entries,
        ' because both its first entry and entry TraceCount are read.
        App.BinaryDataLoader.DisplayMode = App.SampleFileConverter.TraceCount
        If App.BinaryDataLoader.DisplayMode > 0 Then
            App.BinaryDataLoader.Speed = App.SampleFileConverter.TraceValues(0)
            App.BinaryDataLoader.DriftRate = App.SampleFileConverter.TraceValues(App.BinaryDataLoader.DisplayMode)
        End If
        ' Header fields are written at fixed 1-based byte positions. Several values are first
        ' copied from App.Globals into BinaryDataLoader members, so those members keep this file's
        ' values afterwards.
        App.BinaryDataLoader.Tolerance = 0.1F
        FilePut(op1, App.BinaryDataLoader.Signature, 1, False)
        FilePut(op1, App.BinaryDataLoader.Tolerance, 5)
        FilePut(op1, App.BinaryDataLoader.DataTitle, 9, False)
        App.BinaryDataLoader.ChannelMode = App.Globals.SampleCount
        FilePut(op1, App.BinaryDataLoader.ChannelMode, 30)
        ' dxin is an Integer, so ScansPerMeter is rounded to a whole number before it is written
        ' at byte 32.
        dxin = App.Globals.ScansPerMeter
        FilePut(op1, dxin, 32)
        App.BinaryDataLoader.FrameCount = App.Globals.Long07
        FilePut(op1, App.BinaryDataLoader.FrameCount, 34)
        App.BinaryDataLoader.GainLeft = App.Globals.TimeRangeNs
        FilePut(op1, App.BinaryDataLoader.GainLeft, 36)
        FilePut(op1, App.BinaryDataLoader.GainRight, 40)
        FilePut(op1, App.BinaryDataLoader.MinLevel, 44)
        App.BinaryDataLoader.TimeOffset = App.Globals.Factor08
        FilePut(op1, App.BinaryDataLoader.TimeOffset, 48)
        FilePut(op1, App.BinaryDataLoader.MaxLevel, 52)
        App.BinaryDataLoader.RecordType = App.Globals.Factor11
        FilePut(op1, App.BinaryDataLoader.RecordType, 56)
        ' Bytes 58 to 67 are written only when TraceCount is positive.
        If App.SampleFileConverter.TraceCount > 0 Then
            FilePut(op1, App.SampleFileConverter.TraceCount, 58)
            FilePut(op1, App.BinaryDataLoader.Speed, 60)
            FilePut(op1, App.BinaryDataLoader.DriftRate, 64)
        End If
        FilePut(op1, App.BinaryDataLoader.Stride, 69)
        FilePut(op1, App.Globals.MarkerCount, 71)
        FilePut(op1, App.Globals.ByteCode01, 76)
        FilePut(op1, App.Globals.ByteCode02, 78)
        ' strout is 250 spaces and never changes, so this test always passes and 250 spaces are
        ' written from byte 100.
        If strout <> "" Then
            FilePut(op1, strout, 100, False)
        End If
        ' The header is closed before the trace pass reopens the output by path.
        FileClose(op1)
        FileClose(f2)
        Me.Cursor = Cursors.WaitCursor
        Dim f1 As Integer = FreeFile()
        FileOpen(f1, App.Globals.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        Dim N1Length As Long = LOF(f1)
        ' The trace count is the temp file length divided by (SampleCount + 4) Singles of 4 bytes.
        ' Example: SampleCount = 512 gives 2064 bytes per trace, so 206,400 bytes hold 100 traces.
        App.Globals.TotalTraceCount = N1Length / ((App.Globals.SampleCount + 4) * 4)
        Dim op2 As Integer = FreeFile()
        FileOpen(op2, NewFileDim, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        ' Each output trace is written as recLength + 1 shorts: SampleCount samples, then zeros. The
        ' stride is only recLength shorts, so the last short of one trace lands on the first short
        ' of the next. It is overwritten only because traces go out in ascending order. Example:
        ' SampleCount = 512 gives a stride of 1064 bytes.
        recLength = App.Globals.SampleCount + 20
        ReDim shortrec(recLength)
        ReDim App.SignalBuffers.SegmentStarts(App.Globals.TotalTraceCount)
        Dim ExIndex As Long
        Dim ExValue As Short
        Dim ExPos As Integer
        For cnt = 0 To App.Globals.TotalTraceCount - 1
            Application.DoEvents()
            rec3rec = cnt * (App.Globals.SampleCount + 4) * 4 + 1
            ' Stops at a trailing partial trace, whose last byte would lie past the end of the
            ' work file, so FileGet never reads beyond the data.
            If rec3rec + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(f1) Then
                Exit For
            End If
            FileGet(f1, indexrec, rec3rec)
            ' The marker state comes from each trace's first sample. When MarkerCount is 0, every
            ' entry stays 0 from the ReDim.
            If App.Globals.MarkerCount > 0 Then
                If indexrec(0) = App.Globals.AmplitudeMax Then
                    App.SignalBuffers.SegmentStarts(cnt) = 1
                End If
                If indexrec(0) = App.Globals.AmplitudeMax * -1 Then
                    App.SignalBuffers.SegmentStarts(cnt) = 2
                End If
            End If
            If App.Globals.SampleBitDepth = 32 Then
                ' A sample equal to AmplitudeMax maps to 32767. Example: AmplitudeMax = 1000 gives -32767
                ' for a sample of -1000, and a sample of 2000 is clamped to 32767.
                Dim fact As Single = App.Globals.AmplitudeMax / 32767
                For j1 = 0 To App.Globals.SampleCount - 1
                    val1 = indexrec(j1) / fact
                    If val1 > 32767 Then
                        val1 = 32767
                    End If
                    If val1 < -32767 Then
                        val1 = -32767
                    End If
                    shortrec(j1) = val1
                Next
            End If
            ' 16-bit source: each Single is rounded to a whole number and clamped to ±32767.
            If App.Globals.SampleBitDepth = 16 Then
                For j1 = 0 To App.Globals.SampleCount - 1
                    val1 = indexrec(j1)
                    If val1 > 32767 Then
                        val1 = 32767
                    End If
                    If val1 < -32767 Then
                        val1 = -32767
                    End If
                    shortrec(j1) = val1
                Next
            End If
            ' 8-bit source: the value is scaled by 32767 / 127 and clamped. Example: 127 gives
            ' 32767, and -128 gives -33024, clamped to -32767.
            If App.Globals.SampleBitDepth = 8 Then
                For j1 = 0 To App.Globals.SampleCount - 1
                    val1 = indexrec(j1) * 32767 / 127
                    If val1 > 32767 Then
                        val1 = 32767
                    End If
                    If val1 < -32767 Then
                        val1 = -32767
                    End If
                    shortrec(j1) = val1
                Next
            End If
            rec3rec = 1500 + cnt * (recLength * 2)
            FilePut(op2, shortrec, rec3rec)
            filerec = filerec + recLength
        Next
        ExValue = -32767
        ExPos = 1500
        ' SampleCount * 2 + 40 equals recLength * 2, the data stride, so ExPos is the start of
        ' record cnt. For cnt = 0 the marker lands at 1460, inside the header area.
        If App.Globals.MarkerCount <> 0 Then
            For cnt = 0 To App.Globals.TotalTraceCount - 1
                ExIndex = cnt
                If App.SignalBuffers.SegmentStarts(ExIndex) = 1 Then
                    ' The marker goes in the 40 bytes just before record cnt starts, using the
                    ' state stored at SegmentStarts(cnt). Example: SampleCount = 512 and cnt = 2
                    ' give ExPos 3628 and the marker at 3588.
                    ExPos = 1500 + (App.Globals.SampleCount * 2 + 40) * cnt
                    rec3rec = ExPos - 40
                    FilePut(op2, App.BinaryDataLoader.MarkerCodeA, rec3rec)
                End If
                If App.SignalBuffers.SegmentStarts(ExIndex) = 2 Then
                    ExPos = 1500 + (App.Globals.SampleCount * 2 + 40) * cnt
                    rec3rec = ExPos - 40
                    FilePut(op2, App.BinaryDataLoader.MarkerCodeB, rec3rec)
                End If
            Next
        End If
        ' Temp-file entries SampleCount and SampleCount + 1, the first two of the four extra
        ' Singles per trace, are written as Doubles at ExPos - 38 and ExPos - 30, in the gap
        ' before each record. The same partial-trace guard applies.
        If App.AppSettings3.IsReady Then
            Dim extValue As Double
            Dim extIndex As Integer
            For cnt = 0 To App.Globals.TotalTraceCount - 1
                Application.DoEvents()
                rec3rec = cnt * (App.Globals.SampleCount + 4) * 4 + 1
                If rec3rec + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(f1) Then
                    Exit For
                End If
                FileGet(f1, indexrec, rec3rec)
                ExPos = 1500 + (App.Globals.SampleCount * 2 + 40) * cnt
                rec3rec = ExPos - 38
                extIndex = App.Globals.SampleCount
                extValue = indexrec(extIndex)
                FilePut(op2, extValue, rec3rec)
                ExPos = 1500 + (App.Globals.SampleCount * 2 + 40) * cnt
                rec3rec = ExPos - 30
                extIndex = App.Globals.SampleCount + 1
                extValue = indexrec(extIndex)
                FilePut(op2, extValue, rec3rec)
            Next
        End If
        App.StatusMessages.StatusText = "16395"
        Call App.StatusMessages.Show2()
        Label2.Text = App.StatusMessages.Value2
        FileClose(op2)
        FileClose(f1)
        Me.Cursor = Cursors.Default
        Exit Sub

' Reached on any runtime error after the On Error line. A message is shown and the method returns
' without the finished status.
skiptofileDT1:
        App.StatusMessages.StatusText = "18477"
        Call App.StatusMessages.Show2()
        MsgBox(App.StatusMessages.Value2, MsgBoxStyle.OkOnly)

    End Sub

    ''' <summary>
    ''' Writes a header region, then one 240-byte trace header followed by sp shorts for each trace.
    ''' TotalTraceCount is read from App.Globals and not recomputed from the work file, so it must
    ''' already be set. Example: sp = 512 gives a stride of 1264 bytes, with trace 0's header at
    ''' 3601 and its data at 3841.
    ''' </summary>
    Private Sub ConvertGSSI3200()
        Dim rec3rec As Long
        Dim indexrec() As Single
        Dim bitsPerSample As Short = App.Globals.SampleBitDepth
        Dim sp As Short = App.Globals.SampleCount
        Dim dx As Single = App.Globals.TimeRangeNs
        Dim dt As Single = App.Globals.Factor08
        Dim cnt As Long
        Dim trhead(239) As Byte
        Label2.Text = SavingText
        Dim op1 As Integer = FreeFile()
        Dim traceNo As Integer
        Dim shrtx As Short
        Dim pos, rect, j1, val1 As Long
        ' Example: TimeRangeNs = 50 and sp = 512 give 97.66, stored as 98.
        Dim sampleInt As Short = App.Globals.TimeRangeNs * 1000 / sp
        Dim distVal As Integer
        Dim tempFile As String = My.Computer.FileSystem.GetTempFileName()
        FileOpen(op1, NewFileDim, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        Dim f2 As Integer = FreeFile()
        FileOpen(f2, App.Globals.WorkFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        Dim N2 As Short = App.Globals.SampleCount + 4 - 1
        ReDim indexrec(N2)
        ' ShortFend holds sp = SampleCount shorts. The conversion loops read indexrec 0 to sp - 1,
        ' inside its SampleCount + 4 entries.
        Dim N3 As Short = sp - 1
        Dim ShortFend(N3) As Short
        ' Header values go at fixed byte positions: sampleInt at 3217 and 3219, sp at 3221, 3 at
        ' 3225 and 1 at 3255.
        FilePut(op1, sampleInt, 3217)
        FilePut(op1, sampleInt, 3219)
        shrtx = sp
        FilePut(op1, shrtx, 3221)
        shrtx = 3
        FilePut(op1, shrtx, 3225)
        shrtx = 1
        FilePut(op1, shrtx, 3255)
        ' Forcing ScansPerMeter to 1 avoids division by zero below, and the change stays in the shared
        ' EncoderState.
        If App.Globals.ScansPerMeter = 0 Then App.Globals.ScansPerMeter = 1
        Dim ExcludeValue As Short = -1000
        ' ThresholdIntCnt works out to about 1000 / ScansPerMeter. Example: TotalTraceCount = 200 and ScansPerMeter =
        ' 4 give 50,000 and then 250.
        Dim ThresholdInt As Long = App.Globals.TotalTraceCount / App.Globals.ScansPerMeter * 1000
        Dim ThresholdIntCnt As Integer = ThresholdInt / App.Globals.TotalTraceCount
        Dim bytesz As Integer = sp * 2
        For cnt = 0 To App.Globals.TotalTraceCount - 1
            ' rec3rec is the start of trace cnt's 240-byte header, 240 bytes before its data at
            ' rect.
            rec3rec = 3841 + (bytesz + 240) * cnt - 240
            rect = 3841 + (bytesz + 240) * cnt
            traceNo = cnt + 1
            ' Within each trace header: the 1-based trace number at +0, the distance value at +72
            ' and +80, ExcludeValue at +70, sp at +114 and sampleInt at +116.
            FilePut(op1, traceNo, rec3rec)
            pos = rec3rec + 114
            shrtx = sp
            FilePut(op1, shrtx, pos)
            pos = rec3rec + 116
            FilePut(op1, sampleInt, pos)
            pos = rec3rec + 70
            FilePut(op1, ExcludeValue, pos)
            ' Grows by ThresholdIntCnt per trace. Example: ThresholdIntCnt = 250 gives 250 for
            ' trace 0 and 1000 for trace 3.
            distVal = ThresholdIntCnt * (cnt + 1)
            pos = rec3rec + 72
            FilePut(op1, distVal, pos)
            pos = rec3rec + 80
            FilePut(op1, distVal, pos)
            ' rec3rec now switches to the read position in the work file. The trace header above
            ' is already written before this fit test, so a trace cut short still gets its header.
            rec3rec = cnt * (App.Globals.SampleCount + 4) * 4 + 1
            If rec3rec + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(f2) Then
                Exit For
            End If
            FileGet(f2, indexrec, rec3rec)
            ' The scaling and clamping rules match ConvertSEGY's for each bit depth. Example: with
            ' AmplitudeMax = 1000, a sample of 500 gives about 16384.
            If App.Globals.SampleBitDepth = 32 Then
                Dim fact As Single = App.Globals.AmplitudeMax / 32767
                For j1 = 0 To N3
                    val1 = indexrec(j1) / fact
                    If val1 > 32767 Then val1 = 32767
                    If val1 < -32767 Then val1 = -32767
                    ShortFend(j1) = val1
                Next
            End If

            If App.Globals.SampleBitDepth = 16 Then
                For j1 = 0 To N3
                    val1 = indexrec(j1)
                    If val1 > 32767 Then val1 = 32767
                    If val1 < -32767 Then val1 = -32767
                    ShortFend(j1) = val1
                Next
            End If

            If App.Globals.SampleBitDepth = 8 Then
                For j1 = 0 To N3
                    val1 = indexrec(j1) * 32767 / 127
                    If val1 > 32767 Then val1 = 32767
                    If val1 < -32767 Then val1 = -32767
                    ShortFend(j1) = val1
                Next
            End If
            ' The converted samples go directly after this trace's 240-byte header.
            FilePut(op1, ShortFend, rect)
        Next
        ' The work file and output are closed here. OK_Button_Click then deletes the work file.
        FileClose(f2)
        FileClose(op1)
        App.StatusMessages.StatusText = "16395"
        Call App.StatusMessages.Show2()
        Label2.Text = App.StatusMessages.Value2
        Me.Cursor = Cursors.Default

    End Sub

End Class
End Namespace
