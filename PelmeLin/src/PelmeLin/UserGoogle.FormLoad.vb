' Sets up and runs a five-channel dialog whose labels, title and layout come from App.StringTable,
' App.StatusMessages and the active MDI child, and whose picks are written straight into
' App.AppSettings2. OnFormLoad translates tagged controls, reads scan values from the active
' MainForm, and chooses between the txtL boxes and the CorrectionBox boxes. A GotFocus handler on
' a channel box stores that channel in _selectionIndex. Each later change of lblTrace is then
' copied, and scaled if needed, into that channel. The five image combo boxes share ImageList1 and
' store their indices in SlotValues.
Imports System.Globalization
Namespace PelmeLin
Partial Public Class UserGoogle
    Inherits System.Windows.Forms.Form


    Private Sub OnFormLoad(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Text lookups follow one pattern: set StatusText, call Show2, then read Value2. Here the
        ' result becomes the form title.
        App.StatusMessages.StatusText = App.StringTable.DecodeString(35248)
        App.StatusMessages.Show2()
        Text = App.StatusMessages.Value2
        ' Makes this culture the app-domain default for threads that have not set their own,
        ' before any Format call below runs.
        Dim myCI As New CultureInfo(App.StringTable.DecodeString(7128))
        CultureInfo.DefaultThreadCurrentCulture = myCI
        ' Runs before the rest of the setup, so later code that sets StatusMessages text is not
        ' overwritten by tag translations.
        Call ApplyTagTranslations()
        OK_Button.Enabled = True
        App.AppSettings2.IsEnabled = True
        ' ReDim without Preserve discards earlier flags and leaves six elements, indices 0 to 5.
        ReDim App.AppSettings2.FlagStates(5)

        Dim fname, extension As String
        Dim Fstr As String = Nothing
        fname = My.Computer.FileSystem.GetName(App.Globals.OpenedFilePath)
        extension = IO.Path.GetExtension(fname)
        fileName.Text = My.Computer.FileSystem.GetName(App.Globals.OpenedFilePath)
        Dim MyDoc As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        TargetDirectory.Text = MyDoc & App.StringTable.DecodeString(49071)

        ' When no MDI child is active, ActiveMdiChild is Nothing and the TypeOf test is False. The
        ' whole scan block is then skipped, and _shortSetting, _floatSetting and _intSetting keep
        ' their earlier values.
        App.Globals.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim crntChild As MainForm = App.Globals.ActiveScanForm
            App.Globals.WorkFilePath = crntChild.lblTempF.Text
            _floatSetting = crntChild.lblSoftR.Text
            ' The label text is converted implicitly for the numeric comparison. With a value
            ' other than 0 or 1, neither layout branch runs and the current visibilities stay.
            If crntChild.GstLabel.Text = 0 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(15339)
                ' A value of 1 selects the layout with correction boxes. UpdateTraceReadings then
                ' also fills a CorrectionBox with the scaled reading.
                _shortSetting = 1
                txtL2.Visible = False
                txtL3.Visible = False
                txtL4.Visible = False
                txtL5.Visible = False
                CorrectionBox1.Visible = True
                CorrectionBox2.Visible = True
                CorrectionBox3.Visible = True
                CorrectionBox4.Visible = True
                CorrectionBox5.Visible = True

            End If
            If crntChild.GstLabel.Text = 1 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(15283)
                _shortSetting = 0
                txtL1.Visible = True
                txtL2.Visible = True
                txtL3.Visible = True
                txtL4.Visible = True
                txtL5.Visible = True
                CorrectionBox1.Visible = False
                CorrectionBox2.Visible = False
                CorrectionBox3.Visible = False
                CorrectionBox4.Visible = False
                CorrectionBox5.Visible = False
            End If

            ' Becomes the divisor that UpdateTraceReadings applies to lblTrace when _shortSetting
            ' is 1.
            _intSetting = crntChild.lblScMet.Text
            App.StatusMessages.StatusText = App.StringTable.DecodeString(73508)
            App.StatusMessages.Show2()
            ' Stored trimmed, while LastMessage below is stored without trimming.
            App.StatusMessages.PreviousMessage = Trim(App.StatusMessages.Value2)
            ' LengthUnitCode values outside 0 to 3 leave LastMessage unchanged.
            If _shortSetting = 1 Then
                If App.Globals.LengthUnitCode = 0 Or App.Globals.LengthUnitCode = 1 Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(15339)
                    App.StatusMessages.Show2()
                    App.StatusMessages.LastMessage = App.StatusMessages.Value2
                End If
                If App.Globals.LengthUnitCode = 2 Or App.Globals.LengthUnitCode = 3 Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(15354)
                    App.StatusMessages.Show2()
                    App.StatusMessages.LastMessage = App.StatusMessages.Value2
                End If
            End If

            If _shortSetting = 0 Then
                App.StatusMessages.StatusText = App.StringTable.DecodeString(15283)
                App.StatusMessages.Show2()
                App.StatusMessages.LastMessage = App.StatusMessages.Value2
            End If

        End If

        ' FromArgb takes red, green and blue in that order, and each of the three settings must be
        ' in 0 to 255 or the call throws.
        btnColor.BackColor = Color.FromArgb(App.AppSettings2.RetryCount, App.AppSettings2.TimeoutSeconds, App.AppSettings2.MaxItems)
        Dim a0 As String = Hex(App.AppSettings2.RetryCount)
        ' Hex returns no leading padding, so a value below 16 yields one digit. A fixed table
        ' string is put in front to make two characters, for example 10 gives "A" and is padded.
        If Len(a0) < 2 Then a0 = App.StringTable.DecodeString(12172) & a0
        Dim a1 As String = Hex(App.AppSettings2.TimeoutSeconds)
        If Len(a1) < 2 Then a1 = App.StringTable.DecodeString(12172) & a1
        Dim a2 As String = Hex(App.AppSettings2.MaxItems)
        If Len(a2) < 2 Then a2 = App.StringTable.DecodeString(12172) & a2
        ' The hex parts are joined in the order MaxItems, TimeoutSeconds, RetryCount, the reverse
        ' of the FromArgb order above. For example RetryCount 255, TimeoutSeconds 16 and MaxItems
        ' 1 give prefix + padded "1" + "10" + "FF".
        App.AppSettings2.TitleText = App.StringTable.DecodeString(73523) & a2 & a1 & a0

        cbWidth.Items.Clear()
        ' Adds the eleven Short values 0 through 10 as items.
        For w As Short = 0 To 10
            Dim ct As Integer = cbWidth.Items.Add(w)
        Next w
        ' Shows the stored width. SaveWidthSelection writes cbWidth.Text back to the same setting.
        cbWidth.Text = App.AppSettings2.FooterText

    End Sub
    ''' <summary>
    ''' Fills cb1 to cb5 with one label per image in ImageList1, so item j of each box stands for
    ''' image j. ImageList1 needs between 1 and 100 images, because MaxDropDownItems rejects values
    ''' outside that range.
    ''' </summary>
    Sub CreateImageList()
        Dim OutStr1(ImageList1.Images.Count - 1) As String

        For j As Integer = 0 To ImageList1.Images.Count - 1
            ' Item text is only a table prefix plus the index. The DrawItem handlers draw the
            ' image, not this text.
            OutStr1(j) = App.StringTable.DecodeString(73528) & j.ToString
        Next

        ProgressIndicator.Minimum = 0
        ' Value is set after Maximum, so TotalTraceCount must be at least 0 or the assignment of 0 falls
        ' outside the range.
        ProgressIndicator.Maximum = App.Globals.TotalTraceCount
        ProgressIndicator.Value = 0


        cb1.Items.AddRange(OutStr1)
        cb1.DropDownStyle = ComboBoxStyle.DropDownList
        ' Setting DrawMode to OwnerDrawVariable ensures each item is drawn separately.
        cb1.DrawMode = DrawMode.OwnerDrawVariable
        ' Set the MaxDropDownItems to the number of images - all images will be visible at once.
        cb1.MaxDropDownItems = ImageList1.Images.Count

        cb2.Items.AddRange(OutStr1)
        cb2.DropDownStyle = ComboBoxStyle.DropDownList
        ' Setting DrawMode to OwnerDrawVariable ensures each item is drawn separately.
        cb2.DrawMode = DrawMode.OwnerDrawVariable
        ' Set the MaxDropDownItems to the number of images - all images will be visible at once.
        cb2.MaxDropDownItems = ImageList1.Images.Count

        cb3.Items.AddRange(OutStr1)
        cb3.DropDownStyle = ComboBoxStyle.DropDownList
        ' Setting DrawMode to OwnerDrawVariable ensures each item is drawn separately.
        cb3.DrawMode = DrawMode.OwnerDrawVariable
        ' Set the MaxDropDownItems to the number of images - all images will be visible at once.
        cb3.MaxDropDownItems = ImageList1.Images.Count

        cb4.Items.AddRange(OutStr1)
        cb4.DropDownStyle = ComboBoxStyle.DropDownList
        ' Setting DrawMode to OwnerDrawVariable ensures each item is drawn separately.
        cb4.DrawMode = DrawMode.OwnerDrawVariable
        ' Set the MaxDropDownItems to the number of images - all images will be visible at once.
        cb4.MaxDropDownItems = ImageList1.Images.Count

        cb5.Items.AddRange(OutStr1)
        cb5.DropDownStyle = ComboBoxStyle.DropDownList
        ' Setting DrawMode to OwnerDrawVariable ensures each item is drawn separately.
        cb5.DrawMode = DrawMode.OwnerDrawVariable
        ' Set the MaxDropDownItems to the number of images - all images will be visible at once.
        cb5.MaxDropDownItems = ImageList1.Images.Count
    End Sub
    ''' <summary>
    ''' Copies the current selection of each image box into SlotValues 0 to 4, the same slots the
    ''' SelectedIndexChanged handlers keep current. A box with no selection stores -1.
    ''' </summary>
    Sub CreateImageL()
        App.AppSettings2.SlotValues(0) = cb1.SelectedIndex
        App.AppSettings2.SlotValues(1) = cb2.SelectedIndex
        App.AppSettings2.SlotValues(2) = cb3.SelectedIndex
        App.AppSettings2.SlotValues(3) = cb4.SelectedIndex
        App.AppSettings2.SlotValues(4) = cb5.SelectedIndex
    End Sub
    ''' <summary>
    ''' Replaces the Text of each control whose Tag contains a table marker string. It passes the
    ''' whole Tag through StatusMessages and uses the trimmed Value2.
    ''' </summary>
    Private Sub ApplyTagTranslations()
        Dim sTag As String
        Dim c As Control

        ' Only direct children of the form and of GroupBox2 to GroupBox5 are visited. Controls
        ' nested deeper are not translated.
        For Each c In Controls
            ' With Resume Next, an error in any statement of a loop body moves on to the following
            ' statement rather than ending the method.
            On Error Resume Next
            sTag = c.Tag
            ' Controls without a Tag are skipped before Contains is called on it.
            If sTag = Nothing Then Continue For
            If sTag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = CType(c.Tag, String)
                App.StatusMessages.Show2()
                c.Text = Trim(App.StatusMessages.Value2)
            End If
        Next c
        For Each c In GroupBox2.Controls
            On Error Resume Next
            sTag = c.Tag
            If sTag = Nothing Then Continue For
            If sTag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = CType(c.Tag, String)
                App.StatusMessages.Show2()
                c.Text = Trim(App.StatusMessages.Value2)
            End If
        Next c
        For Each c In GroupBox3.Controls
            On Error Resume Next
            sTag = c.Tag
            If sTag = Nothing Then Continue For
            If sTag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = CType(c.Tag, String)
                App.StatusMessages.Show2()
                c.Text = Trim(App.StatusMessages.Value2)
            End If
        Next c
        For Each c In GroupBox4.Controls
            On Error Resume Next
            sTag = c.Tag
            If sTag = Nothing Then Continue For
            If sTag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = CType(c.Tag, String)
                App.StatusMessages.Show2()
                c.Text = Trim(App.StatusMessages.Value2)
            End If
        Next c
        For Each c In GroupBox5.Controls
            On Error Resume Next
            sTag = c.Tag
            If sTag = Nothing Then Continue For
            If sTag.Contains(App.StringTable.DecodeString(12845)) Then
                App.StatusMessages.StatusText = CType(c.Tag, String)
                App.StatusMessages.Show2()
                c.Text = Trim(App.StatusMessages.Value2)
            End If
        Next c
    End Sub

    ''' <summary>
    ''' Index is -1 when the box has no item to draw, for example with no selection, so nothing is
    ''' drawn. Otherwise the image whose index matches the item is drawn at the item's top-left
    ''' corner, without background or focus drawing.
    ''' </summary>
    Private Sub DrawImageItem1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cb1.DrawItem

        If e.Index = -1 Then Exit Sub
        ' Draw image
        e.Graphics.DrawImage(ImageList1.Images(e.Index), e.Bounds.Left, e.Bounds.Top)
    End Sub

    Private Sub cb1_DropDown(sender As Object, e As System.EventArgs) Handles cb1.DropDown

    End Sub


    Private Sub DrawImageItem2(sender As Object, e As DrawItemEventArgs) Handles cb2.DrawItem
        If e.Index = -1 Then Exit Sub
        ' Draw image
        e.Graphics.DrawImage(ImageList1.Images(e.Index), e.Bounds.Left, e.Bounds.Top)

    End Sub
    Private Sub DrawImageItem3(sender As Object, e As DrawItemEventArgs) Handles cb3.DrawItem
        If e.Index = -1 Then Exit Sub
        ' Draw image
        e.Graphics.DrawImage(ImageList1.Images(e.Index), e.Bounds.Left, e.Bounds.Top)

    End Sub
    Private Sub DrawImageItem4(sender As Object, e As DrawItemEventArgs) Handles cb4.DrawItem
        If e.Index = -1 Then Exit Sub
        ' Draw image
        e.Graphics.DrawImage(ImageList1.Images(e.Index), e.Bounds.Left, e.Bounds.Top)

    End Sub
    Private Sub DrawImageItem5(sender As Object, e As DrawItemEventArgs) Handles cb5.DrawItem
        If e.Index = -1 Then Exit Sub
        ' Draw image
        e.Graphics.DrawImage(ImageList1.Images(e.Index), e.Bounds.Left, e.Bounds.Top)

    End Sub

    Private Sub HandleNoOp2(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Stores the width text as typed or selected, with no check that it is one of the listed
    ''' values.
    ''' </summary>
    Private Sub SaveWidthSelection(sender As Object, e As EventArgs)
        App.AppSettings2.FooterText = cbWidth.Text
    End Sub

    ''' <summary>
    ''' Each channel's GotFocus handler records the channel number. This tells UpdateTraceReadings
    ''' which pair of boxes receives the next reading.
    ''' </summary>
    Private Sub SelectChannel1(sender As Object, e As EventArgs) Handles txtL1.GotFocus
        _selectionIndex = 1
    End Sub
    ''' <summary>
    ''' Only a non-empty value sets the lock and checks CheckBox2, and clearing the box does not
    ''' undo either. Writes from UpdateTraceReadings to txtL1 also reach this handler.
    ''' </summary>
    Private Sub EnableCheckBox2WhenL1Filled(sender As Object, e As EventArgs) Handles txtL1.TextChanged

        If txtL1.Text <> "" Then
            App.AppSettings2.IsLocked = True
            Me.CheckBox2.Checked = True
        End If

    End Sub
    Private Sub lblTrace_Click(sender As Object, e As EventArgs) Handles lblTrace.Click
    End Sub
    ''' <summary>
    ''' Sends each new lblTrace value to the channel in _selectionIndex. When _selectionIndex is 0
    ''' or above 5, no box changes.
    ''' </summary>
    Private Sub UpdateTraceReadings(sender As Object, e As EventArgs) Handles lblTrace.TextChanged
        If _shortSetting = 1 Then
            Dim valueA As Single
            ' The label text is converted to a number and divided by _intSetting. For example
            ' "12.5" with _intSetting 5 gives 2.5, which is then formatted with the table format
            ' string.
            valueA = (lblTrace.Text) / _intSetting
            If _selectionIndex = 1 Then CorrectionBox1.Text = Format(valueA, App.StringTable.DecodeString(55469))
            If _selectionIndex = 2 Then CorrectionBox2.Text = Format(valueA, App.StringTable.DecodeString(55469))
            If _selectionIndex = 3 Then CorrectionBox3.Text = Format(valueA, App.StringTable.DecodeString(55469))
            If _selectionIndex = 4 Then CorrectionBox4.Text = Format(valueA, App.StringTable.DecodeString(55469))
            If _selectionIndex = 5 Then CorrectionBox5.Text = Format(valueA, App.StringTable.DecodeString(55469))
        End If

        ' The raw reading goes to the txtL box in both layouts, even when that box is hidden, so
        ' the unscaled value is kept next to the scaled one.
        If _selectionIndex = 1 Then txtL1.Text = lblTrace.Text
        If _selectionIndex = 2 Then txtL2.Text = lblTrace.Text
        If _selectionIndex = 3 Then txtL3.Text = lblTrace.Text
        If _selectionIndex = 4 Then txtL4.Text = lblTrace.Text
        If _selectionIndex = 5 Then txtL5.Text = lblTrace.Text
    End Sub



    Private Sub SelectChannel2(sender As Object, e As EventArgs) Handles txtL2.GotFocus
        _selectionIndex = 2
    End Sub
    Private Sub SelectChannel3(sender As Object, e As EventArgs) Handles txtL3.GotFocus
        _selectionIndex = 3
    End Sub
    Private Sub SelectChannel4(sender As Object, e As EventArgs) Handles txtL4.GotFocus
        _selectionIndex = 4
    End Sub
    Private Sub SelectChannel5(sender As Object, e As EventArgs) Handles txtL5.GotFocus
        _selectionIndex = 5
    End Sub
    ''' <summary>
    ''' The correction boxes map to the same channel numbers as the txtL boxes, so focusing either
    ''' box of a pair targets the same channel.
    ''' </summary>
    Private Sub SelectChannel1Alt(sender As Object, e As EventArgs) Handles CorrectionBox1.GotFocus
        _selectionIndex = 1
    End Sub
    Private Sub SelectChannel2Alt(sender As Object, e As EventArgs) Handles CorrectionBox2.GotFocus
        _selectionIndex = 2
    End Sub
    Private Sub SelectChannel3Alt(sender As Object, e As EventArgs) Handles CorrectionBox3.GotFocus
        _selectionIndex = 3
    End Sub
    Private Sub SelectChannel4Alt(sender As Object, e As EventArgs) Handles CorrectionBox4.GotFocus
        _selectionIndex = 4
    End Sub
    Private Sub SelectChannel5Alt(sender As Object, e As EventArgs) Handles CorrectionBox5.GotFocus
        _selectionIndex = 5
    End Sub

    ''' <summary>
    ''' Keeps SlotValues(0) in step with cb1 on every change, so the chosen image index is saved
    ''' without a separate save step. Clearing the selection stores -1.
    ''' </summary>
    Private Sub SaveComboSelection1(sender As Object, e As EventArgs) Handles cb1.SelectedIndexChanged
        App.AppSettings2.SlotValues(0) = cb1.SelectedIndex
    End Sub
    Private Sub SaveComboSelection2(sender As Object, e As EventArgs) Handles cb2.SelectedIndexChanged
        App.AppSettings2.SlotValues(1) = cb2.SelectedIndex
    End Sub
    Private Sub SaveComboSelection3(sender As Object, e As EventArgs) Handles cb3.SelectedIndexChanged
        App.AppSettings2.SlotValues(2) = cb3.SelectedIndex
    End Sub
    Private Sub SaveComboSelection4(sender As Object, e As EventArgs) Handles cb4.SelectedIndexChanged
        App.AppSettings2.SlotValues(3) = cb4.SelectedIndex
    End Sub
    Private Sub SaveComboSelection5(sender As Object, e As EventArgs) Handles cb5.SelectedIndexChanged
        App.AppSettings2.SlotValues(4) = cb5.SelectedIndex
    End Sub

    ''' <summary>
    ''' Matches the txtL1 handler: a non-empty first correction value sets the lock and checks
    ''' CheckBox2. The scaled value written by UpdateTraceReadings also triggers it.
    ''' </summary>
    Private Sub EnableCheckBox2WhenDc1Filled(sender As Object, e As EventArgs) Handles CorrectionBox1.TextChanged
        If CorrectionBox1.Text <> "" Then
            App.AppSettings2.IsLocked = True
            Me.CheckBox2.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Focusing txtD1 selects channel 1, as txtL1 and CorrectionBox1 do.
    ''' </summary>
    Private Sub SelectChannel1Again(sender As Object, e As EventArgs) Handles txtD1.GotFocus
        _selectionIndex = 1
    End Sub

End Class
End Namespace
