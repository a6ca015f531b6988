' Drives the gain-editing view: it applies typed gain set points, steps between traces, resets the
' scale range, paints the vertical ruler, and reads and conditions the echo samples. An edit to a
' gain point stores the parsed value in Factors10, rebuilds _ascanData, and copies it to
' _ascanBackup. It then fills _gainValues through BuildGainTable or ComputeGainCurve and writes
' backup times gain back into _ascanData before repainting. _upperLimit and _lowerLimit, set by
' ResetScanSettings, are shared by the y mapping and the ruler. LoadScanData fills _echoWeights,
' which NormalizeScanData then adjusts in place.
Imports System.Math

Namespace PelmeLin
Partial Public Class dlgGain
    Inherits Form

    ''' <summary>
    ''' Edits to GainPoint7 go to Factors10 index 6. On Error GoTo L0 means a failed CShort or CSng
    ''' conversion, such as empty or non-numeric text, silently skips every later step. _isLoading
    ''' keeps the work from running while the form fills its fields.
    ''' </summary>
    Private Sub ApplyGainPoint6(ByVal sender As Object, ByVal e As EventArgs) Handles GainPoint7.TextChanged
        On Error GoTo L0
        GainPoint7.BackColor = Color.White
        If Not _isLoading Then
            ' The point count is re-read on every edit so that the y-position loop below covers
            ' the number currently chosen in cmbGainPoints.
            App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)
            Dim pointIndex As Short = 6
            Dim i As Short
            Dim inputText As String = GainPoint7.Text
            _currentText = inputText
            ' _currentText keeps the raw text unless one of the two UsesDecimalComma branches
            ' rewrites the separator, and CSng then parses that text.
            If Not App.Globals.UsesDecimalComma Then
                If inputText.Contains(App.StringTable.DecodeString(4852)) Then
                    _currentText = inputText.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
                End If
            End If
            If App.Globals.UsesDecimalComma Then
                If inputText.Contains(App.StringTable.DecodeString(6080)) Then
                    _currentText = inputText.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
                End If
            End If
            App.Globals.Factors10(pointIndex) = CSng(_currentText)
            ' The backup is taken right after CreatAscan_Array, so the gain multiplies that copy
            ' each time rather than scaling the already-scaled _ascanData again. The backup has
            ' SampleCount+1 slots, but only SampleCount samples are copied.
            CreatAscan_Array()
            ReDim _ascanBackup(CInt(App.Globals.SampleCount))
            Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)
            ' Either of the two named functions routes to BuildGainTable, and any other selection
            ' uses ComputeGainCurve; the multiply loop reads _gainValues afterwards.
            If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
                BuildGainTable()
            Else
                ComputeGainCurve()
            End If
            Dim j As Integer
            Dim value As Single
            For i = 0 To App.Globals.GainSetPointCount - 1
                ' Factors map linearly so that _lowerLimit lands at the bottom (Height) and
                ' _upperLimit at the top (0). With limits -20..20 and height 200, factor 10 gives
                ' 200 - 30*200/40 = 50.
                _ascanYPositions(i) = picAscan.Height - (App.Globals.Factors10(i) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
            Next
            For j = 0 To CInt(App.Globals.SampleCount - 1)
                ' Sample j takes gain entry j+1, so _gainValues needs SampleCount+1 entries, which the
                ' ReDim in ResetScanSettings provides.
                value = _ascanBackup(j) * _gainValues(j + 1)
                _ascanData(j) = value
            Next
            picAscan.Refresh()
        End If
L0:
    End Sub

    ''' <summary>
    ''' Does the same as the handler above, but for GainPoint8, storing into Factors10 index 7.
    ''' </summary>
    Private Sub ApplyGainPoint7(ByVal sender As Object, ByVal e As EventArgs) Handles GainPoint8.TextChanged
        On Error GoTo L0
        GainPoint8.BackColor = Color.White
        If Not _isLoading Then
            App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)
            Dim pointIndex As Short = 7
            Dim i As Short
            Dim inputText As String = GainPoint8.Text
            _currentText = inputText
            If Not App.Globals.UsesDecimalComma Then
                If inputText.Contains(App.StringTable.DecodeString(4852)) Then
                    _currentText = inputText.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
                End If
            End If
            If App.Globals.UsesDecimalComma Then
                If inputText.Contains(App.StringTable.DecodeString(6080)) Then
                    _currentText = inputText.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
                End If
            End If
            App.Globals.Factors10(pointIndex) = CSng(_currentText)
            CreatAscan_Array()
            ReDim _ascanBackup(CInt(App.Globals.SampleCount))
            Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)
            If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
                BuildGainTable()
            Else
                ComputeGainCurve()
            End If
            Dim j As Integer
            Dim value As Single
            For i = 0 To App.Globals.GainSetPointCount - 1
                _ascanYPositions(i) = picAscan.Height - (App.Globals.Factors10(i) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
            Next
            For j = 0 To CInt(App.Globals.SampleCount - 1)
                value = _ascanBackup(j) * _gainValues(j + 1)
                _ascanData(j) = value
            Next
            picAscan.Refresh()
        End If
L0:
    End Sub

    Private Sub StepTraceForward(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        ' The label shows nextTrace before the bound check; Long22 only moves while nextTrace is
        ' at most TotalTraceCount.
        Dim nextTrace As Long = App.Globals.Long22 + 1
        lblTrace.Text = CStr(nextTrace)
        If Not (nextTrace > App.Globals.TotalTraceCount) Then
            App.Globals.Long22 = nextTrace
            ' In average mode the trace is reloaded through LoadAscanData instead of
            ' CreatAscan_Array, with no explicit refresh here.
            If cmbFunction.Text <> _averageModeName Then
                CreatAscan_Array()
                picAscan.Refresh()
            End If
            If cmbFunction.Text = _averageModeName Then
                App.Globals.Long22 = nextTrace
                LoadAscanData()
            End If
        End If
    End Sub

    Private Sub StepTraceBack(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Dim previousTrace As Long = App.Globals.Long22 - 1
        ' Stepping back from trace 0 shows 1 on the label while Long22 stays at 0; otherwise the
        ' label and Long22 both move down by one.
        lblTrace.Text = CStr(previousTrace)
        If previousTrace < 0 Then lblTrace.Text = CStr(1)
        If Not (previousTrace < 0) Then
            If cmbFunction.Text <> _averageModeName Then
                App.Globals.Long22 = previousTrace
                CreatAscan_Array()
                picAscan.Refresh()
            End If
            If cmbFunction.Text = _averageModeName Then
                App.Globals.Long22 = previousTrace
                LoadAscanData()
            End If
        End If
    End Sub

    Private Sub NoOpHandler1(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub NoOpHandler2(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub ComboBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.Click
    End Sub

    Private Sub ResetScanSettings(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Val reads the leading number of the combo text, and the range becomes symmetric, such as
        ' 20 giving -20..20.
        App.Globals.Short72 = CShort(Val(ComboBox1.Text))
        _upperLimit = App.Globals.Short72
        _lowerLimit = CShort(App.Globals.Short72 * -1)
        App.Globals.Flag48 = True
        ' Unlike ReDim Preserve, this ReDim clears the array, so after the loop below only entries
        ' 0 to 9 hold 1 and the rest hold 0 until they are filled again.
        ReDim _gainValues(CInt(App.Globals.SampleCount))
        _isEditing = False
        ' The upper limit is scaled onto _baselineY; for example, a baseline of 100 with a limit
        ' of 20 gives 5 per unit.
        _dataScale = _baselineY / _upperLimit
        Dim i As Short
        Dim windowSize As Single = App.Globals.TimeRangeNs / 3.0F
        txtWS.Text = Format(windowSize, App.StringTable.DecodeString(24662))
        ' SampleCount 512 gives a window of 51 and a _gainIndex of 10, from 512/51 floored.
        _peakWindowSize = CInt(App.Globals.SampleCount / 10)
        _gainIndex = CShort(Math.Floor(App.Globals.SampleCount / _peakWindowSize))
        ' _stepValues gets _gainIndex+1 slots, _gainSamples gets SampleCount slots, and
        ' _peakIndices gets _gainIndex+2 slots.
        ReDim _stepValues(_gainIndex)
        _frameCount = CInt(App.Globals.SampleCount - 1)
        ReDim _gainSamples(_frameCount)
        Dim peakCount As Long = _gainIndex + 1
        ReDim _peakIndices(CInt(peakCount))
        _cancelRequested = False
        For i = 0 To 9
            _gainValues(i) = 1
        Next
        CreatAscan_Array()
        picAscan.Refresh()
        picRRuler.Refresh()
        picGRuller.Refresh()
        ' GroupBox2 is moved onto GroupBox3's position so that it takes that box's place on the
        ' form.
        GroupBox2.Top = GroupBox3.Top
        GroupBox2.Left = GroupBox3.Left
        Button5.Enabled = False
        InitializeGainView()
    End Sub

    Private Sub PaintGainRuler(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picRRuler.Paint
        Dim g As Graphics = e.Graphics
        Dim val_Track As Single
        Dim i, Partition As Short
        Dim X, Y As Single
        ' The fonts, pen and brush are created on each paint and disposed at the end.
        ' _rulerStringFormat is kept in a field, and the previous instance is disposed before it
        ' is replaced.
        Dim myFont As New Font("Arial", 8, _rulerFontStyle)
        Dim redPen As New Pen(Color.Red, 1)
        Dim redBrush As New SolidBrush(Color.Red)
        If _rulerStringFormat IsNot Nothing Then _rulerStringFormat.Dispose()
        _rulerStringFormat = New StringFormat()
        Dim Wthu As Single
        Dim strs() As String
        ' There is one major division per 10 units of the range, with at least 1; limits -20..20
        ' give 4.
        Partition = CShort((_upperLimit - _lowerLimit) / 10)
        If Partition <= 0 Then
            Partition = 1
        End If
        ReDim _fitCurve(Partition)
        Dim Distance As Single
        ' The divisions share the height minus 17 pixels; a height of 217 with 4 partitions gives
        ' 50 pixels each, and DeltaY is 5 pixels.
        Distance = CSng(((picRRuler.Height - 1) - 16) / Partition)

        Dim DeltaY As Single
        DeltaY = CSng(Distance / 10)
        strs = Split("(m)", App.StringTable.DecodeString(6080))
        _rulerStringFormat.Alignment = StringAlignment.Center
        _rulerStringFormat.LineAlignment = StringAlignment.Center
        Wthu = 0
        Dim nullvTrack As Short
        nullvTrack = _upperLimit
        Dim j As Short
        ' Partition+1 major ticks are drawn at Distance*i plus _rulerMargin, and _fitCurve(i)
        ' records each tick's offset without the margin.
        For i = 0 To Partition
            'Draw Short Line (bignote)
            val_Track = Distance * i + _rulerMargin
            _fitCurve(i) = val_Track - _rulerMargin
            g.DrawLine(redPen, Wthu, val_Track, Wthu + 10, val_Track)

            ' Labels count down by 10 from _upperLimit. With -20..20 they read 20, 10, 0, -10,
            ' -20, and the zero label's index (2) is stored in _selectedFunction.
            Y = nullvTrack - (i * 10)
            If Y = 0 Then
                _selectedFunction = i
            End If
            _labelBounds = New Rectangle(0, CInt(val_Track - 10), 50, 20)
            e.Graphics.DrawString(CStr(Y), myFont, redBrush, _labelBounds, _rulerStringFormat)
            ' Draw Short Line Extend ( smallnote)
            X = val_Track + DeltaY * 5
            If X <= (picRRuler.Height - 8) Then g.DrawLine(redPen, Wthu, X, Wthu + 5, X)

            ' Three-pixel tenth ticks, skipping the fifth, are drawn only while _upperLimit is 40
            ' or less.
            If _upperLimit <= 40 Then
                For j = 1 To 4 'Draw 1,2,3,4
                    X = DeltaY * j + val_Track
                    If X <= (picRRuler.Height - 8) Then g.DrawLine(redPen, Wthu, X, Wthu + 3, X)
                Next
                For j = 6 To 10 'Draw 6,7,8,9,10
                    X = DeltaY * j + val_Track
                    If X <= (picRRuler.Height - 8) Then g.DrawLine(redPen, Wthu, X, Wthu + 3, X)
                Next
            End If
        Next i
        'WRITE CAP
        Dim sfm As StringFormat = New StringFormat
        Dim font1 As Font = New Font("Arial", 8)
        sfm.FormatFlags = StringFormatFlags.DirectionVertical
        Dim vposx, vposy As Single
        Dim strCap As String
        ' The caption is drawn vertically near the right edge, starting 29 pixels above
        ' mid-height.
        vposy = picRRuler.Height / 2 - 29
        vposx = picRRuler.Width - 16
        strCap = "Khoảng cách (m)"
        e.Graphics.DrawString(strCap, font1, redBrush, vposx, vposy, sfm)
        sfm.Dispose()
        font1.Dispose()
        redBrush.Dispose()
        redPen.Dispose()
        myFont.Dispose()
        e.Dispose()
    End Sub

    ''' <summary>
    ''' Reads each fixed-size record from WorkFilePath, finds an end point, and stores an amplitude
    ''' value per record in _traceAverages; the mean of these values goes to _sampleTime.
    ''' </summary>
    Private Sub LoadScanData()
        Dim AceHas As Long = 0
        Dim midpoint As Single
        Dim accumulateAmplitue As Long
        Dim sumIndex As Long = App.Globals.SampleCount + 3
        ' The array holds SampleCount+4 elements, matching the element count of one record,
        ' because FileGet fills the whole array.
        ReDim _echoWeights(CInt(sumIndex))
        ' OPEN FILE DATA
        Dim intFile As Integer
        intFile = FreeFile()
        Dim ByteRead, nByte, At As Long
        Dim Point1, Point2, Point3, Point4 As Single
        FileOpen(intFile, App.Globals.WorkFilePath, OpenMode.Binary)
        ' The file length in bytes lets the loop stop before a partial record.
        Dim Lens = LOF(intFile)
        Dim Data_Len = Lens
        _peakWindowSize = CInt(App.Globals.SampleCount / 10)
        Dim stStart As Integer = 3
        ByteRead = 0
        ReDim _traceAverages(0)
        Dim ending As Integer
        Dim i As Long
        For nByte = 1 To App.Globals.TotalTraceCount - 1
            ' Each record spans (SampleCount+4)*4 bytes and FileGet positions are 1-based; with SampleCount
            ' 512 a record is 2068 bytes and record 3 starts at byte 4137.
            At = ((nByte - 1) * (App.Globals.SampleCount + 4) * 4) + 1
            ' A trailing partial record ends the scan, so ByteRead can end below TotalTraceCount-1.
            If At + ((App.Globals.SampleCount + 4) * 4) > Data_Len Then Exit For
            FileGet(intFile, _echoWeights, At)
            For i = 3 To App.Globals.SampleCount - 5
                Point1 = _echoWeights(i)
                Point2 = _echoWeights(i + 1)
                Point3 = _echoWeights(i + 2)
                Point4 = _echoWeights(i + 3)
                ' A crossing is two non-negative samples followed by two non-positive ones, or the
                ' reverse. Only crossings at index _peakWindowSize or later count. If none is
                ' found, ending keeps its previous value, which starts at 0 so the sum loop does
                ' not run.
                If (Point1 >= 0 And Point2 >= 0 And Point3 <= 0 And Point4 <= 0) Or (Point1 <= 0 And Point2 <= 0 And Point3 >= 0 And Point4 >= 0) Then
                    If i >= _peakWindowSize Then
                        ending = CInt(i)
                        Exit For
                    End If
                End If
            Next
            accumulateAmplitue = 0
            ' Every second sample from index 3 to ending is summed as an absolute value, and the
            ' sum is then divided by i as the loop leaves it.
            For i = stStart To ending Step 2
                accumulateAmplitue = Math.Abs(_echoWeights(i)) + accumulateAmplitue
            Next
            midpoint = accumulateAmplitue / i
            ' ReDim Preserve grows _traceAverages by one slot per record read.
            ReDim Preserve _traceAverages(CInt(ByteRead))
            _traceAverages(ByteRead) = midpoint
            ByteRead = ByteRead + 1
            AceHas = AceHas + midpoint
        Next nByte
        Dim ToMoTrum As Double
        ToMoTrum = Median(_traceAverages)
        ' AceHas is a Long, so the running sum is rounded to a whole number after each midpoint is
        ' added.
        _sampleTime = AceHas / ByteRead
        FileClose(intFile)
    End Sub

    ''' <summary>
    ''' Resets Factors10 to ones and may flatten the tail or flip the sign of _echoWeights. It then
    ''' finds the extremes over indices 2 to _averageWindow, decides which polarity dominates, and
    ''' caps both extremes relative to AmplitudeMax.
    ''' </summary>
    Private Sub NormalizeScanData()
        Dim index As Integer
        Dim saveBytesValue As Integer
        ' All GainSetPointCount+1 factors start at 1.
        ReDim App.Globals.Factors10(App.Globals.GainSetPointCount)
        For index = 0 To App.Globals.GainSetPointCount
            App.Globals.Factors10(index) = 1
        Next
        Dim sa As Long
        If App.Globals.Flag07 Then
            sa = App.Globals.SampleCount - 6
            saveBytesValue = 0
            ' The last six samples are saved into _gainTable before the loop below overwrites five
            ' of them with the sample at SampleCount-6, so this order must stay.
            For index = App.Globals.SampleCount - 6 To App.Globals.SampleCount - 1
                ' _gainTable receives six entries, 0 to 5, converted to Short.
                _gainTable(saveBytesValue) = CShort(_echoWeights(index))
                saveBytesValue = saveBytesValue + 1
            Next
            saveBytesValue = CInt(_echoWeights(sa))
            For index = App.Globals.SampleCount - 5 To App.Globals.SampleCount - 1
                _echoWeights(index) = saveBytesValue
            Next
        End If
        ' When _isInitialized is set, the sign of each of the first SampleCount samples is
        ' flipped.
        If _isInitialized Then
            For index = 0 To App.Globals.SampleCount - 1
                _echoWeights(index) = _echoWeights(index) * -1
            Next
        End If
        _currentIndex = 0
        ' The maximum starts at 0, so _currentIndex is never negative; likewise _pointTotal, the
        ' minimum, is never positive.
        For index = 2 To _averageWindow
            saveBytesValue = CInt(_echoWeights(index))
            If saveBytesValue > _currentIndex Then _currentIndex = saveBytesValue
        Next
        _pointTotal = 0
        For index = 2 To _averageWindow
            saveBytesValue = CInt(_echoWeights(index))
            If saveBytesValue <= _pointTotal Then _pointTotal = saveBytesValue
        Next
        ' The data counts as negative-dominant only when the minimum's magnitude exceeds the
        ' maximum; a tie counts as positive.
        If _pointTotal * -1 > _currentIndex Then
            _isPositiveDominant = False
        Else
            _isPositiveDominant = True
        End If
        ' Clamps peaks near AmplitudeMax: with AmplitudeMax 1000, a minimum of -850 becomes -600 and a
        ' maximum of 900 becomes 700.
        If _pointTotal * -1 >= App.Globals.AmplitudeMax * 0.8 Then
            _pointTotal = CInt(App.Globals.AmplitudeMax * 0.6 * -1)

        End If
        If _currentIndex >= App.Globals.AmplitudeMax * 0.8 Then
            _currentIndex = CInt(App.Globals.AmplitudeMax * 0.7)

        End If
        ' If the two magnitudes are equal after capping, positive polarity is chosen.
        If _currentIndex = _pointTotal * -1 Then
            _isPositiveDominant = True

        End If
    End Sub

End Class
End Namespace
