Imports System.IO
Imports App


Namespace PelmeLin
Public Class dlgCompress
    Dim NewR As Short
    Dim value_all() As Single
    Dim value() As Single
    Dim Exit_flag As Boolean
    Dim TempFile As String
    Dim FreeFile_ind As Integer                                  'Indicator of Open Designed files
    Dim value_comp() As Single
    Dim GPS_FILE As Integer

    'Compression related variables
    Dim localStream As FileStream                                'Creator of the compressed file
    Dim CurrByte As Long                                         'Index of bytes that are being compressed
    Dim ourBytes() As Byte                                       'Byte structure that includes the coded file array

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click


        OK_Button.Enabled = False


        StatusMessages.StatusText = "30848"
        StatusMessages.Show2()
        StatusMessages.LastMessage = StatusMessages.Value2

        Dim a As String


        a = txtIndex.Text

        If IsNumeric(a) = False Then
            txtIndex.BackColor = Color.Red
            txtIndex.Text = ""

            StatusMessages.StatusText = "10046"
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2)

            OK_Button.Enabled = True

            Exit Sub
        Else
            ' A factor must also leave something to write: by samples a trace keeps SampleCount \ factor
            ' samples, cut to a multiple of 4, so at least 4; by averaging a whole group of factor traces.
            If Val(txtIndex.Text) < 1 Or CLng(Val(txtIndex.Text)) > If(cmbDR.Text = StatusMessages.LastMessage, EncoderState.TotalTraceCount, EncoderState.SampleCount \ 4) Then

                StatusMessages.StatusText = "16344"
                StatusMessages.Show2()

                Dim qw As MsgBoxResult
                qw = MsgBox(StatusMessages.Value2)
                txtIndex.Text = ""
                txtIndex.Focus()

                OK_Button.Enabled = True

                Exit Sub
            End If

        End If


        ' The Short conversion rounds a fractional entry, so 2.6 becomes 3.
        NewR = Val(txtIndex.Text)

        ' The first combo item holds the text of message 30848, and choosing it selects the
        ' averaging method. LastMessage is reloaded above so that this comparison sees that text.
        If cmbDR.Text = StatusMessages.LastMessage Then
            CompressDataOldMetodYES()

            Exit Sub
        End If


        CompressDataYES()


    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click


        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub
    Private Sub dlgCompress_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not OK_Button.Enabled Then Exit_flag = True
    End Sub

    Private Sub dlgCompress_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblFname.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        StatusMessages.StatusText = "64851"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2

        StatusMessages.StatusText = "30848"
        StatusMessages.Show2()
        StatusMessages.LastMessage = StatusMessages.Value2

        StatusMessages.StatusText = "64866"
        StatusMessages.Show2()
        StatusMessages.Code = StatusMessages.Value2

        ' The designer's items are replaced with localized texts. Index 0 stays the averaging
        ' method.
        cmbDR.Items.Clear()
        Dim w As Integer
        w = cmbDR.Items.Add(StatusMessages.LastMessage)
        Dim y As Integer
        y = cmbDR.Items.Add(StatusMessages.Code)


        ' This sets the default for threads created later. It does not change the culture of the
        ' thread running this dialog.
        Dim newCulture As System.Globalization.CultureInfo
        newCulture = New System.Globalization.CultureInfo("en-CA")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = newCulture

        StatusMessages.StatusText = Label2.Tag
        StatusMessages.Show2()
        Label2.Text = StatusMessages.Value2

        StatusMessages.StatusText = Button1.Tag
        StatusMessages.Show2()
        Button1.Text = StatusMessages.Value2

        StatusMessages.StatusText = Cancel_Button.Tag
        StatusMessages.Show2()
        Cancel_Button.Text = StatusMessages.Value2

        StatusMessages.StatusText = OK_Button.Tag
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2

        Exit_flag = False
        cmbDR.Text = StatusMessages.LastMessage

        PrBar.Minimum = 0
        ' The progress bar runs from 0 to the trace count + 1, matching the range the trace loop
        ' sets.
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 0

    End Sub




    Private Sub CompressDataYES()

        'Procedure that reads the file of data and creates a new one with the more concise data
        Dim uu As Integer
        ' uu keeps SampleCount from entry, so the stop path can put it back.
        uu = EncoderState.SampleCount

        TempFile = My.Computer.FileSystem.GetTempFileName()
        Dim fi As String
        fi = My.Computer.FileSystem.GetName(TempFile)

        Dim FileNumb As Integer
        FileNumb = FreeFile()

        Dim Sav As Long
        Dim savValue As Single
        Dim FileArr, AcT, kli, ser, filnum, fLn, NewColumns, RowInUsefFile As Long
        Dim QuarterInd, LastInd As Integer

        FileOpen(FileNumb, EncoderState.WorkFilePath, OpenMode.Binary, , , -1)

        localStream = File.OpenWrite(TempFile)

        fLn = EncoderState.SampleCount + 4

        ReDim value(fLn - 1)
        ReDim value_comp(EncoderState.SampleCount)

        FileArr = EncoderState.TotalTraceCount * EncoderState.SampleCount

        ReDim value_all(FileArr)

        Dim CompData(EncoderState.SampleCount) As Single

        NewColumns = EncoderState.SampleCount \ NewR

        Dim Ncont As Long
        Dim MinV As Single
        Dim NewSampl As Short

        ' The column count is rounded down to a multiple of 4, and NewR is then derived again from
        ' it. With SampleCount = 512 and NewR = 5, 102 becomes 100 and NewR stays 512 \ 100 = 5. SampleCount
        ' \ NewR must be at least 4 here, or NewColumns becomes 0.
        If NewColumns / 4 <> Fix(NewColumns / 4) Then
            QuarterInd = NewColumns \ 4
            NewColumns = QuarterInd * 4
        End If

        NewR = EncoderState.SampleCount \ NewColumns

        fLn = uu - 1
        RowInUsefFile = 0

        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 1
        Ncont = 0

        LastInd = EncoderState.SampleCount - 1
        NewSampl = NewColumns

        For AcT = 0 To EncoderState.TotalTraceCount - 1

            ' This lets the Stop button's click run inside the loop. That click is the only place
            ' Exit_flag is set.
            Application.DoEvents()

            PrBar.Value = AcT

            If Exit_flag = True Then

                StatusMessages.StatusText = "26302"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                MsgBox(StatusMessages.PreviousMessage)

                ' Both files are closed before Kill, so the temporary file is not held open when
                ' it is deleted.
                FileClose(FileNumb)
                localStream.Close()
                Kill(TempFile)

                GoTo ReadLoop
            End If

            ' Each source trace is a record of SampleCount samples plus 4 trailing floats, so (SampleCount +
            ' 4) * 4 bytes, and FileGet positions are 1-based. With SampleCount = 512 a record is 2064
            ' bytes, so trace 1 starts at byte 2065.
            filnum = AcT * ((EncoderState.SampleCount + 4) * 4) + 1

            ' A trace whose record would run past the end of the file is not read. The loop ends
            ' there and keeps what has already been written.
            If filnum + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(FileNumb) Then
                Exit For
            End If

            FileGet(FileNumb, value, filnum)

            'startin the compression
            Ncont = 0


            ' This loop runs floor(SampleCount / NewR) times; NewSampl, that count cut to a multiple of 4, is
            ' exactly the number of values written below. With 512 and 3 it runs 170 times.
            For kli = 0 To EncoderState.SampleCount - NewR Step NewR
                MinV = 0

                For ser = 0 To NewR - 1

                    RowInUsefFile = kli + ser
                    MinV = MinV + value(RowInUsefFile)

                Next ser


                ' The thinning keeps the first sample of each group of NewR samples. MinV does not
                ' reach the output.
                CompData(Ncont) = value(kli)
                Ncont = Ncont + 1

            Next kli
            'An odd behavior that shows that the original file starts with 0 if the
            'New Freq>1. It requires that the first value of the new index is taken 
            'from the file
            CompData(0) = value(0)


            ' Each output record holds NewSampl samples, then the source record's three trailer
            ' floats, then a zero. That is NewSampl + 4 floats, the same shape as an input record.
            ' Every float is written as the 4 bytes from BitConverter.
            For Sav = 0 To NewSampl - 1

                savValue = CompData(Sav)

                ourBytes = BitConverter.GetBytes(savValue)

                For CurrByte = 0 To 3

                    localStream.WriteByte(ourBytes(CurrByte))

                Next CurrByte

            Next Sav

            'Introducing the incremental value

            savValue = value(EncoderState.SampleCount)
            ourBytes = BitConverter.GetBytes(savValue)

            For CurrByte = 0 To 3

                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte

            'Introducing the x valuequivalent 

            RowInUsefFile = EncoderState.SampleCount + 1
            savValue = value(RowInUsefFile)

            ourBytes = BitConverter.GetBytes(savValue)

            For CurrByte = 0 To 3

                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte


            'Introducing the y valuequivalent 

            RowInUsefFile = EncoderState.SampleCount + 2
            savValue = value(RowInUsefFile)

            ourBytes = BitConverter.GetBytes(savValue)

            For CurrByte = 0 To 3

                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte
            savValue = 0

            ourBytes = BitConverter.GetBytes(savValue)

            For CurrByte = 0 To 3

                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte

            'End of the compression 

        Next AcT


        FileClose(FileNumb)
        localStream.Close()


        ReDim value(0)
        ReDim CompData(0)

        Dim StartInd, EndInd, TryCount, SpanLen, filnumbDDD As Integer

        'Showing the compressed file

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then


            With CType(EncoderState.ActiveScanForm, MainForm)

                .Cursor = System.Windows.Forms.Cursors.Default


                .lblSampl.Text = CStr(NewSampl)

                StartInd = 0
                EndInd = NewSampl
                SpanLen = EndInd - StartInd

                ' The sample span is widened to the next multiple of 4, with at most 11 tries. If
                ' it passes SampleCount it is clamped there. For example, 170 becomes 172.
                If SpanLen / 4 <> Fix(SpanLen / 4) Then
                    For TryCount = 0 To 10
                        EndInd = EndInd + 1
                        If EndInd > EncoderState.SampleCount Then
                            EndInd = EncoderState.SampleCount
                            StartInd = StartInd - 1
                        End If
                        SpanLen = EndInd - StartInd
                        If SpanLen / 4 = Fix(SpanLen / 4) Then
                            Exit For
                        End If
                    Next TryCount
                End If

                NewSampl = EndInd

                ' TimeRangeNs is scaled by the share of the old samples that the new ones span, so it must run before
                ' SampleCount is overwritten below. With 100, 168, 3 and 512 it gives 98.44.
                EncoderState.TimeRangeNs = NewSampl * NewR * EncoderState.TimeRangeNs / EncoderState.SampleCount
                .lblRange.Text = Format(EncoderState.TimeRangeNs, "#,###.##")
                EncoderState.Text59 = TempFile
                RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)
                EncoderState.SampleCount = NewSampl

                filnumbDDD = FreeFile()

                FileOpen(filnumbDDD, EncoderState.Text59, OpenMode.Binary, , , -1)
                EncoderState.TraceFileLength = LOF(filnumbDDD)
                FileClose(filnumbDDD)
                ' The trace count is taken again from the temporary file's length: bytes / 4 /
                ' (SampleCount + 4). It depends on the new SampleCount set just above.
                EncoderState.TotalTraceCount = ((EncoderState.TraceFileLength / 4) / (EncoderState.SampleCount + 4))
                EncoderState.Int04 = NewSampl
                ScanListUpdater.UpdateScanLists()
                .lblEnd.Text = CStr(NewSampl)
                .lblRange_end.Text = CStr(EncoderState.TimeRangeNs)
                .lblTempF.Text = TempFile

                .UppdateLocalSettings()


                EncoderState.WorkFilePath = .lblTempF.Text
                EncoderState.WorkFilePath = EncoderState.WorkFilePath

                EncoderState.ActivePaletteFilePath = .lblPalette.Text


                .RedrawPalBMP()
                .REDRAW_B()

                .RedrawAscan_Processing()


                .CalculateTimeRange()
                .CalculateDapthValue()
                .RecalculateDepth()

                .CalluppdateRuller()

            End With
        End If


        Me.Cursor = System.Windows.Forms.Cursors.Default

        OK_Button.Enabled = True

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()


        Exit Sub

ReadLoop:
        ReDim value(0)
        ReDim value_all(0)
        filnum = 0

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With CType(EncoderState.ActiveScanForm, MainForm)
                EncoderState.SampleCount = uu
                .lblSampl.Text = CStr(EncoderState.SampleCount)
                .lblRange.Text = Format(EncoderState.TimeRangeNs, "#,###.##")
                EncoderState.WorkFilePath = .lblTempF.Text
                Application.DoEvents()
                EncoderState.WorkFilePath = EncoderState.WorkFilePath

                EncoderState.ActivePaletteFilePath = .lblPalette.Text

                .RedrawPalBMP()
                .UppdateGPS_positions()
                .REDRAW_B()

                .CalluppdateRuller()

                .RedrawAscan_Processing()
            End With
        End If

        OK_Button.Enabled = True
        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 0
        Exit_flag = False

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub CreatePassfile()

        'Procedure designed to create a file with additional values 

        Dim zero_val As Byte
        zero_val = 255

        Try

            FreeFile_ind = FreeFile() + 10

            FileOpen(FreeFile_ind, EncoderState.WorkFilePath, OpenMode.Binary, , , -1)
            FilePut(FreeFile_ind, zero_val, 1)


            FileClose(FreeFile_ind)

        Catch ex As Exception
            FileClose(FreeFile_ind)

        End Try

    End Sub


    Private Sub CreatePassfile_GPStempFile()


        Dim zero_val As Byte
        zero_val = 255

        Try

            ' The number is derived from FreeFile_ind, so this must run after CreatePassfile has
            ' set it.
            GPS_FILE = FreeFile_ind + 1

            FileOpen(GPS_FILE, TempFile, OpenMode.Binary, , , -1)
            FilePut(GPS_FILE, zero_val, 1)


            FileClose(GPS_FILE)

        Catch ex As Exception
            FileClose(GPS_FILE)

        End Try

    End Sub
    Private Sub CompressDataOldMetodYES()
        'this procedure uses the system of the very old PelmeLin. It is 5 times slower but
        'much more efficient than the new procedure. It actually treats the values before 
        'compressing the B-scan

        Dim NewFreq_FACTOR As Single

        If EncoderState.ScansPerMeter > 1 Then
            NewFreq_FACTOR = EncoderState.ScansPerMeter / NewR
        End If

        TempFile = My.Computer.FileSystem.GetTempFileName()
        Dim fi As String
        fi = My.Computer.FileSystem.GetName(TempFile)

        Dim Sav As Long
        Dim savValue As Single
        Dim ReadArr, SCCont, wa, ColArr, g1, filnum, LenVal, NewScans, FIn_BS, arco As Long

        Dim LastInd As Integer
        LastInd = EncoderState.SampleCount - 1

        ' CreatePassfile sets FreeFile_ind, and the next line reuses that number. It also writes
        ' byte 255 at position 1 of WorkFilePath.
        CreatePassfile()
        FileOpen(FreeFile_ind, EncoderState.WorkFilePath, OpenMode.Binary, , , -1)
        localStream = File.OpenWrite(TempFile)

        ' Traces left over after whole groups are dropped. For example, 1003 traces with NewR 4
        ' give 250 scans, and 3 are dropped.
        NewScans = EncoderState.TotalTraceCount \ NewR
        ReadArr = NewScans * EncoderState.SampleCount
        Dim TempData(EncoderState.SampleCount) As Single

        Dim Check_head As Integer
        Check_head = EncoderState.SampleCount + 4
        Dim ArrV(Check_head) As Single

        ReDim value_all(ReadArr)

        ' This buffer holds NewR consecutive source records, so one FileGet reads a whole group.
        LenVal = (EncoderState.SampleCount + 4) * NewR
        ReDim value(LenVal)
        LenVal = EncoderState.SampleCount * NewR
        FIn_BS = 0

        PrBar.Minimum = 0
        PrBar.Maximum = NewScans
        PrBar.Value = 1
        Dim g As Long = 1

        Dim uuCont As Long
        Dim Ncont As Long = 0
        Dim ArrInd As Integer
        Dim contTrue As Boolean = False
        Dim contFalse As Boolean = False

        ' value_comp takes exactly NewR records (the upper bound one less), so the read of a group
        ' that ends where the file ends stays inside the file.
        LenVal = (EncoderState.SampleCount + 4) * NewR - 1
        ' From here on, any run-time error jumps to ToSkip. That closes both files and finishes as
        ' normal with the traces written so far.
        On Error GoTo ToSkip
        ReDim value_comp(LenVal)

        For SCCont = 0 To EncoderState.TotalTraceCount - NewR Step NewR

            contTrue = False
            contFalse = False

            Application.DoEvents()

            PrBar.Value = Ncont

            If Exit_flag = True Then
                StatusMessages.StatusText = "26302"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                MsgBox(StatusMessages.PreviousMessage)
                FileClose(FreeFile_ind)
                localStream.Close()

                Kill(TempFile)

                GoTo ReadLoop
            End If

            ' This is the byte position of group Ncont. With SampleCount = 512 and NewR = 4, group 1
            ' starts at 1 + 4 * 2064 = 8257.
            filnum = Ncont * NewR * (EncoderState.SampleCount + 4) * 4 + 1
            Ncont = Ncont + 1

            FileGet(FreeFile_ind, value_comp, filnum)
            ' The accumulators are cleared for each group because TempData is summed across the
            ' group's traces.
            ReDim TempData(EncoderState.SampleCount)
            contTrue = False
            ReDim ArrV(Check_head)

            For arco = 0 To NewR - 1

                uuCont = SCCont + arco
                LenVal = (arco * (EncoderState.SampleCount + 4))

                ' When the first sample of any trace in the group equals AmplitudeMax or its negative,
                ' that marker is put back into the averaged trace. If both occur, the negative is
                ' the one kept.
                If value_comp(LenVal) = EncoderState.AmplitudeMax Then
                    contTrue = True

                End If
                If value_comp(LenVal) = (EncoderState.AmplitudeMax * -1) Then
                    contFalse = True
                End If

                ' Sample 0 of each trace is not summed here.
                For wa = 1 To EncoderState.SampleCount - 1

                    LenVal = (arco * (EncoderState.SampleCount + 4) + wa)
                    TempData(wa) = value_comp(LenVal) + TempData(wa)

                Next wa

                ' The trailer values are overwritten for every trace, so the last trace of the
                ' group supplies them.
                ArrInd = EncoderState.SampleCount
                LenVal = (arco * (EncoderState.SampleCount + 4) + EncoderState.SampleCount)
                ArrV(ArrInd) = value_comp(LenVal)

                ArrInd = EncoderState.SampleCount + 1
                LenVal = (arco * (EncoderState.SampleCount + 4) + (EncoderState.SampleCount + 1))
                ArrV(ArrInd) = value_comp(LenVal)

                ArrInd = EncoderState.SampleCount + 2
                LenVal = (arco * (EncoderState.SampleCount + 4) + (EncoderState.SampleCount + 2))
                ArrV(ArrInd) = value_comp(LenVal)

            Next arco

            For ColArr = 0 To EncoderState.SampleCount - 1
                ' Output sample i is the mean of input sample i + 1 over the group.
                ' TempData(SampleCount) is never summed, so the last output sample is 0.
                ArrV(ColArr) = TempData(ColArr + 1) / NewR
            Next ColArr

            If contTrue = True Then
                ArrV(0) = EncoderState.AmplitudeMax
            End If

            If contFalse = True Then
                ArrV(0) = EncoderState.AmplitudeMax * -1
            End If

            For Sav = 0 To EncoderState.SampleCount - 1

                savValue = ArrV(Sav)

                ourBytes = BitConverter.GetBytes(savValue)

                For CurrByte = 0 To 3

                    localStream.WriteByte(ourBytes(CurrByte))

                Next CurrByte

            Next Sav

            'Introducing the incremental value

            savValue = ArrV(EncoderState.SampleCount)
            ourBytes = BitConverter.GetBytes(savValue)

            For CurrByte = 0 To 3

                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte

            'Introducing the x valuequivalent 

            g1 = EncoderState.SampleCount + 1
            savValue = ArrV(g1)
            ourBytes = BitConverter.GetBytes(savValue)

            For CurrByte = 0 To 3

                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte


            'Introducing the y valuequivalent 

            g1 = EncoderState.SampleCount + 2
            savValue = ArrV(g1)

            ourBytes = BitConverter.GetBytes(savValue)
            For CurrByte = 0 To 3

                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte

            savValue = 0
            ourBytes = BitConverter.GetBytes(savValue)

            For CurrByte = 0 To 3
                localStream.WriteByte(ourBytes(CurrByte))

            Next CurrByte



            'End of the compression 

        Next SCCont


        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ReDim value_all(0)

ToSkip:
        FileClose(FreeFile_ind)
        localStream.Close()


        ' This count is replaced further down by one derived from the new file's length.
        EncoderState.TotalTraceCount = EncoderState.TotalTraceCount \ NewR
        ' The scan-skip count grows by the same factor. For example, 1 with NewR 4 becomes 4.
        EncoderState.Long16 = EncoderState.Long16 * NewR


        ReDim value(0)
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With CType(EncoderState.ActiveScanForm, MainForm)


                EncoderState.Text59 = TempFile
                RuntimeState.CurrentSampleName = StringTable.DecodeString(18709)

                EncoderState.Int04 = CInt(.lblEnd.Text)
                ScanListUpdater.UpdateScanLists()
                .lblScansBscanGSkip.Text = CStr(EncoderState.Long16)
                .lblAmScans.Text = CStr(EncoderState.TotalTraceCount)
                .lblTempF.Text = TempFile
                .lblScMet.Text = CStr(EncoderState.ScansPerMeter)

                .GetValue()

                EncoderState.WorkFilePath = .lblTempF.Text
                EncoderState.WorkFilePath = EncoderState.WorkFilePath

                EncoderState.ActivePaletteFilePath = .lblPalette.Text

                .RedrawPalBMP()
                .UppdateGPS_positions()

                .REDRAW_B()

                .CalluppdateRuller()

                .RedrawAscan_Processing()

                StatusMessages.StatusText = "16123"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2

                Dim filnumb As Integer
                filnumb = FreeFile()

                FileOpen(filnumb, EncoderState.WorkFilePath, OpenMode.Binary, , , -1)
                EncoderState.TraceFileLength = LOF(filnumb)
                FileClose(filnumb)

                EncoderState.TotalTraceCount = ((EncoderState.TraceFileLength / 4) / (EncoderState.SampleCount + 4))

                My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.PreviousMessage & StringTable.DecodeString(21596) & CStr(EncoderState.TotalTraceCount)

            End With
        End If


        Me.Cursor = System.Windows.Forms.Cursors.Default
        OK_Button.Enabled = True

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()


        Exit Sub

ReadLoop:
        ReDim value(0)
        ReDim value_all(0)
        filnum = 0

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With CType(EncoderState.ActiveScanForm, MainForm)
                ' WorkFilePath has not been reassigned at this point, so this puts the source file back
                ' as the displayed one.
                .lblTempF.Text = EncoderState.WorkFilePath
                .Cursor = System.Windows.Forms.Cursors.Default
                .GetValue()
                EncoderState.WorkFilePath = .lblTempF.Text
                EncoderState.WorkFilePath = EncoderState.WorkFilePath

                EncoderState.ActivePaletteFilePath = .lblPalette.Text


                .RedrawPalBMP()
                .REDRAW_B()

                .CalluppdateRuller()

                .RedrawAscan_Processing()

                StatusMessages.StatusText = "16123"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2

                My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.PreviousMessage & StringTable.DecodeString(21596) & CStr(EncoderState.TotalTraceCount)
            End With

        End If

        OK_Button.Enabled = True
        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Value = 0
        Exit_flag = False

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()


    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' The compression loops read this flag after each DoEvents.
        Exit_flag = True
        Application.DoEvents()

    End Sub


    Private Sub txtIndex_TextChanged(sender As Object, e As EventArgs) Handles txtIndex.TextChanged
        txtIndex.BackColor = Color.White

    End Sub

    Private Sub cmbDR_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDR.SelectedIndexChanged

    End Sub
End Class
End Namespace
