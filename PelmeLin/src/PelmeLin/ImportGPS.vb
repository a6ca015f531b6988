' Imports GPS fixes from an NMEA text file and writes them into the trailing values of each trace
' row of the binary work file. On load, a one-shot timer scans the work file for marker rows.
' Button1 then parses the file's $GPGGA sentences into parallel latitude, longitude, altitude and
' satellite arrays and estimates the fix interval. OK maps the fixes onto traces in AppSettings3's
' three arrays, writes them into the work file in place, and then copies the file to a new
' temporary file that becomes the work file.
Imports App

Namespace PelmeLin
Public Class ImportGPS
    ''' <summary>
    ''' Holds the text of the line being parsed; Button1_Click sets it before each call to
    ''' read_GPS_file_line.
    ''' </summary>
    Dim GPS_line_count As String
    Dim j As Integer
    ''' <summary>
    ''' Set True when the loaded GPS file has too few sentences; while True, OK closes the form
    ''' without touching the arrays or the work file.
    ''' </summary>
    Dim start_point_and_D_matr As Boolean
    Dim tempGPSPos_Laenge() As Double
    Dim tempGPSPos_Breite() As Double
    Dim tempGPSPos_meter() As Double
    ''' <summary>
    ''' Trace indices of the anchor traces that received a fix directly, indexed by fix number;
    ''' UpdateGPS_line interpolates between consecutive entries.
    ''' </summary>
    Dim temp_l_m As Long()
    ''' <summary>
    ''' Index of the last accepted sentence in the tempGPSPos arrays and tempSat, so -1 means none
    ''' and the count is templ_gps + 1.
    ''' </summary>
    Dim templ_gps As Long
    Public UtsiCreted As String
    Dim MapPosCount As Long
    Dim LastMapPos As Long
    Dim MapPosMax As Long
    Dim file_number() As Single
    Dim tmp_buffer() As Single
    Dim ImportGPSfs As System.IO.FileStream
    Dim File_Position As Long
    Dim Scr_byte() As Byte
    Dim File_GPS As String
    Dim File_Int As String
    Dim File_Int_tmp As String
    Dim File_D_out As String
    Dim File_D_out_tmp As String
    Dim File_D_bin_out As String
    Dim IntFile_hdr As Boolean = True
    Dim GPSFile_hdr As String = Nothing
    Dim newMapPosCOunt As Long = -1
    Dim minMapPosCount As Long = -1
    Dim maxMapPosCount As Long = -1
    Dim tempMapPos As Long()
    Dim Sat_diff_Min As Single
    ''' <summary>
    ''' Absolute time differences between consecutive sentences, with d_m_c_s as their count; their
    ''' median becomes txtGPSUp.
    ''' </summary>
    Dim tempd_m() As Single
    Dim d_m_c_s As Long
    Dim tmp_s As Single
    ''' <summary>
    ''' Time field of the previous sentence; -100 marks that no sentence has been read yet.
    ''' </summary>
    Dim MinAlt As Single
    Dim tempSat() As Int16


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Button1.Enabled = False
        OK_Button.Enabled = False
        ' The work runs only if the GPS file was not rejected as too short and, when optTrac is
        ' checked, only if a fix interval is present and a file was parsed. Otherwise the form
        ' still closes with OK.
        If Not start_point_and_D_matr And Not (optTrac.Checked And (txtGPSUp.Text = "" Or tempGPSPos_Laenge Is Nothing)) Then
            ' Each array gets TotalTraceCount + 1 elements, one per trace plus a spare last index
            ' that UpdateGPS_line fills.
            ReDim AppSettings3.PowerValues(EncoderState.TotalTraceCount)
            ReDim AppSettings3.PowerSamples(EncoderState.TotalTraceCount)
            ReDim AppSettings3.ScratchValues(EncoderState.TotalTraceCount)
            If optTrac.Checked Then

                LastMapPos = 0
                MapPosMax = EncoderState.TotalTraceCount
                MapPosCount = EncoderState.TotalTraceCount
                fill_con_mapDist()

            End If
            ' Runs even when optTrac is unchecked; the freshly cleared arrays then put zeros into
            ' every row's trailing values.
            calculate_dMatr()
        End If
        My.Forms.GPSPos.lblMinV.Text = AppSettings3.Threshold
        Me.DialogResult = DialogResult.OK
        Me.Close()


    End Sub

    ''' <summary>
    ''' Rebuilds the list of marker rows from the work file; Timer1_Tick calls it once after the
    ''' form loads.
    ''' </summary>
    Private Sub find_con_points()
        minMapPosCount = -1

        Dim File_Integor, delt_D_int_pos As Long
        Dim tmp_f As Single

        Dim F_Int As Integer = FreeFile()

        FileOpen(F_Int, EncoderState.WorkFilePath, OpenMode.Binary)

        For File_Integor = 0 To EncoderState.TotalTraceCount - 1

            ' Each trace row is SampleCount + 4 singles of 4 bytes, and FileGet positions start at 1.
            ' For example, with SampleCount = 512 a row is 2064 bytes and row 2 starts at byte 4129.
            delt_D_int_pos = (File_Integor * (EncoderState.SampleCount + 4) * 4) + 1

            ' Reads the row's first value only when the file extends past it.
            If delt_D_int_pos + 4 < LOF(F_Int) Then
                FileGet(F_Int, tmp_f, delt_D_int_pos)

                ' Any row whose first sample equals the negated AmplitudeMax has its row index
                ' recorded in tempMapPos.
                If tmp_f = EncoderState.AmplitudeMax * -1 Then
                    minMapPosCount += 1

                    ReDim Preserve tempMapPos(minMapPosCount)

                    tempMapPos(minMapPosCount) = File_Integor
                End If

            End If

        Next

        FileClose(F_Int)
    End Sub

    ''' <summary>
    ''' Copies the rows to a new temporary file. Each row's SampleCount samples are written unchanged,
    ''' and its four trailing values are replaced by the three position arrays and a zero. That file
    ''' then becomes EncoderState.WorkFilePath.
    ''' </summary>
    Private Sub calculate_dMatr()
        ' file_number holds one full row, SampleCount + 4 singles, so FileGet reads a whole row
        ' per call.
        Dim lastIdx As Long = EncoderState.SampleCount + 4 - 1
        ReDim file_number(lastIdx)
        ' From here on, a failing statement is skipped and execution continues with the next one,
        ' so a failed read or write does not stop the copy.
        On Error Resume Next
        ' GetTempFileName creates an empty temporary file, and OpenWrite then writes into it from
        ' its start.
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()
        Dim outPos, rowIdx, readPos, colIdx As Long
        Dim sVal As Single
        Dim tmpName As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)
        Dim F_Int As Integer = FreeFile()
        FileOpen(F_Int, EncoderState.WorkFilePath, OpenMode.Binary)
        ImportGPSfs = System.IO.File.OpenWrite(SignalBuffers.FileTitle)
        Dim LOF_0 As Long = LOF(F_Int)
        outPos = 0
        pb.Minimum = 0
        ' The maximum is one above TotalTraceCount so that pb.Value = rowIdx stays in range for
        ' the last row.
        pb.Maximum = EncoderState.TotalTraceCount + 1
        pb.Value = 1
        pb.Visible = True
        Dim lastCol16 As Short = EncoderState.SampleCount - 1
        outPos = 0
        Dim lastCol As Integer = EncoderState.SampleCount - 1
        Dim restCount As Long
        Dim Mess_fFrm As MainForm
        For rowIdx = 1 To EncoderState.TotalTraceCount
            System.Windows.Forms.Application.DoEvents()
            pb.Value = rowIdx
            ' rowIdx is 1-based here, while the AppSettings3 arrays are read at rowIdx - 1.
            readPos = (rowIdx - 1) * (EncoderState.SampleCount + 4) * 4 + 1
            ' Stops at the first row that would not fit entirely within the source file.
            If readPos + (EncoderState.SampleCount + 4) * 4 - 1 > LOF_0 Then
                restCount = (LOF_0 - readPos) / 4 - 1
                ReDim file_number(restCount)
                Exit For
            End If
            FileGet(F_Int, file_number, readPos)
            For colIdx = 0 To EncoderState.SampleCount - 1
                sVal = file_number(colIdx)
                ' Each value is written as its four BitConverter bytes, one WriteByte call per
                ' byte.
                Scr_byte = BitConverter.GetBytes(sVal)
                For File_Position = 0 To 3
                    ImportGPSfs.WriteByte(Scr_byte(File_Position))
                Next
            Next
            sVal = AppSettings3.PowerValues(rowIdx - 1)
            Scr_byte = BitConverter.GetBytes(sVal)
            For File_Position = 0 To 3
                ImportGPSfs.WriteByte(Scr_byte(File_Position))
            Next
            sVal = AppSettings3.PowerSamples(rowIdx - 1)
            Scr_byte = BitConverter.GetBytes(sVal)
            For File_Position = 0 To 3
                ImportGPSfs.WriteByte(Scr_byte(File_Position))
            Next
            sVal = AppSettings3.ScratchValues(rowIdx - 1)
            Scr_byte = BitConverter.GetBytes(sVal)
            For File_Position = 0 To 3
                ImportGPSfs.WriteByte(Scr_byte(File_Position))
            Next
            ' The fourth trailing slot is always written as zero, whatever the source row held
            ' there.
            sVal = 0
            Scr_byte = BitConverter.GetBytes(sVal)
            For File_Position = 0 To 3
                ImportGPSfs.WriteByte(Scr_byte(File_Position))
            Next
        Next
        ReDim tmp_buffer(0)
        ImportGPSfs.Close()
        FileClose(F_Int)
        ' The new file replaces the work file only when Form02 is a MainForm; otherwise the
        ' temporary file is written but EncoderState.WorkFilePath stays unchanged.
        If TypeOf EncoderState.Form02 Is MainForm Then
            Mess_fFrm = EncoderState.Form02
            RuntimeState.CurrentSampleName = "inFiles"
            EncoderState.WorkFilePath = SignalBuffers.FileTitle
            Mess_fFrm.lblTempF.Text = SignalBuffers.FileTitle
            Mess_fFrm.UppdateGPS_positions()
            Mess_fFrm.GetValue()
            Mess_fFrm.lblScanSec.Text = txtScSek.Text
            Mess_fFrm.lblScMet.Text = CStr(0)
            Mess_fFrm.lblTempF.Text = SignalBuffers.FileTitle
            Mess_fFrm.FindMin_stepDist()
        End If
        pb.Value = 0
    End Sub

    ''' <summary>
    ''' Assigns GPS fixes to traces LastMapPos to MapPosCount - 1 in AppSettings3's arrays, then
    ''' writes them into the work file.
    ''' </summary>
    Private Sub fill_con_mapDist()
        Dim stepGPS As Integer
        Dim GPSUpDate As Short = txtGPSUp.Text
        Dim ScanSec As Short = txtScSek.Text
        Dim k As Long
        Dim gps_pos_count As Long = 0
        pb.Maximum = MapPosCount - LastMapPos
        pb.Minimum = 0
        pb.Value = 0
        ' Chooses the mode by comparing the fix interval with txtScSek. Example: GPSUpDate = 100
        ' and ScanSec = 20 give stepGPS = 5, so consecutive traces take fixes 0, 5, 10 and so on;
        ' GPSUpDate = 10 and ScanSec = 20 give stepGPS = 0 and the anchor mode below.
        If GPSUpDate < ScanSec Then
            stepGPS = 0
        Else
            stepGPS = CInt(Fix(GPSUpDate / ScanSec))
        End If
        Dim stepMap As Integer
        If stepGPS > 0 Then
            For k = LastMapPos To MapPosCount - 1
                ' Past the last fix the index is reset to templ_gps - 1. With stepGPS of 2 or
                ' more, adding the step pushes it past again, so every later trace takes that same
                ' fix.
                If gps_pos_count > templ_gps Then
                    gps_pos_count = templ_gps - 1
                End If
                AppSettings3.PowerValues(k) = tempGPSPos_Laenge(gps_pos_count)
                AppSettings3.PowerSamples(k) = tempGPSPos_Breite(gps_pos_count)
                AppSettings3.ScratchValues(k) = tempGPSPos_meter(gps_pos_count)
                pb.Value = k
                gps_pos_count += stepGPS
            Next
        End If
        If stepGPS = 0 Then
            ' CInt rounds half to even, so ScanSec = 25 and GPSUpDate = 10 give stepMap = 2. Every
            ' second trace then becomes an anchor holding the next fix, and its trace index goes
            ' into temp_l_m.
            stepMap = CInt(ScanSec / GPSUpDate)
            For k = LastMapPos To MapPosCount - 1 Step stepMap
                pb.Value = k
                If gps_pos_count > templ_gps Then
                    gps_pos_count = templ_gps - 1
                End If
                System.Windows.Forms.Application.DoEvents()
                AppSettings3.PowerValues(k) = tempGPSPos_Laenge(gps_pos_count)
                AppSettings3.PowerSamples(k) = tempGPSPos_Breite(gps_pos_count)
                AppSettings3.ScratchValues(k) = tempGPSPos_meter(gps_pos_count)

                ReDim Preserve temp_l_m(gps_pos_count)
                temp_l_m(gps_pos_count) = k
                gps_pos_count += 1
            Next
            ' Fills the traces between anchors by interpolation.
            UpdateGPS_line()
        End If
        pb.Value = 0
        ' Writes the filled arrays into the work file before OK_Button_Click calls
        ' calculate_dMatr.
        UpdateGPS_DataFile()
    End Sub

    ''' <summary>
    ''' Spreads the fixes evenly over traces LastMapPos to MapPosCount and records the anchors in
    ''' temp_l_m. It gives traces before LastMapPos the first fix, fills traces after MapPosMax from
    ''' the fix arrays, then interpolates with UpdateGPS_line. Nothing happens unless MapPosCount
    ''' exceeds templ_gps.
    ''' </summary>
    Private Sub UpdateGPS_line1()
        Dim i, i_p1, i_p As Long

        If MapPosCount > templ_gps Then
            Dim tmpStep As Long
            ' Example: MapPosCount = 1000 and templ_gps = 99 give a step of CInt(10.1) = 10.
            Dim iL1 As Integer = CInt(MapPosCount / templ_gps)
            If iL1 = 0 Then
                iL1 = 1
            End If

            i = 0
            pb.Maximum = MapPosCount - LastMapPos
            pb.Minimum = 0
            pb.Value = 0
            System.Windows.Forms.Application.DoEvents()
            For i_p1 = LastMapPos To MapPosCount Step iL1
                pb.Value = i
                System.Windows.Forms.Application.DoEvents()
                ' Both bounds are tested with <, so the last element of either array is neither
                ' written nor read here.
                If i_p1 < UBound(AppSettings3.PowerValues, 1) And i < UBound(tempGPSPos_Laenge, 1) Then

                    AppSettings3.PowerValues(i_p1) = tempGPSPos_Laenge(i)
                    AppSettings3.PowerSamples(i_p1) = tempGPSPos_Breite(i)
                    AppSettings3.ScratchValues(i_p1) = tempGPSPos_meter(i)

                    ReDim Preserve temp_l_m(i)
                    temp_l_m(i) = i_p1
                    i_p = i_p1
                End If
                i = i + 1
            Next

            pb.Maximum = LastMapPos
            pb.Minimum = 0
            pb.Value = 0

            If LastMapPos <> 0 Then
                For i_p1 = 0 To LastMapPos - 1
                    pb.Value = i_p1
                    System.Windows.Forms.Application.DoEvents()
                    AppSettings3.PowerValues(i_p1) = tempGPSPos_Laenge(0)
                    AppSettings3.PowerSamples(i_p1) = tempGPSPos_Breite(0)
                    AppSettings3.ScratchValues(i_p1) = tempGPSPos_meter(0)
                Next
            End If

            If MapPosMax < EncoderState.TotalTraceCount - 1 Then
                For i = MapPosMax + 1 To EncoderState.TotalTraceCount - 1
                    AppSettings3.PowerValues(i) = tempGPSPos_Laenge(i_p)
                    AppSettings3.PowerSamples(i) = tempGPSPos_Breite(i_p)
                    AppSettings3.ScratchValues(i) = tempGPSPos_meter(i_p)
                Next
            End If

            pb.Maximum = EncoderState.TotalTraceCount - MapPosMax
            pb.Minimum = 0
            pb.Value = 0

            tmpStep = 0
            UpdateGPS_line()
        End If

    End Sub

    ''' <summary>
    ''' Linearly interpolates the three arrays between each pair of consecutive anchors in temp_l_m.
    ''' Example: anchors 10 and 14 holding 1.0 and 2.0 give dis = 4 and a step of 0.25, so traces 10
    ''' to 13 get 1.0, 1.25, 1.5 and 1.75, and trace 14 keeps 2.0 as the start of the next segment.
    ''' </summary>
    Private Sub UpdateGPS_line()
        Dim i, i_p1, i_p As Long
        Dim delt_x, delt_y, delt_d, dis As Double
        Dim i_pv2 As Integer
        Dim i_pv As Integer

        For i = 0 To UBound(temp_l_m, 1) - 1

            i_p1 = temp_l_m(i)
            i_p = temp_l_m(i + 1)


            ' A segment is filled only when its end anchor has a nonzero first or second value
            ' and its start anchor has both values nonzero. Otherwise its traces keep their
            ' previous values.
            If (AppSettings3.PowerValues(i_p) <> 0 Or AppSettings3.PowerSamples(i_p) <> 0) Then

                If (AppSettings3.PowerValues(i_p1) <> 0 And AppSettings3.PowerSamples(i_p1) <> 0) Then

                    ' The delta names do not follow the arrays: delt_d belongs to PowerValues,
                    ' delt_x to PowerSamples and delt_y to ScratchValues.
                    delt_d = AppSettings3.PowerValues(i_p) - AppSettings3.PowerValues(i_p1)
                    delt_x = AppSettings3.PowerSamples(i_p) - AppSettings3.PowerSamples(i_p1)
                    delt_y = AppSettings3.ScratchValues(i_p) - AppSettings3.ScratchValues(i_p1)

                    dis = i_p - i_p1
                    ' A segment whose anchors are equal or descending is skipped.
                    If dis > 0 Then
                        delt_d = delt_d / dis
                        delt_x = delt_x / dis
                        delt_y = delt_y / dis
                        For i_pv = 0 To dis - 1

                            i_pv2 = i_p1 + i_pv
                            AppSettings3.PowerValues(i_pv2) = (delt_d * i_pv) + AppSettings3.PowerValues(i_p1)
                            AppSettings3.PowerSamples(i_pv2) = (delt_x * i_pv) + AppSettings3.PowerSamples(i_p1)
                            AppSettings3.ScratchValues(i_pv2) = (delt_y * i_pv) + AppSettings3.ScratchValues(i_p1)

                        Next
                    End If

                End If


            End If

        Next

        ' Traces after the last filled segment's end anchor (the trace after the last interpolated
        ' one) copy its fix up to index TotalTraceCount. That index exists because the arrays were sized
        ' with ReDim (TotalTraceCount).
        i_pv2 = i_pv2 + 1
        ' If no segment was filled, i_pv2 is still 0 before the increment, so traces 1 to
        ' TotalTraceCount copy trace 1.
        If i_pv2 < EncoderState.TotalTraceCount Then
            For i = i_pv2 To EncoderState.TotalTraceCount

                AppSettings3.PowerValues(i) = AppSettings3.PowerValues(i_pv2)
                AppSettings3.PowerSamples(i) = AppSettings3.PowerSamples(i_pv2)
                AppSettings3.ScratchValues(i) = AppSettings3.ScratchValues(i_pv2)

            Next

        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub transformGPS()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Val reads only a leading number, so text that does not start with a positive number
        ' counts as zero and blocks the import.
        If Val(txtScSek.Text) <= 0 Then
            Dim ptu As MsgBoxResult = MsgBox("Please choose first the ""Scan Sekundes"" !", MsgBoxStyle.ApplicationModal)
            Exit Sub

        End If
        Sat_diff_Min = 0
        tmp_s = 0

        ' read_GPS_file_line replaces this marker with the first sentence's time.
        MinAlt = -100
        d_m_c_s = 0

        OpF.FileName = ""
        start_point_and_D_matr = False

        Button1.Enabled = False
        Dim d_m_idx As Long
        If OpF.ShowDialog() = DialogResult.OK Then
            Dim File1 As String = OpF.FileName
            Me.Text = "Import GPS:" & "  " & My.Computer.FileSystem.GetName(File1)
            Dim file As System.IO.StreamReader
            file = New System.IO.StreamReader(File1)

            ReDim tempGPSPos_Laenge(0)
            ReDim tempGPSPos_Breite(0)
            ReDim tempGPSPos_meter(0)

            templ_gps = -1
            GPS_line_count = ""

            Try
                ' Each line goes into GPS_line_count, which read_GPS_file_line reads; lines that
                ' are not usable sentences leave the arrays untouched.
                Do While file.Peek <> -1

                    GPS_line_count = file.ReadLine
                    read_GPS_file_line()
                    j += 1

                Loop
            Finally
                file.Dispose()
            End Try


            ' templ_gps below 2 means fewer than three sentences were accepted; the flag then
            ' makes OK skip the work.
            If templ_gps < 2 Then
                Dim ptu As MsgBoxResult = MsgBox("To short GPS-file" & vbNewLine & "Minimum >3 GPS positions", MsgBoxStyle.ApplicationModal)
                start_point_and_D_matr = True
                Button1.Enabled = True
            End If

        End If

        ' The statistics need at least four accepted sentences.
        If templ_gps > 2 Then

            If d_m_c_s > 0 Then
                System.Array.Sort(tempd_m)
                ' Takes the median of the sorted differences. Assigning d_m_c_s / 2 to a Long
                ' rounds half to even, so 5 differences give index 2 and 3 differences also give
                ' index 2.
                d_m_idx = d_m_c_s / 2
                ' Consecutive times 123518.00 and 123519.00 differ by 1, which is shown as 100.
                txtGPSUp.Text = tempd_m(d_m_idx) * 100
            End If
            System.Array.Sort(tempSat)
            ' After the ascending sort, this compares the smallest count with the second-largest.
            d_m_idx = UBound(tempSat) - 1

            If tempSat(0) = tempSat(d_m_idx) Then
                lblSat.Text = "Satellite count = " & CStr(tempSat(0))
                lblSat1.Visible = False
            Else
                lblSat.Text = "Less visible (better) satellite count = " & CStr(tempSat(d_m_idx))
                If tempSat(0) < 4 Then
                    lblSat1.ForeColor = Color.Red
                Else
                    lblSat1.ForeColor = Color.Black
                End If
                lblSat1.Text = "Better basis for measurement = " & CStr(tempSat(0))
                lblSat1.Visible = True
            End If
        End If
        OK_Button.Enabled = True

    End Sub

    ''' <summary>
    ''' Parses the line in GPS_line_count. For an accepted sentence it appends one entry to each fix
    ''' array and tempSat and, from the second sentence on, one time difference to tempd_m.
    ''' </summary>
    Private Sub read_GPS_file_line()

        Dim itemFound As Boolean = False
        Dim itemPos As Single
        Dim gps_pos_count As Int16 = 0
        Dim TL, TL1, TL2, TB, TB1, TB2, TM As Double

        Dim ScrLine As String() = GPS_line_count.Split(",")

        ' Only $GPGGA sentences are used. Other talker prefixes such as $GNGGA, and all other
        ' sentence types, are skipped without being counted, as are sentences with missing fields.
        If ScrLine(0) = "$GPGGA" AndAlso ScrLine.Length > 9 AndAlso ScrLine(1) <> "" AndAlso ScrLine(2) <> "" AndAlso ScrLine(4) <> "" AndAlso ScrLine(7) <> "" AndAlso ScrLine(9) <> "" Then

            templ_gps += 1

            ' Field 1 is the sentence's time. Its absolute difference from the previous time is
            ' stored, and the current time becomes the new previous one.
            If MinAlt <> -100 Then
                tmp_s = ScrLine(1)
                itemPos = Math.Abs(tmp_s - MinAlt)

                ReDim Preserve tempd_m(d_m_c_s)

                ' Formatting to at most five decimals and storing the result back into a Single
                ' rounds the difference; for example, 0.999999 becomes 1.
                tempd_m(d_m_c_s) = Microsoft.VisualBasic.Format(itemPos, "#.00###")
                d_m_c_s += 1
                MinAlt = tmp_s
            End If
            If MinAlt = -100 Then
                MinAlt = ScrLine(1)
            End If

            ReDim Preserve tempSat(templ_gps)

            tempSat(templ_gps) = ScrLine(7)

            ' Converts the ddmm.mmmm latitude field to decimal degrees: 4807.038 gives TL1 = 48
            ' and 48 + 7.038 / 60 = 48.1173.
            TL = Global.System.Convert.ToDouble(ScrLine(2))
            TL1 = Math.Floor(TL / 100)

            TL2 = TL1 + (((TL - (TL1 * 100)) / 60))
            ReDim Preserve tempGPSPos_Laenge(templ_gps)

            ' Only an S in field 3 makes the value negative; any other or empty hemisphere field
            ' leaves it positive.
            If ScrLine(3) = "S" Then
                tempGPSPos_Laenge(templ_gps) = TL2 * -1
            Else
                tempGPSPos_Laenge(templ_gps) = TL2
            End If

            ' Applies the same conversion to the longitude field; for example, 01131.000 gives 11
            ' + 31 / 60 = 11.5167, made negative only by a W in field 5.
            TB = Global.System.Convert.ToDouble(ScrLine(4))
            TB1 = Math.Floor(TB / 100)


            TB2 = TB1 + ((((TB - (TB1 * 100)) / 60)))

            ReDim Preserve tempGPSPos_Breite(templ_gps)

            If ScrLine(5) = "W" Then
                tempGPSPos_Breite(templ_gps) = TB2 * -1
            Else
                tempGPSPos_Breite(templ_gps) = TB2
            End If

            ' Field 9 is the altitude, stored unconverted.
            TM = Global.System.Convert.ToDouble(ScrLine(9))
            ReDim Preserve tempGPSPos_meter(templ_gps)
            tempGPSPos_meter(templ_gps) = TM

        End If

    End Sub

    ''' <summary>
    ''' Replaces the Text of each control whose Tag contains # with the value StatusMessages returns
    ''' for that tag. Only the form's direct controls and GroupBox2's direct controls are visited,
    ''' and errors on a control are skipped.
    ''' </summary>
    Private Sub changeAllTitel2()
        Dim t As String
        Dim x As Control

        For Each x In Controls
            On Error Resume Next

            t = CStr(x.Tag)

            ' Comparing a string to Nothing with = also matches an empty string, so empty tags are
            ' skipped too.
            If t = Nothing Then
                Continue For
            End If

            If t.Contains("#") Then
                StatusMessages.StatusText = CStr(x.Tag)
                StatusMessages.Show2()

                x.Text = StatusMessages.Value2

            End If
        Next

        For Each x In GroupBox2.Controls
            On Error Resume Next

            t = CStr(x.Tag)

            If t = Nothing Then
                Continue For
            End If

            If t.Contains("#") Then
                StatusMessages.StatusText = CStr(x.Tag)
                StatusMessages.Show2()

                x.Text = StatusMessages.Value2

            End If
        Next
    End Sub


    Private Sub ImportGPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Button1.Enabled = True
        optFirstM.Enabled = True
        optEach.Enabled = True
        ' Assigning Nothing to these Integer properties sets them to 0.
        pb.Maximum = Nothing
        pb.Minimum = Nothing
        pb.Value = Nothing

        txtGPSUp.Text = ""
        lblSat.Text = "Satellite count = "
        lblSat1.Text = ""
        changeAllTitel2()

        ' =========   Language setup  ==================================

        Dim localcultureinfo As New Globalization.CultureInfo("en-US")
        Globalization.CultureInfo.DefaultThreadCurrentCulture = localcultureinfo

        ' The work-file scan runs on the timer's first tick, after Load has returned.
        Timer1.Enabled = True

        If Val(txtScSek.Text) <= 0 Then
            Button1.Enabled = False
            OK_Button.Enabled = False
        Else
            Button1.Enabled = True
            OK_Button.Enabled = True
        End If

    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer first makes this handler run only once.
        Timer1.Enabled = False
        Label1.Text = "Please wait, read earlyer mapped data ..."
        Label1.Visible = True
        GroupBox2.Enabled = False
        OK_Button.Enabled = False

        find_con_points()

        GroupBox2.Enabled = True
        OK_Button.Enabled = True
        Label1.Visible = False
        ' When PlotSettings.StartTicks is 0, the optEach and optFirstM choices stay disabled.
        If PlotSettings.StartTicks = 0 Then
            optEach.Enabled = False
            optFirstM.Enabled = False
        Else
            optEach.Enabled = True
            optFirstM.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the work file in place. For each row it reads SampleCount + 4 singles, replaces the
    ''' first three trailing values with that trace's entries, and writes the row back at the same
    ''' position. The fourth trailing value keeps what the file held, and errors are skipped.
    ''' </summary>
    Private Sub UpdateGPS_DataFile()
        On Error Resume Next
        Dim FP As Integer = FreeFile()

        FileOpen(FP, EncoderState.WorkFilePath, OpenMode.Binary)

        Label5.Text = EncoderState.WorkFilePath
        Dim StartPos As Long
        Dim q As Integer
        Dim rowLen As Short = EncoderState.SampleCount + 4
        Dim tempInf(rowLen - 1) As Single

        pb.Maximum = EncoderState.TotalTraceCount
        pb.Minimum = 0
        pb.Value = 0

        Dim is_i As Long
        For is_i = 0 To EncoderState.TotalTraceCount - 1

            pb.Value = is_i
            System.Windows.Forms.Application.DoEvents()

            StartPos = is_i * (EncoderState.SampleCount + 4) * 4 + 1

            FileGet(FP, tempInf, StartPos)

            q = EncoderState.SampleCount
            tempInf(q) = AppSettings3.PowerValues(is_i)
            q = EncoderState.SampleCount + 1
            tempInf(q) = AppSettings3.PowerSamples(is_i)
            q = EncoderState.SampleCount + 2
            tempInf(q) = AppSettings3.ScratchValues(is_i)

            FilePut(FP, tempInf, StartPos)

        Next

        FileClose(FP)
        ' Marks the GPS data as applied and updates GPSPos's labels.
        AppSettings3.IsReady = True
        My.Forms.GPSPos.lblGPS.Text = StringTable.DecodeString(9950)
        My.Forms.GPSPos.Label12.Visible = False

    End Sub

    Private Sub txtScSek_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtScSek.TextChanged

        ' Keeps Button1 usable only while the scan value is positive, matching the check in
        ' Button1_Click.
        If Val(txtScSek.Text) > 0 Then
            Button1.Enabled = True
        Else
            Button1.Enabled = False
        End If

    End Sub

    Private Sub GroupBox3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBox3.Enter

    End Sub

    Private Sub lblSat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSat.Click

    End Sub
End Class
End Namespace
