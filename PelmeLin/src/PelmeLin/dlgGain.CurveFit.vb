' Fits and applies a piecewise-linear gain curve for the A-scan shown in this dialog. Gain set
' points are held in dB in EncoderState.Factors10, and set point k spans samples
' _averageWindow*(k-1) to _averageWindow*k of _gainValues. CalculateGainCurve searches these
' points from the last one backwards so that _gainValues times _echoWeights reaches a target peak.
' The point-box handlers each write one typed dB value, rebuild _gainValues through BuildGainTable
' or ComputeGainCurve, and multiply a copy of _ascanData by it. ResetGainCurve sets _gainValues
' back to unity.
Imports App

Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fits the gain points, in dB, from the last point backwards so the gained trace (_gainValues
    ''' times _echoWeights) peaks near ymax or ymin without reaching the AmplitudeMax limit. Results go
    ''' to EncoderState.Factors10 and _gainValues.
    ''' </summary>
    Private Sub CalculateGainCurve()
        ' Any runtime error, such as an index past the end of _gainValues or _echoWeights, is
        ' skipped, and the fit carries on with the next statement.
        On Error Resume Next
        Dim nCP, n As Integer
        Dim P As Boolean = False
        ' GT and G_TempCEU are Long, so each gained sample is rounded to a whole number before the
        ' peak tests; for example 1.122 * 45 = 50.49 becomes 50.
        Dim GT As Long
        Dim GUP As Single
        Dim stepIn As Single
        Dim G_TempCEU As Long
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer
        Dim G_Tempn As Integer
        Dim ymax, ymin As Integer

        Dim Val As Double
        Dim Bb As Long
        Dim hasEcho As Boolean

        Bb = 2 * EncoderState.SampleCount

        ' Factors10 gets indexes 0 to GainSetPointCount, and every point starts at 1, which the
        ' formulas below read as 1 dB. Points 0 and 1 are never searched, so they keep that value.
        ReDim EncoderState.Factors10(EncoderState.GainSetPointCount)
        For n = 0 To EncoderState.GainSetPointCount
            EncoderState.Factors10(n) = 1
        Next n
        ymax = 0
        ' ymax is the largest echo weight in samples 2 to _averageWindow. It starts at 0, so it is
        ' never negative, and this early window sets the target for the whole curve.
        For k = 2 To _averageWindow
            nCP = _echoWeights(k)
            If (nCP > ymax) Then
                ymax = nCP
            End If
        Next k
        ' A peak at or above AmplitudeMax is pulled down to 80% of it, so the target stays below the
        ' limit.
        If (ymax >= EncoderState.AmplitudeMax) Then
            ymax = EncoderState.AmplitudeMax * 0.8
        End If
        ymin = 0

        ' ymin is the most negative weight over the same window and is never above 0.
        For k = 2 To _averageWindow
            nCP = _echoWeights(k)
            If (nCP <= ymin) Then
                ymin = nCP
            End If
        Next k
        If (ymin * (-1) >= EncoderState.AmplitudeMax) Then
            ymin = EncoderState.AmplitudeMax * 0.8 * (-1)
        End If

        ' The branch follows whichever of ymax and -ymin is larger, and a tie (including both 0)
        ' picks positive; for example ymax 60 and ymin -80 give the negative branch.
        If ymin * (-1) > ymax Then
            _isPositiveDominant = False
        Else
            _isPositiveDominant = True
        End If

        If ymax = (ymin * (-1)) Then
            _isPositiveDominant = True
        End If

        If _isPositiveDominant = True Then

            P = False
            ' The last two points start at 0 dB, so the last segment begins at unity gain
            ' (10^(0/20) = 1) while only the final point is searched.
            EncoderState.Factors10(EncoderState.GainSetPointCount - 1) = 0
            EncoderState.Factors10(EncoderState.GainSetPointCount) = 0

            stepIn = 0
            stepIn = 0

            Do While P = False

                ' The final point rises in 0.01 dB steps; after 100 passes it is 1 dB, a factor of
                ' 10^(1/20), about 1.122.
                stepIn = stepIn + 0.01

                EncoderState.Factors10(EncoderState.GainSetPointCount) = (stepIn)

                EncoderState.Precision02 = Math.Pow(10, EncoderState.Factors10(EncoderState.GainSetPointCount - 1) / 20)
                EncoderState.Precision03 = Math.Pow(10, EncoderState.Factors10(EncoderState.GainSetPointCount) / 20)

                i = 0
                GT = 0
                G_Tempn = 0
                ' Gain starts at Precision02 and climbs by (Precision03 -
                ' Precision02)/_averageWindow per sample, carrying on past the set point up to
                ' SampleCount-4. For example, with a window of 10 and factors 1 and 1.122, sample
                ' i = 5 gets 1.061 and i = 10 gets 1.122.
                For n = (_averageWindow * (EncoderState.GainSetPointCount - 1)) To (EncoderState.SampleCount - 4)
                    Val = (((EncoderState.Precision03 - EncoderState.Precision02) / _averageWindow) * i) + EncoderState.Precision02
                    _gainValues(n) = Val
                    i = i + 1
                Next n


                hasEcho = False
                ' Over the last segment, up to SampleCount-6, GT keeps the highest signed gained
                ' value (starting from 0) and G_Tempn keeps the highest magnitude.
                For n = (_averageWindow * (EncoderState.GainSetPointCount - 1)) To (EncoderState.SampleCount - 6)
                    G_TempCEU = (_gainValues(n) * _echoWeights(n))
                    If _echoWeights(n) <> 0 Then hasEcho = True
                    If G_TempCEU >= GT Then GT = G_TempCEU
                    If (Math.Abs(G_TempCEU) > G_Tempn) Then G_Tempn = Math.Abs(G_TempCEU)

                Next n

                ' Stops when the segment holds no echo, as no gain can change its peak, or when any
                ' sample's magnitude reaches 80% of AmplitudeMax, before the ymax test is reached.
                If Not hasEcho Or (G_Tempn >= EncoderState.AmplitudeMax * 0.8) Then
                    P = True
                    GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
                    Exit Do
                End If

                ' Setting P ends the loop after this pass, so the final point keeps the first step
                ' at which the gained peak passes ymax.
                If (GT > ymax) Then
                    P = True
                    GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
                End If

            Loop

            GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
            ' Working backwards, each point j is searched with all later points fixed. Point j-1
            ' is not fitted yet and still holds 1 dB, so segment j starts from about 1.122.
            For j = EncoderState.GainSetPointCount - 1 To 2 Step -1
                stepIn = 0
                P = False
                GUP = EncoderState.Factors10(j + 1)
                If (j = EncoderState.GainSetPointCount - 1) Then
                    GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
                End If
                Do While P = False

                    ' Inner points move in coarser 0.1 dB steps starting from 0.1 dB. Stepping
                    ' only raises the gain, so a point that is stepped never ends below 0.1 dB.
                    stepIn = stepIn + 0.1
                    EncoderState.Factors10(j) = stepIn
                    EncoderState.Precision02 = Math.Pow(10, (EncoderState.Factors10(j - 1) / 20))
                    EncoderState.Precision03 = Math.Pow(10, (EncoderState.Factors10(j) / 20))
                    i = 0
                    GT = 0
                    G_Tempn = 0
                    ' The left segment covers _averageWindow+1 samples, both ends included, and
                    ' only its signed peak GT is tested against ymax.
                    For n = _averageWindow * (j - 1) To _averageWindow * j
                        Val = (((EncoderState.Precision03 - EncoderState.Precision02) / _averageWindow) * i) + EncoderState.Precision02
                        _gainValues(n) = Val
                        G_TempCEU = _gainValues(n) * _echoWeights(n)
                        If G_TempCEU >= GT Then GT = G_TempCEU

                        i = i + 1
                    Next n
                    EncoderState.Precision02 = Math.Pow(10, (EncoderState.Factors10(j) / 20))
                    EncoderState.Precision03 = Math.Pow(10, (EncoderState.Factors10(j + 1) / 20))
                    i = 0
                    ' The right segment is refilled from point j to the already fitted point j+1,
                    ' so the curve stays continuous at j; filling stops before SampleCount-1.
                    For n = _averageWindow * j To _averageWindow * (j + 1)
                        If n >= (EncoderState.SampleCount - 1) Then
                            Exit For
                        End If
                        Val = (((EncoderState.Precision03 - EncoderState.Precision02) / _averageWindow) * i) + EncoderState.Precision02
                        _gainValues(n) = Val
                        i = i + 1

                    Next n

                    If (GT > ymax) Then
                        P = True
                        GUP = EncoderState.Factors10(j)
                        Exit Do
                    End If

                    ' The echo and magnitude test spans both segments around point j, stopping
                    ' before SampleCount-6. If neither segment holds an echo, the loop ends after
                    ' one pass with point j at 0.1 dB.
                    hasEcho = False
                    For n = _averageWindow * (j - 1) To _averageWindow * (j + 1)
                        If n >= (EncoderState.SampleCount - 6) Then Exit For
                        G_TempCEU = _gainValues(n) * _echoWeights(n)
                        If _echoWeights(n) <> 0 Then hasEcho = True

                        If (Math.Abs(G_TempCEU) > G_Tempn) Then
                            G_Tempn = Math.Abs(G_TempCEU)
                        End If
                    Next n
                    ' With no echo around this point, no gain can change the peak.
                    If Not hasEcho Then Exit Do
                    ' Inner points stop at 90% of AmplitudeMax, a looser limit than the 80% used
                    ' for the last point.
                    If (G_Tempn >= EncoderState.AmplitudeMax * 0.9) Then
                        P = True
                        Exit Do

                    End If

                Loop
            Next j


        End If
        ' This branch mirrors the positive one: GT tracks the lowest signed gained value, starting
        ' from 0, and the search stops once it is at or below ymin.
        If _isPositiveDominant = False Then
            P = False
            EncoderState.Factors10(EncoderState.GainSetPointCount - 1) = 0
            EncoderState.Factors10(EncoderState.GainSetPointCount) = 0

            stepIn = 0
            stepIn = 0

            Do While P = False

                stepIn = stepIn + 0.01

                EncoderState.Factors10(EncoderState.GainSetPointCount) = (stepIn)

                EncoderState.Precision02 = Math.Pow(10, EncoderState.Factors10(EncoderState.GainSetPointCount - 1) / 20)
                EncoderState.Precision03 = Math.Pow(10, EncoderState.Factors10(EncoderState.GainSetPointCount) / 20)

                i = 0
                GT = 0
                G_Tempn = 0
                For n = (_averageWindow * (EncoderState.GainSetPointCount - 1)) To (EncoderState.SampleCount - 4)
                    Val = (((EncoderState.Precision03 - EncoderState.Precision02) / _averageWindow) * i) + EncoderState.Precision02
                    _gainValues(n) = Val
                    i = i + 1
                Next n

                hasEcho = False
                For n = (_averageWindow * (EncoderState.GainSetPointCount - 1)) To (EncoderState.SampleCount - 6)
                    G_TempCEU = (_gainValues(n) * _echoWeights(n))
                    If _echoWeights(n) <> 0 Then hasEcho = True
                    If G_TempCEU < GT Then GT = G_TempCEU
                    If (Math.Abs(G_TempCEU) > G_Tempn) Then G_Tempn = Math.Abs(G_TempCEU)

                Next n

                If Not hasEcho Or (G_Tempn >= EncoderState.AmplitudeMax * 0.8) Then
                    P = True
                    GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
                    Exit Do
                End If

                If (GT <= ymin) Then
                    P = True
                    GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
                End If

            Loop

            GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
            For j = EncoderState.GainSetPointCount - 1 To 2 Step -1
                stepIn = 0
                P = False
                GUP = EncoderState.Factors10(j + 1)
                If (j = EncoderState.GainSetPointCount - 1) Then
                    GUP = EncoderState.Factors10(EncoderState.GainSetPointCount)
                End If
                Do While P = False

                    stepIn = stepIn + 0.1
                    EncoderState.Factors10(j) = stepIn
                    EncoderState.Precision02 = Math.Pow(10, (EncoderState.Factors10(j - 1) / 20))
                    EncoderState.Precision03 = Math.Pow(10, (EncoderState.Factors10(j) / 20))
                    i = 0
                    GT = 0
                    G_Tempn = 0
                    For n = _averageWindow * (j - 1) To _averageWindow * j
                        Val = (((EncoderState.Precision03 - EncoderState.Precision02) / _averageWindow) * i) + EncoderState.Precision02
                        _gainValues(n) = Val
                        G_TempCEU = _gainValues(n) * _echoWeights(n)
                        If G_TempCEU < GT Then GT = G_TempCEU

                        i = i + 1
                    Next n
                    EncoderState.Precision02 = Math.Pow(10, (EncoderState.Factors10(j) / 20))
                    EncoderState.Precision03 = Math.Pow(10, (EncoderState.Factors10(j + 1) / 20))
                    i = 0
                    For n = _averageWindow * j To _averageWindow * (j + 1)
                        If n >= (EncoderState.SampleCount - 1) Then
                            Exit For
                        End If
                        Val = (((EncoderState.Precision03 - EncoderState.Precision02) / _averageWindow) * i) + EncoderState.Precision02
                        _gainValues(n) = Val
                        i = i + 1

                    Next n
                    ' This is the mirrored peak test; for example GT -81 against ymin -80 stops
                    ' the search at the current step of point j.
                    If (GT <= ymin) Then
                        P = True
                        GUP = EncoderState.Factors10(j)
                        Exit Do
                    End If

                    hasEcho = False
                    For n = _averageWindow * (j - 1) To _averageWindow * (j + 1)
                        If n >= (EncoderState.SampleCount - 6) Then Exit For
                        G_TempCEU = _gainValues(n) * _echoWeights(n)
                        If _echoWeights(n) <> 0 Then hasEcho = True

                        If (Math.Abs(G_TempCEU) > G_Tempn) Then
                            G_Tempn = Math.Abs(G_TempCEU)
                        End If
                    Next n
                    ' With no echo around this point, no gain can change the peak.
                    If Not hasEcho Then Exit Do
                    If (G_Tempn >= EncoderState.AmplitudeMax * 0.9) Then
                        P = True
                        Exit Do

                    End If
                Loop
            Next j

        End If

        ' _gainCalculated marks that _gainValues now holds a fitted curve. Outside interactive
        ' mode the A-scan is only redrawn; otherwise ProcessGainFile is called instead.
        _gainCalculated = True

        If Not RunFlags.IsInteractive Then
            Me.picAscan.Refresh()
        Else
            ProcessGainFile()
        End If

    End Sub

    ''' <summary>
    ''' The tenth point box writes Factors10(9), rebuilds the curve and reapplies it to the A-scan.
    ''' Any conversion or index error jumps to ErrExit and skips the redraw.
    ''' </summary>
    Private Sub ApplyPoint9Value(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GainPoint10.TextChanged
        On Error GoTo ErrExit

        Dim i As Integer

        ' Text changes made while _isLoading is set are ignored.
        If _isLoading = True Then Exit Sub

        ' The point count is read from the combo text on every change; text that isn't a number
        ' raises an error and jumps to ErrExit.
        EncoderState.GainSetPointCount = cmbGainPoints.Text

        Dim GCount As Short = 9
        Dim n As Short
        Dim GText As String

        GText = GainPoint10.Text

        ' When the decimal comma isn't in use, one table string is replaced by another and written
        ' back. Setting Text raises TextChanged again, so the handler reruns with the new text.
        If EncoderState.UsesDecimalComma = False Then
            If GText.Contains(StringTable.DecodeString(4852)) Then
                GText = GText.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
                GainPoint10.Text = GText
            End If
        End If

        ' After CreatAscan_Array, the first SampleCount samples of _ascanData are copied to
        ' _ascanBackup, and the loop below writes gained values back into _ascanData from that
        ' copy. The extra last entry of the backup stays 0.
        Call CreatAscan_Array()
        ReDim _ascanBackup(EncoderState.SampleCount)
        Array.Copy(_ascanData, _ascanBackup, EncoderState.SampleCount)


        EncoderState.Factors10(GCount) = GainPoint10.Text

        ' Either of the two named functions selects BuildGainTable; any other selection uses
        ' ComputeGainCurve.
        If (cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName) Then
            BuildGainTable()
        Else
            ComputeGainCurve()
        End If

        ' The marker height maps dB onto the picture box, with _lowerLimit at the bottom and
        ' _upperLimit at the top; for example height 200, limits 0 and 40, and 10 dB give 200 -
        ' 10*200/40 = 150.
        For n = 0 To EncoderState.GainSetPointCount - 1
            _ascanYPositions(n) = picAscan.Height - (EncoderState.Factors10(n) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        Next
        For i = 0 To EncoderState.SampleCount - 1
            Dim DD1 As Single
            ' Sample i uses gain entry i+1, so _gainValues needs at least SampleCount+1 entries.
            DD1 = _ascanBackup(i) * _gainValues(i + 1)
            _ascanData(i) = DD1
        Next

        picAscan.Refresh()
        Exit Sub

ErrExit:

    End Sub

    ''' <summary>
    ''' Selecting an item does nothing here; the point count is read from cmbGainPoints.Text
    ''' whenever a point box changes.
    ''' </summary>
    Private Sub cmbGainPoints_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGainPoints.SelectedIndexChanged


    End Sub
    Private Sub HandleNoopEventTwo(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Any text change in txtWS resets the gain curve, redraws the A-scan and shows _dataFilePath
    ''' on Button7.
    ''' </summary>
    Private Sub ResetGainCurve(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtWS.TextChanged
        On Error GoTo err_ex

        ' ReDim without Preserve zero-fills the array, so entries above TotalTraceCount stay 0 and those up
        ' to TotalTraceCount become unity.
        ReDim _gainValues(EncoderState.SampleCount)

        Dim n As Long

        ' The loop runs to TotalTraceCount inclusive. If that exceeds SampleCount, the write past
        ' the end jumps to err_ex, skipping the redraw and the caption.
        For n = 0 To EncoderState.TotalTraceCount
            _gainValues(n) = 1
        Next

        picAscan.Refresh()
        Button7.Text = _dataFilePath

        Exit Sub

err_ex:

    End Sub

    Private Sub picRRuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picRRuler.Click

    End Sub

    ''' <summary>
    ''' This follows the same steps as ApplyPoint9Value, but for the ninth point box and
    ''' Factors10(8).
    ''' </summary>
    Private Sub ApplyPoint8Value(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GainPoint9.TextChanged
        On Error GoTo ErrExit

        Dim i As Integer

        ' The white background is set before the loading check, so it is reset even while the form
        ' loads.
        GainPoint9.BackColor = Color.White

        If _isLoading = True Then Exit Sub

        EncoderState.GainSetPointCount = cmbGainPoints.Text

        Dim GCount As Short = 8
        Dim n As Short
        Dim GText As String

        GText = GainPoint9.Text

        If EncoderState.UsesDecimalComma = False Then
            If GText.Contains(StringTable.DecodeString(4852)) Then
                GText = GText.Replace(StringTable.DecodeString(4852), StringTable.DecodeString(6080))
                GainPoint9.Text = GText
            End If
        End If

        Call CreatAscan_Array()
        ReDim _ascanBackup(EncoderState.SampleCount)
        Array.Copy(_ascanData, _ascanBackup, EncoderState.SampleCount)


        EncoderState.Factors10(GCount) = GainPoint9.Text

        If (cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName) Then
            BuildGainTable()
        Else
            ComputeGainCurve()
        End If

        For n = 0 To EncoderState.GainSetPointCount - 1
            _ascanYPositions(n) = picAscan.Height - (EncoderState.Factors10(n) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        Next
        For i = 0 To EncoderState.SampleCount - 1
            Dim DD1 As Single
            ' As above, sample i uses gain entry i+1.
            DD1 = _ascanBackup(i) * _gainValues(i + 1)
            _ascanData(i) = DD1
        Next

        picAscan.Refresh()
        Exit Sub

ErrExit:

    End Sub

End Class
End Namespace
