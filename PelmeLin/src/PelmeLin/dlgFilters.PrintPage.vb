' Prints the filter dialog's exported spectrum image with axes and titles, and positions the
' on-screen cutoff markers. DrawPrintPage runs on each PrintPage event of docToPrint. It reloads
' the image from _exportFileName, fits it inside fixed margins, then draws a vertical ruler, a
' linear or logarithmic horizontal ruler chosen by App.SignalBuffers.IsInverted, and the titles.
' lblX and lblPRINT serve only to measure text widths, so their Text changes while printing.
Imports System.Drawing.Printing

Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form

    Private Sub DrawPrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles docToPrint.PrintPage
        Dim img As Image = Image.FromFile(_exportFileName)
        _hideGuides = False

        Dim lMarge As Integer
        Dim tMarge As Integer

        Dim bPringW As Integer
        Dim bPringH As Integer

        Dim R As Integer
        Dim b As Integer

        Dim bWidth As Long
        Dim bHeight As Long = CLng(_pageSettings.PrintableArea.Height)

        bWidth = CLng(_pageSettings.PrintableArea.Width)

        ' The image width comes from the printable height and its height from the printable width.
        ' With an area of 850 by 1100, bPringW = 1100 - 200 = 900 and bPringH = 850 - 300 = 550.
        lMarge = 100
        tMarge = 150

        bPringW = bHeight - (lMarge * 2)
        bPringH = bWidth - (tMarge * 2)

        R = lMarge + bPringW
        b = bPringH + tMarge
        e.Graphics.DrawImage(img, lMarge, tMarge, bPringW, bPringH)

        Dim j As Integer
        ' This is the spacing between major divisions. For example, _channelIndex 2, bPringH 550
        ' and FilterOrder 10 give 110, and deltaScale then gives ten minor steps of 11.
        Dim Scale As Single = _channelIndex * bPringH / App.SignalBuffers.FilterOrder

        Dim x As Single
        Dim y As Single
        Dim Start As Single
        Dim i As Short

        Dim x0 As Single = lMarge - 2
        e.Graphics.DrawLine(New Pen(Color.Black, 1), x0, tMarge, x0, bPringH + tMarge)
        Dim deltaScale As Single
        deltaScale = Scale / 10

        Dim yFreq As Single
        Dim xRuler As Single
        ' Division j is labelled -_channelIndex * j and is drawn one unit higher once j reaches
        ' _channelIndex. Minor ticks are 3 long and the middle one is 5 long. Ticks that fall
        ' below the image bottom are dropped.
        For j = 0 To _divisionCount - 1
            Start = -_channelIndex * j
            If j < _channelIndex Then
                y = Scale * j + tMarge
            Else
                y = Scale * j + tMarge - 1
            End If

            e.Graphics.DrawLine(New Pen(Color.Black, 1), x0, y, (x0 - 10), y)

            _labelBounds = New Rectangle(x0 - 40, y - 10, 40, 20)

            e.Graphics.DrawString(Start, _labelFont, New SolidBrush(Color.Black), _labelBounds, _labelFormat)

            For i = 1 To 4
                yFreq = deltaScale * i + y

                If yFreq <= bPringH + tMarge Then
                    e.Graphics.DrawLine(New Pen(Color.Black, 1), x0, yFreq, (x0 - 3), yFreq)
                End If
            Next

            yFreq = deltaScale * 5 + y

            If yFreq <= bPringH + tMarge Then
                e.Graphics.DrawLine(New Pen(Color.Black, 1), x0, yFreq, (x0 - 5), yFreq)
            End If

            For i = 6 To 10
                yFreq = deltaScale * i + y

                If yFreq <= bPringH + tMarge Then
                    e.Graphics.DrawLine(New Pen(Color.Black, 1), x0, yFreq, (x0 - 3), yFreq)
                End If
            Next
        Next

        Dim yx As Single
        yx = bPringH + tMarge + 2.5
        Dim dXFreq As Single
        ' This uses the same spacing formula as _binWidth in ComputeBinFrequencies, scaled to the
        ' printed width. _plotHeight takes that width for the log ruler below.
        dXFreq = _frequencyStep * bPringW / App.SignalBuffers.MeanValue
        _plotHeight = bPringW
        e.Graphics.DrawLine(New Pen(Color.Black, 1), lMarge, yx, bPringW + lMarge, yx)

        If App.SignalBuffers.IsInverted Then

            ' UBound equals _binCount from ComputeBinFrequencies, so the last bin gets no tick.
            ' Each label is the step times j plus Offset times one millionth, formatted with a
            ' decoded pattern and converted back to Single.
            For j = 1 To UBound(_binFrequencies) - 1
                xRuler = j * dXFreq + lMarge + 1
                Dim XTime As Single
                XTime = _frequencyStep * j + (App.SignalBuffers.Offset * 0.000001)
                e.Graphics.DrawLine(New Pen(Color.Black, 1), xRuler, yx, xRuler, yx + 5)
                lblX.Text = XTime
                Dim xSize As Single
                xSize = lblX.Width()
                _labelBounds = New Rectangle(xRuler - (xSize / 2), yx + 5, xSize, 20)
                Dim s As String
                Dim v As Single
                v = CSng(Format(XTime, App.StringTable.DecodeString(21587)))
                s = v.ToString
                e.Graphics.DrawString(s, _labelFont, New SolidBrush(Color.Black), _labelBounds, _labelFormat)
            Next
        End If

        If Not App.SignalBuffers.IsInverted Then

            Dim xLast As Single = 0


            ' Positions are scaled so that a value of log10(OverlapCount) lands on the image's
            ' right edge. Ticks are offset 3 units and labels 1 unit, and labels equal to a
            ' decoded marker string are skipped.
            Dim LogScale As Single = _plotHeight / Math.Log10(App.SignalBuffers.OverlapCount)
            For j = 1 To UBound(_logPositions)
                xRuler = _logPositions(j) * LogScale + lMarge + 3
                e.Graphics.DrawLine(New Pen(Color.Black, 1), xRuler, yx, xRuler, yx + 5)
            Next
            For j = 1 To UBound(_logPositions)
                xRuler = _logPositions(j) * LogScale + lMarge + 1
                lblX.Text = _frequencyLabels(j)
                If lblX.Text <> App.StringTable.DecodeString(65784) Then
                    Dim xSize As Single
                    xSize = lblX.Width()
                    _labelBounds = New Rectangle(xRuler - (xSize / 2), yx + 5, xSize, 20)
                    Dim s As String
                    s = lblX.Text
                    e.Graphics.DrawString(s, _labelFont, New SolidBrush(Color.Black), _labelBounds, _labelFormat)
                    xLast = xRuler + (xSize / 2)
                End If
            Next
        End If


        Dim trimmedTitle As String
        trimmedTitle = App.StringTable.DecodeString(19419)

        Dim xTile As Integer
        Dim trimmedY As Integer

        ' The first title starts at the image centre. The file-name line is shifted left by half
        ' of lblPRINT's measured width so that it is centred.
        xTile = lMarge + bPringW / 2
        trimmedY = tMarge + bPringH + 33

        e.Graphics.DrawString(trimmedTitle, New Font(App.StringTable.DecodeString(66240), 10, FontStyle.Regular), Brushes.Black, xTile, trimmedY)

        lblPRINT.Text = App.Globals.OpenedFileName
        trimmedTitle = lblPRINT.Text

        xTile = xTile - lblPRINT.Width() / 2
        trimmedY = trimmedY + 20
        e.Graphics.DrawString(trimmedTitle, New Font(App.StringTable.DecodeString(66240), 10, FontStyle.Regular), Brushes.Black, xTile, trimmedY)

        lblPRINT.Text = App.StringTable.DecodeString(66251)
        trimmedTitle = lblPRINT.Text
        xTile = lMarge
        trimmedY = trimmedY + 20

        e.Graphics.DrawString(trimmedTitle, New Font(App.StringTable.DecodeString(66240), 8, FontStyle.Regular), Brushes.Black, xTile, trimmedY)

        trimmedTitle = lblMax.Text
        xTile = lMarge
        trimmedY = tMarge - 20

        e.Graphics.DrawString(trimmedTitle, New Font(App.StringTable.DecodeString(66240), 10, FontStyle.Regular), Brushes.Black, xTile, trimmedY)

        'vertical title

        Dim titleFont As Font
        Dim titleFormat As StringFormat
        titleFont = New Font(App.StringTable.DecodeString(3078), 8)
        titleFormat = New StringFormat()
        Dim txt As String

        txt = App.StringTable.DecodeString(66304)

        ' After the -90 degree rotation, a drawing point (x, y) lands at page (y, -x). This puts
        ' the text at the image's vertical middle, 20 units from the left edge.
        x = -(tMarge + bPringH / 2)
        e.Graphics.TranslateTransform(0, 0)
        e.Graphics.RotateTransform(-90)
        e.Graphics.DrawString(txt, titleFont, New SolidBrush(Color.Black), x, 20)

        Dim marginF As Integer
        marginF = bHeight / 50
        R = bHeight - marginF
        b = bWidth - marginF

        e.Graphics.Dispose()

    End Sub

    Private Sub ComputeBinFrequencies()

        ' Index 0 stays zero. For example, _frequencyStep 10, a picture box 402 wide and MeanValue
        ' 100 give _binWidth 40, so entry 3 is 120.
        ReDim _binFrequencies(_binCount)

        _binWidth = _frequencyStep * (FftPictureBox.Width - 2) / App.SignalBuffers.MeanValue
        Dim x As Single
        For i As Integer = 1 To _binCount

            x = i * _binWidth

            _binFrequencies(i) = x

        Next i
    End Sub

    Private Sub rb1_CheckedChanged(sender As Object, e As EventArgs) Handles rb1.CheckedChanged
    End Sub

    ''' <summary>
    ''' _cursorX is recorded for any button, but only a left press moves a marker. The text boxes
    ''' receive the current _highPassHz or _lowPassHz, which this handler does not recompute from
    ''' the new X.
    ''' </summary>
    Private Sub HandleMouseDown(sender As Object, e As MouseEventArgs) Handles FftPictureBox.MouseDown
        _cursorX = e.X

        If e.Button = MouseButtons.Left Then
            _isDragging = True

            If _highPassRadio.Checked Then
                _highPassX = _cursorX
                FftPictureBox.Invalidate()
            End If
            If _lowPassRadio.Checked Then
                _lowPassX = _cursorX
                FftPictureBox.Invalidate()
            End If

            If _highPassRadio.Checked Then
                txtHP.Text = _highPassHz
            End If
            If _lowPassRadio.Checked Then
                txtLP.Text = _lowPassHz

            End If

            _isDragging = False
        End If


    End Sub

    Private Sub picGRuller_Click(sender As Object, e As EventArgs) Handles picGRuller.Click

    End Sub

    Private Sub PrBar_Click(sender As Object, e As EventArgs) Handles PrBar.Click

    End Sub
End Class
End Namespace
