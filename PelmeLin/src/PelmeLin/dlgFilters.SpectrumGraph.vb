' Draws the filter dialog's frequency-response view. The FftPictureBox Paint handler plots
' App.SignalBuffers.SmoothedValues as a curve on a linear or logarithmic x scale, with filter
' markers, a dotted grid and a mouse crosshair. The picGRuller Paint handler draws matching ticks
' and labels from the same _binFrequencies positions, and IsInverted picks the scale in both.
' ComputeGridSteps derives grid divisions from FilterOrder and writes a possibly enlarged value
' back, which the curve painter then uses as its vertical span.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form

 Dim _spectrumData() As Double

#Region "ShowDataFilters"
 Private Sub OnFftMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FftPictureBox.MouseClick
 End Sub

 Private Sub OnFftMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FftPictureBox.MouseMove

  ' Only stores the position; Invalidate makes DrawFftGraph redraw the crosshair there.
  _cursorX = e.X
  _cursorPosition = e.Y
  FftPictureBox.Invalidate()
  UpdateFrequencyLabel()

 End Sub

 Private Sub OnFftMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FftPictureBox.MouseUp

  _cursorActive = False
  FftPictureBox.Invalidate()
  lblFreq.Visible = False

 End Sub

 Private Sub DrawFftGraph(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FftPictureBox.Paint

  ' Any drawing error jumps to L0, which still disposes both pens.
  On Error GoTo L0

  Dim g As Graphics = e.Graphics

  g.DrawLine(Pens.Green, _highPassX, 0, _highPassX, FftPictureBox.Height)
  g.DrawLine(Pens.Red, _lowPassX, 0, _lowPassX, FftPictureBox.Height)


  Dim i As Integer
  Dim Pas As Single
  Dim coY As Single
  Dim p1 As New Pen(Color.Gray, 1)
  p1.DashStyle = Drawing2D.DashStyle.Dot
  ' delta spreads the bins evenly for the linear plot; c1 puts bin n at c1*Log10(n), e.g. width
  ' 500 and 1000 bins give c1 ≈ 166.7, so bin 10 lands near x = 167.
  Dim delta As Single = (FftPictureBox.Width - 2) / App.SignalBuffers.OverlapCount
  Dim p2 As New Pen(Color.DarkBlue, 1)
  Dim c1 As Single = FftPictureBox.Width / Log10(App.SignalBuffers.OverlapCount)
  Dim max As Single = FftPictureBox.Height
  Dim maxX As Single = FftPictureBox.Width
  _curvePoints.Clear()
  _curvePoints.Add(New Point(0, CInt(max)))

  Dim cST As Single
  If App.SignalBuffers.IsInverted = True Then
   For i = 1 To App.SignalBuffers.OverlapCount - 2
    Pas = i * delta
    ' GainDb maps to y = 0 and GainDb - FilterOrder to the bottom; e.g. GainDb 0, FilterOrder 60,
    ' height 300 and a value of -30 give y = 150.
    coY = (App.SignalBuffers.SmoothedValues(i + 1) - App.SignalBuffers.GainDb) * max / (-App.SignalBuffers.FilterOrder)
    _curvePoints.Add(New Point(CInt(Pas), CInt(coY)))
   Next
  Else
   Dim nel As Integer
   Dim coY2 As Single
   cST = c1 * Log10(App.SignalBuffers.SampleRate)
   Dim c2 As Single = FftPictureBox.Width / Log10(App.SignalBuffers.OverlapCount)
   ' Finds the first pixel whose log-scale value times Offset * 10^-6 reaches RmsValue; if none
   ' does, nel stays 0.
   For i = 0 To FftPictureBox.Width - 2
    coY2 = 10 ^ (i / c2)
    If coY2 * App.SignalBuffers.Offset * 10 ^ -6 >= App.SignalBuffers.RmsValue Then
     nel = i
     Exit For
    End If
   Next
   Dim ac1 As Single
   ' If that pixel lies left of SampleRate's pixel cST, the curve shifts left by the gap;
   ' otherwise ac1 stays 0.
   If nel < cST Then
    ac1 = cST - nel
   End If
   Dim nel1 As Integer = 1
   For i = 0 To FftPictureBox.Width - 2
    Pas = c1 * Log10(i + 1) - ac1
    coY = (App.SignalBuffers.SmoothedValues(nel1) - App.SignalBuffers.GainDb) * max / (-App.SignalBuffers.FilterOrder)
    nel1 = nel1 + 1
    ' Past the last entry the index is held at UBound and points sit on the bottom edge.
    If nel1 > UBound(App.SignalBuffers.SmoothedValues) Then
     coY = FftPictureBox.Height
     nel1 = UBound(App.SignalBuffers.SmoothedValues)
    End If

    _curvePoints.Add(New Point(CInt(Pas), CInt(coY)))

   Next
  End If

  ' Extends the last y value to the right edge so the curve spans the full width.
  _curvePoints.Add(New Point(CInt(maxX), CInt(coY)))


  g.DrawCurve(p2, _curvePoints.ToArray, _curveTension)

  If _hideGuides = False Then
   g.DrawLine(Pens.Gray, _cursorX, 0, _cursorX, FftPictureBox.Height)
   g.DrawLine(Pens.Gray, 0, _cursorPosition, FftPictureBox.Width, _cursorPosition)
  End If

  For i = 0 To UBound(_horizontalMarks)
   coY = _horizontalMarks(i)
   g.DrawLine(p1, 0, coY, FftPictureBox.Width, coY)
  Next

  ' Grid lines start at index 1, so entry 0 of _binFrequencies never gets a line.
  For i = 1 To UBound(_binFrequencies)
   Pas = _binFrequencies(i)
   g.DrawLine(p1, Pas, 0, Pas, FftPictureBox.Height)
  Next

L0:
  If p1 IsNot Nothing Then p1.Dispose()
  If p2 IsNot Nothing Then p2.Dispose()
 End Sub


#End Region

 ''' <summary>
 ''' Seeks a step splitting FilterOrder into 3 to 10 parts, e.g. 20 gives _channelIndex 6 and
 ''' _divisionCount CShort(20/6) = 3, and 200 gives 50 and 4.
 ''' </summary>
 Private Sub ComputeGridSteps()

  On Error GoTo L0

  Dim i As Short
  Dim L As Short

  Dim TotalPix As Short = App.SignalBuffers.FilterOrder
  _channelIndex = 0

  If TotalPix < 5 Then
   For i = 1 To 0
    If TotalPix / i >= 3 Or TotalPix / i <= 10 Then
     _channelIndex = i
     _divisionCount = CShort(TotalPix / _channelIndex)
     Exit For
    End If
   Next
  End If

  If TotalPix >= 5 And TotalPix <= 100 Then
   For i = 10 To 1 Step -1
    If TotalPix / i >= 3 And TotalPix / i <= 10 Then
     _channelIndex = i
     _divisionCount = CShort(TotalPix / _channelIndex)
     Exit For
    End If
   Next

  End If

  If TotalPix > 100 Then
   For i = 50 To 10 Step -1
    If TotalPix / i >= 3 And TotalPix / i <= 10 Then
     _channelIndex = i
     _divisionCount = CShort(TotalPix / _channelIndex)
     Exit For
    End If
   Next
  End If

  ' Fallback: seeks a divisor from 3 to 10 that splits TotalPix exactly, adding one per failed
  ' pass; e.g. 2 becomes 3, with _channelIndex 3 and _divisionCount 1.
  If _channelIndex = 0 Then
   For L = 1 To 10
    For i = 3 To 10
     If TotalPix / i = Fix(TotalPix / i) Then
      _channelIndex = i
      Exit For
     End If
    Next
    If _channelIndex = 0 Then
     TotalPix += 1
    End If
   Next
   _divisionCount = CShort(TotalPix / _channelIndex)
  End If
  App.SignalBuffers.FilterOrder = TotalPix

  Exit Sub
' Any runtime error leaves four divisions and skips the FilterOrder write-back.
L0: _divisionCount = 4

 End Sub


 Private Sub DrawRulerLabels(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picGRuller.Paint

  Dim g As Graphics = e.Graphics

  On Error GoTo L0

  '------------------ GRAPH RULER X ---------------------------------------------------------

  Dim i As Short
  Dim TotalPix As Short 'number of pixels in the graph width

  TotalPix = picVRuller.Width - 1 ' the total number of pixels in Graph X

  Dim pas As Single 'stepsize in division of gridX
  Dim Orde As Single
  Dim OrdeFmt As Single

  Dim TxxXSi As Single

  Dim TxXX As String
  Dim Txx() As String

  ' the font type, size and style 
  If _labelFont IsNot Nothing Then _labelFont.Dispose()
  ' Font and StringFormat are rebuilt each paint, with the previous ones disposed first.
  _labelFont = New Font("MS Sans Serif", 8, _labelFontStyle)
  If _labelFormat IsNot Nothing Then _labelFormat.Dispose()
  _labelFormat = New StringFormat()


  Txx = Split("2", "_")

  ' Center the text
  _labelFormat.Alignment = StringAlignment.Center
  _labelFormat.LineAlignment = StringAlignment.Center

  Dim te As Single = 0

  Txx = Split("2", "_")
  If App.SignalBuffers.IsInverted = True Then
   ' ===================Linear_Linear======================
   For i = 1 To UBound(_binFrequencies) - 1
    pas = _binFrequencies(i) + 1
    g.DrawLine(Pens.Black, pas, 0, pas, 10)
    ' Bin i is labelled _frequencyStep * i plus Offset * 10^-6, centred under a 10-pixel tick.
    Orde = (_frequencyStep * i) + (App.SignalBuffers.Offset * 10 ^ -6)

    lblX.Text = CStr(Orde)
    ' lblX only measures text: its Width after setting Text becomes the label width.
    TxxXSi = lblX.Width
    _labelBounds = New Rectangle(pas - (TxxXSi / 2), 10, TxxXSi, 10)
    ' FormatNumber rounds to its default decimals before the value becomes text.
    OrdeFmt = CSng(FormatNumber(Orde))

    TxXX = OrdeFmt.ToString
    e.Graphics.DrawString(TxXX, _labelFont, Brushes.Black, _labelBounds, _labelFormat)

   Next i

  End If


  ' ReDim clears the stored label texts each paint; only the log branch fills them.
  ReDim _frequencyLabels(UBound(_binFrequencies))

  If App.SignalBuffers.IsInverted = False Then
   ' ===================Log_Linear======================
   For i = 1 To UBound(_binFrequencies)
    pas = _binFrequencies(i) + 1
    g.DrawLine(Pens.Black, pas, 0, pas, 10)
   Next i

   For i = 1 To UBound(_binFrequencies) - 1
    pas = _binFrequencies(i) + 1
    lblX.Text = CStr(_markValues(i))
    TxxXSi = lblX.Width

    ' A label is drawn only if its left edge is at most 4 pixels before the last label's right
    ' edge te; with te = 100, one starting at 97 is drawn and one at 95 becomes ".".
    If (pas - (TxxXSi / 2)) >= (te - 4) Then

     _labelBounds = New Rectangle(pas - (TxxXSi / 2), 10, TxxXSi, 10)
     TxXX = lblX.Text
     _frequencyLabels(i) = TxXX
     e.Graphics.DrawString(TxXX, _labelFont, Brushes.Black, _labelBounds, _labelFormat)

     te = pas + (TxxXSi / 2)
    Else
     _frequencyLabels(i) = "."
    End If

   Next i
  End If

L0:

 End Sub

End Class
End Namespace
