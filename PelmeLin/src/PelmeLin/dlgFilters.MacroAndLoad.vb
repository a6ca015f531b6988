' Sets up and runs the filter dialog, either hidden from a macro (FMacro) or shown on load
' (OnFormLoad), and also handles resizing, stop and printing. Both setup paths derive the same
' values from App.Globals into App.SignalBuffers: Offset, MeanValue, WindowType and
' _filterCoefficient. They then size _inputSamples and _doubleBuffer from WindowType. FMacro
' checks the high-pass and low-pass values against MeanValue before it calls ValidateAndApply.
' OnFormLoad lays out the rulers and places the cut-off markers. Printing saves the plot and both
' rulers to temp files with _hideGuides set, then sends docToPrint to the printer.
Imports System.Drawing.Printing
Imports System.Globalization

Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs the filter without user input. The values in txtHP and txtLP at 20–21 are replaced at
    ''' 59–60 by those in App.RunFlags, so the RunFlags values are the ones checked and applied.
    ''' </summary>
    Public Sub FMacro()
        _hideGuides = False
        ' TimeRangeNs is scaled by 1e-9 before taking the reciprocal, so 0.1 gives 1e10.
        App.SignalBuffers.Offset = 1 / (App.Globals.TimeRangeNs * 10 ^ -9)
        ' This is the upper limit both filter values must stay below. For example, SampleCount = 512
        ' and TimeRangeNs = 0.1 give Offset = 1e10 and MeanValue = 256 * 1e10 * 1e-6 = 2.56e6.
        App.SignalBuffers.MeanValue = App.Globals.SampleCount / 2 * App.SignalBuffers.Offset * 10 ^ -6

        ' This is SampleCount divided by the time range in seconds, so 512 and 0.1 give 5.12e12.
        _filterCoefficient = App.Globals.SampleCount / (App.Globals.TimeRangeNs * 10 ^ -9)

        txtHP.Text = App.SignalBuffers.OutputFileName
        txtLP.Text = App.SignalBuffers.OutputFolder

        ' Resetting to 0 lets the exact-match loop and the test below tell whether any power of
        ' two matched.
        App.SignalBuffers.WindowType = 0

        Dim a As Long = 2
        Dim i As Long

        ' WindowType becomes SampleCount itself when SampleCount is a power of two from 4 to 65536.
        ' Otherwise the next loop rounds it up to the next power of two, so 500 gives 512. Values
        ' below 5 or of 131072 and above leave it 0.
        Do
            i = 2 ^ a
            If i = App.Globals.SampleCount Then
                App.SignalBuffers.WindowType = App.Globals.SampleCount
                Exit Do
            End If
            a = a + 1
        Loop Until a > 16
        If App.SignalBuffers.WindowType = 0 Then
            a = 2
            Dim i1 As Long
            Do
                i = 2 ^ a
                i1 = 2 ^ (a + 1)
                ' Both bounds are strict, so exact powers of two are left to the first loop.
                If App.Globals.SampleCount > i And App.Globals.SampleCount < i1 Then
                    App.SignalBuffers.WindowType = i1
                    Exit Do
                End If
                a = a + 1
            Loop Until a > 16
        End If
        ' ReDim without Preserve drops the old contents and gives WindowType + 1 elements (0 to
        ' WindowType), so WindowType 512 gives 513.
        ReDim _inputSamples(App.SignalBuffers.WindowType)
        ReDim _doubleBuffer(App.SignalBuffers.WindowType)

        If App.RunFlags.IsCancelled = False Then
            App.RunFlags.IsInteractive = True
        End If

        txtHP.Text = App.RunFlags.Width2
        txtLP.Text = App.RunFlags.Height2
        ' The codes are those ValidateAndApply records: 0 is rb2, 1 is rb3, 2 is rb1. Any other
        ' value leaves the radio buttons as they are.
        If App.RunFlags.Style = 0 Then
            rb2.Checked = True
        End If
        If App.RunFlags.Style = 1 Then
            rb3.Checked = True
        End If
        If App.RunFlags.Style = 2 Then
            rb1.Checked = True
        End If
        ' Or does not short-circuit, so Val runs even on text that fails IsNumeric. On failure the
        ' message shows the limit and the entered value, sets Aborted and returns before
        ' ValidateAndApply runs.
        If txtHP.Text = "" Or IsNumeric(txtHP.Text) = False Or Val(txtHP.Text) >= App.SignalBuffers.MeanValue Then
            MsgBox(App.StringTable.DecodeString(65950) + CStr(App.SignalBuffers.MeanValue) + App.StringTable.DecodeString(66088) + CStr(Val(txtHP.Text)), MsgBoxStyle.Critical, App.StringTable.DecodeString(18968))
            App.RunFlags.Aborted = True
            Exit Sub
        End If
        If txtLP.Text = "" Or IsNumeric(txtLP.Text) = False Or Val(txtLP.Text) >= App.SignalBuffers.MeanValue Then
            MsgBox(App.StringTable.DecodeString(66093), MsgBoxStyle.Critical, App.StringTable.DecodeString(18968))
            App.RunFlags.Aborted = True
            Exit Sub
        End If


        ' The form is hidden before ValidateAndApply, so the macro path never shows it.
        Me.Visible = False
        ValidateAndApply()

        ' After a run that was not cancelled, a MainForm that is the active scan form shows
        ' WorkFilePath in lblTempF.
        If App.RunFlags.IsCancelled = False Then
            If TypeOf App.Globals.ActiveScanForm Is MainForm Then
                Dim mfrm As MainForm = App.Globals.ActiveScanForm
                mfrm.lblTempF.Text = App.Globals.WorkFilePath
            End If
        End If

    End Sub
    ''' <summary>
    ''' The form stays hidden while values and layout are worked out and is shown only at the end.
    ''' Unlike FMacro, txtHP and txtLP keep OutputFileName and OutputFolder here.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        UpdateControlTexts()


        App.StatusMessages.StatusText = App.StringTable.DecodeString(17913)
        App.StatusMessages.Show2()
        Me.Text = App.StatusMessages.Value2 + App.StringTable.DecodeString(3773) + My.Computer.FileSystem.GetName(App.Globals.OpenedFilePath)

        Dim cCulture As CultureInfo
        cCulture = New CultureInfo(App.StringTable.DecodeString(7128))
        ' The culture whose name is read from the string table becomes the default culture for the
        ' app domain's threads.
        CultureInfo.DefaultThreadCurrentCulture = cCulture

        Button3.Enabled = True
        ' When Int01 is 32, only rb2 and the non-print buttons stay usable, and Button4 (print) is
        ' disabled.
        If App.Globals.Int01 = 32 Then
            rb3.Enabled = False
            rb1.Enabled = False
            Button2.Enabled = False
            Button4.Enabled = False
        End If
        _hideGuides = False
        App.SignalBuffers.Offset = 1 / (App.Globals.TimeRangeNs * 10 ^ -9)
        _filterCoefficient = App.Globals.SampleCount / (App.Globals.TimeRangeNs * 10 ^ -9)
        txtHP.Text = App.SignalBuffers.OutputFileName
        txtLP.Text = App.SignalBuffers.OutputFolder

        App.SignalBuffers.WindowType = 0

        Dim a As Long = 2
        Dim i As Long

        Do
            i = 2 ^ a
            If i = App.Globals.SampleCount Then
                App.SignalBuffers.WindowType = App.Globals.SampleCount
                Exit Do
            End If
            a = a + 1
        Loop Until a > 16
        If App.SignalBuffers.WindowType = 0 Then
            a = 2
            Dim i1 As Long
            Do
                i = 2 ^ a
                i1 = 2 ^ (a + 1)
                If App.Globals.SampleCount > i And App.Globals.SampleCount < i1 Then
                    App.SignalBuffers.WindowType = i1
                    Exit Do
                End If
                a = a + 1
            Loop Until a > 16
        End If

        ' OverlapCount is half of WindowType, so 512 gives 256. Only the load path sets it.
        App.SignalBuffers.OverlapCount = System.Math.Round(App.SignalBuffers.WindowType / 2)

        App.SignalBuffers.MeanValue = App.Globals.SampleCount / 2 * App.SignalBuffers.Offset * 10 ^ -6
        ReDim _inputSamples(App.SignalBuffers.WindowType)
        ReDim _doubleBuffer(App.SignalBuffers.WindowType)

        PrBar.Minimum = 0
        PrBar.Maximum = App.Globals.TotalTraceCount + 1

        PrBar.Value = 0
        _isDragging = False
        PictureBox1.BackColor = Color.Green
        PictureBox2.BackColor = Color.Red

        FftPictureBox.Invalidate()


        PrBar.Value = 0
        ' The bar is reset and hidden once setup ends.
        PrBar.Visible = False
        App.StatusMessages.StatusText = App.StringTable.DecodeString(66225)
        App.StatusMessages.Show2()
        lblMax.Text = App.StatusMessages.Value2 & App.StringTable.DecodeString(3768) & Format(App.SignalBuffers.RmsValue, App.StringTable.DecodeString(21587)) & App.StringTable.DecodeString(20946)
        picVRuller.Top = FftPictureBox.Top
        picVRuller.Height = FftPictureBox.Height + 20
        picVRuller.Width = 32

        picGRuller.Top = FftPictureBox.Top + FftPictureBox.Height
        picGRuller.Left = FftPictureBox.Left
        picGRuller.Width = FftPictureBox.Width
        ' Grid steps and scales are computed before each ruler is repainted, so the queued paints
        ' use the new values.
        ComputeGridSteps()
        picVRuller.Invalidate()
        RecalculateScales()
        picGRuller.Invalidate()

        ' A cut-off is mapped linearly onto the plot width against MeanValue. A value of 1.28e6 on
        ' a 600-pixel plot with MeanValue 2.56e6 gives x = 300.
        _highPassX = Val(txtHP.Text) * FftPictureBox.Width / App.SignalBuffers.MeanValue
        _lowPassX = Val(txtLP.Text) * FftPictureBox.Width / App.SignalBuffers.MeanValue
        FftPictureBox.Invalidate()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Lays the plot, its rulers and labels out again for the new size, as dlgFFT_Resize does.
    ''' </summary>
    Private Sub dlgFilters_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        picVRuller.Top = FftPictureBox.Top
        picVRuller.Height = FftPictureBox.Height + 20
        picVRuller.Width = 32
        ' Unlike the load path, resizing also moves the plot to the right edge of the vertical
        ' ruler.
        FftPictureBox.Left = picVRuller.Left + picVRuller.Width

        picGRuller.Top = FftPictureBox.Top + FftPictureBox.Height
        picGRuller.Left = FftPictureBox.Left
        picGRuller.Width = FftPictureBox.Width
        ComputeGridSteps()
        picVRuller.Invalidate()

        lblMax.Top = FftPictureBox.Top - lblMax.Height
        lblMax.Left = FftPictureBox.Left
        ' lblFreq takes its offset from lblMax's height, so both labels line up above the plot.
        lblFreq.Top = FftPictureBox.Top - lblMax.Height

        picGRuller.Invalidate()
        FftPictureBox.Invalidate()
    End Sub


    Private Sub OnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ' Sets _hasError and lets pending window messages be processed; nothing is stopped here
        ' directly.
        _hasError = True
        Application.DoEvents()
    End Sub

    Private Sub _lowPassRadio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _lowPassRadio.CheckedChanged

    End Sub
    Private Sub OnPrintClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' With On Error Resume Next, a failing capture, save or print step is skipped and the rest
        ' still runs.
        On Error Resume Next
        _hideGuides = True

        ' Refresh repaints at once, so the capture below reflects _hideGuides = True.
        FftPictureBox.Refresh()

        ' The one _captureBitmap field is reused for all three captures and disposed before each
        ' replacement.
        If _captureBitmap IsNot Nothing Then _captureBitmap.Dispose()
        _captureBitmap = New Bitmap(FftPictureBox.Width, FftPictureBox.Height)

        FftPictureBox.DrawToBitmap(_captureBitmap, New Rectangle(0, 0, _captureBitmap.Width, _captureBitmap.Height))
        Dim sTmp As String
        ' Each call makes a new temp file that Save then overwrites. _tempFileName ends up holding
        ' the name of the last file only.
        sTmp = My.Computer.FileSystem.GetTempFileName

        _tempFileName = My.Computer.FileSystem.GetName(sTmp)
        _captureBitmap.Save(sTmp)

        _exportFileName = sTmp

        _captureBitmap.Dispose()
        _captureBitmap = New Bitmap(picVRuller.Width, picVRuller.Height)

        picVRuller.DrawToBitmap(_captureBitmap, New Rectangle(0, 0, _captureBitmap.Width, _captureBitmap.Height))

        sTmp = My.Computer.FileSystem.GetTempFileName

        _tempFileName = My.Computer.FileSystem.GetName(sTmp)
        _captureBitmap.Save(sTmp)

        ' _pageTitle holds the path of the vertical-ruler image, not a title.
        _pageTitle = sTmp

        _captureBitmap.Dispose()
        _captureBitmap = New Bitmap(picGRuller.Width, picGRuller.Height)

        picGRuller.DrawToBitmap(_captureBitmap, New Rectangle(0, 0, _captureBitmap.Width, _captureBitmap.Height))

        sTmp = My.Computer.FileSystem.GetTempFileName

        _tempFileName = My.Computer.FileSystem.GetName(sTmp)
        _captureBitmap.Save(sTmp)

        _horizontalRulerPath = sTmp

        PrintDialog1.AllowSomePages = True

        PrintDialog1.ShowHelp = True

        PrintDialog1.Document = docToPrint

        Dim dr As DialogResult = PrintDialog1.ShowDialog()

        ' _pageSettings is landscape whatever the dialog returns, while docToPrint is set to
        ' landscape only on OK.
        _pageSettings = New PageSettings
        _pageSettings.Landscape = True

        If dr = System.Windows.Forms.DialogResult.OK Then

            docToPrint.DefaultPageSettings.Landscape = True
            docToPrint.Print()

        Else
            ' On the OK path the three temp files are kept, and _hideGuides stays True after
            ' printing.
            If dr <> System.Windows.Forms.DialogResult.OK Then
                On Error Resume Next
                ' The spectrum capture and the two ruler files are deleted here.
                Kill(_exportFileName)
                Kill(_pageTitle)
                Kill(_horizontalRulerPath)
            End If
            ' Turning the guides back on and refreshing restores the normal plot once the captures
            ' are discarded.
            _hideGuides = False

            FftPictureBox.Refresh()

        End If

    End Sub
End Class
End Namespace
