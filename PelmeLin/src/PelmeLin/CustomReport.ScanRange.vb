' Drives the colour-list, scan-range and data/grid pickers of the CustomReport form, writing the
' choices into shared App state. ResetColorSelection and ValidateAndApplyRange rebuild lstColor
' from the first Offset entries of App.RuntimeOptions.Names. PopulateColorMapping turns the items
' selected there into name-table positions stored in App.Globals.Shorts01. The upper bound of
' Shorts01 sets how many names the two rebuild methods put in LengthCombo, so the latest mapping
' decides those combo sizes. The data and grid handlers store indices and looked-up values in
' App.AppSettings3, treating cmbData/cmbDataIndex and lstGridName/lstGridIndex as parallel lists
' matched by position.
Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    Private Sub PopulateColorMapping(ByVal sender As Object, ByVal e As EventArgs)

        ' ListBox2 and LengthCombo are rebuilt from scratch on each call, so earlier selections
        ' never accumulate.
        ListBox2.Items.Clear()
        My.Forms.MDIParent1.DonTDraw()
        LengthCombo.Items.Clear()
        Dim i, j, k, buz As Short
        Dim TempList As String

        For i = 0 To lstColor.SelectedItems.Count - 1 Step 1
            TempList = lstColor.SelectedItems(i).ToString()
            buz = ListBox2.Items.Add(TempList)
        Next
        j = lstColor.SelectedItems.Count - 1
        ' Shorts01 gets one slot per selected colour; with nothing selected, j is -1 and ReDim
        ' leaves an empty array, so later loops up to UBound(Shorts01) run zero times.
        ReDim App.Globals.Shorts01(j)
        For i = 0 To ListBox2.Items.Count - 1 Step 1
            ' Each ListBox2 item is matched against the first 100 name-table entries, so Names
            ' must hold at least 100 elements. An unmatched name leaves Shorts01(i) at 0, and a
            ' name found twice keeps the later position while LengthCombo gets it once per match.
            ' Example: a selected name found at position 7 stores 7 in Shorts01(i).
            For k = 0 To 99

                If (App.RuntimeOptions.Names(k) = ListBox2.Items.Item(i)) Then
                    App.Globals.Shorts01(i) = k
                    buz = LengthCombo.Items.Add(App.RuntimeOptions.Names(k))
                    LengthCombo.Text = App.RuntimeOptions.Names(k)
                End If
            Next k
        Next
        ' The two group boxes are enabled only when at least one colour is listed and AppSettings3
        ' reports ready; this method does not disable them.
        If ListBox2.Items.Count > 0 Then
            If App.AppSettings3.IsReady Then
                GroupBox6.Enabled = True
                GroupBox4.Enabled = True
            End If
        End If
        My.Forms.MDIParent1.txtM.Focus()
    End Sub

    Private Sub ResetColorSelection()
        lstColor.Items.Clear()

        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            My.Forms.MDIParent1.DonTDraw()
            Dim vf As MainForm
            vf = App.Globals.ActiveScanForm
            App.Globals.TotalTraceCount = vf.lblAmScans.Text
            lstColor.Items.Clear()
        End If
        ' Gains is rebuilt as the list 0..Offset-1 because tempData stays True; e.g. Offset 3
        ' gives Gains {0,1,2} and tempindex 2. With Offset 0 or less, tempindex stays -1 and Gains
        ' keeps its single element 0.
        ReDim App.RuntimeOptions.Gains(0)
        Dim tempindex As Short = -1
        Dim tempData As Boolean = True
        Dim lv As Long
        Dim tindex As Integer
        For tindex = 0 To App.RuntimeOptions.Offset - 1 Step 1
            If tempData = True Then
                tempindex += 1S
                ReDim Preserve App.RuntimeOptions.Gains(tempindex)
                App.RuntimeOptions.Gains(tempindex) = tindex
            End If
        Next
        ' lstColor receives Names by position 0..tempindex, so it shows exactly the first Offset
        ' names.
        For tindex = 0 To tempindex Step 1
            lv = App.RuntimeOptions.Gains(tindex)
            lstColor.Items.Add(App.RuntimeOptions.Names(tindex))
        Next

        RefreshSelectedColors()
        LengthCombo.Items.Clear()
        ReportLevelComboBox.Items.Clear()
        ' Both combos receive Names at positions 0 through UBound(Shorts01), one per mapped
        ' colour, taken by position rather than through the values stored in Shorts01.
        For lv = 0 To UBound(App.Globals.Shorts01)

            LengthCombo.Items.Add(App.RuntimeOptions.Names(lv))

            tindex = ReportLevelComboBox.Items.Add(App.RuntimeOptions.Names(lv))
        Next
        LengthCombo.Text = App.RuntimeOptions.Names(0)
        ReportLevelComboBox.Text = App.RuntimeOptions.Names(0)
        ' txtGoogDesc is defaulted to the first combo name only when empty, so a description the
        ' user typed survives a reset.
        If txtGoogDesc.Text = "" Then
            txtGoogDesc.Text = LengthCombo.Text
        End If
        My.Forms.MDIParent1.Focus()
    End Sub
    Private Sub ValidateAndApplyRange(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click


        lstColor.Items.Clear()

        ' When ActiveScanForm is not a MainForm, nothing is validated or stored, and the colour list is
        ' left cleared.
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then

            My.Forms.MDIParent1.DonTDraw()
            Dim vf As MainForm
            Dim i As Long
            Dim lv, tindex As Long
            vf = App.Globals.ActiveScanForm
            App.Globals.TotalTraceCount = vf.lblAmScans.Text
            lstColor.Items.Clear()

            Dim f, t As String
            f = txtF.Text


            ' Each failed check shows a message decoded from the string table through
            ' StatusMessages and exits before any range is stored and before txtGoogDesc is
            ' defaulted.
            If Not IsNumeric(f) Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(15441)
                App.StatusMessages.Show2()
                App.StatusMessages.SelectedFolderDescription = App.StatusMessages.Value2
                MsgBox(App.StatusMessages.SelectedFolderDescription)
                Exit Sub


            Else
                t = txtTo.Text
                If Not IsNumeric(t) Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(15456)
                    App.StatusMessages.Show2()
                    App.StatusMessages.SelectedFolderDescription = App.StatusMessages.Value2
                    i = MsgBox(App.StatusMessages.SelectedFolderDescription)
                    Exit Sub
                Else
                    ' A negative start is clamped to 0 before the order check, so from -5 to -2
                    ' becomes from 0 to -2 and is then rejected because to < from.
                    If Val(txtF.Text) < 0 Then
                        txtF.Text = 0
                    End If
                    If Val(txtTo.Text) < Val(txtF.Text) Then
                        App.StatusMessages.StatusText = App.StringTable.DecodeString(15471)
                        App.StatusMessages.Show2()
                        App.StatusMessages.SelectedFolderDescription = App.StatusMessages.Value2
                        i = MsgBox(App.StatusMessages.SelectedFolderDescription)
                        Exit Sub
                    Else
                        ' The end is clamped only after the order check passes; e.g. from -5, to
                        ' 900 with 500 traces is written back as 0 and 500 and stored as
                        ' TextMarginLeft 0 and TextMarginTop 500.
                        If Val(txtTo.Text) > App.Globals.TotalTraceCount Then
                            txtTo.Text = App.Globals.TotalTraceCount
                        End If
                        App.TextSettings.TextMarginLeft = Val(txtF.Text)
                        App.TextSettings.TextMarginTop = Val(txtTo.Text)
                        ' From here lstColor and LengthCombo are rebuilt the same way as in
                        ' ResetColorSelection, except that ReportLevelComboBox is left untouched.
                        ReDim App.RuntimeOptions.Gains(0)

                        Dim tempindex As Short = -1
                        Dim tempData As Boolean = True
                        For lv = 0 To App.RuntimeOptions.Offset - 1 Step 1
                            If tempData = True Then
                                tempindex += 1S
                                ReDim Preserve App.RuntimeOptions.Gains(tempindex)
                                App.RuntimeOptions.Gains(tempindex) = lv

                            End If

                        Next

                        For lv = 0 To tempindex Step 1
                            tindex = App.RuntimeOptions.Gains(lv)

                            lstColor.Items.Add(App.RuntimeOptions.Names(lv))
                        Next
                        RefreshSelectedColors()
                        LengthCombo.Items.Clear()


                        For lv = 0 To UBound(App.Globals.Shorts01)

                            LengthCombo.Items.Add(App.RuntimeOptions.Names(lv))
                        Next
                        LengthCombo.Text = App.RuntimeOptions.Names(0)

                    End If
                End If
            End If

        End If

        If txtGoogDesc.Text = "" Then
            txtGoogDesc.Text = LengthCombo.Text
        End If
        My.Forms.MDIParent1.Focus()

    End Sub
    Private Sub TwtCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TwtCheck.CheckedChanged

    End Sub
    Private Sub OnDataSelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbData.SelectedIndexChanged

        ' Any runtime error, such as cmbDataIndex holding fewer items than cmbData or a
        ' SelectedIndex of -1, jumps to err_; by then SelectedDataIndex may already be saved while
        ' DataIndexValue is not.
        On Error GoTo err_
        _selectedDataIndex = cmbData.SelectedIndex
        App.AppSettings3.SelectedDataIndex = _selectedDataIndex
        Dim vdindex As String
        ' cmbDataIndex is read at the same position as cmbData, so the two lists must stay in
        ' step.
        vdindex = cmbDataIndex.Items.Item(_selectedDataIndex)
        App.AppSettings3.DataIndexValue = vdindex
        Label8.Text = App.AppSettings3.DataIndexValue
        lstGridIndex.Items.Clear()
        lstGridName.Items.Clear()
        ' ParseGridColumns is called with both grid lists empty, and the restore below reads
        ' lstGridName as that call leaves it.
        ParseGridColumns()
        ' The stored grid-name index can outlast a data-set change, so it falls back to 0 when the
        ' new list is shorter. With an empty list, Item(0) raises and err_ leaves the name blank.
        If App.AppSettings3.SelectedGridNameIndex > lstGridName.Items.Count - 1 Then
            App.AppSettings3.SelectedGridNameIndex = 0
            lstGridName.Text = lstGridName.Items.Item(0)

        ElseIf lstGridName.Items.Count > 0 Then

            If lstGridName.Items.Count >= App.AppSettings3.SelectedGridNameIndex Then
                lstGridName.Text = lstGridName.Items.Item(App.AppSettings3.SelectedGridNameIndex)
            Else
                lstGridName.Text = lstGridName.Items.Item(0)
            End If
        End If
        Exit Sub
err_:
        ' This path also catches a negative stored grid-name index, which makes Item raise in the
        ' restore above.
        If lstGridName.Items.Count > 0 Then lstGridName.Text = lstGridName.Items.Item(0)

    End Sub
    Private Sub OnDecimalsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDec.SelectedIndexChanged
        ' The cmbDec index goes straight into Channel, so a cleared selection stores -1.
        App.AppSettings3.Channel = cmbDec.SelectedIndex
    End Sub
    Private Sub OnGridNameSelected(ByVal sender As Object, ByVal e As EventArgs) Handles lstGridName.SelectedIndexChanged
        ' lstGridIndex is read at lstGridName's position, so the guard skips any position it
        ' lacks, including -1 when the selection clears.
        If lstGridName.SelectedIndex < 0 Or lstGridName.SelectedIndex >= lstGridIndex.Items.Count Then Exit Sub
        App.AppSettings3.SelectedGridNameIndex = lstGridName.SelectedIndex
        Label4.Text = lstGridIndex.Items.Item(lstGridName.SelectedIndex)
        ' Val reads the leading number and yields 0 for non-numeric text; e.g. an entry of "12
        ' cols" gives SampleCount 12.
        App.AppSettings3.SampleCount = Val(Label4.Text)
    End Sub
    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox4.TextChanged

    End Sub
    Private Sub NgrCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NgrCheck.CheckedChanged

    End Sub
    Private Sub Option2Radio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Option2Radio.CheckedChanged

    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton2.CheckedChanged

    End Sub
    Private Sub rbGall_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbGall.CheckedChanged

    End Sub
    Private Sub ReservedHandlerG(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

End Class
End Namespace
