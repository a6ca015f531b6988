' Draws and scales the axes of the filter dialog's spectrum plot: a painted dB ruler beside
' FftPictureBox, frequency tick positions along it, and a cursor readout. The Button1 and Button2
' handlers set SignalBuffers.IsInverted, then RecalculateScales turns the txtHP and txtLP values
' into pixel positions and rebuilds the tick arrays through ComputeLinearTicks or ComputeLogTicks,
' and the plot and picGRuller are invalidated afterwards. All scaling reads shared values on
' SignalBuffers (MeanValue, Offset, OverlapCount, FilterOrder), and UpdateFrequencyLabel maps
' _cursorX and _cursorPosition back to MHz and dB. UpdateControlTexts replaces the texts of tagged
' controls with strings looked up through StatusMessages.
Imports App

Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Me.Controls holds only direct children, so GroupBox1's controls need their own loop. A
    ''' control is changed only when its Tag contains the string-table entry 12845. Its Tag is
    ''' passed to StatusMessages as StatusText, and after Show2 its Text becomes Value2.
    ''' </summary>
    Private Sub UpdateControlTexts()
        Dim n As String
        Dim o As Control

        For Each o In Me.Controls
            ' With Resume Next, a failing control is passed over statement by statement instead of
            ' ending the whole update.
            On Error Resume Next
            n = CStr(o.Tag)
            ' A VB String compared with = Nothing is also true for "", so controls with no Tag and
            ' with an empty Tag are both skipped.
            If n = Nothing Then Continue For
            If n.Contains(StringTable.GetString2(12845)) Then
                StatusMessages.StatusText = CStr(o.Tag)
                StatusMessages.Show2()
                o.Text = StatusMessages.Value2
            End If
        Next

        For Each o In GroupBox1.Controls
            On Error Resume Next
            n = CStr(o.Tag)
            If n = Nothing Then Continue For
            If n.Contains(StringTable.GetString2(12845)) Then
                StatusMessages.StatusText = CStr(o.Tag)
                StatusMessages.Show2()
                o.Text = StatusMessages.Value2
            End If
        Next

        StatusMessages.StatusText = StringTable.GetString2(17886)
        StatusMessages.Show2()
        ' PreviousMessage serves as scratch storage for a suffix: the lookup of entry 17886
        ' wrapped between entries 65797 and 65802. It must be built before the Label3 and Label2
        ' lookups overwrite StatusText and Value2, because both labels append it.
        StatusMessages.PreviousMessage = StringTable.GetString2(65797) & StatusMessages.Value2 & StringTable.GetString2(65802)

        StatusMessages.StatusText = CStr(Label3.Tag)
        StatusMessages.Show2()
        Label3.Text = StatusMessages.Value2 & StatusMessages.PreviousMessage

        StatusMessages.StatusText = CStr(Label2.Tag)
        StatusMessages.Show2()
        Label2.Text = StatusMessages.Value2 & StatusMessages.PreviousMessage
    End Sub

    ''' <summary>
    ''' Ticks are drawn leftward from the right edge of picVRuller: 3 px for minor ticks, 6 px at
    ''' each half division and 10 px at each main division. The ruler height follows FftPictureBox
    ''' plus 25 px, and dH is the plot height that bounds the minor ticks.
    ''' </summary>
    Private Sub PaintVerticalRuler(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picVRuller.Paint
        On Error GoTo err_
        Dim G As System.Drawing.Graphics = e.Graphics

        Dim center As Short
        Dim i As Short
        Dim dH As Single
        Dim yR As Single
        Dim ls_Arr() As String
        Dim xR As Single
        Dim x_last As Single
        center = picVRuller.Width - 1
        Dim j As Integer
        Dim y_last As Single
        Dim divisionHeight As Single
        Dim tickStep As Single
        picVRuller.Height = FftPictureBox.Height + 25
        dH = picVRuller.Height - 25


        ' The font and format are rebuilt on every paint, so the previous instances are disposed
        ' first to release their GDI resources.
        If _labelFont IsNot Nothing Then _labelFont.Dispose()
        _labelFont = New Font("Arial", 8, _labelFontStyle)
        If _labelFormat IsNot Nothing Then _labelFormat.Dispose()
        _labelFormat = New StringFormat

        ls_Arr = Split("5 10 50 100 500 1000 5000 10000 50000 100000 100000", ",")
        _labelFormat.Alignment = StringAlignment.Center
        _labelFormat.LineAlignment = StringAlignment.Center

        ' The 10 px line at y 0 is the top main division, and the "%" heading sits in a 20x20 box
        ' at the top left.
        G.DrawLine(Pens.Black, center + 2, 0, center - 10, 0)

        _labelBounds = New Rectangle(0, 0, 20, 20)
        e.Graphics.DrawString("%", _labelFont, Brushes.Black, _labelBounds, _labelFormat)

        ' Pixels per main division of _channelIndex dB. With _channelIndex 10, dH 400 and FilterOrder
        ' 80, that is 50 px. Minor ticks fall every tenth of it, with a longer tick at the fifth.
        divisionHeight = _channelIndex * dH / SignalBuffers.FilterOrder

        tickStep = divisionHeight / 10

        ' Ticks 1 to 4 and 6 to 10 are short and tick 5 is medium, covering the span from 0 down
        ' to the first main division. This loop uses <= instead of <, so a tick that lands exactly
        ' on dH is still drawn.
        For i = 1 To 4


            yR = tickStep * i


            If yR < dH Then
                G.DrawLine(Pens.Black, center, yR, center - 3, yR)

            End If

        Next

        yR = tickStep * 5

        If yR < dH Then

            G.DrawLine(Pens.Black, center, yR, center - 6, yR)

        End If

        For i = 6 To 10

            yR = tickStep * i


            If yR <= dH Then
                G.DrawLine(Pens.Black, center, yR, center - 3, yR)

            End If

        Next

        '===============================================
        ' main division
        '===============================================

        j = 0

        ' _horizontalMarks is reset to one element and grown once per main division, so it ends
        ' with _divisionCount entries. When _divisionCount is 0 the loop does not run and the
        ' array keeps its single zero entry.
        ReDim _horizontalMarks(0)

        For i = 1 To _divisionCount


            ' Labels count downward in steps of _channelIndex. With _channelIndex 10, division 3
            ' is labelled -30.
            xR = -(_channelIndex * i)

            ' Divisions below _channelIndex sit at divisionHeight * i. From i = _channelIndex on
            ' they move up one pixel: with divisionHeight 50, i 3 gives 150, while i 10 gives 499.
            If i < _channelIndex Then

                y_last = divisionHeight * i


            Else

                y_last = divisionHeight * i - 1
                x_last = y_last
            End If

            ReDim Preserve _horizontalMarks(j)

            ' Each stored mark lies one pixel above the line drawn for it.
            _horizontalMarks(j) = y_last - 1

            j += 1

            If y_last < FftPictureBox.Height Then

                G.DrawLine(Pens.Black, center, y_last, center - 10, y_last)

            End If
            _labelBounds = New Rectangle(0, y_last - 10, 20, 20)

            If y_last - 20 < FftPictureBox.Height - 20 Then

                e.Graphics.DrawString(xR, _labelFont, Brushes.Black, _labelBounds, _labelFormat)

            End If
            ' The same 1–4 short, 5 medium, 6–10 short pattern is repeated below every main
            ' division, offset by y_last and clipped at dH.
            For z = 1 To 4

                yR = tickStep * z + y_last


                If yR < dH Then
                    G.DrawLine(Pens.Black, center, yR, center - 3, yR)

                End If

            Next

            yR = tickStep * 5 + y_last

            If yR < dH Then

                G.DrawLine(Pens.Black, center, yR, center - 6, yR)

            End If

            For z = 6 To 10

                yR = tickStep * z + y_last

                If yR < dH Then
                    G.DrawLine(Pens.Black, center, yR, center - 3, yR)

                End If

            Next

        Next

' If painting fails, control jumps here, and whatever was drawn before the error stays on the
' ruler.
err_:


    End Sub

    Private Sub FftPictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FftPictureBox.Click

    End Sub

    Private Sub LinearScaleChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' IsInverted selects linear (True) or log (False) in RecalculateScales and
        ' UpdateFrequencyLabel, so it must be set before recalculating.
        SignalBuffers.IsInverted = True
        ' Invalidate makes FftPictureBox repaint with the newly computed filter positions.
        RecalculateScales()
        Call FftPictureBox.Invalidate()
    End Sub

    Private Sub LogScaleChecked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SignalBuffers.IsInverted = False
        RecalculateScales()
        FftPictureBox.Invalidate()
    End Sub

    Private Sub RecalculateScales()

        ' Empty boxes fall back to 100 for the high pass and 1000 for the low pass before
        ' conversion, so CSng never sees "".
        If txtHP.Text = "" Then txtHP.Text = 100
        If txtLP.Text = "" Then txtLP.Text = 1000
        ' Other text is read as its leading number, as the boxes' own handlers read it.
        If Not IsNumeric(txtHP.Text) Then txtHP.Text = Val(txtHP.Text)
        If Not IsNumeric(txtLP.Text) Then txtLP.Text = Val(txtLP.Text)

        If SignalBuffers.IsInverted = True Then

            ' Linear scale: x = value * Width / MeanValue. 100 with Width 500 and
            ' resolution 1000 gives x 50.
            _highPassX = CSng(txtHP.Text) * FftPictureBox.Width / SignalBuffers.MeanValue

            _lowPassX = CSng(txtLP.Text) * FftPictureBox.Width / SignalBuffers.MeanValue

            ' The cursor is reset and the readout cleared, so a reading taken under the old scale
            ' does not stay on screen.
            _cursorX = 0

            lblFreq.Text = ""

            ComputeLinearTicks()

        Else

            ' Log scale: x = Width * log10(value * 1e6 / Offset) / log10(OverlapCount). With
            ' OverlapCount 1000 and Width 600, a ratio of 10 lands at x 200 and a ratio equal to
            ' OverlapCount lands at the right edge.
            _highPassX = Math.Log10(CSng(txtHP.Text) * 1000000.0 / SignalBuffers.Offset) * (FftPictureBox.Width / Math.Log10(CDbl(SignalBuffers.OverlapCount)))

            _lowPassX = Math.Log10(CSng(txtLP.Text) * 1000000.0 / SignalBuffers.Offset) * (FftPictureBox.Width / Math.Log10(CDbl(SignalBuffers.OverlapCount)))

            _cursorX = 0

            lblFreq.Text = ""
            ComputeLogTicks()

        End If

        ' picGRuller is repainted only after the tick arrays have been rebuilt for the current
        ' scale.
        picGRuller.Invalidate()

    End Sub

    ''' <summary>
    ''' Fills _binFrequencies with evenly spaced pixel positions for the linear axis. Index 0 is
    ''' left at 0, and positions start from index 1.
    ''' </summary>
    Private Sub ComputeLinearTicks()

        Dim i As Integer
        Dim y_avg As Single

        ' The loop runs downward and overwrites on every match, so the smallest multiple of 10
        ' that yields 5 to 10 divisions wins. With MeanValue 1000, both 200 (5) and 100
        ' (10) match and 100 is kept. If nothing matches, the previous step and count stay.
        For i = 10000 To 10 Step -10

            If SignalBuffers.MeanValue / i >= 5 And SignalBuffers.MeanValue / i <= 10 Then

                _frequencyStep = i

                _binCount = CInt(SignalBuffers.MeanValue / i)

            End If

        Next

        ' The array has _binCount + 1 elements, so indexes 1 to _binCount can be filled.
        ReDim _binFrequencies(_binCount)
        ' _binWidth is the pixel width of one _frequencyStep across Width - 2 pixels. With step
        ' 100, MeanValue 1000 and Width 502 it is 100 * 500 / 1000 = 50, which places ticks at 50,
        ' 100 … 500.
        _binWidth = CInt(_frequencyStep * (FftPictureBox.Width - 2) / SignalBuffers.MeanValue)

        For i = 1 To _binCount

            y_avg = i * _binWidth

            _binFrequencies(i) = y_avg

        Next

    End Sub


    ''' <summary>
    ''' Builds three parallel arrays indexed by y_: _binFrequencies holds each mark's pixel x,
    ''' _logPositions holds x / x_pos_inc (the log10 of its ratio to Offset), and _markValues holds
    ''' the number to print. The marks sit at 1–9 times each power of ten of the loop counter j.
    ''' </summary>
    Private Sub ComputeLogTicks()

        Dim i As Single
        Dim j As Long
        Dim y_ As Long
        Dim part As Long
        Dim base As Long

        Dim inc As Double

        Dim y_av As Single
        Dim freq_av As Single
        Dim j_av As Long
        Dim x_pos_inc As Single
        Dim x_axis_end As Long
        Dim x_axis_begin As Long
        Dim k As Long
        Dim count_line_freq_fft_av_log As Long

        Dim tmp_mult As Single

        ' MeanValue scaled by 1e6 picks a band, and each band has its own loop limit inc and step
        ' base. Later, j is multiplied back by 1, 100, 1000 or 10000 to match that band.
        Dim y_logarifmB As Long = CLng(SignalBuffers.MeanValue * 1000000.0)
        x_axis_end = FftPictureBox.Top + FftPictureBox.Height + 10
        x_axis_begin = FftPictureBox.Left
        y_av = 0
        count_line_freq_fft_av_log = 0

        ReDim _binFrequencies(0)
        ReDim _logPositions(0)

        y_ = 0

        x_pos_inc = CSng(FftPictureBox.Width / Math.Log10(CDbl(SignalBuffers.OverlapCount)))


        If y_logarifmB <= 1000000 Then

            inc = y_logarifmB
            base = 1

        End If

        If y_logarifmB <= 10000000 And y_logarifmB > 1000000 Then

            inc = y_logarifmB / 100
            base = 10

        End If

        If y_logarifmB > 10000000 And y_logarifmB <= 1000000000 Then

            inc = y_logarifmB / 1000
            base = 100

        End If

        If y_logarifmB > 1000000000 Then

            inc = y_logarifmB / 10000
            base = 100

        End If

        For j = 0 To inc Step base


            If j >= 1 And j <= 10 Then part = 1

            If j > 10 And j < 20 Then part = 0

            If j >= 20 And j <= 100 Then part = 10

            If j > 100 And j < 200 Then part = 0

            If j >= 200 And j <= 1100 Then part = 100

            If j > 1000 And j < 2000 Then part = 0

            If j >= 2000 And j <= 11000 Then part = 1000

            If j > 10000 And j < 20000 Then part = 0

            If j >= 20000 And j <= 110000 Then part = 10000

            If j > 100000 And j < 200000 Then part = 0

            If j >= 200000 And j <= 1100000 Then part = 100000

            If j > 1000000 And j < 2000000 Then part = 0

            If j >= 2000000 And j <= 11000000 Then part = 1000000

            If j > 10000000 And j < 20000000 Then part = 0


            If part > 0 Then

                i = CSng(j / part)

                ' Only whole multiples of the decade survive. j 40 gives 40 / 10 = 4 and is kept,
                ' while j 35 gives 3.5 and is skipped, which leaves 1, 2 … 9 in every decade.
                If i = Fix(i) Then

                    If y_logarifmB <= 1000000 Then


                        j_av = CLng(Math.Log10(j / SignalBuffers.Offset) * x_pos_inc)

                    End If

                    If y_logarifmB <= 10000000 And y_logarifmB > 1000000 Then


                        j_av = Int(x_pos_inc * Math.Log10(j * 100.0 / SignalBuffers.Offset))

                    End If

                    If y_logarifmB <= 1000000000 And y_logarifmB > 10000000 Then
                        j_av = CLng(Math.Log10(j * 1000.0 / SignalBuffers.Offset) * x_pos_inc)

                    End If
                    If y_logarifmB > 1000000000 Then

                        j_av = CLng(Math.Log10(j * 10000.0 / SignalBuffers.Offset) * x_pos_inc)

                    End If

                    k = CLng(Math.Pow(10, j_av / x_pos_inc))

                    ' A mark at x 0 (ratio 1) or beyond the plot width is dropped, and all three
                    ' arrays grow only for kept marks.
                    If j_av > 0 And j_av <= FftPictureBox.Width Then
                        ReDim Preserve _binFrequencies(y_)
                        _binFrequencies(y_) = j_av

                        ReDim Preserve _logPositions(y_)
                        tmp_mult = j_av / x_pos_inc

                        _logPositions(y_) = tmp_mult

                        ReDim Preserve _markValues(y_)

                        If y_logarifmB <= 1000000 Then

                            freq_av = j

                        End If

                        If y_logarifmB <= 10000000 And y_logarifmB > 1000000 Then

                            freq_av = j * 100.0

                        End If
                        If y_logarifmB > 10000000 And y_logarifmB <= 1000000000 Then

                            freq_av = j * 1000.0

                        End If

                        If y_logarifmB > 1000000000 Then

                            freq_av = j * 10000.0
                        End If

                        ' Values above 1000 are divided by 1000 and values above 1e6 by 1e6, so a
                        ' freq_av of 2e6 is printed as 2.
                        If freq_av <= 1000 Then

                            _markValues(y_) = freq_av

                        End If

                        If freq_av > 1000 And freq_av <= 1000000 Then

                            _markValues(y_) = freq_av * 0.001

                        End If

                        If freq_av > 1000000 Then

                            _markValues(y_) = freq_av * 0.000001

                        End If
                        y_ = y_ + 1

                        count_line_freq_fft_av_log = count_line_freq_fft_av_log + 1
                    End If

                End If

            End If


        Next

    End Sub

    Private Sub UpdateFrequencyLabel()
        Dim cur_freq As Single
        On Error GoTo err_

        ' RecalculateScales and ComputeLogTicks read Offset too. They use whatever value was
        ' last stored here. TimeRangeNs 1000 gives 1 / 1e-6 = 1e6.
        SignalBuffers.Offset = 1 / (EncoderState.TimeRangeNs * 10 ^ -9)
        Dim avmid As Single
        Dim volts As Single
        If SignalBuffers.IsInverted = True Then

            ' Linear inverse of RecalculateScales, plus Offset * 1e-6. With _cursorX 51, MeanValue
            ' 1000, Width 500 and Offset 1e6, the result is 100 + 1 = 101.
            avmid = (_cursorX - 1) * SignalBuffers.MeanValue / FftPictureBox.Width
            cur_freq = avmid + SignalBuffers.Offset * 10 ^ -6

        End If

        If SignalBuffers.IsInverted = False Then
            avmid = (FftPictureBox.Width) / Math.Log10(CDbl(SignalBuffers.OverlapCount))
            ' Inverse of the log mapping in RecalculateScales: x = Width gives
            ' 10^log10(OverlapCount) = OverlapCount, and multiplying by Offset * 1e-6 turns it
            ' into the MHz shown in the label.
            Dim j As Single = 10 ^ (CDbl(_cursorX / avmid))
            cur_freq = j * SignalBuffers.Offset * 10 ^ -6
        End If

        ' dB = y * FilterOrder / Height. Height 400, FilterOrder 80 and y 100 give 20, shown as -20 dB
        ' because y grows downward.
        volts = (_cursorPosition * SignalBuffers.FilterOrder / FftPictureBox.Height)

        ' Rounding through a three-decimal Format and back to Single keeps the dB text short; it
        ' uses the current culture both ways.
        Dim volts1 As Single = CSng(Format(volts, "0.000"))

        lblFreq.Text = Format(cur_freq, "0.000") & " MHz   " & -1 * volts1 & " dB"

        ' The checked radio button receives the readout's formatted frequency string, so the
        ' cursor sets whichever filter edge is being edited.
        If _highPassRadio.Checked Then
            _highPassHz = Format(cur_freq, "0.000")
        End If

        If _lowPassRadio.Checked Then
            _lowPassHz = Format(cur_freq, "0.000")
        End If

        ' The label is right-aligned with the plot's right edge.
        lblFreq.Left = FftPictureBox.Left + FftPictureBox.Width - lblFreq.Width
        lblFreq.Visible = True


' Any error ends the update here, leaving the label and the filter values as they were.
err_:

    End Sub

    ''' <summary>
    ''' A caller waiting on ShowDialog receives DialogResult.OK.
    ''' </summary>
    Private Sub OnOkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub picVRuller_Click(sender As Object, e As EventArgs) Handles picVRuller.Click

    End Sub

End Class
End Namespace
