' Averages each run of vIndex consecutive scans of the binary work file into one scan of a new
' temporary file, and divides the trace count by vIndex. OK_Button_Click, from the dialog, or
' MStack, from a macro or batch, sets vIndex and multiplies EncoderState.Long16, then calls Stack.
' Stack reads one group per pass, writes the averaged scan and, on success, points the shared
' EncoderState paths at the new file and refreshes MainForm. Cancelling through Button1 or
' RunFlags.CancelRequested deletes the temporary file and divides Long16 back. MarkSourceFile must
' run before Stack opens the work file, because it picks FileIndex.
Imports System.IO
Imports System.IO.File
Imports System.Math
Imports System.Int32
Imports System.BitConverter
Imports System.Single
Imports System.Double
Imports System.Array
Imports App

Namespace PelmeLin
Public Class dlgStack

    Dim swBDFile As System.IO.FileStream
    Private numArray As Byte()
    Private bInc As Long
    ''' <summary>
    ''' Group size: the number of input scans averaged into one output scan. Stack divides by it and
    ''' uses it as its loop step.
    ''' </summary>
    Private vIndex As Short
    Private bData() As Single, vData() As Single
    ''' <summary>
    ''' Set by Button1 through CancelProcessing and checked once per group by Stack, but only when
    ''' RunFlags.IsInteractive is False. It is cleared on Load and after a cancelled run.
    ''' </summary>
    Dim Is_Cncld As Boolean
    ''' <summary>
    ''' Output path made by Stack. A cancelled run deletes the file; a finished run makes it the new
    ''' WorkFilePath or Text59.
    ''' </summary>
    Dim tempFileName As String
    ''' <summary>
    ''' Handle number chosen in MarkSourceFile and reused by Stack to reopen the work file, so
    ''' MarkSourceFile must run first.
    ''' </summary>
    Dim FileIndex As Integer
    ''' <summary>
    ''' Holds exactly one group read by a single FileGet: vIndex scans of SampleCount + 4 Singles
    ''' each.
    ''' </summary>
    Dim TffileArray() As Single
    Dim palFileIndex As Integer


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' The "Stack" message is looked up first, so Value2 already holds the warning that every
        ' rejection below shows.
        StatusMessages.StatusText = "Stack"
        StatusMessages.Show2()
        If Me.txtIndex.Text = "" Then
            MsgBox(StatusMessages.Value2)
            txtIndex.Focus()
            Exit Sub
        End If

        Dim num As String = txtIndex.Text
        If Not IsNumeric(num) Then
            MsgBox(StatusMessages.Value2)
            txtIndex.Text = ""
            txtIndex.Focus()
            Exit Sub
        End If
        ' Rejecting values below one keeps vIndex at least 1, which the division in Stack and
        ' the loop step rely on.
        ' A count above the trace count leaves no whole group to write, so it is refused too,
        ' before the scan spacing grows or any file opens.
        If Val(txtIndex.Text) < 1 Or Val(txtIndex.Text) > EncoderState.TotalTraceCount Then
            MsgBox(StatusMessages.Value2)
            txtIndex.Text = ""
            txtIndex.Focus()
            Exit Sub
        End If

        ' Val returns a Double and the assignment to Short rounds it, so an entry of 2.7 stacks
        ' groups of 3.
        vIndex = Val(txtIndex.Text)

        ' When ScansPerMeter is above 1 and is not a whole multiple of vIndex, the user must confirm.
        ' ScansPerMeter 10 with vIndex 4 gives 2.5 and asks; No returns without stacking.
        If EncoderState.ScansPerMeter > 1 Then
            Dim a As Single = EncoderState.ScansPerMeter / vIndex


            If a <> Fix(a) Then
                StatusMessages.StatusText = "Stack"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "Add scan"
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2

                Dim resp As String = StatusMessages.PreviousMessage + vbCrLf + vbCrLf + StatusMessages.LastMessage
                Dim result As MsgBoxResult = MsgBox(resp, MsgBoxStyle.YesNo)
                If result = MsgBoxResult.No Then
                    OK_Button.Enabled = True

                    Return
                End If
            End If
        End If

        ' Long16 is scaled before Stack runs. Both cancel paths in Stack divide it back, for
        ' example 2 times 4 gives 8, and 8 \ 4 gives 2 again.
        EncoderState.Long16 = EncoderState.Long16 * vIndex


        Stack()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub MStack()
        ' Outside IsCancelled runs, Stack reports progress on DlgOpenMacro's bar and polls
        ' RunFlags.CancelRequested rather than this dialog's own bar and button.
        If Not RunFlags.IsCancelled Then
            RunFlags.IsInteractive = True
            EncoderState.Flag34 = False
        End If
        Me.Visible = False
        ' MacroStackCount is the value Stack stores from txtIndex when Macro_Params is set.
        vIndex = RunFlags.MacroStackCount
        ' A count above the trace count leaves no whole group to write: the scan stays as it is.
        If vIndex > EncoderState.TotalTraceCount Then Exit Sub
        ' The scan spacing grows by the count as it does from the dialog; a batch shows no scan.
        If Not RunFlags.IsCancelled Then EncoderState.Long16 = EncoderState.Long16 * vIndex
        Call Stack()
    End Sub


    Private Sub OpenBinaryFiles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        StatusMessages.StatusText = "siGeneral1"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        SetTextCaptions()

        Me.Label2.Text = ""

        Is_Cncld = False
        With PrBar
            .Minimum = 0
            ' Stack narrows this range to the stacked scan count when it drives PrBar itself.
            .Maximum = EncoderState.TotalTraceCount + 1
            .Value = 0
        End With

    End Sub


    ''' <summary>
    ''' Writes byte 255 at position 1 of the work file and closes it again. If the write fails, the
    ''' handle is still closed, and FileIndex keeps the number picked here.
    ''' </summary>
    Private Sub MarkSourceFile()
        Dim bVal As Byte = 255
        Try
            FileIndex = FreeFile() + 10
            FileOpen(FileIndex, EncoderState.WorkFilePath, OpenMode.Binary)
            FilePut(FileIndex, bVal, 1)
            FileClose(FileIndex)
        Catch ex As Exception
            FileClose(FileIndex)
        End Try
    End Sub


    ''' <summary>
    ''' Writes byte 255 at position 1 of tempFileName, using the handle number after FileIndex, so
    ''' it depends on MarkSourceFile having set FileIndex.
    ''' </summary>
    Private Sub MarkOutputFile()
        Dim bVal As Byte = 255
        Try
            palFileIndex = FileIndex + 1
            FileOpen(palFileIndex, tempFileName, OpenMode.Binary)
            FilePut(palFileIndex, bVal, 1)
            FileClose(palFileIndex)
        Catch ex As Exception
            FileClose(palFileIndex)
        End Try
    End Sub


    ''' <summary>
    ''' Reads the work file group by group and writes one averaged scan per group to tempFileName.
    ''' It then either publishes the new file and refreshes MainForm, or on cancel deletes it and
    ''' jumps to Quit to restore the view.
    ''' </summary>
    Private Sub Stack()

        Dim j, k As Long, JInc As Long
        Dim i, jj, Nsam As Long
        Dim offset As Long
        Dim slice() As Single
        Dim tempArray() As Single
        Dim savedScans As Long
        Dim stackedScans As Long
        Dim Nsampl As Integer
        Dim lenFileIndex As Integer

        ' GetTempFileName creates an empty file with a unique name, which OpenWrite below then
        ' fills.
        tempFileName = My.Computer.FileSystem.GetTempFileName()

        Dim CleanFileName As String = My.Computer.FileSystem.GetName(tempFileName)

        Dim N As Integer = EncoderState.SampleCount - 1

        ' MarkSourceFile must come first: the FileOpen on the next line uses the FileIndex it
        ' assigns.
        MarkSourceFile()

        FileOpen(FileIndex, EncoderState.WorkFilePath, OpenMode.Binary)

        Me.swBDFile = IO.File.OpenWrite(tempFileName)

        ' Integer division drops a trailing partial group. With 103 traces and vIndex 4 there are
        ' 25 output scans, and the last 3 input scans are not used.
        stackedScans = EncoderState.TotalTraceCount \ vIndex
        savedScans = stackedScans * EncoderState.SampleCount

        ReDim slice(EncoderState.SampleCount)
        ReDim tempArray(EncoderState.SampleCount + 4)

        ReDim Me.bData(CInt(savedScans))
        JInc = (EncoderState.SampleCount + 4) * vIndex
        ReDim Me.vData((JInc))
        JInc = EncoderState.SampleCount * vIndex
        offset = 0


        Dim currScan As Long, processedScans As Long, bytePosition As Long
        Dim aValue As Single

        Dim FlagAddsc As Boolean = False
        Dim FlagRemsc As Boolean = False


        ' In this mode PrBar counts output scans, and processedScans is copied to it once per
        ' group.
        If Not RunFlags.IsInteractive Then
            PrBar.Minimum = 0
            Dim y As Long = stackedScans
            PrBar.Maximum = CInt(y)
            PrBar.Value = 1
        End If

        currScan = 1
        processedScans = 0

        ReDim Me.TffileArray((EncoderState.SampleCount + 4) * vIndex - 1)

        REM Stack
        For j = 0 To CLng(EncoderState.TotalTraceCount - vIndex) Step vIndex
            FlagAddsc = False
            FlagRemsc = False
            ' DoEvents lets a Button1 click run CancelProcessing mid-loop, so Is_Cncld can become
            ' True before the check below.
            Application.DoEvents()
            If RunFlags.IsInteractive Then
                DlgOpenMacro.pbFunction.Value = CInt(processedScans)
                If RunFlags.CancelRequested Then
                    FileClose(FileIndex)
                    swBDFile.Close()
                    Kill(tempFileName)
                    ' The removed output is not handed on: the working file, scan count and spacing stay.
                    EncoderState.Long16 = EncoderState.Long16 \ vIndex
                    Me.Close()
                    Exit Sub
                End If
            End If
            If Not RunFlags.IsInteractive Then
                PrBar.Value = CInt(processedScans)
                If Is_Cncld Then
                    StatusMessages.StatusText = "Operation canceled"
                    StatusMessages.Show2()
                    Dim f As MsgBoxResult
                    f = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                    FileClose(FileIndex)
                    swBDFile.Close()
                    Kill(tempFileName)
                    ' The temporary file is already deleted here, so Quit redraws from the
                    ' unchanged WorkFilePath.
                    GoTo Quit
                End If
            End If


            ' Input scans are (SampleCount + 4) Singles of 4 bytes each, and FileGet positions are
            ' 1-based. With SampleCount = 512 and vIndex = 4, group n starts at byte n * 8256 + 1.
            bytePosition = (processedScans * vIndex * (EncoderState.SampleCount + 4) * 4) + 1

            processedScans = processedScans + 1

            ' When a whole group would run past the end of the work file, the loop stops. Only the
            ' groups already written stay in the output, and the steps after the loop still divide
            ' TotalTraceCount by vIndex.
            If bytePosition + (EncoderState.SampleCount + 4) * 4 * vIndex - 1 > (LOF(FileIndex)) Then
                Exit For
            End If


            FileGet(FileIndex, Me.TffileArray, bytePosition)

            ' ReDim without Preserve zeroes the sums. Without it, each group would add on top of
            ' the previous group's totals.
            ReDim slice(EncoderState.SampleCount)

            FlagAddsc = False
            ReDim tempArray(EncoderState.SampleCount + 4)
            For k = 0 To vIndex - 1
                jj = j + k
                Nsam = k * (EncoderState.SampleCount + 4)
                ' Element 0 of each scan holds the marker. If any scan in the group carries
                ' +AmplitudeMax or -AmplitudeMax, the stacked scan keeps that marker, and the negative one
                ' wins because it is applied last.
                If Me.TffileArray(Nsam) = EncoderState.AmplitudeMax Then
                    FlagAddsc = True
                End If
                If Me.TffileArray(Nsam) = EncoderState.AmplitudeMax * -1 Then
                    FlagRemsc = True
                End If
                ' Only elements 1 to SampleCount - 1 are summed. The three trailer values after the
                ' samples are copied, so the last scan in the group supplies them.
                For i = 1 To EncoderState.SampleCount - 1
                    Nsam = k * (EncoderState.SampleCount + 4) + i
                    slice(i) = Me.TffileArray(Nsam) + slice(i)
                Next i
                Nsampl = EncoderState.SampleCount
                Nsam = (k * (EncoderState.SampleCount + 4)) + EncoderState.SampleCount
                tempArray(Nsampl) = Me.TffileArray(Nsam)
                Nsampl = EncoderState.SampleCount + 1
                Nsam = (k * (EncoderState.SampleCount + 4)) + EncoderState.SampleCount + 1
                tempArray(Nsampl) = Me.TffileArray(Nsam)
                Nsampl = EncoderState.SampleCount + 2
                Nsam = (k * (EncoderState.SampleCount + 4)) + EncoderState.SampleCount + 2
                tempArray(Nsampl) = Me.TffileArray(Nsam)

            Next k

            ' Averages the sums, for example sample values 2, 4, 6 and 8 over vIndex 4 give 20 / 4
            ' = 5. slice(0) is never summed, so element 0 is 0 unless one of the marker flags sets
            ' it below.
            For i = 0 To EncoderState.SampleCount - 1
                tempArray(i) = slice(i) / vIndex
            Next i

            If FlagAddsc Then
                tempArray(0) = EncoderState.AmplitudeMax
            End If

            If FlagRemsc Then
                tempArray(0) = EncoderState.AmplitudeMax * -1
            End If
            ' Each output scan is written as SampleCount + 4 Singles in the platform byte order, the
            ' same stride as the input. With SampleCount = 512 that is 2064 bytes per scan.
            For i = 0 To EncoderState.SampleCount - 1
                aValue = tempArray(i)
                numArray = BitConverter.GetBytes(aValue)
                bInc = 0
                Do
                    swBDFile.WriteByte(numArray(bInc))
                    bInc += 1
                Loop Until bInc >= 4
            Next i
            aValue = tempArray(EncoderState.SampleCount)
            numArray = BitConverter.GetBytes(aValue)
            bInc = 0
            Do
                swBDFile.WriteByte(numArray(bInc))
                bInc += 1
            Loop Until bInc >= 4

            i = EncoderState.SampleCount + 1
            aValue = tempArray(i)
            numArray = BitConverter.GetBytes(aValue)
            bInc = 0
            Do
                swBDFile.WriteByte(numArray(bInc))
                bInc += 1
            Loop Until bInc >= 4
            i = EncoderState.SampleCount + 2
            aValue = tempArray(i)
            numArray = BitConverter.GetBytes(aValue)
            bInc = 0
            Do
                swBDFile.WriteByte(numArray(bInc))
                bInc += 1
            Loop Until bInc >= 4


            ' The fourth trailer slot is always written as 0. The input's element SampleCount + 3
            ' is never read.
            aValue = 0.0
            numArray = BitConverter.GetBytes(aValue)
            bInc = 0
            Do
                swBDFile.WriteByte(numArray(bInc))
                bInc += 1
            Loop Until bInc >= 4

        Next 'j
        ' The wait cursor shows while TotalTraceCount, the labels and MainForm are updated.
        Me.Cursor = Cursors.WaitCursor

        ReDim Me.bData(0)

        FileClose(FileIndex)
        swBDFile.Close()

        ' Trace count after stacking, for example 103 \ 4 = 25, which equals stackedScans.
        EncoderState.TotalTraceCount \= vIndex

        ReDim Me.vData(0)
        ' In this branch only the work file path and two labels change, and the form closes before
        ' macro recording and the full redraw below.
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            If Not RunFlags.SuppressResult Then
                If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                    With CType(EncoderState.ActiveScanForm, MainForm)
                        EncoderState.WorkFilePath = tempFileName
                        .lblScansBscanGSkip.Text = EncoderState.Long16
                        .lblAmScans.Text = EncoderState.TotalTraceCount
                        Me.Cursor = Cursors.Default
                    End With

                    Me.Close()
                    Exit Sub
                End If
            End If

        End If
        ' In IsCancelled runs the new file becomes the work file straight away, and only DlgBath's
        ' label shows it.
        If RunFlags.IsCancelled Then
            EncoderState.WorkFilePath = tempFileName
            DlgBath.Label1.Text = EncoderState.WorkFilePath
        End If

        ' The full refresh goes through Text59 and lblTempF, both set to tempFileName, before
        ' WorkFilePath is copied from lblTempF further down.
        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                With CType(EncoderState.ActiveScanForm, MainForm)
                    EncoderState.Text59 = tempFileName
                    RuntimeState.CurrentSampleName = "Stack"
                    lenFileIndex = FreeFile()
                    FileOpen(lenFileIndex, EncoderState.Text59, OpenMode.Binary)
                    ' TraceFileLength holds the byte length of the new file.
                    EncoderState.TraceFileLength = LOF(lenFileIndex)
                    FileClose(lenFileIndex)
                    ' Int04 is taken from MainForm's lblEnd, so that label must hold an integer or
                    ' CInt throws.
                    Nsampl = CInt(.lblEnd.Text)

                    EncoderState.Int04 = Nsampl
                    ' The scan lists are rebuilt after TotalTraceCount has been reduced, so they
                    ' reflect the stacked count.
                    ScanListUpdater.UpdateScanLists()
                    .lblAmScans.Text = EncoderState.TotalTraceCount
                    .lblSampl.Text = EncoderState.SampleCount
                    .lblRange.Text = Format(EncoderState.TimeRangeNs, "0.000")
                    .lblTempF.Text = tempFileName
                    .lblScansBscanGSkip.Text = EncoderState.Long16
                    .GetValue()
                    .UppdateLocalSettings()
                    StatusMessages.StatusText = "siFileB_saveA"
                    StatusMessages.Show2()

                    MDIParent1.SampleAmount.Text = StatusMessages.Value2 & " " & EncoderState.TotalTraceCount
                    MDIParent1.UpdateStatusBar()

                    EncoderState.WorkFilePath = .lblTempF.Text
                    System.Windows.Forms.Application.DoEvents()

                    EncoderState.WorkFilePath = EncoderState.WorkFilePath
                    EncoderState.ActivePaletteFilePath = .lblPalette.Text

                    .RedrawPalBMP()
                    .REDRAW_B()
                    .CalluppdateRuller()

                    .RedrawAscan_Processing()
                    If .lblPathName.Text = "none" Then
                        .lblDrawGPS_Markers.Text = 0
                        .lblPathName.Text = ""
                    Else
                        .UppdateGPS_positions()
                    End If
                    .CalluppdateRuller()
                    .RedrawAscan_Processing()

                End With
            End If
        End If


        ' Stores the entered count in MacroStackCount, which MStack later uses as its group size,
        ' and adds an entry containing it to the macro list.
        If RunFlags.Macro_Params Then
            RunFlags.MacroStackCount = CShort(Val(txtIndex.Text))
            MDIParent1.lstMacro.Items.Add(Chr(34) & "fill)" & RunFlags.MacroStackCount & ");")

        End If

        Me.Cursor = Cursors.Default

        Me.OK_Button.Enabled = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Exit Sub

Quit:
        ' The original file stays, so the scan spacing grown in OK_Button_Click is undone.
        EncoderState.Long16 = EncoderState.Long16 \ vIndex
        ReDim Me.vData(0)
        ReDim Me.bData(0)
        bytePosition = 0

        ' Restores MainForm from the unchanged WorkFilePath and resets PrBar and Is_Cncld, so the
        ' next run neither starts cancelled nor shows stale progress.
        If Not RunFlags.IsCancelled Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                With CType(EncoderState.ActiveScanForm, MainForm)
                    .lblTempF.Text = EncoderState.WorkFilePath
                    .Cursor = Cursors.Default
                    .GetValue()
                    EncoderState.WorkFilePath = .lblTempF.Text
                    EncoderState.ActivePaletteFilePath = .lblPalette.Text
                    .RedrawPalBMP()
                    .REDRAW_B()
                    .CalluppdateRuller()
                    .RedrawAscan_Processing()
                    StatusMessages.StatusText = "siFileB_saveA"
                    StatusMessages.Show2()
                    MDIParent1.SampleAmount.Text = StatusMessages.Value2 & " " & EncoderState.TotalTraceCount
                End With
            End If

            OK_Button.Enabled = True
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount + 1
            PrBar.Value = 0

            Is_Cncld = False
            ' The dialog still reports OK after a cancelled run.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

        Me.Close()
        ' The lists are rebuilt from the unchanged TotalTraceCount, because this path never
        ' divides it.
        ScanListUpdater.UpdateScanLists()

    End Sub


    ''' <summary>
    ''' Replaces the Text of each control whose Tag contains " L_" with the message that
    ''' StatusMessages looks up for that Tag.
    ''' </summary>
    Private Sub SetTextCaptions()
        Dim key As String
        Dim Ctl As Control

        For Each Ctl In Me.Controls
            ' A control whose lookup or assignment fails is skipped rather than stopping the loop.
            On Error Resume Next
            key = Ctl.Tag
            ' In Visual Basic, a String compared with Nothing is also equal when it is empty, so
            ' controls with an empty or missing Tag are left as they are.
            If key = Nothing Then
            ElseIf key.Contains(" L_") Then
                StatusMessages.StatusText = Ctl.Tag
                StatusMessages.Show2()
                Ctl.Text = StatusMessages.Value2
            End If
        Next Ctl
    End Sub

    ''' <summary>
    ''' Only sets the flag. Stack sees it at the start of its next group when RunFlags.IsInteractive
    ''' is False, then deletes the temporary file and leaves through Quit.
    ''' </summary>
    Private Sub CancelProcessing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Is_Cncld = True
        Application.DoEvents()
    End Sub
End Class
End Namespace
