' Copies up to five point entries from this dialog into AppSettings2 and then, for a MainForm
' survey window, starts the Google Earth export. ApplyChannelSettings rebuilds the label, key and
' message tables when CheckBox2 is ticked. It turns each unticked channel's row or distance into
' an index into RuntimeOptions.Xs and Ys, and DistanceIndex supplies that index when _shortSetting
' is 1. The export step reads EncoderState.ActiveScanForm, which HandleFormClosing reassigns
' whenever the dialog closes, including through the Cancel button. AppSettings2.FlagStates is
' indexed 0 to 4 but never resized here, so it must already hold at least five slots.
Imports App

Namespace PelmeLin
Partial Public Class UserGoogle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All five channels follow the same steps. Channel n uses ChannelCheckn, txtLn, CorrectionBoxn
    ''' and txtDn and writes slot n-1. A channel whose row is zero or less jumps by GoTo to the next
    ''' channel's label, which skips the rest of that channel.
    ''' </summary>
    Private Sub ApplyChannelSettings()
        ' With CheckBox2 unticked, none of the tables is touched and only the export step at the
        ' end runs.
        If CheckBox2.Checked = True Then
            AppSettings2.IsLocked = True


            ' ReDim without Preserve discards the previous arrays. A channel skipped below
            ' therefore keeps a Nothing label and a default key and message, not a value from an
            ' earlier call.
            ReDim AppSettings2.LabelNames(0 To 4)

            ' Priority counts the channels that pass the row checks, one per accepted channel.
            ' With only channels 1 and 3 filled, it ends at 2.
            AppSettings2.Priority = 0

            AppSettings2.LabelNames(0) = Nothing
            AppSettings2.LabelNames(1) = Nothing
            AppSettings2.LabelNames(2) = Nothing
            AppSettings2.LabelNames(3) = Nothing
            AppSettings2.LabelNames(4) = Nothing


            ' Each table gets six slots, but only indexes 0 to 4 are written, so index 5 stays at
            ' its default.
            ReDim AppSettings2.ItemKeys(0 To 5)
            ReDim AppSettings2.ErrorMessages(0 To 5)

            ' A ticked channel check sets the channel's FlagStates slot to False and skips the
            ' channel. An unticked one sets it to True and goes on to read the channel's boxes.
            If ChannelCheck1.Checked = True Then AppSettings2.FlagStates(0) = False
            Dim distIndex As Long
            If ChannelCheck1.Checked = False Then
                AppSettings2.FlagStates(0) = True
                ' An empty row box is filled from the correction value times _intSetting, and the
                ' result is written back into the box. With _intSetting 10 and a correction of
                ' 2.5, the box shows 25. CDbl raises an InvalidCastException on non-numeric text.
                If txtL1.Text = "" Then
                    If CorrectionBox1.Text <> "" Then
                        If CDbl(CorrectionBox1.Text) > 0 = True Then
                            txtL1.Text = _intSetting * CSng(CorrectionBox1.Text)
                        End If
                    End If
                End If

                If txtL1.Text <> "" Then
                    ' Fix truncates toward zero, so "0.9" counts as 0. The channel is then skipped
                    ' and leaves Priority and its label unchanged.
                    If Fix(txtL1.Text) <= 0 Then GoTo TXTD1
                    ' Rows at or past the TotalTraceCount limit are pulled back to TotalTraceCount - 2 and written
                    ' back to the box, so the lookup below always stays inside range. With TotalTraceCount =
                    ' 1000, an entry of 1500 becomes 998.
                    If Fix(txtL1.Text) >= EncoderState.TotalTraceCount Then txtL1.Text = EncoderState.TotalTraceCount - 2

                    AppSettings2.Priority = AppSettings2.Priority + 1
                    AppSettings2.LabelNames(0) = txtD1.Text

                    ' _shortSetting picks how the index is found: 0 reads the row box directly and
                    ' 1 goes through DistanceIndex. Any other value still counts the channel and
                    ' sets its label but writes no key or message.
                    If _shortSetting = 0 = True Then
                        ' _longSetting is a class field used as scratch, so after a mode 0 run it
                        ' holds the row of the last accepted channel.
                        _longSetting = Fix(txtL1.Text)
                        If _longSetting < EncoderState.TotalTraceCount Then
                            AppSettings2.ItemKeys(0) = RuntimeOptions.Xs(_longSetting)
                            AppSettings2.ErrorMessages(0) = RuntimeOptions.Ys(_longSetting)
                        End If
                    End If
                    If _shortSetting = 1 = True Then
                        ' distance menu selected
                        distIndex = DistanceIndex(CorrectionBox1, txtL1)
                        ' The distance path is not clamped like the row box, so it can point past
                        ' the tables. It is pulled back to UBound(Xs) - 1, so with Xs ending at
                        ' index 500 an index of 620 becomes 499. Ys is read at the same index, so
                        ' it needs at least as many entries as Xs.
                        If distIndex >= UBound(RuntimeOptions.Xs) Then distIndex = UBound(RuntimeOptions.Xs) - 1
                        AppSettings2.ItemKeys(0) = RuntimeOptions.Xs(distIndex)
                        AppSettings2.ErrorMessages(0) = RuntimeOptions.Ys(distIndex)


                    End If

                End If
            End If

' Channel 1 jumps here when its row is zero or less. Channel 2 repeats the same steps into slot 1.
TXTD1:
            If ChannelCheck2.Checked = True Then AppSettings2.FlagStates(1) = False
            If ChannelCheck2.Checked = False Then
                AppSettings2.FlagStates(1) = True
                If txtL2.Text = "" Then
                    If CorrectionBox2.Text <> "" Then
                        If CDbl(CorrectionBox2.Text) > 0 = True Then
                            txtL2.Text = _intSetting * CSng(CorrectionBox2.Text)
                        End If
                    End If
                End If
                If txtL2.Text <> "" Then
                    If Fix(txtL2.Text) <= 0 Then GoTo TXTD2
                    If Fix(txtL2.Text) >= EncoderState.TotalTraceCount Then txtL2.Text = EncoderState.TotalTraceCount - 2

                    AppSettings2.Priority = AppSettings2.Priority + 1
                    AppSettings2.LabelNames(1) = txtD2.Text
                    If _shortSetting = 0 Then
                        _longSetting = Fix(txtL2.Text)
                        If _longSetting < EncoderState.TotalTraceCount Then
                            AppSettings2.ItemKeys(1) = RuntimeOptions.Xs(_longSetting)
                            AppSettings2.ErrorMessages(1) = RuntimeOptions.Ys(_longSetting)
                        End If


                    End If
                    If _shortSetting = 1 = True Then
                        ' distance menu selected
                        distIndex = DistanceIndex(CorrectionBox2, txtL2)
                        If distIndex >= UBound(RuntimeOptions.Xs) Then distIndex = UBound(RuntimeOptions.Xs) - 1
                        AppSettings2.ItemKeys(1) = RuntimeOptions.Xs(distIndex)
                        AppSettings2.ErrorMessages(1) = RuntimeOptions.Ys(distIndex)
                    End If

                End If
            End If
' Channel 2 jumps here when its row is zero or less. Channel 3 writes slot 2.
TXTD2:
            If ChannelCheck3.Checked = True Then AppSettings2.FlagStates(2) = False
            If ChannelCheck3.Checked = False Then
                AppSettings2.FlagStates(2) = True
                If txtL3.Text = "" Then
                    If CorrectionBox3.Text <> "" Then
                        If CDbl(CorrectionBox3.Text) > 0 = True Then
                            txtL3.Text = _intSetting * CSng(CorrectionBox3.Text)
                        End If
                    End If
                End If
                If txtL3.Text <> "" Then
                    If Fix(txtL3.Text) <= 0 Then GoTo TXTD3
                    If Fix(txtL3.Text) >= EncoderState.TotalTraceCount Then txtL3.Text = EncoderState.TotalTraceCount - 2

                    AppSettings2.Priority = AppSettings2.Priority + 1
                    AppSettings2.LabelNames(2) = txtD3.Text
                    If _shortSetting = 0 Then
                        _longSetting = Fix(txtL3.Text)
                        If _longSetting < EncoderState.TotalTraceCount Then
                            AppSettings2.ItemKeys(2) = RuntimeOptions.Xs(_longSetting)
                            AppSettings2.ErrorMessages(2) = RuntimeOptions.Ys(_longSetting)
                        End If
                    End If
                    If _shortSetting = 1 Then
                        ' distance menu selected
                        distIndex = DistanceIndex(CorrectionBox3, txtL3)
                        If distIndex >= UBound(RuntimeOptions.Xs) = True Then distIndex = UBound(RuntimeOptions.Xs) - 1
                        AppSettings2.ItemKeys(2) = RuntimeOptions.Xs(distIndex)
                        AppSettings2.ErrorMessages(2) = RuntimeOptions.Ys(distIndex)
                    End If

                End If
            End If
' Channel 3 jumps here when its row is zero or less. Channel 4 writes slot 3.
TXTD3:
            If ChannelCheck4.Checked = True Then AppSettings2.FlagStates(3) = False
            If ChannelCheck4.Checked = False Then
                AppSettings2.FlagStates(3) = True
                If txtL4.Text = "" Then
                    If CorrectionBox4.Text <> "" Then
                        If CDbl(CorrectionBox4.Text) > 0 = True Then
                            txtL4.Text = _intSetting * CSng(CorrectionBox4.Text)
                        End If
                    End If
                End If
                If txtL4.Text <> "" Then
                    If Fix(txtL4.Text) <= 0 Then GoTo TXTD4
                    If Fix(txtL4.Text) >= EncoderState.TotalTraceCount Then txtL4.Text = EncoderState.TotalTraceCount - 2

                    AppSettings2.Priority = AppSettings2.Priority + 1
                    AppSettings2.LabelNames(3) = txtD4.Text
                    If _shortSetting = 0 Then
                        _longSetting = Fix(txtL4.Text)
                        If _longSetting < EncoderState.TotalTraceCount Then
                            AppSettings2.ItemKeys(3) = RuntimeOptions.Xs(_longSetting)
                            AppSettings2.ErrorMessages(3) = RuntimeOptions.Ys(_longSetting)
                        End If
                    End If
                    If _shortSetting = 1 Then
                        ' distance menu selected
                        distIndex = DistanceIndex(CorrectionBox4, txtL4)
                        If distIndex >= UBound(RuntimeOptions.Xs) Then distIndex = UBound(RuntimeOptions.Xs) - 1
                        AppSettings2.ItemKeys(3) = RuntimeOptions.Xs(distIndex)
                        AppSettings2.ErrorMessages(3) = RuntimeOptions.Ys(distIndex)

                    End If

                End If
            End If
' Channel 4 jumps here when its row is zero or less. Channel 5 writes slot 4.
TXTD4:
            If ChannelCheck5.Checked = True Then AppSettings2.FlagStates(4) = False
            If ChannelCheck5.Checked = False Then
                AppSettings2.FlagStates(4) = True
                If txtL5.Text = "" Then
                    If CorrectionBox5.Text <> "" Then
                        If CDbl(CorrectionBox5.Text) > 0 = True Then
                            txtL5.Text = _intSetting * CSng(CorrectionBox5.Text)
                        End If
                    End If
                End If
                If txtL5.Text <> "" Then
                    If Fix(txtL5.Text) <= 0 Then GoTo TXTD5
                    If Fix(txtL5.Text) >= EncoderState.TotalTraceCount Then txtL5.Text = EncoderState.TotalTraceCount - 2

                    AppSettings2.Priority = AppSettings2.Priority + 1
                    AppSettings2.LabelNames(4) = txtD5.Text
                    If _shortSetting = 0 Then
                        _longSetting = Fix(txtL5.Text)
                        If _longSetting < EncoderState.TotalTraceCount Then
                            AppSettings2.ItemKeys(4) = RuntimeOptions.Xs(_longSetting)
                            AppSettings2.ErrorMessages(4) = RuntimeOptions.Ys(_longSetting)
                        End If
                    End If
                    If _shortSetting = 1 Then
                        ' distance menu selected
                        distIndex = DistanceIndex(CorrectionBox5, txtL5)
                        If distIndex >= UBound(RuntimeOptions.Xs) Then distIndex = UBound(RuntimeOptions.Xs) - 1
                        AppSettings2.ItemKeys(4) = RuntimeOptions.Xs(distIndex)
                        AppSettings2.ErrorMessages(4) = RuntimeOptions.Ys(distIndex)

                    End If

                End If
            End If
' Channel 5's skip lands here at the end of the CheckBox2 block, so a skipped last channel still
' reaches the export step.
TXTD5:
        End If


        ' The export uses EncoderState.ActiveScanForm as it was last set; this method does not refresh it.
        ' The export also runs when CheckBox2 is unticked, and then sends whatever the tables
        ' already hold.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With CType(EncoderState.ActiveScanForm, MainForm)
                ' Flag49 gates the export. IsReady and SelectedIndex are set before GoogleEarth is
                ' called, so they already hold these values while it runs.
                If EncoderState.Flag49 = True Then
                    AppSettings2.IsReady = True
                    AppSettings2.SelectedIndex = 1
                    .GoogleEarth()
                End If
            End With
        End If


    End Sub


    ''' <summary>
    ''' Cancel never calls ApplyChannelSettings, so nothing from the boxes is applied. Close still
    ''' raises FormClosing, so HandleFormClosing runs on this path too.
    ''' </summary>
    Private Sub HandleCancelClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Closing always clears IsEnabled, but only when the active MDI child is a survey window.
    ''' ActiveScanForm is reassigned here, so later code sees the window that was active at close.
    ''' </summary>
    Private Sub HandleFormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        ' When no MDI child is active, ActiveScanForm becomes Nothing and the TypeOf test fails,
        ' so neither IsEnabled nor the label changes.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            With CType(EncoderState.ActiveScanForm, MainForm)
                AppSettings2.IsEnabled = False
                .lblShowGoogl.Text = StringTable.DecodeString(12172)
            End With
        End If
    End Sub

    ' The row for a point's distance: the distance times _intSetting, or the row box's row when
    ' the distance box is empty or negative.
    Private Function DistanceIndex(ByVal distanceBox As TextBox, ByVal rowBox As TextBox) As Long
        ' A distance of zero is accepted and gives index 0. The conversion to Long rounds the
        ' product instead of truncating it, so a distance of 1.26 with _intSetting 10 gives 12.6
        ' and then 13.
        If distanceBox.Text <> "" AndAlso CDbl(distanceBox.Text) >= 0 Then Return CSng(distanceBox.Text) * _intSetting
        ' The fallback truncates, so a row box of "12.6" gives 12, one less than the rounded
        ' distance path. An empty row box here would make Fix raise a conversion exception.
        Return Fix(rowBox.Text)
    End Function

End Class
End Namespace
