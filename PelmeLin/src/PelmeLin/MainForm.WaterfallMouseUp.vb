' Handles the mouse release on the waterfall picture, first clearing the drag state and then
' running exactly one follow-up action chosen by mode flags. The follow-up is one of: the FFT
' dialog, the crop, cut or path dialogs, or, in drawing mode, converting the drawn shape from
' pixels to sample and amplitude values and appending it as a line to Globals.FileName. The
' distance-measurement block is not part of that choice; it runs first when lblDistCalc shows "1",
' and control then still falls through to the crop, cut and drawing checks. Each dialog branch
' calls _rubberBand.Finish and Me.Refresh before opening its modal form. Where a sample index is
' needed, it is written to SignalBuffers.ElapsedSamples before the dialog opens.
Option Strict Off
Option Explicit On
Imports Infragistics.Win.UltraWinExplorerBar
Imports System.windows.forms
Imports System.data
Imports System.drawing
Imports System.IO
Imports Microsoft.Win32

Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports vb = Microsoft.VisualBasic
Imports System.Xml.XPath
Imports ICSharpCode.SharpZipLib.Zip
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private Sub WaterfallMouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles picWattefall.MouseUp
        Dim dt, dt_y As Single
        ' Every runtime error below is silently skipped and execution goes on with the next line,
        ' so failed conversions or a failed file write never throw out of this handler; the write
        ' at the end checks Err.Number itself.
        On Error Resume Next
        Dim temp As Single
        Dim lngStart As Long
        ' lngStart stays 1 when the whole signal fits in one window (nothing to scroll); otherwise
        ' it is the scroll offset. Its only use is the "lngStart > 1" gate before
        ' UpdateScrollPosition further down.
        If _sampleCount3 < _windowSize Then
            lngStart = 1
        Else
            lngStart = Me.HorizontalScroll.Value
        End If

        EncoderState.Factor20 = 0
        EncoderState.WaterfallMouseY = 0
        ' DoEvents lets pending window messages run after the drag values are zeroed, so the
        ' Refresh that follows paints without the drag overlay.
        Application.DoEvents()
        EncoderState.Flag30 = False
        EncoderState.Flag31 = False
        _dragOffsetX = -1
        _dragOffsetY = -1
        picWattefall.Refresh()

        Dim dy As Long
        ' dy is the scroll offset in samples, clamped to zero. It is read from HS_Wigg while
        ' _isDrawing is set and from the form's own horizontal scroll otherwise; later branches
        ' may recompute it from HorizontalScroll.
        If _isDrawing = False Then
            If Me.HorizontalScroll.Value < 0 Then
                dy = 0
            Else
                dy = Me.HorizontalScroll.Value
            End If
        Else
            If Me.HS_Wigg.Value < 0 Then
                dy = 0
            Else
                dy = Me.HS_Wigg.Value
            End If
        End If

        If SignalBuffers.IsNormalized Then
            ' With no selected end point or a zero crop span the handler leaves at once, without
            ' finishing the rubber band or opening the FFT dialog.
            If _selectionX2 <= 0 Or _cropSpan <= 0 Then
                Exit Sub
            End If
            _rubberBand.Finish()
            Me.Refresh()
            ' GetFFT_Data runs before the modal dialog opens, so the dialog sees the current
            ' selection's data.
            GetFFT_Data()
            My.Forms.dlgFFT.ShowDialog()
        Else
            Dim d As Long
            If lblDistCalc.Text = "1" Then
                Dim d_x, d_y, d_xy As Single
                Dim strLog As String = Nothing

                ' The straight-line distance is the hypotenuse of the two absolute differences;
                ' for example d_x = 3 and d_y = 4 give d_xy = (9 + 16) ^ 0.5 = 5.
                d_x = Math.Abs(_troughValue - _envelopeValue)
                d_y = Math.Abs(_thresholdLevel - _noiseFloor)
                d_xy = (d_x ^ 2 + d_y ^ 2) ^ 0.5

                ' _unitMode picks a scale factor and a label string. With d_xy = 5 and mode 2, dt
                ' = 5 * 3.2808399 = 16.404. A mode outside 0 to 3 leaves dt at its earlier value
                ' (0 on first use) and strLog as Nothing.
                If _unitMode = 0 Then
                    dt = d_xy
                    strLog = StringTable.DecodeString(55207)
                End If

                If _unitMode = 1 Then
                    dt = d_xy * 100
                    strLog = StringTable.DecodeString(78012)
                End If

                If _unitMode = 2 Then
                    dt = d_xy * 3.2808399
                    strLog = StringTable.DecodeString(78017)
                End If

                If _unitMode = 3 Then
                    dt = d_xy * 39.3700787
                    strLog = StringTable.DecodeString(78026)
                End If

                ' MeasuredDistanceText has to be built before dt is reused for the separate X and Y readouts
                ' below.
                EncoderState.MeasuredDistanceText = StringTable.DecodeString(78128) & Format(dt, StringTable.DecodeString(55469)) & StringTable.DecodeString(16334) & strLog & StringTable.DecodeString(17291)

                ' The same four unit cases are repeated to scale each axis on its own. dt now
                ' holds the scaled X part and dt_y the scaled Y part; with mode 1 the example
                ' gives 300 and 400.
                If _unitMode = 0 Then
                    dt = d_x
                    dt_y = d_y
                    strLog = StringTable.DecodeString(55207)
                End If

                If _unitMode = 1 Then
                    dt = d_x * 100
                    dt_y = d_y * 100
                    strLog = StringTable.DecodeString(78012)
                End If

                If _unitMode = 2 Then
                    dt = d_x * 3.2808399
                    dt_y = d_y * 3.2808399
                    strLog = StringTable.DecodeString(78017)
                End If

                If _unitMode = 3 Then
                    dt = d_x * 39.3700787
                    dt_y = d_y * 39.3700787
                    strLog = StringTable.DecodeString(78026)
                End If

                ' The X and Y readouts use the same number format and suffix strings as the
                ' combined distance, differing only in their leading label.
                EncoderState.MeasuredDistanceXText = StringTable.DecodeString(78145) & Format(dt, StringTable.DecodeString(55469)) & StringTable.DecodeString(16334) & strLog & StringTable.DecodeString(17291)
                EncoderState.MeasuredDistanceYText = StringTable.DecodeString(78154) & Format(dt_y, StringTable.DecodeString(55469)) & StringTable.DecodeString(16334) & strLog & StringTable.DecodeString(17291)

                ' The timer is enabled and ByteCode04 is set to 2 before the modal dialog opens.
                ' After the dialog closes, a nonzero ByteCode04 means it left the value set, and
                ' lblDistCalc is set back to 1, which Option Strict Off converts to "1", keeping
                ' measuring mode on.
                Me.tmrDoDist.Enabled = True
                EncoderState.ByteCode04 = 2
                My.Forms.frmCalcDist.ShowDialog(Me)
                If EncoderState.ByteCode04 <> 0 Then
                    lblDistCalc.Text = 1
                End If

                ' These six values are zeroed after every measurement, whatever the dialog
                ' returned, and then the picture is repainted.
                _attackRate = 0
                _smoothingFactor = 0
                _decayRate = 0
                _releaseRate = 0
                _sensitivityLevel = 0
                _contrastLevel = 0

                picWattefall.Refresh()
            End If

            If _horizontalCrop Then
                _rubberBand.Finish()
                Me.Refresh()
                ' The two factors are swapped so that Factor21 holds the smaller one before
                ' dlgGorCrop reads them. When they start out equal, no swap happens and the dialog
                ' still opens.
                If EncoderState.Factor22 < EncoderState.Factor21 Then
                    temp = EncoderState.Factor22
                    EncoderState.Factor22 = EncoderState.Factor21
                    EncoderState.Factor21 = temp
                    If EncoderState.Factor22 = EncoderState.Factor21 Then Exit Sub
                End If
                My.Forms.dlgGorCrop.ShowDialog()

            Else

                ' Crop needs both _cropEnabled and Short75 = 1. Otherwise control falls to the
                ' smoothed-cut, path and drawing checks.
                If _cropEnabled And EncoderState.Short75 = 1 Then

                    If Me.HorizontalScroll.Value < 0 Then
                        dy = 0
                        d = 0
                    Else
                        dy = Me.HorizontalScroll.Value
                        d = Me.HorizontalScroll.Value * (EncoderState.Long16 / _windowSize)
                    End If

                    ' The click's pixel X is scaled to samples and shifted by the scroll offset.
                    ' For example X = 200, _windowSize = 1000, PixelScale = 800 and dy = 100 give
                    ' Fix(250) + 100 - 1 = 349. Fix truncates toward zero.
                    SignalBuffers.ElapsedSamples = Fix(eventArgs.X * _windowSize / PixelScale) + dy - 1

                    ' The same index is copied to Long03 before dlgCrop opens.
                    EncoderState.Long03 = SignalBuffers.ElapsedSamples

                    _rubberBand.Finish()
                    Me.Refresh()
                    My.Forms.dlgCrop.ShowDialog()

                Else

                    If SignalBuffers.IsSmoothed Then

                        If Me.HorizontalScroll.Value < 0 Then
                            dy = 0
                            d = 0
                        Else
                            dy = Me.HorizontalScroll.Value
                            d = Me.HorizontalScroll.Value * (EncoderState.Long16 / _windowSize)
                        End If

                        ' Same pixel-to-sample mapping as the crop branch; the index is stored in
                        ' ElapsedSamples and Long03 before dlgCut opens.
                        SignalBuffers.ElapsedSamples = Fix(eventArgs.X * _windowSize / PixelScale) + dy - 1

                        EncoderState.Long03 = SignalBuffers.ElapsedSamples

                        _rubberBand.Finish()
                        Me.Refresh()

                        My.Forms.dlgCut.ShowDialog()

                    Else

                        If RuntimeOptions.Ready Then
                            ' When Ready is set and the layer label matches this string, the
                            ' active MDI child is stored and Path_To_Pic opens. The Exit Sub then
                            ' skips the drawing code and the final status and repaint steps.
                            If LayerLabel.Text = StringTable.DecodeString(9950) Then
                                _rubberBand.Finish()
                                Me.Refresh()
                                _selectionX2 = 0
                                EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
                                My.Forms.Path_To_Pic.ShowDialog()
                                Exit Sub
                            End If
                        End If

                        If RuntimeOptions.Dirty Then
                            If LayerLabel.Text = StringTable.DecodeString(9950) Then
                                If RuntimeOptions.Failed = False Then
                                    ' Only Width = 1 is handled; any other value does nothing
                                    ' here.
                                    Select Case RuntimeOptions.Width

                                        Case 1

                                            If Me.HorizontalScroll.Value < 0 Then
                                                dy = 0
                                                d = 0
                                            Else
                                                dy = Me.HorizontalScroll.Value
                                                d = Me.HorizontalScroll.Value * (EncoderState.Long16 / _windowSize)
                                            End If

                                            ' The clicked sample index goes to _ascanDirty, using
                                            ' the same mapping as the crop branch.
                                            SignalBuffers.ElapsedSamples = Fix(eventArgs.X * _windowSize / PixelScale) + dy - 1

                                            _ascanDirty = SignalBuffers.ElapsedSamples

                                            If lngStart > 1 Then
                                                ' d is the scroll offset rescaled by Long16 /
                                                ' _windowSize; for example a scroll of 100 with
                                                ' Long16 = 2000 and _windowSize = 1000 gives d =
                                                ' 200. A scrolled view is moved, and Anchor set to
                                                ' -100, once the clicked index reaches d plus half
                                                ' of Long15.
                                                If SignalBuffers.ElapsedSamples >= d + EncoderState.Long15 / 2 Then
                                                    Application.DoEvents()

                                                    Call UpdateScrollPosition()

                                                    RuntimeOptions.Anchor = -100
                                                End If
                                            End If

                                    End Select
                                End If
                            End If
                        End If

                        If DrawState.IsDrawingMode Then

                            If Not _isDrawing Then
                                If Me.HorizontalScroll.Value < 0 Then
                                    dy = 0
                                    d = 0
                                Else
                                    dy = Me.HorizontalScroll.Value
                                    d = Me.HorizontalScroll.Value * (EncoderState.Long16 / _windowSize)
                                End If
                            End If

                            ' In mode 7 with the mouse down, values are saved and the handler
                            ' leaves only when Globals.IsDirty. Otherwise the saving steps are
                            ' skipped and only the closing focus, status and repaint steps run.
                            If DrawState.MouseIsDown And DrawState.DrawMode = 7 Then

                                If Globals.IsDirty Then
                                    SaveNewValues()
                                    Exit Sub
                                End If

                            Else

                                If DrawState.MouseIsDown Then

                                    Globals.FontSize = -1

                                    Dim j, i As Long

                                    ' Modes 1, 10, 5 and 11 describe a box from two corners. A
                                    ' zero width or height leaves at once, so degenerate shapes
                                    ' are neither converted nor saved.
                                    If DrawState.DrawMode = 1 Or DrawState.DrawMode = 10 Or DrawState.DrawMode = 5 Or DrawState.DrawMode = 11 Then
                                        DrawState.lblDelta_SD = CInt(Math.Abs(_bottomOffset - _shapeStartY))
                                        DrawState.lblDelta_PRT = CInt(Math.Abs(_rightOffset - _topOffset))

                                        If (DrawState.lblDelta_SD = 0 Or DrawState.lblDelta_PRT = 0) Then
                                            Exit Sub
                                        End If

                                        ' The corners are reordered so that each start value is
                                        ' the smaller of its pair and each finish value the
                                        ' larger, whichever way the drag went.
                                        Dim _tmpStartY As Single = _shapeStartY, _tmpStartX As Single = _topOffset

                                        Dim _tmpTmpStart As Single = _rightOffset, _tmpTmpStartX As Single = _bottomOffset

                                        If _rightOffset < _topOffset Then
                                            _tmpStartX = _rightOffset
                                            _tmpTmpStart = _topOffset
                                        End If

                                        If _bottomOffset < _shapeStartY Then
                                            _tmpStartY = _bottomOffset
                                            _tmpTmpStartX = _shapeStartY
                                        End If

                                        ' X pixels map to positions through Long15 / PixelScale
                                        ' plus dy; Y pixels map to amplitude through (MaxIndex -
                                        ' MinIndex) / height. For example y = 120, range 512 and
                                        ' height 480 give Fix(61440) / 480 = 128. Fix acts before
                                        ' the division, so the amplitude can be fractional.
                                        DrawState.StartPosition = Math.Round(_tmpStartX * EncoderState.Long15 / PixelScale) + dy
                                        DrawState.StartAmpl = Fix(_tmpStartY * (MaxIndex - MinIndex)) / picWattefall.Height

                                        DrawState.FinishPosition = Math.Round(_tmpTmpStart * EncoderState.Long15 / PixelScale) + dy
                                        DrawState.FinishAmpl = Fix(_tmpTmpStartX * (MaxIndex - MinIndex)) / picWattefall.Height

                                        Globals.HeaderLabels(8) = CStr(DrawState.FinishPosition)
                                        Globals.HeaderLabels(9) = CStr(DrawState.FinishAmpl)

                                    End If

                                    ' Mode 2 is a polyline. Each point except the last is appended
                                    ' as an X, Y pair starting at slot 11, growing HeaderLabels
                                    ' with ReDim Preserve; four points fill slots 11 to 16. X uses
                                    ' Ceiling and subtracts 1, unlike the Round used for boxes.
                                    If DrawState.DrawMode = 2 Then
                                        i = 0
                                        Dim m As Int64 = 11

                                        If _curvePoints.Count > 1 Then
                                            For j = 0 To _curvePoints.Count - 2
                                                i = m
                                                ReDim Preserve Globals.HeaderLabels(i)
                                                Globals.HeaderLabels(i) = CStr(Math.Ceiling(_curvePoints(j).X * EncoderState.Long15 / PixelScale + dy - 1))
                                                i += 1
                                                ReDim Preserve Globals.HeaderLabels(i)
                                                Globals.HeaderLabels(i) = CStr(Math.Ceiling(_curvePoints(j).Y * (MaxIndex - MinIndex) / picWattefall.Height))
                                                m += 2
                                            Next
                                            ' Slots 6 to 9 are only overwritten when at least two
                                            ' points exist; with fewer, the values already there
                                            ' are used by the checks below.
                                            Globals.HeaderLabels(6) = CStr(Globals.LineNumber)
                                            Globals.HeaderLabels(7) = StringTable.DecodeString(12172)
                                            Globals.HeaderLabels(8) = StringTable.DecodeString(12172)
                                            Globals.HeaderLabels(9) = StringTable.DecodeString(12172)
                                        End If
                                    End If

                                    If Not (DrawState.DrawMode = 4) And Not (DrawState.DrawMode = 7) Then

                                        picWattefall.Refresh()

                                        DrawState.MARKER_INSIDE_ZONEFlg = False
                                        Dim ERRORS_Flg As Boolean = False

                                        If DrawState.DrawMode = 2 Then
                                            ' Under Option Strict Off the string in slot 6 is
                                            ' compared numerically, so a polyline is saved only
                                            ' when that value exceeds 5.
                                            If (Globals.HeaderLabels(6) > 5) Then ERRORS_Flg = True
                                        End If

                                        ' Modes 1 and 10 need both differences above 2, while
                                        ' modes 3 and 8 below need only one, unless slot 8 or 9
                                        ' holds the marker string.
                                        If DrawState.DrawMode = 1 Or DrawState.DrawMode = 10 Then
                                            If (Math.Abs(Globals.HeaderLabels(6) - Globals.HeaderLabels(8)) > 2) Then

                                                If (Math.Abs(Globals.HeaderLabels(7) - Globals.HeaderLabels(9)) > 2) Then
                                                    ERRORS_Flg = True
                                                End If

                                            End If
                                        End If

                                        If DrawState.DrawMode = 3 Or DrawState.DrawMode = 8 Then
                                            If Globals.HeaderLabels(8) = StringTable.DecodeString(78112) Or Globals.HeaderLabels(9) = StringTable.DecodeString(78112) Then
                                                ERRORS_Flg = False
                                            Else
                                                If (Math.Abs(Globals.HeaderLabels(6) - Globals.HeaderLabels(8)) > 2 Or Math.Abs(Globals.HeaderLabels(7) - Globals.HeaderLabels(9)) > 2) Then
                                                    ERRORS_Flg = True
                                                End If

                                            End If
                                        End If

                                        If DrawState.DrawMode = 5 Or DrawState.DrawMode = 11 Then
                                            If (Math.Abs(Globals.HeaderLabels(7) - Globals.HeaderLabels(9)) > 2) Then

                                                If (Math.Abs(Globals.HeaderLabels(8) - Globals.HeaderLabels(10)) > 2) Then
                                                    ERRORS_Flg = True
                                                End If

                                            End If
                                        End If

                                        If ERRORS_Flg And Not (DrawState.DrawMode = 7) Then
                                            Dim StrTmp As String = Nothing

                                            If Globals.ColumnCount < UBound(Globals.HeaderLabels) + 1 Then
                                                Globals.ColumnCount = UBound(Globals.HeaderLabels) + 1
                                            End If

                                            ' Slot 10 is overwritten with ReadStatus only after
                                            ' the mode 5 and 11 check has read it.
                                            Globals.HeaderLabels(10) = CStr(Globals.ReadStatus)
                                            Dim SWAdd As StreamWriter
                                            ' Every slot except those equal to the marker string
                                            ' is joined, each followed by the separator string,
                                            ' and the line gets a closing string before it is
                                            ' appended.
                                            For j = 0 To UBound(Globals.HeaderLabels)
                                                If (Globals.HeaderLabels(j) <> StringTable.DecodeString(78112)) Then
                                                    StrTmp = StrTmp & Globals.HeaderLabels(j) & StringTable.DecodeString(6080)
                                                End If
                                            Next

                                            StrTmp = StrTmp & StringTable.DecodeString(22142)
                                            ' Clearing Err first means Err.Number reflects only
                                            ' the open, write and close. Only when all three
                                            ' succeed is ReadStatus advanced and the file reloaded
                                            ' through ReadOjectsFromFile.
                                            Err.Clear()
                                            SWAdd = New StreamWriter(Globals.FileName, True)
                                            SWAdd.WriteLine(StrTmp)
                                            SWAdd.Close()
                                            If Err.Number = 0 Then
                                                Globals.ReadStatus += 1
                                                ReadOjectsFromFile()
                                            End If
                                        End If
                                        DrawState.MARKER_INSIDE_ZONEFlg = False

                                    End If

                                End If

                                ' Focus returns to txtM except in mode 4, and in mode 7 only when
                                ' _sampleCount2 is -1.
                                If Not (DrawState.DrawMode = 4) Then
                                    If Not DrawState.DrawMode = 7 Then
                                        My.Forms.MDIParent1.txtM.Focus()
                                    End If

                                    If DrawState.DrawMode = 7 And _sampleCount2 = -1 Then
                                        My.Forms.MDIParent1.txtM.Focus()
                                    End If
                                End If

                            End If

                        End If

                        ' With the mouse not down, focus always goes to txtM, whatever the drawing
                        ' mode.
                        If Not DrawState.MouseIsDown Then
                            My.Forms.MDIParent1.txtM.Focus()
                        End If

                        ' Flag30 is cleared again after any dialog or drawing step, then the
                        ' status bar is updated and both pictures are invalidated so they repaint
                        ' with the new state. Only the fall-through branch reaches these steps.
                        EncoderState.Flag30 = False

                        My.Forms.MDIParent1.UpdateStatusBar()

                        picWattefall.Invalidate()
                        picAscan.Invalidate()

                    End If

                End If

            End If
        End If

    End Sub

End Class
End Namespace
