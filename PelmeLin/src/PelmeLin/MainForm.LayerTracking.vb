' Captures what the form shows, or one of two waterfall/B-scan picture boxes, into an image file
' and opens it in a ShowImage child of MDIParent1; it also follows a layer through traces read
' from a binary temp file. GetImage takes its bitmap from CapturePanelBitmap, which copies the
' screen pixels of the form, while GetImageBscan draws a picture box into a bitmap. GetLayer walks
' the traces and moves a search window from trace to trace around the last peak found. For each
' trace it stores the peak's sample index and amplitude in RuntimeOptions, then may scroll the
' view and calls HS_Change.
Imports System.Drawing.Imaging
Imports System.IO.Ports
Imports System.IO
Imports System.Math
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win
Imports ICSharpCode.SharpZipLib.Core
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Saves the captured panel either to ImageSavePath, using the chosen format, and opens it in a
    ''' viewer, or only to a temporary BMP for printing.
    ''' </summary>
    Public Sub GetImage()
        Dim hImg2 As Bitmap

        ' The bitmap holds the screen pixels of the form, so anything drawn over it at this moment
        ' is captured too.
        hImg2 = Me.CapturePanelBitmap
        Dim FileNameStrBMP As String
        ' With CaptureForPrint set, the capture goes to a temp BMP whose path is kept in PrintCapturePath, and no
        ' viewer window opens.
        If EncoderState.CaptureForPrint = False Then
            FileNameStrBMP = EncoderState.ImageSavePath
        Else
            FileNameStrBMP = My.Computer.FileSystem.GetTempFileName
            hImg2.Save(FileNameStrBMP, Imaging.ImageFormat.Bmp)
            EncoderState.PrintCapturePath = FileNameStrBMP

        End If

        ' ImageExportFormat selects the format: 0 BMP, 1 GIF, 2 PNG, 3 JPEG, 4 TIFF. Any other value saves
        ' nothing, but the viewer still opens.
        If EncoderState.CaptureForPrint = False Then
            If EncoderState.ImageExportFormat = 0 Then hImg2.Save(FileNameStrBMP, Imaging.ImageFormat.Bmp)
            If EncoderState.ImageExportFormat = 1 Then hImg2.Save(FileNameStrBMP, Imaging.ImageFormat.Gif)
            If EncoderState.ImageExportFormat = 2 Then hImg2.Save(FileNameStrBMP, Imaging.ImageFormat.Png)
            If EncoderState.ImageExportFormat = 3 Then hImg2.Save(FileNameStrBMP, Imaging.ImageFormat.Jpeg)
            If EncoderState.ImageExportFormat = 4 Then hImg2.Save(FileNameStrBMP, Imaging.ImageFormat.Tiff)

            Beep()
            ' With ShowGrid the file tree is refreshed and the viewer gets only the file name;
            ' otherwise the full path is passed through ShownImagePath.
            If TextSettings.ShowGrid = True Then
                My.Forms.MDIParent1.CallNodes()
                My.Forms.MDIParent1.treeFiles.Refresh()
                TextSettings.DisplayFontName = My.Computer.FileSystem.GetName(FileNameStrBMP)
                ' The count is reset to 1 on every capture and becomes the new window's Tag.
                EncoderState.OpenViewCount = 1
                EncoderState.LastOpenedChildForm = New ShowImage
                EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
                EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
                EncoderState.LastOpenedChildForm.Text = TextSettings.DisplayFontName
                EncoderState.LastOpenedChildForm.Show()
            Else
                EncoderState.ShownImagePath = FileNameStrBMP
                EncoderState.OpenViewCount = 1
                EncoderState.LastOpenedChildForm = New ShowImage
                EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
                EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
                EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(FileNameStrBMP)
                EncoderState.LastOpenedChildForm.Show()
            End If
        End If

        ' The viewer is given a path, not this bitmap, so it can be disposed in both branches once
        ' saving is done.
        hImg2.Dispose()
    End Sub

    ''' <summary>
    ''' Exports the visible B-scan view to ImageSavePath and opens it the same way GetImage does. It
    ''' has no print path.
    ''' </summary>
    Public Sub GetImageBscan()
        Dim hImg2 As Bitmap

        ' In "Flatten" mode picWattefall is the view shown, so it is the one exported; otherwise
        ' picBscan_Zoom is exported.
        If lblZoom.Text = "Flatten" Then
            hImg2 = New Bitmap(picWattefall.Width, picWattefall.Height)
            picWattefall.DrawToBitmap(hImg2, New Rectangle(0, 0, hImg2.Width, hImg2.Height))
        Else
            hImg2 = New Bitmap(picBscan_Zoom.Width, picBscan_Zoom.Height)
            picBscan_Zoom.DrawToBitmap(hImg2, New Rectangle(0, 0, hImg2.Width, hImg2.Height))
        End If

        ' Uses the same format codes as GetImage.
        If EncoderState.ImageExportFormat = 0 Then hImg2.Save(EncoderState.ImageSavePath, ImageFormat.Bmp)
        If EncoderState.ImageExportFormat = 1 Then hImg2.Save(EncoderState.ImageSavePath, ImageFormat.Gif)
        If EncoderState.ImageExportFormat = 2 Then hImg2.Save(EncoderState.ImageSavePath, ImageFormat.Png)
        If EncoderState.ImageExportFormat = 3 Then hImg2.Save(EncoderState.ImageSavePath, ImageFormat.Jpeg)
        If EncoderState.ImageExportFormat = 4 Then hImg2.Save(EncoderState.ImageSavePath, ImageFormat.Tiff)

        Beep()
        If TextSettings.ShowGrid = True Then
            My.Forms.MDIParent1.CallNodes()
            My.Forms.MDIParent1.treeFiles.Refresh()
            TextSettings.DisplayFontName = My.Computer.FileSystem.GetName(EncoderState.ImageSavePath)
            EncoderState.OpenViewCount = 1
            EncoderState.LastOpenedChildForm = New ShowImage
            EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
            EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
            EncoderState.LastOpenedChildForm.Text = TextSettings.DisplayFontName
            EncoderState.LastOpenedChildForm.Show()
        Else
            EncoderState.ShownImagePath = EncoderState.ImageSavePath
            EncoderState.OpenViewCount = 1
            EncoderState.LastOpenedChildForm = New ShowImage
            EncoderState.LastOpenedChildForm.MdiParent = My.Forms.MDIParent1
            EncoderState.LastOpenedChildForm.Tag = EncoderState.OpenViewCount
            EncoderState.LastOpenedChildForm.Text = My.Computer.FileSystem.GetName(EncoderState.ImageSavePath)
            EncoderState.LastOpenedChildForm.Show()
        End If
    End Sub

    ''' <summary>
    ''' Copies a Panel1-sized block of the form's on-screen pixels into a new bitmap and returns it.
    ''' The caller owns the bitmap and must dispose it.
    ''' </summary>
    Private Function CapturePanelBitmap() As Bitmap
        Dim g As Graphics = Me.CreateGraphics

        ' BitBlt reads what is on screen, so the form is raised and the active scroll bar and the
        ' parent's file menu are hidden so they don't appear in the copy.
        Me.BringToFront()
        If Not _isDrawing Then HorizontalScroll.Visible = False
        If _isDrawing Then HS_Wigg.Visible = False
        My.Forms.MDIParent1.FileMenu.Visible = False
        ' Passing g gives the bitmap the screen's resolution.
        Dim hImg As New Bitmap(SplitContainer1.Panel1.Width, SplitContainer1.Panel1.Height, g)
        Dim gp As Graphics = Graphics.FromImage(hImg)
        Dim dc1 As IntPtr = gp.GetHdc
        Dim dc2 As IntPtr = g.GetHdc

        ' The copy starts at the form's client origin (0,0), not at Panel1's own offset.
        Dim b As Boolean = BitBlt(dc1, 0, 0, SplitContainer1.Panel1.Width, SplitContainer1.Panel1.Height, dc2, 0, 0, SrcCopyRop)

        ' Each device context is released before its Graphics is disposed.
        g.ReleaseHdc(dc2)
        gp.ReleaseHdc(dc1)
        gp.Dispose()
        g.Dispose()

        ' Each bar is shown again only if it is enabled, so a bar that was hidden because it was
        ' disabled stays hidden.
        If Not _isDrawing Then If HorizontalScroll.Enabled Then HorizontalScroll.Visible = True
        If _isDrawing Then If HS_Wigg.Enabled Then HS_Wigg.Visible = True
        My.Forms.MDIParent1.FileMenu.Visible = True
        Return hImg
    End Function

    Private Sub picWattefall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picWattefall.Click
    End Sub

    ''' <summary>
    ''' Follows one layer across traces by searching a window of ±Threshold samples around the
    ''' previous peak. It records, per trace, the peak index in Matrix and its amplitude in Grid,
    ''' both on row RuntimeOptions.Height.
    ''' </summary>
    Public Sub GetLayer()
        ' Static locals are sized once, on the first call, from the trace count at that time.
        Static _cachedSamplesA(EncoderState.TotalTraceCount) As Double
        Static _cachedSamplesB(EncoderState.TotalTraceCount) As Double
        Dim i As Long
        Dim j As Long
        Dim bufferPosL As Long
        Dim rw As Long
        Dim posit2 As Long
        Dim maxCh As Single
        Dim iStart As Int16
        Dim iStop As Int16
        Dim fileNumber As Integer     ' file number for reading
        Dim posit As Long
        Dim lenPointSize As Integer
        Dim tempA As Long
        Dim PosViewStart As Long
        Dim newPosition As Long
        Dim maxLocation As Int16
        Dim fileNumber2 As Integer
        Dim st As Long
        Dim en As Long
        Dim max As Integer
        Dim itemp As Integer
        Dim LayerRealPxl As Long
        Dim OldBoltValue As Long
        Dim ii As Long
        Dim bitLen As Int16

        fileNumber = FreeFile()
        posit = 1
        ' Each trace record is (_sampleCount + 4) four-byte values. With _sampleCount 512 a record
        ' is 2064 bytes, and trace 3 starts at byte 3 * 2064 + 1 = 6193, because FileGet positions
        ' start at 1.
        lenPointSize = (_sampleCount + 4) * 4

        ' With Long16 10000, _windowSize 500 and scroll value 40, the view starts at 40 * 20 =
        ' 800.
        If _sampleCount3 < _windowSize Then
            newPosition = 1
            PosViewStart = 0
        Else
            newPosition = HorizontalScroll.Value
            PosViewStart = newPosition * (EncoderState.Long16 / _windowSize)
        End If

        tempA = EncoderState.TotalTraceCount

        ' From here on a runtime error skips the failing statement and execution continues,
        ' including inside the trace loop.
        On Error Resume Next
        My.Forms.MDIParent1.GetSelectedLayer_Index()
        _tempFilePath = lblTempF.Text

        ' The byte offset of the record after ElapsedSamples, clamped to 1 at minimum.
        EncoderState.Long12 = SignalBuffers.ElapsedSamples * lenPointSize + 1
        If EncoderState.Long12 <= 0 Then EncoderState.Long12 = 1

        RuntimeOptions.Index = 1
        RuntimeOptions.Capacity = 300

        ReDim RuntimeOptions.Ticks(EncoderState.TotalTraceCount)
        rw = RuntimeOptions.Elapsed + 1

        RuntimeOptions.MaxItems = _windowSize - RuntimeOptions.Elapsed - 1

        ' Tracking starts from the channel position the last run left in _channelHead.
        maxLocation = _channelHead
        _channelTail = _channelHead
        bufferPosL = EncoderState.SampleCount
        ReDim EncoderState.Factors03(bufferPosL)
        maxCh = _currentValue2
        Dim j1 As Int16 = 0

        ' Mode 1 follows only Timestamp more traces after the last one done, capped at TotalTraceCount, and
        ' advances Elapsed. Mode 0 runs to the last trace and leaves Elapsed unchanged.
        If RuntimeOptions.Mode = 1 Then
            ' With Elapsed 99 and Timestamp 50 the run covers traces 100 to 150, and Elapsed
            ' becomes 150 for the next call.
            st = RuntimeOptions.Elapsed + 1
            If st < 1 Then st = 1
            en = st + RuntimeOptions.Timestamp
            If en > EncoderState.TotalTraceCount Then en = EncoderState.TotalTraceCount
            RuntimeOptions.Elapsed = en
        End If

        If RuntimeOptions.Mode = 0 Then
            st = RuntimeOptions.Elapsed + 1
            If st < 1 Then st = 1
            en = EncoderState.TotalTraceCount
        End If

        ' begin of reading all new Layers Informations
        My.Forms.MDIParent1.ProgressBar2.Visible = True
        ' The bar rises by one per trace, so a full run from trace 1 never goes past this maximum.
        My.Forms.MDIParent1.ProgressBar2.Maximum = EncoderState.TotalTraceCount + 2
        My.Forms.MDIParent1.ProgressBar2.Minimum = 0
        My.Forms.MDIParent1.ProgressBar2.Value = 0
        fileNumber2 = FreeFile()

        FileOpen(fileNumber2, _tempFilePath, OpenMode.Binary)
        ii = 0
        bitLen = 4
        Dim ExitForBollt As Boolean = False
        For i = st To en
            If i = 0 Then i = 1
            Application.DoEvents()
            RuntimeOptions.Hold = i
            ' The check follows DoEvents, so a Running flag set while pending messages were
            ' handled stops the loop before this trace is read.
            If RuntimeOptions.Running Then Exit For
            My.Forms.MDIParent1.ProgressBar2.Value = My.Forms.MDIParent1.ProgressBar2.Value + 1
            posit2 = i * lenPointSize + 1
            ' Reads Factors03 from the record of trace i; the array's length decides how much is
            ' read.
            FileGet(fileNumber2, EncoderState.Factors03, posit2, False, False)
            ' A non-negative _currentValue2 follows the largest sample; a negative one follows the
            ' smallest.
            If _currentValue2 >= 0 Then
                max = -32768
                iStart = maxLocation - RuntimeOptions.Threshold
                ' A window start below zero is moved to 3.
                If iStart < 0 Then iStart = 3
                iStop = maxLocation + RuntimeOptions.Threshold
                If iStop >= _sampleCount Then iStop = _sampleCount - 1
                ' With maxLocation 120 and Threshold 10, samples 110 to 130 are searched. The
                ' strict comparison keeps the first index that holds the extreme value. If no
                ' sample beats the starting bound, itemp keeps its value from before.
                For j = iStart To iStop
                    Application.DoEvents()
                    If EncoderState.Factors03(j) > max Then
                        max = EncoderState.Factors03(j)
                        itemp = j
                    End If
                Next j
                ' The next trace is searched around this peak, which is how the window follows the
                ' layer.
                maxLocation = itemp

                ' Stored positions carry the MinIndex offset, and the amplitude is read at that
                ' offset index.
                _channelHead = maxLocation + MinIndex
                RuntimeOptions.Matrix(RuntimeOptions.Height, i) = maxLocation + MinIndex
                OldBoltValue = maxLocation + MinIndex
                RuntimeOptions.Grid(RuntimeOptions.Height, i) = EncoderState.Factors03(OldBoltValue)
                LayerRealPxl = i
            End If

            If _currentValue2 < 0 Then
                max = 32768
                iStart = maxLocation - RuntimeOptions.Threshold
                If iStart < 0 Then iStart = 3
                iStop = maxLocation + RuntimeOptions.Threshold
                If iStop >= _sampleCount Then iStop = _sampleCount - 1
                For j = iStart To iStop
                    Application.DoEvents()
                    If EncoderState.Factors03(j) < max Then
                        max = EncoderState.Factors03(j)
                        itemp = j
                    End If
                Next j
                maxLocation = itemp

                RuntimeOptions.Matrix(RuntimeOptions.Height, i) = maxLocation + MinIndex
                _channelHead = maxLocation + MinIndex
                OldBoltValue = maxLocation + MinIndex
                RuntimeOptions.Grid(RuntimeOptions.Height, i) = EncoderState.Factors03(OldBoltValue)
                LayerRealPxl = i
            End If

            ' Latency and Period keep the last trace handled and its channel position.
            RuntimeOptions.Latency = RuntimeOptions.Hold
            RuntimeOptions.Period = _channelHead
        Next i
        FileClose(fileNumber2)
        ' Column 0 is set to 0 after every run.
        RuntimeOptions.Matrix(RuntimeOptions.Height, 0) = 0

        picWattefall.Refresh()

        ' itemp stays 0 only if no peak was found in this call or any earlier one.
        If itemp > 0 Then

            If newPosition >= 0 Then
                If RuntimeOptions.Mode = 1 Then
                    PosViewStart = newPosition * (EncoderState.Long16 / _windowSize)
                    ' Scrolling is done only once Hold passes the middle of the view. With
                    ' _windowSize 500 and PosViewStart 800, Hold 1100 is past 1050, so the value
                    ' becomes 850, capped at Maximum.
                    If RuntimeOptions.Hold >= PosViewStart + _windowSize / 2 Then
                        If RuntimeOptions.Hold - _windowSize / 2 >= HorizontalScroll.Maximum Then
                            HorizontalScroll.Value = HorizontalScroll.Maximum
                        Else
                            HorizontalScroll.Value = RuntimeOptions.Hold - _windowSize / 2
                        End If
                        HS_Change()
                    End If
                End If
            End If
        End If
        ' The find button comes back and the stop button and progress bar are hidden, whether the
        ' loop finished or was stopped.
        My.Forms.MDIParent1.cmdFindL.Visible = True
        My.Forms.MDIParent1.btnStop.Visible = False
        My.Forms.MDIParent1.ProgressBar2.Visible = False
        My.Forms.MDIParent1.ProgressBar2.Value = 0
    End Sub

    Private Sub IgnoreClickEvent(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' Recording ends when the pointer leaves the waterfall box.
    ''' </summary>
    Private Sub StopRecordingOnMouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles picWattefall.MouseLeave
        _isRecording = False
        Application.DoEvents()

    End Sub


End Class
End Namespace
