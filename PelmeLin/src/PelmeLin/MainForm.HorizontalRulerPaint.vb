' Paints the horizontal ruler above the waterfall image and a crosshair over the zoom view, reads
' the current section's parameters from on-screen labels, marks traces in a temporary binary file,
' and converts the last latitude and longitude to grid northing and easting. The form's labels are
' the source of most values: UppdateLocalSettings copies them into fields, and DrawRuler2 reads
' those fields when it places ticks and labels. DrawRuler2 also writes the visible range into
' App.GeneralSettings and App.Globals.Factor23 for other code to use. ConvertToUtm and Arctan pass
' values through two fields: ConvertToUtm writes _zoomMidpoint, calls Arctan, and then reads the
' angle from _zoomPivot.
Imports System.Drawing.Drawing2D
Imports Infragistics.Win.UltraWinTree
Imports System.Security.AccessControl

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paint handler for G_Ruler. Draws 11 major ticks with minor ticks between them, then a
    ''' numeric label centred on each major tick. Any runtime error jumps to ISP, which ends the
    ''' paint without drawing anything more.
    ''' </summary>
    Private Sub DrawRuler2(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles G_Ruler.Paint

        Dim tempFloat As Single
        Dim i, ix, sStart As Short
        Dim hh_p As Short
        Dim zzg As Drawing.Graphics
        Dim bmp As Bitmap
        Dim inbr() As String

        Dim grr As Drawing.Graphics

        On Error GoTo ISP

        _sliderLimit = CShort(GstLabel.Text)
        App.Globals.Long16 = CLng(lblScansBscanGSkip.Text)

        ' A zero frame width forces _sliderLimit to 1. The distance conversion further down
        ' divides by _frameWidth and only runs when _sliderLimit is 0, so this keeps it from
        ' running.
        If _frameWidth = 0 Then _sliderLimit = 1
        If CDbl(lblZoom.Text) = 0 Then _paletteStep = App.Globals.Long16 / 10
        If lblScan_Show.Text <> App.StringTable.DecodeString(12172) Then _paletteStep = CDbl(Val(lblScan_Show.Text)) / 10
        ' The ruler is 30 px wider than the waterfall and starts 15 px to its left, which leaves a
        ' 15 px margin on each side for labels that overhang the end ticks.
        G_Ruler.Width = picWattefall.Width + 30
        G_Ruler.Left = picWattefall.Left - 15
        _palWidth = (picWattefall.Width)
        ' Major ticks are spaced at a tenth of the waterfall width and minor ticks at a hundredth.
        ' With a 500 px waterfall, major ticks fall at x = 15, 65, …, 515, and minor ticks are 5
        ' px apart.
        _paletteStart = _palWidth / 10
        _minorTickSpacing = _paletteStart / 10
        _sampleIndexA = _gridMargin * (App.Globals.Long16 / _windowSize) / 10

        grr = e.Graphics
        Dim y As Single = G_Ruler.Height - 1
        Dim x_ruler As Single = 0
        Dim zzz As Single = 0
        Dim wiggSkip As Long = HS_Wigg.Value
        Dim x_max As Single = picWattefall.Width + 30
        App.Globals.Long16 = CLng(lblScansBscanGSkip.Text)
        _displayMode = CByte(lblWigg.Text)
        _rulerColor = lblSelColor.BackColor

        Dim sShift0 As Long
        ' The scroll offset is the active scrollbar's value minus 1, never below 0.
        ' HorizontalScroll is used in normal mode and HS_Wigg while _isDrawing is set.
        If Not _isDrawing Then
            If HorizontalScroll.Value > 0 Then sShift0 = HorizontalScroll.Value - 1 Else sShift0 = 0
        Else
            If HS_Wigg.Value > 0 Then sShift0 = HS_Wigg.Value - 1 Else sShift0 = 0
        End If


        ' When the grid is hidden, the sizes and offsets above are still updated, but nothing is
        ' drawn.
        If App.Globals.GridHidden = 1 Then Exit Sub
        _rulerFontStyle = FontStyle.Regular

        _labelFont = New Drawing.Font(App.StringTable.DecodeString(3078), 8, _rulerFontStyle)

        _rulerStringFormat = New StringFormat
        inbr = Split(App.StringTable.DecodeString(59965), App.StringTable.DecodeString(6080))
        _rulerStringFormat.Alignment = StringAlignment.Center
        _rulerStringFormat.LineAlignment = StringAlignment.Center

        For i = 0 To 10

            x_ruler = 15 + i * _paletteStart
            If x_ruler <= G_Ruler.Width - 15 Then
                ' The last major tick moves 1 px left so it stays inside the control's right edge.
                If i = 10 Then x_ruler -= 1

                grr.DrawLine(New System.Drawing.Pen(_rulerColor, 1), x_ruler, y, x_ruler, y - 10)
            End If

            ' Inside each major interval, the minor ticks at tenths 1–4 and 6–10 are 3 px tall and
            ' the one at the half is 6 px tall. Minor ticks closer than 11 px to the right edge
            ' are dropped.
            For ix = 1 To 4
                tempFloat = _minorTickSpacing * ix + x_ruler
                If tempFloat <= G_Ruler.Width - 11 Then
                    grr.DrawLine(New System.Drawing.Pen(_rulerColor, 1), tempFloat, y, tempFloat, y - 3)
                End If
            Next

            tempFloat = _minorTickSpacing * 5 + x_ruler

            If tempFloat <= G_Ruler.Width - 11 Then
                grr.DrawLine(New System.Drawing.Pen(_rulerColor, 1), tempFloat, y, tempFloat, y - 6)
            End If

            For ix = 6 To 10
                tempFloat = _minorTickSpacing * ix + x_ruler
                If tempFloat <= G_Ruler.Width - 11 Then
                    grr.DrawLine(New System.Drawing.Pen(_rulerColor, 1), tempFloat, y, tempFloat, y - 3)
                End If
            Next

        Next

        Dim plotstr As Single = 0
        Dim zzz2 As Single
        Dim xrr As Single
        Dim str2 As String
        Dim xx3 As Single = App.Globals.Long16 / _windowSize
        Dim size2 As SizeF
        Dim x_ruler_last As Single = 0
        Dim x_ruler_last2 As Single = 0
        _coefficientsE = New Single(10) {}
        ' LastSaveTicks works out to the scroll offset (multiplied and then divided by the same
        ' ratio). LastOpenTicks is the offset plus ten label steps, so together they hold the
        ' start and end of the visible range.
        App.GeneralSettings.LastSaveTicks = CLng(sShift0 * (App.Globals.Long16 / _windowSize) / (App.Globals.Long16 / _windowSize))
        App.GeneralSettings.LastOpenTicks = CLng(Fix(_paletteStep * 10 + sShift0 * (App.Globals.Long16 / _windowSize)) / (App.Globals.Long16 / _windowSize))

        ' In drawing mode the visible range is measured in _sampleIndexA steps from sShift0
        ' instead.
        If _isDrawing Then
            App.GeneralSettings.LastSaveTicks = sShift0
            App.GeneralSettings.LastOpenTicks = Fix(_sampleIndexA * 10 + sShift0)
            App.GeneralSettings.WindowWidth = _sampleIndexA
        End If
        App.GeneralSettings.WindowHeight = CInt(App.Globals.Long16 / _windowSize)

        For i = 0 To 10

            x_ruler = i * _paletteStart + 15

            If Not _isDrawing Then
                ' In normal mode, a zero lblScan_Show value counts labels from the scroll offset.
                ' Otherwise they count from lblScanStart. In both cases the value is divided by
                ' Long16/_windowSize.
                If CDbl(lblScan_Show.Text) = 0 Then
                    zzz = Fix(_paletteStep * i + sShift0 * (App.Globals.Long16 / _windowSize)) / (App.Globals.Long16 / _windowSize)
                Else
                    sStart = Val(lblScanStart.Text)
                    zzz = Fix(_paletteStep * i + sStart) / (App.Globals.Long16 / _windowSize)
                End If
            End If

            If _isDrawing Then zzz = Fix(_sampleIndexA * i + sShift0)

            ' When _sliderLimit is 0, each label value becomes a distance: the value divided by
            ' _frameWidth/xx3, then scaled according to _unitMode.
            If _sliderLimit = 0 Then
                xrr = zzz / (_frameWidth / xx3)

                ' At the last scroll position, the final label uses the total trace count, so the
                ' right end of the ruler shows the full length.
                If _scrollMaximum > 0 And sShift0 = _scrollMaximum - 1 Then
                    If i = 10 Then
                        xrr = _sampleCount3 / (_frameWidth / xx3)
                    End If
                End If

                If _unitMode = 0 Then zzz2 = xrr
                If _unitMode = 1 Then zzz2 = xrr * 100
                If _unitMode = 2 Then zzz2 = xrr * 3.2808399
                If _unitMode = 3 Then zzz2 = xrr * 39.3700787
                ' The value is rounded to two decimals by formatting it and parsing it back.
                str2 = Format(zzz2, "0.00")
                zzz = CSng(str2)
            End If

            ' The label text is measured on a 1×1 off-screen bitmap, which gives its pixel width
            ' independent of the control.
            bmp = New Bitmap(1, 1, Imaging.PixelFormat.Format32bppArgb)
            zzg = Graphics.FromImage(bmp)

            size2 = zzg.MeasureString(zzz, _labelFont)
            hh_p = CShort(size2.Width)  ' в пикселах
            plotstr = CSng(x_ruler - (hh_p / 2))
            ' Stores each major tick's x position, shifted 10 px left, in _coefficientsE for use
            ' outside this method.
            _coefficientsE(i) = x_ruler - 10 '***** Кладём координаты делений

            If plotstr <= x_max Then
                ' A label is drawn only if its left edge starts past the right edge of the last
                ' label drawn, so labels that would overlap are skipped. For example, a 20 px
                ' label at x = 65 starts at 55, then sets the limit to 75.
                If plotstr > x_ruler_last2 Then
                    e.Graphics.DrawString(zzz, _labelFont, New SolidBrush(_rulerColor), plotstr, y - 25)
                    x_ruler_last2 = x_ruler + (hh_p / 2)
                End If
            End If

        Next

        ' Recomputes the distance spanned by ten _sampleIndexA steps. Factor23 is the visible
        ' trace range divided by that distance.
        zzz = Fix(_sampleIndexA * 10 + sShift0)
        xrr = zzz / (_frameWidth / xx3)
        App.Globals.Factor23 = (App.GeneralSettings.LastOpenTicks - App.GeneralSettings.LastSaveTicks) / xrr
        If App.RuntimeOptions.Closed Then picLayerG.Refresh()
        e.Dispose()

ISP:
    End Sub

    ''' <summary>
    ''' Paint handler for picBscan_Zoom. When Flag31 is set, it draws a vertical line at Factor20
    ''' and a horizontal line at WaterfallMouseY. Both lines span the waterfall's height and width.
    ''' </summary>
    Private Sub DrawCrosshair(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picBscan_Zoom.Paint
        On Error Resume Next

        Dim gZoom As System.Drawing.Pen

        Dim yG As Drawing.Graphics

        gZoom = New Drawing.Pen(_peakColor, 1)
        yG = e.Graphics
        If App.Globals.Flag31 Then
            _frameStep = CShort(picWattefall.Height)
            _endFrame = CShort(picWattefall.Width)
            yG.DrawLine(gZoom, App.Globals.Factor20, 0, App.Globals.Factor20, CSng(_frameStep))
            yG.DrawLine(gZoom, 0, App.Globals.WaterfallMouseY, _endFrame, App.Globals.WaterfallMouseY)
        End If

    End Sub

    ''' <summary>
    ''' Tests the first Single of each trace against AmplitudeMax. A trace whose value matches exactly
    ''' gets its own index stored in _ruleMarks; every other entry stays 0.
    ''' </summary>
    Private Sub LoadScanIndex()
        Dim s As Long
        Dim FNo As Integer
        Dim nFF As Single
        Dim aPyann As Long

        On Error Resume Next

        If App.Globals.MarkerCount > 0 Then

            ' Runs only when at least one marker exists. Every resulting index is 0 or the trace's
            ' own number.
            FNo = FreeFile()

            FileOpen(FNo, _tempFilePath, OpenMode.Binary)

            ReDim _ruleMarks(_sampleCount3)

            For s = 1 To (_sampleCount3 - 1)

                ' Each trace record holds _sampleCount + 4 Singles of 4 bytes each, and FileGet
                ' positions start at 1. With _sampleCount = 512, trace 2 is read at byte 2·2064+1
                ' = 4129. Trace 0 and the last trace are never checked.
                aPyann = s * (_sampleCount + 4) * 4 + 1
                FileGet(FNo, nFF, aPyann)

                If nFF = App.Globals.AmplitudeMax Then _ruleMarks(s) = s

            Next

            FileClose(FNo)

        End If

    End Sub

    ''' <summary>
    ''' Forces the waterfall to repaint at once.
    ''' </summary>
    Private Sub RefreshWaterfall(ByVal sender As System.Object, ByVal e As System.EventArgs)
        picWattefall.Refresh()
    End Sub

    Public Sub GetAltitArray()
    End Sub

    ''' <summary>
    ''' Sets the recording flag before the positions are updated, so UppdateGPS_positions runs with
    ''' recording on.
    ''' </summary>
    Public Sub LocalGPS()
        App.AppSettings3.IsRecording = True

        UppdateGPS_positions()

    End Sub

    ''' <summary>
    ''' Copies the current section's parameters from the labels into fields. CSng and CLng raise an
    ''' error on non-numeric text, while Val turns it into 0.
    ''' </summary>
    Public Sub UppdateLocalSettings()

        ' -- обновление переменных параметров текущей секции ---------------
        _frameWidth = CSng((lblScMet.Text))
        _channelWidth = CSng((lblRange.Text))
        _sampleCount3 = CLng(lblAmScans.Text)
        _sampleCount = CLng(lblSampl.Text)
        _windowSize = CLng(lblScansBscan.Text)
        _ngrValue = CShort(lblNgr.Text)
        MinIndex = CInt(Val(lblStart.Text))
        MaxIndex = CInt(Val(lblEnd.Text))
        _rangeStart = CSng(lblRange_start.Text)
        _rangeEnd = CSng(lblRange_end.Text)
        ' Image height and bitmap width are both the index span MaxIndex − MinIndex.
        _imageHeight = MaxIndex - MinIndex
        _chunkIndex = _windowSize
        _bitmapWidth = MaxIndex - MinIndex
        _pageIndex = _chunkIndex * _bitmapWidth
        ' The page buffer is sized to window size times span. ReDim takes an upper bound, so with
        ' 400 and a 256 span it holds 102,401 bytes.
        ReDim App.Globals.Bytes02(_pageIndex)

    End Sub

    ''' <summary>
    ''' Converts _lastLatitude and _lastLongitude to northing and easting. The steps are: geodetic
    ''' coordinates to Earth-centred XYZ on the first ellipsoid; a small rotation and translation;
    ''' back to latitude and longitude on the second ellipsoid; then a series-based transverse
    ''' Mercator projection.
    ''' </summary>
    Private Sub ConvertToUtm()
        Dim semiMajor As Long = 6378137
        Dim eccWgs As Double = 0.0066943800229
        Dim radiusN, x1, y1, z1, x2, y2, z2, pDist, latApprox As Double
        Dim alt As Single
        Dim c1 As Double = 3.70731497583841E-05
        Dim c2 As Double = 2.56937402514295E-07
        Dim c3 As Double = 1.94823279410055E-09
        Dim k1 As Double = 0.000835225272274294
        Dim k2 As Double = 7.5630482821749E-07
        Dim k3 As Double = 1.18691336325907E-09
        Dim k4 As Double = 2.4141993326526E-12
        Dim meridianRadius As Double = 6366742.52023404

        ' radiusN is the prime-vertical radius at the latitude. alt is never assigned, so the
        ' height is 0.
        radiusN = semiMajor / (1 - eccWgs * Math.Sin(_lastLatitude * Math.PI / 180) ^ 2) ^ 0.5
        x1 = (radiusN + alt) * Math.Cos(_lastLatitude * Math.PI / 180) * Math.Cos(_lastLongitude * Math.PI / 180)
        y1 = (radiusN + alt) * Math.Cos(_lastLatitude * Math.PI / 180) * Math.Sin(_lastLongitude * Math.PI / 180)
        z1 = (radiusN * (1 - eccWgs) + alt) * Math.Sin(_lastLatitude * Math.PI / 180)
        ' Applies small linear cross-terms and a fixed offset to move the XYZ point to the second
        ' datum.
        x2 = x1 - 0.000038117239 * y1 - 0.000008810252 * z1 - 416.1546508
        y2 = y1 + 0.000038117239 * x1 + 0.000004123137 * z1 - 98.36878004
        z2 = 0.000008810252 * x1 - y1 * 0.000004123137 + z1 - 585.9905459
        semiMajor = 6377397
        Dim lonDeg, latDeg As Single
        Dim eccBessel As Double = 0.00667437223180215
        ' Longitude is the arctangent of y/x, computed through the shared _zoomMidpoint/_zoomPivot
        ' fields.
        _zoomMidpoint = Val(y2) / Val(x2)
        Arctan()
        lonDeg = _zoomPivot
        pDist = (x2 ^ 2 + y2 ^ 2) ^ 0.5
        ' This gives a first latitude estimate from z and the horizontal distance. The next step
        ' refines it using the cube terms of the sine and cosine.
        _zoomMidpoint = z2 / (pDist * (1 - eccBessel) ^ 0.5)
        Arctan()
        latApprox = _zoomPivot
        _zoomMidpoint = (z2 + semiMajor * eccBessel / (1 - eccBessel) ^ 0.5 * Math.Sin(latApprox * Math.PI / 180) ^ 3) / (pDist - semiMajor * eccBessel * Math.Cos(latApprox * Math.PI / 180) ^ 3)
        Arctan()
        latDeg = _zoomPivot
        ' Turns the geodetic latitude into a conformal latitude with a sine-power series.
        Dim conformalLat As Double = latDeg - Math.Sin(latDeg * Math.PI / 180) * Math.Cos(latDeg * Math.PI / 180) * (eccBessel + c1 * Math.Sin(latDeg * Math.PI / 180) ^ 2 + c2 * Math.Sin(latDeg * Math.PI / 180) ^ 4 + c3 * Math.Sin(latDeg * Math.PI / 180) ^ 6) * 180 / Math.PI
        ' Longitudes are measured from 15.8082777 degrees, which is the projection's central
        ' meridian.
        Dim tanValue As Double = Math.Tan(conformalLat * Math.PI / 180) / Math.Cos((lonDeg - 15.8082777) * Math.PI / 180)
        _zoomMidpoint = tanValue
        Arctan()
        Dim xiDeg As Double = _zoomPivot
        Dim sinEta As Double = Math.Cos(conformalLat * Math.PI / 180) * Math.Sin((lonDeg - 15.8082777) * Math.PI / 180)
        ' eta is the inverse hyperbolic tangent of sinEta, summed as its odd-power series.
        Dim eta As Double = sinEta + sinEta ^ 3 / 3 + sinEta ^ 5 / 5 + sinEta ^ 7 / 7 + sinEta ^ 9 / 9 + sinEta ^ 11 / 11 + sinEta ^ 13 / 13 + sinEta ^ 15 / 15 + sinEta ^ 17 / 17 + sinEta ^ 19 / 19 + sinEta ^ 21 / 21 + sinEta ^ 23 / 23 + sinEta ^ 25 / 25 + sinEta ^ 27 / 27
        Dim xiRad As Double
        ' The ch terms are Taylor series for cosh(2k·eta) and the sh terms are for sinh(2k·eta).
        ' They feed the harmonic corrections below.
        Dim ch2 As Double = 1 + (2 * eta) ^ 2 / 2 + (2 * eta) ^ 4 / 24 + (2 * eta) ^ 6 / 720 + (2 * eta) ^ 8 / 40320 + (2 * eta) ^ 10 / 3628800 + (2 * eta) ^ 12 / 479001600 + (2 * eta) ^ 14 / 87178291200
        Dim ch4 As Double = 1 + (4 * eta) ^ 2 / 2 + (4 * eta) ^ 4 / 24 + (4 * eta) ^ 6 / 720 + (4 * eta) ^ 8 / 40320 + (4 * eta) ^ 10 / 3628800 + (4 * eta) ^ 12 / 479001600 + (4 * eta) ^ 14 / 87178291200
        Dim ch6 As Double = 1 + (6 * eta) ^ 2 / 2 + (6 * eta) ^ 4 / 24 + (6 * eta) ^ 6 / 720 + (6 * eta) ^ 8 / 40320 + (6 * eta) ^ 10 / 3628800 + (6 * eta) ^ 12 / 479001600 + (6 * eta) ^ 14 / 87178291200
        Dim ch8 As Double = 1 + (8 * eta) ^ 2 / 2 + (8 * eta) ^ 4 / 24 + (8 * eta) ^ 6 / 720 + (8 * eta) ^ 8 / 40320 + (8 * eta) ^ 10 / 3628800 + (8 * eta) ^ 12 / 479001600 + (8 * eta) ^ 14 / 87178291200
        Dim sh2 As Double = 2 * eta + (2 * eta) ^ 3 / 6 + (2 * eta) ^ 5 / 120 + (2 * eta) ^ 7 / 5040 + (2 * eta) ^ 9 / 362880 + (2 * eta) ^ 11 / 39916800
        Dim sh4 As Double = 4 * eta + (4 * eta) ^ 3 / 6 + (4 * eta) ^ 5 / 120 + (4 * eta) ^ 7 / 5040 + (4 * eta) ^ 9 / 362880 + (4 * eta) ^ 11 / 39916800
        Dim sh6 As Double = 6 * eta + (6 * eta) ^ 3 / 6 + (6 * eta) ^ 5 / 120 + (6 * eta) ^ 7 / 5040 + (6 * eta) ^ 9 / 362880 + (6 * eta) ^ 11 / 39916800 + (6 * eta) ^ 13 / 6227020800 + (6 * eta) ^ 15 / 1307674368000
        Dim sh8 As Double = 8 * eta + (8 * eta) ^ 3 / 6 + (8 * eta) ^ 5 / 120 + (8 * eta) ^ 7 / 5040 + (8 * eta) ^ 9 / 362880 + (8 * eta) ^ 11 / 39916800 + (8 * eta) ^ 13 / 6227020800 + (8 * eta) ^ 15 / 1307674368000 + (8 * eta) ^ 17 / 355687428096000
        xiRad = xiDeg * Math.PI / 180
        ' Northing and easting are the meridian radius times the series in xi and eta. Easting
        ' adds a constant 1,500,000.
        Dim northing As Double = meridianRadius * (xiRad + k1 * Math.Sin(2 * xiDeg * Math.PI / 180) * ch2 + k2 * Math.Sin(4 * xiDeg * Math.PI / 180) * ch4 + k3 * Math.Sin(6 * xiDeg * Math.PI / 180) * ch6 + k4 * Math.Sin(8 * xiDeg * Math.PI / 180) * ch8)
        Dim easting As Double = meridianRadius * (eta + k1 * Math.Cos(2 * xiDeg * Math.PI / 180) * sh2 + k2 * Math.Cos(4 * xiDeg * Math.PI / 180) * sh4 + k3 * Math.Cos(6 * xiDeg * Math.PI / 180) * sh6 + k4 * Math.Cos(8 * xiDeg * Math.PI / 180) * sh8) + 1500000
        _currentNorthing = northing
        _currentEasting = easting
    End Sub

    ''' <summary>
    ''' Computes the arctangent of _zoomMidpoint in degrees and stores it in _zoomPivot. The Taylor
    ''' series is used directly for arguments up to 1.
    ''' </summary>
    Public Sub Arctan()
        Dim x, y As Double

        ' Above 1 the series would not converge, so the code uses atan(x) = π/2 − atan(1/x). For x
        ' = 2 it sums the series at 0.5 and returns about 63.43°.
        If _zoomMidpoint > 1 Then
            x = 1 / _zoomMidpoint
            y = x - (x ^ 3) / 3 + (x ^ 5) / 5 - (x ^ 7) / 7 + (x ^ 9) / 9 - (x ^ 11) / 11 + (x ^ 13) / 13 - (x ^ 15) / 15 + (x ^ 17) / 17 - (x ^ 19) / 19 _
                            + (x ^ 21) / 21 - (x ^ 23) / 23 + (x ^ 25) / 25 - (x ^ 27) / 27 + (x ^ 29) / 29 - (x ^ 31) / 31 + (x ^ 33) / 33 - (x ^ 35) / 35

            _zoomPivot = (Math.PI / 2 - y) * 180 / Math.PI

        Else

            x = _zoomMidpoint

            y = x - (x ^ 3) / 3 + (x ^ 5) / 5 - (x ^ 7) / 7 + (x ^ 9) / 9 - (x ^ 11) / 11 + (x ^ 13) / 13 - (x ^ 15) / 15 + (x ^ 17) / 17 - (x ^ 19) / 19 _
                            + (x ^ 21) / 21 - (x ^ 23) / 23 + (x ^ 25) / 25 - (x ^ 27) / 27 + (x ^ 29) / 29 - (x ^ 31) / 31 + (x ^ 33) / 33 - (x ^ 35) / 35

            _zoomPivot = Val(y) * 180 / Math.PI
        End If


    End Sub
End Class
End Namespace
