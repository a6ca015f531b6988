' Converts a binary trace file, whose path is shown in Label1, into a new output file at
' App.AppState.LastMessage. CreateFileGSF does this in one pass with a sequence of steps: it
' writes a header at fixed 1-based byte positions and closes the file, then reopens it to write
' every source trace as 16-bit samples at fixed strides from byte 1500. After that it places
' marker codes before flagged records and, when AppSettings3.IsReady, writes three per-trace
' values. The delete handler keeps three list boxes aligned by index, and LocalizeControls swaps
' tagged control texts for messages.
Imports System.IO

Namespace PelmeLin
Partial Public Class dlgBath
    Inherits System.Windows.Forms.Form

    Public Sub CreateFileGSF()

        ' Any runtime error in the routine jumps to aa, which shows a message box and leaves the
        ' sub.
        On Error GoTo aa
        Dim i As Long, j As Long, FN As Long
        Dim traces() As Single, mm() As Short
        Dim Fmax As Integer

        Dim h As Long

        Dim hold As String = Space(250)
        ' Deleting an existing output first means bytes from an older, longer file cannot survive
        ' past the new data, since Binary mode overwrites in place.
        If File.Exists(App.AppState.LastMessage) Then Kill(App.AppState.LastMessage)
        App.BinaryDataLoader.DataTitle = DateTime.Now().ToString(App.StringTable.DecodeString(18423))
        Dim LLL As Long = 1
        Dim SFN As Integer = FreeFile() 'output file
        FileOpen(SFN, App.AppState.LastMessage, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        App.Globals.WorkFilePath = Label1.Text
        App.Globals.ByteCode01 = 0
        Dim ff As Integer = FreeFile()
        FileOpen(ff, App.Globals.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

        Dim TraceLen As Short = CShort(App.Globals.SampleCount + 4)
        ReDim traces(TraceLen - 1)
        Fmax = App.BinaryDataLoader.ChannelMode + 20
        ReDim mm(Fmax)

        If App.AppSettings3.IsReady Then App.Globals.ByteCode02 = 1 Else App.Globals.ByteCode02 = 0
        App.BinaryDataLoader.DisplayMode = CByte(App.SampleFileConverter.TraceCount)
        App.BinaryDataLoader.Stride = 10
        App.BinaryDataLoader.TimeOffset = 6

        App.BinaryDataLoader.Tolerance = 0.1

        ' Header positions are written as offset + 1 because FilePut positions are 1-based; for
        ' example, ChannelMode goes to byte 30.
        FilePut(SFN, App.BinaryDataLoader.Signature, 1, False)
        FilePut(SFN, App.BinaryDataLoader.Tolerance, 1 + 4)
        FilePut(SFN, App.BinaryDataLoader.DataTitle, 9, False)
        ' ChannelMode is replaced by SampleCount only after Fmax was derived from its old value.
        App.BinaryDataLoader.ChannelMode = CShort(App.Globals.SampleCount)
        FilePut(SFN, App.BinaryDataLoader.ChannelMode, 29 + 1)

        Dim XC As Integer = CInt(App.Globals.ScansPerMeter)
        FilePut(SFN, XC, 31 + 1)
        App.BinaryDataLoader.FrameCount = CShort(App.Globals.Long07)
        FilePut(SFN, App.BinaryDataLoader.FrameCount, 33 + 1)
        App.BinaryDataLoader.GainLeft = App.Globals.TimeRangeNs
        FilePut(SFN, App.BinaryDataLoader.GainLeft, 35 + 1)
        FilePut(SFN, App.BinaryDataLoader.GainRight, 39 + 1)
        FilePut(SFN, App.BinaryDataLoader.MinLevel, 43 + 1)
        App.BinaryDataLoader.TimeOffset = App.Globals.Factor08
        FilePut(SFN, App.BinaryDataLoader.TimeOffset, 47 + 1)
        FilePut(SFN, App.BinaryDataLoader.MaxLevel, 51 + 1)

        ' Factor11 is clamped to 1..32000 so CShort below cannot overflow: 0 becomes 1 and 40000
        ' becomes 32000.
        If App.Globals.Factor11 < 1 Then App.Globals.Factor11 = 1
        If App.Globals.Factor11 > 32000 Then App.Globals.Factor11 = 32000
        App.BinaryDataLoader.RecordType = CShort(App.Globals.Factor11)
        FilePut(SFN, App.BinaryDataLoader.RecordType, 55 + 1)
        ' These three fields are written only when the converter reports traces, so a zero count
        ' leaves those bytes unwritten.
        If App.SampleFileConverter.TraceCount > 0 Then
            FilePut(SFN, App.SampleFileConverter.TraceCount, 57 + 1)
            FilePut(SFN, App.BinaryDataLoader.Speed, 59 + 1)
            FilePut(SFN, App.BinaryDataLoader.DriftRate, 63 + 1)
        End If
        FilePut(SFN, App.BinaryDataLoader.Stride, 68 + 1)
        FilePut(SFN, App.Globals.MarkerCount, 70 + 1)
        FilePut(SFN, App.Globals.ByteCode01, 75 + 1)
        ' ByteCode02 was set from AppSettings3.IsReady, the same test that later decides whether
        ' the per-trace values are appended.
        FilePut(SFN, App.Globals.ByteCode02, 77 + 1)

        ' hold is 250 spaces, so this test passes and the padding is written at byte 101.
        If hold <> "" Then FilePut(SFN, hold, 100 + 1)
        FileClose(SFN)

        Me.Cursor = Cursors.WaitCursor
        Dim GFN As Integer = FreeFile() 'output file
        ' The same output path is reopened, so the header written above stays in place and the
        ' records are added after it.
        FileOpen(GFN, App.AppState.LastMessage, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)
        ' Fmax and mm are sized again from SampleCount because the header pass sized them from the
        ' earlier ChannelMode.
        Fmax = CInt(App.Globals.SampleCount + 20)
        ReDim mm(Fmax)

        ' ReDim zero-fills the flags, and 0 means no marker; any trace not read keeps 0.
        ReDim App.SignalBuffers.SegmentStarts(App.Globals.TotalTraceCount)

        ' The maximum is TotalTraceCount+1 while i reaches at most TotalTraceCount-1, so Value stays in range.
        pbFunction.Maximum = App.Globals.TotalTraceCount + 1
        pbFunction.Minimum = 0
        pbFunction.Value = 0
        App.StatusMessages.StatusText = App.StringTable.DecodeString(18462)
        App.StatusMessages.Show2()
        App.StatusMessages.PreviousMessage = App.StatusMessages.Value2

        FunctionLabel.Text = App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3768) & App.AppState.LastMessage
        For i = 0 To App.Globals.TotalTraceCount - 1
            ' DoEvents lets the progress bar and label repaint during a long conversion.
            Application.DoEvents()
            pbFunction.Value = i
            ' Each source trace is SampleCount+4 Singles of 4 bytes, and FN is 1-based. For example,
            ' SampleCount=512 gives 2064 bytes per record, so trace 2 starts at byte 4129.
            FN = i * (App.Globals.SampleCount + 4) * 4 + 1
            ' Reading stops at the first trace whose full record would pass the end of the source,
            ' so a trailing partial record is dropped.
            If (FN + ((App.Globals.SampleCount + 4) * 4)) - 1 > LOF(ff) Then Exit For
            FileGet(ff, traces, FN)
            If App.Globals.MarkerCount > 0 Then
                ' A trace whose first value equals +AmplitudeMax is flagged 1, and one equal to
                ' -AmplitudeMax is flagged 2; all other traces keep 0.
                If traces(0) = App.Globals.AmplitudeMax Then App.SignalBuffers.SegmentStarts(i) = 1
                If traces(0) = App.Globals.AmplitudeMax * -1 Then App.SignalBuffers.SegmentStarts(i) = 2
            End If
            ' If SampleBitDepth is none of 32, 16 or 8, mm is not refreshed, and the record
            ' repeats mm's previous contents, which are zeros for the first trace.
            If App.Globals.SampleBitDepth = 32 Then
                ' AmplitudeMax maps to full scale 32767. For example, with AmplitudeMax=1.0 a sample of
                ' 0.5 becomes 16384 after rounding to Long.
                Dim v As Single = App.Globals.AmplitudeMax / 32767
                For j = 0 To App.Globals.SampleCount - 1
                    ' h is a Long, so the quotient is rounded on assignment, and clamping to
                    ' ±32767 keeps it inside Short range without producing -32768.
                    h = traces(j) / v
                    If h > 32767 Then h = 32767
                    If h < -32767 Then h = -32767
                    ' Only the first SampleCount slots are filled; the extra slots up to Fmax keep
                    ' their zeros.
                    mm(j) = h
                Next
            End If
            If App.Globals.SampleBitDepth = 16 Then
                For j = 0 To App.Globals.SampleCount - 1
                    h = traces(j)
                    If h > 32767 Then h = 32767
                    If h < -32767 Then h = -32767
                    mm(j) = h
                Next
            End If

            If App.Globals.SampleBitDepth = 8 Then
                For j = 0 To App.Globals.SampleCount - 1
                    ' This branch scales 8-bit values to full scale: 127 becomes 32767, and 1
                    ' becomes 258 after rounding.
                    h = traces(j) * 32767 / 127
                    If h > 32767 Then h = 32767
                    If h < -32767 Then h = -32767
                    mm(j) = h
                Next
            End If
            ' Output records start at byte 1500 and are Fmax*2 bytes each. With SampleCount=512,
            ' Fmax=532, a record is 1064 bytes and trace 1 starts at 2564.
            FN = 1500 + (i * (Fmax * 2))
            FilePut(GFN, mm, FN)
            LLL = LLL + Fmax
        Next i

        Dim MV As Short = -32767, mp As Integer = 1500, jt As Long
        If App.Globals.MarkerCount Then ' add the moving markers
            For i = 0 To App.Globals.TotalTraceCount - 1
                jt = i
                ' Flags come from the first value of each trace as set in the conversion loop; 1
                ' selects MarkerCodeA and 2 selects MarkerCodeB.
                If App.SignalBuffers.SegmentStarts(jt) = 1 Then
                    ' This uses the same stride as the record layout, SampleCount*2+40 = Fmax*2. The
                    ' 2-byte code goes 40 bytes before mp, which is 1460 for i=0.
                    mp = 1500 + (App.Globals.SampleCount * 2 + 40) * i
                    FN = mp - 40
                    FilePut(GFN, App.BinaryDataLoader.MarkerCodeA, FN)
                End If
                If App.SignalBuffers.SegmentStarts(jt) = 2 Then
                    mp = 1500 + (App.Globals.SampleCount * 2 + 40) * i
                    FN = mp - 40
                    FilePut(GFN, App.BinaryDataLoader.MarkerCodeB, FN)
                End If
            Next i
        End If

        'save gain
        If App.AppSettings3.IsReady Then
            Dim ss As Long = App.Globals.TotalTraceCount - 1
            Dim gg As Double
            Dim u As Integer

            ' The source is read a second time because traces only holds the last trace read.
            For i = 0 To ss
                Application.DoEvents()
                FN = i * (App.Globals.SampleCount + 4) * 4 + 1
                If (FN + ((App.Globals.SampleCount + 4) * 4)) - 1 > LOF(ff) Then Exit For
                FileGet(ff, traces, FN)
                mp = 1500 + (App.Globals.SampleCount * 2 + 40) * i
                FN = mp - 38
                ' Indices SampleCount to SampleCount+2 are the three Singles stored after the
                ' samples. Each is widened to an 8-byte Double, so the positions 8 bytes apart do
                ' not overlap. With SampleCount=512 and i=0, they land at 1462, 1470 and 1478, and
                ' index SampleCount+3 is not copied.
                u = App.Globals.SampleCount : gg = traces(u) : FilePut(GFN, gg, FN)
                FN = mp - 30
                u = App.Globals.SampleCount + 1 : gg = traces(u) : FilePut(GFN, gg, FN)
                FN = mp - 22
                u = App.Globals.SampleCount + 2 : gg = traces(u) : FilePut(GFN, gg, FN)
            Next
        End If

        FileClose(GFN)
        FileClose(ff)
        Me.Cursor = Cursors.Default
        Exit Sub
aa:
        App.StatusMessages.StatusText = App.StringTable.DecodeString(18477)
        App.StatusMessages.Show2()
        MsgBox(App.StatusMessages.Value2)

    End Sub


    Private Sub LocalizeControls()

        Dim orgHD As String
        ' Only direct children of the form are visited, and On Error Resume Next skips a control
        ' whose Tag or Text cannot be handled.
        For Each con As Control In Me.Controls
            On Error Resume Next
            orgHD = con.Tag
            If orgHD = Nothing Then Continue For
            ' A tag containing the decoded marker is passed through StatusMessages, and the
            ' resulting Value2 becomes the control's text.
            If orgHD.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = con.Tag : App.StatusMessages.Show2()
                con.Text = App.StatusMessages.Value2
            End If
        Next

    End Sub


    Private Sub lstFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFiles.SelectedIndexChanged

    End Sub


    ''' <summary>
    ''' With no Handles clause, this declaration by itself attaches the sub to no event.
    ''' </summary>
    Private Sub OnPlaceholderEventTwo(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


    Private Sub OnDeleteSelectedFileClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim I As Integer = lstFiles.SelectedIndex
        ' With nothing selected, SelectedIndex is -1 and the handler exits.
        If I < 0 Then Exit Sub

        App.StatusMessages.StatusText = App.StringTable.DecodeString(18492)
        App.StatusMessages.Show2()
        App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
        App.StatusMessages.StatusText = App.StringTable.DecodeString(16983)
        App.StatusMessages.Show2()
        App.StatusMessages.LastMessage = App.StatusMessages.Value2
        ' The file is removed only when the user picks OK; Cancel leaves the lists and the disk
        ' unchanged.
        If MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(3773) & lstFiles.Items.Item(I), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

            lstFiles.Items.RemoveAt(I)
            lstFiles.EndUpdate()
            ' lstTempP holds the path at the same index as lstFiles, so the index is read before
            ' that entry is removed.
            Kill(lstTempP.Items.Item(I))
            lstTempP.Items.RemoveAt(I) : lstTempP.EndUpdate()
            Label3.Text = App.StatusMessages.LastMessage & App.StringTable.DecodeString(3768) & lstFiles.Items.Count
            ' lstFilePathReal is trimmed at the same index so the three lists stay aligned for
            ' later selections.
            lstFilePathReal.Items.RemoveAt(I) : lstFilePathReal.Update()
        End If

    End Sub


    Private Sub lblFileN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFileN.Click

    End Sub


    Private Sub lstMacro2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstMacro2.SelectedIndexChanged

    End Sub


End Class
End Namespace
