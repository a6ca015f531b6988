' Places angled lines on the waterfall picture and labels each one. UpdateVelocityLines turns the
' mouse point and the angle from MDIParent1 into the line's two end points in sample units and
' stores them in HyperbolaState at NextLineIndex. It then copies every line into MDIParent1 list
' boxes, derives a per-line value from the two velocities, Wavelength and iCoff, rebuilds
' LstLineDCl and LstLineDL, and calls PutLabel_Line. The labels live both in _labelArray and as
' children of picWattefall, which the label and delete methods read and change. ComputeSlope and
' ComputeSlopeFromProbe set _channelOffset, and RefreshDisplay sets Gain and repaints the views.
Option Strict Off
Option Explicit On
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes into the HyperbolaState arrays at NextLineIndex, so they need at least NextLineIndex
    ''' + 1 elements. The list boxes need LineIndex + 1 items, because assigning Items(i) replaces
    ''' an existing item and an index past the end throws.
    ''' </summary>
    Public Sub UpdateVelocityLines()
        Dim x1, y1 As Single
        Dim StartX_L As Long
        Dim ptrX As Short
        If HorizontalScroll.Value < 0 Then
            StartX_L = 0
        Else
            StartX_L = HorizontalScroll.Value
        End If
        HyperbolaState.IsVelocityEnabled = False
        HyperbolaState.CenterX = EncoderState.Factor20
        HyperbolaState.BottomY = EncoderState.WaterfallMouseY
        x1 = EncoderState.Factor20
        y1 = EncoderState.WaterfallMouseY
        ' With LineAngle in degrees times DegToRad as the radian argument, a utAngle of 30 gives
        ' 150. For LineLength 100 that gives TopY = y1 - 50 and MidX = x1 - 86.6, so the top end
        ' lies up and to the left.
        HyperbolaState.LineAngle = 180 - My.Forms.MDIParent1.utAngle.Value
        HyperbolaState.TopY = CSng(y1 - HyperbolaState.LineLength * Math.Sin(HyperbolaState.LineAngle * HyperbolaState.DegToRad))
        HyperbolaState.MidX = CSng(HyperbolaState.LineLength * Math.Cos(HyperbolaState.LineAngle * HyperbolaState.DegToRad) + x1)
        ' Converts a picture x to a sample index, truncated, plus the scroll start, less one. For
        ' example, MidX 200, _windowSize 1000, PixelScale 800 and scroll 40 give 250 + 40 - 1 =
        ' 289.
        HyperbolaState.X1 = Fix(HyperbolaState.MidX * _windowSize / PixelScale) + StartX_L - 1
        HyperbolaState.X2 = Fix(HyperbolaState.CenterX * _windowSize / PixelScale) + StartX_L - 1
        ' Converts picture y to a sample number. TopY 150, MaxIndex - MinIndex 512 and height 300
        ' give 256; CInt rounds to the nearest integer.
        HyperbolaState.SampleNumber = CInt(HyperbolaState.TopY * (MaxIndex - MinIndex) / picWattefall.Height)
        HyperbolaState.Y1 = HyperbolaState.SampleNumber
        ' The top end (X1, Y1) goes into LnPointY/LnPoint2Y and the bottom end into
        ' LnPointY2/LnPoint2Y2. PutLabel_Line places labels from the first pair only.
        HyperbolaState.LnPointY(HyperbolaState.NextLineIndex) = HyperbolaState.X1
        HyperbolaState.LnPoint2Y(HyperbolaState.NextLineIndex) = HyperbolaState.SampleNumber
        HyperbolaState.SampleNumber = CInt(HyperbolaState.BottomY * (MaxIndex - MinIndex) / picWattefall.Height)
        HyperbolaState.Y2 = HyperbolaState.SampleNumber
        HyperbolaState.LnPointY2(HyperbolaState.NextLineIndex) = HyperbolaState.X2
        HyperbolaState.LnPoint2Y2(HyperbolaState.NextLineIndex) = HyperbolaState.SampleNumber
        Apply_SetVelocityLine()
        ptrX = 0
        While ptrX <= HyperbolaState.LineIndex
            My.Forms.MDIParent1.X1ListBox.Items(ptrX) = HyperbolaState.LnPointY(ptrX)
            My.Forms.MDIParent1.lstY1.Items(ptrX) = HyperbolaState.LnPoint2Y(ptrX)
            My.Forms.MDIParent1.lstX2.Items(ptrX) = HyperbolaState.LnPointY2(ptrX)
            My.Forms.MDIParent1.lstY2.Items(ptrX) = HyperbolaState.LnPoint2Y2(ptrX)
            ptrX = CShort(ptrX + 1)
        End While
        Dim DCL_Shallow As Double
        Dim DCL_Deep As Double
        Dim DepthLineIntersec As Long
        Dim SurfaceGaus As Double

        ' Each term is (velocity × 1e-9 × Wavelength)². For velocities 1e8 and 2e8 with Wavelength
        ' 1, they are 0.01 and 0.04; iCoff 0.1 then gives iengin 3.
        DCL_Shallow = (HyperbolaState.Velocity_Shallow * 1.0E-9 * HyperbolaState.Wavelength) ^ 2
        DCL_Deep = (HyperbolaState.Velocity_Deep * 1.0E-9 * HyperbolaState.Wavelength) ^ 2
        DepthLineIntersec = CLng(HyperbolaState.Wavelength ^ 2)
        SurfaceGaus = HyperbolaState.iCoff ^ 2
        ' A zero iCoff steps LineIndex back instead of dividing by zero. A negative iCoff passes
        ' both tests, leaving LineIndex and the labels unchanged.
        If HyperbolaState.iCoff = 0 Then
            HyperbolaState.LineIndex -= 1
            Exit Sub
        End If
        If HyperbolaState.iCoff > 0 Then
            Dim iengin As Double
            Dim ideep As Double
            ' When DCL_Deep is below DCL_Shallow, iengin is negative and its square root is NaN.
            ' NaN fails both the = 0 and > 0 tests, so nothing is stored.
            iengin = (DCL_Deep - DCL_Shallow) / SurfaceGaus
            ideep = HyperbolaState.Wavelength / iengin ^ 0.5 * 1.0E-9
            If ideep = 0.0 Then
                HyperbolaState.LineIndex -= 1
                Exit Sub
            End If
            If ideep > 0 Then
                ' Stores the new values at NextLineIndex, then rebuilds both arrays from the whole
                ' lists so they hold LineIndex + 1 entries. PutLabel_Line reads LstLineDCl, so it
                ' must run after this.
                My.Forms.MDIParent1.lstSpeedL.Items(HyperbolaState.NextLineIndex) = ideep
                My.Forms.MDIParent1.DcLimitList.Items(HyperbolaState.NextLineIndex) = iengin
                HyperbolaState.LstLineDCl = New Single(HyperbolaState.LineIndex) {}
                HyperbolaState.LstLineDL = New Single(HyperbolaState.LineIndex) {}
                ptrX = 0
                While ptrX <= HyperbolaState.LineIndex
                    HyperbolaState.LstLineDCl(ptrX) = CSng(My.Forms.MDIParent1.lstSpeedL.Items(ptrX))
                    ptrX = CShort(ptrX + 1)
                End While
                ptrX = 0
                While ptrX <= HyperbolaState.LineIndex
                    HyperbolaState.LstLineDL(ptrX) = CSng(My.Forms.MDIParent1.DcLimitList.Items(ptrX))
                    ptrX = CShort(ptrX + 1)
                End While
                PutLabel_Line()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows labels 0 to LastIndex on picWattefall, bold for ActiveIndex and regular for the rest.
    ''' Under On Error Resume Next, a failing step, such as a Nothing entry in _labelArray, is
    ''' passed over and the loop goes on.
    ''' </summary>
    Public Sub SelectLabels()
        On Error Resume Next
        Dim ptrBV As Short
        Dim SetFont, NormalFont As Font
        SetFont = New Font(StringTable.DecodeString(3078), 9, FontStyle.Bold)
        NormalFont = New Font(StringTable.DecodeString(3078), 9, FontStyle.Regular)
        ptrBV = 0
        While ptrBV <= HyperbolaState.LastIndex
            Dim LabelTemp As Label
            LabelTemp = _labelArray(ptrBV)
            LabelTemp.Parent = picWattefall
            ' The two tests are complementary, so exactly one font is set on each pass.
            If ptrBV = HyperbolaState.ActiveIndex Then
                LabelTemp.Font = SetFont
            End If
            If ptrBV <> HyperbolaState.ActiveIndex Then
                LabelTemp.Font = NormalFont
            End If
            LabelTemp.Visible = True
            ' Any earlier Click handler is taken off first, so each label keeps exactly one.
            RemoveHandler LabelTemp.Click, AddressOf OnLabelClick
            AddHandler LabelTemp.Click, AddressOf OnLabelClick
            LabelTemp = Nothing
            ptrBV = CShort(ptrBV + 1)
        End While
    End Sub

    ''' <summary>
    ''' Works like SelectLabels, but walks 0 to LineIndex and makes the NextLineIndex label bold.
    ''' </summary>
    Public Sub SelectLabelsLine()
        On Error Resume Next
        Dim ptrBV As Short
        Dim SetFont, NormalFont As Font
        SetFont = New Font(StringTable.DecodeString(3078), 9, FontStyle.Bold)
        NormalFont = New Font(StringTable.DecodeString(3078), 9, FontStyle.Regular)
        ptrBV = 0
        While ptrBV <= HyperbolaState.LineIndex
            Dim LabelTemp As Label
            LabelTemp = _labelArray(ptrBV)
            LabelTemp.Parent = picWattefall
            If ptrBV = HyperbolaState.NextLineIndex Then
                LabelTemp.Font = SetFont
            End If
            If ptrBV <> HyperbolaState.NextLineIndex Then
                LabelTemp.Font = NormalFont
            End If
            LabelTemp.Visible = True
            RemoveHandler LabelTemp.Click, AddressOf OnLabelClick
            AddHandler LabelTemp.Click, AddressOf OnLabelClick
            LabelTemp = Nothing
            ptrBV = CShort(ptrBV + 1)
        End While
    End Sub

    ''' <summary>
    ''' Runs only when LineIndex is above 0. RemoveAt shifts later children down, so increasing
    ''' indexes remove every other child. The LineIndex + 1 outer rounds repeat this on what
    ''' remains, and a last RemoveAt(0) takes one more.
    ''' </summary>
    Public Sub DeleteLabelsLine()
        On Error Resume Next
        Dim cVr, cHr As Integer
        If HyperbolaState.LineIndex > 0 Then
            cVr = 0
            While cVr <= HyperbolaState.LineIndex
                cHr = picWattefall.Controls.Count - 1
                Dim ctrl As Integer
                ctrl = 0
                While ctrl <= cHr - 1
                    picWattefall.Controls.RemoveAt(ctrl)
                    ctrl += 1
                End While
                cVr = cVr + 1
            End While
            picWattefall.Controls.RemoveAt(0)
        End If
    End Sub


    ''' <summary>
    ''' Exits when HypLabel.Text matches a table string. Otherwise it builds labels, disposes
    ''' picWattefall's children, and builds the final labels with unit scaling, a shared font, edge
    ''' placement and a click handler.
    ''' </summary>
    Public Sub PutLabel_Line()
        On Error Resume Next
        Dim cHr, ctrl As Short
        Dim L, T As Single
        Dim MtmStartXBV, MtmStartX As Long
        If HypLabel.Text = StringTable.DecodeString(12172) Then Exit Sub
        ReDim _labelArray(HyperbolaState.LineIndex)
        ' The origin follows the scroll position, clamped at 0 and less one, as in
        ' UpdateVelocityLines.
        MtmStartXBV = Math.Max(HorizontalScroll.Value, 0) - 1
        If _sampleCount3 < _windowSize Then
            MtmStartX = _sampleCount3 - 1
        Else
            MtmStartX = _windowSize - 1
        End If

        ctrl = 0
        While ctrl <= HyperbolaState.LineIndex
            _labelArray(ctrl) = New Label
            ' Inverts the mapping in UpdateVelocityLines. Sample 289 minus origin 39 is 250, and
            ' 250 × 800 / 1000 gives 200 px, back to MidX.
            L = (HyperbolaState.LnPointY(ctrl) - MtmStartXBV) * PixelScale / _windowSize
            ' Converts the sample back to pixels: 256 × 300 / 512 = 150.
            T = HyperbolaState.LnPoint2Y(ctrl) * picWattefall.Height / (MaxIndex - MinIndex)

            Dim labeltemp As Label
            labeltemp = _labelArray(ctrl)
            With labeltemp
                .Height = 61
                .Width = 24
                .Tag = ctrl
                .Left = L
                .Parent = picWattefall
                .Text = Format(HyperbolaState.LstLineDCl(ctrl), StringTable.DecodeString(62696))
                .AutoSize = True
                ' Puts the label's bottom edge 10 px above the point, using the label's current
                ' Height.
                .Top = T - labeltemp.Height - 10
                .BackColor = Color.White
                .Visible = True
            End With
            labeltemp = Nothing
            ctrl += 1
        End While


        ' Disposing a control also takes it out of picWattefall.Controls, so the collection
        ' shrinks as j grows; DisposeChildAt(0) then takes one more.
        cHr = 0
        While cHr <= HyperbolaState.LineIndex
            ctrl = picWattefall.Controls.Count - 1
            Dim j As Short
            j = 0
            While j <= ctrl - 1
                DisposeChildAt(j)
                j += 1
            End While
            cHr = CShort(cHr + 1)
        End While
        DisposeChildAt(0)

        Dim FontBV As Font

        ' Reallocating drops the first-pass labels from _labelArray before the final set is built.
        ReDim _labelArray(HyperbolaState.LineIndex)
        FontBV = New Font(StringTable.DecodeString(3078), 9, FontStyle.Regular)
        cHr = 0
        While cHr <= HyperbolaState.LineIndex
            _labelArray(cHr) = New Label
            L = (HyperbolaState.LnPointY(cHr) - MtmStartXBV) * PixelScale / _windowSize
            T = HyperbolaState.LnPoint2Y(cHr) * picWattefall.Height / (MaxIndex - MinIndex)
            With _labelArray(cHr)
                .Height = 61
                .Width = 24
                .Tag = cHr
                .Left = L
                .Parent = picWattefall
                ' Modes 2 and 3 scale the shown value by 3.2808399, so 2 is shown as 6.5616798
                ' before formatting.
                If _unitMode = 2 Or _unitMode = 3 Then
                    Dim T2 As Single = CSng(HyperbolaState.LstLineDCl(cHr) * 3.2808399)
                    .Text = Format(T2, StringTable.DecodeString(62696))
                Else
                    .Text = Format(HyperbolaState.LstLineDCl(cHr), StringTable.DecodeString(62696))
                End If
                .AutoSize = True
                .Top = T - _labelArray(cHr).Height - 10
                .BackColor = Color.White
                .Font = FontBV
                .Visible = True
                ' A label that would pass the right edge flips to the left of the point. With
                ' width 300, L 280 and label width 40, Left becomes 235. A label above the top
                ' moves below the point.
                If (.Left + .Width > picWattefall.Width) Then
                    .Left = L - .Width - 5
                End If
                If .Top < 0 Then
                    .Top = T + .Height + 10
                End If
                ' Only this pass attaches OnLabelClick. SelectLabels and SelectLabelsLine remove
                ' the handler and add it again, so each label keeps one handler.
                AddHandler .Click, AddressOf OnLabelClick

            End With
            cHr = CShort(cHr + 1)
        End While
    End Sub

    ''' <summary>
    ''' Scans right from _channelHead while the next value is positive, until a step no longer
    ''' rises, and sets _markerSize one before that step. It scans left for a negative previous
    ''' value at or above the current one. For v = [-1,-1,-3,0,2,4,3] and head 3, the markers are 4
    ''' and 1, and the slope is (2 - (-1)) / 3 = 1. A zero marker leaves _channelOffset at 0.
    ''' </summary>
    Private Sub ComputeSlope()
        Dim i As Integer
        Dim Tan_Alpha1 As Single
        Dim OS As Single
        Dim DL As Single
        _markerOffset = 0
        Dim TempNextY As Integer
        _channelOffset = 0
        _markerSize = 0
        ' The loop reads i + 1 up to _sampleCount, so _sweepValues needs at least _sampleCount + 1
        ' elements. _markerSize is reset to 0 here and stays 0 if no peak is found.
        For i = (_channelHead + 1) To (_sampleCount - 1)
            TempNextY = i + 1
            If _sweepValues(TempNextY) > 0 Then
                Tan_Alpha1 = _sweepValues(TempNextY) - _sweepValues(i)
                If Tan_Alpha1 <= 0 Then
                    _markerSize = i - 1
                    Exit For
                End If
            End If
        Next i

        For i = _channelHead To 1 Step -1
            TempNextY = i - 1
            If _sweepValues(TempNextY) < 0 Then
                Tan_Alpha1 = _sweepValues(i) - _sweepValues(TempNextY)
                If Tan_Alpha1 <= 0 Then
                    _markerOffset = i - 1
                    Exit For
                End If
            End If
        Next i

        If _markerOffset <> 0 And _markerSize <> 0 Then
            OS = (_sweepValues(CInt(_markerSize)) - _sweepValues(CInt(_markerOffset)))
            DL = _markerSize - _markerOffset
            _channelOffset = OS / DL
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Uses the same marker search and slope as ComputeSlope, but over EncoderState.Factors03
    ''' instead of _sweepValues.
    ''' </summary>
    Private Sub ComputeSlopeFromProbe()
        Dim i As Integer
        Dim Tan_Alpha1 As Single
        Dim OS As Single
        Dim DL As Single
        _markerOffset = 0
        Dim TempNextY As Integer
        _channelOffset = 0
        _markerSize = 0
        For i = (_channelHead + 1) To (_sampleCount - 1)
            TempNextY = i + 1
            If EncoderState.Factors03(TempNextY) > 0 Then
                Tan_Alpha1 = EncoderState.Factors03(TempNextY) - EncoderState.Factors03(i)
                If Tan_Alpha1 <= 0 Then
                    _markerSize = i - 1
                    Exit For
                End If
            End If
        Next i

        For i = _channelHead To 1 Step -1
            TempNextY = i - 1
            If EncoderState.Factors03(TempNextY) < 0 Then
                Tan_Alpha1 = EncoderState.Factors03(i) - EncoderState.Factors03(TempNextY)
                If Tan_Alpha1 <= 0 Then
                    _markerOffset = i - 1
                    Exit For
                End If
            End If
        Next i
        If _markerOffset <> 0 And _markerSize <> 0 Then
            OS = (EncoderState.Factors03(CInt(_markerSize)) - EncoderState.Factors03(CInt(_markerOffset)))
            DL = _markerSize - _markerOffset
            _channelOffset = OS / DL
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Disposes the child first, so the Any check sees only the remaining children. The font is
    ''' disposed only when it is not the parent's font and no remaining child shares it, as the
    ''' FontBV labels do.
    ''' </summary>
    Private Sub DisposeChildAt(ByVal index As Integer)
        Dim child As Control = picWattefall.Controls(index)
        Dim childFont As Font = child.Font
        child.Dispose()
        If childFont IsNot picWattefall.Font AndAlso Not picWattefall.Controls.Cast(Of Control)().Any(Function(c) c.Font Is childFont) Then childFont.Dispose()
    End Sub

    Private Sub RefreshDisplay()
        ' This scales WaterfallMouseY from picture pixels to depth units. For example, 150 px, _depthScale
        ' 10 and height 300 give 5.
        SignalBuffers.Gain = EncoderState.WaterfallMouseY * _depthScale / picWattefall.Height
        ' Invalidate only queues repaints, so the controls paint later with the new Gain and
        ' _markerY.
        picWattefall.Invalidate()
        ' The marker sits 12 px below WaterfallMouseY.
        _markerY = EncoderState.WaterfallMouseY + 12
        Ruler_Left.Invalidate()
        picAscan.Invalidate()
    End Sub
End Class
End Namespace
