Namespace PelmeLin
Partial Public Class dlgGain
    Inherits System.Windows.Forms.Form


    Private Sub ProcessPoint1(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainPoint1.TextChanged
        ' Any failure below, such as empty or non-numeric text in a box or in cmbGainPoints, jumps
        ' to Err_ and leaves the sub silently. Values stored before the failure are kept.
        On Error GoTo Err_

        ' Set initial color to white (so we can identify the errored/invalid text box color)
        GainPoint1.BackColor = Color.White

        ' The colour reset above still runs while loading; only the recalculation is skipped.
        If _isLoading = True Then
            Exit Sub
        End If

        'Set the number of gain points
        App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)

        Dim i As Int16 = 0
        Dim GainPoint As Int16

        ' Here the trace is rebuilt before the box text is parsed. A parse failure therefore
        ' leaves _ascanData as CreatAscan_Array produced it, without gain applied.
        CreatAscan_Array()
        ReDim _ascanBackup(App.Globals.SampleCount)
        ' The copy keeps the trace before gain is applied, so the loop below multiplies each
        ' sample once while _ascanData is overwritten. ReDim gives SampleCount + 1 slots but only
        ' SampleCount are copied, so the last slot stays zero.
        Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)

        _currentText = GainPoint1.Text
        If App.Globals.UsesDecimalComma = False Then
            If _currentText.Contains(",") Then
                ' With UsesDecimalComma clear, dots become commas only when a comma is already present.
                ' "1.5" stays as typed, while "1,2.5" becomes "1,2,5".
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        ' With UsesDecimalComma set, every dot becomes a comma, so "1.5" is parsed as "1,5". CSng reads the
        ' result using the current culture.
        If App.Globals.UsesDecimalComma Then
            If _currentText.Contains(".") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        'Read the gain point
        App.Globals.Factors10(i) = CSng(_currentText)
        ' The gain table must be rebuilt before the multiply below, which reads _gainValues.
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            BuildGainTable()
        Else
            ComputeGainCurve()
        End If

        ' Both branches give the same result for one point. A count of zero or less leaves the
        ' positions unchanged.
        If App.Globals.GainSetPointCount > 1 Then
            ' _ascanYPositions and Factors10 need at least GainSetPointCount entries. Every point is
            ' re-mapped, not only the edited one.
            For GainPoint = 0 To CInt(App.Globals.GainSetPointCount) - 1
                ' Maps a gain onto the preview with Y growing downward. A gain at _lowerLimit sits
                ' at the bottom and one at _upperLimit sits at the top. With height 200, limits 0
                ' and 40 and gain 10, Y = 200 - 10 * 200 / 40 = 150.
                _ascanYPositions(GainPoint) = picAscan.Height - (App.Globals.Factors10(GainPoint) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
            Next
        ElseIf App.Globals.GainSetPointCount = 1 Then
            _ascanYPositions(0) = picAscan.Height - (App.Globals.Factors10(0) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        End If

        'Calculate the final gain cueve
        Dim point As Integer
        Dim multi_ans As Single
        For point = 0 To CInt(App.Globals.SampleCount - 1)
            ' Each sample N is scaled by gain entry N + 1, so _gainValues must hold at least
            ' SampleCount + 1 entries. For example, sample 0 uses _gainValues(1).
            multi_ans = _ascanBackup(point) * _gainValues(point + 1)
            _ascanData(point) = multi_ans
        Next

        ' Repaints only after both the trace and the point positions are updated.
        picAscan.Refresh()

        Exit Sub

' Errors end here with no message and no colour change.
Err_:

    End Sub

    Private Sub ProcessPoint2(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainPoint2.TextChanged
        On Error GoTo Err_

        ' Set initial color to white (so we can identify the errored/invalid text box color)
        GainPoint2.BackColor = Color.White

        If _isLoading = True Then
            Exit Sub
        End If

        'Set the number of gain points
        App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)
        Dim i As Int16 = 1
        Dim GainPoint As Int16

        _currentText = GainPoint2.Text

        If App.Globals.UsesDecimalComma = False Then
            If _currentText.Contains(",") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        If App.Globals.UsesDecimalComma Then
            If _currentText.Contains(".") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        ' Unlike box 1, the text is parsed before the trace is rebuilt, so a parse failure leaves
        ' the trace and gain untouched.
        App.Globals.Factors10(i) = CSng(_currentText)

        CreatAscan_Array()
        ReDim _ascanBackup(App.Globals.SampleCount)
        Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)

        'Determine which calculation should be used
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            BuildGainTable()

        Else
            ComputeGainCurve()
        End If


        ' A count of zero runs no iterations.
        For GainPoint = 0 To CInt(App.Globals.GainSetPointCount - 1)
            _ascanYPositions(GainPoint) = picAscan.Height - (App.Globals.Factors10(GainPoint) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        Next

        'Calculate the final gain cueve
        Dim point As Integer
        Dim multi_ans As Single
        For point = 0 To CInt(App.Globals.SampleCount - 1)
            ' As in box 1, sample N uses gain entry N + 1 and reads the backup, not the scaled
            ' trace.
            multi_ans = _ascanBackup(point) * _gainValues(point + 1)
            _ascanData(point) = multi_ans
        Next

        picAscan.Refresh()
        Exit Sub

Err_:

    End Sub
    Private Sub ProcessPoint3(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainPoint3.TextChanged
        On Error GoTo Err_

        ' Set initial color to white (so we can identify the errored/invalid text box color)
        GainPoint3.BackColor = Color.White

        If _isLoading = True Then
            Exit Sub
        End If

        'Set the number of gain points
        App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)
        Dim i As Int16 = 2
        Dim GainPoint As Int16

        _currentText = GainPoint3.Text
        If App.Globals.UsesDecimalComma = False Then
            If _currentText.Contains(",") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        If App.Globals.UsesDecimalComma Then
            If _currentText.Contains(".") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        ' Box 3 writes Factors10(2). A parse failure here exits before the trace is rebuilt.
        App.Globals.Factors10(i) = CSng(_currentText)

        CreatAscan_Array()
        ReDim _ascanBackup(App.Globals.SampleCount)
        Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)

        'Determine which calculation should be used
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            BuildGainTable()

        Else
            ComputeGainCurve()
        End If

        For GainPoint = 0 To CInt(App.Globals.GainSetPointCount - 1)
            _ascanYPositions(GainPoint) = picAscan.Height - (App.Globals.Factors10(GainPoint) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        Next

        'Calculate the final gain cueve
        Dim point As Integer
        Dim multi_ans As Single
        For point = 0 To CInt(App.Globals.SampleCount - 1)
            multi_ans = _ascanBackup(point) * _gainValues(point + 1)
            _ascanData(point) = multi_ans
        Next

        picAscan.Refresh()
        Exit Sub

Err_:

    End Sub
    Private Sub ProcessPoint4(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainPoint4.TextChanged
        On Error GoTo Err_

        ' Set initial color to white (so we can identify the errored/invalid text box color)
        GainPoint4.BackColor = Color.White

        If _isLoading = True Then
            Exit Sub
        End If

        'Set the number of gain points
        App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)
        Dim i As Int16 = 3
        Dim GainPoint As Int16

        _currentText = GainPoint4.Text
        If App.Globals.UsesDecimalComma = False Then
            If _currentText.Contains(",") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        If App.Globals.UsesDecimalComma Then
            If _currentText.Contains(".") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        ' Box 4 writes Factors10(3). A parse failure here exits before the trace is rebuilt.
        App.Globals.Factors10(i) = CSng(_currentText)

        CreatAscan_Array()
        ReDim _ascanBackup(App.Globals.SampleCount)
        Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)

        'Determine which calculation should be used
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            BuildGainTable()

        Else
            ComputeGainCurve()
        End If

        For GainPoint = 0 To CInt(App.Globals.GainSetPointCount - 1)
            _ascanYPositions(GainPoint) = picAscan.Height - (App.Globals.Factors10(GainPoint) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        Next

        'Calculate the final gain cueve
        Dim point As Integer
        Dim multi_ans As Single
        For point = 0 To CInt(App.Globals.SampleCount - 1)
            multi_ans = _ascanBackup(point) * _gainValues(point + 1)
            _ascanData(point) = multi_ans
        Next

        picAscan.Refresh()
        Exit Sub

Err_:

    End Sub
    Private Sub ProcessPoint5(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainPoint5.TextChanged
        On Error GoTo Err_

        ' Set initial color to white (so we can identify the errored/invalid text box color)
        GainPoint5.BackColor = Color.White

        If _isLoading = True Then
            Exit Sub
        End If

        'Set the number of gain points
        App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)
        Dim i As Int16 = 4
        Dim GainPoint As Int16
        _currentText = GainPoint5.Text
        If App.Globals.UsesDecimalComma = False Then
            If _currentText.Contains(",") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        If App.Globals.UsesDecimalComma Then
            If _currentText.Contains(".") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        ' Box 5 writes Factors10(4). A parse failure here exits before the trace is rebuilt.
        App.Globals.Factors10(i) = CSng(_currentText)

        CreatAscan_Array()
        ReDim _ascanBackup(App.Globals.SampleCount)
        Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)

        'Determine which calculation should be used
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            BuildGainTable()

        Else
            ComputeGainCurve()
        End If

        For GainPoint = 0 To CInt(App.Globals.GainSetPointCount - 1)
            _ascanYPositions(GainPoint) = picAscan.Height - (App.Globals.Factors10(GainPoint) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        Next

        'Calculate the final gain cueve
        Dim point As Integer
        Dim multi_ans As Single
        For point = 0 To CInt(App.Globals.SampleCount - 1)
            multi_ans = _ascanBackup(point) * _gainValues(point + 1)
            _ascanData(point) = multi_ans
        Next

        picAscan.Refresh()
        Exit Sub

Err_:

    End Sub

    Private Sub ProcessPoint6(ByVal sender As Object, ByVal e As System.EventArgs) Handles GainPoint6.TextChanged
        On Error GoTo Err_

        ' Set initial color to white (so we can identify the errored/invalid text box color)
        GainPoint6.BackColor = Color.White

        If _isLoading = True Then
            Exit Sub
        End If

        'Set the number of gain points
        App.Globals.GainSetPointCount = CShort(cmbGainPoints.Text)
        Dim i As Int16 = 5
        Dim GainPoint As Int16
        _currentText = GainPoint6.Text
        If App.Globals.UsesDecimalComma = False Then
            If _currentText.Contains(",") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        If App.Globals.UsesDecimalComma Then
            If _currentText.Contains(".") Then
                _currentText = _currentText.Replace(".", ",")
            End If
        End If
        ' Box 6 writes Factors10(5), so Factors10 needs at least six entries.
        App.Globals.Factors10(i) = CSng(_currentText)

        CreatAscan_Array()
        ReDim _ascanBackup(App.Globals.SampleCount)
        Array.Copy(_ascanData, _ascanBackup, App.Globals.SampleCount)

        'Determine which calculation should be used
        If cmbFunction.Text = _firstFunctionName Or cmbFunction.Text = _secondFunctionName Then
            BuildGainTable()

        Else
            ComputeGainCurve()
        End If

        For GainPoint = 0 To CInt(App.Globals.GainSetPointCount - 1)
            _ascanYPositions(GainPoint) = picAscan.Height - (App.Globals.Factors10(GainPoint) - _lowerLimit) * picAscan.Height / (_upperLimit - _lowerLimit)
        Next

        'Calculate the final gain cueve
        Dim point As Integer
        Dim multi_ans As Single
        For point = 0 To CInt(App.Globals.SampleCount - 1)
            multi_ans = _ascanBackup(point) * _gainValues(point + 1)
            _ascanData(point) = multi_ans
        Next

        picAscan.Refresh()

        Exit Sub

Err_:

    End Sub
End Class
End Namespace
