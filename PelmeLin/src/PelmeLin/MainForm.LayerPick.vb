' Picks a point on the waterfall display and links successive picks into a straight line across
' traces, and also manages the font and the label controls used for marking. LoadWaveFile reads
' one trace record from the temporary binary file, turns the mouse height into a sample index,
' moves the value to a nearby peak or trough, and leaves that index in _channelHead. CallEditLAyer
' must run after it: it draws a line from the previous pick (RuntimeOptions.Latency and Period) to
' the new one, and then stores the new pick as the start of the next segment. ApplyFontStyle
' builds DrawState.LabelFont from the parent form's Bold and Italic buttons, and DeleteLabels
' removes controls from picWattefall.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Labels for HiperboleLineS : "

    Private Sub LoadWaveFile()
        Dim i As Integer
        Dim ii As Integer
        Dim d As Long
        Dim max1 As Long
        Dim sw As Single
        Dim nx As Single
        Dim T As Short
        Dim NFile As Integer

        NFile = FreeFile()

        ReDim _sweepValues(_sampleCount + 4)

        ' Records lie (_sampleCount + 4) * 4 bytes apart, and the + 1 gives the 1-based position
        ' that FileGet expects, so record 0 starts at byte 1.
        EncoderState.Long12 = SignalBuffers.ElapsedSamples * ((_sampleCount + 4) * 4) + 1

        FileOpen(NFile, _tempFilePath, OpenMode.Binary)
        FileGet(NFile, _sweepValues, EncoderState.Long12)

        ' Scales the mouse height to the index range, for example Y 100 on a 256-pixel picture
        ' with a range of 512 gives index 200.
        _channelSpare = EncoderState.WaterfallMouseY * (MaxIndex - MinIndex) / Me.picWattefall.Height

        _currentValue2 = _sweepValues(_channelSpare)
        RuntimeOptions.Retries = _channelSpare

        If _currentValue2 > 0 Then

            ' For a positive value, the scan walks forward to the first sample whose successor is
            ' smaller and takes that local peak. A value of exactly zero enters neither branch and
            ' leaves the label unchanged.
            For i = _channelSpare To EncoderState.SampleCount - 1
                ii = i + 1
                If _sweepValues(ii) - _sweepValues(i) < 0 Then
                    _currentValue2 = _sweepValues(i)
                    Exit For
                End If
            Next
            lblAmpVal.Text = _currentValue2
        End If

        If _currentValue2 < 0 Then
            Dim q As Boolean = False

            ' For a negative value, the scan walks backward while samples stay negative and looks
            ' for one lying below its predecessor.
            For i = _channelSpare To 2 Step -1
                ii = i - 1
                If _sweepValues(i) >= 0 Then Exit For
                If _sweepValues(i) - _sweepValues(ii) < 0 Then
                    _currentValue2 = _sweepValues(i)
                    lblAmpVal.Text = _currentValue2
                    q = True
                    Exit For
                Else
                    lblAmpVal.Text = _currentValue2

                End If
            Next
            If q = True Then
            Else
                ' If the backward scan found nothing, the scan goes forward to the first sample
                ' whose successor is larger, which is the trough ahead.
                For i = _channelSpare To _sampleCount - 1
                    ii = i + 1
                    If _sweepValues(i) - _sweepValues(ii) < 0 Then
                        _currentValue2 = _sweepValues(i)
                        q = True
                        Exit For
                    End If
                Next
                lblAmpVal.Text = _currentValue2

            End If
        End If

        max1 = -32000
        sw = 0
        ' The strict > keeps the first index of equal maxima, and samples near either end are
        ' excluded.
        For i = 3 To _sampleCount - 2
            If _sweepValues(i) > max1 Then
                sw = i
                max1 = _sweepValues(i)
            End If
        Next

        If sw <> 0 Then

            For i = sw To 1 Step -1
                T = i - 1
                If _sweepValues(i) - _sweepValues((T)) < 0 Then
                    nx = i
                    Exit For
                End If
            Next

        End If

        _channelHead = _channelSpare
        lblSelectedSamp.Text = _channelHead
        _markerAlpha = _currentValue2
        If EncoderState.SampleBitDepth = 8 Then
            ' For 8-bit data the value is rescaled, for example 64 with _amplitudeScale 100 gives
            ' 64 * 100 / 127 ≈ 50.4, which is stored as 50.
            d = _currentValue2 * _amplitudeScale / 127
        Else
            d = _currentValue2
        End If
        FileClose(NFile)

        RuntimeOptions.Elapsed = SignalBuffers.ElapsedSamples
    End Sub

    Private Sub ApplyFontStyle()
        Dim newStyle As FontStyle
        On Error GoTo L0
        ' The four checks cover every combination of the two buttons, so newStyle is always set
        ' before the Font is built.
        If Not My.Forms.MDIParent1.btnBold.Checked And Not My.Forms.MDIParent1.btnItalic.Checked Then
            newStyle = FontStyle.Regular
        End If
        If My.Forms.MDIParent1.btnBold.Checked And Not My.Forms.MDIParent1.btnItalic.Checked Then
            newStyle = FontStyle.Bold
        End If
        If Not My.Forms.MDIParent1.btnBold.Checked And My.Forms.MDIParent1.btnItalic.Checked Then
            newStyle = FontStyle.Italic
        End If
        If My.Forms.MDIParent1.btnBold.Checked And My.Forms.MDIParent1.btnItalic.Checked Then
            newStyle = FontStyle.Bold Or FontStyle.Italic
        End If
        DrawState.LabelFont = New Font(DrawState.FontName, DrawState.FontSize, newStyle)
        Exit Sub
' The Font constructor throws when the family lacks the requested style, and the handler then
' switches the buttons to another style. A failure with Italic changes nothing.
L0:
        If newStyle = FontStyle.Regular Then
            My.Forms.MDIParent1.btnBold.Checked = True
            My.Forms.MDIParent1.btnItalic.Checked = False
            DrawState.BoldFlag = 1
            DrawState.LabelFontStyle = FontStyle.Bold
        End If
        If newStyle = FontStyle.Bold Then
            My.Forms.MDIParent1.btnBold.Checked = False
            My.Forms.MDIParent1.btnItalic.Checked = False
            DrawState.BoldFlag = 0
            DrawState.LabelFontStyle = FontStyle.Regular
        End If
    End Sub

    Public Sub CallEditLAyer()
        On Error Resume Next
        Dim lineIndex, offset, column, sampleIndex As Long
        Dim stepCount, position, trace, bufferIndex As Single
        ' The line runs from (Latency - 1, Period) to (ElapsedSamples, _channelHead). For example,
        ' traces 10 to 14 and samples 100 to 120 give span 4 and slope 5, so the columns get 100,
        ' 105, …, 120 plus MinIndex.
        Dim startTrace As Single = RuntimeOptions.Latency - 1
        Dim endTrace As Single = SignalBuffers.ElapsedSamples
        Dim startSample As Single = RuntimeOptions.Period
        Dim endSample As Single = _channelHead
        RuntimeOptions.Window = startTrace
        RuntimeOptions.Epoch = startSample
        Dim slope, span, baseSample As Single
        Dim fileNumber As Integer = FreeFile()
        Dim firstVisible As Long
        ' The view's buffer (_channelValues) starts at record HorizontalScroll.Value - 1, or at
        ' record 0 when every trace fits in the window.
        If _sampleCount3 < _windowSize Then
            firstVisible = 0
        Else
            firstVisible = Math.Max(HorizontalScroll.Value - 1, 0)
        End If
        Dim bufferSize As Short = EncoderState.SampleCount + 4
        ReDim _sweepValues(bufferSize)
        FileOpen(fileNumber, EncoderState.WorkFilePath, OpenMode.Binary)
        For lineIndex = startTrace To endTrace
            span = endTrace - startTrace
            ' A span of 1 or less writes nothing.
            If span > 1 Then
                slope = (endSample - startSample) / span
                baseSample = startSample
                stepCount = 0
                offset = 0
                For column = startTrace To endTrace
                    position = baseSample + slope * stepCount
                    trace = startTrace + offset
                    RuntimeOptions.Matrix(RuntimeOptions.Height, column) = position + MinIndex
                    sampleIndex = RuntimeOptions.Matrix(RuntimeOptions.Height, column)
                    ' The column is taken relative to the buffer's first record and multiplied by
                    ' the record stride; the sample is the record's value at that index, as mode 1
                    ' reads it.
                    bufferIndex = Fix(column - firstVisible) * (_sampleCount + 4) + sampleIndex
                    RuntimeOptions.Grid(RuntimeOptions.Height, column) = _channelValues(bufferIndex)
                    stepCount += 1
                Next
            End If
        Next
        FileClose(fileNumber)
        RuntimeOptions.Lifetime += 1
        ' Adds the trace of this pick to the growing history and keeps earlier entries. Latency
        ' and Period then become the start of the next segment.
        ReDim Preserve RuntimeOptions.Histogram(RuntimeOptions.Lifetime)
        RuntimeOptions.Histogram(RuntimeOptions.Lifetime) = SignalBuffers.ElapsedSamples
        RuntimeOptions.Latency = SignalBuffers.ElapsedSamples
        RuntimeOptions.Period = _channelHead
        picWattefall.Refresh()
    End Sub

    Public Sub DeleteLabels()
        On Error Resume Next
        Dim ii, n, NumbLabels As Short

        For ii = 0 To HyperbolaState.LastIndex
            NumbLabels = picWattefall.Controls.Count

            ' RemoveAt shifts the later controls down, so each pass removes every other control:
            ' with four controls, A and C go, and the errors at n = 2 and 3 are ignored. Repeating
            ' the pass and the final RemoveAt(0) remove the rest.
            For n = 0 To NumbLabels - 1
                picWattefall.Controls.RemoveAt(n)
            Next n
        Next ii
        picWattefall.Controls.RemoveAt(0)
        ReDim _labelArray(0)
    End Sub

    Public Sub PutLabel()
        On Error Resume Next
        ' Returns at once, so calls have no effect.
        Exit Sub
    End Sub

#End Region

End Class
End Namespace
