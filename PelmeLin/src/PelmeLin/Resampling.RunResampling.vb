' Validates the resampling dialog's settings and runs the selected resampler. RunResampling first
' copies the sample count and data path from two labels into App.Globals. It then works out
' _stride, _sampleIndex and _resampleMode from the chosen operation (up, linear, down or decimate)
' and the input kind (factor or target count). When the ratio is not whole, it asks the user to
' accept a rounded target. After the shared checks it calls one of four resample routines, picked
' by _headerBitsPerSample. When macro recording is on, it adds the parameters to the main window's
' macro list.
Namespace PelmeLin
Partial Public Class Resampling
    Inherits Form

    Private Sub RunResampling()
        ' Disabled so a second run can't start while this one is working. Each early exit below
        ' turns it back on, and the normal path leaves it off.
        OK_Button.Enabled = False

        ' Val parses the leading number in the label, so label text that isn't numeric gives a
        ' count of 0.
        App.Globals.SampleCount = Val(lblSp_Samples.Text)
        App.Globals.DataFilePath = lblTepmF.Text
        Dim Q3 As Integer
        If rbUp.Checked Then
            ' _headerBitsPerSample picks the routine called at the end: 0 up, 1 down, 2 decimate,
            ' 3 linear. It is set even when Txy is on, and in that case none of the stride setup
            ' below runs.
            _headerBitsPerSample = 0
            If Not App.AppSettings.Txy Then
                _outputIndex = App.Globals.SampleCount
                If rbF.Checked Then
                    ' Factor mode keeps the existing _stride and derives the output length from
                    ' it. For example, 1000 samples at stride 4 give 4000.
                    _sampleIndex = _outputIndex * _stride
                    _resampleMode = 0
                End If
                If rbT.Checked Then
                    _sampleIndex = Val(TextBox1.Text)
                    ' Tests whether the ratio is whole. A target of 3000 over 1000 samples is
                    ' exactly 3, so the stride becomes 3 and no prompt appears.
                    If _sampleIndex / _outputIndex = Fix(_sampleIndex / _outputIndex) Then
                        _stride = _sampleIndex / _outputIndex
                        _resampleMode = 0
                    End If
                    If _sampleIndex / _outputIndex <> Fix(_sampleIndex / _outputIndex) Then
                        ' When the ratio is not whole, the target is rounded up to the next
                        ' multiple of the sample count. For example, 1000 samples and a target of
                        ' 2500 give ceiling(2.5) * 1000 = 3000, which is offered to the user.
                        Q3 = Math.Ceiling(_sampleIndex / _outputIndex) * _outputIndex
                        App.StatusMessages.StatusText = App.StringTable.DecodeString(60175)
                        App.StatusMessages.Show2()
                        App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                        App.StatusMessages.StatusText = App.StringTable.DecodeString(60190)
                        App.StatusMessages.Show2()
                        App.StatusMessages.LastMessage = App.StatusMessages.Value2
                        ' The prompt joins two status texts around the proposed count. Cancel
                        ' aborts; OK adopts the rounded-up stride and writes the new target back
                        ' into the box.
                        If MsgBox(App.StatusMessages.PreviousMessage + App.StringTable.DecodeString(3773) + CStr(Q3) + App.StringTable.DecodeString(11990) + App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                            OK_Button.Enabled = True
                            Exit Sub
                        End If
                        _stride = Math.Ceiling(_sampleIndex / _outputIndex)
                        TextBox1.Text = Math.Ceiling(_sampleIndex / _outputIndex) * _outputIndex
                    End If
                End If
            End If
        End If

        Dim TastNum As String
        Dim measure As Integer
        If rbDown.Checked Then
            _headerBitsPerSample = 1
            _outputIndex = App.Globals.SampleCount
            If rbF.Checked Then
                _stride = Val(TextBox1.Text)
                ' Factor mode divides here, so 1000 samples at factor 4 give 250 output samples.
                _sampleIndex = _outputIndex / _stride
                ' A factor of 1 or less would not shrink the data, so it is refused, and the
                ' message shows the current count.
                If _sampleIndex >= _outputIndex Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60205)
                    App.StatusMessages.Show2()
                    MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(3768) + CStr(_outputIndex))
                    OK_Button.Enabled = True
                    Return
                End If
                ' Results under 64 samples are refused. For example, 1000 samples at factor 20
                ' give 50 and stop here.
                If _sampleIndex < 64 Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60220)
                    App.StatusMessages.Show2()
                    MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(60235))
                    OK_Button.Enabled = True
                    Return
                End If
                _resampleMode = 0
            End If

            If rbT.Checked Then
                _sampleIndex = Val(TextBox1.Text)
                If _sampleIndex >= _outputIndex Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60205)
                    App.StatusMessages.Show2()
                    Dim ObjMsgBoxResult As MsgBoxResult = MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(3768) + CStr(_outputIndex))
                    OK_Button.Enabled = True
                    Exit Sub
                End If
                ' measure is the whole part of count / target. It becomes the stride when the
                ' target does not divide the count evenly.
                measure = Math.Floor(_outputIndex / _sampleIndex)
                If _outputIndex / _sampleIndex = Fix(_outputIndex / _sampleIndex) Then
                    _stride = _outputIndex / _sampleIndex
                    _resampleMode = 0
                End If
                If _outputIndex / _sampleIndex <> Fix(_outputIndex / _sampleIndex) Then
                    ' Q3 is an Integer, so the quotient is rounded. For example, 1000 samples and
                    ' a target of 300 give measure 3 and Q3 = 333, which is the count the user is
                    ' asked to accept.
                    Q3 = _outputIndex / measure
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60175)
                    App.StatusMessages.Show2()
                    App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60190)
                    App.StatusMessages.Show2()
                    App.StatusMessages.LastMessage = App.StatusMessages.Value2
                    If MsgBox(App.StatusMessages.PreviousMessage + App.StringTable.DecodeString(3773) + CStr(Q3) + App.StringTable.DecodeString(11990) + App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        OK_Button.Enabled = True
                        Exit Sub
                    End If
                    _stride = measure
                    TextBox1.Text = Q3
                End If
            End If
        End If

        Dim decimFactor As Integer
        If rbDec.Checked Then
            ' Decimation repeats the down-sampling checks and rounding step for step; only the
            ' routine chosen by the value 2 differs.
            _headerBitsPerSample = 2
            _outputIndex = App.Globals.SampleCount
            If rbF.Checked Then
                _stride = Val(TextBox1.Text)
                _sampleIndex = _outputIndex / _stride
                If _sampleIndex >= _outputIndex Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60205)
                    App.StatusMessages.Show2()
                    Dim ObjMsgBoxResult As MsgBoxResult = MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(3768) + CStr(_outputIndex))
                    OK_Button.Enabled = True
                    Exit Sub
                End If
                If _sampleIndex < 64 Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60220)
                    App.StatusMessages.Show2()
                    MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(60235))
                    OK_Button.Enabled = True
                    Return
                End If
                _resampleMode = 0
            End If

            If rbT.Checked Then
                _sampleIndex = Val(TextBox1.Text)
                If _sampleIndex >= _outputIndex Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60205)
                    App.StatusMessages.Show2()
                    Dim ObjMsgBoxResult As MsgBoxResult = MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(3768) + CStr(_outputIndex))
                    OK_Button.Enabled = True
                    Exit Sub
                End If
                ' Same whole-part stride as in the down-sampling block: 1000 samples and a target
                ' of 300 give decimFactor 3.
                decimFactor = Math.Floor(_outputIndex / _sampleIndex)
                If _outputIndex / _sampleIndex = Fix(_outputIndex / _sampleIndex) Then
                    _stride = _outputIndex / _sampleIndex
                    _resampleMode = 0
                End If
                If _outputIndex / _sampleIndex <> Fix(_outputIndex / _sampleIndex) Then
                    Q3 = _outputIndex / decimFactor
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60175)
                    App.StatusMessages.Show2()
                    App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60190)
                    App.StatusMessages.Show2()
                    App.StatusMessages.LastMessage = App.StatusMessages.Value2
                    If MsgBox(App.StatusMessages.PreviousMessage + App.StringTable.DecodeString(3773) + CStr(Q3) + App.StringTable.DecodeString(11990) + App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        OK_Button.Enabled = True
                        Exit Sub
                    End If
                    _stride = decimFactor
                    TextBox1.Text = Q3
                End If
            End If
        End If

        If rbLin.Checked Then
            _headerBitsPerSample = 3
            _outputIndex = App.Globals.SampleCount
            If rbF.Checked Then
                ' Linear mode mirrors the up-sampling arithmetic, but it runs whatever the Txy
                ' setting is.
                _sampleIndex = _outputIndex * _stride
                _resampleMode = 0
            End If
            If rbT.Checked Then
                _sampleIndex = Val(TextBox1.Text)
                If _sampleIndex / _outputIndex = Fix(_sampleIndex / _outputIndex) Then
                    _stride = _sampleIndex / _outputIndex
                    _resampleMode = 0
                End If
                If _sampleIndex / _outputIndex <> Fix(_sampleIndex / _outputIndex) Then
                    Q3 = Math.Ceiling(_sampleIndex / _outputIndex) * _outputIndex
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60175)
                    App.StatusMessages.Show2()
                    App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60190)
                    App.StatusMessages.Show2()
                    App.StatusMessages.LastMessage = App.StatusMessages.Value2
                    If MsgBox(App.StatusMessages.PreviousMessage + App.StringTable.DecodeString(3773) + CStr(Q3) + App.StringTable.DecodeString(11990) + App.StatusMessages.LastMessage, MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        OK_Button.Enabled = True
                        Exit Sub
                    End If
                    _stride = Math.Ceiling(_sampleIndex / _outputIndex)
                    TextBox1.Text = Math.Ceiling(_sampleIndex / _outputIndex) * _outputIndex
                End If
            End If
        End If

        ' The checks from here on read the box as it may have been rewritten by the rounding
        ' prompts above.
        TastNum = TextBox1.Text
        ' Loads the status text that both rejections below display.
        App.StatusMessages.StatusText = App.StringTable.DecodeString(60242)
        App.StatusMessages.Show2()
        Dim m_action As Short
        If IsNumeric(TastNum) = False Then
            MsgBox(App.StatusMessages.Value2)
            OK_Button.Enabled = True
            Exit Sub
        End If

        ' Val returns 0 for text it can't read, so this also stops numeric text that evaluates to
        ' zero.
        If Val(TextBox1.Text) = 0 Then
            MsgBox(App.StatusMessages.Value2)
            OK_Button.Enabled = True
            Exit Sub
        End If

        If rbF.Checked Then
            _resampleMode = 0
            _stride = Val(TextBox1.Text)
            ' This cap applies to every operation in factor mode. For example, 2048 samples times
            ' factor 5 is 10240, which is above 8192, so the run is refused.
            If App.Globals.SampleCount * _stride > 8192 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(60259)
                App.StatusMessages.Show2()
                Dim ObjMsgBoxResult As MsgBoxResult = MsgBox(App.StatusMessages.Value2)
                OK_Button.Enabled = True
                Exit Sub
            End If
        End If

        ' For the growing operations in target mode, _resampleMode becomes 1 and the stride is
        ' recomputed from the box, replacing the value chosen above.
        If _headerBitsPerSample = 3 Or _headerBitsPerSample = 0 Then
            If rbT.Checked Then
                _resampleMode = 1
                ' A target that is not above the current sample count is refused.
                If Val(TextBox1.Text) <= App.Globals.SampleCount Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60220)
                    App.StatusMessages.Show2()
                    Dim ObjMsgBoxResult As MsgBoxResult = MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(3773) + CStr(App.Globals.SampleCount))
                    OK_Button.Enabled = True
                    Exit Sub
                End If
                ' Targets over 8192 are clipped rather than refused. For example, 1000 samples
                ' with 9000 requested become 8192, giving a stride of ceiling(8.192) = 9.
                If Val(TextBox1.Text) > 8192 Then
                    TextBox1.Text = 8192
                End If
                _stride = Math.Ceiling(Val(TextBox1.Text) / App.Globals.SampleCount)

            End If
        End If

        If _headerBitsPerSample = 2 Or _headerBitsPerSample = 1 Then
            If rbT.Checked Then
                _resampleMode = 1
                ' For the shrinking operations, a target at or above the current count is refused.
                If Val(TextBox1.Text) >= App.Globals.SampleCount Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(60205)
                    App.StatusMessages.Show2()
                    Dim ObjMsgBoxResult As MsgBoxResult = MsgBox(App.StatusMessages.Value2 + App.StringTable.DecodeString(3773) + CStr(App.Globals.SampleCount))
                    OK_Button.Enabled = True
                    Exit Sub
                End If
                ' Targets below 8 are raised to 8 instead of being refused.
                If Val(TextBox1.Text) < 8 Then
                    TextBox1.Text = 8
                End If
                ' Rounding up here can differ from the stride accepted earlier. For example, 1000
                ' samples and an accepted 333 give ceiling(3.003) = 4, not 3.
                _stride = Math.Ceiling(App.Globals.SampleCount / Val(TextBox1.Text))
            End If
        End If

        ' The four tests are exclusive, so at most one routine runs, chosen by the value set in
        ' the matching operation block.
        If _headerBitsPerSample = 0 Then
            ResampleFile3()
        End If
        If _headerBitsPerSample = 1 Then
            ResampleByRatio()
        End If
        If _headerBitsPerSample = 2 Then
            ResampleFile2()
        End If
        If _headerBitsPerSample = 3 Then
            ResampleFile()
        End If

        Dim m_type As Short
        Dim Q0 As Integer

        ' When macro recording is on, the run is logged as one line in the main window's macro
        ' list. The action codes here differ from _headerBitsPerSample: linear is 1, down is 2 and
        ' decimate is 3.
        If App.RunFlags.Macro_Params = True Then
            If rbUp.Checked Then m_action = 0
            If rbLin.Checked Then m_action = 1
            If rbDown.Checked Then m_action = 2
            If rbDec.Checked Then m_action = 3
            If rbF.Checked Then m_type = 0 Else m_type = 1
            ' Q0 is the box value after any rounding or clipping above, so the recorded parameters
            ' match what actually ran; m_type is 0 for factor and 1 for target.
            Q0 = Val(TextBox1.Text)
            My.Forms.MDIParent1.lstMacro.Items.Add(App.StringTable.DecodeString(60276) & CStr(m_action) & App.StringTable.DecodeString(6080) & CStr(m_type) & App.StringTable.DecodeString(6080) & CStr(Q0) & App.StringTable.DecodeString(17291))
        End If
    End Sub


End Class
End Namespace
