' Lets the user pick a range of trace numbers and copies just those traces from the working file
' into a new temp file, which then becomes the working file. On load, the From and To boxes are
' seeded from EncoderState and clamped to the trace count. OK_Button_Click_1 checks that both
' boxes are numeric and puts them in order, then clamps them into SignalBuffers.StartSample and
' EndSample before calling MakeCropped. MakeCropped copies each record in that range byte by byte.
' When the active scan form is a MainForm, MakeCropped points the shared EncoderState at the new
' file, recounts the traces and asks the form to redraw. Closing and Cancel both clear
' SignalBuffers.IsValid, uncheck the crop button and call LeftCrop on the MainForm.
Imports System.Globalization
Imports System.IO
Imports App

Namespace PelmeLin
Public Class dlgCrop

    ''' <summary>
    ''' Output stream for the temp file. MakeCropped opens it and closes it on both the error path
    ''' and the normal path.
    ''' </summary>
    Private pData As FileStream
    ''' <summary>
    ''' Byte index, 0 to 3, used when writing the four bytes of one Single.
    ''' </summary>
    Private K1 As Long
    ''' <summary>
    ''' The four bytes of the Single currently being written, as returned by BitConverter.GetBytes.
    ''' </summary>
    Private bytData() As Byte

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Ok
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub



    ''' <summary>
    ''' Each control's Tag holds a message key. Setting StatusText and then calling Show2 leaves the
    ''' translated text in Value2, which becomes the caption. StatusText must be set before Show2,
    ''' and Value2 must be read after it.
    ''' </summary>
    Private Sub UpdateLanguage()
        StatusMessages.StatusText = GroupBox1.Tag
        StatusMessages.Show2()
        GroupBox1.Text = StatusMessages.Value2

        StatusMessages.StatusText = Label1.Tag
        StatusMessages.Show2()
        Label1.Text = StatusMessages.Value2

        StatusMessages.StatusText = Label2.Tag
        StatusMessages.Show2()
        Label2.Text = StatusMessages.Value2

        StatusMessages.StatusText = OK_Button.Tag
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2

        StatusMessages.StatusText = Cancel_Button.Tag
        StatusMessages.Show2()
        Cancel_Button.Text = StatusMessages.Value2

    End Sub

    ''' <summary>
    ''' Runs on every close, including the Me.Close at the end of a successful MakeCropped, so crop
    ''' mode is always left here. Any error jumps to err_ and is silently dropped.
    ''' </summary>
    Private Sub dlgCrop_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo err_

        SignalBuffers.IsValid = False

        My.Forms.MDIParent1.btnCrop.Checked = False

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim myMainForm As MainForm = EncoderState.ActiveScanForm

            myMainForm.LeftCrop()

            myMainForm.picWattefall.Refresh()

        End If
        Exit Sub
err_:


    End Sub

    Private Sub dlgCrop_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


    End Sub


    Private Sub dlgCrop_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        StatusMessages.StatusText = "Crop_"

        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2


        UpdateLanguage()

        lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Dim culture As New System.Globalization.CultureInfo("en-GB")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = culture
        '----------------------------------------------------------------------------------------------------------------------------------------------
        '
        '   Settup progress bar
        '
        PrBar.Minimum = 0
        ' This 0 to 100 range only holds until MakeCropped, which resets Maximum to the number of
        ' traces being copied.
        PrBar.Maximum = 100
        PrBar.Value = 0

        '----------------------------------------------------------------------------------------------------------------------------------------------
        '
        If EncoderState.Short75 = 1 Then
            ' When Short75 is 1, the range is seeded from Long02 and Long03. Otherwise it covers
            ' the whole profile, from 1 to TotalTraceCount.
            txtTStart.Text = EncoderState.Long02
            txtTEnd.Text = EncoderState.Long03
        Else
            txtTStart.Text = 1
            txtTEnd.Text = EncoderState.TotalTraceCount
        End If

        ' The string is compared as a number. This keeps start no greater than TotalTraceCount.
        If txtTStart.Text >= EncoderState.TotalTraceCount Then
            txtTStart.Text = EncoderState.TotalTraceCount
        End If

        ' When both values are zero, default to the first half. TotalTraceCount = 101 gives "50.5", which
        ' Fix later turns into 50.
        If txtTEnd.Text = 0 And txtTStart.Text = 0 Then
            txtTStart.Text = 1
            txtTEnd.Text = EncoderState.TotalTraceCount / 2
        End If
    End Sub


    ''' <summary>
    ''' Three translated strings are built first: the prompt goes to PreviousMessage, the From label
    ''' to LastMessage and the To label to Code. Every warning below joins the prompt with one of
    ''' the labels. The checks run in this order: To empty, To numeric, From empty, From numeric.
    ''' Only when all pass are the limits applied.
    ''' </summary>
    Private Sub OK_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        '----------------------------------------------------------------------------------------------------------------------------------------------
        '

        StatusMessages.StatusText = "Please_input_the_"
        StatusMessages.Show2()
        StatusMessages.PreviousMessage = StatusMessages.Value2

        StatusMessages.StatusText = "From_:"
        StatusMessages.Show2()
        StatusMessages.LastMessage = StatusMessages.Value2

        StatusMessages.StatusText = "To_:"
        StatusMessages.Show2()
        StatusMessages.Code = StatusMessages.Value2

        If txtTEnd.Text = "" Then
            MsgBox(StatusMessages.PreviousMessage + " " + StatusMessages.Code, MsgBoxStyle.OkOnly)
        Else
            '----------------------------------------------------------------------------------------------------------------------------------------------
            '
            Dim s As String = txtTEnd.Text
            ' A non-numeric entry is painted red and cleared. The TextChanged handlers turn the
            ' box white again when its text changes.
            If IsNumeric(s) = False Then
                txtTEnd.BackColor = Color.Red
                txtTEnd.Text = ""
                StatusMessages.StatusText = "Please_input_the_"
                StatusMessages.Show2()
                Dim d As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
            Else
                If txtTStart.Text = "" Then
                    Dim d As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage + " " + StatusMessages.LastMessage, MsgBoxStyle.OkOnly)
                Else
                    s = txtTStart.Text
                    If IsNumeric(s) = False Then
                        txtTStart.BackColor = Color.Red
                        txtTStart.Text = ""
                        StatusMessages.StatusText = "Please_input_the_"
                        StatusMessages.Show2()
                        Dim d As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)
                    Else
                        ' Fix truncates toward zero, so "50.5" becomes 50. If the range is
                        ' reversed, for example From 300 and To 100, the two boxes are swapped and
                        ' then read again below as 100 and 300.
                        SignalBuffers.EndSample = Fix(txtTEnd.Text)
                        SignalBuffers.StartSample = Fix(txtTStart.Text)
                        If SignalBuffers.EndSample < SignalBuffers.StartSample Then
                            txtTEnd.Text = SignalBuffers.StartSample
                            txtTStart.Text = SignalBuffers.EndSample
                        End If

                        SignalBuffers.EndSample = Fix(txtTEnd.Text)
                        SignalBuffers.StartSample = Fix(txtTStart.Text)
                        ' A To value of zero or less is rejected with the To prompt. Otherwise To
                        ' is capped at TotalTraceCount and From is raised to at least 1.
                        If SignalBuffers.EndSample > 0 Then

                            If SignalBuffers.EndSample >= EncoderState.TotalTraceCount Then
                                SignalBuffers.EndSample = EncoderState.TotalTraceCount
                            End If
                            If SignalBuffers.StartSample <= 0 Then
                                SignalBuffers.StartSample = 1
                            End If
                            ' From must be strictly below TotalTraceCount. With 500 traces, From =
                            ' 500 is rejected with the From prompt, so a single-trace crop of the
                            ' last trace is not possible.
                            If SignalBuffers.StartSample < EncoderState.TotalTraceCount Then

                                '----------------------------------------------------------------------------------------------------------------------------------------------
                                '
                                '
                                OK_Button.Enabled = False

                                MakeCropped()

                                SignalBuffers.IsValid = False

                            Else
                                MsgBox(StatusMessages.PreviousMessage + " " + StatusMessages.LastMessage, MsgBoxStyle.OkOnly)
                            End If
                        Else
                            Dim f As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage + " " + StatusMessages.Code, MsgBoxStyle.OkOnly)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads each record from StartSample to EndSample from WorkFilePath with FileGet and appends
    ''' it to a new temp file. On success it closes the dialog, after updating the MainForm state if
    ''' there is one. On error it reports the error and leaves the dialog open.
    ''' </summary>
    Private Sub MakeCropped()
        Dim J As Long

        Dim K As Long

        Dim SerL As Single

        Dim a1 As Integer
        Dim Worksamp() As Single
        Dim WorksamL As Short
        Dim StRR As Long
        Dim FinR As Long
        Dim LenR As Long

        ' GetTempFileName creates an empty file and returns its path. File.OpenWrite below then
        ' writes into that file from offset 0.
        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()
        Dim TempName As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

        ' WorksamL is a Short, so the record length in elements, SampleCount + 4, is held in a
        ' 16-bit value.
        WorksamL = EncoderState.SampleCount + 4

        ' The upper bound is WorksamL - 1, which gives exactly SampleCount + 4 elements. FileGet
        ' therefore fills one whole record of (SampleCount + 4) * 4 bytes per call.
        ReDim Worksamp(WorksamL - 1)

        StRR = 0


        a1 = EncoderState.SampleCount - 1
        ' FreeFile returns an unused file number. Binary mode lets FileGet start reading at any
        ' byte position.
        Dim Hl = FreeFile()
        FileOpen(Hl, EncoderState.WorkFilePath, OpenMode.Binary)

        pData = File.OpenWrite(SignalBuffers.FileTitle)

        ' LenR is the number of traces to copy, used as the progress bar's maximum. For traces 101
        ' to 200, LenR is 100.
        LenR = SignalBuffers.EndSample - SignalBuffers.StartSample + 1
        PrBar.Minimum = 0
        PrBar.Maximum = LenR
        PrBar.Value = 1

        ' From here, any error in the copy loop jumps to Errorn. The files are then closed, the
        ' error is shown and the profile is left as it was. Normal completion also falls through
        ' to Errorn.
        On Error GoTo Errorn

        For J = SignalBuffers.StartSample To SignalBuffers.EndSample
            ' DoEvents keeps the progress bar repainting and the window responsive while the loop
            ' runs.
            Windows.Forms.Application.DoEvents()
            ' StRR counts the records already written, so the bar shows 0 to LenR - 1 across the
            ' iterations.
            PrBar.Value = StRR

            ' Trace numbers and FileGet positions are 1-based and each record holds SampleCount + 4
            ' Singles of 4 bytes. With SampleCount = 512 a record is 2064 bytes, so trace J = 3 starts
            ' reading at byte 4129: record index 2 counting from zero.
            FinR = (J - 1) * ((EncoderState.SampleCount + 4) * 4) + 1

            ' Worksamp holds one record, SampleCount + 4 elements. Only indices 0 to SampleCount + 2 are
            ' copied out.
            FileGet(Hl, Worksamp, FinR)

            ' Each output record keeps the input layout: SampleCount samples, the three trailing
            ' values, then a zero in the last slot. This keeps the record size at SampleCount + 4
            ' Singles, which the recount below relies on.
            For K = 0 To EncoderState.SampleCount - 1
                ' BitConverter gives each Single's four bytes in the machine's byte order, and
                ' they are written one at a time.
                SerL = Worksamp(K)
                bytData = BitConverter.GetBytes(SerL)

                For K1 = 0 To 3
                    pData.WriteByte(bytData(K1))
                Next K1
            Next K

            K = EncoderState.SampleCount
            SerL = Worksamp(K)
            bytData = BitConverter.GetBytes(SerL)
            For K1 = 0 To 3
                pData.WriteByte(bytData(K1))
            Next K1

            K = EncoderState.SampleCount + 1
            SerL = Worksamp(K)
            bytData = BitConverter.GetBytes(SerL)
            For K1 = 0 To 3
                pData.WriteByte(bytData(K1))
            Next K1

            K = EncoderState.SampleCount + 2
            SerL = Worksamp(K)
            bytData = BitConverter.GetBytes(SerL)
            For K1 = 0 To 3
                pData.WriteByte(bytData(K1))
            Next K1

            SerL = 0
            bytData = BitConverter.GetBytes(SerL)
            For K1 = 0 To 3
                pData.WriteByte(bytData(K1))
            Next K1

            StRR = StRR + 1
        Next J
' Normal completion reaches this label with Err.Number 0. Only a real error closes the files here,
' re-enables OK and leaves the form open for another try.
Errorn:
        If Err.Number <> 0 Then
            pData.Close()
            FileClose(Hl)
            MsgBox(Err.Description)
            OK_Button.Enabled = True
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim WSampA(0) As Single
        ' The output stream must be closed so that every byte is flushed before LOF measures the
        ' temp file below.
        pData.Close()
        FileClose(Hl)

        ' This value only stands if ActiveScanForm is not a MainForm. Otherwise it is replaced by the
        ' size-based count below.
        EncoderState.TotalTraceCount = SignalBuffers.EndSample - SignalBuffers.StartSample + 1

        ' Shrinks the record buffer to a single element, because the copy is finished.
        Worksamp = New Single(0) {}
        My.Forms.MDIParent1.btnCrop.Checked = False
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            SignalBuffers.IsValid = False
            Dim myMainForm As MainForm = EncoderState.ActiveScanForm

            ' From here on, the shared state refers to the temp file and the sample is named
            ' "$CROP". Later reads through EncoderState therefore see the cropped data.
            EncoderState.Text59 = SignalBuffers.FileTitle
            RuntimeState.CurrentSampleName = "$CROP"

            Dim Hl1 = FreeFile()
            FileOpen(Hl1, EncoderState.Text59, OpenMode.Binary)
            EncoderState.TraceFileLength = LOF(Hl1)
            FileClose(Hl1)

            ' Recount the scans from the temp file's size. For example, 100 records with SampleCount =
            ' 512 give 206400 bytes, and 206400 / 4 / 516 = 100.
            EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)

            ' CInt parses the MainForm's end label, so that label must hold a numeric value.
            EncoderState.Int04 = CInt(myMainForm.lblEnd.Text)

            ' Runs after TotalTraceCount and the file path have been updated, so the scan lists
            ' and the redraw calls below work on the cropped file.
            ScanListUpdater.UpdateScanLists()

            myMainForm.LeftCrop()


            myMainForm.Cursor = Cursors.Default
            myMainForm.lblAmScans.Text = EncoderState.TotalTraceCount
            myMainForm.lblTempF.Text = SignalBuffers.FileTitle

            myMainForm.GetValue()
            ' WorkFilePath is read back from lblTempF, which was just set to the temp file path.
            ' The next crop will therefore read from the cropped copy.
            EncoderState.WorkFilePath = myMainForm.lblTempF.Text
            EncoderState.WorkFilePath = EncoderState.WorkFilePath
            EncoderState.ActivePaletteFilePath = myMainForm.lblPalette.Text

            myMainForm.RedrawPalBMP()
            myMainForm.UppdateGPS_positions()

            myMainForm.REDRAW_B()


            myMainForm.CalluppdateRuller()

            myMainForm.RedrawAscan_Processing()

            StatusMessages.StatusText = "Amount_of_"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            ' The status bar shows the translated label followed by the new trace count.
            My.Forms.MDIParent1.SampleAmount.Text = StatusMessages.PreviousMessage & " " & EncoderState.TotalTraceCount
        End If

        Me.Cursor = Cursors.Default

        OK_Button.Enabled = True

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Closing raises FormClosed, which again clears IsValid, unchecks the crop button and
        ' calls LeftCrop with a refresh.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Does the same cleanup as FormClosed: it marks the buffers invalid, unchecks the crop button
    ''' and has the MainForm leave crop mode and repaint.
    ''' </summary>
    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        SignalBuffers.IsValid = False

        My.Forms.MDIParent1.btnCrop.Checked = False
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim myMainForm As MainForm = EncoderState.ActiveScanForm

            SignalBuffers.IsValid = False
            myMainForm.LeftCrop()
            myMainForm.picWattefall.Refresh()

        End If
    End Sub

    Private Sub txtTStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTStart.TextChanged
        ' Any edit returns the box to white, which clears the red mark from a failed numeric
        ' check.
        txtTStart.BackColor = Color.White
    End Sub

    Private Sub txtTEnd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTEnd.TextChanged
        txtTEnd.BackColor = Color.White
    End Sub

End Class
End Namespace
