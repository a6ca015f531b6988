' Builds one page of a multichannel chart report on _pdfDocument: page setup, the scan or banner
' image, an optional logo, a heading, channel boundaries, left and right per-channel scales, two
' marker sets, top and bottom rulers, axis titles, corner channel names, a page number and channel
' numbers. Positions come from the page size, LineCount, RowTotal and PdfResolutionDpi times form
' fields such as _contentHeight and _pageWidth. A local array of band boundaries is filled early
' and read again by the scales, markers and channel labels. The method writes chart-area fields
' and clamps StartLine and TimingTicks, so _pdfDocument and those counts must be ready beforehand.
Imports App
Imports PDFCreatorPilotLib

Namespace PelmeLin
    Partial Public Class dlgPDF
        Inherits Form

        ''' <summary>
        ''' Reads LineCount, RowTotal, StartLine, _imagePath, _isBanner and many form fields. It
        ''' leaves _loadStartTicks, _loadEndTicks, _marginTopPx, _marginLeftPx and _tickMarkA to
        ''' _tickMarkD describing the chart area it drew.
        ''' </summary>
        Private Sub DrawReportPage()
            ' The status text is shown first. strPrefix is read back from StatusMessages.Value2
            ' after Show2, and it is placed in front of every corner channel name and every
            ' channel number drawn at the end.
            StatusMessages.StatusText = StringTable.DecodeString(35442)
            StatusMessages.Show2()
            Dim strPrefix As String = StatusMessages.Value2

            ' A banner page is as wide as LineCount, or LineCount / _multiplier when ScanViewMode is 1,
            ' and always 500 high. Other pages take their orientation and size from
            ' TimingSettings.
            If _isBanner Then
                If EncoderState.ScanViewMode = 1 Then
                    _pdfDocument.PageWidth = CInt(LineCount / _multiplier)
                Else
                    _pdfDocument.PageWidth = LineCount
                End If
                _pdfDocument.PageHeight = 500
            Else
                _pdfDocument.PageOrientation = TimingSettings.TimingFlagA
                _pdfDocument.PageSize = TimingSettings.TimingFlagB
            End If

            _pdfDocument.PageResolution = EncoderState.PdfResolutionDpi

            ' _rulerValue is PDF units per point: at 300 dpi it is 300 / 72, about 4.17. The
            ' marker position sums later divide by it.
            _rulerValue = _pdfDocument.PageResolution / 72

            ' Shows the chosen resolution on the RealMultiView form as a side effect of drawing.
            My.Forms.RealMultiView.lblDPI.Text = CStr(EncoderState.PdfResolutionDpi)

            ' A first chart area is 80 percent of the page width by 70 percent of its height, so a
            ' 2000 by 1000 page gives 1600 by 700. The height stays as the chart height, but the
            ' width is recomputed from the margins below.
            _loadStartTicks = CLng(_pdfDocument.PageWidth * 0.8)
            _loadEndTicks = CLng(_pdfDocument.PageHeight * 0.7)

            ' With fewer rows than lines the width shrinks by RowTotal / LineCount, so 500 of 1000
            ' lines on a 2000-wide page gives 800. This value survives only in vsngWidthValue,
            ' because _loadStartTicks is overwritten further down.
            If RowTotal < LineCount Then
                _loadStartTicks = CLng(RowTotal * (_pdfDocument.PageWidth * 0.8) / LineCount)
            End If

            Dim vintYValueX, vintXValueX As Integer
            Dim vintBitMapHandle As Object = Nothing
            Dim vintFontID As Integer
            Dim vsngStartY As Single
            Dim vsngYPos As Single
            Dim intLoop, intLoop2 As Integer
            Dim vsngXPos As Single
            Dim vstrLeftTitle As String = ""
            Dim vstrRightTitle As String = ""
            Dim vobjFormat As New StringFormat
            Dim vstrUnitText As String = ""

            ' From here on, any statement that raises an error is skipped and drawing continues
            ' with the next one. A failed image load, font call, conversion or out-of-range index
            ' therefore drops that item from the page instead of stopping the method.
            On Error Resume Next

            Dim vsngWidthValue As Single
            ' Has ChannelCount + 1 entries. Entry 0 stays 0 and entry n holds the boundary after
            ' band n, so band i spans entries i and i + 1.
            Dim radJangkaMarkingStart(AppSettings.ChannelCount) As Single

            ' Every font on the page uses this same decoded font name. Only the bold flag, the
            ' charset and the size change between sections.
            vintFontID = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, fontCharset.fcANSI)
            _pdfDocument.UseFont(vintFontID, 8)

            Dim vshtChannel As Short
            Dim vintNextIndex As Integer
            Dim vintTextWidth, vintTextHeight As Short
            Dim vsngTrace As Single
            Dim vlngImageWidth As Long
            Dim vsngImageWidth As Single
            Dim strTitle As String
            Dim vsngBoxWidth, vsngBoxHeight, vsngBoxX, vsngBoxY As Single
            Dim vlngLabelWidth, vlngSpan As Long
            Dim vsngDepthRatio, vsngDistance, vsngMinorStep As Single
            Dim vshtTick As Short
            Dim vsngLeftX, vsngMajorStep, vsngRightX, vsngRowHeight As Single
            Dim vshtCounter As Short
            Dim vsngTickY, vsngLastTextY, vsngSectionTop, vsngSectionBottom As Single
            Dim vshtLabelIndex As Short
            Dim vlngFirstTrace, vlngLastTrace As Long
            Dim vshtDivisions As Short
            Dim vsngColumnWidth, vsngMinorWidth, vsngTickX, vsngConverted, vsngTraceStep As Single
            Dim vstrLabel As String
            Dim vsngTextY, vsngTextX, vsngMiddleY, vsngMarginX As Single
            Dim vstrLogo As String
            Dim vobjBit As Bitmap

            If Not rbBanner.Checked Then

                ' For a normal page the image file is loaded into picImage, so that the picture
                ' box can stretch it to its own size.
                Dim vobjOldImage As Image = picImage.Image
                picImage.Image = Image.FromFile(_imagePath)
                ' The old image is disposed only when it is a different object from the new one,
                ' so the image now shown is never disposed.
                If vobjOldImage IsNot Nothing AndAlso vobjOldImage IsNot picImage.Image Then vobjOldImage.Dispose()
                picImage.Refresh()

                picImage.SizeMode = PictureBoxSizeMode.StretchImage

                ' The stretched picture box is rendered to a bitmap of its own pixel size and
                ' saved to a temporary file. The PDF thus receives the image as the dialog shows
                ' it, and the file is deleted right after AddImageFromFile.
                vstrLogo = My.Computer.FileSystem.GetTempFileName()
                vobjBit = New Bitmap(picImage.Width, picImage.Height)

                picImage.DrawToBitmap(vobjBit, New Rectangle(0, 0, vobjBit.Width, vobjBit.Height))
                vobjBit.Save(vstrLogo)
                vobjBit.Dispose()

                vintBitMapHandle = _pdfDocument.AddImageFromFile(vstrLogo)
                My.Computer.FileSystem.DeleteFile(vstrLogo)

            End If

            ' A banner page adds the original file directly, without passing through the
            ' picture-box stretch.
            If rbBanner.Checked Then
                vintBitMapHandle = _pdfDocument.AddImageFromFile(_imagePath)
            End If

            ' Keeps the row-scaled width from above before _loadStartTicks is replaced.
            vsngWidthValue = _loadStartTicks

            ' Centres the chart vertically: a page 1000 high and a chart 700 high give a top
            ' margin of 150.
            _marginTopPx = CInt(_pdfDocument.PageHeight / 2 - _loadEndTicks / 2)

            ' The left margin is PdfResolutionDpi * _pageBottom * 4. The width computed below
            ' subtracts it twice, so the right margin is the same.
            _marginLeftPx = CInt(EncoderState.PdfResolutionDpi * _pageBottom * 4)

            ' The chart width is the page width less both margins. A 2000-wide page with a 200
            ' margin gives 1600, which replaces the 80 percent or row-scaled value.
            _loadStartTicks = _pdfDocument.PageWidth - _marginLeftPx * 2

            ' _tickMarkA and _tickMarkB hold the chart width and height, and _tickMarkC and
            ' _tickMarkD hold its right and lower edges. The later sections read these fields.
            _tickMarkA = _loadStartTicks

            _tickMarkB = _loadEndTicks

            _tickMarkC = _marginLeftPx + _tickMarkA
            vintNextIndex = 0
            vsngYPos = 0
            ' Entry 0 is kept at 0 rather than at the top margin, so each later use of band 0 adds
            ' a top offset itself.
            radJangkaMarkingStart(0) = 0

            _tickMarkD = _tickMarkB + _marginTopPx

            ' The image origin sits up and left of the margins by PdfResolutionDpi * _contentHeight and
            ' PdfResolutionDpi * _contentWidth. The scales and rulers use the same x offset.
            vintXValueX = CInt(_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
            vintYValueX = CInt(_marginTopPx - EncoderState.PdfResolutionDpi * _contentWidth)

            ' With at least as many rows as lines, the image fills the whole chart width. Its
            ' height adds PdfResolutionDpi * _contentHeight to the chart height to match the
            ' raised origin.
            If Not (RowTotal < LineCount) Then
                _pdfDocument.DrawImage(CInt(vintBitMapHandle), vintXValueX, vintYValueX, _loadStartTicks, _loadEndTicks + EncoderState.PdfResolutionDpi * _contentHeight, 0)
            End If

            ' In ScanViewMode 0 with fewer rows than lines, a non-banner image covers only
            ' RowTotal's share of the width. When _isBanner is set in that case, no image is drawn
            ' by either call.
            If EncoderState.ScanViewMode = 0 Then
                If RowTotal < LineCount Then
                    If Not _isBanner Then

                        If EncoderState.ScanViewMode = 0 Then
                            ' For example, a 1600-wide chart with RowTotal 500 and LineCount 1000
                            ' draws an image 800 wide. vsngImageWidth keeps this width for the
                            ' marker positions below.
                            vlngImageWidth = CLng(RowTotal * _loadStartTicks / LineCount)
                        Else
                            vlngImageWidth = CLng(RowTotal * _marginTop / _bytesWritten)
                        End If

                        vsngImageWidth = vlngImageWidth

                        _pdfDocument.DrawImage(CInt(vintBitMapHandle), vintXValueX, vintYValueX, vlngImageWidth, _loadEndTicks + EncoderState.PdfResolutionDpi * _contentHeight, 0)
                    End If
                End If
            Else
                ' When ScanViewMode is not 0, the full width is drawn whatever RowTotal is.
                _pdfDocument.DrawImage(CInt(vintBitMapHandle), vintXValueX, vintYValueX, _loadStartTicks, _loadEndTicks + EncoderState.PdfResolutionDpi * _contentHeight, 0)
                ' The markers still take RowTotal's share of the width, at the ruler's units per line.
                vsngImageWidth = CLng(RowTotal * _loadStartTicks / LineCount)
            End If

            Dim vintBmpLogo As Object
            Dim vsngLebar, vsngTinggi, vsngRatio, vsngNewTinggi, vsngNewLebar, vsngLogoPos As Single

            ' The logo keeps picRealLogo's aspect ratio and is scaled to a third of the image's
            ' top offset. It is drawn at PdfResolutionDpi * _pageBottom from both the left and the
            ' top.
            If chShowLogo.Checked Then

                vintBmpLogo = _pdfDocument.AddImageFromFile(GeneralSettings.ProfileName)

                vsngTinggi = picRealLogo.Height
                vsngLebar = picRealLogo.Width

                vsngRatio = vsngLebar / vsngTinggi

                ' For example, an image top at 150 gives a logo 50 high, and a picRealLogo of 200
                ' by 100 pixels makes it 100 wide.
                vsngNewTinggi = vintYValueX / 3

                vsngNewLebar = vsngNewTinggi * vsngRatio
                vsngLogoPos = EncoderState.PdfResolutionDpi * _pageBottom

                _pdfDocument.DrawImage(CInt(vintBmpLogo), vsngLogoPos, vsngLogoPos, vsngNewLebar, vsngNewTinggi, 0)
            End If

            '**************** FOR HEADING CHART

            vintFontID = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, fontCharset.fcANSI)

            strTitle = TextBox3.Text

            ' The heading from TextBox3 is set at size 20 and centred horizontally by subtracting
            ' half its measured width from the page middle.
            vintFontID = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, fontCharset.fcANSI)
            _pdfDocument.UseFont(vintFontID, 20)
            vintTextWidth = CShort(_pdfDocument.GetUnicodeTextWidth(strTitle))
            vintTextHeight = CShort(_pdfDocument.GetUnicodeTextHeight(strTitle))
            _ratioC = 20 * _ratioB
            ' The heading's y is PageHeight * 20 * _ratioB / 50. vintYValueX is reused for it, and
            ' the image origin it held is not read again.
            vintYValueX = CInt(_pdfDocument.PageHeight * _ratioC / 50)
            _pdfDocument.ShowTextAt(_pdfDocument.PageWidth / 2 - vintTextWidth / 2, vintYValueX, strTitle)

            vintTextWidth = CShort(30 * _rulerValue)
            vintTextHeight = CShort(10 * _rulerValue)

            '************ PRINT RECTANGLE CHART ***********************

            vsngBoxWidth = _tickMarkA - EncoderState.PdfResolutionDpi * _contentHeight
            vsngBoxHeight = _tickMarkB
            vsngBoxX = _marginLeftPx
            vsngBoxY = _marginTopPx

            vintFontID = _pdfDocument.AddFont(StringTable.DecodeString(3078), True, False, False, False, fontCharset.fcANSI)

            ' The dash pattern comes from a decoded string and stays in force through the band
            ' lines and both scales.
            _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
            _pdfDocument.SetColorFill(0, 0, 0, 0)

            vsngDepthRatio = _copyCount * _tickMarkB / SignalBuffers.FilterOrder
            vsngLeftX = _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight
            vsngRowHeight = _tickMarkB / AppSettings.GridDivisions

            ' Grid colour components are stored as 0 to 255 and scaled to the 0 to 1 range passed
            ' to SetColorStroke, so 128 becomes about 0.5.
            _pdfDocument.SetColorStroke(AppSettings.GridColorRed / 255, AppSettings.GridColorGreen / 255, AppSettings.GridColorBlue / 255, 0)

            _pdfDocument.SetLineDash(StringTable.DecodeString(62653))

            vsngRightX = _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight + _loadStartTicks
            ' The running y starts at the top margin, so every stored boundary after entry 0 is an
            ' absolute page position.
            vsngYPos = _marginTopPx

            '******** DRAW DOTTED CHANNEL LINES

            For intLoop = 0 To AppSettings.ChannelCount - 1

                vshtChannel = AppSettings.ChannelIndex(intLoop)
                ' Each band's height is the chart height times the channel's share of SampleTotal.
                ' Samples of 300 and 700 out of 1000, a 500-high chart and a 150 top margin give
                ' boundaries at 300 and 650.
                vsngYPos = vsngYPos + AppSettings.Samples(vshtChannel) * _tickMarkB / AppSettings.SampleTotal

                vintNextIndex = intLoop + 1
                radJangkaMarkingStart(vintNextIndex) = vsngYPos

                ' Lines are drawn only between bands, so there is no dotted line after the last
                ' band.
                If intLoop < AppSettings.ChannelCount - 1 Then
                    _pdfDocument.MoveTo(vsngLeftX, vsngYPos)
                    _pdfDocument.DrawLineTo(vsngRightX, vsngYPos)
                    _pdfDocument.Stroke()
                End If

            Next

            _pdfDocument.SetColorStroke(0, 0, 0, 0)

            vintFontID = _pdfDocument.AddFont(StringTable.DecodeString(3078), False, False, False, False, fontCharset.fcDefault)
            _pdfDocument.UseFont(vintFontID, 10)

            _pdfDocument.SetColorStroke(0, 0, 0, 0)

            ' The left axis line runs one unit past the chart's top and lower edge, at the image's
            ' left edge.
            _pdfDocument.SetLineWidth(1)
            _pdfDocument.MoveTo(vsngLeftX, _marginTopPx - 1)
            _pdfDocument.DrawLineTo(vsngLeftX, _tickMarkB + _marginTopPx + 1)
            _pdfDocument.Stroke()

            '*************** LEFT DEPTH SCALE

            _pdfDocument.SetColorStroke(0, 0, 0, 0)

            vshtCounter = 0
            vsngLastTextY = 0
            ' vsngSectionBottom is set again for each band in the loop. vshtLabelIndex and
            ' vsngLastTextY are shared by all bands, so left labels come from one flat list in
            ' band order.
            vsngSectionBottom = _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight
            vshtLabelIndex = 0

            For intLoop = 0 To AppSettings.ChannelCount - 1

                ' Band 0 starts at entry 0 plus the top margin, since entry 0 is stored as 0.
                If intLoop = 0 Then
                    vsngSectionTop = radJangkaMarkingStart(intLoop) + _marginTopPx
                Else
                    vsngSectionTop = radJangkaMarkingStart(intLoop)
                End If

                vsngSectionBottom = radJangkaMarkingStart(intLoop + 1)

                vshtChannel = AppSettings.ChannelIndex(intLoop)

                ' The major step is the band height times LeftTickSteps, divided by
                ' LeftScaleDivisors in mode 1 or by the channel's Range otherwise. A 350-high
                ' band, a step of 10 and a range of 100 give majors every 35 units and minors
                ' every 3.5.
                If AppSettings.LeftScaleMode = 1 Then
                    vsngMajorStep = AppSettings.LeftTickSteps(intLoop) * (AppSettings.Samples(vshtChannel) * _tickMarkB) / AppSettings.SampleTotal / AppSettings.LeftScaleDivisors(intLoop)
                Else
                    vsngMajorStep = AppSettings.LeftTickSteps(intLoop) * (AppSettings.Samples(vshtChannel) * _tickMarkB) / AppSettings.SampleTotal / AppSettings.Ranges(vshtChannel)
                End If

                vsngMinorStep = vsngMajorStep / 10

                ' LeftTickCounts is an inclusive upper bound, so a count of 10 draws 11 major
                ' ticks and takes 11 labels.
                For intLoop2 = 0 To AppSettings.LeftTickCounts(intLoop)

                    ' Each major tick is offset by one unit from the band top plus whole steps.
                    vsngYPos = vsngMajorStep * intLoop2 + vsngSectionTop + 1

                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)

                    ' Major ticks are drawn up to and including the chart's lower edge and may run
                    ' into the next band. Only labels and minor ticks are held to their own band.
                    If vsngYPos <= _marginTopPx + _tickMarkB Then
                        _pdfDocument.MoveTo(vsngLeftX, vsngYPos)
                        _pdfDocument.DrawLineTo(vsngLeftX - EncoderState.PdfResolutionDpi * _pageScale, vsngYPos)
                        _pdfDocument.Stroke()
                    End If

                    ' A label is taken for every major tick whether or not it is printed.
                    ' LeftTickLabels therefore needs the sum of LeftTickCounts + 1 over all bands,
                    ' in band order.
                    strTitle = AppSettings.LeftTickLabels(vshtLabelIndex)
                    vshtLabelIndex += 1

                    _pdfDocument.SetColorStroke(0, 0, 0, 0)

                    ' A label prints only inside its band and only when its shifted position
                    ' clears the end of the last printed label. It is drawn PdfResolutionDpi *
                    ' _previewPanX to the left of the axis.
                    If vsngYPos < vsngSectionBottom And vsngYPos - EncoderState.PdfResolutionDpi * _pageWidth > vsngLastTextY Then
                        _pdfDocument.ShowTextAt(vsngLeftX - EncoderState.PdfResolutionDpi * _previewPanX, vsngYPos - EncoderState.PdfResolutionDpi * _pageWidth, strTitle)
                        vsngLastTextY = vsngYPos + EncoderState.PdfResolutionDpi * _pageWidth
                    Else
                        ' A skipped label resets the spacing, so the next major tick's label is
                        ' compared against 0 and prints if it lies within its band.
                        vsngLastTextY = 0
                    End If

                    ' Minor ticks 1 to 4 and 6 to 10 use the short length PdfResolutionDpi *
                    ' _contentOffsetY. Each must stay inside both its band and the chart.
                    For vshtTick = 1 To 4
                        vsngTickY = vsngMinorStep * vshtTick + vsngYPos
                        If vsngTickY < vsngSectionBottom And vsngTickY < _marginTopPx + _tickMarkB Then
                            _pdfDocument.SetColorStroke(0, 0, 0, 0)
                            _pdfDocument.SetLineWidth(1)
                            _pdfDocument.MoveTo(vsngLeftX, vsngTickY)
                            _pdfDocument.DrawLineTo(vsngLeftX - EncoderState.PdfResolutionDpi * _contentOffsetY, vsngTickY)
                            _pdfDocument.Stroke()
                        End If
                    Next

                    ' The fifth minor tick, halfway between majors, uses the longer length
                    ' PdfResolutionDpi * _pageWidth.
                    vsngTickY = vsngMinorStep * 5 + vsngYPos
                    If vsngTickY < vsngSectionBottom And vsngTickY < _marginTopPx + _tickMarkB Then
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(vsngLeftX, vsngTickY)
                        _pdfDocument.DrawLineTo(vsngLeftX - EncoderState.PdfResolutionDpi * _pageWidth, vsngTickY)
                        _pdfDocument.Stroke()
                    End If

                    ' Tick 10 lands on the position of the next major tick.
                    For vshtTick = 6 To 10
                        vsngTickY = vsngMinorStep * vshtTick + vsngYPos
                        If vsngTickY < vsngSectionBottom And vsngTickY < _marginTopPx + _tickMarkB Then
                            _pdfDocument.SetColorStroke(0, 0, 0, 0)
                            _pdfDocument.SetLineWidth(1)
                            _pdfDocument.MoveTo(vsngLeftX, vsngTickY)
                            _pdfDocument.DrawLineTo(vsngLeftX - EncoderState.PdfResolutionDpi * _contentOffsetY, vsngTickY)
                            _pdfDocument.Stroke()
                        End If
                    Next

                Next intLoop2

            Next intLoop

            '*************** RIGHT DEPTH SCALE

            vsngRightX = _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight + _loadStartTicks
            ' vshtLabelIndex restarts at 0, so RightTickLabels is read from its first entry in the
            ' same band order as the left labels.
            vsngSectionBottom = _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight
            vshtLabelIndex = 0
            vsngLastTextY = 0

            ' Unlike the left axis, the right axis line runs exactly from the chart's top to its
            ' lower edge.
            _pdfDocument.MoveTo(vsngRightX, _marginTopPx)
            _pdfDocument.DrawLineTo(vsngRightX, _marginTopPx + _tickMarkB)
            _pdfDocument.Stroke()

            For intLoop = 0 To AppSettings.ChannelCount - 1

                If intLoop = 0 Then
                    ' The right scale's first band starts at the top margin less PdfResolutionDpi *
                    ' _contentHeight, and all its tick positions follow from that.
                    vsngSectionTop = radJangkaMarkingStart(intLoop) + (_marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                Else
                    vsngSectionTop = radJangkaMarkingStart(intLoop)
                End If

                vsngSectionBottom = radJangkaMarkingStart(intLoop + 1)

                vshtChannel = AppSettings.ChannelIndex(intLoop)

                If AppSettings.RightScaleMode = 1 Then
                    ' Uses the same step formula as the left scale with the right-hand settings:
                    ' RightScaleDivisors in mode 1, otherwise the channel's Range.
                    vsngMajorStep = AppSettings.RightTickSteps(intLoop) * (AppSettings.Samples(vshtChannel) * _tickMarkB) / AppSettings.SampleTotal / AppSettings.RightScaleDivisors(intLoop)
                Else
                    vsngMajorStep = AppSettings.RightTickSteps(intLoop) * (AppSettings.Samples(vshtChannel) * _tickMarkB) / AppSettings.SampleTotal / AppSettings.Ranges(vshtChannel)
                End If

                vsngMinorStep = vsngMajorStep / 10

                For intLoop2 = 0 To AppSettings.RightTickCounts(intLoop)

                    vsngYPos = vsngMajorStep * intLoop2 + vsngSectionTop + 1

                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)

                    ' This comparison is strict, so a major tick landing exactly on the chart's
                    ' lower edge is drawn on the left scale but not on the right one.
                    If vsngYPos < _marginTopPx + _tickMarkB Then
                        _pdfDocument.MoveTo(vsngRightX, vsngYPos)
                        _pdfDocument.DrawLineTo(vsngRightX + EncoderState.PdfResolutionDpi * _pageScale, vsngYPos)
                        _pdfDocument.Stroke()
                    End If

                    strTitle = AppSettings.RightTickLabels(vshtLabelIndex)
                    vshtLabelIndex += 1

                    _pdfDocument.SetColorStroke(0, 0, 0, 0)

                    ' This follows the same spacing rule as the left labels. vsngLastTextY is
                    ' cleared before this scale, so it starts from 0.
                    If vsngYPos < vsngSectionBottom And vsngYPos - EncoderState.PdfResolutionDpi * _pageWidth > vsngLastTextY Then
                        ' Right labels sit PdfResolutionDpi * _pageBottom to the right of the
                        ' axis.
                        _pdfDocument.ShowTextAt(vsngRightX + EncoderState.PdfResolutionDpi * _pageBottom, vsngYPos - EncoderState.PdfResolutionDpi * _pageWidth, strTitle)
                        vsngLastTextY = vsngYPos + EncoderState.PdfResolutionDpi * _pageWidth
                    Else
                        vsngLastTextY = 0
                    End If

                    For vshtTick = 1 To 4
                        vsngTickY = vsngMinorStep * vshtTick + vsngYPos
                        If vsngTickY < vsngSectionBottom And vsngTickY < _marginTopPx + _tickMarkB Then
                            _pdfDocument.SetColorStroke(0, 0, 0, 0)
                            _pdfDocument.SetLineWidth(1)
                            _pdfDocument.MoveTo(vsngRightX, vsngTickY)
                            _pdfDocument.DrawLineTo(vsngRightX + EncoderState.PdfResolutionDpi * _contentOffsetY, vsngTickY)
                            _pdfDocument.Stroke()
                        End If
                    Next

                    vsngTickY = vsngMinorStep * 5 + vsngYPos
                    If vsngTickY < vsngSectionBottom And vsngTickY < _marginTopPx + _tickMarkB Then
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(vsngRightX, vsngTickY)
                        _pdfDocument.DrawLineTo(vsngRightX + EncoderState.PdfResolutionDpi * _pageWidth, vsngTickY)
                        _pdfDocument.Stroke()
                    End If

                    For vshtTick = 6 To 10
                        vsngTickY = vsngMinorStep * vshtTick + vsngYPos
                        If vsngTickY < vsngSectionBottom And vsngTickY < _marginTopPx + _tickMarkB Then
                            _pdfDocument.SetColorStroke(0, 0, 0, 0)
                            _pdfDocument.SetLineWidth(1)
                            _pdfDocument.MoveTo(vsngRightX, vsngTickY)
                            _pdfDocument.DrawLineTo(vsngRightX + EncoderState.PdfResolutionDpi * _contentOffsetY, vsngTickY)
                            _pdfDocument.Stroke()
                        End If
                    Next

                Next intLoop2

            Next intLoop

            '*************** MARKERS

            _spacingH = PlotSettings.PlotWidth / 255
            _spacingI = PlotSettings.PlotHeight / 255
            _spacingJ = PlotSettings.GridCount / 255

            _pdfDocument.SetColorStroke(_spacingH, _spacingI, _spacingJ, 0)
            _pdfDocument.SetLineWidth(1)

            If LineCount > RowTotal Then
                vlngSpan = RowTotal
            Else
                vlngSpan = LineCount
            End If

            vsngYPos = _tickMarkB + _marginTopPx

            _pdfDocument.SetLineDash(StringTable.DecodeString(62653))

            ' Clamping writes back to StartLine, so a negative start stays 0 after this method as
            ' well.
            If StartLine < 0 Then
                StartLine = 0
            End If

            ' vlngSpan becomes LineCount whatever the comparison above chose, so the markers cover
            ' LineCount traces starting at StartLine.
            vlngSpan = LineCount
            vlngFirstTrace = StartLine

            If vlngFirstTrace < 0 Then
                vlngFirstTrace = 0
            End If

            vlngLastTrace = vlngFirstTrace + vlngSpan

            ' The last trace is capped at AppSettings.TraceCount. StartLine 900 and LineCount 1000
            ' against 1500 traces scan traces 900 to 1499.
            If vlngLastTrace > AppSettings.TraceCount Then
                vlngLastTrace = AppSettings.TraceCount
            End If

            For intLoop = CInt(vlngFirstTrace) To CInt(vlngLastTrace - 1)
                For intLoop2 = 0 To AppSettings.ChannelCount - 1
                    ' MarkerFlagsA is indexed by channel first and trace second, and only a value
                    ' of exactly 1 draws a marker.
                    If AppSettings.MarkerFlagsA(intLoop2, intLoop) = 1 Then

                        If intLoop2 = 0 Then
                            ' A marker starts at the top of its channel's band. Band 0 uses the
                            ' raised top edge, as the right scale does.
                            vsngYPos = radJangkaMarkingStart(intLoop2) + (_marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        Else
                            vsngYPos = radJangkaMarkingStart(intLoop2)
                        End If

                        vsngTrace = intLoop
                        ' For a full-width image, trace StartLine + 250 in a 1600-wide chart with
                        ' LineCount 1000 lands 400 units right of the image's left edge.
                        vsngXPos = (vsngTrace - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)

                        If RowTotal < LineCount Then
                            ' PdfResolutionDpi / 72 here and the later division by _rulerValue
                            ' (PageResolution / 72, with PageResolution taken from PdfResolutionDpi) cancel
                            ' out. The factor is therefore vsngImageWidth rounded to a whole
                            ' number, and the marker sits at its share of the partly drawn image.
                            ' For example, a width of 400, RowTotal 500 and a trace 250 past
                            ' StartLine give 200 units from the left edge.
                            vlngImageWidth = CLng(1 / (72 / vsngImageWidth) * EncoderState.PdfResolutionDpi)
                            vsngXPos = (vsngTrace - StartLine) * (vlngImageWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        End If

                        ' Markers left of the image's left edge are skipped, but Stroke runs
                        ' either way.
                        If vsngXPos >= _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight Then
                            _pdfDocument.MoveTo(vsngXPos, vsngYPos)
                            ' Each marker is a third of a band long. It uses the band height of
                            ' its own channel.
                            vsngTickY = vsngYPos + AppSettings.Samples(AppSettings.ChannelIndex(intLoop2)) * _tickMarkB / AppSettings.SampleTotal / 3
                            _pdfDocument.DrawLineTo(vsngXPos, vsngTickY)
                        End If
                        _pdfDocument.Stroke()
                    End If
                Next intLoop2
            Next intLoop

            ' A second marker set from MarkerFlagsB is drawn only when PlotSettings.Precision is
            ' 1. Its colour comes from MinX, MaxX and MinY, and it uses the same position rules as
            ' the first set.
            If PlotSettings.Precision = 1 Then

                _spacingH = PlotSettings.MinX / 255
                _spacingI = PlotSettings.MaxX / 255
                _spacingJ = PlotSettings.MinY / 255

                _pdfDocument.SetColorStroke(_spacingH, _spacingI, _spacingJ, 0)
                _pdfDocument.SetLineWidth(1)

                If LineCount > RowTotal Then
                    vlngSpan = RowTotal
                Else
                    vlngSpan = LineCount
                End If

                If PlotSettings.LineStyle = 0 Then
                    vsngYPos = _tickMarkB + _marginTopPx
                End If

                If PlotSettings.LineStyle = 1 Then
                    vsngYPos = _tickMarkB / 2 + _marginTopPx
                End If

                If PlotSettings.LineStyle = 2 Then
                    vsngYPos = _tickMarkB / 4 + _marginTopPx
                End If

                If PlotSettings.LineStyle = 3 Then
                    vsngYPos = _tickMarkB / 8 + _marginTopPx
                End If

                ' FontSize 0, 1 and 2 choose among three decoded dash patterns. Any other value
                ' keeps the pattern set before the first marker set.
                If PlotSettings.FontSize = 0 Then
                    _pdfDocument.SetLineDash(StringTable.DecodeString(62653))
                End If

                If PlotSettings.FontSize = 2 Then
                    _pdfDocument.SetLineDash(StringTable.DecodeString(62770))
                End If

                If PlotSettings.FontSize = 1 Then
                    _pdfDocument.SetLineDash(StringTable.DecodeString(62681))
                End If

                For intLoop = CInt(vlngFirstTrace) To CInt(vlngLastTrace - 1)
                    For intLoop2 = 0 To AppSettings.ChannelCount - 1
                        If AppSettings.MarkerFlagsB(intLoop2, intLoop) = 1 Then

                            If intLoop2 = 0 Then
                                vsngYPos = radJangkaMarkingStart(intLoop2) + (_marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            Else
                                vsngYPos = radJangkaMarkingStart(intLoop2)
                            End If

                            vsngTrace = intLoop
                            vsngXPos = (vsngTrace - StartLine) * _tickMarkA / LineCount + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)

                            If RowTotal < LineCount Then
                                vlngImageWidth = CLng(1 / (72 / vsngImageWidth) * EncoderState.PdfResolutionDpi)
                                vsngXPos = (vsngTrace - StartLine) * (vlngImageWidth / _rulerValue) / RowTotal + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)
                            End If

                            If vsngXPos >= _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight Then
                                _pdfDocument.MoveTo(vsngXPos, vsngYPos)
                                vsngTickY = vsngYPos + AppSettings.Samples(AppSettings.ChannelIndex(intLoop2)) * _tickMarkB / AppSettings.SampleTotal / 3
                                _pdfDocument.DrawLineTo(vsngXPos, vsngTickY)
                            End If
                            _pdfDocument.Stroke()
                        End If
                    Next intLoop2
                Next intLoop

            End If

            '*************** BOTTOM RULER

            vshtDivisions = 20
            ' The ruler splits the chart width into 20 columns of 10 minor steps each, so a
            ' 1600-wide chart gives columns of 80 and minor steps of 8.
            vsngColumnWidth = _loadStartTicks / vshtDivisions
            vsngMinorWidth = vsngColumnWidth / 10

            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            _pdfDocument.SetLineWidth(1)
            ' The bottom ruler's baseline sits PdfResolutionDpi * _contentHeight past the chart's
            ' lower edge, and every tick starts on it.
            _pdfDocument.MoveTo(vsngLeftX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.DrawLineTo(vsngRightX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.Stroke()

            For intLoop = 0 To vshtDivisions

                vsngXPos = intLoop * vsngColumnWidth + _marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight

                _pdfDocument.SetColorStroke(0, 0, 0, 0)
                _pdfDocument.SetLineWidth(1)
                _pdfDocument.MoveTo(vsngXPos, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                ' Major ticks run from the baseline to _tickMarkD + PdfResolutionDpi * _pageScale.
                ' There are 21 of them, one at each column edge.
                _pdfDocument.DrawLineTo(vsngXPos, _tickMarkD + EncoderState.PdfResolutionDpi * _pageScale)
                _pdfDocument.Stroke()

                ' vsngStartY is not assigned in this method, so it holds 0 and each white line
                ' runs from y 0 to the ruler baseline at a column edge.
                If _pageOrientationCode = 1 Then
                    _pdfDocument.SetColorStroke(1, 1, 1, 0)
                    _pdfDocument.MoveTo(vsngXPos, vsngStartY)
                    _pdfDocument.DrawLineTo(vsngXPos, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                    _pdfDocument.Stroke()
                End If

                ' Minor ticks follow every major tick except the last, so none are drawn past the
                ' right edge.
                If intLoop < vshtDivisions Then

                    For vshtTick = 1 To 4
                        vsngTickX = vsngMinorWidth * vshtTick + vsngXPos
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(vsngTickX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(vsngTickX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next

                    ' The middle tick of each column uses PdfResolutionDpi * _pageHeight, and the
                    ' others use PdfResolutionDpi * _pageWidth.
                    vsngTickX = vsngMinorWidth * 5 + vsngXPos
                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)
                    _pdfDocument.MoveTo(vsngTickX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                    _pdfDocument.DrawLineTo(vsngTickX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageHeight)
                    _pdfDocument.Stroke()

                    For vshtTick = 6 To 10
                        vsngTickX = vsngMinorWidth * vshtTick + vsngXPos
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(vsngTickX, _tickMarkD + EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(vsngTickX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next

                End If

            Next intLoop

            '*************** DISTANCE LABELS

            If TimingSettings.TimingTicks < 0 Then
                ' Clamping writes back to TimingSettings.TimingTicks, so a negative offset is
                ' stored as 0.
                TimingSettings.TimingTicks = 0
            End If

            ' Each of the 20 columns covers LineCount / 20 traces, so 1000 lines give 50 traces
            ' per column.
            vsngTraceStep = LineCount / 20

            Dim vsngLastTextX, vsngLabelWidth As Single
            Dim vshtTextX As Integer

            ' Labels are drawn for columns 0 to 19, so the major tick at the right edge gets no
            ' label.
            For intLoop = 0 To 19

                vsngXPos = intLoop * vsngColumnWidth + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)

                ' The label is the trace count at the column edge plus TimingTicks, truncated
                ' toward zero. With 50 traces per column and TimingTicks 40, column 3 reads 190.
                vsngDistance = Fix(vsngTraceStep * intLoop + TimingSettings.TimingTicks)

                If rbBanner.Checked Then
                    If intLoop = vshtDivisions Then
                        vsngDistance = _offsetSecond
                    End If
                End If

                ' For DistanceUnit values other than 0 and 1, vsngConverted is computed here, but
                ' the printed vsngDistance stays the trace count.
                If AppSettings.DistanceUnit <> 0 Then
                    vsngConverted = vsngDistance / AppSettings.DistanceScale
                End If

                If AppSettings.DistanceUnit = 1 Then

                    ' With DistanceUnit 1, the value becomes distance * WindowHeight /
                    ' DistanceScale, then LengthUnitCode picks the unit.
                    vsngConverted = vsngDistance / (AppSettings.DistanceScale / GeneralSettings.WindowHeight)

                    ' Each unit code formats the converted value with the same decoded format
                    ' string and parses it back to Single. A value of exactly 0 skips the
                    ' formatting and gives 0.
                    If EncoderState.LengthUnitCode = 0 Then
                        If vsngConverted = 0 Then
                            vsngDistance = 0
                        Else
                            vsngDistance = CSng(Format(vsngConverted, StringTable.DecodeString(18673)))
                        End If
                    End If

                    ' LengthUnitCode values 1, 2 and 3 multiply by 100, 3.2808399 and 39.3700787, the
                    ' metre-to-centimetre, foot and inch factors. These match the unit names
                    ' chosen for the axis titles.
                    If EncoderState.LengthUnitCode = 1 Then
                        vsngConverted *= 100
                        If vsngConverted = 0 Then
                            vsngDistance = 0
                        Else
                            vsngDistance = CSng(Format(vsngConverted, StringTable.DecodeString(18673)))
                        End If
                    End If

                    If EncoderState.LengthUnitCode = 2 Then
                        vsngConverted = vsngConverted * 3.2808399
                        If vsngConverted = 0 Then
                            vsngDistance = 0
                        Else
                            vsngDistance = CSng(Format(vsngConverted, StringTable.DecodeString(18673)))
                        End If
                    End If

                    If EncoderState.LengthUnitCode = 3 Then
                        vsngConverted = vsngConverted * 39.3700787
                        If vsngConverted = 0 Then
                            vsngDistance = 0
                        Else
                            vsngDistance = CSng(Format(vsngConverted, StringTable.DecodeString(18673)))
                        End If
                    End If

                End If

                ' Negative distances are shown as 0.
                If vsngDistance < 0 Then
                    vsngDistance = 0
                End If

                ' In trace units a distance of 0 is shown as 1, so the first label reads 1 when
                ' TimingTicks is 0.
                If AppSettings.DistanceUnit = 0 Then
                    If vsngDistance <= 0 Then
                        vsngDistance = 1
                    End If
                End If

                ' vsngLastTextX is reset on the first pass only, so a label is printed when its x
                ' exceeds the previous label's x by PdfResolutionDpi * _pageTop.
                If intLoop = 0 Then vsngLastTextX = 0
                ' lblGRuller shows each label on the form as it is drawn.
                lblGRuller.Text = CStr(vsngDistance)
                vsngLabelWidth = lblGRuller.Width

                If vsngXPos > vsngLastTextX + EncoderState.PdfResolutionDpi * _pageTop Then
                    ' The x position is rounded to an Integer before drawing.
                    vshtTextX = CInt(vsngXPos)
                    ' Labels sit PdfResolutionDpi * _pageLeft past the chart's lower edge and
                    ' start at the column edge rather than being centred on it.
                    _pdfDocument.ShowTextAt(vshtTextX, _tickMarkD + EncoderState.PdfResolutionDpi * _pageLeft, CStr(vsngDistance))
                    vsngLastTextX = vshtTextX
                End If

            Next intLoop

            '*************** TOP RULER

            _pdfDocument.SetColorStroke(0, 0, 0, 0)
            _pdfDocument.SetLineWidth(1)
            ' The top ruler mirrors the bottom one along the chart's raised top edge, with ticks
            ' drawn away from the chart and no labels.
            _pdfDocument.MoveTo(vsngLeftX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.DrawLineTo(vsngRightX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
            _pdfDocument.Stroke()

            For intLoop = 0 To vshtDivisions

                vsngXPos = intLoop * vsngColumnWidth + (_marginLeftPx - EncoderState.PdfResolutionDpi * _contentHeight)

                _pdfDocument.SetColorStroke(0, 0, 0, 0)
                _pdfDocument.SetLineWidth(1)
                _pdfDocument.MoveTo(vsngXPos, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                _pdfDocument.DrawLineTo(vsngXPos, _marginTopPx - EncoderState.PdfResolutionDpi * _pageScale)
                _pdfDocument.Stroke()

                If intLoop < vshtDivisions Then

                    For vshtTick = 1 To 4
                        vsngTickX = vsngMinorWidth * vshtTick + vsngXPos
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(vsngTickX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(vsngTickX, _marginTopPx - EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next

                    vsngTickX = vsngMinorWidth * 5 + vsngXPos
                    _pdfDocument.SetColorStroke(0, 0, 0, 0)
                    _pdfDocument.SetLineWidth(1)
                    _pdfDocument.MoveTo(vsngTickX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                    _pdfDocument.DrawLineTo(vsngTickX, _marginTopPx - EncoderState.PdfResolutionDpi * _pageHeight)
                    _pdfDocument.Stroke()

                    For vshtTick = 6 To 10
                        vsngTickX = vsngMinorWidth * vshtTick + vsngXPos
                        _pdfDocument.SetColorStroke(0, 0, 0, 0)
                        _pdfDocument.SetLineWidth(1)
                        _pdfDocument.MoveTo(vsngTickX, _marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                        _pdfDocument.DrawLineTo(vsngTickX, _marginTopPx - EncoderState.PdfResolutionDpi * _pageWidth)
                        _pdfDocument.Stroke()
                    Next

                End If

            Next intLoop

            '***************** PRINTING TITLES OF THE AXES

            vintFontID = _pdfDocument.AddFont(StringTable.DecodeString(3078), False, False, False, False, fontCharset.fcANSI)
            _pdfDocument.UseFont(vintFontID, 10)

            ' LengthUnitCode values 0 to 3 pick the unit name; any other value leaves the text empty.
            If EncoderState.LengthUnitCode = 0 Then
                ' The unit name sits between two decoded strings, and the result is used only in
                ' the titles of scales in mode 1.
                vstrUnitText = StringTable.DecodeString(17071) & StatusMessages.UnitMeters & StringTable.DecodeString(17291)
            End If

            If EncoderState.LengthUnitCode = 1 Then
                vstrUnitText = StringTable.DecodeString(17071) & StatusMessages.UnitCentimeters & StringTable.DecodeString(17291)
            End If

            If EncoderState.LengthUnitCode = 2 Then
                vstrUnitText = StringTable.DecodeString(17071) & StatusMessages.UnitFeet & StringTable.DecodeString(17291)
            End If

            If EncoderState.LengthUnitCode = 3 Then
                vstrUnitText = StringTable.DecodeString(17071) & StatusMessages.UnitInches & StringTable.DecodeString(17291)
            End If

            If AppSettings.LeftScaleMode = 1 Then
                ' In mode 1 a scale title is _pathTemp, a decoded separator and the unit text. In
                ' mode 0 it is _pathFolder when Flag11 is set and Flag17 is not, and _pathFile
                ' otherwise. Other modes leave the title empty.
                vstrLeftTitle = _pathTemp & StringTable.DecodeString(3773) & vstrUnitText
            End If

            If AppSettings.LeftScaleMode = 0 Then
                If EncoderState.Flag11 Then
                    If Not EncoderState.Flag17 Then
                        vstrLeftTitle = _pathFolder
                    Else
                        vstrLeftTitle = _pathFile
                    End If
                Else
                    vstrLeftTitle = _pathFile
                End If
            End If

            ' The right title follows the same rules, based on RightScaleMode.
            If AppSettings.RightScaleMode = 1 Then
                vstrRightTitle = _pathTemp & StringTable.DecodeString(3773) & vstrUnitText
            End If

            If AppSettings.RightScaleMode = 0 Then
                If EncoderState.Flag11 Then
                    If Not EncoderState.Flag17 Then
                        vstrRightTitle = _pathFolder
                    Else
                        vstrRightTitle = _pathFile
                    End If
                Else
                    vstrRightTitle = _pathFile
                End If
            End If

            '---- To print channel names on 4 corners

            vshtChannel = AppSettings.ChannelIndex(0)
            ' Channel names go to up to four corners in display order. The first and third are at
            ' PageHeight less PdfResolutionDpi * _printAreaWidth, and the second and fourth at
            ' PageHeight less PdfResolutionDpi * _pageBottom. The first two sit at the left margin
            ' and the last two PdfResolutionDpi * _rulerStep from the right edge.
            vstrLabel = strPrefix & StringTable.DecodeString(31846) & AppSettings.Titles(vshtChannel)
            vsngTextY = _pdfDocument.PageHeight - EncoderState.PdfResolutionDpi * _printAreaWidth
            vsngTextX = _marginLeftPx
            _pdfDocument.ShowTextAt(vsngTextX, vsngTextY, vstrLabel)

            ' Each further corner is filled only when ChannelCount reaches it, so a one-channel
            ' page shows one name and channels past the fourth get none.
            If AppSettings.ChannelCount > 1 Then
                vshtChannel = AppSettings.ChannelIndex(1)
                vstrLabel = strPrefix & StringTable.DecodeString(31855) & AppSettings.Titles(vshtChannel)
                vsngTextY = _pdfDocument.PageHeight - EncoderState.PdfResolutionDpi * _pageBottom
                vsngTextX = _marginLeftPx
                _pdfDocument.ShowTextAt(vsngTextX, vsngTextY, vstrLabel)
            End If

            If AppSettings.ChannelCount > 2 Then
                vshtChannel = AppSettings.ChannelIndex(2)
                vstrLabel = strPrefix & StringTable.DecodeString(59868) & AppSettings.Titles(vshtChannel)
                vsngTextY = _pdfDocument.PageHeight - EncoderState.PdfResolutionDpi * _printAreaWidth
                vsngTextX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _rulerStep
                _pdfDocument.ShowTextAt(vsngTextX, vsngTextY, vstrLabel)
            End If

            If AppSettings.ChannelCount > 3 Then
                vshtChannel = AppSettings.ChannelIndex(3)
                vstrLabel = strPrefix & StringTable.DecodeString(59877) & AppSettings.Titles(vshtChannel)
                vsngTextY = _pdfDocument.PageHeight - EncoderState.PdfResolutionDpi * _pageBottom
                vsngTextX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _rulerStep
                _pdfDocument.ShowTextAt(vsngTextX, vsngTextY, vstrLabel)
            End If

            '---- Page number

            strTitle = CStr(_currentPage)
            ' The page number text ends at the right margin.
            vsngXPos = _pdfDocument.PageWidth - _marginLeftPx - _pdfDocument.GetUnicodeTextWidth(strTitle)
            ' The page number's y is PageHeight less PdfResolutionDpi * _pageLeft, and it uses the
            ' size-10 font chosen for the axis titles.
            vsngYPos = _pdfDocument.PageHeight - EncoderState.PdfResolutionDpi * _pageLeft
            _pdfDocument.ShowTextAt(vsngXPos, vsngYPos, strTitle)

            _pdfDocument.SetColorStroke(0, 0, 0, 0)

            vintFontID = _pdfDocument.AddFont(StringTable.DecodeString(3078), False, False, False, False, fontCharset.fcANSI)
            _pdfDocument.UseFont(vintFontID, 10)

            ' vsngMiddleY is the vertical middle of the chart, and both rotated titles are centred
            ' on it.
            vsngMiddleY = _marginTopPx + _tickMarkB / 2
            vsngMarginX = EncoderState.PdfResolutionDpi * _pageBottom

            Label7.Text = vstrLeftTitle
            ' Label7 measures the text on screen, and its pixel width is scaled by PdfResolutionDpi / 72.
            ' For example, 60 pixels at 300 gives 250 units.
            vlngLabelWidth = CLng(1 / (72 / Label7.Width) * EncoderState.PdfResolutionDpi)
            vsngMiddleY = vsngMiddleY

            ' The left title is drawn at angle 90 at x PdfResolutionDpi * _pageBottom. Its y is
            ' moved by half its measured width, so its middle falls on vsngMiddleY.
            _pdfDocument.TextAngle = 90
            _pdfDocument.ShowTextAt(vsngMarginX, vsngMiddleY + vlngLabelWidth / 2, vstrLeftTitle)

            vsngTextY = vsngMiddleY
            vsngTextX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _pageScale

            ' Label7 is measured again with the right title. Its y moves by half that width the
            ' other way, because at -90 the text runs in the opposite direction.
            Label7.Text = vstrRightTitle
            vlngLabelWidth = CLng(1 / (72 / Label7.Width) * EncoderState.PdfResolutionDpi)
            vsngTextY = vsngTextY - vlngLabelWidth / 2

            _pdfDocument.TextAngle = -90
            vsngTextX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _pageLeft
            _pdfDocument.ShowTextAt(vsngTextX, vsngTextY, vstrRightTitle)

            ' Each band gets its 1-based number at PageWidth less PdfResolutionDpi * _pageWidth,
            ' placed within the band limits from the boundary array.
            For intLoop = 0 To AppSettings.ChannelCount - 1

                If intLoop = 0 Then
                    vsngSectionTop = radJangkaMarkingStart(intLoop) + (_marginTopPx - EncoderState.PdfResolutionDpi * _contentHeight)
                Else
                    vsngSectionTop = radJangkaMarkingStart(intLoop)
                End If

                vsngSectionBottom = radJangkaMarkingStart(intLoop + 1)

                vshtChannel = AppSettings.ChannelIndex(intLoop)

                vstrLabel = strPrefix & StringTable.DecodeString(3773) & CStr(intLoop + 1)
                Label7.Text = vstrLabel
                vlngLabelWidth = CLng(1 / (72 / Label7.Width) * EncoderState.PdfResolutionDpi)

                ' Centres the label on its band: a band from 300 to 650 with a 50-unit label gives
                ' y = 175 - 25 + 300 = 450.
                vsngTextY = (vsngSectionBottom - vsngSectionTop) / 2 - vlngLabelWidth / 2 + vsngSectionTop
                vsngTextX = _pdfDocument.PageWidth - EncoderState.PdfResolutionDpi * _pageWidth
                ' TextAngle is still -90 from the right title, so the numbers are rotated the same
                ' way, and the method leaves TextAngle at -90.
                _pdfDocument.ShowTextAt(vsngTextX, vsngTextY, vstrLabel)

            Next intLoop

        End Sub

    End Class
End Namespace
