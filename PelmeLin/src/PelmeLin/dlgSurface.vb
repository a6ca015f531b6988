' Builds a shifted copy of a binary trace file in which each trace starts where its signal first
' reaches one tenth of its own peak or trough. The input is read as records of SampleCount + 4
' Singles, and each output record holds the shifted samples, the next three values of the input
' record and a trailing zero, written to a new temporary file. Loading the form opens the main
' form's work file on NumF and starts Timer1, whose tick runs MA once; MAstat runs MA directly
' with the form hidden. MA closes both files, then hands the new file to the main form, to dlgBath
' or to the dialog's caller, depending on the RunFlags.
Imports System.Globalization
Imports System.IO
Imports App


Namespace PelmeLin
Public Class dlgSurface
    Private outfile As FileStream
    Private bFloatToByte() As Byte
    Private lB As Long
    ''' <summary>
    ''' File number taken when the form is created; Load opens the work file on it, MA reads every
    ''' record through it and closes it when done.
    ''' </summary>
    Dim NumF As Integer = FreeFile()


    ''' <summary>
    ''' For each control whose Tag contains "27", replaces its text with the string StatusMessages
    ''' returns for that tag; On Error Resume Next lets a failing statement be passed over without
    ''' stopping the loop.
    ''' </summary>
    Private Sub SelectLangyage()
        Dim cntrl As Control
        Dim sTag As String
        For Each cntrl In Me.Controls
            On Error Resume Next
            sTag = CStr(cntrl.Tag)
            If sTag = vbNullString Then GoTo Nxt
            If sTag.Contains("27") Then
                StatusMessages.StatusText = CStr(cntrl.Tag)
                StatusMessages.Show2()
                cntrl.Text = StatusMessages.Value2
            End If
Nxt:
        Next

    End Sub


    ''' <summary>
    ''' Sets the progress range from the trace count known before MA recounts it. Processing starts
    ''' through Timer1 rather than here, so it runs after Load returns; if the active scan form is
    ''' not a MainForm, no file is opened and the timer stays off.
    ''' </summary>
    Private Sub dlgMA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)

        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount

        PrBar.Value = 0
        '----------------------------------
        StatusMessages.StatusText = "1412"
        StatusMessages.Show2()
        Text = StatusMessages.Value2
        '----------------------------------
        Dim ci As CultureInfo = New CultureInfo("en-US")
        CultureInfo.DefaultThreadCurrentCulture = ci
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim f As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            EncoderState.WorkFilePath = f.lblTempF.Text
            FileOpen(NumF, EncoderState.WorkFilePath, OpenMode.Binary)
            Timer1.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unless IsCancelled is set, IsInteractive keeps MA away from the progress bar and sends it,
    ''' when SuppressResult is clear, into the branch that updates the main form and closes. Timer1
    ''' is stopped so a pending tick cannot start a second pass.
    ''' </summary>
    Public Sub MAstat()

        If RunFlags.IsCancelled = False Then RunFlags.IsInteractive = True
        Timer1.Enabled = False
        Me.Visible = False

        MA()

    End Sub

    Private Sub MA()

        Dim cr As Long
        Dim ik, km, ie, TekPos As Long
        Dim fArrNew(), fArr() As Single
        Dim bSizeBuf As Short


        SignalBuffers.FileTitle = My.Computer.FileSystem.GetTempFileName()
        '-------------------------------------------------------------------------------------------
        'Объявляем короткое название созданного временного файла оз длинного для использования
        'в обоих местах программы 
        Dim sName As String = My.Computer.FileSystem.GetName(SignalBuffers.FileTitle)
        '========
        Dim cSurf As Single
        Dim A1, A2 As Single
        Dim iPoZ, iDal As Integer

        Dim iTmp As Integer
        Dim iSurfTop As Short
        Dim lShift As Long
        Dim TekPosOld As Long
        Dim Razn, Pn As Long
        '========
        Dim lSmp As Integer = CType(EncoderState.SampleCount, Integer)
        Dim ds = lSmp - 1
        ReDim fArrNew(ds)
        bSizeBuf = CShort(EncoderState.SampleCount + 3)
        ' ReDim takes the upper bound, so fArr holds SampleCount + 4 Singles, exactly one record.
        ReDim fArr(bSizeBuf)
        outfile = File.OpenWrite(SignalBuffers.FileTitle)
        EncoderState.Text59 = SignalBuffers.FileTitle
        '----------
        cr = LOF(NumF)
        ' Trace count from the file length. Example: SampleCount = 512 gives 2064-byte records, so a
        ' 206400-byte file holds 100 traces.
        EncoderState.TotalTraceCount = CType(cr / 4 / (EncoderState.SampleCount + 4), Integer)

        ' The progress bar is touched only when neither IsInteractive nor IsCancelled is set; each
        ' update below repeats this test.
        If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then
            PrBar.Minimum = 0
            PrBar.Maximum = EncoderState.TotalTraceCount
            PrBar.Value = 0
        End If

        '===================
        'Поиск максимума функционала
        TekPosOld = 0

        ' Estimates the surface from the first 10 traces only (all of a shorter file); this scan starts at sample 1, while
        ' the min/max search and the per-trace scan start at 3.
        For ik = 1 To Math.Min(10, EncoderState.TotalTraceCount)
            System.Windows.Forms.Application.DoEvents()

            If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then
                PrBar.Value = CType(ik, Integer)
            End If
            ' 1-based byte position of record ik - 1. Example: SampleCount = 512 and ik = 3 give 2
            ' * 516 * 4 + 1 = 4129.
            TekPos = (((ik - 1) * (EncoderState.SampleCount + 4)) * 4) + 1
            FileGet(NumF, fArr, TekPos)
            ' The start values clamp the search, so the maximum is never below -1000 and the
            ' minimum never above 1000; values are rounded to Integer when stored, so A1 and A2
            ' are one tenth of these rounded extremes.
            iPoZ = -1000
            iDal = 1000
            For ie = 3 To EncoderState.SampleCount - 1
                If fArr(ie) >= iPoZ Then iPoZ = CType(fArr(ie), Integer)
                If fArr(ie) <= iDal Then iDal = CType(fArr(ie), Integer)
            Next ie
            A1 = CSng(iPoZ / 10)
            A2 = CSng(iDal / 10)
            For ie = 1 To EncoderState.SampleCount - 1
                ' A trace adds SampleCount - Pn for its first qualifying sample; a trace with no
                ' such sample adds nothing to TekPosOld.
                If fArr(ie) >= A1 Or fArr(ie) <= A2 Then
                    Pn = ie
                    Razn = EncoderState.SampleCount - Pn
                    TekPosOld = TekPosOld + Razn
                    Exit For
                End If
            Next ie
        Next ik
        ' Average crossing index over those traces. Example: SampleCount = 512 and a summed Razn of
        ' 4720 give iSurfTop = 40.
        iSurfTop = CShort(EncoderState.SampleCount - (TekPosOld / 10))
        lShift = EncoderState.SampleCount - iSurfTop
        ' Rounds lShift down to a multiple of 4. Example: 470 gives Fix(117.5) * 4 = 468, while
        ' 472 is left as it is.
        If Not (lShift / 4 = Fix(lShift / 4)) Then lShift = CLng(Fix(lShift / 4) * 4)

        ' Runs up to TotalTraceCount inclusive; the length check below stops at the last complete
        ' record, so a partial trailing record is never copied.
        For km = 0 To EncoderState.TotalTraceCount

            System.Windows.Forms.Application.DoEvents()
            If RunFlags.IsInteractive = False And RunFlags.IsCancelled = False Then
                PrBar.Value = CType(km, Integer)
            End If

            ' Reallocating zeroes fArrNew, so samples past Razn are zero rather than left over
            ' from the previous trace.
            ReDim fArrNew(ds)
            ' Each record is SampleCount + 4 Singles of 4 bytes, and FileGet positions are 1-based,
            ' hence the + 1. The length check ends the loop before a read would pass the end of
            ' the file.
            TekPos = ((km * (EncoderState.SampleCount + 4)) * 4) + 1
            'Определим попадание заадидтм
            If TekPos + ((EncoderState.SampleCount + 4) * 4) - 1 > LOF(NumF) Then Exit For

            FileGet(NumF, fArr, TekPos)
            iPoZ = -1000
            iDal = 1000
            'Определение минимального и максимального значения давления в трассе:
            For ie = 3 To EncoderState.SampleCount - 1
                If fArr(ie) >= iPoZ Then iPoZ = CType(fArr(ie), Integer)
                If fArr(ie) <= iDal Then iDal = CType(fArr(ie), Integer)
            Next ie
            A1 = CSng(iPoZ / 10)
            A2 = CSng(iDal / 10)
            ' Определим в какую сторону имеем срабатывание функционала
            ' Здесь где минимум 
            'Определим номер первого нарушения функционала сверху
            For ie = 3 To EncoderState.SampleCount - 1
                If fArr(ie) >= A1 Or fArr(ie) <= A2 Then
                    Pn = ie
                    Razn = EncoderState.SampleCount - Pn - 2
                    Exit For
                End If
            Next ie
            ' The first output sample takes the record's element 0 instead of the crossing value,
            ' because the copy below starts at index Pn.
            fArr(Pn) = fArr(0)
            ' Shifts the trace up by Pn samples. Example: SampleCount = 512 and Pn = 40 give Razn =
            ' 470, so fArr(40..509) lands in fArrNew(0..469) and fArrNew(470..511) stay zero.
            Array.Copy(fArr, Pn, fArrNew, 0, Razn)

            ' Each Single goes out as the four bytes BitConverter returns, in the machine's byte
            ' order, one WriteByte call per byte.
            For iD As Integer = 0 To CInt(EncoderState.SampleCount - 1)
                cSurf = CType(fArrNew(iD), Single)
                bFloatToByte = BitConverter.GetBytes(cSurf)
                lB = 0
                Do
                    outfile.WriteByte(bFloatToByte(lB))
                    lB = lB + 1
                Loop While lB <= 3
            Next iD
            '==========================================================
            'Сформироавали трассу
            'Здесь страшный вопрос однако с координатами маркеров
            'Копируем метки в груз
            cSurf = fArr(EncoderState.SampleCount)
            ' Elements SampleCount to SampleCount + 2 of the input record are copied unchanged,
            ' then a zero takes the place of the fourth, so output records keep the SampleCount +
            ' 4 layout that the recount below relies on.
            bFloatToByte = BitConverter.GetBytes(cSurf)
            lB = 0
            Do
                outfile.WriteByte(bFloatToByte(lB))
                lB = lB + 1
            Loop While lB <= 3

            iTmp = EncoderState.SampleCount + 1
            cSurf = fArr(iTmp)
            bFloatToByte = BitConverter.GetBytes(cSurf)
            lB = 0
            Do
                outfile.WriteByte(bFloatToByte(lB))
                lB = lB + 1
            Loop While lB <= 3

            iTmp = EncoderState.SampleCount + 2
            cSurf = fArr(iTmp)
            bFloatToByte = BitConverter.GetBytes(cSurf)
            lB = 0
            Do
                outfile.WriteByte(bFloatToByte(lB))
                lB = lB + 1
            Loop While lB <= 3

            cSurf = 0
            bFloatToByte = BitConverter.GetBytes(cSurf)
            lB = 0
            Do
                outfile.WriteByte(bFloatToByte(lB))
                lB = lB + 1
            Loop While lB <= 3

        Next km
        '======================
        outfile.Close()
        SignalBuffers.IsPaused = False
        ' Both files are closed before the new file is reopened below to measure it, and the
        ' arrays shrink to a single element.
        FileClose(NumF)
        ReDim fArr(0)
        ReDim fArrNew(0)

        '====================
        If RunFlags.IsInteractive And Not RunFlags.SuppressResult Then
            ' Points WorkFilePath at the new file, updates the main form's labels and closes. Exit
            ' Sub skips everything below, so this path never sets DialogResult to OK, and it exits
            ' even when the active form is not a MainForm.
            If Not RunFlags.SuppressResult Then
                'Рисуем поверхность рассчитанного файла сглаживания
                If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                    Dim f As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                    EncoderState.WorkFilePath = SignalBuffers.FileTitle
                    f.lblSampl.Text = CStr(EncoderState.SampleCount)
                    ' Format pads to four digits, so a range of 75 shows as 0075.
                    EncoderState.TimeRangeNs = EncoderState.SampleCount * EncoderState.TimeRangeNs / lSmp
                    f.lblRange.Text = Format(EncoderState.TimeRangeNs, "0000")
                    Me.Cursor = Cursors.Default
                    Me.Close()
                End If
                Exit Sub
            End If
        End If

        '=========================================
        If RunFlags.IsCancelled = True Then
            ' When cancelled, the new file becomes the work file, and its path is shown on dlgBath
            ' rather than on the main form.
            EncoderState.WorkFilePath = SignalBuffers.FileTitle
            EncoderState.TimeRangeNs = EncoderState.SampleCount * EncoderState.TimeRangeNs / (lSmp)      'Здесь полная ширина трассы
            My.Forms.dlgBath.Label1.Text = EncoderState.WorkFilePath
        End If
        '=========================================
        If RunFlags.IsCancelled = False Then
            ' The written file is opened only to read its length, and the trace count is
            ' recomputed from it before the scan lists and the labels are refreshed.
            If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                SignalBuffers.IsValid = False
                Dim f As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
                EncoderState.Text59 = SignalBuffers.FileTitle
                RuntimeState.CurrentSampleName = ""
                Dim iFile As Integer = FreeFile()
                FileOpen(iFile, EncoderState.Text59, OpenMode.Binary)
                EncoderState.TraceFileLength = LOF(iFile)
                FileClose(iFile)
                ' Recounted from the written file, whose records keep the SampleCount + 4 layout.
                EncoderState.TotalTraceCount = CType(EncoderState.TraceFileLength / 4 / (EncoderState.SampleCount + 4), Integer)
                EncoderState.Int04 = CInt(f.lblEnd.Text)
                ScanListUpdater.UpdateScanLists()
                f.Cursor = Cursors.Default
                f.lblSampl.Text = CStr(EncoderState.SampleCount)
                EncoderState.TimeRangeNs = EncoderState.SampleCount * EncoderState.TimeRangeNs / lSmp
                f.lblRange.Text = Format(EncoderState.TimeRangeNs, "0000")
                f.lblTempF.Text = SignalBuffers.FileTitle
                f.lblSurf.Text = ""
                'Номер реализации поверхности f..................
                f.GetValue()

                '-----------------------------------------
                EncoderState.WorkFilePath = f.lblTempF.Text
                ' By this point WorkFilePath holds the new file's path, read back from lblTempF
                ' after it was set above. The palette path is also set before the redraw and
                ' recalculation calls that follow.
                EncoderState.WorkFilePath = EncoderState.WorkFilePath
                EncoderState.ActivePaletteFilePath = f.lblPalette.Text
                f.RedrawPalBMP()
                f.REDRAW_B()
                f.RedrawAscan_Processing()
                f.CalculateTimeRange()
                f.CalculateDapthValue()
                f.RecalculateDepth()
                f.CalluppdateRuller()
                SignalBuffers.IsPaused = False
            End If
        End If
        SignalBuffers.IsLooped = False
        ' When Macro_Params is set, the step is recorded as a line in the MDI parent's macro list.
        If RunFlags.Macro_Params Then
            My.Forms.MDIParent1.lstMacro.Items.Add(Chr(34) & "pipette)0);")
        End If
        Me.Cursor = Cursors.Default
        ' Only paths that did not exit early above reach this point and return OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' The timer is stopped first so that another tick cannot start MA again while MA pumps
    ''' messages through DoEvents.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        MA()
    End Sub

    Private Sub dlgMA_Shown(sender As Object, e As EventArgs)
        MA()
    End Sub

End Class
End Namespace
