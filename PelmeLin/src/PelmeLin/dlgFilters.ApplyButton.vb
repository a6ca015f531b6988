' Turns the high-pass and low-pass text fields into a frequency band on App.SignalBuffers, derives
' bounds and index values from it, then runs whichever filter routines the radio buttons select.
' Input is checked only when the run is neither interactive nor cancelled; bad input then shows an
' error, re-enables the button and stops. With macro parameters on, a line holding the style code
' and both field values is added to the parent form's macro list. The button click handler just
' calls ValidateAndApply.
Option Strict Off
Namespace PelmeLin
Partial Public Class dlgFilters
    Inherits System.Windows.Forms.Form

    Private Sub ValidateAndApply()
        If App.RunFlags.IsInteractive = False And App.RunFlags.IsCancelled = False Then
            ' Rejects an empty or non-numeric value, or one at or above MeanValue; Or evaluates
            ' every operand.
            If txtHP.Text = "" Or Not IsNumeric(txtHP.Text) Or (Val(txtHP.Text) >= App.SignalBuffers.MeanValue) Then

                MsgBox(App.StringTable.DecodeString(65820), vbCritical, App.StringTable.DecodeString(18968))
                Button3.Enabled = True
                Exit Sub
            End If
            If txtLP.Text = "" Or Not IsNumeric(txtLP.Text) Or (Val(txtLP.Text) >= App.SignalBuffers.MeanValue) Then
                MsgBox(App.StringTable.DecodeString(65857), vbCritical, App.StringTable.DecodeString(18968))
                Button3.Enabled = True
                Exit Sub
            End If
            Button3.Enabled = False
            PrBar.Visible = True
        End If
        Dim strValue As String = txtHP.Text
        ' Val reads the leading number and the band is stored scaled by 1000000, so "0.5" gives
        ' XMin 500000; zero or negative falls back to MeanValue*1000000/OverlapCount.
        Dim lowValHz As Single = CDbl(Val(Trim(strValue)))
        If Val(lowValHz) > 0 Then App.SignalBuffers.XMin = lowValHz * 1000000.0
        If Val(lowValHz) <= 0 Then
            lowValHz = App.SignalBuffers.MeanValue * 1000000.0 / App.SignalBuffers.OverlapCount
            App.SignalBuffers.XMin = lowValHz
        End If
        ' Caps XMin at MeanValue*1000000, the same ceiling XMax gets below.
        If App.SignalBuffers.XMin > App.SignalBuffers.MeanValue * 1000000.0 Then App.SignalBuffers.XMin = App.SignalBuffers.MeanValue * 1000000.0
        strValue = txtLP.Text
        Dim highvalHz As Single = CDbl(Val(Trim(strValue)))
        If Val(highvalHz) > 0 Then App.SignalBuffers.XMax = highvalHz * 1000000.0
        If Val(highvalHz) <= 0 Then
            highvalHz = App.SignalBuffers.MeanValue * 1000000.0
            App.SignalBuffers.XMax = highvalHz
        End If
        If App.SignalBuffers.XMax > App.SignalBuffers.MeanValue * 1000000.0 Then App.SignalBuffers.XMax = App.SignalBuffers.MeanValue * 1000000.0
        ' Widens the upper bound by 5% (XMax 100000 becomes 105000) unless that reaches
        ' MeanValue*1000000, which is used instead.
        Dim rd As Single = 1.05F
        If App.SignalBuffers.XMin / rd > 0 Then
            App.SignalBuffers.YMin = App.SignalBuffers.XMin
        End If
        If App.SignalBuffers.XMin <= 0 Then App.SignalBuffers.YMin = App.SignalBuffers.MeanValue * 1000000.0 / App.SignalBuffers.OverlapCount
        If App.SignalBuffers.XMax * rd < App.SignalBuffers.MeanValue * 1000000.0 Then
            _displayScale = App.SignalBuffers.XMax * rd
        End If
        If App.SignalBuffers.XMax * rd >= App.SignalBuffers.MeanValue * 1000000.0 Then
            _displayScale = App.SignalBuffers.MeanValue * 1000000.0
        End If
        ' Fix truncates toward zero, so ThresholdValue and AverageDelta hold whole multiples of
        ' Offset while ZoomFactor and PanOffset keep the fraction.
        App.SignalBuffers.ThresholdValue = Fix(App.SignalBuffers.YMin / App.SignalBuffers.Offset)
        App.SignalBuffers.AverageDelta = Fix(_displayScale / App.SignalBuffers.Offset)
        App.SignalBuffers.ZoomFactor = App.SignalBuffers.XMin / App.SignalBuffers.Offset
        App.SignalBuffers.PanOffset = App.SignalBuffers.XMax / App.SignalBuffers.Offset
        ' The fractional gap sets FirstIndex: ZoomFactor 12.5 and ThresholdValue 12 give f 0.5 and
        ' 90/0.5 = 180; a zero gap becomes 0.001, giving 90000 rather than a division by zero.
        Dim f As Single = ((App.SignalBuffers.ZoomFactor - App.SignalBuffers.ThresholdValue))
        If f = 0 Then f = 0.001F
        App.SignalBuffers.FirstIndex = CLng(90.0F / f)
        ' This gap is usually zero or negative, since AverageDelta comes from the widened bound.
        f = ((App.SignalBuffers.AverageDelta - App.SignalBuffers.PanOffset))
        If f = 0 Then f = 0.001F
        App.SignalBuffers.LastIndex = CLng(90.0F / f)
        ' The raw, unscaled field texts are stored, not the computed band.
        App.SignalBuffers.OutputFileName = txtHP.Text
        App.SignalBuffers.OutputFolder = txtLP.Text
        ' Each radio button is tested separately, so more than one routine would run if several
        ' were checked.
        If rb1.Checked = True Then
            ApplyFilters()
        End If
        If rb2.Checked = True Then
            ApplyFiltersIIR()
        End If
        If rb3.Checked = True Then
            ApplyFiltersFIR()
        End If
        If App.RunFlags.Macro_Params = True Then
            ' Style codes are 2, 0 and 1 for the three filter types.
            If rb1.Checked = True Then App.RunFlags.Style = 2
            If rb2.Checked = True Then App.RunFlags.Style = 0
            If rb3.Checked = True Then App.RunFlags.Style = 1
            Dim str As String = txtHP.Text
            Dim hp, lp As String
            ' Replaces any occurrence of the field separator inside each value so the macro line's
            ' fields stay apart.
            If str.Contains(App.StringTable.DecodeString(6080)) Then str = str.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
            hp = str
            str = txtLP.Text
            If str.Contains(App.StringTable.DecodeString(6080)) Then str = str.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
            lp = str

            My.Forms.MDIParent1.lstMacro.Items.Add(App.StringTable.DecodeString(65894) & App.RunFlags.Style & App.StringTable.DecodeString(6080) & hp & App.StringTable.DecodeString(6080) & lp & App.StringTable.DecodeString(17291))
        End If
    End Sub

    Private Sub HandleApplyClick(sender As Object, e As EventArgs) Handles Button3.Click
        ValidateAndApply()
    End Sub

End Class
End Namespace
