' Exports the acquired traces as two files: a text header of setting lines appended beside the
' output file, then a binary file of 16-bit samples. ExportWaveform reads shared EncoderState
' settings to build the header. It then walks the work file record by record, converting each
' stored Single trace to Int16 and writing it at a packed offset. Any runtime error jumps to one
' handler that reports a message and hides the progress controls.
Imports MathLibX
Imports System.Drawing.Drawing2D

Imports System.IO.Ports
Imports System.Math
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading.Thread
Imports System.Drawing.Printing
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

#Region "SaveAsGSF ==================================================================================="
    Private Sub ExportWaveform()
        On Error GoTo Err60

        Dim gsffilename As String
        ' The header path is the output path with one substring replaced; if that substring is
        ' absent, the header and the binary data target the same path.
        gsffilename = _outputFilePath.Replace(StringTable.DecodeString(11762), StringTable.DecodeString(53171))

        Dim ff1 As Integer
        ff1 = FreeFile()

        ' Append mode adds to an existing header file rather than replacing it.
        FileOpen(ff1, gsffilename, OpenMode.Append)

        'get parameters to write to the file

        Dim PulseWidth As Single
        Dim msMax As Single
        Dim ns As Single

        ' TimeRangeNs is taken as nanoseconds and split over SampleCount samples. msMax is the resulting
        ' rate in MHz: 100 ns over 512 samples gives 5120.
        ns = EncoderState.TimeRangeNs * 0.000000001 / EncoderState.SampleCount
        msMax = 1 / ns * 0.000001

        ' The correction is written back into the shared EncoderState, so later readers also see
        ' 1.
        If EncoderState.Factor11 <= 0 Then
            EncoderState.Factor11 = 1
        End If

        ' Non-positive ScansPerMeter falls back to 0.02 instead of dividing by it.
        If EncoderState.ScansPerMeter <= 0 Then
            PulseWidth = 0.02
        Else
            ' At 50 scans per meter this gives 0.02, the same value as the fallback.
            PulseWidth = 1 / EncoderState.ScansPerMeter
        End If

        ' Each value line ends with the same suffix string, and the constant lines between them
        ' are written unchanged.
        Print(ff1, StringTable.DecodeString(53189) & EncoderState.SampleCount & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53208) & msMax & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53231))
        Print(ff1, StringTable.DecodeString(53272))
        Print(ff1, StringTable.DecodeString(53313))
        Print(ff1, StringTable.DecodeString(53362))
        Print(ff1, StringTable.DecodeString(53399))
        Print(ff1, StringTable.DecodeString(53428))
        Print(ff1, StringTable.DecodeString(53463))
        Print(ff1, StringTable.DecodeString(53500) & EncoderState.Long07 & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53529) & PulseWidth & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53568))
        Print(ff1, StringTable.DecodeString(53593))
        Print(ff1, StringTable.DecodeString(53616))
        Print(ff1, StringTable.DecodeString(53631))
        Print(ff1, StringTable.DecodeString(53658))
        Print(ff1, StringTable.DecodeString(53703))
        Print(ff1, StringTable.DecodeString(53758))
        Print(ff1, StringTable.DecodeString(53801) & EncoderState.TimeRangeNs & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53824) & EncoderState.Factor11 & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53841))
        Print(ff1, StringTable.DecodeString(53880))
        Print(ff1, StringTable.DecodeString(53917) & EncoderState.TotalTraceCount & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53942) & EncoderState.TimeRangeNs & StringTable.DecodeString(6616))
        Print(ff1, StringTable.DecodeString(53973))
        Print(ff1, StringTable.DecodeString(54020))

        FileClose(ff1)

        '2.write the file.

        FileOpen(ff1, _outputFilePath, OpenMode.Binary)

        ' This number is taken while ff1 is open again, so FreeFile returns a different number.
        Dim ff3 As Integer
        ff3 = FreeFile()
        FileOpen(ff3, EncoderState.WorkFilePath, OpenMode.Binary)

        Dim tot As Long, v As Int16, avg As Single
        Dim ii As Long
        Dim k2 As Long, filepos As Long
        Dim ArrLen As Int16 = EncoderState.SampleCount - 1
        Dim arrAvg(ArrLen) As Single
        Dim arrInt16(ArrLen) As Int16

        ' Resizing to TotalTraceCount + 1 entries discards the earlier contents, and this routine
        ' does not fill them.
        ReDim SignalBuffers.SegmentStarts(EncoderState.TotalTraceCount)
        ' Maximum is one above the highest value the loop sets, so the bar is hidden before it
        ' reaches full.
        pbSave.Maximum = EncoderState.TotalTraceCount + 1
        pbSave.Minimum = 0
        pbSave.Value = 0
        pbSave.Visible = True
        For tot = 0 To EncoderState.TotalTraceCount - 1
            Application.DoEvents()
            pbSave.Value = tot
            Application.DoEvents()

            ' Each stored trace takes SampleCount + 4 Singles of 4 bytes, and FileGet positions start
            ' at 1. With SampleCount = 512 a record is 2064 bytes, so trace 1 starts at byte 2065.
            k2 = tot * (EncoderState.SampleCount + 4) * 4 + 1

            ' A trailing partial record ends the export early, so only whole records are
            ' converted.
            If k2 + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(ff3) Then
                Exit For
            End If

            ' Reads only SampleCount Singles, the size of arrAvg. The 4 extra Singles per record are
            ' skipped by the stride above.
            FileGet(ff3, arrAvg, k2)

            For ii = 1 To ArrLen
                avg = arrAvg(ii)
                ' 8-bit samples are stretched to the Int16 range: 127 maps to 32767 and -64 to
                ' about -16512.5, and anything past ±127 is clamped to ±32767.
                If EncoderState.SampleBitDepth = 8 Then
                    avg = (avg * 32767) / 127
                    If avg > 32767 Then
                        avg = 32767
                    End If
                    If avg < -32767 Then
                        avg = -32767
                    End If
                End If
                ' Int floors, so -16512.5 becomes -16513 and 3.7 becomes 3. For other bit depths,
                ' a value outside the Int16 range makes CShort raise an overflow, which lands in
                ' Err60.
                v = CShort(Int(avg))
                arrInt16(ii) = v
            Next


            ' Output traces are packed with no extra slots: SampleCount Int16 values of 2 bytes each,
            ' so 512 samples give 1024 bytes per trace.
            filepos = tot * (EncoderState.SampleCount * 2) + 1
            FilePut(ff1, arrInt16, filepos)
        Next

        FileClose(ff3)
        FileClose(ff1)
        ' Value2 is read only after Show2 runs, and the message box then shows it.
        StatusMessages.StatusText = StringTable.DecodeString(16395)
        StatusMessages.Show2()
        StatusMessages.SelectedFolderDescription = StatusMessages.Value2
        MsgBox(StatusMessages.SelectedFolderDescription)

        pbSave.Visible = False
        lblPS.Visible = False

        Exit Sub

' Reached from any failure after On Error. Like the success path, it hides pbSave and lblPS, and
' it also restores the default cursor.
Err60:
        StatusMessages.StatusText = StringTable.DecodeString(18477)
        StatusMessages.Show2()
        MsgBox(StatusMessages.Value2)
        Me.Cursor = Cursors.Default
        pbSave.Visible = False
        lblPS.Visible = False

    End Sub
#End Region

    Public Sub CreateGSF_file()
    End Sub

End Class
End Namespace
