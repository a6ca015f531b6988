' Exports the active MainForm's working trace file to _textS as a binary file: a header at fixed
' offsets, then the traces stored as 16-bit values. A FileStream and BinaryWriter place the header
' fields by absolute Seek. They are then closed so the legacy FileOpen/FileGet/FilePut calls can
' reopen both files. Each trace of SampleCount + 4 floats is read from WorkFilePath, and its first
' float is checked against AmplitudeMax to fill SegmentStarts. Its samples are then clamped to the
' Int16 range and written from position 1360 onward, and the trace count is patched into the
' header at the end.
Imports System.Drawing.Drawing2D
Imports System.Net.Security
Imports Infragistics.Win
Imports System.Math
Imports Infragistics.Win.UltraWinTree
Imports System.Drawing.Printing
Imports System.IO
Imports System.Runtime.CompilerServices

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form
    Private Sub ExportBinaryFile()

        Dim mform As MainForm

        ' ActiveScanForm is assigned before the type check, so it holds the active child even when
        ' nothing is exported.
        App.Globals.ActiveScanForm = ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            mform = App.Globals.ActiveScanForm

            Dim sbFileH
            Dim bnrH

            Const BK_VER As Integer = 53013

            Dim ver As Short
            Dim rate As Single
            Dim recl As Single
            Dim p1 As String
            Dim txt As String
            Dim datatype As Integer
            Dim Value8 As Byte
            Dim datatimestart As String
            Dim posto%

            ' OpenOrCreate does not truncate, so an existing file keeps any bytes that are not
            ' overwritten below.
            sbFileH = New FileStream(_textS, FileMode.OpenOrCreate, FileAccess.Write)
            bnrH = New BinaryWriter(sbFileH)
            p1 = App.StringTable.DecodeString(BK_VER)
            ver = 1360
            recl = 6.7
            ' Both Using blocks close the writer and stream before the FileOpen further down
            ' reopens _textS.
            Using sbFileH
                Using bnrH
                    sbFileH.Seek(0, SeekOrigin.Begin)
                    ' BinaryWriter writes a string as a length prefix followed by its bytes, so
                    ' each string field takes one byte more than its text for short strings.
                    bnrH.Write(p1)
                    rate = 0.2
                    ' Every field is placed by an absolute Seek, so where fields overlap the write
                    ' that comes later replaces the earlier bytes.
                    sbFileH.Seek(4, SeekOrigin.Begin)
                    bnrH.Write(rate)
                    sbFileH.Seek(8, SeekOrigin.Begin)
                    bnrH.Write(recl)
                    txt = App.Globals.Text87
                    sbFileH.Seek(14, SeekOrigin.Begin)
                    bnrH.Write(txt)
                    datatype = 1    'шаги по длине
                    sbFileH.Seek(24, SeekOrigin.Begin)
                    bnrH.Write(datatype)
                    Value8 = 4
                    sbFileH.Seek(25, SeekOrigin.Begin)
                    bnrH.Write(Value8)
                    Value8 = 10
                    sbFileH.Seek(26, SeekOrigin.Begin)
                    bnrH.Write(Value8)
                    Dim today As DateTime = DateTime.Now
                    Dim rstr8 As String = today.ToString("dd.MM.yyyy HH:mm")
                    datatimestart = rstr8
                    ' The "dd.MM.yyyy HH:mm" text is always 16 characters, so with its prefix it
                    ' fills bytes 27 to 43.
                    sbFileH.Seek(27, SeekOrigin.Begin)
                    bnrH.Write(datatimestart)
                    sbFileH.Seek(62, SeekOrigin.Begin)
                    bnrH.Write(App.Globals.Factor08)
                    txt = "GPR   "
                    ' "GPR   " is 6 characters, so it occupies bytes 120 to 126.
                    sbFileH.Seek(120, SeekOrigin.Begin)
                    bnrH.Write(txt)
                    sbFileH.Seek(201, SeekOrigin.Begin)
                    bnrH.Write(ver)
                    Dim lengthr As Int16 = 961
                    sbFileH.Seek(203, SeekOrigin.Begin)
                    bnrH.Write(lengthr)
                    ' The second header block is addressed relative to byte 961. For example,
                    ' SampleCount lands at 966 and FirstRecordValue at 1034.
                    Dim pos% = lengthr
                    posto = lengthr
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    Value8 = 1
                    bnrH.Write(Value8)
                    pos% = posto + 1
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    bnrH.Write(App.Globals.TimeRangeNs)
                    pos% = posto + 5
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    bnrH.Write(App.Globals.SampleCount)
                    pos% = posto + 7
                    pos% = posto + 11
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    bnrH.Write(App.Globals.Factor14)
                    pos% = posto + 15
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    bnrH.Write(App.Globals.Long11)
                    pos% = posto + 17
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    bnrH.Write(App.Globals.Long10)
                    pos% = posto + 19
                    pos% = posto + 21
                    pos% = posto + 23
                    pos% = posto + 27
                    pos% = posto + 28
                    pos% = posto + 30
                    pos% = posto + 39
                    pos% = posto + 73
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    bnrH.Write(App.BinaryDataLoader.FirstRecordValue)
                    pos% = posto + 77
                    Value8 = 0
                    bnrH.Write(Value8)
                    pos% = posto + 81
                    datatype = 33
                    sbFileH.Seek(pos, SeekOrigin.Begin)
                    bnrH.Write(datatype)
                End Using
            End Using

            Dim num As Long
            Dim iSTep As Int16
            Dim iLengthS As Integer

            num = 1

            ' The array bound is inclusive, so this gives SampleCount + 4 floats, one full trace. For
            ' example, SampleCount = 512 gives 516 floats, or 2064 bytes.
            iSTep = CType(App.Globals.SampleCount + 2 * 2 - 1, Short)

            ReDim _floatsC(iSTep)

            Dim Fl As Integer
            Fl = FreeFile()
            ' Fl is already open when FreeFile is called again, so fl2 receives a different file
            ' number.
            FileOpen(Fl, App.Globals.WorkFilePath, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            Dim loc As Long
            loc = LOF(Fl)

            ' CInt rounds to the nearest whole number, so a trailing part of more than half a
            ' trace counts as a trace. For example, 10 traces of 2064 bytes plus 1500 bytes gives
            ' 10.73, which rounds to 11.
            App.Globals.TotalTraceCount = CInt(loc / ((App.Globals.SampleCount + 4) * 4))

            Dim fl2 As Integer
            fl2 = FreeFile()
            FileOpen(fl2, _textS, OpenMode.Binary, OpenAccess.Default, OpenShare.Default, -1)

            ' There are TotalTraceCount + 1 entries, and trace ir uses index ir - 1.
            ReDim App.SignalBuffers.SegmentStarts(App.Globals.TotalTraceCount)

            pbSave.Maximum = App.Globals.TotalTraceCount + 1
            pbSave.Minimum = 0
            pbSave.Value = 0
            pbSave.Visible = True

            iLengthS = CInt(App.Globals.SampleCount + 4)
            Dim GeoZeroAdj(0) As Int16
            ' Entries from SampleCount upward are never assigned in the loop, so they stay zero in
            ' every trace written.
            ReDim GeoZeroAdj(iLengthS)

            ' FilePut positions are 1-based, so position 1 is byte offset 0.
            FilePut(fl2, p1, 1)

            Dim ir As Long
            Dim posTrace As Long
            Dim posl_dat As Long
            Dim sampleVal As Long
            Dim K%

            For ir = 1 To App.Globals.TotalTraceCount
                ' DoEvents lets the progress bar and the label repaint during the long loop.
                Application.DoEvents()
                pbSave.Value = CInt(ir - 1)
                UltraLabel8.Text = CStr(ir)
                ' This is the 1-based start of the trace. With SampleCount = 512, trace 3 starts
                ' at 2 * 2064 + 1 = 4129.
                posTrace = (ir - 1) * ((App.Globals.SampleCount + 4) * 4) + 1
                If posTrace + (App.Globals.SampleCount + 4) * 4 - 1 > LOF(Fl) Then
                    ' For a short last trace the buffer shrinks to fit the bytes that remain. With
                    ' 1499 bytes left, 1499 / 4 - 1 = 373.75 rounds to 374, so 375 floats are
                    ' read.
                    posl_dat = CLng((LOF(Fl) - posTrace) / 4 - 1)
                    ReDim _floatsC(CInt(posl_dat))
                End If
                FileGet(Fl, _floatsC, posTrace, False, False)
                ' A trace is marked only when its first float exactly equals AmplitudeMax (flag 1) or
                ' its negative (flag 2).
                If App.Globals.MarkerCount > 0 Then
                    If _floatsC(0) = App.Globals.AmplitudeMax Then
                        App.SignalBuffers.SegmentStarts(ir - 1) = 1
                    End If
                    If _floatsC(0) = App.Globals.AmplitudeMax * -1 Then
                        App.SignalBuffers.SegmentStarts(ir - 1) = 2
                    End If
                End If
                For K = 0 To CInt(App.Globals.SampleCount - 1)
                    ' CLng rounds to the nearest value, with halves going to the even number. For
                    ' example, -12.5 becomes -12 and 40000.6 becomes 40001, which is then clamped
                    ' to 32767.
                    sampleVal = CLng(_floatsC(K))
                    If sampleVal > 32767 Then
                        sampleVal = 32767
                    End If
                    If sampleVal < -32767 Then
                        sampleVal = -32767
                    End If
                    GeoZeroAdj(K) = CShort(sampleVal)
                Next
                ' ver doubles as the output start position. With SampleCount = 512, trace 2 starts
                ' at 1360 + 516 * 2 = 2392.
                posTrace = ver + (ir - 1) * (iLengthS * 2)
                FilePut(fl2, GeoZeroAdj, posTrace, False, False)
                num = num + iLengthS
            Next

            ' Position 1049 is byte offset 1048, which overwrites the value written there by the
            ' header.
            FilePut(fl2, App.Globals.TotalTraceCount, 1049)

            pbSave.Visible = False
            lblPS.Visible = False

            Dim stxt As String = "Binary file has been successfully written to disk"
            App.StatusMessages.StatusText = stxt
            App.StatusMessages.Show2()
            App.StatusMessages.SelectedFolderDescription = App.StatusMessages.Value2

            ' The box shows the text read back from StatusMessages after Show2, not stxt itself.
            MsgBox(App.StatusMessages.SelectedFolderDescription, vbOKOnly, Nothing)
            FileClose(fl2)


            FileClose(Fl)
            Me.Cursor = Cursors.Default

        End If

    End Sub

End Class
End Namespace
