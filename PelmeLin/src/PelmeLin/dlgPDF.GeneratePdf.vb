' Builds a PDF of the scan data one page at a time, saves it and closes the dialog. The resolution
' chosen in the dialog is shown on whichever scan form is active, and the page size comes from
' either the banner or paper settings. Each loop pass moves StartLine forward by LineCount, calls
' PrepareScan, loads the image from _imagePath and draws it with DrawReportPage or RenderPage. Any
' runtime error jumps to err_PdfHandler, which shows a message, drops the document and closes the
' form. ShowPdfChild opens a saved file in an MDI viewer child.
Imports App
Imports PDFCreatorPilotLib

Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

    Private Sub GeneratePdf()

        Dim pageIndex As Short
        Dim letInclude As Boolean

        ' From here on, any error skips the rest of the work and goes to the handler at the end,
        ' so nothing is saved.
        On Error GoTo err_PdfHandler

        ' Val reads only the leading number, so "300 dpi" gives 300, and text with no leading
        ' digits gives 0.
        EncoderState.PdfResolutionDpi = CShort(Val(cmbRes.Text))
        _pdfDocument.PageResolution = EncoderState.PdfResolutionDpi

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim f As MainForm
            f = EncoderState.ActiveScanForm
            f.lblPDFFooter.Text = GeneralSettings.UserName
            f.lblPDFHeader.Text = GeneralSettings.LanguageCode
            f.lblPDFO.Text = CStr(TimingSettings.TimingFlagA)
            f.PdfFileLabel.Text = CStr(TimingSettings.TimingFlagB)
            f.lblDPI.Text = EncoderState.PdfResolutionDpi
        End If

        If TypeOf EncoderState.ActiveScanForm Is RealMulti Then
            My.Forms.RealMultiView.lblPDFFooter.Text = GeneralSettings.UserName
            My.Forms.RealMultiView.lblPDFHeader.Text = GeneralSettings.LanguageCode
            My.Forms.RealMultiView.lblPDFO.Text = CStr(TimingSettings.TimingFlagA)
            My.Forms.RealMultiView.lblPDFF.Text = CStr(TimingSettings.TimingFlagB)
            My.Forms.RealMultiView.lblDPI.Text = EncoderState.PdfResolutionDpi
        End If


        ' Resolution divided by 72 points per inch, so 300 dpi gives about 4.17.
        _rulerValue = (_pdfDocument.PageResolution / 72)
        _isBanner = False
        If rbBanner.Checked Then
            ' When ScanViewMode is 1, the width is LineCount divided by _multiplier. For example, 4000
            ' lines with a multiplier of 4 give 1000.
            If EncoderState.ScanViewMode = 1 Then
                _pdfDocument.PageWidth = CInt(LineCount / _multiplier)
            Else
                _pdfDocument.PageWidth = LineCount
            End If

            ' Banner pages are at least 1000 wide and always 500 high.
            If _pdfDocument.PageWidth < 1000 Then
                _pdfDocument.PageWidth = 1000
            End If
            _pdfDocument.PageHeight = 500
            _isBanner = True
        End If

        If rbBanner.Checked = False Then
            ' The same two settings shown in the labels above are cast to the library's
            ' orientation and paper-format values.
            _pdfDocument.PageOrientation = CType(TimingSettings.TimingFlagA, PDFCreatorPilotLib.PaperOrientation)
            _pdfDocument.PageSize = CType(TimingSettings.TimingFlagB, PDFCreatorPilotLib.PaperFormat)
        End If


        ' Worked out after the width is set, so it follows either the banner width or the chosen
        ' paper size.
        _marginTop = CSng(_pdfDocument.PageWidth * 0.8)

        Cursor = Cursors.WaitCursor

        ' _bitsPerPixel is the upper bound on pages, but the RowTotal check below can end the loop
        ' sooner.
        For pageIndex = 1 To _bitsPerPixel
            ' Let people do other stuff here...

            If _cancelRequested = True Then
                System.Windows.Forms.Application.DoEvents()

                _pdfDocument = Nothing
                Me.Close()
                Exit For
            End If

            ' DoEvents runs only when a message is waiting, so the form stays responsive while
            ' pages render.
            If PeekMessage(_message, 0, 0, 0, 0) <> 0 Then
                System.Windows.Forms.Application.DoEvents()
            End If

            PageProgress.Value = PageProgress.Value + 1

            ' letInclude starts False, so the first pass draws on the document's first page and
            ' only later passes add a page.
            If letInclude = True Then
                _pdfDocument.NewPage()
            Else
                letInclude = True
            End If


            ' With _offsetFirst 1, LineCount 1000 and page 3, StartLine is 2001 and TimingTicks
            ' becomes 2000.
            StartLine = _offsetFirst + LineCount * (pageIndex - 1)

            If _offsetFirst > 1 Then
                TimingSettings.TimingTicks = StartLine
            Else
                TimingSettings.TimingTicks = StartLine - 1
            End If

            ' When all lines are printed over several pages and fewer than LineCount rows remain,
            ' the window moves back to end at _offsetSecond, so the last page is full.
            If rbAll.Checked = True Then
                If _bitsPerPixel > 1 Then
                    If RowTotal < LineCount Then
                        _offsetFirst = _offsetSecond - LineCount
                        RowTotal = LineCount
                        StartLine = _offsetFirst
                        TimingSettings.TimingTicks = StartLine
                        _bytesWritten = LineCount
                    End If
                End If
            End If


            PrepareScan()
            _currentPage = pageIndex

            _pageImage = Image.FromFile(_imagePath)

            If RowTotal > 0 Then
                If TypeOf EncoderState.ActiveScanForm Is RealMulti Then
                    DrawReportPage()
                Else
                    RenderPage()
                End If
            End If

            ' Rows left after this page: with offsets 1 and 2500 and LineCount 1000, page 2 leaves
            ' 499 and the loop goes on, while page 3 leaves -501 and the loop stops.
            RowTotal = _offsetSecond - _offsetFirst - LineCount * _currentPage
            If RowTotal <= 0 Then
                Exit For
            End If

        Next

        Cursor = Cursors.Default
        If _cancelRequested = False Then

            ' An empty name keeps the current _caption as the title.
            If txtPDFName.Text <> "" Then
                _caption = txtPDFName.Text
            End If


            _pdfDocument.SetTitle(_caption, PDFCreatorPilotLib.fontCharset.fcANSI)
            _pdfDocument.SetSubject(StringTable.DecodeString(62537), PDFCreatorPilotLib.fontCharset.fcANSI)
            _pdfDocument.SetProducer(StringTable.DecodeString(62588), PDFCreatorPilotLib.fontCharset.fcANSI)
            _pdfDocument.SetCreator(StringTable.DecodeString(62617) & EncoderState.Text42, PDFCreatorPilotLib.fontCharset.fcANSI)

            Dim tmpPDFName As String

            ' In this branch the file tree is refreshed and the new PDF opens in a viewer child;
            ' otherwise it is only saved to the output folder.
            If TextSettings.ShowGrid = True Then
                tmpPDFName = TextSettings.DisplayAuthor & StringTable.DecodeString(11907) & StatusMessages.PdfFolderName & StringTable.DecodeString(11907) & Trim(txtPDFName.Text) & StringTable.DecodeString(62453)
                _pdfDocument.SaveToFile(tmpPDFName, False)
                My.Forms.MDIParent1.CallNodes()
                My.Forms.MDIParent1.treeFiles.Refresh()
                ShowPdfChild(tmpPDFName)
            Else
                tmpPDFName = EncoderState.PdfOutputFolder & StringTable.DecodeString(11907) & Trim(txtPDFName.Text) & StringTable.DecodeString(62453)
                _pdfDocument.SaveToFile(tmpPDFName, True)
            End If

        End If

        _pdfDocument = Nothing
        Me.Close()

        Exit Sub

err_PdfHandler:
        StatusMessages.StatusText = StringTable.DecodeString(62636)
        StatusMessages.Show2()
        MsgBox(StatusMessages.Value2, vbOKOnly)
        _pdfDocument = Nothing
        Me.Close()

    End Sub

    ''' <summary>
    ''' Opens the PDF in a new browser-based MDI child and sets every open child back to normal size
    ''' before showing it.
    ''' </summary>
    Private Sub ShowPdfChild(ByVal pdfPath As String)
        Dim f As New LoadPDF
        f.MdiParent = My.Forms.MDIParent1
        f.Text = pdfPath
        f.wbDocument.Navigate(pdfPath)
        For Each frm As Form In My.Forms.MDIParent1.MdiChildren
            frm.WindowState = FormWindowState.Normal
        Next
        f.Show()
    End Sub

End Class
End Namespace
