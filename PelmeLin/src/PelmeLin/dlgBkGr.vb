Imports System.IO
Imports App


Namespace PelmeLin
''' <summary>
''' Background-removal dialog. Each trace loses the average of a window of N traces and is clipped
''' to ±AmplitudeMax. The output goes to a new temp file whose records keep the input layout of SampleCount +
''' 4 singles.
''' </summary>
Public Class dlgBkGr
    Dim wStr As String
    Dim vResult() As Single
    Dim nSampl As Long
    Dim FirstCalc As Boolean = False
    Dim xnew As Single
    Dim xold As Single
    Dim BkrFile As FileStream
    Dim br As Long
    Dim data() As Byte

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Replays a recorded background step from the RunFlags macro values. The dialog stays hidden.
    ''' </summary>
    Public Sub MBackG()
        ' When IsCancelled is set, IsInteractive is left as it is.
        If (Not RunFlags.IsCancelled) Then
            RunFlags.IsInteractive = True
            EncoderState.Flag34 = False
        End If
        txtFrom.Text = CStr(RunFlags.txt_LeftTrace)
        txtTo.Text = CStr(RunFlags.txt_RightTrace)
        ' A stored right bound above SampleCount, or 0 or less, becomes the whole trace.
        If RunFlags.txt_RightTrace > EncoderState.SampleCount Then
            txtTo.Text = CStr(EncoderState.SampleCount)
        End If
        If RunFlags.txt_RightTrace <= 0 Then
            txtTo.Text = CStr(EncoderState.SampleCount)
        End If
        ' Stored bounds are sample indices (xnew and xold), so partial replay must run in sample
        ' mode.
        If RunFlags.txt_PartialMode = 1 Then
            chbPartial.Checked = True
            rbSamp.Checked = True
        End If
        TextBox1.Text = CStr(RunFlags.Macro_Count)
        SignalBuffers.SampleCount = RunFlags.Macro_Count
        ' N is kept below the trace count so the first window fits in the file.
        If (EncoderState.TotalTraceCount <= SignalBuffers.SampleCount) Then
            SignalBuffers.SampleCount = EncoderState.TotalTraceCount - 1
            TextBox1.Text = CStr(SignalBuffers.SampleCount + 1)
        End If
        ' CapNumS skips its validation block when IsInteractive is True, so the stored values go
        ' through unchecked.
        Me.Visible = False
        CapNumS()
    End Sub

    ''' <summary>
    ''' Two passes. The first sums the first N traces. The second slides that window along the file,
    ''' so each trace costs two record reads instead of N.
    ''' </summary>
    Private Sub Calcul()
        Dim i, j, sp, pos, k As Long
        Dim xdbl As Single
        Dim delta As Single
        ' For SampleCount = 512, nBound is 515, so every array holds 516 singles. That is one 2064-byte
        ' record, and FileGet fills it exactly.
        Dim nBound As Long = EncoderState.SampleCount + 4 - 1
        Dim sngNSum As Long
        Dim breakDet As Boolean = False
        Dim BCKGR(nBound) As Long
        Dim yn(nBound) As Single
        Dim a1(nBound) As Single
        Dim yBk(nBound) As Single
        Dim brBk As Long
        Dim spEnd As Long
        Dim lUBound As Long

        If chbPartial.Checked = True Then
            SignalBuffers.IsFiltered = False
        Else
            SignalBuffers.IsFiltered = True
        End If

        ' Errors while opening files and in the summing pass are skipped silently.
        On Error Resume Next
        Dim ix As Integer = FreeFile()
        FileOpen(ix, EncoderState.WorkFilePath, OpenMode.Binary)
        BkrFile = File.OpenWrite(SignalBuffers.FileTitle)
        nSampl = (LOF(ix) - 1) / 4
        ReDim vResult(nSampl)
        sngNSum = 0
        If ((RunFlags.IsInteractive = False) And (RunFlags.IsCancelled = False)) Then
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount + 1
            PrBar.Value = 1
            PrBar.Visible = True
        End If
        sp = 1
        lUBound = 0
        For i = 1 To SignalBuffers.SampleCount
            System.Windows.Forms.Application.DoEvents()
            If (RunFlags.IsInteractive = True) Then
                My.Forms.dlgOpenMacro.pbFunction.Value = i   'Заполнение строки состояния
                If (RunFlags.CancelRequested = True) Then
                    FileClose(ix)
                    RunFlags.Aborted = True
                    Exit For
                End If
            End If
            If (RunFlags.IsCancelled = True) Then
                My.Forms.dlgBath.pbFunction.Value = i
            End If
            If ((RunFlags.IsInteractive = False) And (RunFlags.IsCancelled = False)) Then
                If (FirstCalc = True) Then
                    StatusMessages.StatusText = ""
                    StatusMessages.Show2()
                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                    MsgBox(StatusMessages.Value2)
                    FileClose(ix)
                    GoTo SSS2
                End If
            End If
            ' FileGet positions start at 1. For SampleCount = 512, trace 3 starts at byte 2 * 2064 + 1
            ' = 4129.
            pos = ((i - 1) * (EncoderState.SampleCount + 4) * 4) + 1
            ' The summing pass stops before a record that would run past the end of the file.
            If pos + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(ix) Then Exit For
            FileGet(ix, a1, pos)
            For k = 2 To EncoderState.SampleCount - 1
                xdbl = a1(k)
                BCKGR(k) = BCKGR(k) + xdbl
            Next
        Next i
        For k = 2 To EncoderState.SampleCount - 1
            ' The window average for a sample. With N = 4 and a summed sample of 40, yn is 10.
            yn(k) = BCKGR(k) / SignalBuffers.SampleCount
        Next
        ' From here any error jumps to SSS. SSS closes both files and carries on as a normal
        ' finish with whatever was written so far.
        On Error GoTo SSS
        For i = 1 To EncoderState.TotalTraceCount
            System.Windows.Forms.Application.DoEvents()
            If (RunFlags.IsInteractive = True) Then
                My.Forms.dlgOpenMacro.pbFunction.Value = i   'Заполнение строки состояния
                If (RunFlags.CancelRequested = True) Then
                    BkrFile.Close()
                    FileClose(ix)
                    Kill(SignalBuffers.FileTitle)
                    RunFlags.Aborted = True
                    Me.Close()
                    Exit Sub
                End If
            End If
            If (RunFlags.IsCancelled = True) Then
                My.Forms.dlgBath.pbFunction.Value = i
            End If
            ' Button1 sets FirstCalc. DoEvents lets that click in, so the run stops at the next
            ' trace, the temp file is deleted and SSS2 redraws the unchanged view.
            If (FirstCalc = True) Then
                StatusMessages.StatusText = ""
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                MsgBox(StatusMessages.SelectedFolderDescription)
                BkrFile.Close()
                FileClose(ix)
                Kill(SignalBuffers.FileTitle)
                GoTo SSS2
            End If
            If ((RunFlags.IsInteractive = False) And (RunFlags.IsCancelled = False)) Then
                PrBar.Value = i + 1  'Заполнение строки состояния
            End If
            pos = ((i - 1) * (EncoderState.SampleCount + 4) * 4) + 1
            FileGet(ix, a1, pos)
            ' A fresh, zeroed buffer for each trace.
            ReDim EncoderState.Factors01(nBound)
            If (SignalBuffers.IsFiltered = True) Then
                For j = 0 To 2
                    EncoderState.Factors01(j) = a1(j)
                Next
                For j = 2 To EncoderState.SampleCount - 1
                    xdbl = a1(j) - yn(j)
                    EncoderState.Factors01(j) = xdbl
                    If (EncoderState.Factors01(j) > EncoderState.AmplitudeMax) Then EncoderState.Factors01(j) = EncoderState.AmplitudeMax
                    If (EncoderState.Factors01(j) < -EncoderState.AmplitudeMax) Then EncoderState.Factors01(j) = -EncoderState.AmplitudeMax
                Next
            End If
            If (SignalBuffers.IsFiltered = False) Then
                ' A start of 1 or 2 is raised to 3. Partial mode then never subtracts from samples
                ' 0 to 2.
                If ((xnew = 1) Or (xnew = 2)) Then
                    xnew = 3
                End If
                For j = 0 To EncoderState.SampleCount - 1
                    EncoderState.Factors01(j) = a1(j)
                Next
                ' xnew and xold are Single and are rounded into Long loop bounds here.
                Dim p1 As Long = xnew
                Dim pp1 As Long = xold
                For j = p1 To pp1
                    xdbl = a1(j) - yn(j)
                    EncoderState.Factors01(j) = xdbl
                    If (EncoderState.Factors01(j) > EncoderState.AmplitudeMax) Then EncoderState.Factors01(j) = EncoderState.AmplitudeMax
                    If (EncoderState.Factors01(j) < -EncoderState.AmplitudeMax) Then EncoderState.Factors01(j) = -EncoderState.AmplitudeMax
                Next
            End If
            ' Start of trace i + N, the trace that enters the window. With N = 5 and i = 1 it
            ' reads trace 6, so the window becomes traces 2 to 6.
            pos = (i + (SignalBuffers.SampleCount - 1)) * (EncoderState.SampleCount + 4) * 4 + 1  'Положение указателя    
            ' Once i + N reaches TotalTraceCount, the last record of the file is read instead. With 100
            ' traces and N = 5, this happens from i = 95 on.
            brBk = EncoderState.TotalTraceCount - (i + SignalBuffers.SampleCount)
            If brBk <= 0 Then
                ' spEnd is one record length in bytes, so pos points at the start of the last
                ' record.
                spEnd = UBound(yBk) * 4 + 4
                pos = (LOF(ix)) - spEnd + 1
            End If
            FileGet(ix, yBk, pos)
            For j = 3 To EncoderState.SampleCount - 1
                xdbl = yBk(j)
                delta = a1(j)
                ' Adds the entering trace and drops trace i, keeping BCKGR the sum of N traces.
                BCKGR(j) = BCKGR(j) + xdbl - delta
                yn(j) = BCKGR(j) / SignalBuffers.SampleCount
            Next
            If ((RunFlags.IsInteractive = False) And (RunFlags.IsCancelled = False)) Then
                PrBar.Value = i
            End If
            'записываем исходные данные, обрабатываем, 2 записи
            For j = 0 To 2
                ' Samples 0 to 2 are always written raw. This overrides sample 2 set by the
                ' subtraction loop.
                EncoderState.Factors01(j) = a1(j)
            Next
            'записываем обработанные средой du/dt
            For j = 0 To EncoderState.SampleCount - 1
                xdbl = EncoderState.Factors01(j)
                data = BitConverter.GetBytes(xdbl)
                br = 0
                ' The four bytes of the Single, in the machine byte order that BitConverter gives.
                Do While (br <= 3)
                    BkrFile.WriteByte(data(br))
                    br = br + 1
                Loop
            Next
            'записываем исходные данные поправку и усредненное
            xdbl = a1(EncoderState.SampleCount)
            ' The trailer values a1(SampleCount) to a1(SampleCount + 2) are copied unchanged. A zero takes
            ' the fourth slot, so output records keep the length SampleCount + 4.
            data = BitConverter.GetBytes(xdbl)
            br = 0
            Do While (br <= 3)
                BkrFile.WriteByte(data(br))
                br = br + 1
            Loop
            k = EncoderState.SampleCount + 1
            xdbl = a1(k)
            data = BitConverter.GetBytes(xdbl)
            br = 0
            Do While (br <= 3)
                BkrFile.WriteByte(data(br))
                br = br + 1
            Loop

            k = EncoderState.SampleCount + 2
            xdbl = a1(k)
            data = BitConverter.GetBytes(xdbl)
            br = 0
            Do While (br <= 3)
                BkrFile.WriteByte(data(br))
                br = br + 1
            Loop

            xdbl = 0
            data = BitConverter.GetBytes(xdbl)
            br = 0
            Do While (br <= 3)
                BkrFile.WriteByte(data(br))
                br = br + 1
            Loop
        Next i
SSS:    ReDim vResult(0)
        BkrFile.Close()
        FileClose(ix)

        ' On a macro run the view is not redrawn. WorkFilePath becomes the output file, which is the
        ' file Calcul opens as input next time.
        If ((RunFlags.IsInteractive = True) And (RunFlags.SuppressResult = False)) Then
            If (RunFlags.SuppressResult = False) Then
                EncoderState.WorkFilePath = SignalBuffers.FileTitle
                Cursor = System.Windows.Forms.Cursors.Default        'Курсор - в виде стрелки.
                Me.Close()
                Exit Sub
            End If
        End If
        If RunFlags.IsCancelled = True Then
            EncoderState.WorkFilePath = SignalBuffers.FileTitle
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
        End If
        If RunFlags.IsCancelled = False Then
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                Dim i_MainForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

                EncoderState.Text59 = SignalBuffers.FileTitle

                RuntimeState.CurrentSampleName = "   arP"

                ' проверяем размер обрабатываемого файла.

                Dim fh As Integer = FreeFile()
                FileOpen(fh, EncoderState.Text59, OpenMode.Binary)
                ' The file size sets the trace count. For SampleCount = 512, 99 records of 2064 bytes
                ' (204336 bytes) give TotalTraceCount = 99.
                EncoderState.TraceFileLength = LOF(fh)
                FileClose(fh)

                ' вычисляем число трасс в файле в зависимости от числа точек в трассе.

                EncoderState.TotalTraceCount = EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4)

                EncoderState.Int04 = CInt(i_MainForm.lblEnd.Text)
                ScanListUpdater.UpdateScanLists()

                i_MainForm.lblSampl.Text = CStr(EncoderState.SampleCount)
                i_MainForm.lblRange.Text = Format(EncoderState.TimeRangeNs, "0.0")
                i_MainForm.lblTempF.Text = SignalBuffers.FileTitle

                i_MainForm.GetValue()

                i_MainForm.UppdateLocalSettings()

                EncoderState.WorkFilePath = i_MainForm.lblTempF.Text

                System.Windows.Forms.Application.DoEvents()

                EncoderState.ActivePaletteFilePath = i_MainForm.lblPalette.Text

                i_MainForm.RedrawPalBMP()
                i_MainForm.REDRAW_B()

                i_MainForm.RedrawAscan_Processing()

            End If
        End If

        OK_Button.Enabled = True

        ReDim BCKGR(0)
        ReDim yn(0)
        ReDim a1(0)
        ReDim yBk(0)
        ReDim vResult(0)
        pos = 0

        Me.Close()

        Exit Sub
' The stop path. The temp file is already deleted, so the view is redrawn from the file it showed
' before.
SSS2:
        ReDim BCKGR(0)
        ReDim yn(0)
        ReDim a1(0)
        ReDim yBk(0)
        ReDim vResult(0)
        pos = 0

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim i_MainForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)

            i_MainForm.lblSampl.Text = CStr(EncoderState.SampleCount)
            i_MainForm.lblRange.Text = Format(EncoderState.TimeRangeNs, "0.0")

            EncoderState.WorkFilePath = i_MainForm.lblTempF.Text

            System.Windows.Forms.Application.DoEvents()

            EncoderState.ActivePaletteFilePath = i_MainForm.lblPalette.Text

            i_MainForm.RedrawPalBMP()
            i_MainForm.REDRAW_B()
            i_MainForm.CalluppdateRuller()

            i_MainForm.RedrawAscan_Processing()

        End If
        OK_Button.Enabled = True

        With PrBar
            .Minimum = 0
            .Maximum = EncoderState.TotalTraceCount + 1
            .Value = 1
        End With

        ' Cleared so the next run is not stopped at once.
        FirstCalc = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the inputs, turns the window into sample indices, optionally records a macro line and
    ''' runs Calcul. Any bad field turns red, is cleared and stops the run before a temp file is
    ''' made.
    ''' </summary>
    Private Sub CapNumS()
        On Error Resume Next                  'При ошибке - переход к строке,следующей за строкой,в которой произошла ошибка

        Dim xORD As Single
        Dim xORD1 As Single
        Dim tempStr As String = TextBox1.Text     'Строка из номера отображаемой трассы.
        If Not IsNumeric(tempStr) Then
            TextBox1.BackColor = Color.Red      'цвет фона - красный.
            TextBox1.Text = ""                  'Пустая строка.

            StatusMessages.StatusText = "#1564"  'Заносим в номер сообщения заданный номер.
            StatusMessages.Show2()                   'Просмотр сообщения.
            MsgBox(StatusMessages.Value2)             'Выдаём сообщение в диалоговом окне.
            Exit Sub
        Else
            tempStr = txtFrom.Text     'Строка из начальной трассы.
            If Not IsNumeric(tempStr) Then
                txtFrom.BackColor = Color.Red      'цвет фона - красный.
                txtFrom.Text = ""                  'Пустая строка.

                StatusMessages.StatusText = "#1564"  'Заносим в номер сообщения заданный номер.
                StatusMessages.Show2()                   'Просмотр сообщения.
                MsgBox(StatusMessages.Value2)             'Выдаём сообщение в диалоговом окне.
                Exit Sub
            Else
                tempStr = txtTo.Text     'Строка из конечной трассы.
                If Not IsNumeric(tempStr) Then
                    txtTo.BackColor = Color.Red      'цвет фона - красный.
                    txtTo.Text = ""                  'Пустая строка.

                    StatusMessages.StatusText = "#1564"  'Заносим в номер сообщения заданный номер.
                    StatusMessages.Show2()                   'Просмотр сообщения.
                    MsgBox(StatusMessages.Value2)             'Выдаём сообщение в диалоговом окне.
                    Exit Sub
                Else
                    If ((RunFlags.IsInteractive = False) And (RunFlags.IsCancelled = False)) Then
                        OK_Button.Enabled = False

                        ' In time mode, bounds must be 0 or more and From must be below To. To is
                        ' capped to TimeRangeNs.
                        If chbPartial.Checked = True Then
                            If rbTime.Checked = True Then
                                If Val(txtFrom.Text) < 0 Then
                                    txtFrom.BackColor = Color.Red      'цвет фона - красный.
                                    txtFrom.Text = ""                  'Пустая строка.

                                    StatusMessages.StatusText = "#1564"  'Заносим в номер сообщения заданный номер.
                                    StatusMessages.Show2()                   'Просмотр сообщения.
                                    MsgBox(StatusMessages.Value2)             'Выдаём сообщение в диалоговом окне.
                                    Exit Sub
                                End If
                                If Val(txtTo.Text) < 0 Then
                                    txtTo.BackColor = Color.Red      'цвет фона - красный.
                                    txtTo.Text = ""                  'Пустая строка.

                                    StatusMessages.StatusText = "#1564"  'Заносим в номер сообщения заданный номер.
                                    StatusMessages.Show2()                   'Просмотр сообщения.
                                    MsgBox(StatusMessages.Value2)             'Выдаём сообщение в диалоговом окне.
                                    Exit Sub
                                End If
                                If Val(txtFrom.Text) >= Val(txtTo.Text) Then
                                    StatusMessages.StatusText = "#5068"  'Заносим в номер сообщения заданный номер.
                                    StatusMessages.Show2()                   'Просмотр сообщения.
                                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2                 'Формируем сообщение для просмотра.
                                    MsgBox(StatusMessages.SelectedFolderDescription)                       'Просмотр сообщения,
                                    'т.е. выдаём сообщение в диалоговом окне.

                                    OK_Button.Enabled = True            'Нажатие клавиши "ДА" - доступно
                                    Exit Sub
                                End If
                                If Val(txtTo.Text) > EncoderState.TimeRangeNs Then
                                    txtTo.Text = CStr(EncoderState.TimeRangeNs)
                                End If
                                If Val(txtTo.Text) <= 0 Then
                                    txtTo.Text = CStr(EncoderState.TimeRangeNs)
                                End If
                            End If
                            ' In sample mode, From is raised to at least 1 and To is capped to
                            ' SampleCount.
                            If rbTime.Checked = False Then
                                If Val(txtFrom.Text) >= Val(txtTo.Text) Then
                                    StatusMessages.StatusText = "#5285"  'Заносим в номер сообщения заданный номер.
                                    StatusMessages.Show2()                   'Просмотр сообщения.
                                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2                 'Формируем сообщение для просмотра.
                                    MsgBox(StatusMessages.SelectedFolderDescription)                       'Просмотр сообщения,
                                    'т.е. выдаём сообщение в диалоговом окне.

                                    OK_Button.Enabled = True            'Нажатие клавиши "ДА" - доступно
                                    Exit Sub
                                End If
                                If Val(txtFrom.Text) <= 0 Then
                                    txtFrom.Text = CStr(1)
                                End If
                                If Val(txtTo.Text) > EncoderState.SampleCount Then
                                    txtTo.Text = CStr(EncoderState.SampleCount)
                                End If
                                If Val(txtTo.Text) <= 0 Then
                                    txtTo.Text = CStr(EncoderState.SampleCount)
                                End If
                            End If
                        End If

                        SignalBuffers.SampleCount = Int(TextBox1.Text)    'Число рядом стоящих трасс

                        ' N has a floor of 2.
                        If SignalBuffers.SampleCount < 2 Then
                            SignalBuffers.SampleCount = 2
                            TextBox1.Text = CStr(2)
                        End If

                        ' N must stay below TotalTraceCount, or the first window would run past the last
                        ' trace.
                        If EncoderState.TotalTraceCount <= SignalBuffers.SampleCount Then
                            SignalBuffers.SampleCount = EncoderState.TotalTraceCount - 1
                            TextBox1.Text = CStr(SignalBuffers.SampleCount + 1)
                        End If
                    End If

                    ' A decimal comma is turned into a dot before CSng.
                    Dim tmpstr As String = txtTo.Text
                    If (tmpstr.Contains(",") = True) Then
                        Dim tmp As String
                        tmp = tmpstr.Replace(",", ".")
                        xORD = CSng(tmp)
                    Else
                        xORD = CSng(tmpstr)
                    End If

                    tmpstr = txtFrom.Text
                    If (tmpstr.Contains(",") = True) Then
                        Dim tmp1 As String
                        tmp1 = tmpstr.Replace(",", ".")
                        xORD1 = CSng(tmp1)
                    Else
                        xORD1 = CSng(tmpstr)
                    End If

                    ' Each run makes a new empty temp file. A stop deletes it.
                    SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName() 'дефолтный временный файл
                    Dim FName As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)

                    ' IsFiltered is read here before Calcul resets it, so it depends on
                    ' chbPartial_CheckedChanged having run.
                    If (Not SignalBuffers.IsFiltered) Then
                        Dim xOrds As Single = xORD1
                        If (rbTime.Checked = True) Then
                            ' Time to sample index. With SampleCount = 512 and TimeRangeNs = 100, From 25
                            ' gives xnew = 128 and To 50 gives xold = 255.
                            xnew = xOrds * EncoderState.SampleCount / EncoderState.TimeRangeNs
                            xold = xORD * EncoderState.SampleCount / EncoderState.TimeRangeNs - 1
                            ' A start out of range falls back to 0 and an end out of range to
                            ' SampleCount - 1, giving the whole trace.
                            If (xnew <= 0) Or (xnew >= EncoderState.SampleCount) Then
                                xnew = 0
                                xORD1 = 1
                            End If
                            If (xold >= EncoderState.SampleCount) Or (xold <= 0) Then
                                xold = EncoderState.SampleCount - 1
                                xORD = EncoderState.TimeRangeNs
                            End If
                        End If
                        If (rbSamp.Checked = True) Then
                            ' The box is 1-based and the indices are 0-based. From 10 gives xnew
                            ' 9.
                            xnew = xOrds - 1
                            xold = xORD - 1
                            If (xnew <= 0) Or (xnew >= EncoderState.SampleCount) Then
                                xnew = 0
                                xORD1 = 1
                            End If
                            If (xold >= EncoderState.SampleCount) Or (xold <= 0) Then
                                xold = EncoderState.SampleCount - 1
                                xORD = EncoderState.SampleCount - 1
                            End If
                        End If

                    End If

                    ' Only a run while a macro is being recorded adds a macro line.
                    If (RunFlags.Macro_Params = True) Then
                        RunFlags.Macro_Count = SignalBuffers.SampleCount         'Глобальная перемнная,число рядом стоящих трасс

                        RunFlags.txt_LeftTrace = CShort(xnew)
                        RunFlags.txt_RightTrace = CShort(xold)
                        If (chbPartial.Checked = True) Then
                            RunFlags.txt_PartialMode = 1                        'Глобальная перемнная
                        Else
                            RunFlags.txt_PartialMode = 0                        'Глобальная перемнная
                        End If

                        ' For partial mode, N = 5 and bounds 127 to 255, the line is
                        ' "whiletrue)1,5,127,255,0);" after the quote.
                        My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "whiletrue)" & CStr(RunFlags.txt_PartialMode) & "," & _
                                            CStr(RunFlags.Macro_Count) & "," & _
                                            CStr(RunFlags.txt_LeftTrace) & "," & _
                                            CStr(RunFlags.txt_RightTrace) & "," & _
                                            "0);")
                    End If

                    Calcul()
                End If
            End If

        End If

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        CapNumS()
    End Sub

    Private Sub Cancel_Button_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' IsFiltered True means the whole trace is processed. False means only the xnew to xold
    ''' window.
    ''' </summary>
    Private Sub chbPartial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbPartial.CheckedChanged
        If chbPartial.Checked = True Then
            GroupBox1.Enabled = True
            SignalBuffers.IsFiltered = False
        Else
            GroupBox1.Enabled = False
            SignalBuffers.IsFiltered = True
        End If
    End Sub

    ''' <summary>
    ''' Switching to samples resets the window to the whole trace in samples.
    ''' </summary>
    Private Sub rbSamp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSamp.Click
        txtFrom.Text = CStr(1)
        txtTo.Text = CStr(EncoderState.SampleCount)

    End Sub

    ''' <summary>
    ''' Switching to time resets the window to the whole range, truncated.
    ''' </summary>
    Private Sub rbTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTime.Click
        txtFrom.Text = CStr(1)
        txtTo.Text = CStr(Fix(EncoderState.TimeRangeNs))
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Only sets the flag. Calcul polls it through DoEvents and ends the run.
        FirstCalc = True
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub dlgBkGr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Visible = False
        lblFName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        txtFrom.Text = "1"
        txtTo.Text = Format(EncoderState.TimeRangeNs, "000.00")

        With PrBar
            .Minimum = 0
            .Maximum = EncoderState.TotalTraceCount + 1
            .Value = 0
        End With

        CapInt()
        StatusMessages.StatusText = "#545"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        Dim ci As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = ci

        Me.Visible = True

        ' When Int01 is 32, only the whole-trace mode is offered.
        If EncoderState.Int01 = 32 Then
            chbPartial.Enabled = False
            chbPartial.Checked = False
        End If

    End Sub

    Private Sub txtFrom_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFrom.GotFocus
        txtFrom.SelectAll()
    End Sub

    Private Sub txtFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFrom.TextChanged
        txtFrom.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub txtTo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTo.GotFocus
        txtTo.SelectAll()
    End Sub

    Private Sub txtTo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTo.TextChanged
        txtTo.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.GotFocus
        TextBox1.SelectAll()
    End Sub

    ''' <summary>
    ''' Captions come from the message table keyed by each control's Tag. Changing a Tag changes the
    ''' text shown.
    ''' </summary>
    Private Sub CapInt()
        StatusMessages.StatusText = CStr(Label1.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        Label1.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(chbPartial.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        chbPartial.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(GroupBox1.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        GroupBox1.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(rbTime.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        rbTime.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(rbSamp.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        rbSamp.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(Label2.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        Label2.Text = StatusMessages.Value2


        StatusMessages.StatusText = CStr(Label3.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        Label3.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(Button1.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        Button1.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(OK_Button.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        OK_Button.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(Cancel_Button.Tag)    'Номер строки в сообщениях.
        StatusMessages.Show2()       'Просмотр сообщения.
        Cancel_Button.Text = StatusMessages.Value2

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        TextBox1.BackColor = System.Drawing.Color.White
    End Sub
End Class
End Namespace
