' Shows a spectrum from SignalBuffers.SmoothedValues in picFFT, with a dB ruler in picVRuller and
' a frequency ruler in picGRuller. The frequency axis is linear when Button1 sets IsInverted to
' True and logarithmic when Button2 sets it to False. Load sizes the transform from
' EncoderState.SampleCount. Next, picVRuller_Set picks the dB divisions and picGRuller_Set fills
' Griddata with vertical grid pixels; the ruler paints then store YGriddata and MarkerData, which
' the plot paint and the print page read back, so each Set call must run before the paints that
' use its arrays. Moving the mouse redraws a crosshair and shows frequency and level in lblFreq.
' Printing captures the three pictures to temp files and lays the plot image on a landscape page
' with its own axes, while Button3 copies the form from the screen into an image file on a timer
' tick.
Imports System.Globalization
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports App

Namespace PelmeLin
Public Class dlgFFT

#Region "Local Variables"
    ''' <summary>
    ''' Points of the plotted curve, cleared and rebuilt on every paint of picFFT, running from the
    ''' bottom-left corner through one point per bin or column to the right edge.
    ''' </summary>
    Private YDATA As List(Of Point) = New List(Of Point)
    Private YDATAG As List(Of Point)
    Private YDATAG1 As List(Of Point)
    ''' <summary>
    ''' A tension of 0 makes DrawCurve join the points with straight segments, so the spectrum is
    ''' drawn as a polyline.
    ''' </summary>
    Private SplineTension As Single = 0
    ''' <summary>
    ''' dB per major division on the vertical ruler, chosen by picVRuller_Set; it stays 0 until a
    ''' step is found.
    ''' </summary>
    Private VGridY As Short
    Private StrFont As Font
    Private StrFontStyle As FontStyle = New FontStyle()
    Private StrFormat As StringFormat
    Private rect1 As Rectangle
    ''' <summary>
    ''' Number of major dB divisions; picVRuller_Paint draws and labels one line per division and
    ''' records its pixel in YGriddata.
    ''' </summary>
    Private YGridX As Short
    ''' <summary>
    ''' X pixel of each vertical grid line, filled by Set_Grid_Ruler or Set_Log_Grid; element 0 is
    ''' left unset and every reader starts at 1.
    ''' </summary>
    Private Griddata() As Single
    ''' <summary>
    ''' Y pixel of each horizontal grid line, written by picVRuller_Paint and read by picFFT_Paint,
    ''' so the ruler must paint once before the plot can show its grid.
    ''' </summary>
    Private YGriddata() As Single
    ''' <summary>
    ''' Label value of each log grid line, already scaled by Set_Log_Grid: values over 1000 are
    ''' divided by 1000 and values over a million by a million.
    ''' </summary>
    Private Griddata1() As Single
    Private MouseX As Single
    Private MouseY As Single
    Private MouseInMarker As Boolean
    ''' <summary>
    ''' Pixel shift subtracted from every log-mode x position in the last plot paint, kept so
    ''' lblFREQUncHz can invert the same mapping.
    ''' </summary>
    Private LogMouse As Single
    Private Semaphore As Boolean = False
    Private ScaleDivLog As Single
    Private XGridCount As Short
    Private XGridStep As Single
    ''' <summary>
    ''' Frequency step between linear grid lines, set by Set_Grid_Ruler and used for the ruler
    ''' labels and the printed axis.
    ''' </summary>
    Private GridVarXStart As Long
#End Region

#Region "Windows API Functions"
    ''' <summary>
    ''' Raster operation code that copies source pixels unchanged.
    ''' </summary>
    Private Const SRCCOPY As Int32 = &HCC0020
#End Region

#Region "Print Variables"
    ''' <summary>
    ''' Temp file paths of the captured plot, vertical ruler and horizontal ruler images; only the
    ''' plot image is read back when printing.
    ''' </summary>
    Private FFT_TEXT As String
    Private Marker_TEXT As String
    Private IMA_TEXT As String
    Private ImageFormat As ImageFormat
    Private memoryImage As Bitmap
    ''' <summary>
    ''' WithEvents lets docToPrint_PrintPage handle each page raised by docToPrint.Print.
    ''' </summary>
    Private WithEvents docToPrint As New PrintDocument
    Private PageSetup As PageSettings
    Private Print As Boolean
    Private labelPRINT As String
    Private IsActionChange As Boolean
    Private PrintWidth As Single
    ''' <summary>
    ''' Log10 of the bin number of each log grid line (pixel divided by pixels per decade), so the
    ''' print page can place ticks at its own scale.
    ''' </summary>
    Private LogGriddata() As Single
    ''' <summary>
    ''' Label text kept for each log grid line by picGRuller_Paint, or a single space where the
    ''' label was skipped for overlap; the print page reads it to skip the same labels.
    ''' </summary>
    Private MarkerData() As String
    ''' <summary>
    ''' True while the plot is captured for printing, which hides the crosshair in picFFT_Paint.
    ''' </summary>
    Private MarkerDisplay As Boolean = False
#End Region

#Region "Windows API Declarations"
    Private Declare Auto Function BitBlt Lib _
        "gdi32.dll" (ByVal hdc As IntPtr, ByVal nXDest As Integer, _
        ByVal nYDest As Integer, ByVal nWidth As Integer, _
        ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, _
        ByVal nXSrc As Integer, ByVal nYSrc As Integer, _
        ByVal dwRop As System.Int32) As Boolean
#End Region

    Private Sub picFFT_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picFFT.MouseClick
        MouseX = e.X
    End Sub

    ''' <summary>
    ''' Each move stores the pointer, repaints the plot so the crosshair follows, and refreshes the
    ''' frequency and level readout.
    ''' </summary>
    Private Sub picFFT_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picFFT.MouseMove
        MouseX = e.X
        MouseY = e.Y
        picFFT.Invalidate()
        lblFREQUncHz()
    End Sub


    Private Sub picFFT_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picFFT.MouseUp
        MouseInMarker = False
        picFFT.Invalidate()
        lblFreq.Visible = False
    End Sub

    ''' <summary>
    ''' Maps each dB value to y = (value - GainDb) * height / (-FilterOrder), so GainDb lies on the
    ''' top edge and GainDb - FilterOrder on the bottom. With FilterOrder 80, height 400 and a value
    ''' 20 dB below GainDb, y = -20 * 400 / -80 = 100.
    ''' </summary>
    Private Sub picFFT_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picFFT.Paint
        Dim MouseOffset As Single
        Dim GridYValueExtract As Short
        Dim tmpFreq As Single
        Dim gg As Graphics
        gg = e.Graphics        'Set the pens

        On Error GoTo PROC_ERR
        Dim GridXPixel As Short
        Dim IndexG As Integer
        Dim GridYPen As New Pen(Color.Gray, 1)
        GridYPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
        ' Linear mode spreads the bins over the width at (width - 2) / (OverlapCount - 2) pixels
        ' each; width 428 and OverlapCount 512 give about 0.84, so neighbouring bins can share a
        ' pixel column.
        Dim LinearXScaleMultiply As Single = (picFFT.Width - 2) / (SignalBuffers.OverlapCount - 2)
        Dim PlotPen As New Pen(Color.DarkBlue, 1)
        ' Pixels per decade of bin number in log mode, spreading log10(OverlapCount - 2) decades
        ' over the width.
        Dim LogXScaleDiv As Single = (picFFT.Width - 2) / Math.Log10(SignalBuffers.OverlapCount - 2)
        Dim BaseYaxis As Single = picFFT.Height
        Dim BaseXaxis As Single = picFFT.Width
        YDATA.Clear()
        ' The curve starts at the bottom-left corner so its first segment rises from the baseline.
        YDATA.Add(New Point(0, BaseYaxis))

        If SignalBuffers.IsInverted Then
            For IndexG = 0 To SignalBuffers.OverlapCount - 1
                GridXPixel = IndexG * LinearXScaleMultiply
                ' SmoothedValues is read from index 1, so element 0 is never plotted. Assigning to
                ' a Short rounds the pixel, and a value outside the Short range raises an error
                ' that ends the paint.
                GridYValueExtract = (SignalBuffers.SmoothedValues(IndexG + 1) - SignalBuffers.GainDb) * BaseYaxis / (-SignalBuffers.FilterOrder)
                YDATA.Add(New Point(GridXPixel, GridYValueExtract))
            Next
        End If

        Dim idxEx As Integer
        Dim IndexRef As Single
        Dim LogXscaleMultiply As Single
        Dim NextFreq As Single

        If Not SignalBuffers.IsInverted Then
            idxEx = 0
            IndexRef = LogXScaleDiv * Math.Log10(SignalBuffers.SampleRate)
            LogXscaleMultiply = picFFT.Width / Math.Log10(SignalBuffers.OverlapCount)
            ' Finds the first column whose frequency, 10^(column / pixels per decade) * Offset *
            ' 0.000001, reaches RmsValue; tmpFreq stays 0 when no column does.
            For IndexG = 0 To picFFT.Width - 2
                NextFreq = Math.Pow(10, (IndexG / LogXscaleMultiply))
                If (NextFreq * SignalBuffers.Offset * 0.000001 >= SignalBuffers.RmsValue) Then
                    tmpFreq = IndexG
                    Exit For
                End If
            Next
            ' MouseOffset is IndexRef - tmpFreq when that is positive and 0 otherwise. For
            ' example, IndexRef 300 and tmpFreq 120 shift every point 180 pixels left.
            If (tmpFreq < IndexRef) Then
                MouseOffset = IndexRef - tmpFreq
            End If
            LogMouse = MouseOffset
            idxEx = 1
            ' One point per pixel column: column k takes bin k + 1 at x = log10(k + 1) * pixels
            ' per decade - shift, so high bins crowd together toward the right.
            For IndexG = 0 To picFFT.Width - 2
                GridXPixel = (LogXScaleDiv * Math.Log10(IndexG + 1)) - MouseOffset
                GridYValueExtract = (SignalBuffers.SmoothedValues(idxEx) - SignalBuffers.GainDb) * BaseYaxis / (-SignalBuffers.FilterOrder)

                idxEx = idxEx + 1
                ' Past the last bin the point drops to the bottom edge and the index is held at
                ' the last element, so the remaining columns draw along the baseline.
                If (idxEx > UBound(SignalBuffers.SmoothedValues)) Then
                    GridYValueExtract = picFFT.Height
                    idxEx = UBound(SignalBuffers.SmoothedValues)
                End If
                YDATA.Add(New Point(GridXPixel, GridYValueExtract))
            Next
        End If

        ' The closing point at the right edge repeats the last y, so the curve spans the full
        ' width.
        YDATA.Add(New Point(BaseXaxis, GridYValueExtract))
        gg.DrawCurve(PlotPen, YDATA.ToArray, SplineTension)

        '================================================
        ' Marker
        '================================================
        If (Not MarkerDisplay) Then
            ' The crosshair is drawn at the stored pointer position unless MarkerDisplay hides it
            ' for the print capture.
            gg.DrawLine(System.Drawing.Pens.Gray, MouseX, 0, MouseX, BaseYaxis)
            gg.DrawLine(System.Drawing.Pens.Gray, 0, MouseY, picFFT.Width, MouseY)
        End If

        ' YGriddata is read from element 0 while Griddata starts at 1, matching how each array is
        ' filled.
        Dim IndexDraw As Integer = UBound(YGriddata) 'YAXIS Value Display
        For IndexG = 0 To IndexDraw Step 1
            GridYValueExtract = YGriddata(IndexG)
            gg.DrawLine(GridYPen, 0, GridYValueExtract, picFFT.Width, GridYValueExtract)
        Next

        IndexDraw = UBound(Griddata) 'XAXIS Value Display
        For IndexG = 1 To IndexDraw Step 1
            GridXPixel = Griddata(IndexG)
            gg.DrawLine(GridYPen, GridXPixel, 0, GridXPixel, BaseYaxis)
        Next
' Reached both after normal drawing and on any error, so the pens are disposed either way.
PROC_ERR:
        GridYPen.Dispose()
        If PlotPen IsNot Nothing Then PlotPen.Dispose()

    End Sub

    Private Sub dlgFFT_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged

    End Sub

    ''' <summary>
    ''' Lays the rulers against the plot, making the vertical one 20 px taller and the horizontal
    ''' one 28 px wider. It then recomputes both scales before repainting, since the grid pixels
    ''' depend on picFFT.Width and Height.
    ''' </summary>
    Private Sub dlgFFT_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        picVRuller.Left = 25
        picVRuller.Top = picFFT.Top
        picVRuller.Height = picFFT.Height + 20
        picVRuller.Width = 32

        picGRuller.Top = picFFT.Top + picFFT.Height
        picGRuller.Left = picFFT.Left
        picGRuller.Height = 32
        picGRuller.Width = picFFT.Width + 28

        picFFT.Left = picVRuller.Left + picVRuller.Width

        ' picVRuller_Set may raise FilterOrder, which changes the plot's vertical scale, so it
        ' runs before the plot is invalidated.
        Call picVRuller_Set()
        picVRuller.Invalidate()

        lblMax.Top = picFFT.Top - lblMax.Height
        lblMax.Left = picFFT.Left
        lblFreq.Top = picFFT.Top - lblMax.Height

        Call picGRuller_Set()
        picGRuller.Invalidate()

        picFFT.Invalidate()

    End Sub

    ''' <summary>
    ''' Picks the dB step per major division (VGridY) and the number of divisions (YGridX) from the
    ''' span in FilterOrder. The first step giving 3 to 10 divisions is kept, trying 10 down to 1 for
    ''' spans 5 to 100 (span 80 gives 8 divisions) and 50 down to 10 above 100 (span 150 gives 3).
    ''' </summary>
    Private Sub picVRuller_Set()
        ' Any runtime error jumps to ReplaceTicks, which sets 4 divisions and keeps whatever
        ' VGridY was reached.
        On Error GoTo ReplaceTicks
        Dim VgridTick As Short
        Dim v1 As Short
        Dim VgridTickValue As Short
        VgridTickValue = SignalBuffers.FilterOrder
        VGridY = 0
        If VgridTickValue < 5 Then
            For VgridTick = 1 To 0 Step 0
                If (VgridTickValue / VgridTick >= 3) Or (VgridTickValue / VgridTick <= 10) Then
                    VGridY = VgridTick
                    YGridX = VgridTickValue / VGridY
                    Exit For
                End If
            Next
        End If

        If VgridTickValue >= 5 And VgridTickValue <= 100 Then
            VgridTick = 10
            Do While VgridTick >= 1
                If (VgridTickValue / VgridTick >= 3) And (VgridTickValue / VgridTick <= 10) Then
                    VGridY = VgridTick
                    YGridX = VgridTickValue / VGridY
                    Exit Do
                End If
                VgridTick = VgridTick - 1
            Loop
        End If

        If VgridTickValue > 100 Then
            VgridTick = 50
            Do While VgridTick >= 10
                If (VgridTickValue / VgridTick >= 3) And (VgridTickValue / VgridTick <= 10) Then
                    VGridY = VgridTick
                    YGridX = VgridTickValue / VGridY
                    Exit Do
                End If
                VgridTick = VgridTick - 1
            Loop
        End If

        ' Fallback when no step was found. It takes the smallest divisor from 3 to 10 that divides
        ' the span exactly, raising the span by 1, up to ten times, until one does. Span 501 fails
        ' the 50-to-10 search (501 / 50 is already over 10) and gets a step of 3 with 167
        ' divisions.
        If VGridY = 0 Then
            For v1 = 1 To 10
                For VgridTick = 3 To 10
                    If (VgridTickValue / VgridTick = Fix(VgridTickValue / VgridTick)) Then
                        VGridY = VgridTick
                        Exit For
                    End If
                Next
                If (VGridY = 0) Then
                    VgridTickValue = VgridTickValue + 1
                End If
            Next
            YGridX = VgridTickValue / VGridY
        End If

        ' The fallback may have raised the span; writing it back keeps FilterOrder a whole
        ' multiple of VGridY for both the plot and the rulers.
        SignalBuffers.FilterOrder = VgridTickValue
        Exit Sub
ReplaceTicks: YGridX = 4

    End Sub

    ''' <summary>
    ''' In linear mode each tick sits one pixel right of its grid line, except the last, which goes
    ''' at width - 1, and is labelled GridVarXStart * n + Offset * 0.000001. Log mode labels each
    ''' line with Griddata1. lblX measures text: with AutoSize on, setting its Text updates Width,
    ''' which sizes each label box. Any error ends the paint at PROC_ERR.
    ''' </summary>
    Private Sub picGRuller_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picGRuller.Paint
        Dim XStringLength As Single
        On Error GoTo PROC_ERR
        Dim XaxisDisplay As Short
        Dim GridXPixel As Single
        Dim GridValueText As String
        Dim GridValueList() As String
        Dim BaseXaxis As Short = picVRuller.Width - 1

        If StrFont Is Nothing Then StrFont = New Font("Tahoma", 8, StrFontStyle)
        If StrFormat IsNot Nothing Then StrFormat.Dispose()
        StrFormat = New StringFormat()
        GridValueList = Split("", "*", -1)
        StrFormat.Alignment = StringAlignment.Center
        StrFormat.LineAlignment = StringAlignment.Center
        Dim PrevXGridPixel As Single = 0

        GridValueList = Split("", "*", -1)
        Dim EndGridPosition As Single = Griddata(UBound(Griddata))
        lblX.Font = StrFont
        lblX.AutoSize = True
        If SignalBuffers.IsInverted Then
            Dim GridXValue As Single
            Dim GridXFreq As Single
            For XaxisDisplay = 1 To UBound(Griddata) Step 1
                If (XaxisDisplay < UBound(Griddata)) Then
                    GridXPixel = Griddata(XaxisDisplay) + 1
                Else
                    GridXPixel = picFFT.Width - 1
                End If
                e.Graphics.DrawLine(Pens.Black, GridXPixel, 0, GridXPixel, 8)
                GridXFreq = GridVarXStart * XaxisDisplay + SignalBuffers.Offset * 0.000001
                ' Formatting to at most six decimals and converting back rounds the frequency
                ' before ToString.
                GridXValue = CSng(Format(GridXFreq, "##0.0#####"))
                GridValueText = GridXValue.ToString
                lblX.Text = GridValueText
                XStringLength = lblX.Width
                rect1 = New Rectangle(GridXPixel - (XStringLength / 2), 10, XStringLength, 10)
                If (XaxisDisplay < UBound(Griddata)) Then
                    e.Graphics.DrawString(GridValueText, StrFont, Brushes.Black, rect1, StrFormat)
                Else
                    ' The last label is right-aligned to end at the last grid pixel so it stays
                    ' inside the ruler.
                    GridXPixel = EndGridPosition - XStringLength
                    rect1 = New Rectangle(GridXPixel, 10, XStringLength, 10)
                    e.Graphics.DrawString(GridValueText, StrFont, Brushes.Black, rect1, StrFormat)
                End If
            Next
        End If

        ' Reallocated on every paint, so MarkerData has one slot per grid line; in linear mode the
        ' slots stay empty.
        ReDim MarkerData(UBound(Griddata))
        If Not SignalBuffers.IsInverted Then
            For XaxisDisplay = 1 To UBound(Griddata) Step 1
                GridXPixel = Griddata(XaxisDisplay) + 1
                e.Graphics.DrawLine(Pens.Black, GridXPixel, 0, GridXPixel, 10)
            Next
            For XaxisDisplay = 1 To UBound(Griddata) Step 1
                GridXPixel = Griddata(XaxisDisplay) + 1
                lblX.Text = CStr(Griddata1(XaxisDisplay))
                XStringLength = lblX.Width

                ' A label is drawn only if its left edge is no more than 4 px left of the previous
                ' label's right edge. With the previous label ending at 100, a 30 px label centred
                ' at 111 (left edge 96) is drawn, while one centred at 110 is skipped.
                If (GridXPixel - (XStringLength / 2)) >= (PrevXGridPixel - 4) Then 'Skip labels that overlap the previous one
                    rect1 = New Rectangle(GridXPixel - (XStringLength / 2), 10, XStringLength, 10)
                    GridValueText = lblX.Text
                    MarkerData(XaxisDisplay) = GridValueText
                    e.Graphics.DrawString(GridValueText, StrFont, Brushes.Black, rect1, StrFormat)
                    PrevXGridPixel = GridXPixel + (XStringLength / 2)
                Else
                    MarkerData(XaxisDisplay) = " " 'remove data point
                End If
            Next
        End If
PROC_ERR:

    End Sub

    Private Sub picVRuller_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picVRuller.MouseMove

    End Sub

    ''' <summary>
    ''' Draws the dB ruler with ticks every tenth of a major division: 3 px, 6 px at the fifth, and
    ''' 10 px at majors. Example: VGridY 10, FilterOrder 80 and ruler height 420 give 50 px per
    ''' division and 5 px per minor step, with majors at 50 to 400 labelled -10 to -80. On Error
    ''' Resume Next skips any failing step and carries on.
    ''' </summary>
    Private Sub picVRuller_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picVRuller.Paint
        On Error Resume Next
        Dim g As Graphics = e.Graphics
        Dim GridYAxis As Short
        Dim BaseYaxis As Single
        Dim GridYPixel As Single
        Dim GridYAxisDisplay As Short
        Dim GridY As Single
        Dim GridYExtract As Single
        Dim GridValueText() As String
        Dim GridValue As Single
        Dim BaseXaxis As Short = picVRuller.Width - 1
        ' The ruler is 20 px taller than the plot, so this is the plot height and ticks line up
        ' with the plot's rows.
        BaseYaxis = picVRuller.Height - 20
        If StrFont Is Nothing Then StrFont = New Font("Tahoma", 8, StrFontStyle)
        If StrFormat IsNot Nothing Then StrFormat.Dispose()
        StrFormat = New StringFormat()
        GridValueText = Split("", "*", -1)
        StrFormat.Alignment = StringAlignment.Center
        StrFormat.LineAlignment = StringAlignment.Center
        e.Graphics.DrawLine(Pens.Black, BaseXaxis + 2, 0, BaseXaxis - 10, 0)
        rect1 = New Rectangle(0, 0, 20, 20)

        e.Graphics.DrawString("dBm", StrFont, Brushes.Black, rect1, StrFormat)
        ' Pixels per major division; one tenth of it is the minor tick step.
        Dim GridYExtractPrev As Single = VGridY * BaseYaxis / SignalBuffers.FilterOrder
        GridYExtract = GridYExtractPrev / 10
        ' These minor ticks fill the first division, between the top edge and the first major
        ' line.
        For GridYAxisDisplay = 1 To 4
            GridY = GridYExtract * GridYAxisDisplay
            If GridY < BaseYaxis Then
                e.Graphics.DrawLine(Pens.Black, BaseXaxis, GridY, BaseXaxis - 3, GridY)
            End If
        Next

        GridY = GridYExtract * 5
        If GridY < BaseYaxis Then
            e.Graphics.DrawLine(Pens.Black, BaseXaxis, GridY, BaseXaxis - 6, GridY)
        End If

        For GridYAxisDisplay = 6 To 10
            GridY = GridYExtract * GridYAxisDisplay
            If GridY < BaseYaxis Then
                e.Graphics.DrawLine(Pens.Black, BaseXaxis, GridY, BaseXaxis - 3, GridY)
            End If
        Next

        Dim IndexofGrid As Short = 0
        ' Rebuilt on each paint: element n - 1 holds major line n less 1 pixel, which picFFT_Paint
        ' draws as a dotted line.
        ReDim YGriddata(0)
        Dim ValueY As Single
        For GridYAxis = 1 To YGridX
            GridValue = -VGridY * GridYAxis
            ' Once the division count reaches VGridY the line moves up one pixel; with VGridY 10
            ' and 8 divisions this never happens.
            If GridYAxis < VGridY Then
                GridYPixel = GridYExtractPrev * GridYAxis
            Else
                GridYPixel = GridYExtractPrev * GridYAxis - 1
                ValueY = GridYPixel
            End If
            ReDim Preserve YGriddata(IndexofGrid)
            YGriddata(IndexofGrid) = GridYPixel - 1
            IndexofGrid = IndexofGrid + 1
            If GridYPixel < BaseYaxis Then
                e.Graphics.DrawLine(Pens.Black, BaseXaxis, GridYPixel, BaseXaxis - 10, GridYPixel)
            End If
            If GridYAxis < YGridX Then
                rect1 = New Rectangle(0, GridYPixel - 10, 20, 20)
            End If
            ' The last label box sits above its line so the bottom of the ruler does not cut it
            ' off.
            If GridYAxis = YGridX Then
                rect1 = New Rectangle(0, GridYPixel - 20, 20, 20)
            End If
            If (GridYPixel - 20) <= (BaseYaxis - 20) Then
                e.Graphics.DrawString(CStr(GridValue), StrFont, Brushes.Black, rect1, StrFormat)
            End If

            For GridYAxisDisplay = 1 To 4
                GridY = GridYExtract * GridYAxisDisplay + GridYPixel
                If GridY < BaseYaxis Then
                    e.Graphics.DrawLine(Pens.Black, BaseXaxis, GridY, BaseXaxis - 3, GridY)
                End If
            Next

            GridY = GridYExtract * 5 + GridYPixel
            If GridY < BaseYaxis Then
                e.Graphics.DrawLine(Pens.Black, BaseXaxis, GridY, BaseXaxis - 6, GridY)
            End If

            For GridYAxisDisplay = 6 To 10
                GridY = GridYExtract * GridYAxisDisplay + GridYPixel
                If GridY < BaseYaxis Then
                    e.Graphics.DrawLine(Pens.Black, BaseXaxis, GridY, BaseXaxis - 3, GridY)
                End If
            Next
        Next

    End Sub

    Private Sub picFFT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFFT.Click
    End Sub

    ''' <summary>
    ''' Switches to linear frequency and recomputes the grid before the plot repaints;
    ''' picGRuller_Set already invalidates the ruler.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SignalBuffers.IsInverted = True
        Call picGRuller_Set()
        picFFT.Invalidate()
    End Sub

    ''' <summary>
    ''' Switches to log frequency in the same order.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        SignalBuffers.IsInverted = False

        Call picGRuller_Set()
        picFFT.Invalidate()

    End Sub

    ''' <summary>
    ''' The grid always follows the current IsInverted mode and picFFT.Width, so this must run after
    ''' either one changes.
    ''' </summary>
    Private Sub picGRuller_Set() 'Scaling depend on form_resize
        If SignalBuffers.IsInverted Then
            Call Set_Grid_Ruler()
        Else
            Call Set_Log_Grid()
        End If
        picGRuller.Invalidate()
    End Sub

    ''' <summary>
    ''' Tries GridFreq from 10000 down by 10 and keeps the first that splits OverlapCount * Offset *
    ''' 0.000001 into 5 to 10 parts; XGridCount is MeanValue / GridFreq. Example: OverlapCount 512,
    ''' an Offset term of 100 and SampleCount 1000 give 51200 / 10000 = 5.12, a match at once, and
    ''' MeanValue 50000 gives 5 lines. If nothing matches, the earlier GridVarXStart and XGridCount
    ''' stay. Errors are skipped.
    ''' </summary>
    Private Sub Set_Grid_Ruler() 'Scaling depend on bandwidth
        On Error Resume Next
        Dim IndexG As Integer
        Dim GridFreq As Integer = 0
        GridFreq = 10000
        Do
            If SignalBuffers.OverlapCount * SignalBuffers.Offset * 0.000001 / GridFreq >= 5 And SignalBuffers.OverlapCount * SignalBuffers.Offset * 0.000001 / GridFreq <= 10 Then
                GridVarXStart = GridFreq
                XGridCount = SignalBuffers.MeanValue / GridFreq
                Exit Do
            End If
            GridFreq = GridFreq - 10
        Loop While GridFreq >= 10
        ReDim Griddata(XGridCount)
        XGridStep = GridVarXStart * (picFFT.Width - 2) / SignalBuffers.MeanValue
        Dim GridXPixel As Single
        ' Lines are spaced a whole number of pixels apart: width 428 gives 426 / 5 = 85.2,
        ' converted to 85, so lines fall at 85, 170, 255, 340 and 425.
        Dim PixelStep As Short = System.Convert.ToInt16(Math.Floor(CDec(picFFT.Width - 2)) / CDec(XGridCount))
        For IndexG = 1 To XGridCount
            GridXPixel = IndexG * PixelStep
            Griddata(IndexG) = GridXPixel
        Next
    End Sub

    ''' <summary>
    ''' Places log grid lines at 1 to 10, 20 to 100 by 10, 200 to 1000 by 100 and so on, keeping
    ''' only those whose pixel lies inside the plot width. Griddata gets the pixel, LogGriddata its
    ''' log10 bin, and Griddata1 the label value.
    ''' </summary>
    Private Sub Set_Log_Grid()
        Dim RatioCheck As Single
        Dim GridCount, FreqIndex As Long
        Dim Decade As Long = 0
        Dim GridStep As Long = 0
        Dim GraphLeft, GraphBottom As Long
        Dim ScaleLimit As Double = 0
        Dim LabelPos As Single
        Dim LogPixel As Long = 0
        Dim GridValue As Single = 0
        Dim GridFreq, GridIndex As Long
        Dim SpanHz As Long = SignalBuffers.MeanValue * 1000000.0
        GraphBottom = picFFT.Top + picFFT.Height + 10
        GraphLeft = picFFT.Left
        LabelPos = 0
        GridCount = 0
        ReDim Griddata(0)
        ReDim LogGriddata(0)
        GridIndex = 1
        Dim LogPos As Single
        ' Pixels per decade. Example: width 428 and SampleCount 1024 give 428 / log10(512) ≈ 158.
        Dim LogScale As Single = picFFT.Width / Math.Log10(EncoderState.SampleCount / 2)
        ' SpanHz selects how FreqIndex is scaled. Up to 1e6 it is used as is, in steps of 1. Up to
        ' 1e7 it is multiplied by 100 in steps of 10. Above that it is multiplied by 1000 (or
        ' 10000 beyond 1e9) in steps of 100.
        If SpanHz <= 1000000 Then
            ScaleLimit = SpanHz
            GridStep = 1
        End If
        If SpanHz <= 10000000 And SpanHz > 1000000 Then
            ScaleLimit = SpanHz / 100
            GridStep = 10
        End If
        If SpanHz > 10000000 And SpanHz <= 1000000000 Then
            ScaleLimit = SpanHz / 1000
            GridStep = 100
        End If
        If SpanHz > 1000000000 Then
            ScaleLimit = SpanHz / 10000
            GridStep = 100
        End If
        For FreqIndex = 0 To ScaleLimit Step GridStep
            ' Decade is the first value of the decade FreqIndex lies in, or 0 in the gaps (11 to
            ' 19, 101 to 199, 1001 to 1999 and so on), which are never gridded. When Decade is
            ' set, only whole multiples of it pass the ratio check below.
            If FreqIndex >= 1 And FreqIndex <= 10 Then Decade = 1
            If FreqIndex > 10 And FreqIndex < 20 Then Decade = 0
            If FreqIndex >= 20 And FreqIndex <= 100 Then Decade = 10
            If FreqIndex > 100 And FreqIndex < 200 Then Decade = 0
            If FreqIndex >= 200 And FreqIndex <= 1100 Then Decade = 100
            If FreqIndex > 1000 And FreqIndex < 2000 Then Decade = 0
            If FreqIndex >= 2000 And FreqIndex <= 11000 Then Decade = 1000
            If FreqIndex > 10000 And FreqIndex < 20000 Then Decade = 0
            If FreqIndex >= 20000 And FreqIndex <= 110000 Then Decade = 10000
            If FreqIndex > 100000 And FreqIndex < 200000 Then Decade = 0
            If FreqIndex >= 200000 And FreqIndex <= 1100000 Then Decade = 100000
            If FreqIndex > 1000000 And FreqIndex < 2000000 Then Decade = 0
            If FreqIndex >= 2000000 And FreqIndex <= 11000000 Then Decade = 1000000
            If FreqIndex > 10000000 And FreqIndex < 20000000 Then Decade = 0
            If Decade > 0 Then
                RatioCheck = FreqIndex / Decade
                If RatioCheck = Fix(RatioCheck) Then
                    ' Dividing the scaled frequency by Offset gives a bin number, and the line
                    ' sits at log10 of that bin times pixels per decade. Example: SampleCount
                    ' 1024, width 428 (about 158 px per decade), Offset 1000 and FreqIndex 2000
                    ' give log10(2) * 158 ≈ 47.6, stored as 48.
                    If SpanHz <= 1000000 Then LogPixel = Math.Log10(FreqIndex / SignalBuffers.Offset) * LogScale
                    If SpanHz <= 10000000 And SpanHz > 1000000 Then LogPixel = Int(LogScale * Math.Log10(FreqIndex * 100.0 / SignalBuffers.Offset))
                    If SpanHz <= 1000000000 And SpanHz > 10000000 Then LogPixel = Math.Log10(FreqIndex * 1000.0 / SignalBuffers.Offset) * LogScale
                    If SpanHz > 1000000000 Then LogPixel = Math.Log10(FreqIndex * 10000.0 / SignalBuffers.Offset) * LogScale
                    GridFreq = 10 ^ (LogPixel / LogScale)
                    ' Lines at pixel 0 or below, or past the right edge, are dropped; GridIndex
                    ' advances only for kept lines, so the three arrays stay in step.
                    If LogPixel > 0 And LogPixel <= picFFT.Width Then
                        ReDim Preserve Griddata(GridIndex)
                        Griddata(GridIndex) = LogPixel
                        ReDim Preserve LogGriddata(GridIndex)
                        LogPos = LogPixel / LogScale
                        LogGriddata(GridIndex) = LogPos
                        ReDim Preserve Griddata1(GridIndex)
                        If SpanHz <= 1000000 Then GridValue = FreqIndex
                        If SpanHz <= 10000000 And SpanHz > 1000000 Then GridValue = FreqIndex * 100.0
                        If SpanHz > 10000000 And SpanHz <= 1000000000 Then GridValue = FreqIndex * 1000.0
                        If SpanHz > 1000000000 Then GridValue = FreqIndex * 10000.0
                        ' Label units step down by 1000 at each band: 2000 becomes 2, 20000
                        ' becomes 20 and 2000000 becomes 2.
                        If GridValue <= 1000 Then Griddata1(GridIndex) = GridValue
                        If GridValue > 1000 And GridValue <= 1000000 Then Griddata1(GridIndex) = GridValue * 0.001
                        If GridValue > 1000000 Then Griddata1(GridIndex) = GridValue * 0.000001
                        GridIndex = GridIndex + 1
                        GridCount = GridCount + 1
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub dlgFFT_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Any failing step is skipped and loading continues.
        On Error Resume Next
        Semaphore = False
        StatusMessages.StatusText = StringTable.DecodeString(38276)
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2
        Dim AppCulture As New CultureInfo(StringTable.DecodeString(7128))
        CultureInfo.DefaultThreadCurrentCulture = AppCulture
        SetLanguageText()
        ' When EncoderState.Int01 is 32, saving, the log-scale button and printing are turned off.
        If EncoderState.Int01 = 32 Then
            Button3.Enabled = False
            Button2.Enabled = False
            btnPrint.Enabled = False
        End If
        SignalBuffers.WindowType = 0
        Dim FftSize As Integer
        Dim PowIndex As Long
        ' WindowType becomes SampleCount rounded up to a power of two. Example: 1000 gives 1024, and
        ' 1024 stays 1024. Below 4, or from 131072 up, it stays 0.
        For PowIndex = 2 To 16
            FftSize = 2 ^ PowIndex
            If FftSize = EncoderState.SampleCount Then
                SignalBuffers.WindowType = EncoderState.SampleCount
                Exit For
            End If
        Next
        If SignalBuffers.WindowType = 0 Then
            For PowIndex = 2 To 16
                FftSize = 2 ^ PowIndex
                Dim NextSize As Long = 2 ^ (PowIndex + 1)
                If EncoderState.SampleCount > FftSize And EncoderState.SampleCount < NextSize Then
                    SignalBuffers.WindowType = NextSize
                    Exit For
                End If
            Next
        End If
        ' The plot uses half the rounded size: 1024 gives 512 bins.
        SignalBuffers.OverlapCount = SignalBuffers.WindowType / 2
        ' Uses SampleCount itself, not the rounded size, and the Offset already set. In this dialog
        ' only lblFREQUncHz recomputes Offset. Example: SampleCount 1000 gives 500 * Offset * 0.000001.
        SignalBuffers.MeanValue = EncoderState.SampleCount / 2 * SignalBuffers.Offset * 0.000001
        MarkerDisplay = False
        picFFT.Invalidate()
        MouseInMarker = False
        StatusMessages.StatusText = StringTable.DecodeString(66225)
        StatusMessages.Show2()
        lblMax.Text = StatusMessages.Value2 & StringTable.DecodeString(3768) & Format(SignalBuffers.RmsValue, "##0.0#####") & StringTable.DecodeString(20946)
        picVRuller.Top = picFFT.Top
        picVRuller.Height = picFFT.Height + 20
        picVRuller.Width = 32
        picGRuller.Top = picFFT.Top + picFFT.Height
        picGRuller.Left = picFFT.Left
        picGRuller.Height = 32
        picGRuller.Width = picFFT.Width + 28
        ' The dB scale is set before its ruler paints YGriddata, and the frequency grid is built
        ' before its ruler reads Griddata.
        Call picVRuller_Set()
        picVRuller.Invalidate()
        Call picGRuller_Set()
        picGRuller.Invalidate()
        picFFT.Invalidate()
        Me.Text = StringTable.DecodeString(66322) & My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
    End Sub

    ''' <summary>
    ''' Recomputes Offset from TimeRangeNs on each call, then turns the pointer position into a
    ''' frequency and a level. The text is placed so lblFreq ends at the plot's right edge. Any
    ''' error leaves the label as it was.
    ''' </summary>
    Private Sub lblFREQUncHz()
        Dim MarkerFreq As Single
        On Error GoTo PROC_ERR
        ' Example: TimeRangeNs 0.5 gives an Offset of 2e9, and Offset * 0.000001 = 2000.
        SignalBuffers.Offset = 1 / (EncoderState.TimeRangeNs * 0.000000001)
        Dim MarkerLevel As Single
        Dim LevelValue As Single
        Dim FreqValue As Single
        If SignalBuffers.IsInverted Then
            ' Example: width 428, MeanValue 50000 and MouseX 215 give 214 * 50000 / 428 = 25000,
            ' and an Offset term of 100 makes 25100.
            FreqValue = (MouseX - 1) * SignalBuffers.MeanValue / picFFT.Width
            MarkerFreq = FreqValue + SignalBuffers.Offset * 0.000001
        End If
        If Not SignalBuffers.IsInverted Then
            ' Log mode: inverts pixel = log10(f) * (width - 2) / log10(OverlapCount - 2) - LogMouse,
            ' the scale and shift the plot uses.
            FreqValue = (picFFT.Width - 2) / Math.Log10(SignalBuffers.OverlapCount - 2)
            Dim LogFreq As Single = 10 ^ ((MouseX + LogMouse) / FreqValue)
            MarkerFreq = LogFreq * SignalBuffers.Offset * 0.000001
        End If
        ' Level below the top edge, shown negated: MouseY 100 with FilterOrder 80 and height 400
        ' gives 20, shown as -20.
        LevelValue = MouseY * SignalBuffers.FilterOrder / picFFT.Height
        MarkerLevel = CSng(Format(LevelValue, "##0.0#####"))
        lblFreq.Text = Format(MarkerFreq, "##0.0#####") & StringTable.DecodeString(65809) & CStr(-1 * MarkerLevel) & StringTable.DecodeString(19566)
        lblFreq.Left = picFFT.Left + picFFT.Width - lblFreq.Width
        lblFreq.Visible = True
PROC_ERR:
    End Sub

    ''' <summary>
    ''' Clears the parent window's toolbar button before closing.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        My.Forms.MDIParent1.ToolStripButton1.Checked = False
        Close()
    End Sub

    ''' <summary>
    ''' After a -90° rotation a point (x, y) lands at device (y, -x). x = -(plot middle) therefore
    ''' starts the text at the plot's vertical middle, 6 px from the left edge, running upward.
    ''' </summary>
    Private Sub dlgFFT_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Dim VFont As New Font("Tahoma", 8)
        Dim VText As String
        Dim VFormat As New StringFormat()
        VText = StringTable.DecodeString(66304)
        Dim VPos As Single = -(picFFT.Top + picFFT.Height / 2)
        e.Graphics.TranslateTransform(0, 0)
        e.Graphics.RotateTransform(-90)
        e.Graphics.DrawString(VText, VFont, New SolidBrush(Color.Black), VPos, 6)
    End Sub

    ''' <summary>
    ''' Captures the plot and both rulers to temp files, prints, then deletes the files. On Error
    ''' Resume Next skips any failure, including deleting a file that is already gone.
    ''' </summary>
    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        On Error Resume Next
        MarkerDisplay = True
        ' Refresh paints at once, so the crosshair is gone from the plot before DrawToBitmap
        ' copies it.
        picFFT.Refresh()
        If memoryImage IsNot Nothing Then memoryImage.Dispose()
        memoryImage = New Bitmap(picFFT.Width, picFFT.Height)
        picFFT.DrawToBitmap(memoryImage, New Rectangle(0, 0, memoryImage.Width, memoryImage.Height))
        Dim TempName As String
        Dim TempPath As String = My.Computer.FileSystem.GetTempFileName()
        TempName = My.Computer.FileSystem.GetName(TempPath)
        memoryImage.Save(TempPath)
        FFT_TEXT = TempPath
        memoryImage.Dispose()
        memoryImage = New Bitmap(picVRuller.Width, picVRuller.Height)
        picVRuller.DrawToBitmap(memoryImage, New Rectangle(0, 0, memoryImage.Width, memoryImage.Height))
        TempPath = My.Computer.FileSystem.GetTempFileName()
        TempName = My.Computer.FileSystem.GetName(TempPath)
        memoryImage.Save(TempPath)
        Marker_TEXT = TempPath
        memoryImage.Dispose()
        memoryImage = New Bitmap(picGRuller.Width, picGRuller.Height)
        picGRuller.DrawToBitmap(memoryImage, New Rectangle(0, 0, memoryImage.Width, memoryImage.Height))
        TempPath = My.Computer.FileSystem.GetTempFileName()
        TempName = My.Computer.FileSystem.GetName(TempPath)
        memoryImage.Save(TempPath)
        IMA_TEXT = TempPath
        PrintDialog1.AllowSomePages = True
        PrintDialog1.ShowHelp = True
        PrintDialog1.Document = docToPrint
        Dim PrintResult As DialogResult = PrintDialog1.ShowDialog()
        PageSetup = New PageSettings()
        PageSetup.Landscape = True
        If PrintResult = DialogResult.OK Then
            docToPrint.DefaultPageSettings.Landscape = True
            ' Print raises docToPrint_PrintPage before returning, so the plot image file can be
            ' deleted right after.
            docToPrint.Print()
            Kill(FFT_TEXT)
        Else
            If Not (PrintResult = DialogResult.OK) Then
                On Error Resume Next
                Kill(FFT_TEXT)
            End If
            ' On cancel the crosshair comes back.
            MarkerDisplay = False
            picFFT.Refresh()
        End If
        Kill(Marker_TEXT)
        Kill(IMA_TEXT)
    End Sub

    Private Sub docToPrint_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles docToPrint.PrintPage
        ' The file stays locked while the Image is open, so it is disposed once drawn, before
        ' btnPrint_Click deletes it.
        Dim FFTImage As Image = Image.FromFile(FFT_TEXT)
        MarkerDisplay = False
        Dim PageLeft, PageTop, GraphWidth, GraphHeight, GraphRight, GraphBottom As Integer
        Dim PageWidth As Long
        Dim PageHeight As Long = PageSetup.PrintableArea.Height
        PageWidth = PageSetup.PrintableArea.Width
        PageLeft = 100
        PageTop = 150
        ' Printable height becomes the graph width and printable width the graph height, giving a
        ' landscape layout: an area 800 wide and 1100 high gives a 900 by 500 graph with its
        ' top-left corner at (100, 150).
        GraphWidth = PageHeight - PageLeft * 2
        GraphHeight = PageWidth - PageTop * 2
        GraphRight = PageLeft + GraphWidth
        GraphBottom = GraphHeight + PageTop
        e.Graphics.DrawImage(FFTImage, PageLeft, PageTop, GraphWidth, GraphHeight)
        FFTImage.Dispose()
        Dim IndexV As Integer
        Dim YScale As Single = VGridY * GraphHeight / SignalBuffers.FilterOrder
        Dim TickY, SubTickY, TickValue, SubTickStep As Single
        Dim SubTick As Short
        Dim AxisX As Single = PageLeft - 2
        e.Graphics.DrawLine(New Pen(Color.Black, 1), AxisX, PageTop, AxisX, GraphHeight + PageTop)
        SubTickStep = YScale / 10
        For IndexV = 0 To YGridX - 1
            TickValue = 0 - VGridY * IndexV
            If IndexV < VGridY Then
                TickY = YScale * IndexV + PageTop
            Else
                TickY = YScale * IndexV + PageTop - 1
            End If
            e.Graphics.DrawLine(New Pen(Color.Black, 1), AxisX, TickY, AxisX - 10, TickY)
            rect1 = New Rectangle(AxisX - 40, TickY - 10, 40, 20)
            e.Graphics.DrawString(CStr(TickValue), StrFont, New SolidBrush(Color.Black), rect1, StrFormat)
            For SubTick = 1 To 4
                SubTickY = SubTickStep * SubTick + TickY
                If SubTickY <= GraphHeight + PageTop Then e.Graphics.DrawLine(New Pen(Color.Black, 1), AxisX, SubTickY, AxisX - 3, SubTickY)
            Next
            SubTickY = SubTickStep * 5 + TickY
            If SubTickY <= GraphHeight + PageTop Then e.Graphics.DrawLine(New Pen(Color.Black, 1), AxisX, SubTickY, AxisX - 5, SubTickY)
            For SubTick = 6 To 10
                SubTickY = SubTickStep * SubTick + TickY
                If SubTickY <= GraphHeight + PageTop Then e.Graphics.DrawLine(New Pen(Color.Black, 1), AxisX, SubTickY, AxisX - 3, SubTickY)
            Next
        Next
        Dim AxisY As Single = GraphHeight + PageTop + 2.5
        Dim XScale As Single = GridVarXStart * GraphWidth / SignalBuffers.MeanValue
        PrintWidth = GraphWidth
        e.Graphics.DrawLine(New Pen(Color.Black, 1), PageLeft, AxisY, GraphWidth + PageLeft, AxisY)
        Dim TickX As Single
        Dim LabelWidth As Single
        Dim LabelText As String
        If SignalBuffers.IsInverted Then
            Dim TickFreq As Single
            Dim TickFreqValue As Single
            ' Linear ticks fall every GridVarXStart, scaled to the printed width; the loop stops
            ' one short of the last grid line.
            For IndexV = 1 To UBound(Griddata) - 1
                TickX = IndexV * XScale + PageLeft + 1
                TickFreq = GridVarXStart * IndexV + SignalBuffers.Offset * 0.000001
                e.Graphics.DrawLine(New Pen(Color.Black, 1), TickX, AxisY, TickX, AxisY + 5)
                lblX.Text = CStr(TickFreq)
                LabelWidth = lblX.Width
                rect1 = New Rectangle(TickX - LabelWidth / 2, AxisY + 5, LabelWidth, 20)
                TickFreqValue = CSng(Format(TickFreq, "##0.0#####"))
                LabelText = TickFreqValue.ToString()
                e.Graphics.DrawString(LabelText, StrFont, New SolidBrush(Color.Black), rect1, StrFormat)
            Next
        End If
        If Not SignalBuffers.IsInverted Then
            Dim PrevLabelEnd As Single = 0
            ' Log ticks use the stored log10 bin numbers times the printed width over
            ' log10(OverlapCount) decades.
            Dim LogXScale As Single = PrintWidth / Math.Log10(SignalBuffers.OverlapCount)
            For IndexV = 1 To UBound(LogGriddata)
                TickX = LogGriddata(IndexV) * LogXScale + PageLeft + 3
                e.Graphics.DrawLine(New Pen(Color.Black, 1), TickX, AxisY, TickX, AxisY + 5)
            Next
            For IndexV = 1 To UBound(LogGriddata)
                TickX = LogGriddata(IndexV) * LogXScale + PageLeft + 1
                lblX.Text = MarkerData(IndexV)
                ' Skips the labels that picGRuller_Paint marked with a space, so the printed
                ' labels match the ruler's last log-mode paint.
                If lblX.Text <> " " Then
                    LabelWidth = lblX.Width
                    rect1 = New Rectangle(TickX - LabelWidth / 2, AxisY + 5, LabelWidth, 20)
                    LabelText = lblX.Text
                    e.Graphics.DrawString(LabelText, StrFont, New SolidBrush(Color.Black), rect1, StrFormat)
                    PrevLabelEnd = TickX + LabelWidth / 2
                End If
            Next
        End If
        Dim FooterText As String
        Dim FooterX, FooterY As Integer
        FooterText = StringTable.DecodeString(19419)
        FooterX = PageLeft + GraphWidth / 2
        FooterY = PageTop + GraphHeight + 33
        e.Graphics.DrawString(FooterText, New Font(StringTable.DecodeString(66240), 10, FontStyle.Regular), Brushes.Black, FooterX, FooterY)
        lblPRINT.Text = EncoderState.OpenedFileName
        FooterText = lblPRINT.Text
        FooterX = FooterX - lblPRINT.Width / 2
        FooterY = FooterY + 20
        e.Graphics.DrawString(FooterText, New Font(StringTable.DecodeString(66240), 10, FontStyle.Regular), Brushes.Black, FooterX, FooterY)
        lblPRINT.Text = StringTable.DecodeString(66251)
        FooterText = lblPRINT.Text
        FooterX = PageLeft
        FooterY = FooterY + 20
        e.Graphics.DrawString(FooterText, New Font(StringTable.DecodeString(66240), 8, FontStyle.Regular), Brushes.Black, FooterX, FooterY)
        ' The text of lblMax is repeated above the graph.
        FooterText = lblMax.Text
        FooterX = PageLeft
        FooterY = PageTop - 20
        e.Graphics.DrawString(FooterText, New Font(StringTable.DecodeString(66240), 10, FontStyle.Regular), Brushes.Black, FooterX, FooterY)
        Dim VFont As Font
        Dim VText As String
        Dim VFormat As StringFormat
        VFont = New Font("Tahoma", 8)
        VFormat = New StringFormat()
        VText = StringTable.DecodeString(66304)
        ' Same rotation as dlgFFT_Paint: the title runs upward from the graph's vertical middle,
        ' 20 units from the left edge.
        TickY = -(PageTop + GraphHeight / 2)
        e.Graphics.TranslateTransform(0, 0)
        e.Graphics.RotateTransform(-90)
        e.Graphics.DrawString(VText, VFont, New SolidBrush(Color.Black), TickY, 20)
        Dim Margin, MarginRight, MarginBottom As Integer
        Margin = PageHeight / 50
        MarginRight = PageHeight - Margin
        MarginBottom = PageWidth - Margin
        e.Graphics.Dispose()
    End Sub

    ''' <summary>
    ''' Same count as Set_Grid_Ruler but spaced by the exact fractional XGridStep: GridVarXStart
    ''' 10000, width 428 and MeanValue 50000 give 85.2, 170.4 and so on.
    ''' </summary>
    Private Sub Set_Linear_Grid()
        ReDim Griddata(XGridCount)
        XGridStep = GridVarXStart * (picFFT.Width - 2) / SignalBuffers.MeanValue
        Dim IndexG As Integer
        Dim GridXPixel As Single
        For IndexG = 1 To XGridCount
            GridXPixel = IndexG * XGridStep
            Griddata(IndexG) = GridXPixel
        Next
    End Sub

    Private Sub picGRuller_Click(sender As Object, e As EventArgs) Handles picGRuller.Click

    End Sub

    Private Sub picVRuller_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picVRuller.Click
    End Sub

    Private Sub lblFreq_Click(sender As Object, e As EventArgs) Handles lblFreq.Click

    End Sub

    ''' <summary>
    ''' Joins the five table strings with | into SF.Filter. On an OK result with a non-empty file
    ''' name, it stores the name in EncoderState.ImageSaveFolder and maps its extension to
    ''' ImageExportFormat.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click ' Data Save .bmp .png .gif .tif .jpg


        Dim filter As String
        Dim filter1 As String
        Dim filter2 As String
        Dim filter3 As String
        Dim filter4 As String
        filter = StringTable.DecodeString(54310)
        filter1 = StringTable.DecodeString(54337)
        filter2 = StringTable.DecodeString(54364)
        filter3 = StringTable.DecodeString(54391)
        filter4 = StringTable.DecodeString(54418)
        SF.Filter = filter & "|" & filter1 & "|" & filter2 & "|" & filter3 & "|" & filter4
        Dim SaveResult As DialogResult = SF.ShowDialog()
        If (SaveResult = DialogResult.OK) And (SF.FileName <> "") Then
            EncoderState.ImageSaveFolder = SF.FileName
            Select Case System.IO.Path.GetExtension(EncoderState.ImageSaveFolder)
                ' ImageExportFormat indexes formats in the order GetImage checks them: Bmp, Gif, Png, Jpeg,
                ' Tiff. An extension that matches none keeps the previous ImageExportFormat.
                Case StringTable.DecodeString(54449) : EncoderState.ImageExportFormat = 0
                Case StringTable.DecodeString(54458) : EncoderState.ImageExportFormat = 1
                Case StringTable.DecodeString(54467) : EncoderState.ImageExportFormat = 2
                Case StringTable.DecodeString(54476) : EncoderState.ImageExportFormat = 3
                Case StringTable.DecodeString(54485) : EncoderState.ImageExportFormat = 4
            End Select
            SF.Dispose()
            ' The image is written on the next Timer1 tick, after this handler returns, with the
            ' wait cursor shown meanwhile.
            Cursor = Cursors.WaitCursor
            Timer1.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' The timer turns itself off after a single save, so each click writes one file.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        GetImage()

        Timer1.Enabled = False
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Writes the form capture in the format numbered by ImageExportFormat; any other number writes
    ''' nothing, though the beep still sounds.
    ''' </summary>
    Public Sub GetImage()
        Dim bmp As Bitmap
        bmp = SaveBMP()


        If EncoderState.ImageExportFormat = 0 Then bmp.Save(EncoderState.ImageSaveFolder, System.Drawing.Imaging.ImageFormat.Bmp)
        If EncoderState.ImageExportFormat = 1 Then bmp.Save(EncoderState.ImageSaveFolder, System.Drawing.Imaging.ImageFormat.Gif)
        If EncoderState.ImageExportFormat = 2 Then bmp.Save(EncoderState.ImageSaveFolder, System.Drawing.Imaging.ImageFormat.Png)
        If EncoderState.ImageExportFormat = 3 Then bmp.Save(EncoderState.ImageSaveFolder, System.Drawing.Imaging.ImageFormat.Jpeg)
        If EncoderState.ImageExportFormat = 4 Then bmp.Save(EncoderState.ImageSaveFolder, System.Drawing.Imaging.ImageFormat.Tiff)
        bmp.Dispose()

        Beep()


    End Sub

    ''' <summary>
    ''' Copies the form's on-screen pixels into a bitmap, from the left edge to a sixth of
    ''' OK_Button's width past its right edge, and down to Button1.Top, so the button row below is
    ''' left out. Example: OK_Button at left 500 with width 90 gives a width of 605.
    ''' </summary>
    Private Function SaveBMP() As Bitmap
        Dim g1 As Graphics = Me.CreateGraphics()

        ' The copy takes what the screen shows, so the form is first brought above other windows.
        Me.BringToFront()

        Dim w As Single
        w = OK_Button.Left + OK_Button.Width
        w = w + OK_Button.Width / 6
        Dim bmp As New Bitmap(w, Button1.Top, g1)


        Dim panelGraph As Graphics = Graphics.FromImage(bmp)
        Dim hdcSrc As IntPtr = panelGraph.GetHdc()
        Dim hdcDest As IntPtr = g1.GetHdc()
        ' BitBlt's first handle receives the pixels, so the bitmap handle is filled from the form
        ' handle.
        BitBlt(hdcSrc, 0, 0, w, Button1.Top, hdcDest, 0, 0, SRCCOPY)
        ' Both handles are released before the Graphics objects are disposed, as GetHdc requires,
        ' leaving the copied pixels in the bitmap.
        g1.ReleaseHdc(hdcDest)
        panelGraph.ReleaseHdc(hdcSrc)
        g1.Dispose()
        panelGraph.Dispose()


        Return bmp
    End Function

    Private Sub MsgBox_DataGRUNCHZ_MouseClick(sender As Object, e As EventArgs)
        ' Recomputes MeanValue from the rounded WindowType rather than SampleCount and shows it:
        ' WindowType 1024 with an Offset term of 100 gives 51200.
        SignalBuffers.MeanValue = SignalBuffers.WindowType / 2 * SignalBuffers.Offset * 0.000001
        MsgBox(SignalBuffers.MeanValue)
    End Sub

    ''' <summary>
    ''' Each control's Tag is passed through StatusMessages, and the resulting Value2 becomes that
    ''' control's text.
    ''' </summary>
    Private Sub SetLanguageText()
        StatusMessages.StatusText = CStr(Button2.Tag)
        StatusMessages.Show2()
        Button2.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button1.Tag)
        StatusMessages.Show2()
        Button1.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(Button3.Tag)
        StatusMessages.Show2()
        Button3.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(OK_Button.Tag)
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(btnPrint.Tag)
        StatusMessages.Show2()
        btnPrint.Text = StatusMessages.Value2
        StatusMessages.StatusText = CStr(lblMHZ.Tag)
        StatusMessages.Show2()
        lblMHZ.Text = StatusMessages.Value2
    End Sub
End Class
End Namespace
