' Turns the dialog's range settings into page image data before GeneratePdf is called.
' ValidateRange reads the range text boxes and the checked range option into the trace offsets,
' LineCount, RowTotal, _bytesWritten and the page count. PrepareScan chooses by ScanViewMode
' between building ImageBytes as a B-scan and UppdateWiggle, which reads trace samples from the
' work file and plots them into App.Globals.Bytes02. BeginDraw and BuildStrip copy ImageBytes into
' unmanaged memory, wrap it in a paletted bitmap, turn it so scans run across, draw it onto a new
' bitmap and save that to a temporary file named in _imagePath. All of these share state through
' the form's fields, so the counts ValidateRange sets are the ones the later methods read.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Math

Namespace PelmeLin
Partial Public Class dlgPDF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the offsets, LineCount, RowTotal, _bytesWritten and the page count in _bitsPerPixel
    ''' from the text boxes and the checked option, then calls GeneratePdf; every refused range
    ''' shows a message box and returns without generating.
    ''' </summary>
    Private Sub ValidateRange()
        ' CLng raises an exception when txtFrom does not hold a number, while the later Val reads
        ' turn such text into 0; a negative start is set to 0 and written back to the box.
        _fromPage = CLng(txtFrom.Text)
        If _fromPage < 0 Then
            _fromPage = 0
            txtFrom.Text = CStr(_fromPage)
        End If
        ' A start at or beyond TotalTraceCount shows a warning and generates nothing.
        If _fromPage >= App.Globals.TotalTraceCount Then
            App.StatusMessages.StatusText = App.StringTable.DecodeString(62462)
            App.StatusMessages.Show2()
            MsgBox(App.StatusMessages.Value2, MsgBoxStyle.Exclamation)
        Else
            _offsetSecond = CLng(Val(txtTo.Text))
            LineCount = CInt(_offsetSecond - _fromPage)
            If rbAll.Checked Then
                ' With all pages, the traces per page come from the difference of the two
                ' GeneralSettings tick values, not from the text boxes.
                _columnSpan = App.GeneralSettings.LastOpenTicks - App.GeneralSettings.LastSaveTicks
                LineCount = CInt(_columnSpan)
                ' A wiggle page draws LineCount traces, as the other ranges set it.
                _bytesWritten = LineCount * _multiplier
                ' For all pages, the page count is TotalTraceCount split into LineCount-sized pages and
                ' rounded up; for example, 1000 with 300 gives 4. This count is the progress
                ' maximum.
                _bitsPerPixel = CInt(Ceiling(App.Globals.TotalTraceCount / LineCount))
                _offsetSecond = App.Globals.TotalTraceCount
                _offsetFirst = 0
                RowTotal = App.Globals.TotalTraceCount
            End If
            ' Current page is a single page, and LineCount stays the difference of the two boxes
            ' computed above.
            If rbCurrent.Checked Then _bitsPerPixel = 1
            ' From-to gives one page covering the traces from txtFrom up to the clamped txtTo; an
            ' end below the start is refused with an error box.
            If rbFomTo.Checked Then
                _offsetFirst = CLng(Val(txtFrom.Text))
                If _offsetFirst < 0 Then
                    _offsetFirst = 0
                    txtFrom.Text = App.StringTable.DecodeString(12172)
                End If
                If Val(txtTo.Text) < Val(txtFrom.Text) Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(62477)
                    App.StatusMessages.Show2()
                    MsgBox(App.StatusMessages.Value2, MsgBoxStyle.Critical)
                    Exit Sub
                End If
                ' An end value past TotalTraceCount is pulled back to TotalTraceCount.
                If CDbl(txtTo.Text) > App.Globals.TotalTraceCount Then txtTo.Text = CStr(App.Globals.TotalTraceCount)
                _offsetSecond = CLng(Val(txtTo.Text))
                LineCount = CInt(_offsetSecond - _offsetFirst)
                _bytesWritten = (_offsetSecond - _offsetFirst) * _multiplier
                _bitsPerPixel = 1
            End If
            ' Banner repeats the from-to checks and adds a limit on the span.
            If rbBanner.Checked Then
                _offsetFirst = CLng(Val(txtFrom.Text))
                If _offsetFirst < 0 Then
                    _offsetFirst = 0
                    txtFrom.Text = App.StringTable.DecodeString(12172)
                End If
                If Val(txtTo.Text) < Val(txtFrom.Text) Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(62477)
                    App.StatusMessages.Show2()
                    MsgBox(App.StatusMessages.Value2, MsgBoxStyle.Critical)
                    Exit Sub
                End If
                If CDbl(txtTo.Text) > App.Globals.TotalTraceCount Then txtTo.Text = CStr(App.Globals.TotalTraceCount)
                ' A span over 32767 traces is refused; for example, from 100 to 40000 gives 39900.
                ' The box joins two decoded messages with a third decoded text between them.
                If Val(txtTo.Text) - Val(txtFrom.Text) > 32767 Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(62477)
                    App.StatusMessages.Show2()
                    App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(62492)
                    App.StatusMessages.Show2()
                    App.StatusMessages.LastMessage = App.StatusMessages.Value2
                    MsgBox(App.StatusMessages.PreviousMessage & App.StringTable.DecodeString(62507) & App.StatusMessages.LastMessage, MsgBoxStyle.OkOnly)
                    Exit Sub
                End If
                _offsetSecond = CLng(Val(txtTo.Text))
                _bytesWritten = (_offsetSecond - _offsetFirst) * _multiplier
                LineCount = CInt(_offsetSecond - _offsetFirst)
                _bitsPerPixel = 1
            End If
            ' Set after the options, so for every option RowTotal counts the traces from
            ' _offsetFirst to the end; with all pages _offsetFirst is 0 and this equals
            ' TotalTraceCount.
            RowTotal = App.Globals.TotalTraceCount - _offsetFirst
            ' The progress bar is reset to run from 0 to the page count and left disabled.
            PageProgress.Maximum = _bitsPerPixel
            PageProgress.Minimum = 0
            PageProgress.Value = 0
            PageProgress.Enabled = False
            ' LatLonPrint is only called when ActiveScanForm is a MainForm.
            If TypeOf App.Globals.ActiveScanForm Is MainForm Then
                Dim mainFrm As MainForm = DirectCast(App.Globals.ActiveScanForm, MainForm)
                mainFrm.LatLonPrint()
            End If
            GeneratePdf()
        End If
    End Sub

    ''' <summary>
    ''' Wraps ImageBytes, one row of DisplayHeight bytes per scan, in a paletted bitmap and turns
    ''' it. It draws the result onto a DisplayRows by DisplayWidth - 2 bitmap, shows the turned
    ''' image in picImage and saves the drawn bitmap to a new temporary file.
    ''' </summary>
    Public Sub BeginDraw()
        Dim oBitmap As Bitmap
        Dim oGraphics As Graphics

        'Utdatabilden skapas, samt en Graphics-klass
        oBitmap = New Bitmap(DisplayRows, DisplayWidth - 2)
        oGraphics = Graphics.FromImage(oBitmap)

        ' The Bitmap constructor that takes a scan0 pointer reads pixels from that memory block
        ' instead of from a managed array, so the bytes are copied to unmanaged memory first.
        Dim unmanagedData As IntPtr = AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * ImageBytes.Length)

        Marshal.Copy(ImageBytes, 0, unmanagedData, ImageBytes.Length)

        '--------------------------
        'Bilden roteras och ritas ut p? utskriftsytan.
        '--------------------------

        Dim i As Short
        ' A bitmap built from a pointer needs a stride that is a multiple of 4, so an uneven
        ' DisplayHeight is lowered to the next multiple below it; for example, 503 becomes 500. At
        ' most three steps are ever needed.
        If DisplayHeight / 4 <> Fix(DisplayHeight / 4) Then
            Dim rowLength As Integer = DisplayHeight
            For i = 0 To 10
                DisplayHeight = DisplayHeight - 1
                If DisplayHeight / 4 = Fix(DisplayHeight / 4) Then
                    Exit For
                End If
            Next
            ' The bytes were laid out rowLength to a row, so each row is copied to the shorter
            ' stride, its last samples left out, instead of the rows shearing.
            For row As Integer = 0 To ScanCount - 1
                Marshal.Copy(ImageBytes, row * rowLength, IntPtr.Add(unmanagedData, row * DisplayHeight), DisplayHeight)
            Next
        End If
        'Create the output image based on the height and width of the input image.
        _bitmap = New Bitmap(DisplayHeight, ScanCount, DisplayHeight, _pixelFormat, unmanagedData)
        _bitmap.Palette = App.Globals.Palette01
        _bitmap.RotateFlip(RotateFlipType.Rotate90FlipX)

        _rotatedImage = _bitmap

        ' Drawn one pixel up, so the first row of the turned image falls above the target bitmap.
        oGraphics.DrawImage(_rotatedImage, 0, -1)

        picImage.Image = _rotatedImage

        ' In banner mode the picture box grows to the full image size instead of keeping its
        ' layout size.
        If rbBanner.Checked = True Then
            picImage.SizeMode = PictureBoxSizeMode.AutoSize
            picImage.Refresh()
        End If
        ' GetTempFileName creates an empty file with a unique name, which Save then overwrites;
        ' _imagePath keeps that path.
        _imagePath = My.Computer.FileSystem.GetTempFileName
        _imagePath = My.Computer.FileSystem.GetTempFileName

        oBitmap.Save(_imagePath)

        FreeHGlobal(unmanagedData)

    End Sub

    ''' <summary>
    ''' Does the same wrap, turn, draw and save as BeginDraw, but with RowTotal - 1 scans, so the
    ''' target bitmap is that many pixels wide; for example, RowTotal 1000 gives 999. DisplayHeight
    ''' is used as the stride with no multiple-of-4 adjustment, and picImage is left unchanged.
    ''' </summary>
    Private Sub BuildStrip()
        Dim oBitmap As Bitmap
        Dim oGraphics As Graphics

        _byteCount = RowTotal - 1
        oBitmap = New Bitmap(_byteCount, DisplayWidth - 2)
        oGraphics = Graphics.FromImage(oBitmap)

        Dim unmanagedData As IntPtr = AllocHGlobal(Marshal.SizeOf(GetType(Byte)) * ImageBytes.Length)

        Marshal.Copy(ImageBytes, 0, unmanagedData, ImageBytes.Length)

        'Create the output image based on the height and width of the input image.
        _bitmap = New Bitmap(DisplayHeight, _byteCount, DisplayHeight, _pixelFormat, unmanagedData)
        _bitmap.Palette = App.Globals.Palette01
        _bitmap.RotateFlip(RotateFlipType.Rotate90FlipX)
        _rotatedImage = _bitmap

        oGraphics.DrawImage(_rotatedImage, 0, -1)

        _imagePath = My.Computer.FileSystem.GetTempFileName

        oBitmap.Save(_imagePath)

        FreeHGlobal(unmanagedData)

    End Sub

    Private Sub PrepareScan()
        ' ScanViewMode selects the output: 0 builds a B-scan byte image, 1 draws wiggle traces.
        If App.Globals.ScanViewMode = 0 Then
            ' In B-scan mode each line is one scan, so the image is LineCount scans of LastColumn
            ' - FirstColumn samples; ReDim takes an upper bound, which gives ImageBytes one
            ' element more than _dataSize.
            DisplayRows = LineCount
            ScanCount = LineCount
            DisplayHeight = LastColumn - FirstColumn
            _dataSize = ScanCount * DisplayHeight
            ReDim ImageBytes(_dataSize)
            ' The two tests are complementary, so exactly one builder runs: CreatBscan_Array when
            ' the page holds fewer lines than the traces left from _offsetFirst, and
            ' CreatBscan_Array_Cort otherwise.
            If LineCount < RowTotal Then CreatBscan_Array()
            If LineCount >= RowTotal Then CreatBscan_Array_Cort()
        End If
        If App.Globals.ScanViewMode = 1 Then UppdateWiggle()
    End Sub

    ''' <summary>
    ''' Reads _bytesWritten trace records of Singles from the work file, starting at trace number
    ''' TimingTicks counted from 1. It plots each trace as a wiggle line, with optional lobe fill,
    ''' into App.Globals.Bytes02 by setting the drawn bytes to 128, then calls BeginDrawWiggl.
    ''' </summary>
    Public Sub UppdateWiggle()
        Dim fileHandle_temp As Integer
        Dim arrSize As Long
        Dim startTrace As Long
        Dim startByte As Long
        Dim Pos As Long
        Dim j As Long
        Dim h_temp As Long
        Dim m As Long
        Dim Ystart As Long
        Dim Ysmp As Long = 0
        Dim lastY As Long
        Dim StartY_SkanW As Long
        Dim StartY_SkanW_temp As Short
        Dim ii_temp As Long
        Dim js As Short
        Dim MedDelta_Temp As Single
        Dim Med_mellan As Single

        '-----------------------------------------------------
        ' Dimensionera arrayen _sampleBuffer() och l?s in filen 
        ' till arrayen
        '------------------------------------------------------

        Ystart = App.Globals.WiggleAmplitude + 1
        ' Each trace record holds _channelCount samples plus 4 more Singles, so the buffer holds
        ' _bytesWritten records of _channelCount + 4 values.
        arrSize = _bytesWritten * (_channelCount + 4)
        ReDim _sampleBuffer(arrSize)
        startTrace = App.TimingSettings.TimingTicks - 1
        If startTrace < 0 Then
            startTrace = 0
        End If
        ' The offset is 4 bytes per Single plus 1, because FileGet positions in Binary mode count
        ' from 1; for example, trace 10 with 508 channels starts at 10 * 512 * 4 + 1 = 20481.
        startByte = startTrace * (_channelCount + 4) * 4 + 1

        If startByte <= 0 Then
            startByte = 1
        End If
        fileHandle_temp = FreeFile()
        FileOpen(fileHandle_temp, App.Globals.WorkFilePath, OpenMode.Binary)
        ' If the buffer is larger than the file from startByte on, it is cut down to the number of
        ' whole Singles the file holds from there, minus one for the VB upper bound.
        If _sampleBuffer.Length * 4 > LOF(fileHandle_temp) - startByte + 1 Then
            arrSize = CLng((LOF(fileHandle_temp) - startByte + 1) / 4 - 1)
            _sampleBuffer = New Single(arrSize) {}
        End If
        FileGet(fileHandle_temp, _sampleBuffer, startByte)
        FileClose(fileHandle_temp)

        '***********************************************
        ' Main part of the procedure.
        '***********************************************

        arrSize = (Ystart * 2 + (_bytesWritten - 1) * App.Globals.WiggleTraceSpacing + 1) * (LastColumn - FirstColumn)
        ReDim App.Globals.Bytes02(arrSize)
        If _isBanner = False Then
            _offsetValue = Ystart * 2 + (_bytesWritten - 1) * App.Globals.WiggleTraceSpacing + 1
        Else

            _offsetValue = CLng(_marginTop * _multiplier)

        End If

        lastY = App.Globals.WiggleAmplitude + 1
        ' The threshold is AmplitudeMax reduced by WiggleFillThreshold percent; for example, 2000 with 25 gives
        ' 1500.
        Med_mellan = App.Globals.AmplitudeMax * (100 - App.Globals.WiggleFillThreshold) / 100
        ' From here the progress bar counts traces instead of pages.
        PageProgress.Maximum = CInt(_bytesWritten)
        PageProgress.Minimum = 0
        PageProgress.Value = 0
        For j = 0 To _bytesWritten - 1
            ' lastY restarts at the trace centre, so the line to the first sample is drawn from
            ' the centre.
            lastY = Ystart + j * App.Globals.WiggleTraceSpacing
            PageProgress.Value = CInt(j)
            For h_temp = FirstColumn To LastColumn - 1
                Ysmp = Ystart + j * App.Globals.WiggleTraceSpacing
                ' Pos indexes sample h_temp inside record j. When it reaches the buffer's upper
                ' bound, as it does when the file held fewer records, the rest of this trace is
                ' skipped.
                Pos = (_channelCount + 4) * j + h_temp
                If Pos >= UBound(_sampleBuffer) Then
                    Exit For
                End If
                ' Scales the sample so that AmplitudeMax maps to 2 * WiggleAmplitude + 1 rows; for
                ' example, amplitude 20, AmplitudeMax 2000 and a sample of 1000 give 20.5.
                MedDelta_Temp = _sampleBuffer(Pos) * (2 * App.Globals.WiggleAmplitude + 1) / App.Globals.AmplitudeMax
                'Positiv del
                If App.Globals.WiggleFillMode = 1 Then
                    ' Fill mode 1 shades positive lobes. js is the threshold in the same scaled
                    ' rows; for example, a threshold of 500 with amplitude 20 and AmplitudeMax
                    ' 2000 gives 10. Rows from Ysmp + js up to the deflection are then set.
                    js = CShort(Fix(Med_mellan) * (2 * App.Globals.WiggleAmplitude + 1) / App.Globals.AmplitudeMax)
                    If js < MedDelta_Temp Then
                        For m = js To MedDelta_Temp
                            StartY_SkanW_temp = CShort(Ysmp + m)
                            ' Filled rows are clamped to within WiggleAmplitude rows of the trace centre
                            ' Ysmp.
                            If StartY_SkanW_temp > Ysmp + App.Globals.WiggleAmplitude Then
                                StartY_SkanW_temp = CShort(Ysmp + App.Globals.WiggleAmplitude)
                            End If
                            If StartY_SkanW_temp < Ysmp - App.Globals.WiggleAmplitude Then
                                StartY_SkanW_temp = CShort(Ysmp - App.Globals.WiggleAmplitude)
                            End If

                            ' Bytes02 is stored row by row, each row LastColumn - FirstColumn
                            ' bytes, with rows numbered from 1, hence the - 1.
                            ii_temp = (StartY_SkanW_temp - 1) * (LastColumn - FirstColumn) + h_temp
                            App.Globals.Bytes02(ii_temp) = 128
                        Next
                    End If
                End If

                If App.Globals.WiggleFillMode = 2 Then
                    ' Fill mode 2 mirrors this for negative lobes: js is the negated threshold,
                    ' and rows from the deflection up to Ysmp + js are set when the sample falls
                    ' below it.
                    js = CShort(-(Fix(Med_mellan) * (2 * App.Globals.WiggleAmplitude + 1)) / App.Globals.AmplitudeMax)

                    If js > MedDelta_Temp Then
                        For m = MedDelta_Temp To js
                            StartY_SkanW_temp = CShort(Ysmp + m)
                            If StartY_SkanW_temp > Ysmp + App.Globals.WiggleAmplitude Then
                                StartY_SkanW_temp = CShort(Ysmp + App.Globals.WiggleAmplitude)
                            End If
                            If StartY_SkanW_temp < Ysmp - App.Globals.WiggleAmplitude Then
                                StartY_SkanW_temp = CShort(Ysmp - App.Globals.WiggleAmplitude)
                            End If
                            ii_temp = (StartY_SkanW_temp - 1) * (LastColumn - FirstColumn) + h_temp
                            App.Globals.Bytes02(ii_temp) = 128
                        Next
                    End If
                End If

                ' The trace point is the centre plus the deflection rounded up, kept within the
                ' same band as the fill.
                StartY_SkanW = CLng(Ysmp + Ceiling(MedDelta_Temp))
                If StartY_SkanW > Ysmp + App.Globals.WiggleAmplitude Then
                    StartY_SkanW = Ysmp + App.Globals.WiggleAmplitude
                End If
                If StartY_SkanW < Ysmp - App.Globals.WiggleAmplitude Then
                    StartY_SkanW = Ysmp - App.Globals.WiggleAmplitude
                End If
                ' Rows between the previous sample's point and this one are also set, so
                ' consecutive samples form an unbroken line instead of separate dots.
                If StartY_SkanW > lastY Then
                    For m = lastY To StartY_SkanW - 1
                        ii_temp = (m - 1) * (LastColumn - FirstColumn) + h_temp
                        App.Globals.Bytes02(ii_temp) = 128
                    Next
                End If
                If StartY_SkanW < lastY Then
                    For m = StartY_SkanW To lastY
                        ii_temp = (m - 1) * (LastColumn - FirstColumn) + h_temp
                        App.Globals.Bytes02(ii_temp) = 128
                    Next
                End If

                ii_temp = (StartY_SkanW - 1) * (LastColumn - FirstColumn) + h_temp

                App.Globals.Bytes02(ii_temp) = 128
                lastY = StartY_SkanW

            Next
        Next

        BeginDrawWiggl()


        FileClose(fileHandle_temp)


    End Sub

End Class

End Namespace
