' Edits the ruler, grid and unit display settings of the active scan window, which live in the
' shared EncoderState fields. On load it fills its combo boxes with captions fetched through
' StatusMessages, reads the current modes from label texts on the active MainForm, and copies them
' into the old* fields. The ruler mode and color handlers write EncoderState as soon as the user
' picks, while BtnApply copies the remaining controls into EncoderState and back onto the MainForm
' labels before redrawing its rulers. Cancel writes the copied values back, and OK applies and
' then calls SaveToINI.
Imports System.Globalization
Imports App

Namespace PelmeLin
Public Class RulersSettings
    ''' <summary>
    ''' Most old* fields hold the values read in the Load handler so that btnCancel_Click can write
    ''' them back. oldMaxAltitValue is also read by both mode handlers to reject mode 2.
    ''' </summary>
    Dim OldUnitsMode As Short
    Dim oldRed As Integer
    Dim oldGreen As Integer
    Dim oldBlue As Integer
    Dim oldR As Single
    Dim old_L_Mode As Short
    Dim old_R_Mode As Short
    Dim old_L_ShowMode As Short
    Dim old_R_ShowMode As Short
    Dim oldgrid As Short
    Dim old_ShowLebel As Short
    Dim old_G_Mode As Short
    Dim oldMaxAltitValue As Double
    ''' <summary>
    ''' Captions filled by GetCaption. BtnApply compares combo box text against them, so they must
    ''' be set before it runs.
    ''' </summary>
    Dim man As String
    Dim au As String
    Dim metr As String
    Dim ft_ed As String
    Dim dist_ed As String
    Dim thk_ed As String
    Dim thrs_ed As String

    ''' <summary>
    ''' Each lookup sets StatusMessages.StatusText to a key, calls Show2 and reads the result from
    ''' Value2, so the three steps must stay in that order. After the fixed captions, every control
    ''' whose Tag contains "tr" has its Text replaced the same way, with the Tag used as the key.
    ''' </summary>
    Private Sub GetCaption()
        StatusMessages.StatusText = "trms"
        StatusMessages.Show2()
        man = StatusMessages.Value2
        StatusMessages.StatusText = "trnationl"
        StatusMessages.Show2()
        au = StatusMessages.Value2
        StatusMessages.StatusText = "trftpm"
        StatusMessages.Show2()
        metr = StatusMessages.Value2
        StatusMessages.StatusText = "trimperial"
        StatusMessages.Show2()
        ft_ed = StatusMessages.Value2
        StatusMessages.StatusText = "retextcaptions"
        StatusMessages.Show2()
        dist_ed = StatusMessages.Value2
        StatusMessages.StatusText = "trftpmin"
        StatusMessages.Show2()
        thk_ed = StatusMessages.Value2
        StatusMessages.StatusText = "trecho"
        StatusMessages.Show2()
        thrs_ed = StatusMessages.Value2
        Dim c As Control
        Dim str As String
        ' Form.Controls enumerates only direct children, so a tagged control nested inside a
        ' container is not reached by this loop.
        For Each c In Controls
            ' With On Error Resume Next, a Tag that cannot convert to a string or a failed lookup
            ' does not stop the loop. A control with no Tag jumps to ExitFor and keeps its
            ' designer text.
            On Error Resume Next
            str = c.Tag
            If str = Nothing Then GoTo ExitFor
            If str.Contains("tr") Then
                StatusMessages.StatusText = c.Tag
                StatusMessages.Show2()
                c.Text = StatusMessages.Value2
            End If

ExitFor:
        Next

    End Sub

    ''' <summary>
    ''' The form stays hidden while it fills itself. The culture line sets the application domain's
    ''' default thread culture to en-US.
    ''' </summary>
    Private Sub RulerSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Visible = False
        Dim cult As New CultureInfo("en-US")
        CultureInfo.DefaultThreadCurrentCulture = cult
        ' The active MDI child is stored once here. Every later step that touches it checks first
        ' that it is a MainForm, so any other child type leaves the mode, unit and scale controls
        ' unfilled.
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        Call GetCaption()
        cmbL_mode.Items.Clear()
        ' Trailing "..." is stripped so the mode list shows bare captions. The item order (0, 1,
        ' 2) must match the values stored in LeftRulerMode and RightRulerMode.
        If dist_ed.Contains("...") Then dist_ed = dist_ed.Replace("...", "")
        Dim e201 As Integer = cmbL_mode.Items.Add(dist_ed)
        If thk_ed.Contains("...") Then thk_ed = thk_ed.Replace("...", "")
        Dim e202 As Integer = cmbL_mode.Items.Add(thk_ed)
        If thrs_ed.Contains("...") Then thrs_ed = thrs_ed.Replace("...", "")
        Dim e203 As Integer = cmbL_mode.Items.Add(thrs_ed)

        cmbR_mode.Items.Clear()
        ' The right list gets the same three captions in the same order, so one mode number
        ' indexes both lists.
        cmbR_mode.Items.Add(dist_ed)

        Dim e204 As Integer = cmbR_mode.Items.Add(thk_ed)
        cmbR_mode.Items.Add(thrs_ed)

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim f As MainForm = EncoderState.ActiveScanForm
            '
            EncoderState.HorizontalScaleMode = CType(f.GstLabel.Text, Short)
            EncoderState.RightRulerMode = CType(f.RstLabel.Text, Short)
            EncoderState.LeftRulerMode = CType(f.LstLabel.Text, Short)
            EncoderState.LengthUnitCode = CType(f.lblUn_dp.Text, Short)
            oldMaxAltitValue = CType(f.lblMaxAltitValue.Text, Double)
            ' Mode 2 needs a nonzero maximum altitude value. For example, if lblMaxAltitValue
            ' reads "0" and LstLabel reads "2", LeftRulerMode becomes 1 before the values are
            ' copied, so a later Cancel restores 1, not 2.
            If EncoderState.LeftRulerMode = 2 Then
                If oldMaxAltitValue = 0 Then EncoderState.LeftRulerMode = 1
            End If
            If EncoderState.RightRulerMode = 2 Then
                If oldMaxAltitValue = 0 Then EncoderState.RightRulerMode = 1
            End If
            '
            StatusMessages.StatusText = "trupdscrool"
            StatusMessages.Show2()
            ' The title is the looked-up caption, then " - ", then the opened file name.
            Me.Text = StatusMessages.Value2 & " - " & EncoderState.OpenedFileName

            ' Rulers
            PictureBox1.BackColor = EncoderState.Color01
            OldUnitsMode = EncoderState.LengthUnitCode
            oldRed = EncoderState.RulerRed
            oldGreen = EncoderState.RulerGreen
            oldBlue = EncoderState.RulerBlue
            oldR = EncoderState.Factor08
            old_L_Mode = EncoderState.LeftRulerMode
            old_R_Mode = EncoderState.RightRulerMode

            old_L_ShowMode = EncoderState.LeftRulerHidden
            old_R_ShowMode = EncoderState.RightRulerHidden
            oldgrid = EncoderState.GridHidden
            old_ShowLebel = EncoderState.Short19
            old_G_Mode = EncoderState.HorizontalScaleMode
            cmbUnits.Items.Clear()
            Dim ee000 As Integer = cmbUnits.Items.Add(metr)
            Dim eee01 As Integer = cmbUnits.Items.Add(ft_ed)
            OldUnitsMode = EncoderState.LengthUnitCode
            ' Codes 0 and 1 are the two metric entries, and 2 and 3 are the two imperial ones. For
            ' example, code 3 selects cmbUnits item 1, shows cmbImperial and picks its Items(1).
            ' Codes 0 and 1 index cmbMetrik directly, so it must hold at least two items.
            If EncoderState.LengthUnitCode = 0 Or EncoderState.LengthUnitCode = 1 Then
                cmbUnits.Text = metr
                cmbMetrik.Visible = True
                cmbImperial.Visible = False
                cmbMetrik.Text = cmbMetrik.Items(EncoderState.LengthUnitCode)
            End If
            If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                cmbUnits.Text = cmbUnits.Items(1)
                cmbMetrik.Visible = False
                cmbImperial.Visible = True
                If EncoderState.LengthUnitCode = 2 Then cmbImperial.Text = cmbImperial.Items(0)
                If EncoderState.LengthUnitCode = 3 Then cmbImperial.Text = cmbImperial.Items(1)
            End If
            ' LeftRulerMode and RightRulerMode must be 0 to 2, or indexing Items throws.
            cmbL_mode.Text = cmbL_mode.Items(CType(EncoderState.LeftRulerMode, Integer))
            cmbR_mode.Text = cmbR_mode.Items(CType(EncoderState.RightRulerMode, Integer))
            ' The stored flags are inverted: 0 means shown, so a value of 0 checks the box.
            If EncoderState.LeftRulerHidden = 0 Then L_show.Checked = True Else L_show.Checked = False
            If EncoderState.RightRulerHidden = 0 Then R_show.Checked = True Else R_show.Checked = False
            If EncoderState.Short19 = 0 Then ShowLeb.Checked = True Else ShowLeb.Checked = False
            ' Grid
            ComboBox1.Items.Clear()
            ComboBox1.Items.Add(au)
            Dim cbi01 As Integer = ComboBox1.Items.Add(man)
            ' Mode 1 selects the man caption and mode 0 the au caption. Any other value leaves
            ' ComboBox1's text unchanged.
            If EncoderState.HorizontalScaleMode = 1 Then ComboBox1.Text = man
            If EncoderState.HorizontalScaleMode = 0 Then ComboBox1.Text = au

            If EncoderState.GridHidden = 0 Then G_Show.Checked = True Else G_Show.Checked = False

            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The sub-list text is filled only when it is empty. Switching between the two systems
    ''' therefore keeps the entry chosen earlier in each list.
    ''' </summary>
    Private Sub cmbUnits_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUnits.TextChanged

        If cmbUnits.SelectedIndex = 0 Then
            cmbMetrik.Visible = True
            cmbImperial.Visible = False
            If cmbMetrik.Text = "" Then cmbMetrik.Text = cmbMetrik.Items(0)
        End If

        If cmbUnits.SelectedIndex = 1 Then
            cmbMetrik.Visible = False
            cmbImperial.Visible = True
            If cmbImperial.Text = "" Then cmbImperial.Text = cmbImperial.Items(0)
        End If

    End Sub

    Private Sub cmbImperial_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If cmbImperial.Text = cmbImperial.Items(0) Then EncoderState.LengthUnitCode = 0
        If cmbImperial.Text = cmbImperial.Items(0) Then EncoderState.LengthUnitCode = 1
    End Sub

    Private Sub cmbMetrik_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If cmbMetrik.Text = cmbMetrik.Items(0) Then EncoderState.LengthUnitCode = 2
        If cmbMetrik.Text = cmbMetrik.Items(1) Then EncoderState.LengthUnitCode = 3
    End Sub

    ''' <summary>
    ''' Nothing changes unless the dialog returns OK. The three channels are stored separately, and
    ''' Color01 is rebuilt from them. This takes effect in EncoderState at once, before Apply, which
    ''' is why btnCancel_Click rebuilds Color01 from the old channels.
    ''' </summary>
    Private Sub btnChangeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeColor.Click
        If ColorSelector.ShowDialog = Windows.Forms.DialogResult.OK Then
            EncoderState.RulerRed = ColorSelector.Color.R
            EncoderState.RulerGreen = ColorSelector.Color.G
            EncoderState.RulerBlue = ColorSelector.Color.B
            EncoderState.Color01 = Color.FromArgb(EncoderState.RulerRed, EncoderState.RulerGreen, EncoderState.RulerBlue)
            PictureBox1.BackColor = EncoderState.Color01
        End If
    End Sub

    Private Sub cmbL_mode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbL_mode.Click
    End Sub

    Private Sub cmbL_mode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbL_mode.SelectedIndexChanged
        ' Setting SelectedIndex to 1 raises this handler again with index 1. That second call
        ' stores LeftRulerMode = 1, so the early exit here does not lose the update.
        If cmbL_mode.SelectedIndex = 2 Then
            If oldMaxAltitValue = 0 Then
                StatusMessages.StatusText = "mess15"
                StatusMessages.Show2()
                MsgBox(StatusMessages.Value2)
                cmbL_mode.SelectedIndex = 1
                cmbL_mode.Text = cmbL_mode.Items(1)
                Exit Sub
            End If
        End If
        ' Unlike the units and scale lists, the chosen mode goes into EncoderState immediately.
        ' Only Cancel's write-back of old_L_Mode undoes it.
        EncoderState.LeftRulerMode = CType(cmbL_mode.SelectedIndex, Short)
    End Sub

    Private Sub cmbR_mode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbR_mode.Click
    End Sub

    Private Sub cmbR_mode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbR_mode.SelectedIndexChanged
        ' Same rejection as the left scale. The re-entered call stores RightRulerMode = 1.
        If cmbR_mode.SelectedIndex = 2 Then
            If oldMaxAltitValue = 0 Then
                StatusMessages.StatusText = "mess15"
                StatusMessages.Show2()
                Dim dres As MsgBoxResult = MsgBox(StatusMessages.Value2)
                cmbR_mode.SelectedIndex = 1
                cmbR_mode.Text = cmbR_mode.Items(1)
                Exit Sub
            End If
        End If
        ' Written immediately, like the left mode. btnCancel_Click undoes it from old_R_Mode.
        EncoderState.RightRulerMode = CType(cmbR_mode.SelectedIndex, Short)

    End Sub

    ''' <summary>
    ''' Before closing, the values copied at load are written back, and the MainForm redraws its
    ''' rulers. The redraw is needed because the color and mode handlers may already have changed
    ''' EncoderState while the dialog was open.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        EncoderState.RulerRed = oldRed
        EncoderState.RulerGreen = oldGreen
        EncoderState.RulerBlue = oldBlue
        EncoderState.Color01 = Color.FromArgb(oldRed, oldGreen, oldBlue)
        EncoderState.LeftRulerMode = old_L_Mode
        EncoderState.RightRulerMode = old_R_Mode
        EncoderState.HorizontalScaleMode = old_G_Mode
        EncoderState.LeftRulerHidden = old_L_ShowMode
        EncoderState.RightRulerHidden = old_R_ShowMode
        EncoderState.GridHidden = oldgrid
        EncoderState.LengthUnitCode = OldUnitsMode
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim f As MainForm = EncoderState.ActiveScanForm
            f.UpdateRulers()
        End If
        Me.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Applies without closing, so the user can keep adjusting. A later Cancel still restores the
    ''' values read at load, not the ones applied here.
    ''' </summary>
    Private Sub btnApplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplay.Click
        BtnApply()
    End Sub

    ''' <summary>
    ''' BtnApply runs first, so EncoderState holds the dialog's values before SaveToINI is called.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        BtnApply()
        My.Forms.MDIParent1.SaveToINI()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the checkboxes, the scale combo and the unit lists into EncoderState. If the active
    ''' child is a MainForm, it then writes the codes into that form's labels, which the Load
    ''' handler parses back the next time the dialog opens.
    ''' </summary>
    Private Sub BtnApply()
        ' The same inversion as in Load applies: a checked box stores 0 and an unchecked box
        ' stores 1.
        If L_show.Checked = True Then EncoderState.LeftRulerHidden = 0 Else EncoderState.LeftRulerHidden = 1
        If R_show.Checked = True Then EncoderState.RightRulerHidden = 0 Else EncoderState.RightRulerHidden = 1
        If ShowLeb.Checked = True Then EncoderState.Short19 = 0 Else EncoderState.Short19 = 1
        If ComboBox1.Text = man Then EncoderState.HorizontalScaleMode = 1
        If ComboBox1.Text = au Then EncoderState.HorizontalScaleMode = 0
        If G_Show.Checked = True Then EncoderState.GridHidden = 0
        If G_Show.Checked = False Then EncoderState.GridHidden = 1

        ' These branches match the localized caption text, not the index. If the text matches
        ' neither caption, LengthUnitCode keeps its previous value.
        If cmbUnits.Text = metr Then
            If cmbMetrik.Text = cmbMetrik.Items(0) Then EncoderState.LengthUnitCode = 0
            If cmbMetrik.Text = cmbMetrik.Items(1) Then EncoderState.LengthUnitCode = 1
        End If
        If cmbUnits.Text = ft_ed Then
            If cmbImperial.Text = cmbImperial.Items(0) Then EncoderState.LengthUnitCode = 2
            If cmbImperial.Text = cmbImperial.Items(1) Then EncoderState.LengthUnitCode = 3
        End If
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim f As MainForm = EncoderState.ActiveScanForm
            If ComboBox1.Text = man Then f.GstLabel.Text = CStr(1)
            If ComboBox1.Text = au Then f.GstLabel.Text = CStr(0)
            If G_Show.Checked = True Then EncoderState.GridHidden = 0
            If G_Show.Checked = False Then EncoderState.GridHidden = 1
            If cmbUnits.Text = metr Then
                If cmbMetrik.Text = cmbMetrik.Items(0) Then f.lblUn_dp.Text = CStr(0)
                If cmbMetrik.Text = cmbMetrik.Items(1) Then f.lblUn_dp.Text = CStr(1)
            End If
            If cmbUnits.Text = ft_ed Then
                If cmbImperial.Text = cmbImperial.Items(0) Then f.lblUn_dp.Text = CStr(2)
                If cmbImperial.Text = cmbImperial.Items(1) Then f.lblUn_dp.Text = CStr(3)
            End If

            ' The MainForm's color swatch and mode labels take their values from EncoderState, so
            ' changes made live by the mode and color handlers reach the MainForm here.
            f.lblSelColor.BackColor = EncoderState.Color01
            f.RstLabel.Text = CStr(EncoderState.RightRulerMode)
            f.LstLabel.Text = CStr(EncoderState.LeftRulerMode)
            ' This overwrites the lblUn_dp text set just above with the same code, now taken from
            ' LengthUnitCode.
            f.lblUn_dp.Text = CStr(EncoderState.LengthUnitCode)
            ' A zero scale value forces manual mode 1 and calls WigglEnd, whatever the user picked
            ' in ComboBox1. Val returns 0 for text that does not start with a number, so such text
            ' forces the same change.
            If Val(f.lblScMet.Text) = 0 Then
                EncoderState.HorizontalScaleMode = 1
                ComboBox1.Text = man
                f.WigglEnd()
            End If
            ' Automatic mode needs confirmation only when lblPathName is not empty,
            ' AppSettings3.IsReady is True and lblDrawGPS_Markers reads 1. OK clears lblPathName
            ' and keeps mode 0. Cancel switches to manual mode 1 and updates ComboBox1 to match.
            If EncoderState.HorizontalScaleMode = 0 Then
                If f.lblPathName.Text <> "" Then
                    If AppSettings3.IsReady = True Then
                        If CType(f.lblDrawGPS_Markers.Text, Double) = 1 Then
                            StatusMessages.StatusText = "mess95"
                            StatusMessages.Show2()
                            StatusMessages.PreviousMessage = StatusMessages.Value2
                            StatusMessages.StatusText = "mess96"
                            StatusMessages.Show2()
                            StatusMessages.LastMessage = StatusMessages.Value2
                            '
                            StatusMessages.StatusText = "mess97"
                            StatusMessages.Show2()
                            StatusMessages.Code = StatusMessages.Value2
                            '
                            StatusMessages.StatusText = "mess98"
                            StatusMessages.Show2()
                            StatusMessages.Amount = StatusMessages.Value2
                            '
                            StatusMessages.StatusText = "mess99"
                            StatusMessages.Show2()
                            StatusMessages.Unit = StatusMessages.Value2
                            '
                            Dim dres As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage & ", " & StatusMessages.LastMessage & ", " & StatusMessages.Code & ", " & StatusMessages.Amount & ", " & StatusMessages.Unit, MsgBoxStyle.OkCancel)
                            If dres = MsgBoxResult.Ok Then
                                f.lblPathName.Text = ""
                                EncoderState.HorizontalScaleMode = 0
                            Else
                                EncoderState.HorizontalScaleMode = 1
                                ComboBox1.Text = man
                            End If
                        End If
                    End If
                End If
            End If

            ' GstLabel is written after all the checks above, so it holds the final mode,
            ' including any forced switch to 1.
            f.GstLabel.Text = CStr(EncoderState.HorizontalScaleMode)
            ' Captions and rulers are refreshed only once every label and EncoderState field above
            ' has been set.
            f.GetCaptions()
            f.UpdateRulers()
            ' The MDI parent's three labels get metric or feet captions according to the unit
            ' code. A code outside 0 to 3 leaves them as they were.
            If EncoderState.LengthUnitCode = 0 Or EncoderState.LengthUnitCode = 1 Then
                StatusMessages.StatusText = "mess89"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "trdistance"
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                My.Forms.MDIParent1.UltraLabel3.Text = StatusMessages.PreviousMessage
                My.Forms.MDIParent1.UltraLabel9.Text = StatusMessages.LastMessage
                My.Forms.MDIParent1.UltraLabel10.Text = StatusMessages.LastMessage
            End If
            If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                StatusMessages.StatusText = "mess90"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "trdistfeet"
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                My.Forms.MDIParent1.UltraLabel3.Text = StatusMessages.PreviousMessage
                My.Forms.MDIParent1.UltraLabel9.Text = StatusMessages.LastMessage
                My.Forms.MDIParent1.UltraLabel10.Text = StatusMessages.LastMessage
            End If
        End If
        Exit Sub
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
    End Sub

    Private Sub cmbUnits_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUnits.SelectedIndexChanged
    End Sub

End Class
End Namespace
