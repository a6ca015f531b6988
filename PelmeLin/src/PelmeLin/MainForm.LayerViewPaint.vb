' Paints the layer overlay and the horizontal ruler for the waterfall view, and sets toolbar, crop
' and cursor state. DrawRuler draws 11 major ticks with minor ticks and numeric labels across a
' strip sized to picWattefall, and stores each major tick's offset in _coefficientsE. DrawLayers
' reuses those offsets, plus the row positions in _coefficientsD, as its gray grid. When
' App.RuntimeOptions.Dirty is set, DrawLayers plots up to 100 picked layers from
' App.RuntimeOptions.Matrix and highlights the layer indexed by App.RuntimeOptions.Height. The
' crop helpers reset the crop origin and set or clear shared crop flags.
Imports System.Math

Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinEditors
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Threading.Thread

Imports QlmLicenseLib
Imports ICSharpCode.SharpZipLib.Zip


Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paint handler for picLayers. A runtime error jumps to MyFunctionError and ends the paint
    ''' silently, leaving whatever was already drawn. The vertical grid reads _coefficientsE, which
    ''' DrawRuler fills.
    ''' </summary>
    Private Sub DrawLayers(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picLayers.Paint
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim i, Y, x1 As Long
        Dim Lut As Color
        Dim penz As New Pen(App.Globals.Color03, 1)
        On Error GoTo MyFunctionError

        Dim Start As Long

        ' When the data holds fewer samples than one window, plotting starts at trace 1 instead of
        ' the scroll position.
        If (_sampleCount3 < _windowSize) Then
            Start = 1
        Else
            Start = HorizontalScroll.Value
        End If


        Dim x, XAd, Ypos As Single


        ' Horizontal gray lines run from x 0 to _ampOffset, one pixel above each row stored in
        ' _coefficientsD.
        For i = 0 To UBound(_coefficientsD)
            Y = CLng(_coefficientsD(i) - 1)
            g.DrawLine(New Pen(Color.Gray, 1), 0, Y, _ampOffset, Y)
        Next
        ' The eleven vertical lines reuse the major-tick offsets from DrawRuler, so the grid lines
        ' up with the ruler labels.
        For i = 0 To 10
            XAd = _coefficientsE(i)
            g.DrawLine(New Pen(Color.Gray, 1), XAd, 0, XAd, _ampScale)
        Next
        ' With Dropped set, a black cross marks _ampBias vertically and _ampRange horizontally.
        If (App.RuntimeOptions.Dropped = True) Then
            g.DrawLine(New Pen(Color.Black, 1), 0, _ampBias, _ampOffset, _ampBias)
            g.DrawLine(New Pen(Color.Black, 1), _ampRange, 0, _ampRange, _ampScale)
        End If
        If (App.RuntimeOptions.Dirty = True) Then
            ' The highlight halo is the selected layer's RGB scaled to 70%, e.g. (200, 100, 50)
            ' becomes (140, 70, 35).
            Dim penC As Color = Color.FromArgb(CInt(App.RuntimeOptions.Lookup(App.RuntimeOptions.Height) * 0.7), CInt(App.RuntimeOptions.Table(App.RuntimeOptions.Height) * 0.7), CInt(App.RuntimeOptions.Scratch(App.RuntimeOptions.Height) * 0.7))
            Dim sbrush As New SolidBrush(penC)

            ' Leaves before any layer is plotted when the label shows string 12172 from the string
            ' table; grid and cross are already painted.
            If (LayerLabel.Text = App.StringTable.DecodeString(12172)) Then
                Exit Sub
            End If

            penz = New Pen(Color.Red, 2)

            ' A red X, 10 pixels across, marks (Anchor, Spacing) unless Width is 1.
            If (App.RuntimeOptions.Width <> 1) Then
                g.DrawLine(penz, App.RuntimeOptions.Anchor - 5, App.RuntimeOptions.Spacing - 5, App.RuntimeOptions.Anchor + 5, App.RuntimeOptions.Spacing + 5)
                g.DrawLine(penz, App.RuntimeOptions.Anchor - 5, App.RuntimeOptions.Spacing + 5, App.RuntimeOptions.Anchor + 5, App.RuntimeOptions.Spacing - 5)
            End If
            ' Layer slots 0 to 99; -100 in column 0 marks a slot as unused, and its row is
            ' skipped.
            For x1 = 0 To 99
                If (App.RuntimeOptions.Matrix(x1, 0) <> -100) Then
                    Lut = Color.FromArgb(CInt(App.RuntimeOptions.Lookup(x1)), CInt(App.RuntimeOptions.Table(x1)), CInt(App.RuntimeOptions.Scratch(x1)))
                    Dim brush As New SolidBrush(Lut)
                    penz = New Pen(Lut, 2)
                    If (x1 <> App.RuntimeOptions.Height) Then
                        ' Plots each trace in the visible window that exists (below
                        ' TotalTraceCount) and has a nonzero pick, since zero means no pick.
                        ' Non-selected layers get a 2-pixel outlined circle.
                        For i = Start To Start + _windowSize
                            If (i < App.Globals.TotalTraceCount) Then
                                If (App.RuntimeOptions.Matrix(x1, i) <> 0) Then
                                    ' Trace maps to pixel, e.g. width 500, _windowSize 100, trace
                                    ' 10 past the scroll value gives x 50. _activeTrackIndex ends
                                    ' up holding the last plotted x.
                                    x = (i - HorizontalScroll.Value) * picLayers.Width / _windowSize
                                    _activeTrackIndex = CInt(x)
                                    ' Depth maps linearly between MinIndex and MaxIndex, e.g.
                                    ' value 50 in 0 to 200 on a 400-pixel box gives Ypos 100.
                                    Ypos = (App.RuntimeOptions.Matrix(x1, i) - MinIndex) * picLayers.Height / (MaxIndex - MinIndex)
                                    g.DrawEllipse(penz, x, Ypos, 2, 2)
                                End If
                            End If
                        Next
                    End If

                    ' The selected layer is drawn as a 4-pixel dimmed disc with a 2-pixel
                    ' full-colour disc centred on each pick.
                    If (x1 = App.RuntimeOptions.Height) Then
                        For i = Start To Start + _windowSize
                            If (i < App.Globals.TotalTraceCount) Then
                                If (App.RuntimeOptions.Matrix(x1, i) <> 0) Then
                                    x = (i - HorizontalScroll.Value) * picLayers.Width / _windowSize
                                    _activeTrackIndex = CInt(x)
                                    Ypos = (App.RuntimeOptions.Matrix(x1, i) - MinIndex) * picLayers.Height / (MaxIndex - MinIndex)
                                    g.FillEllipse(sbrush, x - 2, Ypos - 2, 4, 4)
                                    g.FillEllipse(brush, x - 1, Ypos - 1, 2, 2)
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If

        Exit Sub
MyFunctionError:
    End Sub

    ''' <summary>
    ''' Copies HS_Wigg's enabled state onto the parent's navigation buttons and toolstrip while
    ''' _isDrawing is set; otherwise the buttons keep their state.
    ''' </summary>
    Sub Ens()

        If (_isDrawing = True) Then
            If (HS_Wigg.Enabled = True) Then
                My.Forms.MDIParent1.tbBackG.Enabled = True
                My.Forms.MDIParent1.btnFastBackG.Enabled = True
                My.Forms.MDIParent1.btnFastEndG.Enabled = True
                My.Forms.MDIParent1.tbFramG.Enabled = True
                My.Forms.MDIParent1.btnFirstG.Enabled = True
                My.Forms.MDIParent1.btnLastG.Enabled = True
                My.Forms.MDIParent1.tbStopG.Enabled = True
                My.Forms.MDIParent1.ToolStrip1.Enabled = True
            Else
                My.Forms.MDIParent1.tbBackG.Enabled = False
                My.Forms.MDIParent1.btnFastBackG.Enabled = False
                My.Forms.MDIParent1.btnFastEndG.Enabled = False
                My.Forms.MDIParent1.tbFramG.Enabled = False
                My.Forms.MDIParent1.btnFirstG.Enabled = False
                My.Forms.MDIParent1.btnLastG.Enabled = False
                My.Forms.MDIParent1.tbStopG.Enabled = False
                My.Forms.MDIParent1.ToolStrip1.Enabled = False
            End If
        End If
    End Sub


    Private Sub lblLayerFile_Click(sender As Object, e As EventArgs) Handles lblLayerFile.Click
    End Sub

    Private Sub picLayerG_Click(sender As Object, e As EventArgs) Handles picLayerG.Click
    End Sub

    ''' <summary>
    ''' Paint handler for picLayerG. Its inputs come from label texts, which must hold numeric text,
    ''' and it fills _coefficientsE for DrawLayers.
    ''' </summary>
    Private Sub DrawRuler(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picLayerG.Paint
        picLayerG.BringToFront()

        _sliderLimit = GstLabel.Text
        App.Globals.Long16 = lblScansBscanGSkip.Text

        ' Forcing _sliderLimit to 1 when _frameWidth is 0 skips the unit conversion below, which
        ' divides by _frameWidth.
        If (_frameWidth = 0) Then
            _sliderLimit = 1
        End If

        ' Label spacing is a tenth of Long16 when zoom is 0, replaced by a tenth of lblScan_Show's
        ' value unless that label shows string 12172.
        If (CDbl(lblZoom.Text) = 0) Then
            _paletteStep = App.Globals.Long16 / 10
        End If

        If (lblScan_Show.Text <> App.StringTable.DecodeString(12172)) Then
            _paletteStep = Val(lblScan_Show.Text) / 10
        End If

        ' The ruler overhangs the waterfall by 15 pixels on each side, leaving room for the end
        ' labels.
        G_Ruler.Width = picWattefall.Width + 30
        G_Ruler.Left = picWattefall.Left - 15

        _palWidth = picWattefall.Width

        ' Major ticks are a tenth of the waterfall width apart and minor ticks a tenth of that,
        ' e.g. width 500 gives 50 and 5.
        _paletteStart = _palWidth / 10
        _minorTickSpacing = _paletteStart / 10
        _sampleIndexA = _gridMargin * (App.Globals.Long16 / _windowSize) / 10

        Dim j, Xpos As Int16
        Dim g As System.Drawing.Graphics = e.Graphics
        Dim X As Single
        Dim i, countX As Int16
        Dim AdDist As Single
        Dim H_c1 As Single = G_Ruler.Height - 1
        Dim posX As Single = 0
        Dim LabelW As Single = 0

        Dim StartF As Long = HS_Wigg.Value

        _displayMode = lblWigg.Text

        _rulerColor = lblSelColor.BackColor

        Dim StartScan As Long

        ' The label origin is one before the active scrollbar's value, clamped at 0: HS_Wigg while
        ' drawing, HorizontalScroll otherwise.
        If (_isDrawing = False) Then
            If (HorizontalScroll.Value > 0) Then
                StartScan = HorizontalScroll.Value - 1
            Else
                StartScan = 0
            End If
        Else
            If (HS_Wigg.Value > 0) Then
                StartScan = HS_Wigg.Value - 1
            Else
                StartScan = 0
            End If

        End If

        Dim strDistance() As String
        Dim ScanTmp, ScanOut As Single

        ' When GridHidden is 1 nothing is drawn and _coefficientsE keeps its previous positions.
        If (App.Globals.GridHidden = 1) Then
            Exit Sub
        End If

        _rulerFontStyle = FontStyle.Regular
        _labelFont = New Font(App.StringTable.DecodeString(3078), 8, _rulerFontStyle)

        _rulerStringFormat = New StringFormat()

        strDistance = Split(App.StringTable.DecodeString(59965), App.StringTable.DecodeString(6080))

        _rulerStringFormat.Alignment = StringAlignment.Center
        _rulerStringFormat.LineAlignment = StringAlignment.Center

        ' Major ticks are 10 pixels tall and start 10 pixels in; the last is nudged left a pixel.
        ' Ticks past the right margin are skipped, e.g. width 500 makes the ruler 530 wide, so
        ' majors up to 515 and minors up to 519 are drawn.
        For i = 0 To 10
            X = 10 + i * _paletteStart

            If (X <= (G_Ruler.Width - 15)) Then
                If (i = 10) Then
                    X = X - 1
                End If
                g.DrawLine(New Pen(_rulerColor, 1), X, H_c1, X, H_c1 - 10)
            End If

            For countX = 1 To 4
                AdDist = _minorTickSpacing * countX + X
                If (AdDist <= (G_Ruler.Width - 11)) Then
                    g.DrawLine(New Pen(_rulerColor, 1), AdDist, H_c1, AdDist, H_c1 - 3)
                End If
            Next

            ' The midpoint tick is 6 pixels, twice the other minor ticks; the tenth minor tick
            ' lands on the next major position.
            AdDist = _minorTickSpacing * 5 + X
            If (AdDist <= G_Ruler.Width - 11) Then
                g.DrawLine(New Pen(_rulerColor, 1), AdDist, H_c1, AdDist, H_c1 - 6)
            End If

            For countX = 6 To 10
                AdDist = _minorTickSpacing * countX + X
                If (AdDist <= (G_Ruler.Width - 11)) Then
                    g.DrawLine(New Pen(_rulerColor, 1), AdDist, H_c1, AdDist, H_c1 - 3)
                End If
            Next

        Next

        ' ScanOut is reset only here, so a _unitMode outside 0 to 3 repeats the previous label's
        ' value (0 for the first).
        ScanOut = 0

        Dim cTime As Single
        Dim ret As String
        Dim stepDist As Single

        stepDist = App.Globals.Long16 / _windowSize

        ' ReDim drops the old offsets; its 11 slots match the 11 ticks DrawLayers reads.
        ReDim _coefficientsE(10)

        For i = 0 To 10
            X = (i * _paletteStart) + 10

            If (_isDrawing = False) Then
                If (lblScan_Show.Text = 0) Then
                    ' A label is the tick's offset in samples divided by samples per step, e.g.
                    ' Long16 1000 and _windowSize 100 give stepDist 10; with _paletteStep 100,
                    ' StartScan 4 and tick 2, Fix(200 + 40) / 10 = 24.
                    ScanTmp = Fix(_paletteStep * i + StartScan * (App.Globals.Long16 / _windowSize)) / (App.Globals.Long16 / _windowSize)
                Else
                    Xpos = CShort(Val(lblScanStart.Text))
                    ScanTmp = Fix(_paletteStep * i + Xpos) / (App.Globals.Long16 / _windowSize)
                End If
            End If

            If (_isDrawing = True) Then
                ScanTmp = Fix(_sampleIndexA * i + StartScan)
            End If

            ' Only when _sliderLimit is 0 is the value divided by _frameWidth / stepDist, scaled
            ' by 3.2808399 for modes 2 and 3, and rounded by going through Format and back to
            ' Single.
            If (_sliderLimit = 0) Then
                cTime = ScanTmp / (_frameWidth / stepDist)
                If (_unitMode = 0 Or _unitMode = 1) Then
                    ScanOut = cTime
                End If
                If (_unitMode = 2 Or _unitMode = 3) Then
                    ScanOut = cTime * 3.2808399
                End If

                ret = Format(ScanOut, App.StringTable.DecodeString(20970))
                ScanTmp = CSng(ret)

            End If

            ' Setting the text on lblGRuller lets its Width serve as the label width for centring.
            lblGRuller.Text = ScanTmp

            LabelW = lblGRuller.Width

            posX = X - (LabelW / 2)

            ' Shifts a label right one pixel at a time until it starts at 0, e.g. X 10 with a
            ' 30-pixel label moves posX from -5 to 0. After 101 steps it stops, so a wider
            ' overhang stays partly off the left.
            If (posX < 0) Then

                For j = 0 To 100
                    posX = posX + 1
                    If (posX >= 0) Then
                        Exit For
                    End If
                Next
            End If

            ' The same one-pixel stepping pulls a label back inside the right edge.
            If ((posX + LabelW) > G_Ruler.Width) Then

                For j = 0 To 100
                    posX = posX - 1
                    If ((posX + LabelW) <= G_Ruler.Width) Then
                        Exit For
                    End If
                Next

            End If

            ' Stored without the 10-pixel margin, so the offsets run 0, _paletteStart, 2 *
            ' _paletteStart and so on.
            _coefficientsE(i) = X - 10

            ' Each label sits in a 20-pixel-high box whose top is 25 pixels above the ruler's
            ' bottom line, clear of the ticks.
            _labelBounds3 = New Rectangle(posX, H_c1 - 25, LabelW, 20)


            e.Graphics.DrawString(ScanTmp, _labelFont, New SolidBrush(_rulerColor), _labelBounds3, _rulerStringFormat)

        Next
        e.Dispose()

    End Sub

    ''' <summary>
    ''' Each crop helper resets the crop origin to (0, 0) before setting its flag; GetHCrop and
    ''' GetCropGor do the same thing.
    ''' </summary>
    Sub GetCrop()
        _cropLeft = 0
        _cropTop = 0
        _cropEnabled = True
    End Sub

    Sub GetHCrop()
        _cropLeft = 0
        _cropTop = 0
        _horizontalCrop = True
    End Sub

    ''' <summary>
    ''' Clears both crop modes without repainting, whereas LeftCropGor clears the horizontal mode
    ''' and repaints the waterfall at once.
    ''' </summary>
    Sub LeftCrop()
        _cropEnabled = False
        _horizontalCrop = False
    End Sub

    Sub GetCropGor()
        _cropLeft = 0
        _cropTop = 0
        _horizontalCrop = True
    End Sub

    Sub LeftCropGor()
        _horizontalCrop = False
        picWattefall.Refresh()
    End Sub

    Private Sub picWattefall_MouseEnter(sender As Object, e As EventArgs) Handles picWattefall.MouseEnter
    End Sub

    ''' <summary>
    ''' On hover, restores the arrow cursor unless lblShowGain shows string 9950 from the string
    ''' table.
    ''' </summary>
    Private Overloads Sub ResetCursor(sender As Object, e As EventArgs) Handles picWattefall.MouseHover
        If (lblShowGain.Text <> App.StringTable.DecodeString(9950)) Then
            Me.Cursor = Cursors.Arrow
        End If
    End Sub
End Class
End Namespace
