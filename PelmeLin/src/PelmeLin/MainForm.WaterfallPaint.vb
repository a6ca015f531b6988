' Paints the overlays on top of the waterfall picture box on each repaint: cursors, crop boxes,
' the shape being dragged, shapes stored in Globals.Grid, hyperbola fits, picked tracks, trace
' markers and GPS or coordinate labels. A trace number becomes a pixel through the visible window,
' x = (trace - k) * width / _windowSize, and a value becomes a pixel by scaling with height /
' (MaxIndex - MinIndex). Switches come from label texts and from shared modules such as DrawState,
' Globals, HyperbolaState and RuntimeOptions. Some steps write back into them, including
' AppSettings3 flags, DrawState coordinates, MinIndex and MaxIndex, so later steps see the new
' values. Each layer is painted over the ones drawn before it.
Option Strict Off
Option Explicit On

Imports App

Namespace PelmeLin
    Partial Public Class MainForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Runs on each repaint of picWattefall and draws only through e.Graphics. With the On
        ''' Error Resume Next below, a statement that fails is skipped and painting goes on with the
        ''' next statement. A failure might be an index past an array bound or a text that will not
        ''' convert, so one bad value drops a single line or shape rather than the whole frame.
        ''' </summary>
        Private Sub PaintWaterfall(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.PaintEventArgs) _
                                   Handles picWattefall.Paint
            'drawing screen
            On Error Resume Next

            ' Row index of the stored-shape loop further down. Until that loop starts it still
            ' holds its initial 0, and the page-4 text test in the preview compares
            ' Globals.FontSize against that value.
            Dim hlplon As Long
            Dim ay2 As Single
            ' Point count for a freehand row. It is set from column 6 minus one of a type-2 row
            ' and is kept for later rows until another type-2 row changes it.
            Dim StartX1 As Integer
            ' Top of a hyperbola label: the curve's y at its apex minus 18 px.
            Dim LabelY As Single
            Dim F1 As Long
            Dim sx, SpX1, sy1, SpY1 As Single
            Dim bmp As Bitmap
            Dim txtSize As SizeF
            Dim Pen1 As Pen
            Dim PenYel As New Pen(SignalBuffers.PlotColor, 1)
            Dim hgh As Single = picWattefall.Height
            Dim PWhit As New Pen(_peakColor, 1)

            Dim g As Graphics = e.Graphics
            ' Hatch brush for every crop or selection box: a 5 percent dot pattern in _lastColor
            ' over a transparent background, so the waterfall stays visible under the box.
            Dim myBrush As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent05, _lastColor, Color.Transparent)
            ' Colour of the small circle drawn when SignalBuffers.UseLogScale is on, built from
            ' three sample-index fields as red, green and blue. Color.FromArgb rejects any
            ' component outside 0 to 255.
            Dim Mehcolor As Color = Color.FromArgb(_sampleIndexB, _sampleIndexC, _sampleIndexD)
            Dim PenX As New Pen(Mehcolor, 2)
            Dim FileNum As Integer = FreeFile()
            Dim Row As String = ""
            Dim Row001 As String = ""
            ' GL is a column cursor while freehand points are read, and later the absolute trace
            ' number in the GPS marker loops.
            Dim i, GL As Long
            Dim sy As Single
            ' Font for the GPS and coordinate labels at the end of the method; its family name
            ' comes from the string table.
            Dim TextFont As New Font(StringTable.DecodeString(43074), 8)

            ' Last visible column counted from k. It is reused further down as a loop counter, so
            ' a later step reads whatever value the branches that have run so far left in it.
            Dim CI0 As Long
            Dim AAY1 As Single
            Dim path As New Drawing2D.GraphicsPath()
            ' First trace shown on screen; every trace-to-pixel conversion subtracts k before
            ' scaling.
            Dim k As Long
            ' Type used for drawing: the page type when the shape being edited is drawn, otherwise
            ' the preview mode or the stored row's type.
            Dim SeriesType As Short

            ' Choose the visible range. With fewer samples than the window everything fits, so k
            ' is 1 and CI0 is the last sample; otherwise k follows the horizontal scroll bar.
            ' Example: 300 samples and a 500-trace window give CI0 = 299 and k = 1. With 2000
            ' samples, the same window and a scroll value of 700, CI0 = 499 and k = 700.
            If _sampleCount3 < _windowSize Then
                CI0 = _sampleCount3 - 1
                k = 1
            Else
                CI0 = _windowSize - 1
                k = HorizontalScroll.Value
            End If
            '*************************************************
            If lblUSEGPS.Text = StringTable.DecodeString(12172) Then AppSettings3.IsReady = False
            ' These label-driven assignments fill the AppSettings3 flags that the GPS marker block
            ' near the end reads, so they must run before it. A lblUSEGPS text that matches
            ' neither table string leaves IsReady as it was.
            If lblUSEGPS.Text = StringTable.DecodeString(9950) Then AppSettings3.IsReady = True
            If lblDrawGPS_Markers.Text = 1 Then
                AppSettings3.IsRecording = True
            Else
                AppSettings3.IsRecording = False
            End If


            ' IsLogging is off only when lblSt matches the table string; any other text turns it
            ' on.
            If lblSt.Text = StringTable.DecodeString(12172) Then AppSettings3.IsLogging = False Else AppSettings3.IsLogging = True

            ' -1 in either drag offset means there is no drag point. Only when both are 0 or more
            ' is a red crosshair drawn through the point, spanning the full width and height.
            If _dragOffsetX > -1 And _dragOffsetY > -1 Then
                g.DrawLine(Pens.Red, _dragOffsetX, 0, _dragOffsetX, picWattefall.Height)
                g.DrawLine(Pens.Red, 0, _dragOffsetY, picWattefall.Width, _dragOffsetY)
            End If

            ' Gradient arrow from (_smoothingFactor, _decayRate) to (_attackRate, _releaseRate),
            ' drawn only when lblDistCalc reads 1. It is skipped while _decayRate or _releaseRate
            ' is 0.
            If lblDistCalc.Text = "1" Then
                Dim startR As Short
                If _decayRate <> 0 And _releaseRate <> 0 Then

                    ' Start colour: each channel is 128 plus the first buffer entry, clamped to
                    ' 0..255 so Color.FromArgb accepts it. Example: a buffer value of 200 gives
                    ' 328 and clamps to 255, -150 gives -22 and clamps to 0, and 10 gives 138.
                    startR = 128 + _bufferA(0)
                    Dim startG As Short = 128 + _bufferB(0)
                    Dim startB As Short = 128 + _blueValues(0)
                    If startR > 255 Then startR = 255
                    If startG > 255 Then startG = 255
                    If startB > 255 Then startB = 255
                    If startR < 0 Then startR = 0
                    If startG < 0 Then startG = 0
                    If startB < 0 Then startB = 0

                    ' End colour uses entry 254 of the same three buffers and is clamped the same
                    ' way, so each buffer needs at least 255 entries.
                    Dim endR As Short = 128 + _bufferA(254)
                    Dim endG As Short = 128 + _bufferB(254)
                    Dim endB As Short = 128 + _blueValues(254)
                    If endR > 255 Then endR = 255
                    If endG > 255 Then endG = 255
                    If endB > 255 Then endB = 255
                    If endR < 0 Then endR = 0
                    If endG < 0 Then endG = 0
                    If endB < 0 Then endB = 0

                    ' The gradient is defined over a fixed 10 by 10 rectangle at 45 degrees. With
                    ' the brush's default tiling it repeats along a longer line instead of
                    ' stretching between the two end points.
                    Dim lgBrush As New System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(10, 10, 10, 10), Color.FromArgb(startR, startG, startB), Color.FromArgb(endR, endG, endB), 45.0F)
                    ' A 6 px pen with a round anchor at the start and an arrow anchor at the end.
                    ' The pen and the brush are disposed straight after the single DrawLine.
                    Dim dash As New Pen(lgBrush, 6)
                    dash.StartCap = System.Drawing.Drawing2D.LineCap.RoundAnchor
                    dash.EndCap = System.Drawing.Drawing2D.LineCap.ArrowAnchor

                    g.DrawLine(dash, _smoothingFactor, _decayRate, _attackRate, _releaseRate)
                    dash.Dispose()
                    lgBrush.Dispose()

                End If

            End If
            '******************************************************
            If SignalBuffers.IsLooped = True Then If lblSurf.Text = StringTable.DecodeString(9950) Then g.DrawLine(Pens.Red, 0, CInt(EncoderState.WaterfallMouseY), picWattefall.Width, CInt(EncoderState.WaterfallMouseY))
            '****************************
            If SignalBuffers.IsNormalized Then

                ' In normalized mode the crop box is outlined with _cursorPen and then hatched.
                ' Its left and top are _cropLeft and _cropTop, its width is _selectionX2 and its
                ' height _cropSpan.
                g.DrawRectangle(_cursorPen, _cropLeft, _cropTop, _selectionX2, _cropSpan)
                g.FillRectangle(myBrush, _cropLeft, _cropTop, _selectionX2, _cropSpan)

            End If

            ' Depth cursor: a dashed cross centred on (Factor20, WaterfallMouseY). It is red only
            ' when entry 254 of both _bufferA and _bufferB is above 253, and black otherwise.
            If lblDoDepth.Text = 1 Then
                Dim Hi, Wi As Short
                Dim srcColor As Color
                Dim hlp2 As Object

                ' Wi is used for both the horizontal and vertical half-arms of the cross. An 800
                ' px wide box gives an 80 by 80 cross centred on (Factor20, WaterfallMouseY).
                Wi = picWattefall.Width / 20 ' size ellipse
                Hi = picWattefall.Height / 10

                If _bufferA(254) > 253 And _bufferB(254) > 253 Then
                    srcColor = Color.Red
                Else
                    srcColor = Color.Black
                End If

                hlp2 = New Pen(srcColor, 2)
                ' The pen is held as Object, and its dash setting is assigned late-bound through
                ' CallByName using a property name read from the string table.
                CallByName(hlp2, StringTable.DecodeString(78163), CallType.Let, Drawing2D.DashStyle.Dash)
                g.DrawLine(hlp2, EncoderState.Factor20 - Wi, EncoderState.WaterfallMouseY, EncoderState.Factor20 + Wi, EncoderState.WaterfallMouseY)
                g.DrawLine(hlp2, EncoderState.Factor20, EncoderState.WaterfallMouseY + Wi, EncoderState.Factor20, EncoderState.WaterfallMouseY - Wi)


            End If

            ' Drawing layer, active only when lblDrawing matches the table string. First the shape
            ' being dragged is previewed from DrawState. From L4 onward the rows stored in
            ' Globals.Grid are painted again.
            If lblDrawing.Text = StringTable.DecodeString(9950) Then

                Dim ShapeType As Integer
                Dim RSize As Single
                Dim NewStr() As String
                Dim i21 As Integer
                Dim w1, h2 As Single
                Dim UB As Short
                Dim ct02 As Integer

                ' The live preview runs only while drawing mode is on and the mouse button is
                ' down.
                If DrawState.IsDrawingMode Then
                    If DrawState.MouseIsDown Then
                        ' A drag of 5 units or less in both directions counts as a click and jumps
                        ' straight to the stored shapes, except in text mode 4, which still draws.
                        ' Example: anchor (100, 40) with end (103, 44) skips the preview, while
                        ' end (106, 44) does not.
                        If Math.Abs(DrawState.AnchorTrace - DrawState.EndPosition) <= 5 And Math.Abs(DrawState.AnchorDepth - DrawState.EndAmplitude) <= 5 Then
                            If DrawState.DrawMode <> 4 Then GoTo L4
                        End If


                        ' Every mode except text rebuilds DrawState's dashed pen before the
                        ' preview is drawn.
                        If DrawState.DrawMode = 4 Then
                        Else
                            CreateDashedPen()
                        End If

                        ' Ellipses (1, 10), arrow lines (3), rectangles (5) and lines (8) take
                        ' their corners from Globals.HeaderLabels 6 to 9. Columns 6 and 8 are
                        ' trace numbers converted through k and _windowSize, and 7 and 9 are
                        ' values scaled by height / (MaxIndex - MinIndex). Example: width 1000,
                        ' window 500, k 100 and column 6 = 350 give x = 500; height 400, MaxIndex
                        ' - MinIndex = 200 and column 7 = 50 give y = 100.
                        If DrawState.DrawMode = 1 Or DrawState.DrawMode = 10 Or DrawState.DrawMode = 3 Or DrawState.DrawMode = 5 Or DrawState.DrawMode = 8 Then

                            DrawState.X1 = (CDbl(Globals.HeaderLabels(6)) - k) * picWattefall.Width / _windowSize  ' start
                            DrawState.Y1 = CDbl(Globals.HeaderLabels(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                            DrawState.X2 = (CDbl(Globals.HeaderLabels(8)) - k) * picWattefall.Width / _windowSize  ' end
                            DrawState.Y2 = CDbl(Globals.HeaderLabels(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end
                            ' The corners are also kept in four fields: _topOffset and
                            ' _rightOffset get the x values, _shapeStartY and _bottomOffset the y
                            ' values. The width and height below are read from these fields, so in
                            ' the other modes they keep whatever an earlier paint left.
                            _topOffset = DrawState.X1
                            _shapeStartY = DrawState.Y1
                            _rightOffset = DrawState.X2
                            _bottomOffset = DrawState.Y2
                        End If

                        DrawState.RectHeight = Math.Abs(_bottomOffset - _shapeStartY)
                        DrawState.RectWidth = Math.Abs(_rightOffset - _topOffset)

                        If DrawState.DrawMode = 1 Or DrawState.DrawMode = 10 Then
                            '************************************************

                            SeriesType = DrawState.DrawMode ' Series Type

                            ' GDI+ draws from the top-left corner, so the smaller x and the
                            ' smaller y of the two corners are taken. Example: start (300, 200)
                            ' and end (100, 50) give a box at (100, 50) that is 200 wide and 150
                            ' high.
                            h2 = _shapeStartY
                            w1 = _topOffset

                            If _rightOffset < _topOffset Then
                                w1 = _rightOffset
                            End If

                            If _bottomOffset < _shapeStartY Then
                                h2 = _bottomOffset
                            End If

                            If SeriesType = 1 Then
                                g.DrawEllipse(DrawState.DotPen, w1, h2, DrawState.RectWidth, DrawState.RectHeight)

                            End If
                            If SeriesType = 10 Then

                                ' Filled ellipse: DrawState.SolidBrushRuleCollor is rebuilt before
                                ' the fill, and a black and a white rectangle then outline the
                                ' selection.
                                Dim rec As New Rectangle((w1), (h2), DrawState.RectWidth, DrawState.RectHeight)

                                CreateShaprBrash()
                                g.FillEllipse(DrawState.SolidBrushRuleCollor, rec)
                                CreatePenSelectedBlack_White()
                                g.DrawRectangle(DrawState.PenSelectedBlack, (w1), (h2), DrawState.RectWidth, DrawState.RectHeight)
                                g.DrawRectangle(DrawState.PenSelectedWhite, (w1), (h2), DrawState.RectWidth, DrawState.RectHeight)

                                ' Header 11 set to 1 adds a 2 px border whose red, green and blue
                                ' come from headers 12 to 14.
                                If Globals.HeaderLabels(11) = 1 Then
                                    DrawState.BorderR = Globals.HeaderLabels(12)
                                    DrawState.BorderG = Globals.HeaderLabels(13)
                                    DrawState.BorderB = Globals.HeaderLabels(14)
                                    DrawState.BorderColor = Color.FromArgb(DrawState.BorderR, DrawState.BorderG, DrawState.BorderB)
                                    Pen1 = New Pen(DrawState.BorderColor, 2)
                                    g.DrawEllipse(Pen1, rec)

                                End If
                            End If
                            ' Both ellipse modes end with the black and white selection rectangle,
                            ' so mode 10 draws it a second time.
                            CreatePenSelectedBlack_White()
                            g.DrawRectangle(DrawState.PenSelectedBlack, (w1), (h2), DrawState.RectWidth, DrawState.RectHeight)
                            g.DrawRectangle(DrawState.PenSelectedWhite, (w1), (h2), DrawState.RectWidth, DrawState.RectHeight)
                            '*************************************************************************************
                        End If
                        ' Freehand preview. The On Error GoTo L0 inside replaces the Resume Next
                        ' handler, so from there on a runtime error anywhere later in the method
                        ' jumps to L0.
                        If DrawState.DrawMode = 2 Then ' Freehand Drawing
                            'Shapes Passed In Should Only Be Non-Freehand
                            'Therefore, No Select Rectangles Will Be Generated Here
                            On Error GoTo L0
                            ' DrawCurve needs at least two points. Tension 0 joins the points in
                            ' _curvePoints with straight segments.
                            If _curvePoints.Count > 1 Then
                                g.DrawCurve(DrawState.DotPen, _curvePoints.ToArray, 0)
                            End If
L0:
                        End If

                        ' On page 4, when Globals.FontSize equals hlplon (still 0 here), text
                        ' set-up is skipped and control goes straight to the path outline at L1.
                        If Globals.PageIndex = 4 Then
                            If Globals.FontSize = hlplon Then
                                GoTo L1
                            End If
                        End If
                        '**********************TEXT Drawing****************************************************
                        If DrawState.DrawMode = 4 Then
                            ' Text mode. From here a runtime error jumps to L2, which skips the
                            ' outline and the anchor update and goes on to the rectangle and line
                            ' previews.
                            On Error GoTo L2
                            ' Text uses a different header layout from the shapes. Headers 7 and 8
                            ' give the position, 6 the size and 5 the style. Headers 1 to 3 give
                            ' the fill colour, 9 is the border switch and 11 to 13 give the border
                            ' colour.
                            DrawState.TextX = (CDbl(Globals.HeaderLabels(7)) - k) * picWattefall.Width / _windowSize  ' start
                            DrawState.TextY = CDbl(Globals.HeaderLabels(8)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                            RSize = Globals.HeaderLabels(6)
                            ' A stored size of 0 falls back to the size typed into the parent
                            ' form's font-size box.
                            If RSize = 0 Then RSize = My.Forms.MDIParent1.txtFSize.Text
                            e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                            e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

                            ' The font name chosen on the parent form is written back into header
                            ' 16.
                            Globals.HeaderLabels(16) = My.Forms.MDIParent1.cboFont.Text

                            Dim NewFont As System.Drawing.Font = Nothing
                            If DrawState.CurrentText <> Nothing Then


                                ' Header 5 picks the style. The numbers 0 to 3 passed to AddString
                                ' are the integer values of Regular, Bold, Italic and Bold plus
                                ' Italic, matching the Font built beside each call. Any other
                                ' value adds no text and leaves NewFont as Nothing.
                                Select Case Globals.HeaderLabels(5)
                                    Case 0
                                        '******************************************************
                                        path.AddString(DrawState.CurrentText, DrawState.CurrentFont.FontFamily, 0, _
                                            RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                            StringFormat.GenericTypographic)
                                        NewFont = New Drawing.Font(DrawState.CurrentFont.FontFamily, RSize, _
                                        FontStyle.Regular)

                                    Case 1  'algorithm.Bold
                                        path.AddString(DrawState.CurrentText, DrawState.CurrentFont.FontFamily, 1, _
                                            RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                            StringFormat.GenericTypographic)
                                        NewFont = New Drawing.Font(DrawState.CurrentFont.FontFamily, RSize, _
                                        FontStyle.Bold)

                                    Case 2 'algorithm.Italic
                                        path.AddString(DrawState.CurrentText, DrawState.CurrentFont.FontFamily, 2, _
                                            RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                        StringFormat.GenericTypographic)
                                        NewFont = New Drawing.Font(DrawState.CurrentFont.FontFamily, RSize, _
                                        FontStyle.Italic)

                                    Case 3 'algorithm.BoldItalic
                                        path.AddString(DrawState.CurrentText, DrawState.CurrentFont.FontFamily, 3, _
                                            RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                        StringFormat.GenericTypographic)

                                        NewFont = New Drawing.Font(DrawState.CurrentFont.FontFamily, RSize, _
                                        FontStyle.Italic Or FontStyle.Bold)


                                End Select
                                ' lblString gets the same font and text so that its width can be
                                ' used to place the text anchor below.
                                lblString.Font = NewFont
                                lblString.Text = DrawState.CurrentText

                            End If

                            ' The glyph outline is filled with the colour from headers 1 to 3.
                            DrawState.TextR = Globals.HeaderLabels(1)
                            DrawState.TextG = Globals.HeaderLabels(2)
                            DrawState.TextB = Globals.HeaderLabels(3)

                            DrawState.TextColor = Color.FromArgb(DrawState.TextR, DrawState.TextG, DrawState.TextB)
                            DrawState.TextBrush = New SolidBrush(DrawState.TextColor)
                            e.Graphics.FillPath(DrawState.TextBrush, path)

                            '********************************************************
                            If Globals.HeaderLabels(9) = 1 Then
                                ' With header 9 set to 1 the outline takes headers 11 to 13.
                                ' Otherwise it takes the fill colour and does not stand out from
                                ' the text.
                                DrawState.BorderR = Globals.HeaderLabels(11)
                                DrawState.BorderG = Globals.HeaderLabels(12)
                                DrawState.BorderB = Globals.HeaderLabels(13)
                            Else
                                DrawState.BorderR = DrawState.TextR
                                DrawState.BorderG = DrawState.TextG
                                DrawState.BorderB = DrawState.TextB
                            End If
                        Else
                            ' Non-text modes skip the outline and the anchor update.
                            GoTo L2
                        End If
                        '****************************************************************************************
L1:
                        ' Outlines the text path 1 px wide in the border colour chosen above.
                        DrawState.BorderColor = Color.FromArgb(DrawState.BorderR, DrawState.BorderG, DrawState.BorderB)
                        Pen1 = New Pen(DrawState.BorderColor, 1)
                        e.Graphics.DrawPath(Pen1, path)
                        ' ********************************************************************************

                        DrawState.TextX = (CDbl(Globals.HeaderLabels(7)) - k) * picWattefall.Width / _windowSize  ' start

                        ' Turns a point near the right side of the text back into a trace number.
                        ' It takes three quarters of the label width past TextX, less half of
                        ' TextOffset, scales by Long15 / PixelScale, adds k and rounds. Example:
                        ' TextX 100, label width 80, TextOffset 20 and a ratio of 0.5 give (100 +
                        ' 60 - 10) * 0.5 = 75, which is 275 with k = 200.
                        DrawState.AnchorTrace = CLng(Math.Round((DrawState.TextX + lblString.Width * 0.75 - DrawState.TextOffset / 2) * EncoderState.Long15 / PixelScale) + k)

                        path.Dispose()
L2:

                        '************************************************************************************************************************
                        If DrawState.DrawMode = 5 Or DrawState.DrawMode = 11 Then ' rect & filled rect

                            ' Rectangle preview, an outline for 5 and filled for 11, built from
                            ' the corner fields set above. It is moved to the top-left corner in
                            ' the same way as the ellipses.
                            SeriesType = DrawState.DrawMode ' Series Type

                            h2 = _shapeStartY
                            w1 = _topOffset

                            If _rightOffset < _topOffset Then
                                w1 = _rightOffset
                            End If

                            If _bottomOffset < _shapeStartY Then
                                h2 = _bottomOffset
                            End If

                            If SeriesType = 5 Then g.DrawRectangle(DrawState.DotPen, (w1), (h2), DrawState.RectWidth, DrawState.RectHeight)
                            If SeriesType = 11 Then

                                Dim rec As New Rectangle(w1, h2, DrawState.RectWidth, DrawState.RectHeight)
                                CreateShaprBrash()


                                g.FillRectangle(DrawState.SolidBrushRuleCollor, rec)
                                ' The filled rectangle's border uses DrawState.BorderColor as it
                                ' already stands; it is not rebuilt from headers 12 to 14 here.
                                If Globals.HeaderLabels(11) = 1 Then
                                    Pen1 = New Pen(DrawState.BorderColor, 2)
                                    g.DrawRectangle(Pen1, rec)
                                End If
                            End If

                        End If
                        '************************************************************************************************************************
                        If DrawState.DrawMode = 8 Or DrawState.DrawMode = 3 Then ' line or LineArrow

                            SeriesType = DrawState.DrawMode ' Series Type

                            ' Line corners are read from the headers again and used as they are,
                            ' without moving to a top-left corner, because a line keeps its
                            ' direction.
                            _topOffset = (CDbl(Globals.HeaderLabels(6)) - k) * picWattefall.Width / _windowSize  ' start
                            _shapeStartY = CDbl(Globals.HeaderLabels(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                            _rightOffset = (CDbl(Globals.HeaderLabels(8)) - k) * picWattefall.Width / _windowSize  ' end
                            _bottomOffset = CDbl(Globals.HeaderLabels(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end

                            If SeriesType = 8 Then g.DrawLine(DrawState.DotPen, _topOffset, _shapeStartY, _rightOffset, _bottomOffset)

                            If SeriesType = 3 Then
                                'LineArrow
                                With DrawState.DotPen
                                    ' Arrow: a 3 by 3 arrow cap at the end and a triangle at the
                                    ' start. The caps are set on the shared DrawState.DotPen
                                    ' itself, so they stay on that pen for any later draw that
                                    ' uses it.
                                    .EndCap = Drawing2D.LineCap.Custom
                                    If .EndCap = Drawing2D.LineCap.Custom Then

                                        .CustomEndCap = New Drawing2D.AdjustableArrowCap(3, 3)
                                    End If
                                    .StartCap = Drawing2D.LineCap.Triangle
                                    g.DrawLine(DrawState.DotPen, _topOffset, _shapeStartY, _rightOffset, _bottomOffset)
                                End With
                            End If

                        End If ' type

                    End If
                End If

' Stored shapes. Globals.ReadStatus is the number of rows in Globals.Grid, and 0 means there is
' nothing to draw. Globals.IsInitialized skips the whole block.
L4:
                '************************************************************************************************************************
                If Globals.ReadStatus = 0 Then
                    '*****************************************************
                Else
                    If Globals.IsInitialized Then GoTo L14

                    hlplon = 0

                    ' NewStr is sized once and reused for every row, so a column that a row does
                    ' not reach keeps the value an earlier row put there.
                    ReDim NewStr(Globals.ColumnCount)
                    For hlplon = 0 To Globals.ReadStatus - 1


                        For i21 = 0 To Globals.ColumnCount

                            ' A cell equal to the table's stop string, or a missing cell, ends the
                            ' row. Column 0 is the shape type, and text rows (type 4) are also
                            ' copied into Globals.Buffer as they are read.
                            If Globals.Grid(hlplon, i21) = StringTable.DecodeString(22142) Or Globals.Grid(hlplon, i21) = Nothing Then Exit For

                            NewStr(i21) = Globals.Grid(hlplon, i21)
                            If NewStr(0) = 4 Then Globals.Buffer(i21) = Globals.Grid(hlplon, i21)

                        Next i21


                        ' For a freehand row (type 2), column 6 minus one is the point count kept
                        ' in StartX1. Example: column 6 = 4 gives three points, read in pairs from
                        ' columns 11 to 16.
                        If NewStr(0) = 2 Then
                            StartX1 = CInt(Globals.Grid(hlplon, 6) - 1)
                        End If

                        ShapeType = CInt(NewStr(0))

                        ' Columns 1 to 3 are the colour. Types below 9 also take the line style
                        ' from column 4 and the pen width from column 5.
                        If Not ShapeType = 4 Then
                            DrawState.LineR = NewStr(1)
                            DrawState.LineG = NewStr(2)
                            DrawState.LineB = NewStr(3)
                            If ShapeType < 9 Then
                                DrawState.Step_Line_Style = NewStr(4)
                                DrawState.FG_COLOR = Color.FromArgb(DrawState.LineR, DrawState.LineG, DrawState.LineB)
                                DrawState.Step_Pen_Width = NewStr(5)

                                ' ConfigureDashedPen works from the style, colour and width just
                                ' placed in DrawState, so it must come after those assignments.
                                ConfigureDashedPen()

                            End If

                            If ShapeType >= 9 And ShapeType <= 12 Then
                                DrawState.FillAlpha = 255 - NewStr(4)


                                ' Filled types 9 to 12 read column 4 as a transparency percentage
                                ' and turn it into alpha as 255 - column 4 * 255 / 100. Example:
                                ' 40 gives 255 - 102 = 153, 0 gives full opacity and 100 gives 0.
                                DrawState.FillAlpha = 255 - NewStr(4) * 255 / 100 ' Alpha

                                DrawState.LineR = NewStr(1)
                                DrawState.LineG = NewStr(2)
                                DrawState.LineB = NewStr(3)
                                DrawState.LineColor = Color.FromArgb(DrawState.LineR, DrawState.LineG, DrawState.LineB)
                                DrawState.FillColor = Color.FromArgb(DrawState.FillAlpha, DrawState.LineR, DrawState.LineG, DrawState.LineB)
                                DrawState.FillBrush = New SolidBrush(DrawState.FillColor)

                                ' Column 11 set to 1 gives the filled shape a border in the colour
                                ' from columns 12 to 14.
                                If NewStr(11) = 1 Then
                                    DrawState.BorderR = NewStr(12)
                                    DrawState.BorderG = NewStr(13)
                                    DrawState.BorderB = NewStr(14)
                                    DrawState.BorderColor = Color.FromArgb(DrawState.BorderR, DrawState.BorderG, DrawState.BorderB)
                                    Pen1 = New Pen(DrawState.BorderColor, 2)

                                End If
                                '*********************************************

                            End If

                        End If


                        ' On an ellipse page, the row whose id in column 10 equals
                        ' Globals.FontSize is the one being edited. Its corners come from
                        ' Globals.FieldNames rather than from the stored row, and drawing
                        ' continues at L5 by the row's own type.
                        If Globals.PageIndex = 1 Or Globals.PageIndex = 10 Then
                            If Globals.FontSize = CDbl(NewStr(10)) Then
                                SeriesType = Globals.PageIndex ' Series Type


                                DrawState.X1 = (CDbl(Globals.FieldNames(6)) - k) * picWattefall.Width / _windowSize

                                DrawState.Y1 = CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex)


                                DrawState.X2 = (CDbl(Globals.FieldNames(8)) - k) * picWattefall.Width / _windowSize


                                DrawState.Y2 = CDbl(Globals.FieldNames(9)) * picWattefall.Height / (MaxIndex - MinIndex)

                                DrawState.RectHeight = Math.Abs(DrawState.Y2 - DrawState.Y1)

                                DrawState.RectWidth = Math.Abs(DrawState.X2 - DrawState.X1)

                                GoTo L5
                            End If

                        End If
                        ' Ellipse rows take their corners straight from columns 6 to 9, converted
                        ' as in the preview, and X1, Y1 are used as the top-left corner as stored.
                        ' Rows of any other type go on to freehand handling at L6.
                        If ShapeType = 1 Or ShapeType = 10 Then
                            DrawState.X1 = (CDbl(NewStr(6)) - k) * picWattefall.Width / _windowSize
                            DrawState.Y1 = CDbl(NewStr(7)) * picWattefall.Height / (MaxIndex - MinIndex)
                            DrawState.X2 = (CDbl(NewStr(8)) - k) * picWattefall.Width / _windowSize
                            DrawState.Y2 = CDbl(NewStr(9)) * picWattefall.Height / (MaxIndex - MinIndex)
                            DrawState.RectHeight = Math.Abs(DrawState.Y2 - DrawState.Y1)
                            DrawState.RectWidth = Math.Abs(DrawState.X2 - DrawState.X1)
                        Else
                            GoTo L6
                        End If
                        'Circles
L5:
                        If ShapeType = 1 Then
                            g.DrawEllipse(DrawState.PEN, DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)
                        End If
                        '****************************
                        If ShapeType = 10 Then
                            ' A filled ellipse uses the alpha brush built from the row's colour.
                            Dim rect As New Rectangle(DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)
                            g.FillEllipse(DrawState.FillBrush, rect)
                            If NewStr(11) = 1 Then
                                Pen1 = New Pen(DrawState.BorderColor, 2)
                                g.DrawEllipse(Pen1, rect)
                            End If
                        End If

                        ' While Globals.IsPrinting is set, the row whose column 10 equals FontSize
                        ' or LineSpacing gets a black and white selection box from the FieldNames
                        ' coordinates. Its row index goes into Globals.TabStop, and FieldNames is
                        ' copied into a new Globals.FooterLabels array.
                        If Globals.IsPrinting Then
                            If Globals.FontSize = CDbl(NewStr(10)) Or Globals.LineSpacing = CDbl(NewStr(10)) Then

                                Globals.TabStop = CShort(hlplon)
                                UB = UBound(Globals.FieldNames)
                                Globals.FooterLabels = New String(UB) {}
                                Array.Copy(Globals.FieldNames, Globals.FooterLabels, UB)

                                DrawState.X1 = (CDbl(Globals.FieldNames(6)) - k) * picWattefall.Width / _windowSize  ' start
                                DrawState.Y1 = CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start

                                DrawState.X2 = (CDbl(Globals.FieldNames(8)) - k) * picWattefall.Width / _windowSize  ' end
                                DrawState.Y2 = CDbl(Globals.FieldNames(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end

                                DrawState.RectHeight = Math.Abs(DrawState.Y2 - DrawState.Y1)

                                DrawState.RectWidth = Math.Abs(DrawState.X2 - DrawState.X1)

                                g.DrawRectangle(DrawState.PenSelectedBlack, DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)
                                g.DrawRectangle(DrawState.PenSelectedWhite, DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)

                            End If

                        End If
L6:
                        '************************************************************************************************************************
                        If Globals.PageIndex = 2 Then
                            ' Freehand row being edited: its points come from FieldNames as x, y
                            ' pairs starting at index 11, then drawing continues at L7.
                            If Globals.FontSize = CDbl(NewStr(10)) Then
                                GL = 11
                                _curveSourcePoints.Clear()

                                For ct02 = 0 To StartX1 - 1

                                    AAY1 = (CDbl(Globals.FieldNames(GL)) - k) * picWattefall.Width / _windowSize  ' start
                                    GL += 1
                                    ay2 = CDbl(Globals.FieldNames(GL)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                                    GL += 1

                                    _curveSourcePoints.Add(New Point(AAY1, ay2))

                                Next

                                GoTo L7
                            End If
                        End If


                        ' Stored freehand row: StartX1 points are read as trace and value pairs
                        ' from column 11 and converted like the corners. Example: with k 100,
                        ' window 500, width 1000, height 400 and MaxIndex - MinIndex 200, columns
                        ' 11 and 12 of 150 and 20 give the point (100, 40).
                        If ShapeType = 2 Then
                            '*********************
                            _curveSourcePoints.Clear()
                            GL = 11
                            For ct02 = 0 To StartX1 - 1


                                AAY1 = (CDbl(NewStr(GL)) - k) * picWattefall.Width / _windowSize  ' start
                                GL += 1
                                ay2 = CDbl(NewStr(GL)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                                _curveSourcePoints.Add(New Point(AAY1, ay2))
                                GL += 1

                            Next

                            '*****************************************************************************************
                        Else
                            GoTo L8
                        End If
L7:
                        ' Tension 0 joins the points with straight segments, and an empty list
                        ' draws nothing.
                        If _curveSourcePoints.Count > 0 Then
                            g.DrawCurve(DrawState.PEN, _curveSourcePoints.ToArray, 0)
                        End If

                        If Globals.IsPrinting Then
                            If Globals.FontSize = CDbl(NewStr(10)) Then

                                Globals.TabStop = CShort(hlplon)
                                UB = UBound(Globals.FieldNames)
                                Globals.FooterLabels = New String(UB) {}
                                Array.Copy(Globals.FieldNames, Globals.FooterLabels, UB)

                                ' Selection of a freehand row while printing: the curve is traced
                                ' again in black, with a white dashed copy over it.
                                CreatePenSelectedBlack()

                                g.DrawCurve(DrawState.PenSelectedBlack, _curveSourcePoints.ToArray, 0)
                                '***********************************************
                                ' Shadow
                                CreateWhiteDashedPen()
                                g.DrawCurve(DrawState.DashedPen, _curveSourcePoints.ToArray, 0)
                                '****************************************************

                            End If
                        End If
L8:
                        '*******************************************************************
                        If Globals.PageIndex = 4 Then ' Text

                            ' Text row being edited on page 4: the position comes from FieldNames
                            ' 7 and 8, and drawing continues at L9.
                            If Globals.FontSize = CDbl(NewStr(10)) Then


                                DrawState.TextX = (CDbl(Globals.FieldNames(7)) - k) * picWattefall.Width / _windowSize  ' start
                                DrawState.TextY = CDbl(Globals.FieldNames(8)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start

                                GoTo L9
                            End If
                        End If
                        '***************************
                        If ShapeType = 4 Then ' Text
                            ' Stored text row: columns 7 and 8 are its trace and value position.
                            ' Rows of any other type go on to rectangles at L10.
                            DrawState.TextX = (CDbl(NewStr(7)) - k) * picWattefall.Width / _windowSize  ' start
                            DrawState.TextY = CDbl(NewStr(8)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                        Else
                            '************************************
                            GoTo L10
                        End If
L9:

                        Dim grp1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
                        ' Column 17 holds the text. Two table strings count as no text and draw
                        ' nothing, but only the second of them still allows the printing selection
                        ' box further down.
                        DrawState.ShapeText = NewStr(17)
                        If DrawState.ShapeText = StringTable.DecodeString(11732) Then

                            grp1.Dispose()

                        Else
                            If DrawState.ShapeText = StringTable.DecodeString(3773) Then


                            Else



                                ' SelectedRow is set to this row before LoadFontSettings is
                                ' called; the font family for the path then comes from
                                ' DrawState.Step_TextFontName.
                                DrawState.SelectedRow = CShort(hlplon)
                                LoadFontSettings()
                                ' The font size scales with the picture: column 6 times the
                                ' current width divided by column 14, truncated. Example: 12 with
                                ' a 900 px box and 600 in column 14 gives 18.
                                RSize = Fix(NewStr(6) * picWattefall.Width / NewStr(14))
                                e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                                e.Graphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias

                                ' Column 5 picks the style; 0 to 3 are the integer values of
                                ' Regular, Bold, Italic and Bold plus Italic.
                                Select Case NewStr(5)
                                    Case 0 'algorithm.Regular
                                        grp1.AddString(DrawState.ShapeText, DrawState.Step_TextFontName.FontFamily, 0, _
                                        RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                       StringFormat.GenericTypographic)
                                    Case 1 'algorithm.Bold
                                        grp1.AddString(DrawState.ShapeText, DrawState.Step_TextFontName.FontFamily, 1, _
                                        RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                        StringFormat.GenericTypographic)
                                    Case 2 'algorithm.Italic
                                        grp1.AddString(DrawState.ShapeText, DrawState.Step_TextFontName.FontFamily, 2, _
                                        RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                        StringFormat.GenericTypographic)
                                    Case 3 'algorithm.BoldItalic
                                        grp1.AddString(DrawState.ShapeText, DrawState.Step_TextFontName.FontFamily, 3, _
                                        RSize, New Point(DrawState.TextX, DrawState.TextY), _
                                        StringFormat.GenericTypographic)

                                End Select

                                ' Fill comes from columns 1 to 3. The outline comes from columns
                                ' 11 to 13 when column 9 is 1, otherwise from the fill colour.
                                DrawState.TextR = NewStr(1)
                                DrawState.TextG = NewStr(2)
                                DrawState.TextB = NewStr(3)

                                DrawState.FillColor = Color.FromArgb(DrawState.TextR, DrawState.TextG, DrawState.TextB)
                                DrawState.ShapeTextBrush = New SolidBrush(DrawState.FillColor)
                                e.Graphics.FillPath(DrawState.ShapeTextBrush, grp1)

                                '********************************************************
                                If NewStr(9) = 1 Then
                                    DrawState.BorderR = NewStr(11)
                                    DrawState.BorderG = NewStr(12)
                                    DrawState.BorderB = NewStr(13)
                                Else
                                    DrawState.BorderR = DrawState.TextR
                                    DrawState.BorderG = DrawState.TextG
                                    DrawState.BorderB = DrawState.TextB
                                End If
                                '********************************************************

                                DrawState.OutlineColor = Color.FromArgb(DrawState.BorderR, DrawState.BorderG, DrawState.BorderB)
                                Pen1 = New Pen(DrawState.OutlineColor, 1)

                                e.Graphics.DrawPath(Pen1, grp1)
                                grp1.Dispose()
                            End If

                            If Globals.IsPrinting Then
                                If Globals.FontSize = CDbl(NewStr(10)) Or Globals.LineSpacing = CDbl(NewStr(10)) Then

                                    Globals.TabStop = CShort(hlplon)
                                    UB = UBound(Globals.FieldNames)
                                    Globals.FooterLabels = New String(UB) {}
                                    Array.Copy(Globals.FieldNames, Globals.FooterLabels, UB)

                                    ' The selection box starts 2 px up and to the left of the text
                                    ' and covers three quarters of the label's size plus 4 px. The
                                    ' label is given the row's font and text first so that its
                                    ' Width and Height are current, and the same width updates
                                    ' AnchorTrace as in the preview.
                                    Dim selX As Single = DrawState.TextX - 2
                                    Dim selY As Single = DrawState.TextY - 2
                                    lblString.Font = DrawState.Step_TextFontName
                                    lblString.Text = DrawState.ShapeText
                                    DrawState.AnchorTrace = CLng(Math.Round((DrawState.TextX + lblString.Width * 0.75 - DrawState.TextOffset / 2) * EncoderState.Long15 / PixelScale) + k)
                                    Dim selW As Single = (lblString.Width + 4) * 0.75
                                    Dim selH As Single = (lblString.Height + 4) * 0.75
                                    CreateBlackSelectionPen()
                                    ApplyStoredColor()
                                    g.DrawRectangle(DrawState.DashedPen, selX, selY, selW, selH)
                                    Dim selRect As New Rectangle(selX, selY, selW, selH)
                                    e.Graphics.FillRectangle(DrawState.SelectionBrush, selRect)
                                    Globals.TabStop = CShort(hlplon)

                                End If
                            End If
                        End If
L10:
                        '*********************************************************************************
                        'DrawRect
                        If Globals.PageIndex = 5 Or Globals.PageIndex = 11 Then ' rect & filled rect

                            ' Rectangle row being edited: corners come from FieldNames 6 to 9,
                            ' then drawing continues at L11.
                            If Globals.FontSize = CDbl(NewStr(10)) Then


                                SeriesType = Globals.PageIndex ' Series Type

                                DrawState.X1 = (CDbl(Globals.FieldNames(6)) - k) * picWattefall.Width / _windowSize  ' start
                                DrawState.Y1 = CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                                DrawState.X2 = (CDbl(Globals.FieldNames(8)) - k) * picWattefall.Width / _windowSize  ' end
                                DrawState.Y2 = CDbl(Globals.FieldNames(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end

                                DrawState.RectHeight = Math.Abs(DrawState.Y2 - DrawState.Y1)

                                DrawState.RectWidth = Math.Abs(DrawState.X2 - DrawState.X1)

                                GoTo L11
                            End If


                        End If

                        ' Stored rectangle rows (5 outline, 11 filled) convert columns 6 to 9;
                        ' other types go on to lines at L12.
                        If ShapeType = 5 Or ShapeType = 11 Then ' rect & filled rect

                            SeriesType = CShort(ShapeType) ' Series Type

                            DrawState.X1 = (CDbl(NewStr(6)) - k) * picWattefall.Width / _windowSize  ' start
                            DrawState.Y1 = CDbl(NewStr(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                            DrawState.X2 = (CDbl(NewStr(8)) - k) * picWattefall.Width / _windowSize  ' end
                            DrawState.Y2 = CDbl(NewStr(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end

                            DrawState.RectHeight = Math.Abs(DrawState.Y2 - DrawState.Y1)

                            DrawState.RectWidth = Math.Abs(DrawState.X2 - DrawState.X1)

                        Else
                            GoTo L12
                        End If
L11:
                        ' SeriesType holds the page type when coming from the edited branch, and
                        ' the row type otherwise.
                        If SeriesType = 5 Then g.DrawRectangle(DrawState.PEN, DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)
                        If SeriesType = 11 Then

                            Dim rec As New Rectangle(DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)
                            g.FillRectangle(DrawState.FillBrush, rec)
                            If NewStr(11) = 1 Then
                                Pen1 = New Pen(DrawState.BorderColor, 2)
                                g.DrawRectangle(Pen1, rec)
                            End If
                        End If

                        ' The printing selection for a rectangle recomputes the corners from
                        ' FieldNames, so the box follows the edited values rather than the stored
                        ' row.
                        If Globals.IsPrinting Then
                            If Globals.FontSize = CDbl(NewStr(10)) Or Globals.LineSpacing = CDbl(NewStr(10)) Then

                                DrawState.X1 = (CDbl(Globals.FieldNames(6)) - k) * picWattefall.Width / _windowSize  ' start
                                DrawState.Y1 = CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                                DrawState.X2 = (CDbl(Globals.FieldNames(8)) - k) * picWattefall.Width / _windowSize  ' end
                                DrawState.Y2 = CDbl(Globals.FieldNames(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end

                                DrawState.RectHeight = Math.Abs(DrawState.Y2 - DrawState.Y1)

                                DrawState.RectWidth = Math.Abs(DrawState.X2 - DrawState.X1)

                                g.DrawRectangle(DrawState.PenSelectedBlack, DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)
                                g.DrawRectangle(DrawState.PenSelectedWhite, DrawState.X1, DrawState.Y1, DrawState.RectWidth, DrawState.RectHeight)

                                Globals.TabStop = CShort(hlplon)
                                UB = UBound(Globals.FieldNames)
                                Globals.FooterLabels = New String(UB) {}
                                Array.Copy(Globals.FieldNames, Globals.FooterLabels, UB)

                            End If
                        End If
L12:
                        ' Line row being edited: corners come from FieldNames, then drawing
                        ' continues at L13 using the row's own type.
                        If Globals.PageIndex = 8 Or Globals.PageIndex = 3 Then ' line or LineArrow

                            If Globals.FontSize = CDbl(NewStr(10)) Then

                                SeriesType = Globals.PageIndex ' Series Type

                                DrawState.X1 = (CDbl(Globals.FieldNames(6)) - k) * picWattefall.Width / _windowSize  ' start
                                DrawState.X2 = (CDbl(Globals.FieldNames(8)) - k) * picWattefall.Width / _windowSize  ' end
                                DrawState.Y1 = CDbl(Globals.FieldNames(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                                DrawState.Y2 = CDbl(Globals.FieldNames(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end

                                GoTo L13
                            End If
                        End If

                        If ShapeType = 8 Or ShapeType = 3 Then ' line or LineArrow
                            DrawState.X1 = (CDbl(NewStr(6)) - k) * picWattefall.Width / _windowSize  ' start
                            DrawState.X2 = (CDbl(NewStr(8)) - k) * picWattefall.Width / _windowSize  ' end
                            DrawState.Y1 = CDbl(NewStr(7)) * picWattefall.Height / (MaxIndex - MinIndex)  ' start
                            DrawState.Y2 = CDbl(NewStr(9)) * picWattefall.Height / (MaxIndex - MinIndex)  ' end
                        Else
                            ' Rows that are not lines end their pass here, and the loop moves on
                            ' to the next row.
                            Continue For
                        End If
L13:
                        If ShapeType = 8 Then g.DrawLine(DrawState.PEN, DrawState.X1, DrawState.Y1, DrawState.X2, DrawState.Y2)

                        ' Arrow caps are set on the shared DrawState.PEN, so they stay on it for
                        ' later rows.
                        If ShapeType = 3 Then
                            'LineArrow
                            With DrawState.PEN
                                .EndCap = Drawing2D.LineCap.Custom
                                If .EndCap = Drawing2D.LineCap.Custom Then
                                    .CustomEndCap = New Drawing2D.AdjustableArrowCap(3, 3)

                                End If
                                .StartCap = Drawing2D.LineCap.Triangle
                                e.Graphics.DrawLine(DrawState.PEN, DrawState.X1, DrawState.Y1, DrawState.X2, DrawState.Y2)
                            End With
                        End If

                        ' Printing selection for a line: drawn in black, then in white dashes,
                        ' then the line itself again on top.
                        If Globals.IsPrinting Then
                            If Globals.FontSize = CDbl(NewStr(10)) Or Globals.LineSpacing = CDbl(NewStr(10)) Then

                                CreatePenSelectedBlack()
                                g.DrawLine(DrawState.PenSelectedBlack, DrawState.X1, DrawState.Y1, DrawState.X2, DrawState.Y2)

                                CreateWhiteDashedPen()
                                g.DrawLine(DrawState.DashedPen, DrawState.X1, DrawState.Y1, DrawState.X2, DrawState.Y2)

                                g.DrawLine(DrawState.PEN, DrawState.X1, DrawState.Y1, DrawState.X2, DrawState.Y2)
                                '****** for print doc

                                Globals.TabStop = CShort(hlplon)
                                UB = UBound(Globals.FieldNames)

                                Globals.FooterLabels = New String(UB) {}

                                Array.Copy(Globals.FieldNames, Globals.FooterLabels, UB)


                            End If
                        End If
                        '*************************************************************************************
                    Next

                End If
L14:
            End If

            '*****************************draw grid & track
            If _cropEnabled Or SignalBuffers.IsSmoothed Then
                ' The crop box is drawn again when cropping is enabled or the signal is smoothed,
                ' and once more for a horizontal crop, so it lies over the shapes.
                g.DrawRectangle(_cursorPen, _cropLeft, _cropTop, _selectionX2, _cropSpan)
                g.FillRectangle(myBrush, _cropLeft, _cropTop, _selectionX2, _cropSpan)
            End If
            ' Horizontal crop uses the same box fields and brush as the other crop modes.
            If _horizontalCrop = True Then

                g.DrawRectangle(_cursorPen, _cropLeft, _cropTop, _selectionX2, _cropSpan)
                g.FillRectangle(myBrush, _cropLeft, _cropTop, _selectionX2, _cropSpan)

            End If

            If SignalBuffers.UseLogScale Then

                ' A 4 px circle centred on (Factor20, WaterfallMouseY).
                g.DrawEllipse(PenX, EncoderState.Factor20 - 2, CInt(EncoderState.WaterfallMouseY) - 2, 4, 4)

            End If

            Dim Font27 As New Font(StringTable.DecodeString(3078), 10)
            '*****************************draw cik or CTL 
            If _isDrawing = False Then
                ' Hyperbola overlays, drawn only while not drawing, with ShowHyperbolas on and
                ' HypLabel matching the table string.
                If HyperbolaState.ShowHyperbolas Then ' Draw ICK
                    If HypLabel.Text = StringTable.DecodeString(9950) Then
                        Pen1 = New Pen(HyperbolaState.LegColor, 1)

                        Pen1.StartCap = Drawing2D.LineCap.RoundAnchor
                        Pen1.EndCap = Drawing2D.LineCap.RoundAnchor
                        Dim px1, py1, py2 As Single
                        '************************************************************
                        If HyperbolaState.CurrentMode = 1 Then ' Same Trace Use Legs
                            ' Mode 1 draws each stored leg as a straight line. The pixels from 1
                            ' to the width are scanned, and a leg is drawn when its rounded start
                            ' x equals the pixel, so a leg whose start lies outside that range is
                            ' not drawn. Example: leg start 350, k 100, window 500 and width 1000
                            ' give x 500.
                            Dim spx As Long
                            Dim legX As Integer
                            Dim ck As Long
                            For i = 1 To CLng(picWattefall.Width)
                                spx = CLng((i * _windowSize) / picWattefall.Width + k)
                                For ck = 0 To HyperbolaState.LineIndex

                                    legX = CInt((HyperbolaState.LegStartX(ck) - k) * picWattefall.Width / _windowSize)
                                    If i = legX Then

                                        sx = (HyperbolaState.LegStartX(ck) - k) * picWattefall.Width / _windowSize
                                        SpX1 = (HyperbolaState.LegEndX(ck) - k) * picWattefall.Width / _windowSize

                                        ' MinIndex and MaxIndex are reloaded from lblStart and
                                        ' lblEnd for each leg drawn, and the new values stay in
                                        ' place for the rest of this paint.
                                        MinIndex = CInt(lblStart.Text)
                                        MaxIndex = CInt(lblEnd.Text)
                                        sy1 = HyperbolaState.LegStartY(ck) * picWattefall.Height / (MaxIndex - MinIndex)
                                        SpY1 = HyperbolaState.LegEndY(ck) * picWattefall.Height / (MaxIndex - MinIndex)

                                        g.DrawLine(Pen1, sx, sy1, SpX1, SpY1)

                                    End If
                                Next

                            Next


                            If HyperbolaState.ShowCenterLine Then
                                ' -100 in CenterX means there is no centre line.
                                If Not HyperbolaState.CenterX = -100 Then
                                    g.DrawLine(Pen1, HyperbolaState.MidX, HyperbolaState.TopY, HyperbolaState.CenterX, HyperbolaState.BottomY)
                                End If

                            End If

                        End If
                        '*****************************************************
                        If HyperbolaState.CurrentMode = 0 Then

                            ' Mode 0 draws each fitted hyperbola as a curve with a label at its
                            ' apex. Two status texts are fetched first through StatusMessages: for
                            ' each, StatusText is set and Show2 is called before Value2 is read.
                            Pen1 = New Pen(HyperbolaState.iHyp, 2)
                            Dim drawBrush As New SolidBrush(HyperbolaState.iHyp)
                            _rulerFontStyle = FontStyle.Regular
                            _labelFont = New Font(StringTable.DecodeString(3078), 8, _rulerFontStyle)

                            StatusMessages.StatusText = StringTable.DecodeString(13554)
                            StatusMessages.Show2()
                            StatusMessages.PreviousMessage = StatusMessages.Value2
                            StatusMessages.StatusText = StringTable.DecodeString(17617)
                            StatusMessages.Show2()
                            StatusMessages.LastMessage = StatusMessages.Value2

                            Dim TextWidth As Short
                            Dim Astring5 As String = ""
                            _curveTension = 1
                            ' Half-width of each curve in pixels: WidthValue times _endFrame
                            ' divided by _windowSize. Example: 20, 1000 and 500 give 40, so each
                            ' curve has 81 points.
                            Dim iPoints As Short = CShort(Val(HyperbolaState.WidthValue) * Val(_endFrame) / Val(_windowSize))
                            Dim SpA1 As Single
                            Dim pk As Long
                            ' draw C1 ,C2 from record
                            For pk = 0 To HyperbolaState.LastIndex

                                F1 = HyperbolaState.HypTrace(pk)
                                ' Only records whose trace lies strictly between k and k +
                                ' _windowSize are drawn.
                                If F1 > k And F1 < k + _windowSize Then

                                    Astring5 = StatusMessages.LastMessage & StringTable.DecodeString(3773) & _
                                        Format(HyperbolaState.HypSpeeds(pk), StringTable.DecodeString(20970)) & StringTable.DecodeString(3773) & StatusMessages.PreviousMessage & StringTable.DecodeString(3773) & Format(HyperbolaState.HypDc(pk), StringTable.DecodeString(62696))

                                    ' A 1 by 1 bitmap supplies a Graphics used only to measure the
                                    ' label width.
                                    bmp = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)
                                    Dim gMeasure As Graphics = Graphics.FromImage(bmp)


                                    txtSize = gMeasure.MeasureString(Astring5, _labelFont)

                                    TextWidth = CShort(txtSize.Width)
                                    i = CLng((F1 - k) * picWattefall.Width / _windowSize)


                                    px1 = HyperbolaState.a_hep(pk)
                                    py1 = HyperbolaState.b_hep(pk)

                                    _curvePoints2.Clear()

                                    AAY1 = i - iPoints
                                    SpA1 = CSng(i - TextWidth / 2)

                                    ' Each point follows y = b * sqrt(1 + x^2 / a^2), with x
                                    ' running from -iPoints to iPoints and a, b taken from a_hep
                                    ' and b_hep; y is smallest at x = 0, where the label goes 18
                                    ' px higher. Example: a = 10 and b = 50 give 50 at the apex
                                    ' and about 70.7 at x = 10. The screen x starts one pixel
                                    ' right of i - iPoints. CI0 is the counter here and ends at
                                    ' iPoints + 1.
                                    For CI0 = -iPoints To iPoints
                                        AAY1 = AAY1 + 1

                                        py2 = 1 + CI0 ^ 2 / px1 ^ 2

                                        ay2 = (py1 ^ 2 * py2) ^ 0.5
                                        If CI0 = 0 Then LabelY = ay2 - 18

                                        _curvePoints2.Add(New Point(AAY1, ay2))
                                    Next

                                    ' Tension 1 smooths the curve. A white box 10 px wider than
                                    ' the text and 14 px high goes under the label so it stays
                                    ' readable.
                                    g.DrawCurve(Pen1, _curvePoints2.ToArray, _curveTension)
                                    g.FillRectangle(Brushes.White, SpA1 - 5, LabelY - 2, TextWidth + 10, 14)

                                    g.DrawString(Astring5, _labelFont, New SolidBrush(HyperbolaState.iHyp), SpA1, LabelY)

                                End If
                            Next
                        End If

                    End If

                End If
                '****************************************************************************
                If RuntimeOptions.Dirty Then
                    ' Picked tracks. The selected track, index RuntimeOptions.Height, is
                    ' highlighted with a brush at 70 percent of its own colour. Example: (200,
                    ' 100, 50) gives (140, 70, 35).
                    Dim R As Integer
                    Dim Gr As Integer
                    Dim Bl As Integer

                    R = CInt(RuntimeOptions.Lookup(RuntimeOptions.Height) * 0.7)
                    Gr = CInt(RuntimeOptions.Table(RuntimeOptions.Height) * 0.7)
                    Bl = CInt(RuntimeOptions.Scratch(RuntimeOptions.Height) * 0.7)
                    Dim myColor As Color
                    myColor = Color.FromArgb(R, Gr, Bl)
                    Dim myBrush1 As New SolidBrush(myColor)
                    If _isDrawing = False Then
                        ' This Exit Sub ends the whole paint, so the markers and GPS labels below
                        ' are not drawn either.
                        If LayerLabel.Text = StringTable.DecodeString(12172) Then Exit Sub

                        If RuntimeOptions.Ready Then
                            g.DrawRectangle(_cursorPen, _cropLeft, _cropTop, _selectionX2, _cropSpan)
                            g.FillRectangle(myBrush, _cropLeft, _cropTop, _selectionX2, _cropSpan)

                        End If

                        Pen1 = New Pen(Color.Red, 2)


                        ' A red X 10 px across at (Anchor, Spacing), left out when Width is 1.
                        If Not RuntimeOptions.Width = 1 Then


                            g.DrawLine(Pen1, CSng(RuntimeOptions.Anchor - 5), CSng(RuntimeOptions.Spacing - 5), CSng(RuntimeOptions.Anchor + 5), CSng(RuntimeOptions.Spacing + 5))
                            g.DrawLine(Pen1, CSng(RuntimeOptions.Anchor - 5), CSng(RuntimeOptions.Spacing + 5), CSng(RuntimeOptions.Anchor + 5), CSng(RuntimeOptions.Spacing - 5))


                        End If

                        Dim ik, pi2 As Long
                        ' Up to 100 tracks are checked; -100 in column 0 marks an unused track.
                        For ik = 0 To 99

                            If Not RuntimeOptions.Matrix(ik, 0) = -100 Then

                                myColor = Color.FromArgb(RuntimeOptions.Lookup(ik), RuntimeOptions.Table(ik), RuntimeOptions.Scratch(ik))
                                Dim myBrush2 As New SolidBrush(myColor)
                                Pen1 = New Pen(myColor, 2)

                                ' Other tracks are drawn as 2 px ellipse outlines in their own
                                ' colour. Here y subtracts MinIndex before scaling, unlike the
                                ' shape code above. Example: value 150, MinIndex 50, MaxIndex 250
                                ' and height 400 give y = 200.
                                If Not ik = RuntimeOptions.Height Then
                                    ' Traces k through k + _windowSize inclusive, limited by
                                    ' TotalTraceCount. Only samples above 0 are drawn.
                                    For pi2 = k To k + _windowSize
                                        If pi2 < EncoderState.TotalTraceCount Then
                                            If RuntimeOptions.Matrix(ik, pi2) > 0 Then


                                                sx = ((pi2 - k) * picWattefall.Width) / _windowSize

                                                ' _activeTrackIndex ends up as the x of the last
                                                ' point drawn.
                                                _activeTrackIndex = CInt(sx)
                                                sy = (RuntimeOptions.Matrix(ik, pi2) - MinIndex) * picWattefall.Height / (MaxIndex - MinIndex)
                                                g.DrawEllipse(Pen1, sx, sy, 2, 2)
                                            End If
                                        End If
                                    Next
                                End If

                                ' The selected track gets a 4 px disk in the darker colour with a
                                ' 2 px disk of the track colour at its centre, at the same
                                ' positions and limits as the other tracks.
                                If ik = RuntimeOptions.Height Then
                                    For pi2 = k To k + _windowSize
                                        If pi2 < EncoderState.TotalTraceCount Then
                                            If RuntimeOptions.Matrix(ik, pi2) > 0 Then
                                                sx = ((pi2 - k) * picWattefall.Width) / _windowSize

                                                _activeTrackIndex = CInt(sx)
                                                sy = (RuntimeOptions.Matrix(ik, pi2) - MinIndex) * picWattefall.Height / (MaxIndex - MinIndex)
                                                g.FillEllipse(myBrush1, CSng(sx - 2), CSng(sy - 2), 4, 4)
                                                g.FillEllipse(myBrush2, CSng(sx - 1), CSng(sy - 1), 2, 2)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next ik

                    End If
                End If
                '************************************************
                Dim gBrush As New SolidBrush(_firstColor)
                ' A 3 px pen in _firstColor for the inner marker and the zoom scan line below.
                Dim PenMarker As New Pen(gBrush, 3)

                EncoderState.MarkerCount = CInt(lblMarkerAm.Text)
                ' Trace markers. The test reads _historyIndex as it stood before it is reloaded
                ' from lblRecMarker on the next line.
                If _gainIndex > 0 Or _historyIndex > 0 Then
                    _historyIndex = CInt(lblRecMarker.Text)
                    _historyLimit = CInt(lblRecMarkerUser.Text)

                    If _gainIndex > 0 Or _markerWeight = 0 Then
                        ' _curveTension is reset and CI0 is recomputed as at the top, so the
                        ' marker loops cover the visible window.
                        _curveTension = 0
                        If _sampleCount3 < _windowSize Then CI0 = _sampleCount3 - 1 Else CI0 = _windowSize - 1
                        ay2 = -50
                        AAY1 = 200
                        g.TranslateTransform(0, 0)

                    End If
                    If _gainIndex > 0 Then
                        ' Tick height is _frameStep divided by 1, 2, 4 or 8 for _endIndex2 from 0
                        ' to 3. Example: _frameStep 400 at level 2 gives ticks 100 px long from
                        ' the top edge. x is i times width / _windowSize, with i counted from the
                        ' left edge of the window.
                        If _dotStyle = 1 Then
                            If _endIndex2 = 0 Then ay2 = _frameStep
                            If _endIndex2 = 1 Then ay2 = _frameStep / 2
                            If _endIndex2 = 2 Then ay2 = _frameStep / 4
                            If _endIndex2 = 3 Then ay2 = _frameStep / 8

                            If _sampleCount3 < _windowSize Then CI0 = _sampleCount3 - 1 Else CI0 = _windowSize - 1

                            For i = 0 To CI0 - 1
                                ' Only positions up to TotalTraceCount - 2 are checked.
                                If i <= EncoderState.TotalTraceCount - 2 Then
                                    If _negativePeaks(i) = 1 Then
                                        AAY1 = CSng(i * (picWattefall.Width / _windowSize))
                                        g.DrawLine(PlotSettings.GridPen, AAY1, 0, AAY1, ay2)
                                    End If
                                End If
                            Next i

                        End If
                    End If

                    ' A second set of marker ticks drawn with AxisPen. Its height is chosen by
                    ' _markerSize2 in the same way, and it is limited to _sampleCount3 - 2.
                    If PlotSettings.MarkerSize = 1 Then
                        If _historyIndex > 0 Then
                            If _markerSize2 = 0 Then ay2 = _frameStep
                            If _markerSize2 = 1 Then ay2 = _frameStep / 2
                            If _markerSize2 = 2 Then ay2 = _frameStep / 4
                            If _markerSize2 = 3 Then ay2 = _frameStep / 8

                            If _sampleCount3 < _windowSize Then CI0 = _sampleCount3 - 1 Else CI0 = _windowSize - 1

                            For i = 0 To UBound(_markerIndices)
                                If i <= _sampleCount3 - 2 Then
                                    If _markerIndices(i) = 1 Then
                                        AAY1 = CSng(i * (picWattefall.Width / _windowSize))
                                        g.DrawLine(PlotSettings.AxisPen, AAY1, 0, AAY1, ay2)
                                    End If
                                End If
                            Next i
                        End If
                    End If
                End If

                ' Inner marker: a full-height line at pixel _ampMin.
                If lblInMarker.Text = StringTable.DecodeString(9950) Then
                    AAY1 = _ampMin
                    e.Graphics.DrawLine(PenMarker, AAY1, 0, AAY1, picWattefall.Height)
                End If


                ' While zoomed with a nonzero tick count, a full-height line marks _scanIndex if
                ' it falls inside the window.
                If PlotSettings.IsZoomed Then
                    If PlotSettings.ElapsedTicks = 0 Then
                    Else
                        For i = 0 To _windowSize - 1
                            If i <= EncoderState.TotalTraceCount - 2 Then
                                If i = _scanIndex Then
                                    AAY1 = CSng(i * (picWattefall.Width / _windowSize))
                                    e.Graphics.DrawLine(PenMarker, AAY1, 0, AAY1, picWattefall.Height)
                                End If
                            End If
                        Next

                    End If
                End If

                ' Grid: white horizontal lines at the y values in _coefficientsC, _endFrame wide,
                ' and 11 vertical lines at _coefficientsE(0) to _coefficientsE(10), _frameStep
                ' high.
                If _channelLimit = 1 Then
                    For i = 0 To UBound(_coefficientsC)
                        ay2 = _coefficientsC(i)
                        g.DrawLine(New System.Drawing.Pen(Color.White, 1), 0, ay2, _endFrame, ay2)
                    Next

                    For i = 0 To 10
                        AAY1 = _coefficientsE(i)
                        g.DrawLine(New System.Drawing.Pen(Color.White, 1), AAY1, 0, AAY1, _frameStep)
                    Next

                End If

                ' GPS or coordinate markers need IsReady and either recording or logging, as set
                ' from the labels at the top.
                If AppSettings3.IsReady Then
                    If AppSettings3.IsRecording Or AppSettings3.IsLogging Then
                        lblDrawGPS.Text = StringTable.DecodeString(9950)
                        Dim b1 As New SolidBrush(_frameColor)
                        Dim p1 As Object = New Pen(b1, 1)
                        ' Colour, cap and a dash pattern of 5 on, 2 off are assigned late-bound
                        ' through property names from the string table.
                        CallByName(p1, StringTable.DecodeString(58139), CallType.Let, _frameColor)
                        CallByName(p1, StringTable.DecodeString(78182), CallType.Let, Drawing2D.LineCap.Round)
                        CallByName(p1, StringTable.DecodeString(78197), CallType.Let, New Single() {5, 2, 5, 2})
                        Dim text_shift As Single
                        ' Tick length by channel is 70, 80, 85 or 90 px when _ngrValue is 1, and
                        ' 80 otherwise; the same value is reused as the text offset.
                        If _ngrValue = 1 Then
                            If AppSettings3.Channel = 0 Then ay2 = 70
                            If AppSettings3.Channel = 1 Then ay2 = 80
                            If AppSettings3.Channel = 2 Then ay2 = 85
                            If AppSettings3.Channel = 3 Then ay2 = 90
                            text_shift = ay2
                        Else
                            ay2 = 80
                            text_shift = ay2
                        End If

                        ' Example: _frameStep 400 and a shift of 80 give a Tolerance of 5.
                        AppSettings3.Tolerance = _frameStep / text_shift

                        Dim last_x As Single = 0
                        ' CI0 holds the value last assigned to it in this paint. Columns 1 to CI0
                        ' become trace numbers by adding k, and an entry of 1 in _channelBuffer
                        ' marks a point. A tick is drawn only when its x is more than 1 px past
                        ' the last tick drawn.
                        For i = 1 To CI0
                            GL = i + k
                            If GL <= UBound(_channelBuffer) Then
                                If _channelBuffer(GL) = 1 Then ' find marker
                                    AAY1 = (GL - k) * (picWattefall.Width / _windowSize)

                                    If AAY1 > last_x + 1 Then ' marker too near
                                        last_x = AAY1
                                        If _markerLimit = 0 Then
                                            g.DrawLine(p1, AAY1, 0, AAY1, ay2)

                                        End If

                                        ' With _markerLimit 1 the tick rises from the bottom edge
                                        ' at _frameStep instead of hanging from the top.
                                        If _markerLimit = 1 Then ' bottom
                                            ay2 = _frameStep - text_shift
                                            g.DrawLine(p1, AAY1, _frameStep, AAY1, ay2)
                                        End If

                                    End If
                                End If
                            End If
                        Next
                        '**********************************************
                        g.RotateTransform(-90)
                        ' After RotateTransform(-90) a point (a, b) lands on screen at (b, -a), so
                        ' the labels run upward. With a = -80 and b near the marker's x, the text
                        ' starts 80 px below the top. With a = -height + 10 it starts 10 px above
                        ' the bottom. The rotation stays on g for the rest of the method.
                        Dim dd1 As Integer = 0
                        Dim mn1 As Single = 0
                        Dim gr1 As Single = 0
                        Dim sec1 As Single = 0
                        Dim sec2 As Single = 0

                        ay2 = -80
                        AAY1 = 200
                        g.TranslateTransform(0, 0)
                        last_x = 0
                        For i = 1 To CI0
                            GL = i + k
                            If GL <= UBound(_channelBuffer) Then
                                If _channelBuffer(GL) = 1 Then ' find marker

                                    ' Labels are anchored 10 px left of the tick. A marker is
                                    ' skipped when its x equals the previous labelled x plus 1.
                                    AAY1 = (GL - k) * (picWattefall.Width / _windowSize) - 10

                                    If Not AAY1 = last_x Then ' marker too near
                                        last_x = AAY1 + 1

                                        If AppSettings3.IsLogging Then
                                            ' With _ngrValue 1 the labels show the two auxiliary
                                            ' values, and Row001 becomes 0 when the B value is 0.
                                            If _ngrValue = 1 Then
                                                Row = StringTable.DecodeString(62800) & _auxValuesB(GL)
                                                Row001 = StringTable.DecodeString(62809) & _auxValuesA(GL)
                                                If _auxValuesB(GL) = 0 Then Row001 = 0

                                            End If
                                            If _ngrValue = 0 Then
                                                ' With _ngrValue 0 the labels show latitude and
                                                ' longitude: decimal for FilterMode 0, or degrees,
                                                ' minutes and seconds for FilterMode 1.
                                                If AppSettings3.FilterMode = 0 Then
                                                    Row = StringTable.DecodeString(62818) & Format(_latitudes(GL), StringTable.DecodeString(22108))
                                                    Row001 = StringTable.DecodeString(62829) & Format(_longitudes(GL), StringTable.DecodeString(22108))

                                                End If

                                                If AppSettings3.FilterMode = 1 Then

                                                    ' Degrees are the floor of the value, minutes the
                                                    ' truncated fraction times 60, and seconds the
                                                    ' remainder times 60. Example: 48.8575 gives 48
                                                    ' degrees, 51 minutes and 0.45 * 60 = 27 seconds.
                                                    dd1 = CInt(Math.Floor(_latitudes(GL)))
                                                    gr1 = _latitudes(GL) - dd1
                                                    mn1 = Math.Truncate(gr1 * 60)
                                                    sec2 = (gr1 * 60 - mn1) * 60
                                                    sec1 = Format(sec2, StringTable.DecodeString(15813))
                                                    Row = StringTable.DecodeString(62818) & dd1 & StringTable.DecodeString(29265) & mn1 & StringTable.DecodeString(29270) & sec1

                                                    dd1 = CInt(Math.Floor(_longitudes(GL)))
                                                    gr1 = _longitudes(GL) - dd1
                                                    mn1 = Math.Truncate(gr1 * 60)
                                                    sec2 = (gr1 * 60 - mn1) * 60
                                                    sec1 = Format(sec2, StringTable.DecodeString(15813))
                                                    Row001 = StringTable.DecodeString(62829) & dd1 & StringTable.DecodeString(29265) & mn1 & StringTable.DecodeString(29270) & sec1
                                                End If
                                                ' A latitude of 0 sets Row001 to 0, and the parent
                                                ' form's progress bar is hidden.
                                                If _latitudes(GL) = 0 Then Row001 = 0

                                                My.Forms.MDIParent1.PrBar.Visible = False


                                            End If
                                            ' Labels are drawn only when Row001 differs from the
                                            ' table string. On screen Row001 sits 14 px left of
                                            ' the tick and Row 2 px right of it, at the
                                            ' channel-based distance from the top, or 10 px above
                                            ' the bottom when _markerLimit is 1.
                                            If Row001 <> StringTable.DecodeString(12172) Then


                                                If _markerLimit = 0 Then
                                                    If _ngrValue = 1 Then
                                                        If AppSettings3.Channel = 0 Then ay2 = -70
                                                        If AppSettings3.Channel = 1 Then ay2 = -80
                                                        If AppSettings3.Channel = 2 Then ay2 = -85
                                                        If AppSettings3.Channel = 3 Then ay2 = -90
                                                    Else
                                                        ay2 = -80
                                                    End If

                                                    sx = AAY1 - 4

                                                    e.Graphics.DrawString(Row001, TextFont, New SolidBrush(_frameColor), ay2, sx)
                                                    AAY1 = AAY1 + 12

                                                    e.Graphics.DrawString(Row, TextFont, New SolidBrush(_frameColor), ay2, AAY1)
                                                End If

                                                If _markerLimit = 1 Then
                                                    ay2 = 0 - picWattefall.Height + 10 'bottom
                                                    sx = AAY1 - 4

                                                    e.Graphics.DrawString(Row001, TextFont, New SolidBrush(_frameColor), ay2, sx)
                                                    AAY1 = AAY1 + 12

                                                    e.Graphics.DrawString(Row, TextFont, New SolidBrush(_frameColor), ay2, AAY1)
                                                End If
                                            End If

                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End Sub


    End Class
End Namespace
