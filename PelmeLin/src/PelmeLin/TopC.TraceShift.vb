' Sets up a trace-export dialog and writes a vertically shifted copy of a binary trace file. The
' load handler fills the controls from the shared EncoderState and AppSettings3 values. It fetches
' each localized text through StatusMessages, then shows the form. ExportWaveform reads each
' fixed-size trace from EncoderState.WorkFilePath and moves its samples down by an amount set by
' that trace's _levelValues entry against _currentLevel. It writes the longer traces to a
' temporary file. It uses _currentLevel, _minAltitude and _levelValues as they are when called,
' and ends by rescaling TimeRangeNs and calling SaveResults.
Imports System.Math
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class TopC
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Despite its name, this runs on the form's Load event. The form stays hidden while the
    ''' controls are filled and becomes visible only at the end.
    ''' </summary>
    Private Sub OnMdiChildActivate(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        ' The GPS state is read from the text of the active MainForm's label. Any other text
        ' leaves IsReady as it was.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            If DirectCast(EncoderState.ActiveScanForm, MainForm).lblUSEGPS.Text = "GPS STOPPED" Then AppSettings3.IsReady = False
            If DirectCast(EncoderState.ActiveScanForm, MainForm).lblUSEGPS.Text = "GPS RUNNING" Then AppSettings3.IsReady = True
        End If
        ' Sets Italian as the default culture for the application's threads.
        Dim newCulture As New System.Globalization.CultureInfo("it-IT")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = newCulture


        Me.Visible = False
        Label2.Text = CStr(EncoderState.Factor15)
        ' Each StatusMessages lookup takes three steps: set StatusText to a code, call Show2, then
        ' read the text from Value2.
        StatusMessages.StatusText = "10222"
        StatusMessages.Show2()
        Text = StatusMessages.Value2
        UpdateControlTexts()
        lblFName.Text = "\" + My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        ' RadioButton2 is enabled and checked only when Flag07 and IsReady are both already true
        ' on entry.
        If EncoderState.Flag07 = True Then
            If AppSettings3.IsReady = True Then
                RadioButton2.Enabled = True
                RadioButton2.Checked = True
            End If
        End If

        ' Clearing first means the combo holds just the three options added below.
        IntervalCombo.Items.Clear()

        StatusMessages.StatusText = "10252"
        StatusMessages.Show2()
        _inputFileName = StatusMessages.Value2
        StatusMessages.StatusText = "10283"
        StatusMessages.Show2()
        _optionTwo = StatusMessages.Value2
        StatusMessages.StatusText = "10292"
        StatusMessages.Show2()
        _optionThree = StatusMessages.Value2
        Dim i2 As Integer = IntervalCombo.Items.Add(_inputFileName)
        Dim i3 As Integer = IntervalCombo.Items.Add(_optionTwo)
        Dim i4 As Integer = IntervalCombo.Items.Add(_optionThree)
        ' Short74 picks the shown option by index 0, 1 or 2. Any other value leaves the combo text
        ' unchanged.
        If EncoderState.Short74 = 0 Then IntervalCombo.Text = _inputFileName
        If EncoderState.Short74 = 1 Then IntervalCombo.Text = _optionTwo
        If EncoderState.Short74 = 2 Then IntervalCombo.Text = _optionThree

        ' OK can be used only when RadioButton1 is not checked at load.
        If RadioButton1.Checked = True Then
            OK_Button.Enabled = False
        Else
            OK_Button.Enabled = True
        End If
        Button1.Enabled = True
        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Value = 0
        Dim appoggio As Long
        ' Factor15 is scaled by 100, or by only 10 from 50 upward, before dividing by SampleCount.
        ' Factor15 = 60 and SampleCount = 512 give 600 / 512 = 1.17, so the count is 2 + 1 = 3.
        appoggio = CLng(EncoderState.Factor15 * 100)
        If EncoderState.Factor15 >= 50 Then appoggio = CLng(EncoderState.Factor15 * 10)
        Dim sngval As Single = CSng(appoggio / EncoderState.SampleCount)
        ' For example, Factor15 = 20 and SampleCount = 512 give 2000 / 512 = 3.906, which becomes 4 + 1
        ' = 5.
        _channelCount = CShort(Ceiling(sngval / 1) + 1)
        ' Each listed character is removed from newstr while the tests look at the unchanged ss.
        ' This gives the same result, since a character missing from ss is also missing from
        ' newstr.
        Dim ss As String = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Dim newstr As String = ss
        If ss.Contains("B") Then
            newstr = Replace(newstr, "B", "")
            EncoderState.Flag07 = True
        End If
        If ss.Contains("C") Then
            newstr = Replace(newstr, "C", "")
            EncoderState.Flag07 = True
        End If
        If ss.Contains("(") Then newstr = Replace(newstr, "(", "")
        If ss.Contains(")") Then newstr = Replace(newstr, ")", "")
        If ss.Contains("[") Then newstr = Replace(newstr, "[", "")
        If ss.Contains("]") Then newstr = Replace(newstr, "]", "")
        If ss.Contains("{") Then newstr = Replace(newstr, "{", "")
        If ss.Contains("}") Then newstr = Replace(newstr, "}", "")
        If ss.Contains("_") Then newstr = Replace(newstr, "_", "")
        If ss.Contains("<") Then newstr = Replace(newstr, "<", "")
        If ss.Contains(">") Then newstr = Replace(newstr, ">", "")
        If ss.Contains("!") Then newstr = Replace(newstr, "!", "")
        If ss.Contains("#") Then newstr = Replace(newstr, "#", "")
        If ss.Contains("£") Then newstr = Replace(newstr, "£", "")
        If ss.Contains("$") Then newstr = Replace(newstr, "$", "")
        If ss.Contains("%") Then newstr = Replace(newstr, "%", "")
        If ss.Contains("&") Then newstr = Replace(newstr, "&", "")
        If ss.Contains("à") Then newstr = Replace(newstr, "à", "")

        EncoderState.Flag07 = True
        ' The literal text "10301" is appended to the cleaned name before it is shown in TextBox2.
        ss = newstr + "10301"
        TextBox2.Text = ss
        Me.Visible = True

    End Sub

    ''' <summary>
    ''' Builds the shifted copy in a temporary file, one trace at a time, and only reads the input
    ''' file.
    ''' </summary>
    Private Sub ExportWaveform()
        ' From here on, a failing statement is skipped and execution goes on with the next one.
        ' Only a failed open of the input file or a failed trace stops the export (checked below).
        On Error Resume Next
        _defaultFileName = My.Computer.FileSystem.GetTempFileName
        Dim LenFileFinale As Long
        Dim LenCountinuous As Long
        Dim ValOut As Single
        Dim int4 As Integer
        Dim int2 As Integer
        Dim int As Integer
        Dim gapint As Single
        Dim ValIn As Single
        Dim sngout() As Single
        Dim sngtemp() As Single
        Dim ss As String
        'Verifica se non ho più di 20 m di elevazione tra a e b 
        Dim sng As Double
        ' sng is the level span to cover. When it exceeds Factor15, the user sees the ratio,
        ' rounded to a whole number by the "#" format, and Cancel closes the form before any
        ' output is opened.
        sng = _currentLevel - _minAltitude
        If sng > EncoderState.Factor15 Then
            Dim satSing As Single = CSng(Format(sng / EncoderState.Factor15, "#"))
            StatusMessages.StatusText = "10312"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = "10529"
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            StatusMessages.StatusText = "10530"
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2
            ss = StatusMessages.PreviousMessage + " " + CStr(satSing) + " " + StatusMessages.LastMessage + " " + StatusMessages.Code
            If MsgBox(ss, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Me.Close()
                Exit Sub
            End If
        End If
        ' The time window and the sample count grow by the same ratio sng / Factor15. For example,
        ' SampleCount = 500, sng = 3 and Factor15 = 20 add 0.15 of TimeRangeNs and 75 samples,
        ' giving 575.
        Dim DeltaMisD As Double = (sng * EncoderState.TimeRangeNs) / EncoderState.Factor15
        '
        _currentTime = EncoderState.TimeRangeNs + DeltaMisD
        _sampleCount = EncoderState.SampleCount + (EncoderState.SampleCount * sng) / EncoderState.Factor15
        ' The length is rounded up to the next multiple of 4 by adding 1 at a time, at most 21
        ' times, so 575 becomes 576.
        If Fix(_sampleCount / 4) <> (_sampleCount / 4) Then
            For int = 0 To 20
                _sampleCount = _sampleCount + 1
                If (_sampleCount / 4) = Fix(_sampleCount / 4) Then Exit For
            Next
        End If
        gapint = 0.3 * _currentTime / 2
        ' sngout has 10 spare slots beyond _sampleCount, because Array.Copy below writes Col
        ' values starting at the shift.
        LenCountinuous = _sampleCount + 10
        ReDim sngout(LenCountinuous)
        Dim Col As Integer = CInt(EncoderState.SampleCount)
        Dim inttempo As Integer = CInt(EncoderState.SampleCount - 1)
        ' sngtemp holds one whole input trace of SampleCount + 4 singles, indices 0 to SampleCount
        ' + 3.
        Dim lentemp As Short = CShort(EncoderState.SampleCount + 4 - 1)
        ReDim sngtemp(lentemp)
        _outputStream = File.OpenWrite(_defaultFileName) 'Open a file for writing.
        EncoderState.Text59 = _defaultFileName
        PrBar.Minimum = 0
        PrBar.Maximum = EncoderState.TotalTraceCount
        PrBar.Value = 0
        StatusMessages.StatusText = "10531"
        StatusMessages.Show2()
        Label1.Text = StatusMessages.Value2
        'Apre il file in readmode su cui effettuare l'estrapolazione delle lunghezze
        Dim l As Integer = FreeFile()
        Err.Clear()
        If File.Exists(EncoderState.WorkFilePath) Then FileOpen(l, EncoderState.WorkFilePath, OpenMode.Binary) Else Err.Raise(53)
        If Err.Number <> 0 Then
            _outputStream.Close()
            MsgBox(Err.Description)
            Exit Sub
        End If
        EncoderState.TraceFileLength = LOF(l)
        ' calcolo il numero massimo possibile di ciclo esterno
        Dim intCicloEnterno As Integer = CInt(EncoderState.SampleCount - 5)
        PrBar.Maximum = EncoderState.TotalTraceCount + 1
        PrBar.Minimum = 0
        PrBar.Value = 0
        PrBar.Visible = True
        For j As Long = 1 To EncoderState.TotalTraceCount
            ' An error left by the previous trace, such as one from Array.Copy, ends the loop
            ' here.
            If Err.Number <> 0 Then Exit For

            System.Windows.Forms.Application.DoEvents()
            ' ReDim without Preserve zeroes sngout. Every sample before the shift therefore starts
            ' at 0 for each trace.
            ReDim sngout(LenCountinuous)
            PrBar.Value = CInt(j)
            ' Each input trace is SampleCount + 4 singles, so 4 * (SampleCount + 4) bytes, and FileGet
            ' counts from byte 1. For example, SampleCount = 512 gives 2064 bytes per trace, and trace
            ' 3 starts at byte 4129.
            LenFileFinale = (j - 1) * (EncoderState.SampleCount + 4) * 4 + 1
            ' A trace that would run past the end of the file ends the loop with no error. The
            ' traces already written are still saved.
            If LenFileFinale + (EncoderState.SampleCount + 4) * 4 - 1 > LOF(l) Then
                Exit For
            End If
            FileGet(l, sngtemp, LenFileFinale) ' leggo le linee del file BINARY
            ' _levelValues is indexed from 1, matching j.
            Dim newvaltopd2 As Double = _levelValues(CInt(j))
            PrBar.Value = CInt(j)
            'qui: calcola il delta tra la quota di partenza e quella di arrivo
            ValOut = CSng(_currentLevel - newvaltopd2)
            SignalBuffers.RepeatCount = CInt(ValOut * Col / EncoderState.Factor15)
            intCicloEnterno = _sampleCount - SignalBuffers.RepeatCount ' calcola la corretta lunghezza della linea
            ' Input values 1 to SampleCount move to start at the shift, while element 0 is kept at
            ' index 0.
            Array.Copy(sngtemp, 1, sngout, SignalBuffers.RepeatCount, Col)
            sngout(0) = sngtemp(0)
            ' Each value is written as the 4 bytes from BitConverter, in the machine's byte order.
            For int1 = 0 To _sampleCount - 1
                ValIn = sngout(int1)
                _byteBuffer = System.BitConverter.GetBytes(ValIn)
                _byteIndex = 0
                Do While _byteIndex < 4
                    _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
                    _byteIndex = _byteIndex + 1
                Loop
            Next int1
            ' Input values SampleCount to SampleCount + 2 follow the samples unshifted, and a 0
            ' replaces the last one. Every output trace is therefore _sampleCount + 4 singles, 580
            ' in the example.
            ValIn = sngtemp(CInt(EncoderState.SampleCount))
            _byteBuffer = System.BitConverter.GetBytes(ValIn)
            _byteIndex = 0
            Do While _byteIndex < 4
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
                _byteIndex = _byteIndex + 1
            Loop
            int4 = CInt(EncoderState.SampleCount + 1)
            ValIn = sngtemp(int4)
            _byteBuffer = System.BitConverter.GetBytes(ValIn)
            _byteIndex = 0
            Do While _byteIndex < 4
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
                _byteIndex = _byteIndex + 1
            Loop
            int2 = CInt(EncoderState.SampleCount + 2)
            ValIn = sngtemp(int2)
            _byteBuffer = System.BitConverter.GetBytes(ValIn)
            _byteIndex = 0
            Do While _byteIndex < 4
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
                _byteIndex = _byteIndex + 1
            Loop
            ValIn = 0
            _byteBuffer = System.BitConverter.GetBytes(ValIn)
            _byteIndex = 0
            Do While _byteIndex < 4
                _outputStream.WriteByte(_byteBuffer(CInt(_byteIndex)))
                _byteIndex = _byteIndex + 1
            Loop
        Next j
        ' A trace that fails, such as one whose shift is out of range, stops the export: the error
        ' is shown and nothing is saved.
        If Err.Number <> 0 Then
            _outputStream.Close()
            FileClose(l)
            MsgBox(Err.Description)
            Exit Sub
        End If
        ' The time window is scaled to the new trace length, for example TimeRangeNs * 592 / 512.
        EncoderState.TimeRangeNs = _sampleCount * EncoderState.TimeRangeNs / Col
        ' After rounding to 576, TimeRangeNs grows by 576 / 500 = 1.152, slightly more than the
        ' 1.15 used for _currentTime. Closing the stream before SaveResults flushes every written
        ' byte to the temporary file.
        _outputStream.Close()
        FileClose(l)
        Call SaveResults()
    End Sub
End Class
End Namespace
