' Builds the colors, brushes and pens for drawing on picWattefall, polls the depth text box, and
' recomputes a depth constant. Color values come from Globals.Grid, Globals.HeaderLabels or the
' form's marker fields, and every result is written into the shared DrawState and PlotSettings
' objects for other drawing code to read. tmrString reads txtStringD on each tick, flips
' _isPanning so strIndexBeep alternates between two values, and repaints; ResetStringInput resets
' that state and starts the timer. RecalculateDC_Depth converts EncoderState.Factor31 into
' _aspectRatio, then runs CalculateDapthValue, RecalculateDepth and UpdateRulers in turn.
Imports System.ComponentModel
Imports App


Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads red, green and blue from columns 1 to 3 of the grid row at DrawState.SelectedRow. CInt
    ''' throws on a non-numeric cell. Color.FromArgb throws on any channel outside 0 to 255.
    ''' Color_Ruler is shared with CreateShaprBrash, so whichever of the two runs last decides its
    ''' value.
    ''' </summary>
    Private Sub ApplyStoredColor()
        DrawState.ColorR = CInt(Globals.Grid(DrawState.SelectedRow, 1))
        DrawState.ColorG = CInt(Globals.Grid(DrawState.SelectedRow, 2))
        DrawState.ColorB = CInt(Globals.Grid(DrawState.SelectedRow, 3))
        Dim int_alpha As Short
        ' Color.FromArgb throws if this lands outside 0 to 255, for example when varTranspProz is
        ' above 100.
        int_alpha = CShort(255 - (DrawState.varTranspProz * 255) / 100)
        DrawState.Color_Ruler = Color.FromArgb(int_alpha, DrawState.ColorR, DrawState.ColorG, DrawState.ColorB)

        DrawState.StoredColorBrush = New SolidBrush(DrawState.Color_Ruler)
    End Sub

    'Ruler
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

    ''' <summary>
    ''' Uses the same alpha formula as ApplyStoredColor, but takes red, green and blue from
    ''' HeaderLabels 1 to 3 and stores the brush in SolidBrushRuleCollor.
    ''' </summary>
    Public Sub CreateShaprBrash()
        DrawState.ColorR = CInt(Globals.HeaderLabels(1))
        DrawState.ColorG = CInt(Globals.HeaderLabels(2))
        DrawState.ColorB = CInt(Globals.HeaderLabels(3))
        Dim int_alpha As Short
        ' varTranspProz acts as transparency, so 0 is opaque. For example, 30 gives 255 - 76.5 =
        ' 178.5, which CShort rounds to even, giving 178.
        int_alpha = CShort(255 - (DrawState.varTranspProz * 255) / 100)
        DrawState.Color_Ruler = Color.FromArgb(int_alpha, DrawState.ColorR, DrawState.ColorG, DrawState.ColorB)

        DrawState.SolidBrushRuleCollor = New SolidBrush(DrawState.Color_Ruler)

    End Sub

    Private Sub UpdateStringTick(sender As Object, e As EventArgs) Handles tmrString.Tick
        ' Lets pending window messages run before the text box is read.
        Application.DoEvents()
        ' Any runtime error below jumps to the label and disables the timer, so polling stops
        ' after the first failure.
        On Error GoTo ShitStingLine
        If Not DrawState.TimeDepth Then
            DrawState.CurrentDepthString = Me.txtStringD.Text


        Else
            DrawState.CurrentDepthString = Me.txtStringD.Text
        End If

        ' When the text equals the table string, successive ticks alternate strIndexBeep between
        ' Nothing and that string. A tick that finds _isPanning False sets it True and returns
        ' early. The next tick sets it back to False, and then the second If is skipped because
        ' the text is unchanged.
        If DrawState.CurrentDepthString = StringTable.DecodeString(11732) Then

            If _isPanning = False Then
                _isPanning = True
                DrawState.strIndexBeep = Nothing

                Me.picWattefall.Refresh()
                Return
            End If
            If _isPanning = True Then
                _isPanning = False
                DrawState.strIndexBeep = StringTable.DecodeString(11732)
                Me.picWattefall.Refresh()
            End If
        End If
        ' For any other text, strIndexBeep alternates between the typed text and the typed text
        ' followed by the table string. Invalidate queues the repaint rather than painting at
        ' once.
        If DrawState.CurrentDepthString <> StringTable.DecodeString(11732) Then

            If _isPanning = False Then
                _isPanning = True

                DrawState.strIndexBeep = DrawState.CurrentDepthString

                Me.picWattefall.Invalidate()
                Return
            End If
            If _isPanning = True Then
                _isPanning = False

                DrawState.strIndexBeep = DrawState.CurrentDepthString & StringTable.DecodeString(11732)

                Me.picWattefall.Invalidate()

            End If
        End If
        Return
ShitStingLine:
        Me.tmrString.Enabled = False
    End Sub

    Private Sub lblNewString_Click(sender As Object, e As EventArgs) Handles lblNewString.Click

    End Sub

    ''' <summary>
    ''' CShort throws if ManualIndex is outside the Short range. Clearing _isPanning makes the first
    ''' tick after this take the first branch of UpdateStringTick. Text is loaded from column 20 of
    ''' the selected grid row, and the caret is placed after its last character.
    ''' </summary>
    Private Sub ResetStringInput(sender As Object, e As EventArgs)
        DrawState.ManualIndexShort = CShort(DrawState.ManualIndex)
        DrawState.DrawMode = 4
        DrawState.strIndexBeep = Nothing
        _isPanning = False
        tmrString.Enabled = True
        Globals.IsPrinting = False
        DrawState.TimeDepth = True
        txtStringD.Text = Globals.Grid(DrawState.SelectedRow, 20)
        txtStringD.Focus()
        txtStringD.Select(Len(txtStringD.Text), 0)
        picWattefall.Refresh()
    End Sub

#Region "TIME tmrDepth"
    ''' <summary>
    ''' Both branches switch the timer off, so a zero or positive factor causes one run only, and
    ''' only a positive factor recalculates. A negative Factor31 matches neither branch, so the
    ''' timer keeps ticking.
    ''' </summary>
    Private Sub TickDepthTimer(sender As Object, e As EventArgs) Handles tmrDepth.Tick
        If EncoderState.Factor31 > 0 Then
            tmrDepth.Enabled = False
            Call RecalculateDC_Depth()
            Me.lblDoDepth.Text = 0
            picWattefall.Refresh()
        End If
        If EncoderState.Factor31 = 0 Then
            tmrDepth.Enabled = False
            lblDoDepth.Text = 0
            picWattefall.Refresh()
        End If
    End Sub
#End Region
    '--Press module button and do recalculation "DoDepth"
    Public Sub RecalculateDC_Depth()
        '--New Recalculation
        Dim sngZeroDapth As Single
        ' LengthUnitCode picks the unit, and each case converts to metres: 1 divides by 100, 2 by feet
        ' per metre, 3 by inches per metre. Any other code leaves the depth at 0.
        If EncoderState.LengthUnitCode = 0 Then
            ' Code 0 takes Factor31 unchanged as metres.
            sngZeroDapth = EncoderState.Factor31
        End If
        If EncoderState.LengthUnitCode = 1 Then
            sngZeroDapth = EncoderState.Factor31 / 100
        End If
        If EncoderState.LengthUnitCode = 2 Then
            sngZeroDapth = EncoderState.Factor31 / 3.2808399
        End If
        If EncoderState.LengthUnitCode = 3 Then
            sngZeroDapth = EncoderState.Factor31 / 39.3700787
        End If
        Dim sngSmpleLeanght As Single
        Dim sngRatioDC_DO As Single
        ' This is Single division, so a zero _sampleCount yields infinity or NaN rather than an
        ' exception.
        sngRatioDC_DO = (_channelWidth * _channelSpare) / (_sampleCount)
        ' _channelWidth cancels out, leaving depth * _sampleCount / _channelSpare. For example, a
        ' depth of 2, 1000 samples and a spare of 4 give 500.
        sngSmpleLeanght = sngZeroDapth * _channelWidth / sngRatioDC_DO
        ' Operators apply as ((width * 0.3 / length) * 0.5) squared. For example, a width of 800
        ' and a length of 500 give 0.24 squared, which is 0.0576.
        Dim IndexMomentUnRounded As Single = (_channelWidth * 0.3 / sngSmpleLeanght * 0.5) ^ 2
        ' Formatting to six decimals and parsing back rounds the value to six places, so 0.0576
        ' becomes "000.057600" and then 0.0576.
        _aspectRatio = CSng(Format(IndexMomentUnRounded, "#####000.000000"))
        lblDconst.Text = _aspectRatio

        Call CalculateDapthValue()
        Call RecalculateDepth()
        Call UpdateRulers()
    End Sub

    Private Sub HandleFormClosing(sender As Object, e As CancelEventArgs)

    End Sub
#Region "YouIndexOnRuler"

    Private Sub HandleMouseEvent(sender As Object, e As MouseEventArgs) Handles picWattefall.MouseWheel

    End Sub

    Private Sub HandleLayout(sender As Object, e As LayoutEventArgs) Handles picWattefall.Layout

    End Sub
    Public Sub GetObject()
    End Sub

    Private Sub HandleResize2(sender As Object, e As EventArgs)

    End Sub
#End Region
    Private Sub HandleGiveFeedback(sender As Object, e As GiveFeedbackEventArgs) Handles picWattefall.GiveFeedback

    End Sub

    ''' <summary>
    ''' Reads red, green and blue from the _marker fields and stores them in PlotSettings.PlotWidth,
    ''' PlotHeight and GridCount before building AxisColor. FromArgb throws on any channel outside 0
    ''' to 255.
    ''' </summary>
    Private Sub CreateMarkerPen()

        PlotSettings.PlotWidth = _markerRed
        PlotSettings.PlotHeight = _markerGreen
        PlotSettings.GridCount = _markerBlue

        PlotSettings.AxisColor = Color.FromArgb(PlotSettings.PlotWidth, PlotSettings.PlotHeight, PlotSettings.GridCount)
        Dim tmp_PenXY As SolidBrush = New SolidBrush(PlotSettings.AxisColor)
        PlotSettings.AxisPen = New Pen(tmp_PenXY)

        PlotSettings.AxisPen.Width = 1
        PlotSettings.AxisPen.Color = PlotSettings.AxisColor

        ' _lineWidth selects the style: 0 is solid, 1 is dotted and 2 is dashed. Any other value
        ' keeps the new pen's default solid style.
        If _lineWidth = 0 Then 'solid line
            PlotSettings.AxisPen.DashCap = Drawing2D.DashCap.Round
            PlotSettings.AxisPen.DashStyle = Drawing2D.DashStyle.Solid

        End If

        If _lineWidth = 1 Then 'dotted line
            PlotSettings.AxisPen.DashCap = Drawing2D.DashCap.Round
            ' Dash pattern entries are multiples of the pen width, so at width 1 the dashes are
            ' 1-unit dots and gaps. Setting DashPattern also switches DashStyle to Custom.
            PlotSettings.AxisPen.DashPattern = New Single() {1, 1, 1, 1}
        End If

        If _lineWidth = 2 Then 'dashed line
            PlotSettings.AxisPen.DashCap = Drawing2D.DashCap.Round
            PlotSettings.AxisPen.DashPattern = New Single() {5, 2, 5, 2}
        End If

    End Sub
    ''' <summary>
    ''' Mirrors CreateMarkerPen for GridPen, taking the color from _markerCount, _layerCount and
    ''' _tracePointCount and the style from _penWidth.
    ''' </summary>
    Public Sub CreatePen_UserMarkers()

        PlotSettings.MinX = _markerCount
        PlotSettings.MaxX = _layerCount
        PlotSettings.MinY = _tracePointCount

        PlotSettings.GridColor = Color.FromArgb(PlotSettings.MinX, PlotSettings.MaxX, PlotSettings.MinY)
        Dim tmp_PenMarkers As SolidBrush = New SolidBrush(PlotSettings.GridColor)

        PlotSettings.GridPen = New Pen(tmp_PenMarkers)
        PlotSettings.GridPen.Width = 1
        PlotSettings.GridPen.Color = PlotSettings.GridColor

        If _penWidth = 0 Then 'solid line
            PlotSettings.GridPen.DashCap = Drawing2D.DashCap.Round
            PlotSettings.GridPen.DashStyle = Drawing2D.DashStyle.Solid

        End If

        If _penWidth = 1 Then 'dotted line
            PlotSettings.GridPen.DashCap = Drawing2D.DashCap.Round
            PlotSettings.GridPen.DashPattern = New Single() {1, 1, 1, 1}
        End If

        If _penWidth = 2 Then 'dashed line
            PlotSettings.GridPen.DashCap = Drawing2D.DashCap.Round
            PlotSettings.GridPen.DashPattern = New Single() {5, 2, 5, 2}
        End If

    End Sub

    ''' <summary>
    ''' CInt throws if lblMarkerAm does not hold a number. The color fields here use the same
    ''' mapping that the two pen builders write, and this method builds no pen itself.
    ''' </summary>
    Public Sub GetMarkersSettings()

        EncoderState.MarkerCount = CInt(lblMarkerAm.Text)

        PlotSettings.PlotWidth = _markerRed
        PlotSettings.PlotHeight = _markerGreen
        PlotSettings.GridCount = _markerBlue
        PlotSettings.RightMargin = _lineWidth
        PlotSettings.TopMargin = _markerSize2
        PlotSettings.LeftMargin = _markerWeight

        PlotSettings.MinX = _markerCount
        PlotSettings.MaxX = _layerCount
        PlotSettings.MinY = _tracePointCount
        PlotSettings.FontSize = _penWidth
        PlotSettings.Precision = _dotStyle
        PlotSettings.LineStyle = _endIndex2

    End Sub


    Private Sub AddMarkerClick(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        ' These two values are set just before AddMarker is called on the default MarkersTools
        ' form instance.
        PlotSettings.ElapsedTicks = SignalBuffers.StartSample - 1
        PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
        My.Forms.MarkersTools.AddMarker()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub picWattefall_StyleChanged(sender As Object, e As EventArgs) Handles picWattefall.StyleChanged

    End Sub

End Class

End Namespace
