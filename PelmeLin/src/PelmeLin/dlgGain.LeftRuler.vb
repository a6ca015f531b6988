' Draws the dialog's left amplitude ruler, resets the gain-point view when the function selection
' changes, finds sign-change positions in a loaded trace, and loads one trace record from the work
' file into a point layout for picAscan. The Button7 caption doubles as the start/stop state: one
' caption triggers LoadAscanData, the other triggers InitializeGainView, and each handler swaps
' the caption. The fields _ascanXPositions and _ascanYPositions are shared by the load, reset and
' point-count handlers. Each of them computes Y from App.Globals.Factors10, scaled linearly
' between _lowerLimit and _upperLimit, with higher values drawn higher on the panel.
Option Strict Off
Option Explicit On
Imports System.Math
Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Lays out five major ticks over the ruler height minus 17 pixels, with minor ticks at tenths
    ''' of each interval. The offset of each major tick, measured without _rulerMargin, is recorded
    ''' in _fitCurve for use elsewhere.
    ''' </summary>
    Private Sub DrawLRuler(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picLRuler.Paint
        Dim c As System.Drawing.Graphics
        c = e.Graphics
        ReDim _fitCurve(4)
        Dim T As Single, lY1 As Single
        Dim tVerCom As Single
        Dim v_TickCount As Short
        Dim i As Short

        Dim m_fLeftScaleTickFrequencyY As Single
        Dim lLeftClipX As Single
        Dim dymicfields As String()
        Dim m_LeftScaleTickFrequencyY As Single
        Dim lSmallLeft As Single
        ' Worked example: a height of 217 gives (217 - 1 - 16) / 4 = 50 pixels per major interval
        ' and 5 pixels per minor step, so _fitCurve becomes 0, 50, 100, 150, 200.
        m_fLeftScaleTickFrequencyY = (picLRuler.Height - 1 - 16) / 4
        m_LeftScaleTickFrequencyY = m_fLeftScaleTickFrequencyY / 10
        Dim drawFont As New System.Drawing.Font(App.StringTable.DecodeString(3078), 8, _rulerFontStyle)
        If _rulerStringFormat IsNot Nothing Then _rulerStringFormat.Dispose()
        _rulerStringFormat = New System.Drawing.StringFormat()

        lLeftClipX = picLRuler.Width - 1
        dymicfields = Split(App.StringTable.DecodeString(59965), App.StringTable.DecodeString(6080))
        _rulerStringFormat.Alignment = StringAlignment.Center
        _rulerStringFormat.LineAlignment = StringAlignment.Center
        For v_TickCount = 0 To 4
            T = m_fLeftScaleTickFrequencyY * v_TickCount + _rulerMargin
            _fitCurve(v_TickCount) = T - _rulerMargin
            c.DrawLine(Pens.DarkBlue, lLeftClipX, T, lLeftClipX - 10, T)
            ' Tick labels run symmetric about zero at the middle tick: ±256 for 8-bit samples,
            ' ±32767 for 16-bit, ±AmplitudeMax for 32-bit. Every label box except the middle one
            ' is shifted left, leaving room for the sign and the longer numbers.
            If App.Globals.SampleBitDepth = 8 Then
                If v_TickCount = 2 Then
                    _labelBounds = New Rectangle(0, T - 10, 60, 20)
                Else
                    _labelBounds = New Rectangle(-10, T - 10, 60, 20)
                End If

                If v_TickCount = 0 Then tVerCom = 256
                If v_TickCount = 1 Then tVerCom = 128
                If v_TickCount = 2 Then tVerCom = 0
                If v_TickCount = 3 Then tVerCom = -(128)
                If (v_TickCount = 4) Then tVerCom = -256

            End If
            If App.Globals.SampleBitDepth = 32 Then
                If v_TickCount = 2 Then
                    _labelBounds = New Rectangle(0, T - 10, 60, 20)
                Else
                    _labelBounds = New Rectangle(-15, T - 10, 60, 20)
                End If

                If v_TickCount = 0 Then tVerCom = App.Globals.AmplitudeMax
                If v_TickCount = 1 Then tVerCom = App.Globals.AmplitudeMax / 2
                If v_TickCount = 2 Then tVerCom = 0
                If v_TickCount = 3 Then tVerCom = -(App.Globals.AmplitudeMax / 2)
                If (v_TickCount = 4) Then tVerCom = -App.Globals.AmplitudeMax

            End If
            If App.Globals.SampleBitDepth = 16 Then
                If v_TickCount = 2 Then
                    _labelBounds = New Rectangle(0, T - 10, 60, 20)
                Else
                    _labelBounds = New Rectangle(-15, T - 10, 60, 20)
                End If
                If v_TickCount = 0 Then tVerCom = 32767
                If v_TickCount = 1 Then tVerCom = 16384
                If v_TickCount = 2 Then tVerCom = 0
                If v_TickCount = 3 Then tVerCom = -(16384)
                If (v_TickCount = 4) Then tVerCom = -32767

            End If
            ' With SampleBitDepth of 8, 16 or 32, the zero label is always tick 2. For any other value
            ' tVerCom stays 0, so every tick sets this and it ends at 4.
            If tVerCom = 0 Then _selectedFunction = v_TickCount
            e.Graphics.DrawString(CStr(tVerCom), drawFont, Brushes.DarkBlue, _labelBounds, _rulerStringFormat)
            ' The medium tick sits five minor steps below the major tick, halfway to the next one.
            ' Ticks that would fall within 8 pixels of the bottom edge are skipped, so nothing is
            ' drawn past the last major tick.
            lY1 = T + m_LeftScaleTickFrequencyY * 5
            If lY1 <= picLRuler.Height - 8 Then c.DrawLine(Pens.DarkBlue, lLeftClipX, lY1, lLeftClipX - 5, lY1)

            ' Step 5 is left out because the medium tick above already covers it. Step 10 lands
            ' exactly on the next major tick, and its short line is drawn over it.
            For i = 1 To 4
                lSmallLeft = m_LeftScaleTickFrequencyY * i + T
                If lSmallLeft <= picLRuler.Height - 8 Then c.DrawLine(Pens.DarkBlue, lLeftClipX, lSmallLeft, lLeftClipX - 3, lSmallLeft)
            Next i
            For i = 6 To 10
                lSmallLeft = m_LeftScaleTickFrequencyY * i + T
                If lSmallLeft <= picLRuler.Height - 8 Then c.DrawLine(Pens.DarkBlue, lLeftClipX, lSmallLeft, lLeftClipX - 3, lSmallLeft)
            Next i
        Next
        Dim lLeftVericalRulerLabelY As Single
        Dim m_stLeftVerticalRulerLabel As String
        Dim m_fleftRulerFont2 As New System.Drawing.Font(App.StringTable.DecodeString(3078), 8)
        ' After the −90° rotation, a point (x, y) is drawn at device (y, −x). A negative x of
        ' about half the height therefore places the vertical text near the ruler's middle, and
        ' the y values 1 and 12 become distances from the left edge.
        lLeftVericalRulerLabelY = -(picLRuler.Height / 2 + 17)
        e.Graphics.TranslateTransform(0, 0)
        e.Graphics.RotateTransform(-90)
        m_stLeftVerticalRulerLabel = (_extraTextOne)
        e.Graphics.DrawString(m_stLeftVerticalRulerLabel, m_fleftRulerFont2, Brushes.DarkBlue, lLeftVericalRulerLabelY, 1)

        ' The second rotated label wraps _extraTextTwo between two table strings and is drawn 11
        ' pixels further right than the first.
        m_stLeftVerticalRulerLabel = App.StringTable.DecodeString(17071) & _extraTextTwo & App.StringTable.DecodeString(17291)

        lLeftVericalRulerLabelY = -(picLRuler.Height / 2 + 8)
        e.Graphics.DrawString(m_stLeftVerticalRulerLabel, m_fleftRulerFont2, Brushes.DarkBlue, lLeftVericalRulerLabelY, 12)
        drawFont.Dispose()
        m_fleftRulerFont2.Dispose()
        e.Dispose()  'Clean up
    End Sub
    ''' <summary>
    ''' Exits at once for interactive or cancelled runs. Otherwise it zeroes the ten gain-point
    ''' boxes, rebuilds the cmbGainPoints choices for the selected function, zeroes Factors10 for
    ''' the current point count and re-lays out the points. It then resets the gain values to unity.
    ''' On error it jumps to L0 and skips the remaining steps.
    ''' </summary>
    Private Sub InitializeGainView()

        On Error GoTo L0
        If (App.RunFlags.IsInteractive = True) Then Exit Sub
        If (App.RunFlags.IsCancelled = True) Then Exit Sub
        Button7.Text = (_dataFilePath)
        _gainCalculated = False
        GainPoint1.Text = 0
        GainPoint2.Text = 0
        GainPoint3.Text = 0
        GainPoint4.Text = 0
        GainPoint5.Text = 0
        GainPoint6.Text = 0
        GainPoint7.Text = 0
        GainPoint8.Text = 0
        GainPoint9.Text = 0
        GainPoint10.Text = 0
        ' This branch offers ten choices and shows 8, but it leaves GainSetPointCount unchanged.
        ' The loop below therefore uses whatever count was already set.
        If cmbFunction.Text = (_secondFunctionName) Then
            Me.cmbGainPoints.Enabled = True
            Me.cmbGainPoints.Items.Clear()
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(9950))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(12175))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(12178))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(12181))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(12184))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(12187))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(12190))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(45686))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(45728))
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(32520))
            cmbGainPoints.Text = 8
            GroupBox3.Visible = True
            GroupBox2.Visible = False

        Else
            Me.cmbGainPoints.Enabled = True
            Me.cmbGainPoints.Items.Clear()
            cmbGainPoints.Items.Add(App.StringTable.DecodeString(12175))
            App.Globals.GainSetPointCount = 2
            cmbGainPoints.Text = 2
            GroupBox3.Visible = True
            GroupBox2.Visible = False
            _dataSeries = New Single(10) {}
        End If
        ' The average mode is checked after the branch above, so its settings win: the point-count
        ' combo is disabled and GroupBox2 is shown in place of GroupBox3.
        If (cmbFunction.Text = (_averageModeName)) Then
            Me.cmbGainPoints.Enabled = False
            GroupBox2.Visible = True
            GroupBox3.Visible = False
        End If
        Dim hh As Short
        hh = App.Globals.GainSetPointCount - 1
        ReDim _ascanXPositions(hh)
        ReDim _ascanYPositions(hh)

        Dim i As Short
        For i = 0 To App.Globals.GainSetPointCount - 1
            App.Globals.Factors10(i) = 0
            ' With Factors10 at zero, a limit range of −10 to 10 and a height of 200 give Y = 200
            ' − (0 + 10) × 200 / 20 = 100, the vertical middle. X is clamped to Width − 8 once the
            ' spacing reaches the panel width.
            _ascanYPositions(i) = picAscan.Height - (App.Globals.Factors10(i) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
            If (_pointSpacing * i >= picAscan.Width) Then
                _ascanXPositions(i) = (picAscan.Width - 8)
            Else
                _ascanXPositions(i) = (_pointSpacing * i)
            End If
        Next i
        ' Both alternate points start at the vertical center, before CreatAscan_Array rebuilds the
        ' trace and the panel repaints.
        _altPointScreenY(0) = picAscan.Height / 2
        _altPointScreenY(1) = picAscan.Height / 2
        CreatAscan_Array()
        picAscan.Refresh()


        If App.RunFlags.IsInteractive = False Then
            For i = 0 To App.Globals.GainSetPointCount - 1
                App.Globals.Factors10(i) = 0
            Next i
            ' The bound is inclusive, so SampleCount + 1 gain values are reset to unity.
            For i = 0 To App.Globals.SampleCount
                _gainValues(i) = 1
            Next i
        End If

L0:
    End Sub


    ''' <summary>
    ''' Every text change in cmbFunction rebuilds the view, and On Error Resume Next keeps any error
    ''' from reaching the event source.
    ''' </summary>
    Private Sub HandleGainViewInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFunction.TextChanged
        On Error Resume Next
        InitializeGainView()
    End Sub


    Private Sub cmbFunction_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFunction.SelectedIndexChanged
    End Sub

    Private Sub OnPlaceholderEventB(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnPlaceholderEventC(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
    End Sub


    ''' <summary>
    ''' For each gain segment jn, scans _echoWeights from jn × _peakWindowSize for a four-sample
    ''' sign change: two nonnegative then two nonpositive samples, or the reverse. If none is found,
    ''' it falls back to a two-sample fall from ≥ 0 to ≤ 0, starting half a window earlier. The
    ''' results are bracketed by the fixed entries 3 at the start and _frameCount − 3 at the end.
    ''' </summary>
    Private Sub FindPeakIndices()
        Dim i As Long, jn As Long
        Dim ObliqueTo As Long
        Dim ftctrue As Boolean

        ObliqueTo = _gainIndex + 1
        ftctrue = False
        ' The array holds _gainIndex + 2 entries. ReDim clears them to 0, and only entry 0 is set
        ' before the loop.
        ReDim _peakIndices(ObliqueTo)
        _peakIndices(0) = 3

        Dim gridfieldno As Integer
        Dim a, b, c, d As Single
        For jn = 1 To _gainIndex
            gridfieldno = 0
            ftctrue = False

            For i = jn * _peakWindowSize To _frameCount - 5

                a = _echoWeights(i)
                b = _echoWeights(i + 1)
                c = _echoWeights(i + 2)
                d = _echoWeights(i + 3)
                gridfieldno = gridfieldno + 1
                ' The counter increases before this test. With a window of 30, the loop exits on
                ' its 20th pass, so at most 19 start positions are tested (i from 30 × jn through
                ' 30 × jn + 18).
                If gridfieldno >= _peakWindowSize / 3 * 2 Then Exit For
                If (((a >= 0) And (b >= 0) And (c <= 0) And (d <= 0)) Or ((a <= 0) And (b <= 0) And (c >= 0) And (d >= 0))) Then
                    ' The entry is still 0 from the ReDim, so this test skips only a crossing
                    ' found at index 0.
                    If i <> _peakIndices(jn) Then
                        _peakIndices(jn) = i
                        ftctrue = True
                        Exit For
                    End If
                End If
            Next i


            If ftctrue = False Then
                gridfieldno = 0
                ' The fallback scan has no count limit and runs up to _frameCount − 3. For
                ' example, jn = 2 with a window of 30 starts at 60 − 15 = 45.
                For i = CLng(jn * _peakWindowSize - _peakWindowSize / 2) To _frameCount - 3
                    a = _echoWeights(i)
                    b = _echoWeights(i + 1)
                    If ((a >= 0) And (b <= 0)) Then
                        If i <> _peakIndices(jn) Then
                            _peakIndices(jn) = i
                            ftctrue = False
                            Exit For
                        End If
                    End If
                Next i
            End If
        Next jn
        _peakIndices(ObliqueTo) = _frameCount - 3
    End Sub

    Private Sub ResetStartButtonText(ByVal sender As Object, ByVal e As System.EventArgs)
        Button7.Text = _dataFilePath
    End Sub

    Private Sub OnPlaceholderEventE(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Fixes the point count at 10 and reads trace number Long22 from the work file. It then calls
    ''' NormalizeScanData and CalculateGainCurve before re-laying out the points from Factors10.
    ''' </summary>
    Public Sub LoadAscanData()
        App.Globals.GainSetPointCount = 10
        Dim pointIndex, upperBound As Long
        Dim fileNumber As Integer
        If App.Globals.GainSetPointCount > 10 Then App.Globals.GainSetPointCount = 10
        ReDim _peakIndices(App.Globals.GainSetPointCount)
        ' CInt rounds to the nearest integer: a SampleCount of 512 gives 51.2, so the window is
        ' 51.
        _averageWindow = CInt(App.Globals.SampleCount / App.Globals.GainSetPointCount)
        upperBound = App.Globals.SampleCount + 4 - 1
        ' Sized to exactly one record (SampleCount + 4 elements), so the FileGet below reads one whole
        ' trace.
        ReDim _echoWeights(upperBound)
        fileNumber = FreeFile()
        FileOpen(fileNumber, App.Globals.WorkFilePath, OpenMode.Binary)
        ' Each trace record holds SampleCount + 4 Singles of 4 bytes, and FileGet positions are
        ' 1-based, hence the + 1. For example, SampleCount = 512 gives 2064-byte records, so trace
        ' Long22 = 3 starts at byte 6193.
        App.Globals.Long12 = App.Globals.Long22 * ((App.Globals.SampleCount + 4) * 4) + 1
        FileGet(fileNumber, _echoWeights, App.Globals.Long12)
        FileClose(fileNumber)
        NormalizeScanData()
        CalculateGainCurve()

        pointIndex = App.Globals.GainSetPointCount
        ' Both arrays are resized to 11 entries (0 to 10), one more than the point count, because
        ' the loop below is inclusive.
        ReDim _ascanXPositions(pointIndex)
        ReDim _ascanYPositions(pointIndex)
        ' With the count at 10, the last point sits at 10 × Width / 10 = Width, so the clamp below
        ' moves it to Width − 8.
        _pointSpacing = picAscan.Width / App.Globals.GainSetPointCount

        For pointIndex = 0 To App.Globals.GainSetPointCount
            _ascanYPositions(pointIndex) = picAscan.Height - (App.Globals.Factors10(pointIndex) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
            If (_pointSpacing * pointIndex >= picAscan.Width) Then
                _ascanXPositions(pointIndex) = (picAscan.Width - 8)
            Else
                _ascanXPositions(pointIndex) = (_pointSpacing * pointIndex)
            End If
        Next pointIndex

        picAscan.Refresh()
    End Sub

    ''' <summary>
    ''' The button caption acts as the state. The data-path caption starts a load and switches to
    ''' _extraTextFour. _extraTextFour resets the view and switches back. Any other caption only
    ''' repaints.
    ''' </summary>
    Private Sub OnStartStopClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click

        If Button7.Text = (_dataFilePath) Then
            _averageSelected = True
            LoadAscanData()
            Button7.Text = (_extraTextFour)
        Else
            If Button7.Text = (_extraTextFour) Then
                InitializeGainView()
                Button7.Text = (_dataFilePath)
            End If
            picAscan.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Acts only while editing and not loading. It takes the new count from the combo text,
    ''' rebuilds the gain table or curve to suit the selected function, and then recomputes the Y
    ''' positions; the X positions are left unchanged.
    ''' </summary>
    Private Sub OnGainPointsChanged3(ByVal sender As Object, ByVal e As System.EventArgs)
        If _isEditing = False Then Exit Sub
        If _isLoading = False Then
            App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)

            Dim tmpAddr As Short
            tmpAddr = _maxPointIndex - 1
            If tmpAddr < 0 Then tmpAddr = 0
            If cmbFunction.Text = (_firstFunctionName) Or cmbFunction.Text = (_secondFunctionName) Then
                BuildGainTable()
            Else
                ComputeGainCurve()
            End If


            Dim iout As Short
            ' Only the first GainSetPointCount positions are rebuilt, so _ascanYPositions must already hold
            ' at least that many entries.
            For iout = 0 To App.Globals.GainSetPointCount - 1
                _ascanYPositions(iout) = picAscan.Height - (App.Globals.Factors10(iout) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
            Next iout
        End If
    End Sub

    Private Sub OnGridCellPlaceholderA(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub

    Private Sub OnGridCellPlaceholderB(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub
End Class
End Namespace
