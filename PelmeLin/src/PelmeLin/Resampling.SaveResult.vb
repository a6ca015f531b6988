' Converts the active scan's floating-point trace file into a new 16-bit file named in SaveDialog,
' and sets control texts from their tags. ResampleAndSave confirms any overwrite, writes header
' fields at fixed byte offsets, then reads each source record of _sampleCount + 4 Singles and
' turns its samples into clamped Shorts according to SampleBitDepth. It writes these as records
' from byte 1500, then adds marker codes and, when AppSettings3 is ready, three per-trace fields
' in later passes, and finally hands the file to the main window. The shared _sampleCount sets the
' record sizes of both files. Each user-facing text is produced the same way: set StatusText, call
' Show2, read Value2.
Option Strict Off
Option Explicit On
Namespace PelmeLin
    Partial Public Class Resampling
        Inherits System.Windows.Forms.Form

#Region "Common"

        ''' <summary>
        ''' Header fields lie below byte 1500 and trace records start there. The header is written
        ''' and closed first, then the same file is reopened for the trace data.
        ''' </summary>
        Private Sub ResampleAndSave()

            Dim times As Long
            Dim je As Long
            Dim l As Long

            Dim Fbf() As Single

            Dim Sbf() As Short

            Dim tmp As Integer
            Dim je2 As Long

            Dim MyNewFilename As String
            Dim NH As Short
            Dim val1 As Integer
            Dim val2 As Long

            Dim headerFile As Integer
            Dim tempFile As Integer
            Dim sourceFile As Integer
            Dim targetFile As Integer

            Dim Space250 As String
            Dim JunkS(6) As Short
            Dim Junk As Single
            Dim fieldValue As Double

            Space250 = Space(250)

            MyNewFilename = SaveDialog.FileName

            ' The old file is deleted rather than overwritten because Binary-mode FileOpen keeps
            ' an existing file's bytes, so a shorter new file would keep stale data at its end.
            ' Cancel leaves through Exit Sub, which also skips closing the form.
            If System.IO.File.Exists(MyNewFilename) = True Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
                App.StatusMessages.Show2()
                App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
                App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2
                If MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(15399) & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, App.StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                    Kill(MyNewFilename)
                Else
                    Exit Sub
                End If
            End If

            ' Nothing is written unless the active scan window is a MainForm. The form still
            ' closes with OK at the end.
            If TypeOf App.Globals.ActiveScanForm Is MainForm Then
                Dim activeMain As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
                Space250 = activeMain.txtText.Text

                App.BinaryDataLoader.DataTitle = Date.Now.ToString(App.StringTable.DecodeString(16374))

                'Rewrite the header part
                val2 = 1
                ' FreeFile returns the lowest unused number, so each FileOpen must follow its own
                ' FreeFile before the next FreeFile call, or both handles would get the same
                ' number.
                headerFile = FreeFile()
                FileOpen(headerFile, MyNewFilename, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                tempFile = FreeFile()
                FileOpen(tempFile, App.SignalBuffers.FileTitle, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

                ' A source record holds _sampleCount samples plus four trailing Singles, so Fbf
                ' reads exactly one record of (_sampleCount + 4) * 4 bytes.
                NH = _sampleCount + 4
                ReDim Fbf(NH - 1)

                tmp = App.BinaryDataLoader.ChannelMode + 20

                ReDim Sbf(tmp)

                ' ByteCode02 is written to the header at byte 78, and the same IsReady condition
                ' decides below whether the per-trace extra fields are written.
                If App.AppSettings3.IsReady = True Then App.Globals.ByteCode02 = 1 Else App.Globals.ByteCode02 = 0

                App.BinaryDataLoader.Tolerance = 0.1
                ' Positions are 1-based byte offsets of the form 5 * 1 + 4 + 1 * n, that is 9 + n.
                ' For example, ChannelMode goes to 30 and RecordType to 56.
                FilePut(headerFile, App.BinaryDataLoader.Signature, 1, False)
                FilePut(headerFile, App.BinaryDataLoader.Tolerance, 5 * 1)
                FilePut(headerFile, App.BinaryDataLoader.DataTitle, 5 * 1 + 4, False)
                ' ChannelMode takes the new per-trace sample count so the header describes the
                ' written records. Several loader fields below are likewise set from Globals
                ' before being written, so the loader keeps these values after the save.
                App.BinaryDataLoader.ChannelMode = _sampleCount
                FilePut(headerFile, App.BinaryDataLoader.ChannelMode, 5 * 1 + 4 + 1 * 21)
                tmp = CInt(App.Globals.ScansPerMeter)
                FilePut(headerFile, tmp, 5 * 1 + 4 + 1 * 23)
                App.BinaryDataLoader.FrameCount = App.Globals.Long07
                FilePut(headerFile, App.BinaryDataLoader.FrameCount, 5 * 1 + 4 + 1 * 25)
                App.BinaryDataLoader.GainLeft = App.Globals.TimeRangeNs
                FilePut(headerFile, App.BinaryDataLoader.GainLeft, 5 * 1 + 4 + 1 * 27)
                FilePut(headerFile, App.BinaryDataLoader.GainRight, 5 * 1 + 4 + 1 * 31)
                FilePut(headerFile, App.BinaryDataLoader.MinLevel, 5 * 1 + 4 + 1 * 35)
                App.BinaryDataLoader.TimeOffset = App.Globals.Factor08
                FilePut(headerFile, App.BinaryDataLoader.TimeOffset, 5 * 1 + 4 + 1 * 39)
                FilePut(headerFile, App.BinaryDataLoader.MaxLevel, 5 * 1 + 4 + 1 * 43)
                App.BinaryDataLoader.RecordType = CShort(App.Globals.Factor11)
                FilePut(headerFile, App.BinaryDataLoader.RecordType, 5 * 1 + 4 + 1 * 47)

                ' TraceCount and six zero-valued Singles (JunkS is never filled) are written only
                ' when TraceCount is positive. The last four sit at 81, 86, 91 and 96, five bytes
                ' apart.
                If App.SampleFileConverter.TraceCount > 0 Then
                    FilePut(headerFile, App.SampleFileConverter.TraceCount, 5 * 1 + 4 + 1 * 49)
                    Junk = JunkS(0)
                    FilePut(headerFile, Junk, 5 * 1 + 4 + 1 * 51)
                    Junk = JunkS(1)
                    FilePut(headerFile, Junk, 5 * 1 + 4 + 1 * 55)
                    Junk = JunkS(2)
                    FilePut(headerFile, Junk, 5 * 1 + 4 + 1 * 72)
                    Junk = JunkS(3)
                    FilePut(headerFile, Junk, 5 * 1 + 4 + 1 * 77)
                    Junk = JunkS(4)
                    FilePut(headerFile, Junk, 5 * 1 + 4 + 1 * 82)
                    Junk = JunkS(5)
                    FilePut(headerFile, Junk, 5 * 1 + 4 + 1 * 87)
                End If

                FilePut(headerFile, App.BinaryDataLoader.Stride, 5 * 1 + 4 + 1 * 60)
                FilePut(headerFile, App.Globals.MarkerCount, 5 * 1 + 4 + 1 * 62)

                ' When ByteCode01 is &HFF, the slot at byte 76 receives WaveformName, set to 30,
                ' instead of ByteCode01.
                If App.Globals.ByteCode01 = &HFFS Then
                    App.BinaryDataLoader.WaveformName = 30
                    FilePut(headerFile, App.BinaryDataLoader.WaveformName, 5 * 1 + 4 + 1 * 67, False)
                Else
                    FilePut(headerFile, App.Globals.ByteCode01, 5 * 1 + 4 + 1 * 67)
                End If

                FilePut(headerFile, App.Globals.ByteCode02, 5 * 1 + 4 + 1 * 69)

                '13. User remark
                If Space250 <> vbNullString Then
                    Dim remarkText As String = Nothing
                    Dim remarkLength As Byte

                    ' The remark is cut to at most 250 characters so its length fits the single
                    ' byte written 258 bytes after the text start, at 359. A 300-character remark
                    ' keeps its first 250, and "abc" stores 3. An empty remark equals vbNullString
                    ' and writes nothing.
                    If Len(Space250) >= 250 Then
                        remarkText = Space250.Substring(0, 250)
                        remarkLength = 250
                    Else
                        remarkText = Space250
                        remarkLength = Len(remarkText)
                    End If

                    FilePut(headerFile, remarkText, 5 * 1 + 4 + 1 * 92, False)
                    FilePut(headerFile, remarkLength, (5 * 1 + 4 + 1 * 92) + 258)
                End If

                ' Both handles are closed before the data pass reopens the files with new handles.
                FileClose(headerFile)
                FileClose(tempFile)

                Cursor = System.Windows.Forms.Cursors.WaitCursor
                sourceFile = FreeFile()
                FileOpen(sourceFile, App.SignalBuffers.FileTitle, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)
                targetFile = FreeFile()
                FileOpen(targetFile, MyNewFilename, OpenMode.Binary, OpenAccess.Default, OpenShare.Default)

                ' Each target record is _sampleCount + 20 Shorts: the samples, then a 20-Short
                ' block. With 512 samples a record is 1064 bytes. Sbf is freshly zeroed here and
                ' only indices below _sampleCount are filled, so every trace write also writes
                ' zeros over its trailing block.
                tmp = _sampleCount + 20
                ReDim Sbf(tmp)

                ' One entry a trace; the marker loop reads each trace's own.
                ReDim App.SignalBuffers.SegmentStarts(App.Globals.TotalTraceCount)
                ' The maximum is TotalTraceCount + 1, so the largest value set, TotalTraceCount - 1, stays in range.
                PrBar.Maximum = App.Globals.TotalTraceCount + 1
                PrBar.Minimum = 0
                PrBar.Value = 0
                PrBar.Visible = True
                For times = 0 To App.Globals.TotalTraceCount - 1
                    ' DoEvents lets the progress bar repaint during the long loop.
                    System.Windows.Forms.Application.DoEvents()
                    PrBar.Value = times
                    System.Windows.Forms.Application.DoEvents()
                    ' With _sampleCount = 512, trace 3 of the source begins at 3 * 516 * 4 + 1 =
                    ' 6193.
                    l = times * (_sampleCount + 4) * 4 + 1

                    ' Stops early if the source file is shorter than TotalTraceCount traces. Later traces
                    ' are then left unwritten.
                    If l + (_sampleCount + 4) * 4 - 1 > LOF(sourceFile) Then Exit For
                    FileGet(sourceFile, Fbf, l, False)
                    If App.Globals.MarkerCount > 0 Then
                        ' The first sample equal to plus or minus AmplitudeMax flags a segment start
                        ' of type 1 or type 2.
                        If Fbf(0) = App.Globals.AmplitudeMax Then App.SignalBuffers.SegmentStarts(times) = 1
                        If Fbf(0) = App.Globals.AmplitudeMax * -1 Then App.SignalBuffers.SegmentStarts(times) = 2
                    End If
                    '16bit PCM: -32k to 32k, that is 65k levels
                    If App.Globals.SampleBitDepth = 16 Then
                        For je = 0 To _sampleCount - 1
                            ' CLng rounds half to even before the clamp to ±32767, so -32768 is
                            ' never stored.
                            je2 = CLng(Fbf(je))
                            If je2 > 32767 Then je2 = 32767
                            If je2 < -32767 Then je2 = -32767
                            Sbf(je) = CShort(je2)
                        Next je
                    End If
                    If App.Globals.SampleBitDepth = 32 Then
                        Dim Factr As Single

                        ' Scales so that AmplitudeMax maps to 32767. For example, with AmplitudeMax = 1.0,
                        ' a sample of 0.5 becomes 16384.
                        Factr = App.Globals.AmplitudeMax / 32767

                        For je = 0 To _sampleCount - 1
                            je2 = CLng(Fbf(je) / Factr)
                            If je2 > 32767 Then je2 = 32767
                            If je2 < -32767 Then je2 = -32767
                            Sbf(je) = CShort(je2)
                        Next je
                    End If
                    If App.Globals.SampleBitDepth = 8 Then
                        For je = 0 To _sampleCount - 1
                            ' 8-bit samples are stretched by 32767 / 127, so 127 maps to 32767 and
                            ' 100 to 25801.
                            je2 = CLng(Fbf(je) * 32767 / 127)
                            If je2 > 32767 Then je2 = 32767
                            If je2 < -32767 Then je2 = -32767
                            Sbf(je) = CShort(je2)
                        Next je
                    End If
                    ' With 512 samples, trace 3 starts at 1500 + 3 * 1064 = 4692. Sbf holds
                    ' _sampleCount + 21 Shorts, so each write reaches two bytes into the next
                    ' record, which the next trace's write then replaces.
                    l = 1500 + times * (tmp * 2)
                    FilePut(targetFile, Sbf, l, False)
                    val2 = val2 + tmp
                Next times
                ' Markers are written only after all traces because each trace write zeroes its
                ' trailing block and would erase them. The marker for trace t goes 40 bytes before
                ' its record start, at the start of the previous record's trailing block; for
                ' trace 0 that is byte 1460. Entries never flagged, including those after an early
                ' exit, stay 0 and get no marker.
                tmp = -32767
                val1 = 1500
                If App.Globals.MarkerCount Then
                    For times = 0 To App.Globals.TotalTraceCount - 1
                        If App.SignalBuffers.SegmentStarts(times) = 1 Then
                            val1 = 1500 + (_sampleCount * 2 + 20 * 2) * times
                            l = val1 - 20 * 2
                            FilePut(targetFile, App.BinaryDataLoader.MarkerCodeA, l)
                        End If
                        If App.SignalBuffers.SegmentStarts(times) = 2 Then
                            val1 = 1500 + (_sampleCount * 2 + 20 * 2) * times
                            l = val1 - 20 * 2
                            FilePut(targetFile, App.BinaryDataLoader.MarkerCodeB, l)
                        End If
                    Next
                End If

                PrBar.Maximum = App.Globals.TotalTraceCount + 1
                PrBar.Minimum = 0
                PrBar.Value = 0
                PrBar.Visible = True
                ' This second read pass copies the first three trailing Singles of each source
                ' record as Doubles, 38, 30 and 22 bytes before that trace's record start, 8 bytes
                ' apart inside the previous record's trailing block. The fourth trailing Single is
                ' not copied.
                If App.AppSettings3.IsReady Then
                    For times = 0 To App.Globals.TotalTraceCount - 1
                        PrBar.Value = times
                        System.Windows.Forms.Application.DoEvents()
                        l = times * (_sampleCount + 4) * 4 + 1
                        If l + (_sampleCount + 4) * 4 - 1 > LOF(sourceFile) Then Exit For
                        FileGet(sourceFile, Fbf, l, False)

                        val1 = 1500 + (_sampleCount * 2 + 20 * 2) * times
                        l = val1 - 19 * 2
                        fieldValue = Fbf(_sampleCount)
                        FilePut(targetFile, fieldValue, l)
                        l = val1 - 15 * 2
                        fieldValue = Fbf(_sampleCount + 1)
                        FilePut(targetFile, fieldValue, l)
                        l = val1 - 11 * 2
                        fieldValue = Fbf(_sampleCount + 2)
                        FilePut(targetFile, fieldValue, l)
                    Next
                End If

                ' The status text obtained here is kept in SelectedFolderDescription.
                App.StatusMessages.StatusText = App.StringTable.DecodeString(16395)
                App.StatusMessages.Show2()
                App.StatusMessages.SelectedFolderDescription = App.StatusMessages.Value2

                FileClose(targetFile)
                FileClose(sourceFile)

                App.Globals.FileToOpen = MyNewFilename
                ' FileToOpen must be set before OpenfileNow so the main window loads the new file.
                My.Forms.MDIParent1.OpenfileNow()
            End If

            ' These lines run whether or not a file was written. Only the Cancel path above keeps
            ' the form open.
            Cursor = System.Windows.Forms.Cursors.Default
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()

        End Sub

        ''' <summary>
        ''' Sets three label and file-name strings, then gives each control whose Tag contains a
        ''' decoded marker string the text that StatusMessages produces from that Tag.
        ''' </summary>
        Private Sub ApplyTagTexts()

            Dim kcntrls As Control
            Dim atg As String

            App.StatusMessages.StatusText = App.StringTable.DecodeString(60291)
            App.StatusMessages.Show2()
            _downLabelText = App.StatusMessages.Value2

            App.StatusMessages.StatusText = App.StringTable.DecodeString(60306)
            App.StatusMessages.Show2()
            _outputFileName = App.StatusMessages.Value2

            App.StatusMessages.StatusText = App.StringTable.DecodeString(18714)
            App.StatusMessages.Show2()
            _neutralLabelText = App.StatusMessages.Value2

            For Each kcntrls In Controls
                ' On Error Resume Next stays active for the rest of the method, so a failing Tag
                ' read or assignment moves on to the next statement. An empty tag jumps to the
                ' label and the loop moves to the next control. Controls holds only the form's
                ' direct children, so controls nested in containers are not visited.
                On Error Resume Next

                atg = kcntrls.Tag
                If atg = vbNullString Then GoTo camecontinue1
                If atg.Contains(App.StringTable.DecodeString(12845)) Then
                    App.StatusMessages.StatusText = kcntrls.Tag
                    App.StatusMessages.Show2()
                    kcntrls.Text = App.StatusMessages.Value2
                End If
camecontinue1:
            Next
        End Sub
#End Region

    End Class
End Namespace
