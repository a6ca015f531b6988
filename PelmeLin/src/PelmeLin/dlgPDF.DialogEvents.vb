' A dialog that collects PDF export settings and prepares data for drawing the pages. On load, the
' orientation, paper format and resolution lists are filled from stored settings. The sample
' window and the data and palette paths come from the main scan form when one is active. The range
' option buttons fill or lock the from and to boxes. SavePdfClick builds the output path and
' confirms any overwrite. It then turns the orientation and format choices back into TimingFlagA
' and TimingFlagB, writes them to the INI file through RefreshOutputName, and calls ValidateRange.
' Separately, PaintWiggleCurves draws traces from _zCoords, BeginDrawWiggl turns Bytes02 into a
' rotated indexed image in a temp file, and LoadWiggleInputs fills _cellWidths and _cellHeights
' through ComputeWiggleStep.
Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

#Region "wiggle Method"
    ''' <summary>
    ''' Each load creates a fresh PDF document object and clears the cancel flag. The column window
    ''' defaults to the whole sample count and is replaced by the main form's labels when that form
    ''' is active. The palette routines run before the span is checked and trimmed.
    ''' </summary>
    Private Sub HandleLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplyLocalizedText()
        _pdfDocument = New PDFCreatorPilotLib.PDFDocument4
        _cancelRequested = False
        ' Orientation: TimingFlagA 1 is landscape (_savedValueTwo), anything else portrait.
        cmbO.Items.Clear()
        cmbO.Items.Add(_savedValueOne)
        cmbO.Items.Add(_savedValueTwo)
        cmbO.SelectedIndex = If(App.TimingSettings.TimingFlagA = 1, 1, 0)
        ' Paper formats in the order SavePdfClick maps them to TimingFlagB.
        Dim formats As Integer() = {61459, 61472, 61477, 61482, 61493, 61498, 61503, 61508, 61513, 61524}
        ' flags(i) is the TimingFlagB value for formats(i), so the two arrays must stay the same
        ' length and order. Neither array has 7, so a stored 7 matches no entry.
        Dim flags As Short() = {1, 2, 3, 4, 5, 6, 8, 9, 10, 11}
        cmbF.Items.Clear()
        For i As Integer = 0 To formats.Length - 1
            cmbF.Items.Add(App.StringTable.DecodeString(formats(i)))
            ' Items.Clear leaves SelectedIndex at -1, so it changes here only when a stored flag
            ' matches.
            If flags(i) = App.TimingSettings.TimingFlagB Then cmbF.SelectedIndex = i
        Next
        ' With no match the second entry is chosen: a stored TimingFlagB of 7 selects index 1,
        ' which SavePdfClick maps back to 2.
        If cmbF.SelectedIndex < 0 Then cmbF.SelectedIndex = 1
        ' IndexOf gives -1 when the stored DPI text is not one of the items, and Math.Max turns
        ' that into the first item.
        cmbRes.SelectedIndex = Math.Max(0, cmbRes.Items.IndexOf(CStr(App.Globals.PdfResolutionDpi)))
        txtPath.Text = App.Globals.PdfOutputFolder
        TextBox4.Text = App.GeneralSettings.UserName
        TextBox3.Text = App.GeneralSettings.LanguageCode
        ' Only the bare name is kept; an opened file "line1.dat" gives "line1", which SavePdfClick
        ' trims and joins to the folder.
        txtPDFName.Text = System.IO.Path.GetFileNameWithoutExtension(App.Globals.OpenedFilePath)
        _caption = txtPDFName.Text
        ' The working file (SampleCount + 4 Singles per trace) and the sample window shown in the main
        ' form are printed with its palette and amplitude scale; one trace per unit.
        UseAlternateSource = True
        DataFilePath = App.Globals.WorkFilePath
        PaletteFilePath = App.Globals.ActivePaletteFilePath
        Scale = App.Globals.AmplitudeMax
        _channelCount = CShort(App.Globals.SampleCount)
        _multiplier = 1
        FirstColumn = 0
        LastColumn = CInt(App.Globals.SampleCount)
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim mainFrm As MainForm = DirectCast(App.Globals.ActiveScanForm, MainForm)
            ' Val reads the leading number of the label text, so an empty or non-numeric label
            ' gives 0.
            FirstColumn = CInt(Val(mainFrm.lblStart.Text))
            LastColumn = CInt(Val(mainFrm.lblEnd.Text))
            DataFilePath = mainFrm.lblTempF.Text
            PaletteFilePath = mainFrm.lblPalette.Text
            Scale = CSng(Val(mainFrm.lblMaxB_y.Text))
        End If
        DrawBMP_Paletter()
        BuildPalette()
        ' Only LastColumn is reset here; FirstColumn keeps the value read from the main form.
        If LastColumn <= FirstColumn Then LastColumn = CInt(App.Globals.SampleCount)
        ' The page images take the span as their bitmap stride, which GDI+ accepts only as a multiple
        ' of 4, so the span is cut to one: 30 samples become 28.
        LastColumn = LastColumn - (LastColumn - FirstColumn) Mod 4
        DisplayWidth = LastColumn - FirstColumn
        ' The boxes start at the full range, 0 to the total trace count, until a range option
        ' changes them.
        txtFrom.Text = 0
        txtTo.Text = App.Globals.TotalTraceCount
    End Sub

    Private Sub HandlePanelPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    ''' <summary>
    ''' Runs only when _isAscending is set. WiggleFillMode selects the style: 0 draws plain curves, 1 also
    ''' fills positive lobes, 2 also fills negative lobes, and any other value draws nothing.
    ''' </summary>
    Private Sub PaintWiggleCurves(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' When _isAscending is false the handler returns without drawing.
        If _isAscending Then
            Dim traceIndex As Long, xPos As Single
            Dim yPos As Single
            Dim fillX As Single
            Dim sampleIndex As Short
            Dim dataIndex As Long
            Dim traceX As Single
            Dim gr As Graphics = e.Graphics
            Dim pn As New Pen(App.Globals.Color06, 1)
            Dim brush As New SolidBrush(App.Globals.Color06)
            ' One point slot per sample; fillIndex runs from 0 to _channelCount - 1, so the fill
            ' polygon is rebuilt in place for every trace.
            Dim pointsarray(_channelCount - 1) As Point, fillIndex As Short = 0

            If App.Globals.WiggleFillMode = 0 Then

                ' Trace n sits at x = _multiplier * n and sample s at y = _barWidth * s. The
                ' amplitude pushes x sideways: with _multiplier 1, trace 3, amplitude 0.5 and
                ' _barHeight 10, the point is at x = 8.
                For traceIndex = 1 To _bytesWritten
                    'Store x position of trace
                    traceX = _multiplier * traceIndex
                    ' Clear previous points.
                    _pointCache.Clear()
                    For sampleIndex = 1 To _channelCount
                        ' _zCoords is read trace after trace with 1-based samples. With 100
                        ' channels, trace 2 sample 1 is index 101, so index 0 is never read.
                        dataIndex = _channelCount * (traceIndex - 1) + sampleIndex
                        xPos = traceX + _zCoords(dataIndex) * _barHeight
                        yPos = _barWidth * sampleIndex

                        ' The Single coordinates are converted to whole pixels by the Point
                        ' constructor.
                        _pointCache.Add(New Point(xPos, yPos))
                    Next
                    ' _offsetX is passed as the curve tension; 0 gives straight segments between
                    ' the points.
                    gr.DrawCurve(pn, _pointCache.ToArray, _offsetX)

                Next
                gr = Nothing
            Else
                If App.Globals.WiggleFillMode > 0 Then
                    ' Loop through each trace
                    For traceIndex = 1 To _bytesWritten
                        'Store x position of trace
                        traceX = _multiplier * traceIndex
                        ' Clear previous points.
                        _pointCache.Clear()
                        ' Reset for each trace so pointsarray is overwritten from its start.
                        fillIndex = 0
                        For sampleIndex = 1 To _channelCount
                            dataIndex = _channelCount * (traceIndex - 1) + sampleIndex
                            xPos = traceX + _zCoords(dataIndex) * _barHeight
                            yPos = _barWidth * sampleIndex

                            'check for Positive wiggles
                            If App.Globals.WiggleFillMode = 1 Then

                                ' Every sample starts on the fill baseline. It moves out to the
                                ' wiggle point only while its amplitude lies strictly between
                                ' _scaleFactorF and AmplitudeMax, which closes the polygon back to the
                                ' baseline between lobes.
                                fillX = traceX + _scaleFactorF * _barHeight
                                pointsarray(fillIndex) = New Point(fillX, yPos)
                                If _zCoords(dataIndex) > _scaleFactorF And _zCoords(dataIndex) < App.Globals.AmplitudeMax Then

                                    pointsarray(fillIndex) = New Point(xPos, yPos)
                                End If
                            End If
                            If App.Globals.WiggleFillMode = 2 Then

                                ' In mode 2 the baseline mirrors to -_scaleFactorF. A sample moves
                                ' out only when its amplitude falls below it, and there is no
                                ' outer limit like the AmplitudeMax check in mode 1.
                                fillX = traceX + _scaleFactorF * -1 * _barHeight
                                pointsarray(fillIndex) = New Point(fillX, yPos)

                                If _zCoords(dataIndex) < -_scaleFactorF Then


                                    pointsarray(fillIndex) = New Point(xPos, yPos)
                                End If
                            End If


                            'Store each point in trace
                            _pointCache.Add(New Point(xPos, yPos))


                            fillIndex = fillIndex + 1
                        Next
                        gr.DrawCurve(pn, _pointCache.ToArray, _offsetX)
                        ' The polygon is filled after the curve is drawn, so it paints over the
                        ' curve in the same colour. It uses all _channelCount points, including
                        ' the samples held on the baseline.
                        gr.FillPolygon(brush, pointsarray, Drawing2D.FillMode.Winding)
                    Next
                    gr = Nothing
                Else

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Bytes02 is wrapped as an indexed image, span pixels wide and _offsetValue rows high, with a
    ''' stride equal to the span. The image gets the form's Palette and is rotated and flipped so
    ''' that columns become rows, then saved under a new temp name kept in _imagePath. Bytes02 must
    ''' hold at least span * _offsetValue bytes.
    ''' </summary>
    Public Sub BeginDrawWiggl()
        Dim bmp As Bitmap, Gi As Graphics
        Dim Height As Integer = LastColumn - FirstColumn
        Dim Width As Integer = LastColumn - FirstColumn
        Dim y, x As Integer

        y = CInt(_offsetValue)
        x = CInt(_offsetValue)
        Dim a As Image

        bmp = New Bitmap(y, Height)
        Gi = Graphics.FromImage(bmp)
        ' The bytes are copied to unmanaged memory because this Bitmap constructor takes a pointer
        ' to the scan lines.
        Dim pnt As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(System.Runtime.InteropServices.Marshal.SizeOf(GetType(Byte)) * App.Globals.Bytes02.Length())
        System.Runtime.InteropServices.Marshal.Copy(App.Globals.Bytes02, 0, pnt, App.Globals.Bytes02.Length())

        ' This bitmap reads its pixels from pnt instead of copying them, so the block is freed
        ' only after Save.
        _bitmap = New Bitmap(Width, x, Width, _pixelFormat, pnt)
        _bitmap.Palette = Palette
        ' Rotate90FlipX swaps width and height, so the saved image is _offsetValue wide and span
        ' high.
        _bitmap.RotateFlip(RotateFlipType.Rotate90FlipX)
        a = _bitmap

        _imagePath = My.Computer.FileSystem.GetTempFileName()
        _bitmap.Save(_imagePath)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(pnt)
        Gi = Nothing
        a.Dispose()
    End Sub

    Private Sub HandleShown(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HandleResize(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

#End Region


    ''' <summary>
    ''' Both list boxes get LastIndex + 1 zero entries. For each index, four values from the parent
    ''' form's lists are loaded into HyperbolaState, and the width and height from ComputeWiggleStep
    ''' are stored. All four lists must have at least LastIndex + 1 items.
    ''' </summary>
    Private Sub LoadWiggleInputs()
        Dim dAa_Start As Integer
        Dim dFs As Single
        'PROCESS FUNCTION
        dFs = CSng(My.Forms.MDIParent1.txtR.Text)
        For dAa_Start = 0 To App.HyperbolaState.LastIndex
            lsta_hep.Items.Add(0)
            HepTargetList.Items.Add(0)

        Next dAa_Start
        For dAa_Start = 0 To App.HyperbolaState.LastIndex
            App.HyperbolaState.HepValueA = CSng(My.Forms.MDIParent1.lsthepval_A.Items(dAa_Start))
            App.HyperbolaState.HepValueB = CSng(My.Forms.MDIParent1.lsthepval_B.Items(dAa_Start))
            App.HyperbolaState.TraceValue = CSng(My.Forms.MDIParent1.lstHypTrace.Items(dAa_Start))
            App.HyperbolaState.SampleNumber = CInt(My.Forms.MDIParent1.PyList.Items(dAa_Start))

            ComputeWiggleStep()

            ' If ComputeWiggleStep jumps to its handler before assigning, the values left from the
            ' previous index are stored again.
            lsta_hep.Items.Item(dAa_Start) = _gutterWidth
            HepTargetList.Items.Item(dAa_Start) = _gutterHeight
        Next dAa_Start

        ' ReDim sizes the arrays to LastIndex + 1 entries and clears their old contents before
        ' they are refilled from the lists.
        ReDim _cellWidths(App.HyperbolaState.LastIndex)
        ReDim _cellHeights(App.HyperbolaState.LastIndex)
        For dAa_Start = 0 To App.HyperbolaState.LastIndex
            _cellWidths(dAa_Start) = CSng(lsta_hep.Items.Item(dAa_Start))
            _cellHeights(dAa_Start) = CSng(HepTargetList.Items.Item(dAa_Start))
        Next dAa_Start
    End Sub
    ''' <summary>
    ''' Height is SampleNumber * _tickMarkB / Velocity; for example 200 * 0.5 / 10 = 10. Width is
    ''' HepValueA * _tickMarkA divided by LineCount / TraceSpacing. Any run-time error jumps to the
    ''' end, leaving the fields as they were.
    ''' </summary>
    Private Sub ComputeWiggleStep()
        'Do hyperbolic transformation function
        On Error GoTo errorhandler
        _gutterHeight = (App.HyperbolaState.SampleNumber * _tickMarkB) / App.HyperbolaState.Velocity
        ' For example, LineCount 100 and TraceSpacing 0.5 give 200, so HepValueA 4 with _tickMarkA
        ' 50 gives a width of 4 * 50 / 200 = 1.
        Dim dFn As Single = LineCount / App.HyperbolaState.TraceSpacing

        _gutterWidth = App.HyperbolaState.HepValueA * _tickMarkA / dFn

errorhandler:

    End Sub


    ''' <summary>
    ''' When ShowGrid is set, the folder is DisplayAuthor joined with PdfFolderName; otherwise it is
    ''' PdfOutputFolder. The trimmed name and a decoded suffix follow. With On Error Resume Next, a
    ''' failing step is skipped and the next line runs.
    ''' </summary>
    Private Sub SavePdfClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK_Button.Click
        On Error Resume Next
        Dim output As String
        If App.TextSettings.ShowGrid = True Then
            output = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.PdfFolderName & App.StringTable.DecodeString(11907) & Trim(txtPDFName.Text) & App.StringTable.DecodeString(62453)
        Else
            output = App.Globals.PdfOutputFolder & App.StringTable.DecodeString(11907) & Trim(txtPDFName.Text) & App.StringTable.DecodeString(62453)
        End If

        If (My.Computer.FileSystem.FileExists(output)) Then
            ' Each message is set through StatusText and Show2 and then read back from Value2. The
            ' two texts are kept for the confirmation box.
            App.StatusMessages.StatusText = App.StringTable.DecodeString(15369)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2

            App.StatusMessages.StatusText = App.StringTable.DecodeString(15384)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2

            If MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(15399) & App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel, App.StringTable.DecodeString(18968)) = MsgBoxResult.Ok Then
                ' On OK the existing file is deleted before export; Cancel leaves it and returns
                ' without saving any settings.
                Kill(output)
            Else
                Exit Sub
            End If
        End If


        App.GeneralSettings.UserName = TextBox4.Text
        App.GeneralSettings.LanguageCode = TextBox3.Text
        _cancelRequested = False
        App.TimingSettings.TimingTicks = 1
        RowTotal = App.Globals.TotalTraceCount
        ' Orientation is matched by display text; the second entry stores 1, anything else 0,
        ' which matches how HandleLoad selects it.
        If cmbO.Text = _savedValueTwo Then
            _gridStep = 1
        Else
            _gridStep = 0
        End If
        App.TimingSettings.TimingFlagA = _gridStep
        ' Each test decodes the same string ids as HandleLoad, so the mapping mirrors the flags
        ' array. A text that matches none leaves TimingFlagB unchanged.
        If cmbF.Text = App.StringTable.DecodeString(61459) Then
            App.TimingSettings.TimingFlagB = 1
        End If
        If cmbF.Text = App.StringTable.DecodeString(61472) Then
            App.TimingSettings.TimingFlagB = 2
        End If
        If cmbF.Text = App.StringTable.DecodeString(61477) Then
            App.TimingSettings.TimingFlagB = 3
        End If
        If cmbF.Text = App.StringTable.DecodeString(61482) Then
            App.TimingSettings.TimingFlagB = 4
        End If
        If cmbF.Text = App.StringTable.DecodeString(61493) Then
            App.TimingSettings.TimingFlagB = 5
        End If
        If cmbF.Text = App.StringTable.DecodeString(61498) Then
            App.TimingSettings.TimingFlagB = 6
        End If
        If cmbF.Text = App.StringTable.DecodeString(61503) Then
            App.TimingSettings.TimingFlagB = 8
        End If
        If cmbF.Text = App.StringTable.DecodeString(61508) Then
            App.TimingSettings.TimingFlagB = 9
        End If
        If cmbF.Text = App.StringTable.DecodeString(61513) Then
            App.TimingSettings.TimingFlagB = 10
        End If
        If cmbF.Text = App.StringTable.DecodeString(61524) Then
            App.TimingSettings.TimingFlagB = 11
        End If
        ' The flags are saved to the INI file before ValidateRange runs.
        RefreshOutputName()
        ValidateRange()
    End Sub

    Private Sub OnCurrentRangeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbCurrent.CheckedChanged
        If rbCurrent.Checked = True Then
            txtTo.Enabled = True
            txtFrom.Enabled = True
            ' The current range comes from the saved tick values. Its width is kept in
            ' _columnSpan, and the boxes are locked again once filled.
            txtFrom.Text = App.GeneralSettings.LastSaveTicks
            txtTo.Text = App.GeneralSettings.LastOpenTicks
            _columnSpan = App.GeneralSettings.LastOpenTicks - App.GeneralSettings.LastSaveTicks
            LineCount = CInt(App.Globals.Long15)
            txtFrom.Enabled = False
            txtTo.Enabled = False
        End If
    End Sub

    Private Sub OnFromToRangeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbFomTo.CheckedChanged
        If rbFomTo.Checked = True Then
            txtTo.Enabled = True
            txtFrom.Enabled = True
        End If
    End Sub

    Private Sub OnBannerRangeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbBanner.CheckedChanged
        If rbBanner.Checked = True Then
            txtTo.Enabled = True
            txtFrom.Enabled = True
            txtFrom.Text = 0
            ' 32767 is the largest Short value; above it, txtTo shows a decoded message instead of
            ' the count.
            If App.Globals.TotalTraceCount > 32767 Then
                txtTo.Text = App.StringTable.DecodeString(62845)
            Else
                txtTo.Text = App.Globals.TotalTraceCount
            End If
            txtFrom.Enabled = False
            txtTo.Enabled = False
        End If
    End Sub

    Private Sub OnAllRangeChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbAll.CheckedChanged
        ' The whole range, 0 to the total trace count, is shown in read-only boxes.
        If rbAll.Checked = True Then
            txtTo.Enabled = False
            txtFrom.Enabled = False
            txtTo.Text = App.Globals.TotalTraceCount
            txtFrom.Text = 0
            txtFrom.Enabled = False
            txtTo.Enabled = False
        End If
    End Sub

    Private Sub BrowseOutputFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        App.StatusMessages.StatusText = App.StringTable.DecodeString(11862)
        App.StatusMessages.Show2()
        DirectoryBrowser.Description = App.StatusMessages.Value2
        ' Only an OK result changes the folder setting and saves it to the INI file.
        If DirectoryBrowser.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPath.Text = DirectoryBrowser.SelectedPath
            App.Globals.PdfOutputFolder = txtPath.Text
            RefreshOutputName()
        End If
    End Sub
    Private Sub RefreshOutputName()
        ' The three keys are rewritten from the current settings each time SavePdfClick or
        ' BrowseOutputFolder calls this.
        Dim Source As String = App.Globals.IniFilePath
        Dim Dest As String = App.StringTable.DecodeString(50190)
        Dim Name As String = App.StringTable.DecodeString(51350)
        ' The flag is written as whole-number text, so 1 becomes "1".
        Dim s As String = CStr(CInt(App.TimingSettings.TimingFlagA))
        ' Three keys go into the same section of the file named by IniFilePath: both timing flags as
        ' whole numbers and the output folder. The return values are not checked.
        Dim ss As String = CStr(App.IniFile.WriteIniString(Dest, Name, s, Source))
        Name = App.StringTable.DecodeString(51359)
        s = CStr(CInt(App.TimingSettings.TimingFlagB))
        ss = CStr(App.IniFile.WriteIniString(Dest, Name, s, Source))
        Name = App.StringTable.DecodeString(62856)
        s = App.Globals.PdfOutputFolder
        ss = CStr(App.IniFile.WriteIniString(Dest, Name, s, Source))
    End Sub
    Private Sub ConfigurePens()
        ' PlotWidth, PlotHeight and GridCount are used as the red, green and blue parts, and each
        ' must be 0 to 255 or FromArgb throws.
        App.PlotSettings.AxisColor = Color.FromArgb(App.PlotSettings.PlotWidth, App.PlotSettings.PlotHeight, App.PlotSettings.GridCount)
        Dim ci As New SolidBrush(App.PlotSettings.AxisColor)
        App.PlotSettings.AxisPen = New Pen(ci)
        App.PlotSettings.AxisPen.Width = 1.0F
        App.PlotSettings.AxisPen.Color = App.PlotSettings.AxisColor
        ' RightMargin selects the line style: 0 solid, 1 dots of one pen width, 2 dashes of five
        ' widths with two-width gaps. Any other value keeps the pen's default solid style.
        If App.PlotSettings.RightMargin = 0 Then
            App.PlotSettings.AxisPen.DashCap = Drawing2D.DashCap.Round
            App.PlotSettings.AxisPen.DashStyle = Drawing2D.DashStyle.Solid
        End If
        If App.PlotSettings.RightMargin = 1 Then
            App.PlotSettings.AxisPen.DashCap = Drawing2D.DashCap.Round
            App.PlotSettings.AxisPen.DashPattern = New Single() {1.0F, 1.0F, 1.0F, 1.0F}
        End If
        If App.PlotSettings.RightMargin = 2 Then
            App.PlotSettings.AxisPen.DashCap = Drawing2D.DashCap.Round
            App.PlotSettings.AxisPen.DashPattern = New Single() {5.0F, 2.0F, 5.0F, 2.0F}
        End If
    End Sub

End Class
End Namespace
