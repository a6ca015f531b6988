Imports App

Namespace PelmeLin
Partial Public Class UserGoogle
    Inherits System.Windows.Forms.Form

    Private Sub txtD1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtD1.TextChanged
    End Sub

    Private Sub SelectOptionTwo(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtD2.GotFocus
        _selectionIndex = 2
    End Sub
    Private Sub SelectOptionThree(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtD3.GotFocus
        _selectionIndex = 3
    End Sub
    Private Sub SelectOptionFour(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtD4.GotFocus
        _selectionIndex = 4
    End Sub
    Private Sub SelectOptionFive(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtD5.GotFocus
        _selectionIndex = 5
    End Sub

    Private Sub PickButtonColor(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        If CD.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim aux1, aux2, aux3 As String
            ' The colour is written as two-digit hex blue, then green, then red, the reverse of
            ' the usual RGB order. For example, R=255, G=16 and B=0 give "00", "10" and "FF", so
            ' the suffix is "0010FF". Hex drops leading zeros, so each single digit is padded with
            ' "0".
            aux1 = Hex(CD.Color.R)
            If Len(aux1) < 2 Then aux1 = "0" & aux1
            aux2 = Hex(CD.Color.G)
            If Len(aux2) < 2 Then aux2 = "0" & aux2
            aux3 = Hex(CD.Color.B)
            If Len(aux3) < 2 Then aux3 = "0" & aux3
            ' The raw components are stored separately: green in TimeoutSeconds, blue in MaxItems
            ' and red in RetryCount.
            TimeoutSeconds = CD.Color.G
            AppSettings2.MaxItems = CD.Color.B
            RetryCount = CD.Color.R
            AppSettings2.TitleText = StringTable.DecodeString(73523) & aux3 & aux2 & aux1
            ' Rebuilt from R, G and B only, so the button shows the colour fully opaque.
            btnColor.BackColor = Color.FromArgb(CD.Color.R, CD.Color.G, CD.Color.B)
        End If
    End Sub

    ''' <summary>
    ''' Each of these handlers reacts only to non-empty text: it sets IsLocked and checks CheckBox2.
    ''' Clearing a box never resets either of them.
    ''' </summary>
    Private Sub OnDc2TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorrectionBox2.TextChanged
        If CorrectionBox2.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub
    Private Sub OnDc3TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorrectionBox3.TextChanged
        If CorrectionBox3.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub
    Private Sub OnDc4TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorrectionBox4.TextChanged
        If CorrectionBox4.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub
    Private Sub OnDc5TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CorrectionBox5.TextChanged
        If CorrectionBox5.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub
    Private Sub OnL2TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtL2.TextChanged
        If txtL2.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub
    Private Sub OnL3TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtL3.TextChanged
        If txtL3.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub
    Private Sub OnL4TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtL4.TextChanged
        If txtL4.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub
    Private Sub OnL5TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtL5.TextChanged
        If txtL5.Text <> "" Then
            AppSettings2.IsLocked = True
            CheckBox2.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' ChannelCheck1 to ChannelCheck5 map to FlagStates(0) to FlagStates(4), so each flag always
    ''' matches its check box.
    ''' </summary>
    Private Sub SyncCh1Flag(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck1.CheckedChanged
        If ChannelCheck1.Checked = True Then
            FlagStates(0) = True
        Else
            FlagStates(0) = False
        End If
    End Sub
    Private Sub SyncCh2Flag(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck2.CheckedChanged
        If ChannelCheck2.Checked = True Then
            FlagStates(1) = True
        Else
            FlagStates(1) = False
        End If
    End Sub
    Private Sub SyncCh3Flag(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck3.CheckedChanged
        If ChannelCheck3.Checked = True Then
            FlagStates(2) = True
        Else
            FlagStates(2) = False
        End If
    End Sub
    Private Sub SyncCh4Flag(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck4.CheckedChanged
        If ChannelCheck4.Checked = True Then
            FlagStates(3) = True
        Else
            FlagStates(3) = False
        End If
    End Sub
    Private Sub SyncCh5Flag(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChannelCheck5.CheckedChanged
        If ChannelCheck5.Checked = True Then
            FlagStates(4) = True
        Else
            FlagStates(4) = False
        End If
    End Sub
    ''' <summary>
    ''' Val reads only the leading number, so text that is not numeric counts as 0 and is left
    ''' alone. Writing Text here raises TextChanged again. The rewritten value is in range, so that
    ''' second pass changes nothing.
    ''' </summary>
    Private Sub ClampTrashValue(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTrash.TextChanged
        If Val(txtTrash.Text) < 0 Then txtTrash.Text = CStr(1)
        If Val(txtTrash.Text) > 100 Then txtTrash.Text = CStr(100)
    End Sub
    Private Sub OnCheckBox3Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        ' Every check sets IsDirty before LoadSignalFile runs. Unchecking clears only IsDirty and
        ' does not undo the load.
        If CheckBox3.Checked = True Then
            AppSettings2.IsDirty = True
            LoadSignalFile()
        End If
        If CheckBox3.Checked = False Then
            AppSettings2.IsDirty = False
        End If
    End Sub

    Private Sub OnCheckBox5Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox5.CheckedChanged
        ' txtTrash can be edited only while CheckBox5 is checked, and IsActive follows the same
        ' state.
        If CheckBox5.Checked = True Then
            AppSettings2.IsActive = True
            txtTrash.Enabled = True
        End If
        If CheckBox5.Checked = False Then
            AppSettings2.IsActive = False
            txtTrash.Enabled = False
        End If
    End Sub

    Private Sub HandleUnusedEvent2(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HandleUnusedEvent3(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OnRbGallChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGall.CheckedChanged
        ' TextBox2 is disabled while rbGall is selected and enabled again as soon as it is
        ' cleared.
        If rbGall.Checked = True Then
            TextBox2.Enabled = False
        Else
            TextBox2.Enabled = True
        End If
    End Sub

    Private Sub cbWidth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbWidth.SelectedIndexChanged

    End Sub
End Class
End Namespace
