' Builds one PDF page from the current scan view by sizing the page, embedding the section image,
' then layering annotations, rulers and captions through calls on _pdfDocument. Layout is worked
' out once near the start and kept in shared fields (_marginLeftPx, _marginTopPx, _tickMarkA to
' _tickMarkD), which every later stage reads to turn a trace number into x and a sample into y.
' Annotations and fitted curves are drawn inside a saved, clipped graphics state that is restored
' before the rulers, and position marks use a second such pair. Option Strict Off lets Object and
' Grid values convert implicitly, and an early On Error Resume Next keeps a failed step from
' stopping the page.
Option Strict Off
Option Explicit On

Imports App

Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws one page into _pdfDocument: section image, logo, title, user shapes and notes, fitted
    ''' curves, four rulers, captions, marker lines, layer points and position marks. Nothing is
    ''' drawn unless EncoderState.ActiveScanForm is a MainForm.
    ''' </summary>
    Private Sub RenderPage()
        ' All locals are declared up front, and several are reused for unrelated jobs further
        ' down: topY first holds the image top and later the title top, imageHandle (an Object)
        ' becomes the numeric loop variable of the curve sampling, and cellValue doubles as the
        ' Grid column index of the polyline loop.
        Dim mainFrm As MainForm
        Dim topY, leftX As Integer
        Dim imageHandle As Object
        Dim fontId As Integer
        Dim textTop, posY As Single
        Dim fontIndex, i, layer As Integer
        Dim posX As Single
        Dim leftCaption, rightCaption As String
        Dim textFormat As StringFormat
        Dim unitSuffix, labelText As String
        Dim imageWidth, lineX1, lineX2, segX2, lineY1, lineY2, segY2, labelY, labelX As Single
        Dim textWidth, noteWidth, textHeight, noteHeight As Short
        Dim cellValue As Single
        Dim scaledWidth As Long
        Dim videoWidth As Single
        Dim labelValue As String
        Dim coord As Double
        Dim printText As String
        Dim fontSize, clipWidth, clipHeight, clipLeft, clipTop As Single
        Dim labelOffset, markLimit As Long
        Dim timeScale, tickY, tickValue, minorStep As Single
        Dim tick As Short
        Dim leftAxisX, majorStep, rightMajorStep, rightAxisX, xStep, xMinorStep, tickX, scaledValue, feetValue, traceStep As Single
        Dim rulerWidth As Short, labelPos As Integer
        Dim timeStep, lastLabelPos As Single
        Dim axisTitle As String
        Dim captionY, captionX, rightCaptionY, rightCaptionX As Single
        Dim spare, zoomFile As String
        Dim zoomBitmap, plainBitmap As Bitmap
        Dim plainFile As String
        Dim logoHandle As Object
        Dim logoPixWidth, logoPixHeight, logoRatio, logoHeight, logoWidth, logoPos As Single
        Dim shapeType As Short
        Dim rectWidth, rectHeight, opacity As Single
        Dim lineWidth As Short
        Dim arrowX1, arrowX2, arrowY1, arrowY2, headX1, headY1, headX2, headY2, headLength As Single
        Dim arrowScale, slope, arrowLength As Double
        Dim prevX, prevY, lastX, lastY As Single
        Dim pointValue As Long
        Dim noteText, fontName As String
        Dim isBold, isItalic As Boolean
        Dim traceLimit As Long
        Dim cellWidth, cellHeight As Single
        Dim halfWidth As Short
        Dim spanX, factor As Single

        ' The whole page depends on the active scan form being a MainForm; with any other form
        ' active, nothing is set on _pdfDocument, not even the page size.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            mainFrm = CType(EncoderState.ActiveScanForm, MainForm)
            If _isBanner Then
                If EncoderState.ScanViewMode = 1 Then
                    ' A banner page is LineCount units wide, divided by _multiplier when ScanViewMode
                    ' is 1, and a fixed 500 high. Other pages take orientation and paper size from
                    ' the timing settings.
                    _pdfDocument.PageWidth = CInt(LineCount / _multiplier)
                Else
                    _pdfDocument.PageWidth = LineCount
                End If
                _pdfDocument.PageHeight = 500
            Else
                ' TimingFlagA and TimingFlagB are cast straight to the PDF library's orientation
                ' and paper-format enums, so their numeric values must match those enums.
                _pdfDocument.PageOrientation = CType(TimingSettings.TimingFlagA, PDFCreatorPilotLib.PaperOrientation)
                _pdfDocument.PageSize = CType(TimingSettings.TimingFlagB, PDFCreatorPilotLib.PaperFormat)
            End If
            ' Resolution comes from EncoderState.PdfResolutionDpi. Every offset written below as PdfResolutionDpi ×
            ' a field scales with it.
            _pdfDocument.PageResolution = EncoderState.PdfResolutionDpi
            ' _rulerValue is page units per point: 144 dpi gives 2.0. Later code divides plot
            ' sizes by it to work in points and multiplies results by resolution / 72 to return to
            ' page units.
            _rulerValue = _pdfDocument.PageResolution / 72.0
            ' The resolution in use is shown on the main form.
            mainFrm.lblDPI.Text = CStr(EncoderState.PdfResolutionDpi)
            ' The image area starts as 80% of the page width and 70% of its height, so a 1000 ×
            ' 1000 page gives 800 × 700. The height stays as the plot height; the width is
            ' replaced once the left margin is known.
            _loadStartTicks = CLng(_pdfDocument.PageWidth * 0.8)
            _loadEndTicks = CLng(_pdfDocument.PageHeight * 0.7)
            ' With fewer rows read than traces in view, the provisional width shrinks in
            ' proportion: RowTotal 300 of LineCount 600 on a 1000-wide page gives 400.
            If RowTotal < LineCount Then
                _loadStartTicks = CLng(RowTotal * (_pdfDocument.PageWidth * 0.8) / LineCount)
            End If
            imageHandle = Nothing
            leftCaption = ""
            rightCaption = ""
            textFormat = New StringFormat()
            unitSuffix = ""
            ' From here to the end of the method, a runtime error makes execution carry on at the
            ' next statement, so a missing file, a failed font or a bad Grid cell leaves later
            ' steps working with whatever state was set before.
            On Error Resume Next
            ' The default font is added and selected at size 8 before any text is drawn. The same
            ' font string is added again before each text stage, which chooses its own bold flag
            ' and size.
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            _pdfDocument.UseFont(fontId, 8)
            ' picImage is refreshed when user drawings are to be rendered.
            If _isDrawing Then
                picImage.Refresh()
            End If
            ' The image source depends on Flag33, the banner radio button and the main form's
            ' lblDoZoom text. Both non-banner paths render picImage, stretched, into a bitmap the
            ' size of the control, so the embedded image has picImage's on-screen pixel size
            ' rather than the source file's.
            If EncoderState.Flag33 Then
                If Not rbBanner.Checked Then
                    If mainFrm.lblDoZoom.Text = StringTable.DecodeString(12172) Then
                        ' The first path loads the file at _imagePath into picImage and then
                        ' deletes that file; the capture that follows works from the loaded
                        ' picture, not from disk.
                        picImage.Image = Image.FromFile(_imagePath)
                        picImage.Refresh()
                        picImage.SizeMode = PictureBoxSizeMode.StretchImage
                        ' The temporary file only needs to exist until AddImageFromFile has read
                        ' it, and it is deleted straight after.
                        zoomFile = My.Computer.FileSystem.GetTempFileName()
                        Kill(_imagePath)
                        zoomBitmap = New Bitmap(picImage.Width, picImage.Height)
                        picImage.DrawToBitmap(zoomBitmap, New Rectangle(0, 0, zoomBitmap.Width, zoomBitmap.Height))
                        zoomBitmap.Save(zoomFile)
                        zoomBitmap.Dispose()
                        If EncoderState.Flag33 Then
                            imageHandle = _pdfDocument.AddImageFromFile(zoomFile)
                        End If
                        Kill(zoomFile)
                    End If
                    ' The second path takes its picture from the main form's picBscan_Zoom box and
                    ' still deletes the file at _imagePath.
                    If mainFrm.lblDoZoom.Text = StringTable.DecodeString(9950) Then
                        picImage.Image = mainFrm.picBscan_Zoom.Image
                        picImage.Refresh()
                        picImage.SizeMode = PictureBoxSizeMode.StretchImage
                        plainBitmap = New Bitmap(picImage.Width, picImage.Height)
                        picImage.DrawToBitmap(plainBitmap, New Rectangle(0, 0, plainBitmap.Width, plainBitmap.Height))
                        plainFile = My.Computer.FileSystem.GetTempFileName()
                        Kill(_imagePath)
                        plainBitmap.Save(plainFile)
                        plainBitmap.Dispose()
                        If EncoderState.Flag33 Then
                            imageHandle = _pdfDocument.AddImageFromFile(plainFile)
                        End If
                        Kill(plainFile)
                    End If
                End If
                ' A banner embeds the file at _imagePath directly, without going through picImage.
                ' When Flag33 is False no image is added, imageHandle stays Nothing, and the
                ' DrawImage calls below pass CInt(Nothing), which is 0.
                If rbBanner.Checked Then
                    imageHandle = _pdfDocument.AddImageFromFile(_imagePath)
                End If
            End If
            imageWidth = _loadStartTicks
            ' The plot is centred vertically: top margin = page height / 2 − plot height / 2, so a
            ' 1000-high page with a 700-high plot puts the top at 150.
            _marginTopPx = CInt(_pdfDocument.PageHeight / 2 - _loadEndTicks / 2)
            ' The left margin is four times _pageBottom scaled by the resolution; at 144 dpi with
            ' _pageBottom 0.25 it is 144.
            _marginLeftPx = CInt(EncoderState.PdfResolutionDpi * _pageBottom * 4)
            ' The plot width is the page width less that margin on both sides, replacing the
            ' provisional 80% width: 1000 − 2 × 144 = 712.
            _loadStartTicks = _pdfDocument.PageWidth - _marginLeftPx * 2
            ' _tickMarkA and _tickMarkB are the plot width and height, _tickMarkC its right edge
            ' and _tickMarkD its bottom edge. Every later stage measures from these. With margin
            ' 144, width 712, top 150 and height 700, C is 856 and D is 850.
            _tickMarkA = _loadStartTicks
            _tickMarkB = _loadEndTicks
            _tickMarkC = _marginLeftPx + _tickMarkA
            _tickMarkD = _tickMarkB + _marginTopPx
            ' The image origin is moved left by resolution × _contentHeight and up by resolution ×
            ' _contentWidth; the left shift matches the left ruler's axis, which is drawn at the
            ' same x.
            leftX = CInt(_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
            topY = CInt(_marginTopPx - EncoderState.PdfResolutionDpi * _contentWidth)
            ' The logo is drawn at a third of the image's top offset in height and keeps
            ' picRealLogo's aspect ratio. With topY 150 and a 200 × 100 picture it is 50 high and
            ' 100 wide.
            If chShowLogo.Checked Then
                logoHandle = _pdfDocument.AddImageFromFile(GeneralSettings.ProfileName)
                logoPixHeight = picRealLogo.Height
                logoPixWidth = picRealLogo.Width
                logoRatio = logoPixWidth / logoPixHeight
                logoHeight = topY / 3
                logoWidth = logoHeight * logoRatio
                logoPos = EncoderState.PdfResolutionDpi * _pageBottom
                ' The logo sits at the same offset from the left and top page edges. It uses topY
                ' before topY is reused for the title.
                _pdfDocument.DrawImage(CInt(logoHandle), logoPos, logoPos, logoWidth, logoHeight, 0)
            End If
            ' With at least as many rows as traces, the image fills the plot width, and its height
            ' is the plot height plus resolution × _contentHeight.
            If Not (RowTotal < LineCount) Then
                _pdfDocument.DrawImage(CInt(imageHandle), leftX, topY, _loadStartTicks, _loadEndTicks + EncoderState.PdfResolutionDpi * _contentHeight, 0)
            End If
            ' In ScanViewMode 0 with fewer rows than traces, the image is drawn narrower, RowTotal
            ' × plot width / LineCount, so 300 × 712 / 600 gives 356. That width is kept in
            ' videoWidth, which every later x mapping for partial views reads.
            If EncoderState.ScanViewMode = 0 Then
                If RowTotal < LineCount Then
                    If Not _isBanner Then
                        If EncoderState.ScanViewMode = 0 Then
                            scaledWidth = CLng(RowTotal * _loadStartTicks / LineCount)
                        Else
                            scaledWidth = CLng(RowTotal * _marginTop / _bytesWritten)
                        End If
                        videoWidth = scaledWidth
                        _pdfDocument.DrawImage(CInt(imageHandle), leftX, topY, scaledWidth, _loadEndTicks + EncoderState.PdfResolutionDpi * _contentHeight, 0)
                    End If
                End If
            Else
                ' When ScanViewMode is not 0, the image always fills the full plot width.
                _pdfDocument.DrawImage(CInt(imageHandle), leftX, topY, _loadStartTicks, _loadEndTicks + EncoderState.PdfResolutionDpi * _contentHeight, 0)
            End If
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            ' A visible mode-0 fit calls LoadWiggleInputs here, and again just before the fitted
            ' curves are drawn.
            If HyperbolaState.Visible Then
                If HyperbolaState.CurrentMode = 0 Then
                    LoadWiggleInputs()
                End If
            End If
            ' The title comes from TextBox3, in the bold default font at size 20, and is measured
            ' so it can be centred horizontally.
            printText = TextBox3.Text
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            _pdfDocument.UseFont(fontId, 20)
            textWidth = CShort(_pdfDocument.GetUnicodeTextWidth(printText))
            textHeight = CShort(_pdfDocument.GetUnicodeTextHeight(printText))
            ' _ratioC = 20 × _ratioB, and the title top is PageHeight × _ratioC / 50. With _ratioB
            ' 0.1 on a 1000-high page that is 1000 × 2 / 50 = 40. From here topY no longer holds
            ' the image top.
            _ratioC = 20.0F * _ratioB
            topY = CInt(_pdfDocument.PageHeight * _ratioC / 50.0F)
            _pdfDocument.ShowUnicodeTextAt(_pdfDocument.PageWidth / 2 - textWidth / 2, topY, printText)
            ' From here textWidth and textHeight are fixed box sizes, 30 × 10 points in page units
            ' (60 × 20 at 144 dpi), used for the fit labels; the measured title size is not kept.
            textWidth = CShort(30 * _rulerValue)
            textHeight = CShort(10 * _rulerValue)
            ' The clip rectangle covers the plot area less resolution × _contentHeight of width,
            ' so shapes, notes and curves that run past it are cut off. RestoreGraphicsState after
            ' the curves removes the clip again, before the rulers.
            clipWidth = _tickMarkA - EncoderState.PdfResolutionDpi * _contentHeight
            clipHeight = _tickMarkB
            clipLeft = _marginLeftPx
            clipTop = _marginTopPx
            _pdfDocument.SaveGraphicsState()
            _pdfDocument.DrawRectangle(clipLeft, clipTop, clipWidth, clipHeight, 0)
            _pdfDocument.Clip()

            ' User drawn shapes and notes
            If _isDrawing Then
                ' Each Grid row is one user item. Column 0 holds its type, and −1 marks a row that
                ' is skipped; columns 1 to 3 hold the red, green and blue bytes of its main
                ' colour.
                For i = 0 To Globals.ReadStatus - 1
                    shapeType = CShort(Globals.Grid(i, 0))
                    If shapeType = -1 Then
                        Continue For
                    End If
                    _colorRed = CByte(Globals.Grid(i, 1))
                    _colorGreen = CByte(Globals.Grid(i, 2))
                    _colorBlue = CByte(Globals.Grid(i, 3))
                    ' Every type except 4, the text note, sets stroke and fill colours here. Types
                    ' below 9 also take their dash from column 4 and their width from column 5.
                    If Not (shapeType = 4) Then
                        If shapeType < 9 Then
                            DrawState.LineStyle = CShort(Globals.Grid(i, 4))
                            _pdfDocument.SetColorStroke(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                            lineWidth = CShort(Globals.Grid(i, 5))
                            ' Line styles 0, 1 and 2 each pick a dash string; any other value
                            ' keeps the dash set before.
                            If DrawState.LineStyle = 0 Then
                                _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                            End If
                            If DrawState.LineStyle = 2 Then
                                _pdfDocument.SetLineDash(StringTable.DecodeString(62662))
                            End If
                            If DrawState.LineStyle = 1 Then
                                _pdfDocument.SetLineDash(StringTable.DecodeString(62681))
                            End If
                            _offsetValue2 = _bottomOffset / CDbl(Globals.Grid(i, 5))
                            ' Column 5 is a width in points, converted to page units and truncated
                            ' to Short: 2 at 144 dpi gives 4.
                            lineWidth = CShort(CDbl(Globals.Grid(i, 5)) * EncoderState.PdfResolutionDpi / 72)
                            _pdfDocument.SetLineWidth(lineWidth)
                        End If
                        ' Filled ellipses (10) and rectangles (11) read column 4 as a transparency
                        ' percentage, opacity = 1 − pct / 100, so 25 gives 0.75. Columns 12 to 14
                        ' hold their border colour, kept in _colorAlpha, _colorIndex and
                        ' _colorMode.
                        If shapeType = 10 Or shapeType = 11 Then
                            opacity = (255 - CDbl(Globals.Grid(i, 4)) * 255 / 100) / 255
                            _colorAlpha = CByte(Globals.Grid(i, 12))
                            _colorIndex = CByte(Globals.Grid(i, 13))
                            _colorMode = CByte(Globals.Grid(i, 14))
                        End If
                        _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                    End If
                    ' Types other than text notes and polylines store two corners in columns 6 to
                    ' 9 as trace, sample, trace, sample.
                    If Not (shapeType = 4) And Not (shapeType = 2) Then
                        cellValue = CSng(Globals.Grid(i, 6))
                        ' A trace maps to x as (trace − StartLine) × plot width / LineCount from
                        ' the left axis: StartLine 100, LineCount 1000, width 712 and trace 600
                        ' give 356 past the axis.
                        coord = (cellValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        ' In a partial view, scaledWidth / _rulerValue gives back videoWidth up to
                        ' rounding, so x = trace × videoWidth / RowTotal from the left axis. This
                        ' branch uses the raw trace rather than trace − StartLine.
                        If RowTotal < LineCount Then
                            scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                            coord = CDbl(Globals.Grid(i, 6)) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        End If
                        DrawState.X1 = coord
                        ' A sample maps to y as sample × plot height / (LastColumn − FirstColumn),
                        ' less a term from _contentOffsetX, below the top margin; the division by
                        ' _rulerValue and the later × resolution / 72 cancel. Sample 256 in a
                        ' 512-wide range and a 700-high plot lands 350 down before that term. A
                        ' coord of 0 gives 72 / 0 = infinity and 1 / infinity = 0, so y is the top
                        ' margin.
                        coord = (CDbl(Globals.Grid(i, 7)) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        DrawState.Y1 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                        cellValue = CSng(Globals.Grid(i, 8))
                        coord = (cellValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        If RowTotal < LineCount Then
                            scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                            coord = CDbl(Globals.Grid(i, 8)) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        End If
                        DrawState.X2 = coord
                        coord = (CDbl(Globals.Grid(i, 9)) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        DrawState.Y2 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                        ' Left and width follow the order of DrawState.ScreenX1 and ScreenX2,
                        ' while top and height follow the computed Y values; the ellipse calls
                        ' read these four.
                        If DrawState.ScreenX2 > DrawState.ScreenX1 Then
                            DrawState.ShapeWidth = CInt(DrawState.X2 - DrawState.X1)
                            DrawState.ShapeLeft = CInt(DrawState.X1)
                        Else
                            DrawState.ShapeWidth = CInt(DrawState.X1 - DrawState.X2)
                            DrawState.ShapeLeft = CInt(DrawState.X2)
                        End If
                        If DrawState.Y2 > DrawState.Y1 Then
                            DrawState.ShapeTop = CInt(DrawState.Y1)
                            DrawState.ShapeHeight = CInt(DrawState.Y2 - DrawState.Y1)
                        Else
                            DrawState.ShapeTop = CInt(DrawState.Y2)
                            DrawState.ShapeHeight = CInt(DrawState.Y1 - DrawState.Y2)
                        End If
                    End If
                    ' Ellipses
                    If shapeType = 1 Or shapeType = 10 Then
                        If shapeType = 1 Then
                            ' DrawEllipse takes two corner points, so its right and bottom are
                            ' left + width and top + height. Type 1 is outline only.
                            _pdfDocument.DrawEllipse(DrawState.ShapeLeft, DrawState.ShapeTop, DrawState.ShapeLeft + DrawState.ShapeWidth, DrawState.ShapeTop + DrawState.ShapeHeight)
                            _pdfDocument.Stroke()
                        End If
                        If shapeType = 10 Then
                            ' Column 11 = 1 gives a 2-wide border in the colour from columns 12 to
                            ' 14; otherwise the border is 1 wide in the fill colour. Opacity is
                            ' set back to 1 afterwards so later items draw opaque.
                            If CDbl(Globals.Grid(i, 11)) = 1 Then
                                _pdfDocument.SetColorSpaceType(PDFCreatorPilotLib.ColorSpaceType.cstDefaultRGB)
                                _pdfDocument.SetLineWidth(2)
                                _pdfDocument.SetColorStroke(_colorAlpha / 255, _colorIndex / 255, _colorMode / 255, 0)
                                _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                                _pdfDocument.SetOpacity(opacity)
                                _pdfDocument.DrawEllipse(DrawState.ShapeLeft, DrawState.ShapeTop, DrawState.ShapeLeft + DrawState.ShapeWidth, DrawState.ShapeTop + DrawState.ShapeHeight)
                                _pdfDocument.FillAndStroke()
                                _pdfDocument.SetOpacity(1)
                            Else
                                _pdfDocument.SetColorSpaceType(PDFCreatorPilotLib.ColorSpaceType.cstDefaultRGB)
                                _pdfDocument.SetLineWidth(1)
                                _pdfDocument.SetColorStroke(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                                _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                                _pdfDocument.SetOpacity(opacity)
                                _pdfDocument.DrawEllipse(DrawState.ShapeLeft, DrawState.ShapeTop, DrawState.ShapeLeft + DrawState.ShapeWidth, DrawState.ShapeTop + DrawState.ShapeHeight)
                                _pdfDocument.FillAndStroke()
                                _pdfDocument.SetOpacity(1)
                            End If
                        End If
                    End If
                    ' Rectangles
                    If shapeType = 5 Or shapeType = 11 Then
                        _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                        _pdfDocument.SetColorStroke(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                        ' The rectangle size is the absolute distance between the two corners on
                        ' each axis.
                        If DrawState.X2 > DrawState.X1 Then
                            rectWidth = DrawState.X2 - DrawState.X1
                        Else
                            rectWidth = DrawState.X1 - DrawState.X2
                        End If
                        If DrawState.Y2 > DrawState.Y1 Then
                            rectHeight = DrawState.Y2 - DrawState.Y1
                        Else
                            rectHeight = DrawState.Y1 - DrawState.Y2
                        End If
                        If shapeType = 5 Then
                            ' Type 5 only builds the rectangle path here; the Stroke after the
                            ' type branches outlines it.
                            _pdfDocument.DrawRectangle(DrawState.X1, DrawState.Y1, rectWidth, rectHeight, 0)
                        End If
                        If shapeType = 11 Then
                            If CDbl(Globals.Grid(i, 11)) = 1 Then
                                _pdfDocument.SetColorSpaceType(PDFCreatorPilotLib.ColorSpaceType.cstDefaultRGB)
                                _pdfDocument.SetLineWidth(2)
                                _pdfDocument.SetColorStroke(_colorAlpha / 255, _colorIndex / 255, _colorMode / 255, 0)
                                _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                                _pdfDocument.SetOpacity(opacity)
                                _pdfDocument.DrawRectangle(DrawState.X1, DrawState.Y1, rectWidth, rectHeight, 0)
                                _pdfDocument.FillAndStroke()
                                _pdfDocument.SetOpacity(1)
                            Else
                                _pdfDocument.SetColorSpaceType(PDFCreatorPilotLib.ColorSpaceType.cstDefaultRGB)
                                _pdfDocument.SetLineWidth(1)
                                _pdfDocument.SetColorStroke(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                                _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                                _pdfDocument.SetOpacity(opacity)
                                _pdfDocument.DrawRectangle(DrawState.X1, DrawState.Y1, rectWidth, rectHeight, 0)
                                _pdfDocument.FillAndStroke()
                                _pdfDocument.SetOpacity(1)
                            End If
                        End If
                        _pdfDocument.Stroke()
                    End If
                    ' Lines and arrows
                    If shapeType = 3 Or shapeType = 8 Then
                        ' A line or arrow no more than 5 units long both across and down is
                        ' dropped, and Continue For skips the rest of that row.
                        If Math.Abs(DrawState.X2 - DrawState.X1) <= 5 Then
                            If Math.Abs(DrawState.Y2 - DrawState.Y1) <= 5 Then
                                Continue For
                            End If
                        End If
                        _pdfDocument.SetColorStroke(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                        _pdfDocument.MoveTo(DrawState.X1, DrawState.Y1)
                        _pdfDocument.DrawLineTo(DrawState.X2, DrawState.Y2)
                        _pdfDocument.Stroke()
                        ' Arrow heads are built in trace and sample units from columns 6 to 9.
                        ' With slope tan 45° = 1, each head point lies 10 units back from the tip
                        ' at ±45°: an arrow from (0, 0) to (100, 0) gives head points (92.93,
                        ' −7.07) and (92.93, 7.07).
                        If shapeType = 3 Then
                            headLength = 10
                            arrowX1 = CSng(Globals.Grid(i, 6))
                            arrowY1 = CSng(Globals.Grid(i, 7))
                            arrowX2 = CSng(Globals.Grid(i, 8))
                            arrowY2 = CSng(Globals.Grid(i, 9))
                            slope = Math.Sin(Math.PI / 4) / Math.Cos(Math.PI / 4)
                            arrowLength = Math.Sqrt((arrowX2 - arrowX1) ^ 2 + (arrowY2 - arrowY1) ^ 2)
                            headX1 = arrowX2 - (arrowX2 - arrowX1 - slope * (arrowY2 - arrowY1)) / Math.Sqrt(1 + slope ^ 2) * (headLength / arrowLength)
                            headY1 = arrowY2 - (arrowY2 - arrowY1 + slope * (arrowX2 - arrowX1)) / Math.Sqrt(1 + slope ^ 2) * (headLength / arrowLength)
                            headX2 = arrowX2 - (arrowX2 - arrowX1 + slope * (arrowY2 - arrowY1)) / Math.Sqrt(1 + slope ^ 2) * (headLength / arrowLength)
                            headY2 = arrowY2 - (arrowY2 - arrowY1 - slope * (arrowX2 - arrowX1)) / Math.Sqrt(1 + slope ^ 2) * (headLength / arrowLength)
                            ' Each head point is then mapped like a corner, so the head size on
                            ' paper follows the horizontal and vertical scales separately, and the
                            ' 45° angle holds on paper only when both scales match.
                            coord = (headX1 - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            If RowTotal < LineCount Then
                                arrowScale = 1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi
                                ' In partial views the head points are offset by
                                ' TimingSettings.TimingTicks rather than StartLine.
                                coord = (headX1 - TimingSettings.TimingTicks) * (arrowScale / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            End If
                            headX1 = coord
                            coord = (headY1 * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                            headY1 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                            coord = (headX2 - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            If RowTotal < LineCount Then
                                arrowScale = 1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi
                                coord = (headX2 - TimingSettings.TimingTicks) * (arrowScale / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            End If
                            headX2 = coord
                            coord = (headY2 * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                            headY2 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                            ' Each side of the head is a separate stroked segment drawn from the
                            ' tip, using the dash from string 62653.
                            _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                            _pdfDocument.MoveTo(DrawState.X2, DrawState.Y2)
                            _pdfDocument.DrawLineTo(headX1, headY1)
                            _pdfDocument.Stroke()
                            _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                            _pdfDocument.MoveTo(DrawState.X2, DrawState.Y2)
                            _pdfDocument.DrawLineTo(headX2, headY2)
                            _pdfDocument.Stroke()
                        End If
                    End If
                    ' Free polylines
                    If shapeType = 2 Then
                        ' Polylines are drawn at 70% of their stored width: 2 points at 144 dpi
                        ' gives CShort(2.8) = 3. They use round caps.
                        _offsetValue2 = _bottomOffset / CDbl(Globals.Grid(i, 5))
                        _offsetValue2 = _bottomOffset / CDbl(Globals.Grid(i, 5))
                        lineWidth = CShort(CDbl(Globals.Grid(i, 5)) * EncoderState.PdfResolutionDpi / 72 * 0.7)
                        _pdfDocument.SetLineWidth(lineWidth)
                        _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                        ' Column 6 holds a count, and twice that count is the last Grid column the
                        ' point loop may reach; 10 gives 20, so groups start at columns 11, 15 and
                        ' 19.
                        DrawState.PolyLastIndex = CInt(CDbl(Globals.Grid(i, 6)) * 2)
                        _pdfDocument.SetLineCapStyle(PDFCreatorPilotLib.LineCapStyle.lcsRound)
                        _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                        _pdfDocument.SetColorStroke(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                        ' The first point comes from columns 11 and 12 and becomes the starting
                        ' point of the path.
                        cellValue = CSng(Globals.Grid(i, 11))
                        coord = (cellValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        If RowTotal < LineCount Then
                            scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                            coord = (CDbl(Globals.Grid(i, 11)) - TimingSettings.TimingTicks) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        End If
                        posX = coord
                        coord = (CDbl(Globals.Grid(i, 12)) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        posY = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                        lastX = posX
                        lastY = posY
                        ' Each pass reads the four columns c to c+3. A group whose column c is 0
                        ' or less is skipped. The loop ends, without drawing, at the first group
                        ' whose columns c+2 and c+3 are both 0. Otherwise a segment runs from the
                        ' last drawn point to (c, c+1), so the first pass gives a zero-length
                        ' segment at the start and later passes join columns 11, 15, 19 and so on
                        ' in order.
                        For cellValue = 11 To DrawState.PolyLastIndex Step 4
                            If CDbl(Globals.Grid(i, CInt(cellValue))) > 0 Then
                                prevX = lastX
                                prevY = lastY
                                pointValue = CLng(Globals.Grid(i, CInt(cellValue)))
                                coord = (pointValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                If RowTotal < LineCount Then
                                    scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                                    coord = (CDbl(Globals.Grid(i, CInt(cellValue))) - TimingSettings.TimingTicks) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                End If
                                posX = coord
                                coord = (CDbl(Globals.Grid(i, CInt(cellValue + 1))) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                                posY = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                                pointValue = CLng(Globals.Grid(i, CInt(cellValue + 2)))
                                coord = (pointValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                If RowTotal < LineCount Then
                                    scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                                    coord = (CDbl(Globals.Grid(i, CInt(cellValue + 2))) - TimingSettings.TimingTicks) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                End If
                                segX2 = coord
                                coord = (CDbl(Globals.Grid(i, CInt(cellValue + 3))) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                                segY2 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                                If CDbl(Globals.Grid(i, CInt(cellValue + 2))) = 0 And CDbl(Globals.Grid(i, CInt(cellValue + 3))) = 0 Then
                                    Exit For
                                End If
                                lastX = posX
                                lastY = posY
                                If cellValue = 8 Then
                                    prevX = posX
                                    prevY = posY
                                End If
                                _pdfDocument.MoveTo(prevX, prevY)
                                _pdfDocument.DrawLineTo(posX, posY)
                                _pdfDocument.Stroke()
                            End If
                        Next
                        ' The full stored width is set again after the 70% polyline width, ready
                        ' for the next row.
                        _offsetValue2 = _bottomOffset / CDbl(Globals.Grid(i, 5))
                        lineWidth = CShort(CDbl(Globals.Grid(i, 5)) * EncoderState.PdfResolutionDpi / 72)
                        _pdfDocument.SetLineWidth(lineWidth)
                    End If
                    ' Text notes
                    If shapeType = 4 Then
                        ' Text notes take their text from column 17 and their font name from the
                        ' MDI parent's font list; the index in column 4 is clamped to the last
                        ' entry, so an index past the end still finds a font.
                        noteText = Globals.Grid(i, 17)
                        _pdfDocument.SetLineWidth(0.5)
                        fontIndex = CInt(Globals.Grid(i, 4))
                        If fontIndex >= My.Forms.MDIParent1.cboFont.Items.Count Then
                            fontIndex = My.Forms.MDIParent1.cboFont.Items.Count - 1
                        End If
                        fontName = CStr(My.Forms.MDIParent1.cboFont.Items(fontIndex))
                        isBold = False
                        isItalic = False
                        ' Column 5 sets the style: 0 regular, 1 bold, 2 italic, 3 bold italic, and
                        ' any other value stays regular.
                        If CDbl(Globals.Grid(i, 5)) = 0 Then
                            isBold = False
                            isItalic = False
                        End If
                        If CDbl(Globals.Grid(i, 5)) = 1 Then
                            isBold = True
                            isItalic = False
                        End If
                        If CDbl(Globals.Grid(i, 5)) = 2 Then
                            isBold = False
                            isItalic = True
                        End If
                        If CDbl(Globals.Grid(i, 5)) = 3 Then
                            isBold = True
                            isItalic = True
                        End If
                        fontId = _pdfDocument.AddFont(fontName, isBold, isItalic, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
                        ' The font size is column 6 scaled by the plot width in points over column
                        ' 14, rounded down: size 12, a 1424-unit plot at 144 dpi (712 points) and
                        ' a column-14 value of 712 give 12.
                        fontSize = Math.Floor(CDbl(Globals.Grid(i, 6)) * (_tickMarkA / _rulerValue) / CDbl(Globals.Grid(i, 14)))
                        _pdfDocument.UseFont(fontId, fontSize)
                        ' Columns 1 to 3 give the text fill colour and columns 11 to 13 the
                        ' outline colour used for outlined text.
                        _colorRed = CByte(Globals.Grid(i, 1))
                        _colorGreen = CByte(Globals.Grid(i, 2))
                        _colorBlue = CByte(Globals.Grid(i, 3))
                        _pdfDocument.SetColorFill(_colorRed / 255, _colorGreen / 255, _colorBlue / 255, 0)
                        _colorAlpha = CByte(Globals.Grid(i, 11))
                        _colorIndex = CByte(Globals.Grid(i, 12))
                        _colorMode = CByte(Globals.Grid(i, 13))
                        _pdfDocument.SetColorStroke(_colorAlpha / 255, _colorIndex / 255, _colorMode / 255, 0)
                        cellValue = CSng(Globals.Grid(i, 7))
                        coord = (cellValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        If RowTotal < LineCount Then
                            scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                            coord = (CDbl(Globals.Grid(i, 7)) - TimingSettings.TimingTicks) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        End If
                        posX = coord
                        coord = (CDbl(Globals.Grid(i, 8)) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        ' A note's y gets an extra resolution × _contentOffsetX on top of the
                        ' usual sample mapping.
                        posY = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + (_marginTopPx + EncoderState.PdfResolutionDpi * _contentOffsetX)
                        noteWidth = CShort(_pdfDocument.GetUnicodeTextWidth(noteText))
                        noteHeight = CShort(_pdfDocument.GetUnicodeTextHeight(noteText))
                        ' Column 9 = 1 draws outlined text: it is written twice, first filled and
                        ' stroked, then in the mode that also adds it to the clipping path, and
                        ' the mode is reset afterwards. Column 9 = 0 draws fill only, and any
                        ' other value draws no text. The text wraps in a box as wide and tall as
                        ' the plot, starting at the note's position.
                        If CDbl(Globals.Grid(i, 9)) = 1 Then
                            _pdfDocument.SetTextRenderingMode(PDFCreatorPilotLib.TextRenderingMode.trFillAndStroke)
                            _pdfDocument.ShowUnicodeTextLines(posX, posY, posX + _tickMarkA, posY + _tickMarkB, -1, PDFCreatorPilotLib.TextAlign.taLeft, PDFCreatorPilotLib.VerticalAlign.vaTop, noteText)
                            _pdfDocument.Stroke()
                            _pdfDocument.SetTextRenderingMode(PDFCreatorPilotLib.TextRenderingMode.trFillStrokeAndAddPathForClipping)
                            _pdfDocument.ShowUnicodeTextLines(posX, posY, posX + _tickMarkA, posY + _tickMarkB, -1, PDFCreatorPilotLib.TextAlign.taLeft, PDFCreatorPilotLib.VerticalAlign.vaTop, noteText)
                            _pdfDocument.Stroke()
                            _pdfDocument.SetTextRenderingMode(PDFCreatorPilotLib.TextRenderingMode.trFillAndStroke)
                        End If
                        If CDbl(Globals.Grid(i, 9)) = 0 Then
                            _pdfDocument.SetTextRenderingMode(PDFCreatorPilotLib.TextRenderingMode.trFillText)
                            _pdfDocument.ShowUnicodeTextLines(posX, posY, posX + _tickMarkA, posY + _tickMarkB, -1, PDFCreatorPilotLib.TextAlign.taLeft, PDFCreatorPilotLib.VerticalAlign.vaTop, noteText)
                            _pdfDocument.Stroke()
                        End If
                        ' The rendering mode is left at fill-and-stroke whatever the note's
                        ' setting, so the next row starts from a known mode.
                        _pdfDocument.SetTextRenderingMode(PDFCreatorPilotLib.TextRenderingMode.trFillAndStroke)
                    End If
                Next
            End If
            ' After the user items, the default font, the dash from string 62653 and black fill
            ' are restored for the fitted curves and labels.
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
            _pdfDocument.SetColorFill(0, 0, 0, 0)

            ' Hyperbola fits
            If HyperbolaState.Visible Then
                If HyperbolaState.CurrentMode = 0 Then
                    ' The fit's half width is converted from traces to points and truncated to
                    ' Short, then to page units: width 50 over 1000 traces on a 712-point plot
                    ' gives 35 points, and 70 units at 144 dpi.
                    halfWidth = CShort(Val(HyperbolaState.WidthValue) * Val(_tickMarkA / _rulerValue) / Val(LineCount))
                    spanX = 1 / (72 / halfWidth) * EncoderState.PdfResolutionDpi
                    If RowTotal < LineCount Then
                        traceLimit = RowTotal
                    Else
                        traceLimit = LineCount
                    End If
                    _pdfDocument.SetColorStroke(HyperbolaState.ColorRed / 255, HyperbolaState.ColorGreen / 255, HyperbolaState.ColorBlue / 255, 0)
                    LoadWiggleInputs()
                    ' Each fit's apex x is its trace position, offset by
                    ' TimingSettings.TimingTicks, mapped across the plot width; the curve starts
                    ' spanX to the left of it.
                    For i = 0 To HyperbolaState.LastIndex
                        _isHighlighted = False
                        coord = (HyperbolaState.PositionsX(i) - TimingSettings.TimingTicks) * (_tickMarkA / _rulerValue) / LineCount
                        posX = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginLeftPx - spanX
                        cellWidth = _cellWidths(i)
                        cellHeight = _cellHeights(i)
                        ' imageHandle serves as the offset t from −spanX to spanX in steps of 1,
                        ' while posX moves one unit per step. y = sqrt(h² × (1 + t² / w²)) + top,
                        ' with h and w from _cellHeights and _cellWidths, so y is top + |h| at t =
                        ' 0 and top + 1.414 × |h| at t = w.
                        For imageHandle = -spanX To spanX
                            posX += 1
                            factor = 1 + imageHandle ^ 2 / cellWidth ^ 2
                            posY = (cellHeight ^ 2 * factor) ^ 0.5 + _marginTopPx
                            ' The first pass only looks for the first sample inside the plot, not
                            ' below the bottom and strictly between the side edges, and moves
                            ' there. A curve with no such sample is not drawn.
                            If posY <= _marginTopPx + _tickMarkB Then
                                If posX > _marginLeftPx And posX < _marginLeftPx + _tickMarkA Then
                                    _pdfDocument.MoveTo(posX, posY)
                                    _isHighlighted = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' posX is reset and the same samples are walked again, adding a line to
                        ' each one inside the plot with the sides inclusive; samples outside are
                        ' skipped, so the path joins across them.
                        If _isHighlighted Then
                            posX = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginLeftPx - spanX
                            For imageHandle = -spanX To spanX
                                posX += 1
                                factor = 1 + imageHandle ^ 2 / cellWidth ^ 2
                                posY = (cellHeight ^ 2 * factor) ^ 0.5 + _marginTopPx
                                If posY <= _marginTopPx + _tickMarkB Then
                                    If posX >= _marginLeftPx And posX <= _marginLeftPx + _tickMarkA Then
                                        _pdfDocument.DrawLineTo(posX, posY)
                                    End If
                                End If
                            Next
                            _pdfDocument.Stroke()
                        End If
                    Next
                    ' Each fit gets a white box with its velocity in black at the apex, raised by
                    ' resolution × _pageScale.
                    For i = 0 To HyperbolaState.LastIndex
                        coord = (HyperbolaState.PositionsX(i) - TimingSettings.TimingTicks) * (_tickMarkA / _rulerValue) / LineCount
                        labelX = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginLeftPx
                        coord = (HyperbolaState.PositionsY(i) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        labelY = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx - EncoderState.PdfResolutionDpi * _pageScale
                        ' A label at or above the top edge is moved down to top + box height +
                        ' resolution × _pageScale, and one that would cross the right edge is
                        ' moved left to end resolution × _pageScale short of it.
                        If labelY <= _marginTopPx Then
                            labelY = _marginTopPx + textHeight + EncoderState.PdfResolutionDpi * _pageScale
                        End If
                        If labelX + textWidth >= _marginLeftPx + _tickMarkA Then
                            labelX = _marginLeftPx + _tickMarkA - textWidth - EncoderState.PdfResolutionDpi * _pageScale
                        End If
                        _pdfDocument.UseFont(fontId, 8)
                        _pdfDocument.SetColorFill(1, 1, 1, 0)
                        _pdfDocument.DrawRectangle(labelX, labelY, textWidth, textHeight, 0)
                        _pdfDocument.Fill()
                        _pdfDocument.SetColorFill(0, 0, 0, 0)
                        _pdfDocument.UseFont(fontId, 8)
                        labelValue = Format(HyperbolaState.Velocities(i), StringTable.DecodeString(62696))
                        _pdfDocument.ShowUnicodeTextAligned(labelX, labelY, textWidth + labelX, labelY + textHeight, PDFCreatorPilotLib.TextAlign.taLeft, PDFCreatorPilotLib.VerticalAlign.vaCenter, labelValue)
                        _pdfDocument.Stroke()
                    Next
                End If
                ' Mode 1 labels each straight line at its start with its value from LineValues,
                ' raised by resolution × _pageLeft. Widths use _loadStartTicks, which equals the
                ' plot width by now.
                If HyperbolaState.CurrentMode = 1 Then
                    For i = 0 To HyperbolaState.LineIndex
                        coord = (HyperbolaState.LineStartX(i) - TimingSettings.TimingTicks) * (_loadStartTicks / _rulerValue) / LineCount
                        labelX = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginLeftPx
                        coord = (HyperbolaState.LineStartY(i) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        labelY = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx - EncoderState.PdfResolutionDpi * _pageLeft
                        _pdfDocument.UseFont(fontId, 8)
                        _pdfDocument.SetColorFill(1, 1, 1, 0)
                        _pdfDocument.DrawRectangle(labelX, labelY, textWidth, textHeight, 0)
                        _pdfDocument.Fill()
                        _pdfDocument.SetColorFill(0, 0, 0, 0)
                        _pdfDocument.UseFont(fontId, 8)
                        labelValue = Format(HyperbolaState.LineValues(i), StringTable.DecodeString(62696))
                        _pdfDocument.ShowUnicodeTextAligned(labelX, labelY, textWidth + labelX, labelY + textHeight, PDFCreatorPilotLib.TextAlign.taLeft, PDFCreatorPilotLib.VerticalAlign.vaCenter, labelValue)
                        _pdfDocument.Stroke()
                    Next
                    ' The lines are then drawn in the LineRed, LineGreen and LineBlue colour, both
                    ' ends raised by resolution × _pageScale.
                    _pdfDocument.SetColorStroke(HyperbolaState.LineRed / 255, HyperbolaState.LineGreen / 255, HyperbolaState.LineBlue / 255, 0)
                    For i = 0 To HyperbolaState.LineIndex
                        coord = (HyperbolaState.LineStartX(i) - TimingSettings.TimingTicks) * (_loadStartTicks / _rulerValue) / LineCount
                        lineX1 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginLeftPx
                        coord = (HyperbolaState.LineStartY(i) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        lineY1 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx - EncoderState.PdfResolutionDpi * _pageScale
                        coord = (HyperbolaState.LineEndX(i) - TimingSettings.TimingTicks) * (_loadStartTicks / _rulerValue) / LineCount
                        lineX2 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginLeftPx
                        coord = (HyperbolaState.LineEndY(i) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                        lineY2 = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx - EncoderState.PdfResolutionDpi * _pageScale
                        _pdfDocument.MoveTo(lineX1, lineY1)
                        _pdfDocument.DrawLineTo(lineX2, lineY2)
                        _pdfDocument.Stroke()
                    Next
                End If
            End If
            ' Ending the saved state removes the plot clip, so the rulers and captions that follow
            ' can be drawn in the margins.
            _pdfDocument.RestoreGraphicsState()
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), False, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            _pdfDocument.UseFont(fontId, 10)
            timeScale = _copyCount * _tickMarkB / SignalBuffers.FilterOrder

            ' Left ruler
            leftAxisX = _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight
            ' The left axis runs one unit past the plot at each end.
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            _pdfDocument.SetLineWidth(1)
            _pdfDocument.MoveTo(leftAxisX, _marginTopPx - 1)
            _pdfDocument.DrawLineTo(leftAxisX, _tickMarkB + _marginTopPx + 1)
            _pdfDocument.Stroke()
            ' The spacing between left labels in page units is TimingStartSecond × plot height /
            ' TimingJitter: 10 × 700 / 70 = 100, with minor ticks every 10.
            majorStep = TimingSettings.TimingStartSecond * _tickMarkB / TimingSettings.TimingJitter
            minorStep = majorStep / 10
            ' The upper bound of Factors05 is stored in TimingStartYear and used as the last loop
            ' index, so there is one major tick per element and the element values are the labels.
            TimingSettings.TimingStartYear = CShort(UBound(EncoderState.Factors05, 1))
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            For i = 0 To TimingSettings.TimingStartYear
                tickValue = EncoderState.Factors05(i)
                posY = majorStep * i + (_marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                labelText = tickValue.ToString()
                ' A major tick is drawn when it is no more than 2 units below the bottom edge,
                ' pointing left by resolution × _pageScale.
                If posY <= _tickMarkD + 2 Then
                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)
                    _pdfDocument.MoveTo(leftAxisX, posY)
                    _pdfDocument.DrawLineTo(leftAxisX - EncoderState.PdfResolutionDpi * _pageScale, posY)
                    _pdfDocument.Stroke()
                    ' With _pageOrientationCode 1, a white line is also drawn across the plot at
                    ' the tick.
                    If _pageOrientationCode = 1 Then
                        _pdfDocument.SetColorStroke(1, 1, 1, 0)
                        _pdfDocument.DrawLineTo(leftAxisX - EncoderState.PdfResolutionDpi * _pageScale, posY)
                        _pdfDocument.MoveTo(leftAxisX, posY)
                        _pdfDocument.DrawLineTo(leftAxisX + _tickMarkA, posY)
                        _pdfDocument.Stroke()
                    End If
                End If
                _pdfDocument.SetColorStroke(0, 0, 0, 0)
                ' The label sits resolution × _previewPanX left of the axis and resolution ×
                ' _pageWidth above the tick, and is drawn only when that y is within the lower
                ' limit.
                If posY - EncoderState.PdfResolutionDpi * _pageWidth <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                    _pdfDocument.ShowTextAt(leftAxisX - EncoderState.PdfResolutionDpi * _previewPanX, posY - EncoderState.PdfResolutionDpi * _pageWidth, labelText)
                End If
                ' Ticks 1 to 4 and 6 to 10 are short (resolution × _contentOffsetY) and tick 5,
                ' the half step, uses _pageWidth; each is drawn only while not below bottom +
                ' resolution × _contentHeight. Tick 10 falls on the next major tick.
                For tick = 1 To 4
                    tickY = minorStep * tick + posY
                    If tickY <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(leftAxisX, tickY)
                        _pdfDocument.DrawLineTo(leftAxisX - EncoderState.PdfResolutionDpi * _contentOffsetY, tickY)
                        _pdfDocument.Stroke()
                    End If
                Next
                tickY = minorStep * 5 + posY
                If tickY <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)
                    _pdfDocument.MoveTo(leftAxisX, tickY)
                    _pdfDocument.DrawLineTo(leftAxisX - EncoderState.PdfResolutionDpi * _pageWidth, tickY)
                    _pdfDocument.Stroke()
                End If
                For tick = 6 To 10
                    tickY = minorStep * tick + posY
                    If tickY <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(leftAxisX, tickY)
                        _pdfDocument.DrawLineTo(leftAxisX - EncoderState.PdfResolutionDpi * _contentOffsetY, tickY)
                        _pdfDocument.Stroke()
                    End If
                Next
            Next

            ' Right ruler
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            ' Right-ruler spacing is Factor18 × plot height / TimingDrift, and its labels come
            ' from Factors06.
            rightMajorStep = EncoderState.Factor18 * _tickMarkB / TimingSettings.TimingDrift
            minorStep = rightMajorStep / 10
            ' The right axis sits one plot width to the right of the left axis.
            rightAxisX = _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight + _loadStartTicks
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            _pdfDocument.SetLineWidth(1)
            _pdfDocument.MoveTo(rightAxisX, _marginTopPx - 1)
            _pdfDocument.DrawLineTo(rightAxisX, _tickMarkB + _marginTopPx + 1)
            _pdfDocument.Stroke()
            ' As on the left, the upper bound of Factors06 is stored in TimingStartMonth and sets
            ' the number of major ticks.
            TimingSettings.TimingStartMonth = CShort(UBound(EncoderState.Factors06, 1))
            For i = 0 To TimingSettings.TimingStartMonth
                posY = rightMajorStep * i + (_marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                tickValue = EncoderState.Factors06(i)
                labelText = tickValue.ToString()
                _pdfDocument.SetColorStroke(0, 0, 0, 0)
                _pdfDocument.SetLineWidth(1)
                ' The pen moves to every major position, but the tick line is added only within
                ' the lower limit.
                _pdfDocument.MoveTo(rightAxisX, posY)
                If posY <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                    _pdfDocument.DrawLineTo(rightAxisX + EncoderState.PdfResolutionDpi * _pageScale, posY)
                End If
                _pdfDocument.Stroke()
                If posY - EncoderState.PdfResolutionDpi * _pageWidth <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                    ' Right labels sit resolution × _pageLeft right of the axis.
                    _pdfDocument.ShowTextAt(rightAxisX + EncoderState.PdfResolutionDpi * _pageLeft, posY - EncoderState.PdfResolutionDpi * _pageWidth, labelText)
                End If
                For tick = 1 To 4
                    tickY = minorStep * tick + posY
                    If tickY <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(rightAxisX, tickY)
                        _pdfDocument.DrawLineTo(rightAxisX + EncoderState.PdfResolutionDpi * _contentOffsetY, tickY)
                        _pdfDocument.Stroke()
                    End If
                Next
                tickY = minorStep * 5 + posY
                If tickY <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)
                    _pdfDocument.MoveTo(rightAxisX, tickY)
                    _pdfDocument.DrawLineTo(rightAxisX + EncoderState.PdfResolutionDpi * _pageWidth, tickY)
                    _pdfDocument.Stroke()
                End If
                For tick = 6 To 10
                    tickY = minorStep * tick + posY
                    If tickY <= _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight Then
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(rightAxisX, tickY)
                        _pdfDocument.DrawLineTo(rightAxisX + EncoderState.PdfResolutionDpi * _contentOffsetY, tickY)
                        _pdfDocument.Stroke()
                    End If
                Next
            Next

            ' Bottom ruler
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            ' The bottom ruler divides the plot width into 10 major steps of 10 minor steps each:
            ' width 712 gives 71.2 and 7.12. traceStep is the trace count per major step, 100 for
            ' 1000 traces.
            xStep = _loadStartTicks / 10
            xMinorStep = xStep / 10
            traceStep = LineCount / 10
            TimingSettings.TimingTicks = _offsetFirst
            timeStep = (GeneralSettings.LastOpenTicks - GeneralSettings.LastSaveTicks) * (EncoderState.Long16 / LineCount) / 10
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            _pdfDocument.SetLineWidth(1)
            ' The bottom axis lies resolution × _contentHeight below the plot's bottom edge.
            _pdfDocument.MoveTo(leftAxisX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.DrawLineTo(rightAxisX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.Stroke()
            For i = 0 To 10
                posX = i * xStep + _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight
                _pdfDocument.SetColorStroke(0, 0, 0, 0)
                _pdfDocument.SetLineWidth(1)
                _pdfDocument.MoveTo(posX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                _pdfDocument.DrawLineTo(posX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageScale)
                _pdfDocument.Stroke()
                ' With _pageOrientationCode 1, each major position also gets a white vertical line
                ' over the full plot height.
                If _pageOrientationCode = 1 Then
                    _pdfDocument.SetColorStroke(1, 1, 1, 0)
                    _pdfDocument.MoveTo(posX, _marginTopPx)
                    _pdfDocument.DrawLineTo(posX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                    _pdfDocument.Stroke()
                End If
                ' Minor ticks follow majors 0 to 9 only, so none extend past the right axis.
                If i < 10 Then
                    For tick = 1 To 4
                        tickX = xMinorStep * tick + posX
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(tickX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(tickX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next
                    tickX = xMinorStep * 5 + posX
                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)
                    _pdfDocument.MoveTo(tickX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                    _pdfDocument.DrawLineTo(tickX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageHeight)
                    _pdfDocument.Stroke()
                    For tick = 6 To 10
                        tickX = xMinorStep * tick + posX
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(tickX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(tickX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next
                End If
            Next
            lastLabelPos = 0
            TimingSettings.TimingTicks = StartLine
            ' With ScanViewMode = 0, labels are StartLine + i × LineCount / 10, truncated: 100, 200 …
            ' 1100 for StartLine 100 and 1000 traces. Otherwise they step by WindowWidth. A
            ' banner's last label is _offsetSecond.
            For i = 0 To 10
                posX = i * xStep + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                If EncoderState.ScanViewMode = 0 Then
                    tickValue = Fix(traceStep * i + TimingSettings.TimingTicks)
                Else
                    tickValue = Fix(GeneralSettings.WindowWidth * i + TimingSettings.TimingTicks)
                End If
                If rbBanner.Checked Then
                    If i = 10 Then
                        tickValue = _offsetSecond
                    End If
                End If
                If EncoderState.HorizontalScaleMode = 1 Then
                Else
                    scaledValue = tickValue / EncoderState.ScansPerMeter
                End If
                ' With HorizontalScaleMode = 0 the value becomes tick × WindowHeight / ScansPerMeter, then by
                ' LengthUnitCode: 0 as is; 1 × 100; 2 × 3.2808399 (metres to feet); 3 × 39.3700787 and ×
                ' 3.2808399. Tick 500, ScansPerMeter 100 and WindowHeight 20 give 100, 10000 or 328.08
                ' before formatting. A zero skips formatting.
                If EncoderState.HorizontalScaleMode = 0 Then
                    scaledValue = tickValue / (EncoderState.ScansPerMeter / GeneralSettings.WindowHeight)
                    If EncoderState.LengthUnitCode = 0 Then
                        If scaledValue = 0 Then
                            tickValue = 0
                        Else
                            tickValue = CSng(Format(scaledValue, StringTable.DecodeString(18673)))
                        End If
                    End If
                    If EncoderState.LengthUnitCode = 1 Then
                        scaledValue = tickValue / (EncoderState.ScansPerMeter / GeneralSettings.WindowHeight) * 100
                        If scaledValue = 0 Then
                            tickValue = 0
                        Else
                            tickValue = CSng(Format(scaledValue, StringTable.DecodeString(18673)))
                        End If
                    End If
                    If EncoderState.LengthUnitCode = 2 Then
                        If scaledValue = 0 Then
                            tickValue = 0
                        Else
                            feetValue = scaledValue * 3.2808399
                            tickValue = CSng(Format(feetValue, StringTable.DecodeString(18673)))
                        End If
                    End If
                    If EncoderState.LengthUnitCode = 3 Then
                        scaledValue = tickValue / (EncoderState.ScansPerMeter / GeneralSettings.WindowHeight) * 39.3700787
                        If scaledValue = 0 Then
                            tickValue = 0
                        Else
                            feetValue = scaledValue * 3.2808399
                            tickValue = CSng(Format(feetValue, StringTable.DecodeString(18673)))
                        End If
                    End If
                End If
                If tickValue < 0 Then
                    tickValue = 0
                End If
                ' The value is put into lblGRuller, and its width is read back as rulerWidth.
                lblGRuller.Text = CStr(tickValue)
                rulerWidth = CShort(lblGRuller.Width)
                ' A label is drawn only when it starts more than resolution × _pageTop past the
                ' previous one; at 144 dpi with _pageTop 0.5, labels must be over 72 units apart.
                ' The first label always passes because lastLabelPos starts at 0.
                If posX > lastLabelPos + EncoderState.PdfResolutionDpi * _pageTop Then
                    labelPos = CInt(posX)
                    _pdfDocument.ShowTextAt(labelPos, _tickMarkD + EncoderState.PdfResolutionDpi * _pageLeft, CStr(tickValue))
                    lastLabelPos = labelPos
                End If
            Next

            ' Top ruler
            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            ' The top ruler repeats the bottom ruler's tick layout above the plot at top −
            ' resolution × _contentHeight, without labels or white lines.
            _pdfDocument.SetLineWidth(1)
            _pdfDocument.MoveTo(leftAxisX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.DrawLineTo(rightAxisX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.Stroke()
            For i = 0 To 10
                posX = i * xStep + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                _pdfDocument.SetColorStroke(0, 0, 0, 0)
                _pdfDocument.SetLineWidth(1)
                _pdfDocument.MoveTo(posX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                _pdfDocument.DrawLineTo(posX, _marginTopPx - EncoderState.PdfResolutionDpi * _pageScale)
                _pdfDocument.Stroke()
                If i < 10 Then
                    For tick = 1 To 4
                        tickX = xMinorStep * tick + posX
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(tickX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(tickX, _marginTopPx - EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next
                    tickX = xMinorStep * 5 + posX
                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)
                    _pdfDocument.MoveTo(tickX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                    _pdfDocument.DrawLineTo(tickX, _marginTopPx - EncoderState.PdfResolutionDpi * _pageHeight)
                    _pdfDocument.Stroke()
                    For tick = 6 To 10
                        tickX = xMinorStep * tick + posX
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(tickX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(tickX, _marginTopPx - EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next
                End If
            Next

            ' Axis titles and captions
            axisTitle = ""
            ' The axis title follows the same HorizontalScaleMode/LengthUnitCode choice as the labels; any other
            ' combination leaves it empty.
            If EncoderState.HorizontalScaleMode = 0 Then
                If EncoderState.LengthUnitCode = 0 Then
                    ' Each lookup sets StatusText, calls Show2 and reads Value2. Unit codes 1 and
                    ' 3 need two lookups, so the first result is kept in PreviousMessage before
                    ' the second overwrites Value2.
                    StatusMessages.StatusText = StringTable.DecodeString(15411)
                    StatusMessages.Show2()
                    axisTitle = StatusMessages.Value2
                End If
                If EncoderState.LengthUnitCode = 1 Then
                    StatusMessages.StatusText = StringTable.DecodeString(26968)
                    StatusMessages.Show2()
                    StatusMessages.PreviousMessage = StatusMessages.Value2
                    StatusMessages.StatusText = StringTable.DecodeString(31769)
                    StatusMessages.Show2()
                    StatusMessages.LastMessage = StatusMessages.Value2
                    axisTitle = StatusMessages.PreviousMessage & StringTable.DecodeString(17071) & StatusMessages.LastMessage & StringTable.DecodeString(17291)
                End If
                If EncoderState.LengthUnitCode = 2 Then
                    StatusMessages.StatusText = StringTable.DecodeString(15426)
                    StatusMessages.Show2()
                    axisTitle = StatusMessages.Value2
                End If
                If EncoderState.LengthUnitCode = 3 Then
                    StatusMessages.StatusText = StringTable.DecodeString(26968)
                    StatusMessages.Show2()
                    StatusMessages.PreviousMessage = StatusMessages.Value2
                    StatusMessages.StatusText = StringTable.DecodeString(31754)
                    StatusMessages.Show2()
                    StatusMessages.LastMessage = StatusMessages.Value2
                    axisTitle = StatusMessages.PreviousMessage & StringTable.DecodeString(17071) & StatusMessages.LastMessage & StringTable.DecodeString(17291)
                End If
            End If
            If EncoderState.HorizontalScaleMode = 1 Then
                axisTitle = StringTable.DecodeString(57685)
            End If
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), False, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            _pdfDocument.UseFont(fontId, 10)
            ' The axis title is centred in a band from the page's left edge to resolution ×
            ' _pageScale short of its right edge, between bottom + resolution × _previewZoom and
            ' bottom + resolution × _printAreaHeight.
            posX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _pageScale
            textTop = _tickMarkD + EncoderState.PdfResolutionDpi * _previewZoom
            posY = _tickMarkD + EncoderState.PdfResolutionDpi * _printAreaHeight
            _pdfDocument.ShowUnicodeTextAligned(0, textTop, posX, posY, PDFCreatorPilotLib.TextAlign.taCenter, PDFCreatorPilotLib.VerticalAlign.vaCenter, axisTitle)
            ' TextBox4's text is drawn bold at size 10 from the left margin, twice as far below
            ' the plot as the top of the axis title band.
            printText = TextBox4.Text
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            _pdfDocument.UseFont(fontId, 10)
            textWidth = CShort(_pdfDocument.GetUnicodeTextWidth(printText))
            textHeight = CShort(_pdfDocument.GetUnicodeTextHeight(printText))
            textTop = _tickMarkD + EncoderState.PdfResolutionDpi * _previewZoom * 2
            _pdfDocument.ShowUnicodeTextAt(_marginLeftPx, textTop, printText)
            fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), False, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
            _pdfDocument.UseFont(fontId, 10)
            ' Unit suffix for the captions, chosen by LengthUnitCode; other values leave it empty.
            If EncoderState.LengthUnitCode = 0 Then
                unitSuffix = StringTable.DecodeString(17071) & StatusMessages.UnitText0 & StringTable.DecodeString(17291)
            End If
            If EncoderState.LengthUnitCode = 1 Then
                unitSuffix = StringTable.DecodeString(17071) & StatusMessages.UnitText1 & StringTable.DecodeString(17291)
            End If
            If EncoderState.LengthUnitCode = 2 Then
                unitSuffix = StringTable.DecodeString(17071) & StatusMessages.UnitText2 & StringTable.DecodeString(17291)
            End If
            If EncoderState.LengthUnitCode = 3 Then
                unitSuffix = StringTable.DecodeString(17071) & StatusMessages.UnitText3 & StringTable.DecodeString(17291)
            End If
            ' LeftRulerMode (left) and RightRulerMode (right) pick the side captions. 0 and 2 use _pathTemp or
            ' _pathBackup plus the unit suffix; 1 uses the folder or file depending on Flag11 and
            ' Flag17. Other values print nothing.
            If EncoderState.LeftRulerMode = 0 Then
                leftCaption = _pathTemp & StringTable.DecodeString(3773) & unitSuffix
            End If
            If EncoderState.LeftRulerMode = 2 Then
                leftCaption = _pathBackup & StringTable.DecodeString(3773) & unitSuffix
            End If
            If EncoderState.LeftRulerMode = 1 Then
                If EncoderState.Flag11 Then
                    If Not EncoderState.Flag17 Then
                        leftCaption = _pathFolder
                    Else
                        leftCaption = _pathFile
                    End If
                Else
                    leftCaption = _pathFile
                End If
            End If
            If EncoderState.RightRulerMode = 0 Then
                rightCaption = _pathTemp & StringTable.DecodeString(3773) & unitSuffix
            End If
            If EncoderState.RightRulerMode = 1 Then
                If EncoderState.Flag11 Then
                    If Not EncoderState.Flag17 Then
                        rightCaption = _pathFolder
                    Else
                        rightCaption = _pathFile
                    End If
                Else
                    rightCaption = _pathFile
                End If
            End If
            If EncoderState.RightRulerMode = 2 Then
                rightCaption = _pathBackup & StringTable.DecodeString(3773) & unitSuffix
            End If
            ' The page number from _currentPage is drawn near the bottom-right corner.
            printText = CStr(_currentPage)
            posX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _previewZoom
            posY = _pdfDocument.PageHeight - EncoderState.PdfResolutionDpi * _pageLeft
            _pdfDocument.ShowUnicodeTextAt(posX, posY, printText)
            _pdfDocument.UseFont(fontId, 10)
            ' The left caption is turned 90° and centred on the plot's middle. Label7's width
            ' after its text is set is taken as the caption length and converted to page units:
            ' 144 pixels at 144 dpi is 288, so with the middle at 500 the text starts at 644.
            captionY = _marginTopPx + _tickMarkB / 2
            captionX = EncoderState.PdfResolutionDpi * _pageBottom
            Label7.Text = leftCaption
            labelOffset = CLng(1 / (72 / Label7.Width) * EncoderState.PdfResolutionDpi)
            ' TextAngle stays at the last value set, so the position-mark labels further down set
            ' their own angle before drawing.
            _pdfDocument.TextAngle = 90
            _pdfDocument.ShowUnicodeTextAt(captionX, captionY + labelOffset / 2, leftCaption)
            rightCaptionY = captionY
            rightCaptionX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _pageLeft
            Label7.Text = rightCaption
            labelOffset = CLng(1 / (72 / Label7.Width) * EncoderState.PdfResolutionDpi)
            ' The right caption runs downward at −90° and is raised by half its length so it
            ' centres on the plot's middle, as the left caption, at +90°, is lowered by half its own.
            rightCaptionY = rightCaptionY - labelOffset / 2
            _pdfDocument.TextAngle = -90
            _pdfDocument.ShowUnicodeTextAt(rightCaptionX, rightCaptionY, rightCaption)
            spare = StringTable.DecodeString(62709)

            ' Marker lines
            If EncoderState.ScanViewMode = 0 Then
                ' Upper marker lines are drawn only when ScanViewMode = 0, and the three PlotSettings
                ' values give the RGB colour. TopMargin 0 draws them down the full height, 1 half,
                ' 2 a quarter, 3 an eighth. Any other value keeps the posY left by the previous
                ' step. RightMargin picks the dash.
                If PlotSettings.MarkerSize = 1 Then
                    ' The marker colour bytes become 0–1 fractions in _spacingH to _spacingJ; the
                    ' lower marker set overwrites the same fields.
                    _spacingH = PlotSettings.PlotWidth / 255
                    _spacingI = PlotSettings.PlotHeight / 255
                    _spacingJ = PlotSettings.GridCount / 255
                    _pdfDocument.SetColorStroke(_spacingH, _spacingI, _spacingJ, 0)
                    _pdfDocument.SetLineWidth(1)
                    ' Marks are checked for indices 0 to min(LineCount, RowTotal) − 1. Marks left
                    ' of the image's left edge are not drawn.
                    If LineCount > RowTotal Then
                        markLimit = RowTotal
                    Else
                        markLimit = LineCount
                    End If
                    If PlotSettings.TopMargin = 0 Then
                        posY = _tickMarkB + _marginTopPx
                    End If
                    If PlotSettings.TopMargin = 1 Then
                        posY = _tickMarkB / 2 + _marginTopPx
                    End If
                    If PlotSettings.TopMargin = 2 Then
                        posY = _tickMarkB / 4 + _marginTopPx
                    End If
                    If PlotSettings.TopMargin = 3 Then
                        posY = _tickMarkB / 8 + _marginTopPx
                    End If
                    If PlotSettings.RightMargin = 0 Then
                        _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                    End If
                    If PlotSettings.RightMargin = 2 Then
                        _pdfDocument.SetLineDash(StringTable.DecodeString(62770))
                    End If
                    If PlotSettings.RightMargin = 1 Then
                        _pdfDocument.SetLineDash(StringTable.DecodeString(62681))
                    End If
                    ' Each set mark at index i maps to x = i × plot width / LineCount from the
                    ' left axis: i 250, width 712 and 1000 traces give 178. Lines run down from
                    ' the top edge to posY.
                    For i = 0 To CInt(markLimit - 1)
                        If UpperMarks(i) = 1 Then
                            cellValue = i + StartLine
                            posX = (cellValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            If RowTotal < LineCount Then
                                scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                                posX = (cellValue - StartLine) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            End If
                            If posX >= _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight Then
                                _pdfDocument.MoveTo(posX, _marginTopPx)
                                _pdfDocument.DrawLineTo(posX, posY)
                            End If
                            ' Stroke runs for every set mark, whether or not a line was added.
                            _pdfDocument.Stroke()
                        End If
                    Next
                End If
                ' The lower marker set mirrors the upper one: Precision switches it on, MinX, MaxX
                ' and MinY give the colour, LineStyle sets the length (0 full, 1 half, 2 quarter,
                ' 3 eighth) and FontSize picks the dash. Its marks come from LowerMarks.
                If PlotSettings.Precision = 1 Then
                    _spacingH = PlotSettings.MinX / 255
                    _spacingI = PlotSettings.MaxX / 255
                    _spacingJ = PlotSettings.MinY / 255
                    _pdfDocument.SetColorStroke(_spacingH, _spacingI, _spacingJ, 0)
                    _pdfDocument.SetLineWidth(1)
                    If LineCount > RowTotal Then
                        markLimit = RowTotal
                    Else
                        markLimit = LineCount
                    End If
                    If PlotSettings.LineStyle = 0 Then
                        posY = _tickMarkB + _marginTopPx
                    End If
                    If PlotSettings.LineStyle = 1 Then
                        posY = _tickMarkB / 2 + _marginTopPx
                    End If
                    If PlotSettings.LineStyle = 2 Then
                        posY = _tickMarkB / 4 + _marginTopPx
                    End If
                    If PlotSettings.LineStyle = 3 Then
                        posY = _tickMarkB / 8 + _marginTopPx
                    End If
                    If PlotSettings.FontSize = 0 Then
                        _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                    End If
                    If PlotSettings.FontSize = 2 Then
                        _pdfDocument.SetLineDash(StringTable.DecodeString(62770))
                    End If
                    If PlotSettings.FontSize = 1 Then
                        _pdfDocument.SetLineDash(StringTable.DecodeString(62681))
                    End If
                    For i = 0 To CInt(markLimit - 1)
                        If LowerMarks(i) = 1 Then
                            cellValue = i + StartLine
                            posX = (cellValue - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            If RowTotal < LineCount Then
                                scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                                posX = (cellValue - StartLine) * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            End If
                            If posX >= _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight Then
                                _pdfDocument.MoveTo(posX, _marginTopPx)
                                _pdfDocument.DrawLineTo(posX, posY)
                            End If
                            _pdfDocument.Stroke()
                        End If
                    Next
                End If
            End If

            ' Layer points
            If RuntimeOptions.Enabled Then
                TimingSettings.TimingTicks = StartLine
                Dim sampleIndex As Long
                ' RuntimeOptions.Offset is the number of layers, and each layer has its own fill
                ' colour taken from Lookup, Table and Scratch.
                For layer = 0 To RuntimeOptions.Offset - 1
                    ' A layer whose first cell is −100 is skipped. Each nonzero cell is a sample
                    ' depth at trace StartLine + i. It is drawn as a circle of radius resolution ×
                    ' _contentHeight, rounded up. The loop stops past index TotalTraceCount − 1, and only
                    ' points strictly between the side edges are drawn.
                    If Not (RuntimeOptions.Matrix(layer, 0) = -100) Then
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetColorFill(RuntimeOptions.Lookup(layer) / 255, RuntimeOptions.Table(layer) / 255, RuntimeOptions.Scratch(layer) / 255, 0)
                        ' i starts at 1, so the trace at StartLine itself is never checked.
                        For i = 1 To LineCount - 1
                            sampleIndex = TimingSettings.TimingTicks + i
                            If sampleIndex > EncoderState.TotalTraceCount - 1 Then
                                Exit For
                            End If
                            If Not (RuntimeOptions.Matrix(layer, CInt(sampleIndex)) = 0) Then
                                cellValue = TimingSettings.TimingTicks + i
                                If cellValue <= EncoderState.TotalTraceCount Then
                                    ' Layer points use the full-width mapping, i × plot width /
                                    ' LineCount, whatever RowTotal is.
                                    posX = i * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                    If posX > _marginLeftPx And posX < _marginLeftPx + _tickMarkA Then
                                        coord = (RuntimeOptions.Matrix(layer, CInt(sampleIndex)) * ((_tickMarkD - _marginTopPx) / _rulerValue) - EncoderState.PdfResolutionDpi * _contentOffsetX) / (LastColumn - FirstColumn)
                                        posY = 1 / (72 / coord) * EncoderState.PdfResolutionDpi + _marginTopPx
                                        ' The radius rounds up: resolution 144 and _contentHeight
                                        ' 0.02 give 2.88, drawn as 3.
                                        _pdfDocument.DrawCircle(posX, posY, Math.Ceiling(EncoderState.PdfResolutionDpi * _contentHeight))
                                        _pdfDocument.Fill()
                                        _pdfDocument.Stroke()
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                _pdfDocument.SetColorStroke(0, 0, 0, 0)
            End If

            ' Position marks and labels
            If AppSettings3.IsReady Then
                ' Position marks get their own clip to the plot area, restored at the end of the
                ' block.
                clipWidth = _tickMarkA - EncoderState.PdfResolutionDpi * _contentHeight
                clipHeight = _tickMarkB
                clipLeft = _marginLeftPx
                clipTop = _marginTopPx
                _pdfDocument.SaveGraphicsState()
                _pdfDocument.DrawRectangle(clipLeft, clipTop, clipWidth, clipHeight, 0)
                _pdfDocument.Clip()
                fontId = _pdfDocument.AddFont(StringTable.DecodeString(3078), False, False, False, False, PDFCreatorPilotLib.fontCharset.fcDefault)
                Dim pointSize As Single = 8 / EncoderState.PdfResolutionDpi * 72
                _pdfDocument.UseFont(fontId, 8)
                ' Marks are drawn only while recording or logging, in the colour held by _spacingE
                ' to _spacingG.
                If AppSettings3.IsRecording Or AppSettings3.IsLogging Then
                    _pdfDocument.SetColorFill(_spacingE, _spacingF, _spacingG, 0)
                    Dim hasLabel As Boolean = False
                    Dim labelPercent As Single
                    If AppSettings3.Range = 0 Then
                        If AppSettings3.Channel = 0 Then
                            posY = 70
                        End If
                        If AppSettings3.Channel = 1 Then
                            posY = 80
                        End If
                        If AppSettings3.Channel = 2 Then
                            posY = 85
                        End If
                        If AppSettings3.Channel = 3 Then
                            posY = 90
                        End If
                        labelPercent = posY
                    Else
                        posY = 30
                        labelPercent = posY
                    End If
                    ' Mark lines use square caps and the dash from string 62785.
                    _pdfDocument.SetLineCapStyle(PDFCreatorPilotLib.LineCapStyle.lcsProjectingSquare)
                    _pdfDocument.SetLineDash(StringTable.DecodeString(62785))
                    ' Each trace StartLine + i, up to TotalTraceCount, whose Timestamps entry is 1
                    ' gets a mark; its x follows the same full or partial view mapping as the user
                    ' shapes.
                    For i = 1 To LineCount - 1
                        cellValue = i + StartLine
                        If cellValue <= EncoderState.TotalTraceCount Then
                            hasLabel = False
                            If AppSettings3.Timestamps(CInt(cellValue)) = 1 Then
                                _pdfDocument.TextAngle = 90
                                posX = i * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                If RowTotal < LineCount Then
                                    scaledWidth = CLng(1 / (72 / videoWidth) * EncoderState.PdfResolutionDpi)
                                    posX = i * (scaledWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                End If
                                ' With Range 0 the mark runs down from the top edge for Label10's
                                ' width × 1.32 (ChannelMode 0) or × 1.05 (ChannelMode 1) in page
                                ' units, less resolution × _contentHeight: a 100-pixel label at
                                ' 144 dpi in mode 0 gives 264.
                                If AppSettings3.Range = 0 Then
                                    _pdfDocument.SetColorStroke(_spacingE, _spacingF, _spacingG, 0)
                                    _pdfDocument.SetLineWidth(1)
                                    posY = Math.Floor(_tickMarkB / AppSettings3.Tolerance + _marginTopPx)
                                    _pdfDocument.MoveTo(posX, _marginTopPx)
                                    If AppSettings3.ChannelMode = 1 Then
                                        posY = Label10.Width * 1.05 * EncoderState.PdfResolutionDpi / 72 + _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight
                                    End If
                                    If AppSettings3.ChannelMode = 0 Then
                                        posY = Label10.Width * 1.32 * EncoderState.PdfResolutionDpi / 72 + _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight
                                    End If
                                    _pdfDocument.DrawLineTo(posX, posY)
                                    _pdfDocument.Stroke()
                                End If
                                ' With Range 1 the mark runs up from the bottom edge by Label10's
                                ' width × 1.35 (ChannelMode 0) or × 1.2 (ChannelMode 1) in page
                                ' units.
                                If AppSettings3.Range = 1 Then
                                    _pdfDocument.SetColorStroke(_spacingE, _spacingF, _spacingG, 0)
                                    _pdfDocument.SetLineWidth(1)
                                    If AppSettings3.ChannelMode = 1 Then
                                        posY = (_marginTopPx + _tickMarkB) - Label10.Width * 1.2 * EncoderState.PdfResolutionDpi / 72
                                    End If
                                    If AppSettings3.ChannelMode = 0 Then
                                        posY = (_marginTopPx + _tickMarkB) - Label10.Width * 1.35 * EncoderState.PdfResolutionDpi / 72
                                    End If
                                    _pdfDocument.MoveTo(posX, _marginTopPx + _tickMarkB)
                                    _pdfDocument.DrawLineTo(posX, posY)
                                    _pdfDocument.Stroke()
                                End If
                                ' _statusText starts as "0" for each mark, and _helpText keeps the
                                ' previous mark's text unless a branch below replaces it.
                                _statusText = CStr(0)
                                If AppSettings3.IsLogging Then
                                    If AppSettings3.ChannelMode = 1 Then
                                        ' ChannelMode 1 labels a mark only when SampleCount,
                                        ' DataIndexValue and the trace's ChannelD value are all
                                        ' nonzero; ChannelD gives the status text and ChannelC the
                                        ' help text.
                                        If AppSettings3.SampleCount <> 0 And AppSettings3.DataIndexValue <> 0 Then
                                            If Not (AppSettings3.ChannelD(CInt(cellValue)) = 0) Then
                                                _statusText = StringTable.DecodeString(62800) & CStr(AppSettings3.ChannelD(CInt(cellValue)))
                                                _helpText = StringTable.DecodeString(62809) & CStr(AppSettings3.ChannelC(CInt(cellValue)))
                                            End If
                                        End If
                                    End If
                                    If AppSettings3.ChannelMode = 0 Then
                                        ' FilterMode 0 formats the ChannelA and ChannelB values as
                                        ' they are, and only for a nonzero ChannelA.
                                        If AppSettings3.FilterMode = 0 Then
                                            If Not (AppSettings3.ChannelA(CInt(cellValue)) = 0) Then
                                                _statusText = StringTable.DecodeString(62818) & Format(AppSettings3.ChannelA(CInt(cellValue)), StringTable.DecodeString(22108))
                                                _helpText = StringTable.DecodeString(62829) & Format(AppSettings3.ChannelB(CInt(cellValue)), StringTable.DecodeString(22108))
                                            End If
                                        End If
                                        ' FilterMode 1 splits each value into whole units, minutes
                                        ' and seconds: 12.5125 gives 12, then 0.5125 × 60 = 30.75,
                                        ' so 30 minutes, then 0.75 × 60 = 45 seconds. Math.Floor
                                        ' takes the whole part, so negative values round down.
                                        If AppSettings3.FilterMode = 1 Then
                                            If Not (AppSettings3.ChannelA(CInt(cellValue)) = 0) Then
                                                _indexCounter = CInt(Math.Floor(AppSettings3.ChannelA(CInt(cellValue))))
                                                _marginTop2 = AppSettings3.ChannelA(CInt(cellValue)) - _indexCounter
                                                _marginLeft = Math.Truncate(_marginTop2 * 60)
                                                _marginBottom = (_marginTop2 * 60 - _marginLeft) * 60
                                                _marginRight = CSng(Format(_marginBottom, StringTable.DecodeString(15813)))
                                                _statusText = StringTable.DecodeString(62818) & CStr(_indexCounter) & StringTable.DecodeString(62840) & CStr(_marginLeft) & StringTable.DecodeString(29270) & CStr(_marginRight)
                                                _indexCounter = CInt(Math.Floor(AppSettings3.ChannelB(CInt(cellValue))))
                                                _marginTop2 = AppSettings3.ChannelB(CInt(cellValue)) - _indexCounter
                                                _marginLeft = Math.Truncate(_marginTop2 * 60)
                                                _marginBottom = (_marginTop2 * 60 - _marginLeft) * 60
                                                _marginRight = CSng(Format(_marginBottom, StringTable.DecodeString(15813)))
                                                _helpText = StringTable.DecodeString(62829) & CStr(_indexCounter) & StringTable.DecodeString(62840) & CStr(_marginLeft) & StringTable.DecodeString(29270) & CStr(_marginRight)
                                            End If
                                        End If
                                    End If
                                    ' Labels are drawn only when the status text differs from
                                    ' string 12172.
                                    If _statusText <> StringTable.DecodeString(12172) Then
                                        If AppSettings3.Range = 0 Then
                                            If AppSettings3.ChannelMode = 0 Then
                                                labelOffset = CLng(Label10.Width * 1.35 * EncoderState.PdfResolutionDpi / 72 + _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                            End If
                                            If AppSettings3.ChannelMode = 1 Then
                                                labelOffset = CLng(Label10.Width * 1.15 * EncoderState.PdfResolutionDpi / 72 + _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                                            End If
                                            ' With Range 0 the help text goes 0.8 × Label10's
                                            ' height (in page units) left of the line and the
                                            ' status text 1.08 further right, ending 0.28 right of
                                            ' the line, both at height labelOffset and turned 90°.
                                            posX = posX - Label10.Height * _rulerValue * 0.8
                                            _pdfDocument.ShowTextAt(posX, labelOffset, _helpText)
                                            posX = posX + Label10.Height * _rulerValue * 1.08
                                            _pdfDocument.ShowTextAt(posX, labelOffset, _statusText)
                                        End If
                                        If AppSettings3.Range = 1 Then
                                            Label10.Width = CInt(_helpText)
                                            ' With Range 1 both texts sit 5 points above the
                                            ' bottom edge (10 units at 144 dpi), the help text
                                            ' 0.75 × Label10's height left of the line and the
                                            ' status text 0.2 right of it.
                                            posY = _tickMarkD - 5 * EncoderState.PdfResolutionDpi / 72
                                            posX = posX - Label10.Height * 0.75 * _rulerValue
                                            _pdfDocument.ShowTextAt(posX, posY, _helpText)
                                            posX = posX + Label10.Height * 0.95 * _rulerValue
                                            _pdfDocument.ShowTextAt(posX, posY, _statusText)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                ' Restoring the state removes the mark clip; the dash and fill are then set back
                ' to the defaults.
                _pdfDocument.RestoreGraphicsState()
                _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                _pdfDocument.SetColorFill(0, 0, 0, 0)
            End If
        End If
    End Sub

End Class
End Namespace
