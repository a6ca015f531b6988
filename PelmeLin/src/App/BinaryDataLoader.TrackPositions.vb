' Reads a binary recording file one record at a time and copies per-record longitude, latitude and
' noise-floor values into the module's Longitudes, Latitudes and NoiseFloor arrays. LoadFile works
' out the record count from the file length when none is set, sizes those arrays and updates the
' main form's progress bar as it goes. Each record is ChannelCount*2+40 bytes long and records
' start at the offset held in EncoderState.Long04. The field offsets depend on FileVersion2, and
' the loop pumps UI events so that EncoderState.StopRequested can end the load early.
Option Strict Off
Option Explicit On

Namespace App
Partial Module BinaryDataLoader

    Private Sub LoadFile(strpathdat As String)
        Dim n, i, CurPos As Long
        Dim ofs As Long = 0
        Dim ampl As Byte
        Dim a As Boolean = False
        Dim ModelPath As String
        Dim mls As Long
        Dim Fh As Integer

        ModelPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments

        mls = 1
        Fh = FreeFile()
        FileSystem.FileOpen(Fh, strpathdat, OpenMode.Binary, OpenAccess.Read, OpenShare.Default, -1)
        i = 1
        If AppSettings3.IsReady Then InvertFactor = -1
        Dim ii, jj As Long
        Dim p_val As Double
        Dim n_amp As Integer
        Dim p_ampl As Short
        Dim cnt As Long = 0
        Dim startampl As Long = 1
        Dim pc As Long = 0
        n_amp = ChannelCount - 1
        ReDim RawShortSamples(n_amp)
        Dim inc As Integer
        Dim hd As Short = 27
        Dim LF As Long = FileSystem.LOF(Fh)
        ' The header bytes are removed before dividing by the record size: a 580-byte file with
        ' Long04 = 100 and 4 channels gives (580-100)/48 = 10 records.
        If RecordCount = 0 Then RecordCount = (FileSystem.LOF(Fh) - EncoderState.Long04) / (ChannelCount * 2 + 40)
        ' An empty or header-only file ends the load here, with LoadSucceeded set to False and the
        ' handle closed.
        If RecordCount <= 0 Then
            MsgBox(My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath) & StringTable.DecodeString(66600), MsgBoxStyle.Critical, StringTable.DecodeString(18968))
            EncoderState.LoadSucceeded = False
            FileSystem.FileClose(Fh)
        Else
            ' Each array gets RecordCount+1 slots, and filling starts at index 1 because pc is
            ' incremented before it is used, so slot 0 stays unset.
            ReDim Latitudes(RecordCount)
            ReDim Longitudes(RecordCount)
            ReDim NoiseFloor(RecordCount)
            My.Forms.MDIParent1.PrBar.Minimum = 0
            My.Forms.MDIParent1.PrBar.Maximum = RecordCount
            My.Forms.MDIParent1.PrBar.Value = 1
            My.Forms.MDIParent1.PrBar.Visible = True

            p_ampl = 0
            startampl = 1
            ' Bank takes the old PeakLevels(0) before ComputeBlockSize runs and before that slot
            ' is overwritten with SampleCount.
            Bank = PeakLevels(p_ampl)
            ComputeBlockSize()
            PeakLevels(p_ampl) = EncoderState.SampleCount
            cnt = 0
            pc = 0
            For n = 0 To RecordCount - 1
                ' DoEvents lets a cancel click set StopRequested and lets the progress bar repaint before
                ' the check below.
                Application.DoEvents()
                My.Forms.MDIParent1.PrBar.Value = n + 1
                ' In the example above, record 2 starts at 100+48*2 = 196, and every field read
                ' below comes from bytes just before that position.
                CurPos = EncoderState.Long04 + (ChannelCount * 2 + 40) * n
                Application.DoEvents()
                If EncoderState.StopRequested Then
                    EncoderState.WorkFilePath = ""
                    FileSystem.FileClose(Fh)
                    _dataStream.Close()
                    _dataStream.Dispose()
                    My.Forms.MDIParent1.PrBar.Visible = False
                    EncoderState.LoadSucceeded = False
                    My.Forms.MDIParent1.Cursor = Cursors.Default
                    Exit For
                End If
                ' Stops before a record whose sample bytes would run past the end of the file.
                If CurPos + ChannelCount * 2 - 1 > FileSystem.LOF(Fh) Then Exit For
                CurPos = EncoderState.Long04 + (ChannelCount * 2 + 40) * n
                If FileVersion2 >= 6 Then
                    ii = CurPos - 17
                Else
                    ii = CurPos - 12
                End If

                FileSystem.FileGet(Fh, ampl, ii)
                ' Only records whose flag byte is zero are counted and, when AppSettings3.IsReady,
                ' read, so pc packs the arrays without gaps.
                If ampl = p_ampl Then
                    cnt = cnt + 1
                    If AppSettings3.IsReady Then
                        pc = pc + 1
                        inc = pc - 1
                        ' Each double is read at a version-specific offset back from CurPos, and
                        ' FileGet byte positions are 1-based.
                        If FileVersion2 < 5 Then ii = CurPos - 11
                        If FileVersion2 < 6 And FileVersion2 >= 5 Then ii = CurPos - 6
                        If FileVersion2 >= 6 Then ii = CurPos - 10
                        FileSystem.FileGet(Fh, p_val, ii)
                        Longitudes(pc) = p_val
                        If FileVersion2 < 5 Then jj = CurPos - 20
                        If FileVersion2 < 6 And FileVersion2 >= 5 Then jj = CurPos - 24
                        If FileVersion2 >= 6 Then jj = CurPos - 26
                        FileSystem.FileGet(Fh, p_val, jj)
                        Latitudes(pc) = p_val
                        If FileVersion2 < 5 Then jj = CurPos - 22
                        If FileVersion2 < 6 And FileVersion2 >= 5 Then jj = CurPos - 11
                        If FileVersion2 >= 6 Then jj = CurPos - 16
                        FileSystem.FileGet(Fh, p_val, jj)
                        NoiseFloor(pc) = p_val
                    End If
                End If

            Next n
            ' Runs once the loop ends for any reason, and LoadSucceeded is not changed here.
            My.Forms.MDIParent1.PrBar.Visible = False
            FileSystem.FileClose(Fh)
        End If

    End Sub


End Module
End Namespace
